Imports System.Text

Partial Public Class dbService


    'Giftcard
    Public Function getGiftcardTranSummary(ByVal initStartTime As Date, ByVal initStopTime As Date, Optional ByVal initTerminalNo As Integer = -1, Optional ByVal initEmployeeID As String = "", Optional ByVal initStoreID As String = "") As List(Of giftCardTran)
        ' Reads the gift-card transactions whose invoiceTime falls in the range, optionally
        ' narrowed to one terminal, operator and store, and returns them oldest first. When
        ' vTypeGiftCardHostService is 1, the whole request goes to the host service's matching
        ' call with the same arguments. Any other value queries the giftCardTranPos table directly
        ' through gftConString.
        If restaurant.vTypeGiftCardHostService = 1 Then
            Return globleRewardHostServices.getGiftcardTranSummaryWs(initStartTime, initStopTime, initTerminalNo, initEmployeeID, initStoreID)
        Else
            ' A fresh connection is built from DBfactory on each call, so it starts closed. The
            ' Finally block depends on that to close it again.
            Dim DBconn As System.Data.Common.DbConnection = DBfactory.CreateConnection
            DBconn.ConnectionString = gftConString
            Dim DBcmd As Common.DbCommand = DBconn.CreateCommand
            Dim DBReader As Common.DbDataReader
            Dim strBuild As StringBuilder = New StringBuilder
            Dim iData As New giftCardTran
            Dim dataList As New List(Of giftCardTran)

            DBcmd.Connection = DBconn
            DBcmd.CommandType = CommandType.Text

            ' SQL BETWEEN includes both ends, so a row stamped exactly at initStopTime is
            ' returned. The ? placeholders are bound by position, so each cmdParameterAdd call
            ' must be made in the same order as its ? appears in the text.
            strBuild.Append("SELECT *  FROM [giftCardPos].[dbo].[giftCardTranPos] where invoiceTime between ? and ? ")
            cmdParameterAdd("@invoiceTime", DbType.DateTime, initStartTime, DBcmd)
            cmdParameterAdd("@invoiceTime1", DbType.DateTime, initStopTime, DBcmd)
            ' -1 means no terminal filter, and an empty employee or store ID below means no filter
            ' on that column. Each filter appends its clause and adds its parameter in the same
            ' step, which keeps the positional binding aligned.
            If initTerminalNo <> -1 Then
                strBuild.Append(" and [terminal] = ?")
                cmdParameterAdd("@terminal", DbType.Int32, initTerminalNo, DBcmd)
            End If

            If initEmployeeID <> "" Then
                strBuild.Append(" and [operatorByID] = ?")
                cmdParameterAdd("@operatorByID", DbType.String, initEmployeeID, DBcmd)
            End If

            If initStoreID <> "" Then
                strBuild.Append(" and [storeID] = ?")
                cmdParameterAdd("@storeID", DbType.String, initStoreID, DBcmd)
            End If

            ' ORDER BY has to follow every WHERE clause, so it is appended only after all optional
            ' filters.
            strBuild.Append(" order by invoiceTime ASC ")

            DBcmd.CommandText = strBuild.ToString

            ' The state is recorded before opening so that the Finally block closes only a
            ' connection this method opened itself.
            Dim currState As ConnectionState = DBconn.State
            Try
                If DBconn.State = ConnectionState.Closed Then
                    DBconn.Open()
                End If

                ' qualifyParameterDBCommand receives the fully built command, with text and all
                ' parameters, after the connection is open and before execution.
                qualifyParameterDBCommand(DBcmd)

                DBReader = DBcmd.ExecuteReader(CommandBehavior.Default)
                While DBReader.Read()
                    iData = New giftCardTran
                    With iData
                        ' Text columns go through ToString, which turns DBNull into an empty
                        ' string. Columns assigned directly, such as purchaseAmount, invoiceTime,
                        ' terminal, giftInvoiceNo, orderInvoiceNo and type, need a value. A DBNull
                        ' in any of them raises an exception, which ends in the Catch and returns
                        ' an empty list.
                        .vID = DBReader("ID").ToString
                        .vGiftCardID = DBReader("giftCardID").ToString
                        .vOrderID = DBReader("orderID").ToString
                        .vPurchaseAmount = DBReader("purchaseAmount")
                        .vInvoiceTime = DBReader("invoiceTime")
                        .vRemark = DBReader("remark").ToString
                        .vTranAction = DBReader("tranAction").ToString
                        .vOperatorByName = DBReader("operatorByName").ToString
                        .vOperatorById = DBReader("operatorByID").ToString
                        .vTerminal = DBReader("terminal")
                        .vStoreID = DBReader("storeID").ToString
                        .vIp = DBReader("ip").ToString
                        .vPaymentType = DBReader("paymentType").ToString
                        .vGiftInvoiceNo = DBReader("giftInvoiceNo")
                        .vOrderInvoiceNo = DBReader("orderInvoiceNo")
                        .vType = DBReader("type")

                        ' A failure reading or converting lastUpdateTime is swallowed for this
                        ' column alone. The row is still added, with vLastUpdateTime left as the
                        ' new giftCardTran had it.
                        Try
                            .vLastUpdateTime = DBReader("lastUpdateTime")
                        Catch ex As Exception

                        End Try

                        ' The tip, discount, received, change and paid amounts are passed through
                        ' valDB with 0 as its second argument, unlike the directly assigned
                        ' columns above.
                        .vTipAmount = valDB(DBReader("tipAmount"), 0)
                        .vDiscountAmount = valDB(DBReader("discountAmount"), 0)
                        .vFinalReceivedAmount = valDB(DBReader("finalReceivedAmount"), 0)
                        .vChangeAmount = valDB(DBReader("changeAmount"), 0)
                        .vPaidAmount = valDB(DBReader("paidAmount"), 0)
                    End With
                    dataList.Add(iData)
                End While
                DBReader.Close()
            Catch ex As Exception
                ' Any failure throws away the rows already read and returns an empty list after
                ' displayError reports it. Callers therefore get the same result for an error as
                ' for a period with no transactions.
                dataList = New List(Of giftCardTran)
                displayError(ex, errorType.sql, True, "", True)
            Finally
                ' Only a connection that was closed at entry is closed here, whether the query
                ' succeeded or failed.
                If currState = ConnectionState.Closed Then DBconn.Close()
            End Try
            Return dataList
        End If

    End Function

    Public Function getSumGiftCardSellAmountByPaymentSummary(ByVal initStartTime As Date, ByVal initStopTime As Date, Optional ByVal initTerminalNo As Integer = -1, Optional ByVal initEmployeeID As String = "", Optional ByVal initStoreID As String = "", Optional ByVal initSqlClause As String = "", Optional ByVal initPaymentType As String = "") As List(Of returnData)
        ' Totals gift-card sales per payment type. It returns one returnData for each distinct
        ' paymentType among Issue, Redim and Return rows in the range, with Return rows negated so
        ' refunds net off against sales. The host-service switch works the same way as in
        ' getGiftcardTranSummary.
        If restaurant.vTypeGiftCardHostService = 1 Then
            Return globleRewardHostServices.getSumGiftCardSellAmountByPaymentSummaryWs(initStartTime, initStopTime, initTerminalNo, initEmployeeID, initStoreID, initSqlClause, initPaymentType)
        Else
            Dim DBconn As System.Data.Common.DbConnection = DBfactory.CreateConnection
            DBconn.ConnectionString = gftConString
            Dim DBcmd As Common.DbCommand = DBconn.CreateCommand
            Dim DBReader As Common.DbDataReader
            Dim strBuild As StringBuilder = New StringBuilder
            Dim iData As New returnData
            Dim dataList As New List(Of returnData)

            DBcmd.Connection = DBconn
            DBcmd.CommandType = CommandType.Text

            ' Each row contributes purchaseAmount minus discountAmount, with a null discount taken
            ' as 0. That amount is negated when tranAction equals the first ?, which is bound to
            ' "Return". Example: an Issue of 50 with discount 5 adds 45, and a Return of 20 with
            ' no discount adds -20, so the group totals 25. countA counts both rows, giving 2,
            ' because the count ignores sign.
            strBuild.Append("SELECT count(*) as countA ,sum(case when tranAction =? then ( purchaseAmount - isnull([discountAmount],0) ) * -1 else (purchaseAmount - isnull([discountAmount],0))  end ) as purchaseAmount ,[paymentType]")
            ' Tips and discounts get the same sign rule: a Return row subtracts its tipAmount and
            ' its discount (null discount as 0) from the group totals.
            strBuild.Append(" , sum (case when tranAction =? then tipAmount * -1 else tipAmount end ) as tipAmount ")
            strBuild.Append(" , sum (case when tranAction =? then isnull([discountAmount],0) * -1 else isnull([discountAmount],0) end ) as discountAmount ")
            strBuild.Append(" FROM [giftCardPos].[dbo].[giftCardTranPos]  where invoiceTime between ? and ? ")

            ' These three parameters bind to the ? placeholders inside the CASE expressions of the
            ' SELECT list. Those come before the two invoiceTime ? in the WHERE clause, so they
            ' must be added first.
            cmdParameterAdd("@tranAction", DbType.String, "Return", DBcmd)
            cmdParameterAdd("@tranAction1", DbType.String, "Return", DBcmd)
            cmdParameterAdd("@tranAction2", DbType.String, "Return", DBcmd)
            cmdParameterAdd("@invoiceTime", DbType.DateTime, initStartTime, DBcmd)
            cmdParameterAdd("@invoiceTime3", DbType.DateTime, initStopTime, DBcmd)

            ' Only rows whose tranAction is exactly one of these three literal values are summed.
            ' Rows with any other action, such as Add or Sale, are left out of this summary.
            strBuild.Append(" and (tranAction = ? or tranAction = ? or tranAction = ? )")
            cmdParameterAdd("@tranAction4", DbType.String, "Issue", DBcmd)
            cmdParameterAdd("@tranAction5", DbType.String, "Redim", DBcmd)
            cmdParameterAdd("@tranAction6", DbType.String, "Return", DBcmd)

            If initTerminalNo <> -1 Then
                strBuild.Append(" and [terminal] = ?")
                cmdParameterAdd("@terminal", DbType.Int32, initTerminalNo, DBcmd)
            End If

            If initEmployeeID <> "" Then
                strBuild.Append(" and [operatorByID] = ?")
                cmdParameterAdd("@operatorByID", DbType.String, initEmployeeID, DBcmd)
            End If

            If initStoreID <> "" Then
                strBuild.Append(" and [storeID] = ?")
                cmdParameterAdd("@storeID", DbType.String, initStoreID, DBcmd)
            End If

            ' initSqlClause is appended verbatim after " and " and gets no parameter. It must
            ' therefore be a complete boolean SQL condition. Any ? inside it would shift the
            ' positional binding of the paymentType parameter that follows.
            If initSqlClause <> "" Then
                strBuild.Append(" and " & initSqlClause)
            End If

            ' With a payment type given, the grouping below can yield at most one row.
            If initPaymentType <> "" Then
                strBuild.Append(" and [paymentType] = ?")
                cmdParameterAdd("@paymentType", DbType.String, initPaymentType, DBcmd)
            End If


            ' Grouping gives one row per paymentType. There is no ORDER BY, so the list comes back
            ' in whatever order the database produces.
            strBuild.Append(" group by paymentType")

            DBcmd.CommandText = strBuild.ToString

            Dim currState As ConnectionState = DBconn.State
            Try
                If DBconn.State = ConnectionState.Closed Then
                    DBconn.Open()
                End If

                qualifyParameterDBCommand(DBcmd)

                DBReader = DBcmd.ExecuteReader(CommandBehavior.Default)


                While DBReader.Read()
                    iData = New returnData
                    ' Each row's purchase total already nets discounts and returns, and the
                    ' discount total is kept separately in vDiscount. CInt converts the row count
                    ' for vCount.
                    iData.vPurchaseAmount = valDB(DBReader("purchaseAmount"), 0)
                    iData.vPaymentType = DBReader("paymentType").ToString
                    iData.vCount = CInt(valDB(DBReader("countA"), 0))
                    iData.vDiscount = valDB(DBReader("discountAmount"), 0)
                    dataList.Add(iData)
                End While

                DBReader.Close()
            Catch ex As Exception
                ' On failure the caller gets an empty list, even if some groups were already read.
                dataList = New List(Of returnData)
                displayError(ex, errorType.sql, True, "", True)
            Finally
                If currState = ConnectionState.Closed Then DBconn.Close()
            End Try
            Return dataList
        End If
    End Function


    Public Function getSumGiftCardTransactionTypeSummary(ByVal initStartTime As Date, ByVal initStopTime As Date, Optional ByVal initTerminalNo As Integer = -1, Optional ByVal initEmployeeID As String = "", Optional ByVal initStoreID As String = "", Optional ByVal initTranActionType As String = "", Optional ByVal initSqlClause As String = "") As returnData
        ' Returns one returnData holding the row count and the purchase and discount totals for
        ' the range, optionally limited to a single tranAction value. Amounts are summed exactly
        ' as stored, with no sign change for returns. The host-service switch works as in the
        ' methods above.
        If restaurant.vTypeGiftCardHostService = 1 Then
            Return globleRewardHostServices.getSumGiftCardTransactionTypeSummaryWs(initStartTime, initStopTime, initTerminalNo, initEmployeeID, initStoreID, initTranActionType, initSqlClause)
        Else
            Dim DBconn As System.Data.Common.DbConnection = DBfactory.CreateConnection
            DBconn.ConnectionString = gftConString
            Dim DBcmd As Common.DbCommand = DBconn.CreateCommand
            Dim DBReader As Common.DbDataReader
            Dim strBuild As StringBuilder = New StringBuilder
            Dim iData As New returnData
            Dim dataList As New List(Of returnData)

            DBcmd.Connection = DBconn
            DBcmd.CommandType = CommandType.Text

            ' With no GROUP BY, this aggregate query always produces exactly one row, even when
            ' nothing matches. In that case countA is 0 and the sums are NULL, and those values
            ' reach valDB with 0 as its second argument.
            strBuild.Append("SELECT count(*) as countA ,sum([purchaseAmount]) as purchaseAmount,sum([tipAmount]) as tipAmount, sum(isnull(discountAmount,0)) as discountAmount " &
                            " FROM [giftCardPos].[dbo].[giftCardTranPos]  where invoiceTime between ? and ? ")
            cmdParameterAdd("@invoiceTime", DbType.DateTime, initStartTime, DBcmd)
            cmdParameterAdd("@invoiceTime1", DbType.DateTime, initStopTime, DBcmd)

            ' The tranAction ? sits right after the two invoiceTime placeholders, so its parameter
            ' is added here, before the terminal, operator and store parameters. An empty
            ' initTranActionType includes every action.
            If initTranActionType <> "" Then
                strBuild.Append(" and  tranAction = ? ")
                cmdParameterAdd("@tranAction", DbType.String, initTranActionType, DBcmd)
            End If
            If initTerminalNo <> -1 Then
                strBuild.Append(" and [terminal] = ?")
                cmdParameterAdd("@terminal", DbType.Int32, initTerminalNo, DBcmd)
            End If

            If initEmployeeID <> "" Then
                strBuild.Append(" and [operatorByID] = ?")
                cmdParameterAdd("@operatorByID", DbType.String, initEmployeeID, DBcmd)
            End If

            If initStoreID <> "" Then
                strBuild.Append(" and [storeID] = ?")
                cmdParameterAdd("@storeID", DbType.String, initStoreID, DBcmd)
            End If

            ' The raw clause comes last, so a ? inside it would have no matching parameter.
            If initSqlClause <> "" Then
                strBuild.Append(" and " & initSqlClause)
            End If

            DBcmd.CommandText = strBuild.ToString

            Dim currState As ConnectionState = DBconn.State
            Try
                If DBconn.State = ConnectionState.Closed Then
                    DBconn.Open()
                End If

                qualifyParameterDBCommand(DBcmd)

                DBReader = DBcmd.ExecuteReader(CommandBehavior.Default)

                ' The loop runs once, for the single aggregate row, replacing the blank iData
                ' declared above with that row's values.
                While DBReader.Read()
                    iData = New returnData
                    iData.vPurchaseAmount = valDB(DBReader("purchaseAmount"), 0)
                    iData.vDiscount = valDB(DBReader("discountAmount"), 0)
                    iData.vCount = CInt(valDB(DBReader("countA"), 0))
                End While
                DBReader.Close()
            Catch ex As Exception
                ' On failure, iData is returned as it stood when the error happened. That is the
                ' blank returnData from the declaration if no row was read.
                dataList = New List(Of returnData)
                displayError(ex, errorType.sql, True, "", True)
            Finally
                If currState = ConnectionState.Closed Then DBconn.Close()
            End Try
            Return iData
        End If
    End Function

    Public Function getSumGiftCardTransactionAddValueSummary(ByVal initStartTime As Date, ByVal initStopTime As Date, Optional ByVal initTerminalNo As Integer = -1, Optional ByVal initEmployeeID As String = "", Optional ByVal initStoreID As String = "", Optional ByVal initSqlClause As String = "") As returnData
        ' Counts and totals the value-adding actions in the range: rows whose tranAction is Add,
        ' Issue or Redim, summed as stored. The result is a single returnData, with the same
        ' filters and host-service switch as the other summaries.
        If restaurant.vTypeGiftCardHostService = 1 Then
            Return globleRewardHostServices.getSumGiftCardTransactionAddValueSummaryWs(initStartTime, initStopTime, initTerminalNo, initEmployeeID, initStoreID, initSqlClause)
        Else
            Dim DBconn As System.Data.Common.DbConnection = DBfactory.CreateConnection
            DBconn.ConnectionString = gftConString
            Dim DBcmd As Common.DbCommand = DBconn.CreateCommand
            Dim DBReader As Common.DbDataReader
            Dim strBuild As StringBuilder = New StringBuilder
            Dim iData As New returnData
            Dim dataList As New List(Of returnData)

            DBcmd.Connection = DBconn
            DBcmd.CommandType = CommandType.Text

            ' As in the transaction-type summary, this aggregate without GROUP BY always yields
            ' one row, with count 0 and NULL sums when nothing matches.
            strBuild.Append("SELECT count(*) as countA ,sum([purchaseAmount]) as purchaseAmount,sum([tipAmount]) as tipAmount " &
                            "FROM [giftCardPos].[dbo].[giftCardTranPos]  where invoiceTime between ? and ? ")
            cmdParameterAdd("@invoiceTime", DbType.DateTime, initStartTime, DBcmd)
            cmdParameterAdd("@invoiceTime1", DbType.DateTime, initStopTime, DBcmd)

            ' The action list is appended before the optional filters, so its three parameters
            ' bind right after the two invoiceTime values and before terminal, operator and store.
            strBuild.Append(" and  (tranAction = ? or tranAction = ? or tranAction = ? ) ")
            cmdParameterAdd("@tranAction", DbType.String, "Add", DBcmd)
            cmdParameterAdd("@tranAction2", DbType.String, "Issue", DBcmd)
            cmdParameterAdd("@tranAction3", DbType.String, "Redim", DBcmd)

            If initTerminalNo <> -1 Then
                strBuild.Append(" and [terminal] = ?")
                cmdParameterAdd("@terminal", DbType.Int32, initTerminalNo, DBcmd)
            End If

            If initEmployeeID <> "" Then
                strBuild.Append(" and [operatorByID] = ?")
                cmdParameterAdd("@operatorByID", DbType.String, initEmployeeID, DBcmd)
            End If

            If initStoreID <> "" Then
                strBuild.Append(" and [storeID] = ?")
                cmdParameterAdd("@storeID", DbType.String, initStoreID, DBcmd)
            End If
            ' initSqlClause is added as raw SQL after every parameterized filter and must be a
            ' complete condition.
            If initSqlClause <> "" Then
                strBuild.Append(" and " & initSqlClause)
            End If
            DBcmd.CommandText = strBuild.ToString

            Dim currState As ConnectionState = DBconn.State
            Try
                If DBconn.State = ConnectionState.Closed Then
                    DBconn.Open()
                End If

                qualifyParameterDBCommand(DBcmd)

                DBReader = DBcmd.ExecuteReader(CommandBehavior.Default)

                While DBReader.Read()
                    iData = New returnData
                    ' Only the purchase total and the count are copied into the result. Tips and
                    ' discounts are not carried into the returnData here.
                    iData.vPurchaseAmount = valDB(DBReader("purchaseAmount"), 0)
                    iData.vCount = CInt(valDB(DBReader("countA"), 0))
                End While
                DBReader.Close()
            Catch ex As Exception
                dataList = New List(Of returnData)
                displayError(ex, errorType.sql, True, "", True)
            Finally
                If currState = ConnectionState.Closed Then DBconn.Close()
            End Try
            ' If the query fails, the result is the blank returnData from the declaration, or
            ' whatever was assigned before the error.
            Return iData
        End If
    End Function

    Public Function getSumGiftCardTransactionRedeemOrMinusValueSummary(ByVal initStartTime As Date, ByVal initStopTime As Date, Optional ByVal initTerminalNo As Integer = -1, Optional ByVal initEmployeeID As String = "", Optional ByVal initStoreID As String = "", Optional ByVal initSqlClause As String = "") As returnData
        ' Counts and totals the deducting actions in the range: rows whose tranAction is Return or
        ' Sale. Unlike the per-payment summary, a Return is not negated here; its purchaseAmount
        ' is added as stored. For example, a Sale of 30 and a Return of 10 give a total of 40 and
        ' a count of 2.
        If restaurant.vTypeGiftCardHostService = 1 Then
            Return globleRewardHostServices.getSumGiftCardTransactionRedeemOrMinusValueSummaryWs(initStartTime, initStopTime, initTerminalNo, initEmployeeID, initStoreID, initSqlClause)
        Else
            Dim DBconn As System.Data.Common.DbConnection = DBfactory.CreateConnection
            DBconn.ConnectionString = gftConString
            Dim DBcmd As Common.DbCommand = DBconn.CreateCommand
            Dim DBReader As Common.DbDataReader
            Dim strBuild As StringBuilder = New StringBuilder
            Dim iData As New returnData
            Dim dataList As New List(Of returnData)

            DBcmd.Connection = DBconn
            DBcmd.CommandType = CommandType.Text

            strBuild.Append("SELECT count(*) as countA ,sum([purchaseAmount]) as purchaseAmount,sum([tipAmount]) as tipAmount " &
                            "FROM [giftCardPos].[dbo].[giftCardTranPos]  where invoiceTime between ? and ? ")
            cmdParameterAdd("@invoiceTime", DbType.DateTime, initStartTime, DBcmd)
            cmdParameterAdd("@invoiceTime1", DbType.DateTime, initStopTime, DBcmd)

            ' These two action parameters must directly follow the two invoiceTime parameters to
            ' match the positional placeholders.
            strBuild.Append(" and  (tranAction = ? or tranAction = ? )")
            cmdParameterAdd("@tranAction", DbType.String, "Return", DBcmd)
            cmdParameterAdd("@tranAction2", DbType.String, "Sale", DBcmd)

            If initTerminalNo <> -1 Then
                strBuild.Append(" and [terminal] = ?")
                cmdParameterAdd("@terminal", DbType.Int32, initTerminalNo, DBcmd)
            End If

            If initEmployeeID <> "" Then
                strBuild.Append(" and [operatorByID] = ?")
                cmdParameterAdd("@operatorByID", DbType.String, initEmployeeID, DBcmd)
            End If

            If initStoreID <> "" Then
                strBuild.Append(" and [storeID] = ?")
                cmdParameterAdd("@storeID", DbType.String, initStoreID, DBcmd)
            End If

            If initSqlClause <> "" Then
                strBuild.Append(" and " & initSqlClause)
            End If
            DBcmd.CommandText = strBuild.ToString

            Dim currState As ConnectionState = DBconn.State
            Try
                If DBconn.State = ConnectionState.Closed Then
                    DBconn.Open()
                End If

                qualifyParameterDBCommand(DBcmd)

                DBReader = DBcmd.ExecuteReader(CommandBehavior.Default)

                While DBReader.Read()
                    iData = New returnData
                    ' A single aggregate row is read, so iData ends up holding the totals for all
                    ' matching rows.
                    iData.vPurchaseAmount = valDB(DBReader("purchaseAmount"), 0)
                    iData.vCount = CInt(valDB(DBReader("countA"), 0))
                End While
                DBReader.Close()
            Catch ex As Exception
                dataList = New List(Of returnData)
                displayError(ex, errorType.sql, True, "", True)
            Finally
                If currState = ConnectionState.Closed Then DBconn.Close()
            End Try
            Return iData
        End If
    End Function
    Public Function getAllItemDeduct(ByVal initType As Integer, Optional ByVal initSearchID As String = "") As List(Of itemDeduct)
        ' Lists itemDeduct rows of one type from the customerPos database through cusConString,
        ' optionally only those whose itemID contains the search text. This method has no
        ' host-service branch and always queries the database directly.
        Dim DBconn As System.Data.Common.DbConnection = DBfactory.CreateConnection
        DBconn.ConnectionString = cusConString
        Dim DBcmd As Common.DbCommand = DBconn.CreateCommand
        Dim DBReader As Common.DbDataReader
        Dim iData As New itemDeduct(0)
        Dim dataList As New List(Of itemDeduct)

        DBcmd.Connection = DBconn
        DBcmd.CommandType = CommandType.Text

        ' The type filter is always applied. Unlike the gift-card methods, there is no sentinel
        ' that returns every type.
        DBcmd.CommandText = "SELECT *  FROM [customerPos].[dbo].[itemDeduct] where type = ? "
        cmdParameterAdd("@type", DbType.Int32, initType, DBcmd)

        If initSearchID <> "" Then
            DBcmd.CommandText &= " and itemID like ? "
            ' The search text is wrapped in % on both sides, so "12" matches item IDs such as
            ' "A123" and "120". Any % or _ typed into the search text also acts as a LIKE
            ' wildcard.
            cmdParameterAdd("@itemID", DbType.String, "%" & initSearchID & "%", DBcmd)
        End If

        Dim currState As ConnectionState = DBconn.State
        Try
            If DBconn.State = ConnectionState.Closed Then
                DBconn.Open()
            End If

            qualifyParameterDBCommand(DBcmd)

            DBReader = DBcmd.ExecuteReader(CommandBehavior.Default)
            While DBReader.Read()
                ' Each row gets a new itemDeduct built with argument 0 before its fields are
                ' filled, so the list never shares one instance across rows.
                iData = New itemDeduct(0)
                iData.vID = DBReader("ID").ToString
                iData.vItemID = DBReader("itemID").ToString
                ' Columns assigned without ToString, including amount, the times, isPercentage,
                ' itemDescription, the use counts, type and terminalNo, need a value. A DBNull in
                ' one of them ends in the Catch with an empty list.
                iData.vAmount = DBReader("amount")
                iData.vAmountRate = DBReader("amountRate")
                iData.vExpireTime = DBReader("expireTime")
                iData.vInvoiceTime = DBReader("invoiceTime")
                iData.vIsPercentage = DBReader("isPercentage")
                iData.vIssueTime = DBReader("issueTime")
                iData.vItemDescription = DBReader("itemDescription")
                iData.vNumOfUse = DBReader("numOfUse")
                iData.vTotalUse = DBReader("totalUse")
                iData.vType = DBReader("type")
                iData.vOperatorByID = DBReader("operatorByID").ToString
                iData.vOperatorByName = DBReader("operatorByName").ToString
                iData.vTerminalNo = DBReader("terminalNo")
                iData.vStoreID = DBReader("storeID").ToString
                iData.vFirstName = DBReader("firstName").ToString
                iData.vLastName = DBReader("lastName").ToString
                iData.vBussinessName = DBReader("businessName").ToString
                iData.vStreetNumber = DBReader("streetNumber").ToString
                iData.vStreetName = DBReader("streetName").ToString
                iData.vAptNo = DBReader("apartmentNo").ToString
                iData.vAddress = DBReader("address").ToString
                iData.vCity = DBReader("city").ToString
                iData.vState = DBReader("state").ToString
                iData.vZip = DBReader("zip").ToString
                iData.vEmail = DBReader("email").ToString
                iData.vPhoneNo = DBReader("phoneNo").ToString
                iData.vPhoneNoExtension = DBReader("phoneNoExtension").ToString
                iData.vRemark = DBReader("remark").ToString
                dataList.Add(iData)
            End While
            DBReader.Close()
        Catch ex As Exception
            ' An error anywhere returns an empty list, so a failure looks the same as a type with
            ' no rows.
            dataList = New List(Of itemDeduct)
            displayError(ex, errorType.sql, True, "", True)
        Finally
            If currState = ConnectionState.Closed Then DBconn.Close()
        End Try
        Return dataList
    End Function

    ''' <summary>
    ''' Reports whether an itemDeduct row exists. With initID empty, the lookup is by itemID and
    ''' type together. With initID given, only ID is matched, and initItemID and initType are
    ''' ignored.
    ''' </summary>
    Public Function isItemDeductExist(ByVal initItemID As String, ByVal initType As Integer, Optional ByVal initID As String = "") As Boolean
        Dim DBconn As System.Data.Common.DbConnection = DBfactory.CreateConnection
        DBconn.ConnectionString = cusConString
        Dim DBcmd As Common.DbCommand = DBconn.CreateCommand
        Dim DBReader As Common.DbDataReader
        Dim iData As New itemDeduct(0)

        DBcmd.Connection = DBconn
        DBcmd.CommandType = CommandType.Text
        If initID = "" Then
            DBcmd.CommandText = "SELECT *  FROM [customerPos].[dbo].[itemDeduct] where itemID = ? and type = ?"
            cmdParameterAdd("@itemID", DbType.String, initItemID, DBcmd)
            cmdParameterAdd("@type", DbType.Int32, initType, DBcmd)
        Else
            DBcmd.CommandText = "SELECT ID  FROM [customerPos].[dbo].[itemDeduct] where ID = ?"
            cmdParameterAdd("@ID", DbType.String, initID, DBcmd)
        End If


        Dim currState As ConnectionState = DBconn.State
        Try
            If DBconn.State = ConnectionState.Closed Then
                DBconn.Open()
            End If

            qualifyParameterDBCommand(DBcmd)

            DBReader = DBcmd.ExecuteReader(CommandBehavior.Default)
            ' The function's return variable starts as False. Any row read sets it to True, so
            ' zero rows yield False and one or more rows yield True.
            While DBReader.Read()
                isItemDeductExist = True
            End While
            DBReader.Close()
        Catch ex As Exception
            ' A query failure returns False after reporting the error, the same answer as a row
            ' that does not exist.
            isItemDeductExist = False
            displayError(ex, errorType.sql, True, "", True)
        Finally
            ' As in the other methods, the connection is closed here only if it was closed on
            ' entry.
            If currState = ConnectionState.Closed Then DBconn.Close()
        End Try
    End Function


End Class

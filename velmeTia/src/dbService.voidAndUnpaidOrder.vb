' Builds and runs parameterized SQL against the transaction and customer databases for void and
' unpaid summaries, order and customer lookups, and table bookkeeping. Each method creates its own
' command from DBfactory and appends SQL text with positional ? markers. It adds matching
' parameters through cmdParameterAdd in the same order, passes the command to
' qualifyParameterDBCommand, then reads rows into returnData, customerInfo, strings or a success
' flag. The connection is opened only if it was closed, and Finally closes it only in that case.
' On a caught exception the methods return an empty list, an empty string or False; most also
' report it through displayError, but the customer search and auto-send lookups do not.
Imports System.Data.Common
Imports System.Text
Imports Newtonsoft.Json
Imports System.Text.RegularExpressions
Partial Public Class dbService

    ''' <summary>
    ''' Returns four summary rows labelled Check Voided, Dish Voided, Sub Dish Voided and Split
    ''' &amp; Combine Check, built as one UNION of four aggregate SELECTs. isInvoiceTime picks
    ''' whether invoiceOrderTime or checkInTime is compared to the window. -1 and empty strings
    ''' switch off the terminal, employee and store filters. Each branch is an aggregate with no
    ''' GROUP BY, so it yields one row even when nothing matches, with a count of 0 and a NULL sum.
    ''' The distinct labels keep UNION from merging any rows.
    ''' </summary>
    Public Function voidForOrder(initStartTime As Date, initStopTime As Date, Optional initTerminalNo As Integer = -1, Optional initEmployeeID As String = "", Optional isInvoiceTime As Boolean = False, Optional initStoreID As String = "") As List(Of returnData)
        Dim cnn As DbConnection = DBfactory.CreateConnection
        cnn.ConnectionString = trnConString
        Dim cmd As DbCommand = cnn.CreateCommand
        Dim dr As DbDataReader
        Dim sql As StringBuilder = New StringBuilder
        Dim vReturn As New List(Of returnData)

        ' Allows 90 seconds for the four-way union; the other methods in this class leave the
        ' command timeout at the provider default.
        cmd.CommandTimeout = 90

        cmd.Connection = cnn
        cmd.CommandType = CommandType.Text
        'order
        sql.Append("SELECT 'Check Voided' as Name ,count(*) as Counts,sum([total]) as total FROM [transactionPos].[dbo].[order]")
        ' The same time-column choice is repeated in every branch so all four aggregates cover the
        ' same window.
        If isInvoiceTime Then
            sql.Append(" where [invoiceOrderTime] BETWEEN ? AND ?")
        Else
            sql.Append(" where [checkInTime] BETWEEN ? AND ?")
        End If
        ' A plain voided check is one with orderStatus Void and splitStatus none; voided split,
        ' multi-pay and combined checks are counted separately in the last branch.
        sql.Append(" and [orderStatus] = ? ")
        sql.Append(" and [splitStatus] = ? ")
        ' The optional filter clauses must be appended in the same terminal, employee, store order
        ' as the parameters added below, because ? markers bind by position.
        If initTerminalNo <> -1 Then
            sql.Append(" and [terminalNo] = ?")
        End If
        If initEmployeeID <> "" Then
            sql.Append(" and [initialOrderBy] = ?")
        End If
        If initStoreID <> "" Then
            sql.Append(" and [storeID] = ?")
        End If
        sql.Append(" union")
        'order dish
        sql.Append(" SELECT 'Dish Voided' as Name, count(*) Counts,sum([price]) as total")
        ' Counts and sums price over dish rows with deletedStatus above zero; the inner join keeps
        ' only dishes whose orderID has a row in order.
        sql.Append(" FROM [transactionPos].[dbo].[orderDish] as dishTable inner join [transactionPos].[dbo].[order] as orderTable")
        sql.Append(" on dishTable.orderID = orderTable.orderID ")

        If isInvoiceTime Then
            sql.Append(" where [invoiceOrderTime] BETWEEN ? AND ? and dishTable.deletedStatus > 0 ")
        Else
            sql.Append(" where [checkInTime] BETWEEN ? AND ? and dishTable.deletedStatus > 0 ")
        End If

        ' The filters are repeated because each SELECT in the UNION carries its own WHERE clause.
        If initTerminalNo <> -1 Then
            sql.Append(" and [terminalNo] = ?")
        End If
        If initEmployeeID <> "" Then
            sql.Append(" and [initialOrderBy] = ?")
        End If
        If initStoreID <> "" Then
            sql.Append(" and [storeID] = ?")
        End If


        sql.Append(" union")
        'order subDish
        sql.Append(" SELECT 'Sub Dish Voided' as Name, count(*) as Counts,sum(dishSubTable.[price]) as total")
        ' Sub-dishes reach the order through their dish, so a two-step join is needed. Only the
        ' sub-dish row's own deletedStatus is tested, not that of its parent dish.
        sql.Append(" FROM [transactionPos].[dbo].[orderSubDish] as dishSubTable inner join [transactionPos].[dbo].[orderDish] as dishTable")
        sql.Append(" on dishSubTable.orderDishID = dishTable.orderDishID inner join [transactionPos].[dbo].[order] as orderTable")
        sql.Append(" on dishTable.orderID = orderTable.orderID")

        If isInvoiceTime Then
            sql.Append(" where [invoiceOrderTime] BETWEEN ? AND ? and dishSubTable.deletedStatus > 0 ")
        Else
            sql.Append(" where [checkInTime] BETWEEN ? AND ? and dishSubTable.deletedStatus > 0 ")
        End If

        If initTerminalNo <> -1 Then
            sql.Append(" and [terminalNo] = ?")
        End If
        If initEmployeeID <> "" Then
            sql.Append(" and [initialOrderBy] = ?")
        End If
        If initStoreID <> "" Then
            sql.Append(" and [storeID] = ?")
        End If

        'move&combine
        sql.Append(" union ")
        ' Voided orders whose splitStatus is moneySplit, multiPay or combine land here. Each pair
        ' in the OR takes its own orderStatus and splitStatus parameter, six markers in all.
        sql.Append("SELECT 'Split & Combine Check' as Name ,count(*) as Counts,sum([total]) as total FROM [transactionPos].[dbo].[order]")
        If isInvoiceTime Then
            sql.Append(" where [invoiceOrderTime] BETWEEN ? AND ?")
        Else
            sql.Append(" where [checkInTime] BETWEEN ? AND ?")
        End If
        sql.Append(" and ( ([orderStatus] = ? and [splitStatus] = ?)  or ([orderStatus] = ? and [splitStatus] = ?) or ([orderStatus] = ? and [splitStatus] = ?) ) ")
        If initTerminalNo <> -1 Then
            sql.Append(" and [terminalNo] = ?")
        End If
        If initEmployeeID <> "" Then
            sql.Append(" and [initialOrderBy] = ?")
        End If
        If initStoreID <> "" Then
            sql.Append(" and [storeID] = ?")
        End If

        'order
        If isInvoiceTime Then
            ' Parameters are added branch by branch in exactly the order the ? markers appear in
            ' the SQL. There are 16 fixed markers plus 4 for each enabled filter: with terminal
            ' and store set, that is 16 + 4 + 4 = 24.
            cmdParameterAdd("@invoiceOrderTime", DbType.DateTime, initStartTime, cmd)
            cmdParameterAdd("@invoiceOrderTime1", DbType.DateTime, initStopTime, cmd)
        Else
            cmdParameterAdd("@checkInTime", DbType.DateTime, initStartTime, cmd)
            cmdParameterAdd("@checkInTime2", DbType.DateTime, initStopTime, cmd)
        End If
        cmdParameterAdd("@orderStatus", DbType.String, "Void", cmd)
        ' splitStatus.none is passed as Int32, so the column is compared with the enum's integer
        ' value.
        cmdParameterAdd("@splitStatus", DbType.Int32, splitStatus.none, cmd)
        If initTerminalNo <> -1 Then
            cmdParameterAdd("@terminalNo", DbType.Int32, initTerminalNo, cmd)
        End If
        If initEmployeeID <> "" Then
            cmdParameterAdd("@initialOrderBy", DbType.String, initEmployeeID, cmd)
        End If
        If initStoreID <> "" Then
            cmdParameterAdd("@storeID", DbType.String, initStoreID, cmd)
        End If
        'orderDish
        If isInvoiceTime Then
            ' The numeric suffixes only keep each parameter name distinct within the command;
            ' binding still follows the order of addition.
            cmdParameterAdd("@invoiceOrderTime3", DbType.DateTime, initStartTime, cmd)
            cmdParameterAdd("@invoiceOrderTime4", DbType.DateTime, initStopTime, cmd)
        Else
            cmdParameterAdd("@checkInTime5", DbType.DateTime, initStartTime, cmd)
            cmdParameterAdd("@checkInTime6", DbType.DateTime, initStopTime, cmd)
        End If

        If initTerminalNo <> -1 Then
            cmdParameterAdd("@terminalNo7", DbType.Int32, initTerminalNo, cmd)
        End If
        If initEmployeeID <> "" Then
            cmdParameterAdd("@initialOrderBy8", DbType.String, initEmployeeID, cmd)
        End If
        If initStoreID <> "" Then
            cmdParameterAdd("@storeID9", DbType.String, initStoreID, cmd)
        End If
        'orderSubDish 
        If isInvoiceTime Then
            cmdParameterAdd("@invoiceOrderTime10", DbType.DateTime, initStartTime, cmd)
            cmdParameterAdd("@invoiceOrderTime11", DbType.DateTime, initStopTime, cmd)
        Else
            cmdParameterAdd("@checkInTime12", DbType.DateTime, initStartTime, cmd)
            cmdParameterAdd("@checkInTime13", DbType.DateTime, initStopTime, cmd)
        End If

        If initTerminalNo <> -1 Then
            cmdParameterAdd("@terminalNo14", DbType.Int32, initTerminalNo, cmd)
        End If
        If initEmployeeID <> "" Then
            cmdParameterAdd("@initialOrderBy15", DbType.String, initEmployeeID, cmd)
        End If
        If initStoreID <> "" Then
            cmdParameterAdd("@storeID16", DbType.String, initStoreID, cmd)

        End If
        'order+split
        If isInvoiceTime Then
            cmdParameterAdd("@invoiceOrderTime17", DbType.DateTime, initStartTime, cmd)
            cmdParameterAdd("@invoiceOrderTime18", DbType.DateTime, initStopTime, cmd)
        Else
            cmdParameterAdd("@checkInTime19", DbType.DateTime, initStartTime, cmd)
            cmdParameterAdd("@checkInTime20", DbType.DateTime, initStopTime, cmd)
        End If

        ' The three Void/split pairs follow the OR order in the SQL: moneySplit, then multiPay,
        ' then combine.
        cmdParameterAdd("@orderStatus21", DbType.String, "Void", cmd)
        cmdParameterAdd("@splitStatus22", DbType.Int32, splitStatus.moneySplit, cmd)

        cmdParameterAdd("@orderStatus23", DbType.String, "Void", cmd)
        cmdParameterAdd("@splitStatus24", DbType.Int32, splitStatus.multiPay, cmd)

        cmdParameterAdd("@orderStatus25", DbType.String, "Void", cmd)
        cmdParameterAdd("@splitStatus26", DbType.Int32, splitStatus.combine, cmd)

        If initTerminalNo <> -1 Then
            cmdParameterAdd("@terminalNo27", DbType.Int32, initTerminalNo, cmd)
        End If
        If initEmployeeID <> "" Then
            cmdParameterAdd("@initialOrderBy28", DbType.String, initEmployeeID, cmd)
        End If
        If initStoreID <> "" Then
            cmdParameterAdd("@storeID29", DbType.String, initStoreID, cmd)
        End If

        cmd.CommandText = sql.ToString

        Dim tmpData As returnData
        ' Remembering the prior state lets Finally close only a connection this method opened.
        Dim tmpState As ConnectionState = cnn.State
        Try
            If cnn.State = ConnectionState.Closed Then
                cnn.Open()
            End If
            qualifyParameterDBCommand(cmd)
            dr = cmd.ExecuteReader(CommandBehavior.Default)
            While dr.Read
                tmpData = New returnData
                With tmpData
                    .vCount = dr.Item("Counts")
                    ' A branch with no matching rows returns a NULL sum, which becomes 0 here;
                    ' count(*) is never NULL, so it is read directly.
                    If Convert.IsDBNull(dr.Item("total")) Then
                        .vTotal = 0
                    Else
                        .vTotal = dr.Item("total")
                    End If

                    .vNameID = dr.Item("Name")
                End With
                vReturn.Add(tmpData)
            End While
            dr.Close()
        Catch ex As Exception
            ' Rows already read are discarded on failure, so callers get either the full set of
            ' summaries or an empty list.
            vReturn = New List(Of returnData)
            displayError(ex, errorType.sql, True, "", True)
        Finally
            If (tmpState = ConnectionState.Closed) Then
                cnn.Close()
            End If
        End Try
        Return vReturn

    End Function


    ''' <summary>
    ''' Totals non-void orders whose paymentType is Unpaid within the checkInTime window, optionally
    ''' narrowed by terminal, employee, store and order type. Grouping by paymentType under an
    ''' equality filter on the same column yields at most one row. When nothing matches it yields
    ''' none, so callers get an empty list rather than a zero row. There is no invoice-time option
    ''' here; the window always uses checkInTime.
    ''' </summary>
    Public Function unPaidPayementType(initStartTime As Date, initStopTime As Date, Optional initTerminalNo As Integer = -1, Optional initEmployeeID As String = "", Optional initStoreID As String = "", Optional initOrderType As String = "") As List(Of returnData)
        Dim cnn As DbConnection = DBfactory.CreateConnection
        cnn.ConnectionString = trnConString
        Dim cmd As DbCommand = cnn.CreateCommand
        Dim dr As DbDataReader
        Dim sql As StringBuilder = New StringBuilder
        Dim vReturn As New List(Of returnData)

        cmd.Connection = cnn
        cmd.CommandType = CommandType.Text
        sql.Append("SELECT count(*) as numOfOrder,sum([total]) as totalAmount ,sum([tip]) as tip ,[paymentType],sum([miscCharge]) as miscCharge")
        sql.Append(" FROM [transactionPos].[dbo].[order]")
        sql.Append(" where [checkInTime] BETWEEN ? AND ?")
        ' Voided orders are excluded. Rows with a NULL orderStatus are excluded too, since the <>
        ' comparison is not true for NULL.
        sql.Append(" and [orderStatus] <> ? ")
        sql.Append(" and [paymentType] = ? ")
        If initTerminalNo <> -1 Then
            sql.Append(" and [terminalNo] = ?")
        End If
        If initEmployeeID <> "" Then
            sql.Append(" and [initialOrderBy] = ?")
        End If
        If initStoreID <> "" Then
            sql.Append(" and [storeID] = ?")
        End If
        If initOrderType <> "" Then
            sql.Append(" and [orderType] = ?")
        End If
        sql.Append(" group by [paymentType]")
        cmd.CommandText = sql.ToString

        ' Parameters go in marker order: the two dates, status and payment type, then each enabled
        ' optional filter in terminal, employee, store, order type order.
        cmdParameterAdd("@checkInTime", DbType.DateTime, initStartTime, cmd)
        cmdParameterAdd("@checkInTime1", DbType.DateTime, initStopTime, cmd)
        cmdParameterAdd("@orderStatus", DbType.String, "Void", cmd)
        cmdParameterAdd("@paymentType", DbType.String, "Unpaid", cmd)
        If initTerminalNo <> -1 Then
            cmdParameterAdd("@terminalNo", DbType.Int32, initTerminalNo, cmd)
        End If
        If initEmployeeID <> "" Then
            cmdParameterAdd("@initialOrderBy", DbType.String, initEmployeeID, cmd)
        End If
        If initStoreID <> "" Then
            cmdParameterAdd("@storeID", DbType.String, initStoreID, cmd)
        End If

        If initOrderType <> "" Then
            cmdParameterAdd("orderType", DbType.String, initOrderType, cmd)
        End If
        Dim tmpState As ConnectionState = cnn.State
        Dim tmpdata As returnData
        Try
            If cnn.State = ConnectionState.Closed Then
                cnn.Open()
            End If
            qualifyParameterDBCommand(cmd)
            dr = cmd.ExecuteReader(CommandBehavior.Default)
            While dr.Read
                tmpdata = New returnData
                tmpdata.vCount = dr.Item("numOfOrder")
                ' total and tip are assigned straight from the reader, while miscCharge goes
                ' through posCommonApi.valDB with 0 as its fallback argument.
                tmpdata.vTotal = dr.Item("totalAmount")
                tmpdata.vTip = dr.Item("tip")
                tmpdata.vNameID = dr.Item("paymentType")
                tmpdata.vMiscCharge = posCommonApi.valDB(dr.Item("miscCharge"), 0)
                vReturn.Add(tmpdata)
            End While
            dr.Close()
        Catch ex As Exception
            vReturn = New List(Of returnData)
            displayError(ex, errorType.sql, True, "", True)
        Finally
            If (tmpState = ConnectionState.Closed) Then
                cnn.Close()
            End If
        End Try
        Return vReturn

    End Function

    ''' <summary>
    ''' Finds the most recent order in the checkInTime window whose invoiceNo equals the given
    ''' number. It returns that orderID, or an empty string when none matches or the query fails.
    ''' invoiceNo is cast to money before comparing, so a stored value such as 0012 matches 12. Top
    ''' 1 with descending checkInTime picks the latest order when several share the number.
    ''' </summary>
    Public Function getOrderID(initInvoiceNo As Double, initStartTime As Date, initStopTime As Date) As String
        Dim cnn As DbConnection = DBfactory.CreateConnection
        cnn.ConnectionString = trnConString
        Dim cmd As DbCommand = cnn.CreateCommand
        Dim dr As DbDataReader
        Dim vReturn As String = ""

        cmd.Connection = cnn
        cmd.CommandType = CommandType.Text
        cmd.CommandText = "SELECT Top 1 [orderID] FROM [transactionPos].[dbo].[order] where cast([invoiceNo] as money) = ? and  checkInTime between ? and ? "
        cmd.CommandText = cmd.CommandText & " order by checkInTime desc"
        cmdParameterAdd("@invoiceNo", DbType.Double, initInvoiceNo, cmd)
        cmdParameterAdd("@checkInTime", DbType.DateTime, initStartTime, cmd)
        cmdParameterAdd("@checkInTime1", DbType.DateTime, initStopTime, cmd)
        Dim tmpState As ConnectionState = cnn.State
        Try
            If cnn.State = ConnectionState.Closed Then
                cnn.Open()
            End If
            qualifyParameterDBCommand(cmd)
            dr = cmd.ExecuteReader(CommandBehavior.Default)
            ' Top 1 means this loop runs at most once.
            While dr.Read
                If Convert.IsDBNull(dr.Item("orderID")) Then
                    vReturn = ""
                Else
                    vReturn = dr.Item("orderID")
                End If
            End While
            dr.Close()
        Catch ex As Exception
            vReturn = ""
            displayError(ex, errorType.sql, True, "", True)
        Finally
            If (tmpState = ConnectionState.Closed) Then
                cnn.Close()
            End If
        End Try
        Return vReturn

    End Function

    ''' <summary>
    ''' Searches customerInfo in the customer database and maps each row to a customerInfo object. A
    ''' non-empty initPhoneNo switches to a phone prefix search ordered by numOfComing, capped at 10
    ''' rows. Otherwise matching uses either the address text or every field of initCusInfo, capped
    ''' at 50 rows. initTopNumer 0 applies the cap and -1 removes it. initType other than -1 adds a
    ''' type filter in both modes.
    ''' </summary>
    Public Function getSearchCusInfo(initCusInfo As customerInfo, Optional initPhoneNo As String = "", Optional initType As Integer = -1, Optional initTopNumer As Integer = 0, Optional initSearchText As String = "") As List(Of customerInfo)
        Dim cnn As DbConnection = DBfactory.CreateConnection
        cnn.ConnectionString = cusConString
        Dim cmd As DbCommand = cnn.CreateCommand
        Dim dr As DbDataReader
        Dim vReturn As customerInfo = New customerInfo
        Dim vReturnList As List(Of customerInfo) = New List(Of customerInfo)
        Dim sql As StringBuilder = New StringBuilder

        cmd.Connection = cnn
        cmd.CommandType = CommandType.Text
        If initPhoneNo = "" Then
            If initTopNumer = 0 Then
                sql.Append("SELECT Top 50 ")
            ElseIf initTopNumer = -1 Then
                sql.Append("SELECT ")
            End If
            sql.Append(" * FROM [customerPos].[dbo].[customerInfo] ")

            If initSearchText <> "" Then
                ' Street number, street name and apartment are joined with spaces, with NULL parts
                ' treated as empty. A search for Main therefore finds 12 Main St 3B, because the
                ' search text may appear anywhere in the joined string.
                sql.Append(" Where isnull([streetNumber],'') + ' ' + isnull([streetName],'') + ' ' + isnull([apartmentNo],'')  like ? ")
                cmdParameterAdd("@address", DbType.String, "%" + initSearchText + "%", cmd)
            Else
                ' Each field is wrapped in % on both sides, so an empty field in initCusInfo
                ' matches any non-NULL value. A row with NULL in any of these ten columns cannot
                ' match, because LIKE on NULL is not true.
                sql.Append(" Where [firstName] like ? and [lastName] like ? and [streetNumber] like ? and")
                sql.Append(" [streetName] like ? and [address] like ? and [city] like ? and")
                sql.Append(" [state] like ? and [zip] like ? and [phoneNo] like ? and [email] like ? ")

                With initCusInfo
                    cmdParameterAdd("@firstName", DbType.String, "%" + .vFirstName + "%", cmd)
                    cmdParameterAdd("@lastName", DbType.String, "%" + .vLastName + "%", cmd)
                    cmdParameterAdd("@streetNumber", DbType.String, "%" + .vStreetNumber + "%", cmd)
                    cmdParameterAdd("@streetName", DbType.String, "%" + .vStreetName + "%", cmd)
                    cmdParameterAdd("@address", DbType.String, "%" + .vAddress + "%", cmd)
                    cmdParameterAdd("@city", DbType.String, "%" + .vCity + "%", cmd)
                    cmdParameterAdd("@state", DbType.String, "%" + .vState + "%", cmd)
                    cmdParameterAdd("@zip", DbType.String, "%" + .vZip + "%", cmd)
                    cmdParameterAdd("@phoneNo", DbType.String, "%" + .vPhoneNo + "%", cmd)
                    cmdParameterAdd("@email", DbType.String, "%" + .vEmail + "%", cmd)

                End With
            End If


            If initType <> -1 Then
                ' NULL type is treated as 0, so initType 0 also finds customers with no type set.
                sql.Append(" and isnull([type],0) = ?")
                cmdParameterAdd("@type", DbType.Int32, initType, cmd)
            End If

            cmd.CommandText = sql.ToString

        Else

            If initTopNumer = 0 Then
                sql.Append("SELECT Top 10 ")
            ElseIf initTopNumer = -1 Then
                sql.Append("SELECT ")
            End If
            sql.Append(" * FROM [customerPos].[dbo].[customerInfo] ")

            sql.Append(" Where [phoneNo] like ?")
            ' Only a trailing % is added, making this a prefix match: 555 finds 5551234 but not
            ' 1555.
            cmdParameterAdd("@phoneNo1", DbType.String, initPhoneNo + "%", cmd)

            If initType <> -1 Then
                sql.Append(" and isnull([type],0) = ?")
                cmdParameterAdd("@type2", DbType.Int32, initType, cmd)
            End If

            ' The most frequent visitors come first; the field and address searches have no ORDER
            ' BY, so their row order is left to the database.
            sql.Append(" order by numOfComing Desc")
            cmd.CommandText = sql.ToString
        End If
        Dim tmpState As ConnectionState = cnn.State
        Try
            If cnn.State = ConnectionState.Closed Then
                cnn.Open()
            End If
            qualifyParameterDBCommand(cmd)
            dr = cmd.ExecuteReader(CommandBehavior.Default)
            While dr.Read
                vReturn = New customerInfo
                With vReturn
                    .vCustomerID = dr.Item("customerID").ToString
                    .vFirstName = dr.Item("firstName").ToString
                    .vLastName = dr.Item("lastName").ToString
                    .vBussinessName = dr.Item("businessName").ToString
                    .vStreetNumber = dr.Item("streetNumber").ToString
                    .vStreetName = dr.Item("streetName").ToString
                    .vAptNo = dr.Item("apartmentNo").ToString
                    .vAddress = dr.Item("address").ToString
                    .vCity = dr.Item("city").ToString
                    .vState = dr.Item("state").ToString
                    .vZip = dr.Item("zip").ToString
                    .vPhoneNo = dr.Item("phoneNo").ToString
                    .vPhoneNoExtension = dr.Item("phoneNoExtension").ToString
                    ' amountYTD, the dates, points and discountRate are assigned without a DBNull
                    ' check, so a value that fails to convert ends the read in the outer Catch.
                    .vAmountYTD = dr.Item("amountYTD")
                    .vFirstComingDate = dr.Item("firstComingDate")
                    .vLastShowingUpDate = dr.Item("lastShowingUpDate")
                    .vComment = dr.Item("comment").ToString
                    .vPoints = dr.Item("points")
                    .vDiscountRate = dr.Item("discountRate")
                    .vEmail = dr.Item("email").ToString
                    .vCompanyName = dr.Item("companyName").ToString
                    .vVipID = dr.Item("vipID").ToString
                    .vRewardID = dr.Item("rewardID").ToString
                    .vNumOfComing = posCommonApi.valDB(dr.Item("numOfComing"), 0)
                    .vStrDiscount = dr.Item("strDiscount").ToString
                    .vDeliveryRemark = dr.Item("deliveryRemark").ToString
                    .vSecondPhoneNo = dr.Item("secondPhoneNo").ToString
                    .vType = CInt(posCommonApi.valDB(dr.Item("type"), 0))
                    ' Birthday is read inside its own Try, so a missing or unconvertible value
                    ' leaves the default and the row is still added.
                    Try
                        .vBirthday = dr.Item("birthday")
                    Catch ex As Exception

                    End Try
                End With
                vReturnList.Add(vReturn)
            End While
            dr.Close()
        Catch ex As Exception
            ' Errors here return an empty list without calling displayError.
            vReturnList = New List(Of customerInfo)
        Finally
            If (tmpState = ConnectionState.Closed) Then
                cnn.Close()
            End If
        End Try
        Return vReturnList

    End Function

    ''' <summary>
    ''' Lists orderIDs whose autoSendTime is at or before initSendTime, with isAutoSent true,
    ''' orderStatus Append and checkInTime in the window, optionally limited to one terminal. NULL
    ''' orderIDs are skipped. Any error yields an empty list without being reported.
    ''' </summary>
    Public Function getAutoSendOrderID(initSendTime As DateTime, initStartTime As Date, initStopTime As Date, Optional initTerminal As Integer = -1) As List(Of String)
        Dim cnn As DbConnection = DBfactory.CreateConnection
        cnn.ConnectionString = trnConString
        Dim cmd As DbCommand = cnn.CreateCommand
        Dim dr As DbDataReader
        Dim vReturn As List(Of String) = New List(Of String)

        cmd.Connection = cnn
        cmd.CommandType = CommandType.Text
        cmd.CommandText = "SELECT [orderID] FROM [transactionPos].[dbo].[order] WHERE [autoSendTime] <= ? and [isAutoSent] = ? and [checkInTime] BETWEEN ? AND ? and " &
                          "orderStatus = ?"
        cmdParameterAdd("@autoSendTime", DbType.DateTime, initSendTime, cmd)
        cmdParameterAdd("@isAutoSend", DbType.Boolean, True, cmd)
        cmdParameterAdd("@checkInTime", DbType.DateTime, initStartTime, cmd)
        cmdParameterAdd("@checkInTime1", DbType.DateTime, initStopTime, cmd)
        cmdParameterAdd("@orderStatus", DbType.String, "Append", cmd)

        ' The terminal marker is appended after the five fixed ones, so adding its parameter last
        ' keeps the positional order intact.
        If initTerminal <> -1 Then
            cmd.CommandText = cmd.CommandText & " and terminalNo = ? "
            cmdParameterAdd("@terminalNo", DbType.Int32, initTerminal, cmd)
        End If

        Dim tmpState As ConnectionState = cnn.State
        Try
            If cnn.State = ConnectionState.Closed Then
                cnn.Open()
            End If
            qualifyParameterDBCommand(cmd)
            dr = cmd.ExecuteReader(CommandBehavior.Default)
            While dr.Read
                If Not (Convert.IsDBNull(dr.Item("orderID"))) Then
                    vReturn.Add(dr.Item("orderID"))
                End If
            End While
            dr.Close()
        Catch ex As Exception
            vReturn = New List(Of String)
        Finally
            If (tmpState = ConnectionState.Closed) Then
                cnn.Close()
            End If
        End Try
        Return vReturn

    End Function

    ''' <summary>
    ''' Inserts one tableStatus row linking a table and section to an order, stamped with the time
    ''' of the call. Returns True only when exactly one row is affected. Any other count, or an
    ''' exception, gives False, and the exception is also reported through displayError.
    ''' </summary>
    Public Function addTableStatus(initTableID As String, initTableSection As String, initOrderID As String) As Boolean
        Dim sql As StringBuilder = New StringBuilder

        Dim cnn As DbConnection = DBfactory.CreateConnection
        cnn.ConnectionString = trnConString
        Dim cmd As DbCommand = cnn.CreateCommand

        cmd.CommandType = CommandType.Text
        cmd.Connection = cnn

        sql.Append("INSERT INTO [transactionPos].[dbo].[tableStatus]")
        sql.Append(" ([tableID],[orderID],[sectionID],[createDate]) VALUES (?,?,?,?)")

        ' Parameters follow the column list tableID, orderID, sectionID, createDate, not the
        ' argument order, which puts the section before the order.
        cmdParameterAdd("@tableID", DbType.String, initTableID, cmd)
        cmdParameterAdd("@orderID", DbType.String, initOrderID, cmd)
        cmdParameterAdd("@sectionID", DbType.String, initTableSection, cmd)
        ' Date.Now is the local machine time, not UTC.
        cmdParameterAdd("@creatDate", DbType.DateTime, Date.Now, cmd)

        cmd.CommandText = sql.ToString

        Dim vTmp As Boolean
        Dim tmpState As ConnectionState = cnn.State
        Try
            If cnn.State = ConnectionState.Closed Then
                cnn.Open()
            End If
            qualifyParameterDBCommand(cmd)
            If cmd.ExecuteNonQuery = 1 Then
                vTmp = True
            Else
                vTmp = False
            End If
        Catch ex As Exception
            vTmp = False
            displayError(ex, errorType.sql, True, "", True)
        Finally
            If (tmpState = ConnectionState.Closed) Then
                cnn.Close()
            End If
        End Try
        Return vTmp
    End Function
End Class

' Reads order totals, delivery-driver totals and credit card transactions from the transaction
' database, adds to a customer's visit count and spending, and turns the web-order customer table
' into CSV text. Each method creates its own connection from DBfactory and a connection string,
' builds SQL text with ? placeholders plus optional filters, and binds values through
' cmdParameterAdd in the same order. Every method calls qualifyParameterDBCommand after opening
' the connection and before executing the command. The connection state is recorded before
' opening, and Finally closes the connection only if it was closed at that point, which holds
' every time for these newly created connections. On an exception the catch passes the error to
' displayError, then the method returns a fresh empty result, False, or for the export whatever
' text was built so far.
Imports System.Net.Mail
Imports System.Text
Imports System.Drawing.Printing
Imports System.Data.Common

Partial Public Class dbService
    ''' <summary>
    ''' Sums the non-void orders whose type is typeOfOrder.webOrder and whose check-in time falls in
    ''' the inclusive BETWEEN range, and returns the order count and totals in one returnData. An
    ''' optional filter is applied only when it differs from its default: terminal -1 and empty
    ''' strings mean no filter. initSqlClause is appended as raw SQL after " and ", so it must be a
    ''' complete condition with no placeholders, because no parameter is added for it.
    ''' </summary>
    Public Function getTotalSaleForWebOrder(initStartTime As Date, initStopTime As Date, Optional initTerminalNo As Integer = -1, Optional initEmployeeID As String = "", Optional initStoreID As String = "", Optional initSqlClause As String = "") As returnData
        Dim DBConnection As DbConnection = DBfactory.CreateConnection()
        DBConnection.ConnectionString = trnConString
        Dim DBCommand As DbCommand = DBConnection.CreateCommand()
        Dim DBReader As DbDataReader
        Dim sqlCommand As New StringBuilder()

        Dim nReturn As New List(Of returnData)
        Dim nItem As New returnData

        DBCommand.Connection = DBConnection
        DBCommand.CommandType = CommandType.Text

        ' An aggregate with no GROUP BY always yields exactly one row, even when no order matches;
        ' then the count is 0 and each SUM is NULL, so every column is read through valDB with 0
        ' as the fallback.
        sqlCommand.Append("SELECT count(*) as numOfOrder,sum([total]) as totalAmount,sum([tip]) as tip,sum(miscCharge) as miscCharge,sum(tax) as tax,sum(deliveryFee) as deliveryFee")
        sqlCommand.Append(" FROM [transactionPos].[dbo].[order]")
        sqlCommand.Append(" where [checkInTime] BETWEEN ? AND ?")
        sqlCommand.Append(" and [orderStatus] <> ? ")
        sqlCommand.Append(" and [typeOrder] = ?")

        ' Each optional ? appended here has a matching cmdParameterAdd below, under the same
        ' condition and in the same order. The placeholders carry no names, so values are matched
        ' by position, and reordering one list without the other shifts every later value.
        If initTerminalNo <> -1 Then
            sqlCommand.Append(" and [terminalNo] = ?")
        End If
        If initEmployeeID <> "" Then
            sqlCommand.Append(" and [initialOrderBy] = ?")
        End If
        If initStoreID <> "" Then
            sqlCommand.Append(" and [storeID] = ?")
        End If
        If initSqlClause <> "" Then
            sqlCommand.Append(" and " & initSqlClause)
        End If

        DBCommand.CommandText = sqlCommand.ToString

        ' This order must match the placeholders: start, stop, excluded status, order type, then
        ' the optional filters. For example, with terminal 3 and store "S1" but no employee, the
        ' bound list is start, stop, "Void", webOrder, 3, "S1".
        cmdParameterAdd("@checkInTime", DbType.DateTime, initStartTime, DBCommand)
        cmdParameterAdd("@checkInTime1", DbType.DateTime, initStopTime, DBCommand)
        cmdParameterAdd("@orderStatus", DbType.String, "Void", DBCommand)

        cmdParameterAdd("@typeOrder", DbType.Int32, typeOfOrder.webOrder, DBCommand)

        If initTerminalNo <> -1 Then
            cmdParameterAdd("@terminalNo", DbType.Int32, initTerminalNo, DBCommand)
        End If
        If initEmployeeID <> "" Then
            cmdParameterAdd("@initialOrderBy", DbType.String, initEmployeeID, DBCommand)
        End If
        If initStoreID <> "" Then
            cmdParameterAdd("@storeID", DbType.String, initStoreID, DBCommand)
        End If

        ' Captured before Open, so Finally closes the connection only if this method opened it.
        Dim currentState As ConnectionState = DBConnection.State

        Try
            If DBConnection.State = ConnectionState.Closed Then DBConnection.Open()
            qualifyParameterDBCommand(DBCommand)
            DBReader = DBCommand.ExecuteReader(CommandBehavior.Default)
            ' With the single aggregate row this loop runs once; a fresh returnData is built for
            ' each row, so the last row read is the one returned.
            While DBReader.Read
                nItem = New returnData
                nItem.vCount = valDB(DBReader.Item("numOfOrder"), 0)
                nItem.vTotal = valDB(DBReader.Item("totalAmount"), 0)
                nItem.vTip = valDB(DBReader.Item("tip"), 0)
                nItem.vMiscCharge = valDB(DBReader.Item("miscCharge"), 0)
                nItem.vTax = valDB(DBReader.Item("tax"), 0)
                nItem.vDeliveryFee = valDB(DBReader.Item("deliveryFee"), 0)
            End While
            DBReader.Close()
        Catch ex As Exception
            ' On failure the caller gets a new returnData rather than a half-filled one, so the
            ' count and sums read as their defaults.
            nItem = New returnData
            displayError(ex, errorType.sql, True, "", True)
        Finally
            If currentState = ConnectionState.Closed Then DBConnection.Close()
        End Try

        Return nItem

    End Function
    ''' <summary>
    ''' Same query, filters and parameter order as getTotalSaleForWebOrder, differing only in the
    ''' order type bound to the fourth placeholder, so a change to one usually needs the same change
    ''' in the other.
    ''' </summary>
    Public Function getTotalSaleForSelfOrder(initStartTime As Date, initStopTime As Date, Optional initTerminalNo As Integer = -1, Optional initEmployeeID As String = "", Optional initStoreID As String = "", Optional initSqlClause As String = "") As returnData
        Dim DBConnection As DbConnection = DBfactory.CreateConnection()
        DBConnection.ConnectionString = trnConString
        Dim DBCommand As DbCommand = DBConnection.CreateCommand()
        Dim DBReader As DbDataReader
        Dim sqlCommand As New StringBuilder()

        Dim nReturn As New List(Of returnData)
        Dim nItem As New returnData

        DBCommand.Connection = DBConnection
        DBCommand.CommandType = CommandType.Text

        sqlCommand.Append("SELECT count(*) as numOfOrder,sum([total]) as totalAmount,sum([tip]) as tip,sum(miscCharge) as miscCharge,sum(tax) as tax,sum(deliveryFee) as deliveryFee")
        sqlCommand.Append(" FROM [transactionPos].[dbo].[order]")
        sqlCommand.Append(" where [checkInTime] BETWEEN ? AND ?")
        sqlCommand.Append(" and [orderStatus] <> ? ")
        sqlCommand.Append(" and [typeOrder] = ?")

        If initTerminalNo <> -1 Then
            sqlCommand.Append(" and [terminalNo] = ?")
        End If
        If initEmployeeID <> "" Then
            sqlCommand.Append(" and [initialOrderBy] = ?")
        End If
        If initStoreID <> "" Then
            sqlCommand.Append(" and [storeID] = ?")
        End If
        If initSqlClause <> "" Then
            sqlCommand.Append(" and " & initSqlClause)
        End If

        DBCommand.CommandText = sqlCommand.ToString

        cmdParameterAdd("@checkInTime", DbType.DateTime, initStartTime, DBCommand)
        cmdParameterAdd("@checkInTime1", DbType.DateTime, initStopTime, DBCommand)
        cmdParameterAdd("@orderStatus", DbType.String, "Void", DBCommand)

        ' The fourth positional value; it selects self orders instead of web orders.
        cmdParameterAdd("@typeOrder", DbType.Int32, typeOfOrder.selfOrder, DBCommand)

        If initTerminalNo <> -1 Then
            cmdParameterAdd("@terminalNo", DbType.Int32, initTerminalNo, DBCommand)
        End If
        If initEmployeeID <> "" Then
            cmdParameterAdd("@initialOrderBy", DbType.String, initEmployeeID, DBCommand)
        End If
        If initStoreID <> "" Then
            cmdParameterAdd("@storeID", DbType.String, initStoreID, DBCommand)
        End If

        Dim currentState As ConnectionState = DBConnection.State

        Try
            If DBConnection.State = ConnectionState.Closed Then DBConnection.Open()
            qualifyParameterDBCommand(DBCommand)
            DBReader = DBCommand.ExecuteReader(CommandBehavior.Default)
            While DBReader.Read
                nItem = New returnData
                nItem.vCount = valDB(DBReader.Item("numOfOrder"), 0)
                nItem.vTotal = valDB(DBReader.Item("totalAmount"), 0)
                nItem.vTip = valDB(DBReader.Item("tip"), 0)
                nItem.vMiscCharge = valDB(DBReader.Item("miscCharge"), 0)
                nItem.vTax = valDB(DBReader.Item("tax"), 0)
                nItem.vDeliveryFee = valDB(DBReader.Item("deliveryFee"), 0)
            End While
            DBReader.Close()
        Catch ex As Exception
            nItem = New returnData
            displayError(ex, errorType.sql, True, "", True)
        Finally
            If currentState = ConnectionState.Closed Then DBConnection.Close()
        End Try

        Return nItem

    End Function
    ''' <summary>
    ''' Returns one returnData per distinct assignDeliveryEmpID, holding that driver's summed total,
    ''' tip and delivery fee for non-void orders whose orderType is the string "Delivery".
    ''' isInvoiceTime switches the date range from check-in time to invoice time. Here
    ''' initEmployeeID filters on the assigned driver, not on who opened the order.
    ''' </summary>
    Public Function deliveryEmployeeSummary(initStartTime As Date, initStopTime As Date, Optional initTerminalNo As Integer = -1, Optional initEmployeeID As String = "", Optional isInvoiceTime As Boolean = False, Optional initStoreID As String = "") As List(Of returnData)
        Dim DBConnection As DbConnection = DBfactory.CreateConnection()
        DBConnection.ConnectionString = trnConString
        Dim DBCommand As DbCommand = DBConnection.CreateCommand()
        Dim DBReader As DbDataReader
        Dim sqlCommand As New StringBuilder()

        Dim nReturn As New List(Of returnData)
        Dim nItems As returnData

        DBCommand.Connection = DBConnection
        DBCommand.CommandType = CommandType.Text

        sqlCommand.Append("SELECT sum([tip]) as tip,sum([total]) as total, sum(deliveryFee) as deliveryFee, assignDeliveryEmpID")
        sqlCommand.Append(" FROM [transactionPos].[dbo].[order] as orderInfo")
        ' The same flag picks both this column and the pair of parameters added below, so either
        ' branch puts two date placeholders first.
        If isInvoiceTime Then
            sqlCommand.Append(" where [invoiceOrderTime] BETWEEN ? AND ?")
        Else
            sqlCommand.Append(" where [checkInTime] BETWEEN ? AND ?")
        End If

        sqlCommand.Append(" and [orderStatus] <> ? ")
        sqlCommand.Append(" and [orderType] = ? ")
        If initTerminalNo <> -1 Then
            sqlCommand.Append(" and [terminalNo] = ?")
        End If
        If initEmployeeID <> "" Then
            sqlCommand.Append(" and [assignDeliveryEmpID] = ?")
        End If
        If initStoreID <> "" Then
            sqlCommand.Append(" and [storeID] = ?")
        End If

        ' Grouping gives one row per driver; an empty result list means no delivery order matched.
        sqlCommand.Append(" group by assignDeliveryEmpID ")

        DBCommand.CommandText = sqlCommand.ToString

        ' The parameter names differ between branches, but only the position counts, so either
        ' branch fills the first two placeholders with start, then stop.
        If isInvoiceTime Then
            cmdParameterAdd("@invoiceOrderTime", DbType.DateTime, initStartTime, DBCommand)
            cmdParameterAdd("@invoiceOrderTime1", DbType.DateTime, initStopTime, DBCommand)
        Else
            cmdParameterAdd("@checkInTime", DbType.DateTime, initStartTime, DBCommand)
            cmdParameterAdd("@checkInTime2", DbType.DateTime, initStopTime, DBCommand)
        End If

        cmdParameterAdd("@orderStatus", DbType.String, "Void", DBCommand)

        cmdParameterAdd("@orderType", DbType.String, "Delivery", DBCommand)
        If initTerminalNo <> -1 Then
            cmdParameterAdd("@terminalNo", DbType.Int32, initTerminalNo, DBCommand)
        End If
        If initEmployeeID <> "" Then
            cmdParameterAdd("@assignDeliveryEmpID", DbType.String, initEmployeeID, DBCommand)
        End If
        If initStoreID <> "" Then
            cmdParameterAdd("@storeID", DbType.String, initStoreID, DBCommand)
        End If


        Dim currentState As ConnectionState = DBConnection.State

        Try
            If DBConnection.State = ConnectionState.Closed Then DBConnection.Open()
            qualifyParameterDBCommand(DBCommand)
            DBReader = DBCommand.ExecuteReader(CommandBehavior.Default)
            While DBReader.Read
                nItems = New returnData
                With nItems
                    .vTotal = valDB(DBReader.Item("total"), 0)
                    .vTip = valDB(DBReader.Item("tip"), 0)
                    ' A NULL driver column becomes "" through DBNull.ToString and is then labelled
                    ' "Unknown". NULL and empty-string IDs form separate groups, so the list can
                    ' hold two "Unknown" entries.
                    .vAssignDeliveryEmpID = DBReader.Item("assignDeliveryEmpID").ToString
                    If .vAssignDeliveryEmpID = "" Then
                        .vAssignDeliveryEmpID = "Unknown"
                    End If

                    .vDeliveryFee = valDB(DBReader.Item("deliveryFee"), 0)

                End With
                nReturn.Add(nItems)
            End While
            DBReader.Close()
        Catch ex As Exception
            ' Rows read before the failure are dropped; the caller receives an empty list.
            nReturn = New List(Of returnData)
            displayError(ex, errorType.sql, True, "", True)
        Finally
            If currentState = ConnectionState.Closed Then DBConnection.Close()
        End Try
        Return nReturn

    End Function
    ''' <summary>
    ''' Adds initNumOfComing to the customer's visit count and initTotalSpending to amountYTD, and
    ''' sets lastShowingUpDate to the local current time. It works on the customer database through
    ''' cusConString, not the transaction one. It returns True only when exactly one row changed: an
    ''' unknown customerID (0 rows), a duplicated ID (2 or more rows) and an exception all give
    ''' False.
    ''' </summary>
    Public Function updateCustomerRecord(initID As String, initNumOfComing As Double, initTotalSpending As Double) As Boolean
        Dim DBConnection As DbConnection = DBfactory.CreateConnection()
        DBConnection.ConnectionString = cusConString
        Dim DBCommand As DbCommand = DBConnection.CreateCommand()

        DBCommand.Connection = DBConnection
        DBCommand.CommandType = CommandType.Text

        ' isnull turns a NULL counter into 0 before adding, so a customer with numOfComing NULL
        ' and an increment of 1 ends with 1, not NULL. The increments are relative, so calling
        ' this twice for the same visit counts it twice.
        DBCommand.CommandText = "UPDATE [customerPos].[dbo].[customerInfo] SET [numOfComing] = isnull(numOfComing,0) + ? ,lastShowingUpDate = ? ,[amountYTD] = isnull(amountYTD,0) + ?  WHERE [customerID] = ? "
        cmdParameterAdd("@numOfComing", DbType.Double, initNumOfComing, DBCommand)
        cmdParameterAdd("@lastShowingUpDate", DbType.DateTime, Date.Now, DBCommand)
        cmdParameterAdd("@amountYTD", DbType.Double, CType(initTotalSpending, Double), DBCommand)
        cmdParameterAdd("@customerID", DbType.String, initID, DBCommand)


        Dim currentState As ConnectionState = DBConnection.State
        ' Left at its default False when the catch runs, and the method then returns that.
        Dim retUpdate As Boolean

        Try
            If DBConnection.State = ConnectionState.Closed Then DBConnection.Open()
            qualifyParameterDBCommand(DBCommand)
            If DBCommand.ExecuteNonQuery = 1 Then
                retUpdate = True
            Else
                retUpdate = False
            End If
        Catch ex As Exception
            displayError(ex, errorType.sql, True, "", True)
        Finally
            If currentState = ConnectionState.Closed Then DBConnection.Close()
        End Try

        Return retUpdate

    End Function
    ''' <summary>
    ''' Lists every credit card transaction row whose transactionTime is in the inclusive range,
    ''' mapped field by field into creditCardTran. initConString, when given, replaces trnConString,
    ''' so another database with the same table can be read. globleErrorMessage is cleared on entry
    ''' and set to "Error" on failure, so a caller can tell a failed read from an empty period,
    ''' since both return an empty list.
    ''' </summary>
    Public Function getAllCreditCardTran(initStartTime As Date, initStopTime As Date, Optional initConString As String = "", Optional initStoreID As String = "", Optional initTerminalNo As Integer = -1, Optional initSearchLastFourDigitsCard As String = "") As List(Of creditCardTran)
        Dim fullCreditCardQuery As New StringBuilder
        Dim retCreditCardTran As New List(Of creditCardTran)
        Dim myConstring As String = trnConString
        If initConString <> "" Then
            myConstring = initConString
        End If
        Dim DBConnection As DbConnection = DBfactory.CreateConnection()
        DBConnection.ConnectionString = myConstring
        Dim DBCommand As DbCommand = DBConnection.CreateCommand()
        Dim DBReader As DbDataReader
        Dim aCreditCardTran As New creditCardTran
        Dim ListOfCustomerDeliveryAddress As New List(Of creditCardTran)

        globleErrorMessage = ""
        DBCommand.Connection = DBConnection
        DBCommand.CommandType = CommandType.Text

        ' SELECT * is read back by column name below, so every named column must exist in the
        ' table; a missing one makes Item throw, and the catch then discards the whole list.
        fullCreditCardQuery.Append("SELECT *  FROM [transactionPos].[dbo].[creditCardTran] where transactionTime between ? and ? ")

        ' Here each clause and its parameter are appended together, which keeps the positional
        ' order correct as long as new filters follow the same pattern.
        cmdParameterAdd("@transactionTime", DbType.DateTime, initStartTime, DBCommand)
        cmdParameterAdd("@transactionTime1", DbType.DateTime, initStopTime, DBCommand)

        If initStoreID <> "" Then
            fullCreditCardQuery.Append(" and storeID = ? ")
            cmdParameterAdd("@storeID", DbType.String, initStoreID, DBCommand)
        End If
        If initTerminalNo <> -1 Then
            fullCreditCardQuery.Append(" and terminalNo = ? ")
            cmdParameterAdd("@terminalNo", DbType.Int32, initTerminalNo, DBCommand)
        End If
        ' The digits are wrapped in % on both sides, so they match anywhere in maskAccount, not
        ' only at the end: "12" matches any masked number that contains 12. A search sorts newest
        ' first; otherwise rows come in creditSeq order.
        If initSearchLastFourDigitsCard <> "" Then
            fullCreditCardQuery.Append(" and maskAccount like ? ")
            cmdParameterAdd("@maskAccount", DbType.String, "%" & initSearchLastFourDigitsCard & "%", DBCommand)
            fullCreditCardQuery.Append(" order by transactionTime DESC")
        Else
            fullCreditCardQuery.Append(" order by creditSeq ASC")
        End If

        DBCommand.CommandText = fullCreditCardQuery.ToString

        Dim currentState As ConnectionState = DBConnection.State

        Try
            If DBConnection.State = ConnectionState.Closed Then DBConnection.Open()
            qualifyParameterDBCommand(DBCommand)
            DBReader = DBCommand.ExecuteReader(CommandBehavior.Default)
            While DBReader.Read
                aCreditCardTran = New creditCardTran
                With aCreditCardTran
                    .vAccount = DBReader.Item("account").ToString
                    .vAccountCardType = DBReader.Item("accountCardType").ToString
                    .vAmountBalance = valDB(DBReader.Item("amountBalance"), 0)
                    .vAmountTip = valDB(DBReader.Item("amountTip"), 0)
                    .vAmountTotal = valDB(DBReader.Item("amountTotal"), 0)
                    .vApprovedNum = DBReader.Item("approvedNum").ToString
                    .vBillName = DBReader.Item("billName").ToString
                    .vCreditSeq = valDB(DBReader.Item("creditSeq"), 0)
                    .vExpDate = DBReader.Item("expDate").ToString
                    .vID = DBReader.Item("ID").ToString
                    .vMaskAccount = DBReader.Item("maskAccount").ToString
                    .vOperatorName = DBReader.Item("operatorName").ToString
                    .vOrderID = DBReader.Item("orderID").ToString
                    .vOrderInvoiceNo = valDB(DBReader.Item("orderInvoiceNo"), 0)
                    .vResultMessage = DBReader.Item("resultMessage").ToString
                    .vTransactionReference = DBReader.Item("transactionReference").ToString
                    .vTransactionType = DBReader.Item("transactionType").ToString
                    .vUniqueTranSID = DBReader.Item("uniqueTranSID").ToString
                    .vTransactionTime = DBReader.Item("transactionTime")
                    .vInitialOrderByID = DBReader.Item("initialOrderByID").ToString
                    .vInitialOrderByName = DBReader.Item("initialOrderByName").ToString
                    .vTypeGroup = DBReader.Item("typeGroup").ToString
                    .vTableName = DBReader.Item("tableName").ToString
                    .vXmlTran = DBReader.Item("xmlTran").ToString
                    ' Any failure reading or assigning closeBatchDate is swallowed, and the field
                    ' keeps whatever value a new creditCardTran holds, so this one column cannot
                    ' abort the list.
                    Try
                        .vcloseBatchDate = DBReader.Item("closeBatchDate")
                    Catch ex As Exception
                        'No action
                    End Try
                    ' Any non-zero isSwipe value, such as 1 or -1, becomes True; 0, or a value
                    ' valDB maps to 0, becomes False.
                    .vIsSwipe = CBool(IIf(valDB(DBReader.Item("isSwipe"), 0) = 0, False, True))
                    .vTableGroupID = DBReader.Item("tableGroupID").ToString
                    .vTableGroupName = DBReader.Item("tableGroupName").ToString
                    .vServerID = DBReader.Item("serverID").ToString
                    .vPaymentType = DBReader.Item("paymentType").ToString
                    .vResultResponse = DBReader.Item("resultResponse").ToString
                    .vRemark = DBReader.Item("remark").ToString
                    .vDiscount = valDB(DBReader.Item("discount"), 0)
                    .vGiftCardTranID = DBReader.Item("giftCardTranID").ToString
                    .vAuthorizationMode = DBReader.Item("authorizationMode").ToString
                    .vAID = DBReader.Item("AID").ToString
                    .vTVR = DBReader.Item("TVR").ToString
                    .vIAD = DBReader.Item("IAD").ToString
                    .vTSI = DBReader.Item("TSI").ToString
                    .vARC = DBReader.Item("ARC").ToString
                    .vCardHolderVerificationMethod = DBReader.Item("CardHolderVerificationMethod").ToString
                    .vSignature = DBReader.Item("signature").ToString
                    ' The -1 fallback is the same value the filter parameters use to mean no
                    ' terminal.
                    .vTerminalNo = valDB(DBReader.Item("terminalNo"), -1)
                    .vTC = DBReader.Item("TC").ToString
                    .vATC = DBReader.Item("ATC").ToString
                    .vAPPLAB = DBReader.Item("APPLAB").ToString
                    .vHostCode = DBReader.Item("hostCode").ToString
                    .vResultCode = DBReader.Item("resultCode").ToString
                End With
                retCreditCardTran.Add(aCreditCardTran)
            End While
            DBReader.Close()
        Catch ex As Exception
            ' Rows already read are discarded, and the flag set here is what separates this case
            ' from an empty period.
            globleErrorMessage = "Error"
            retCreditCardTran = New List(Of creditCardTran)
            displayError(ex, errorType.sql, True, "", True)
        Finally
            If currentState = ConnectionState.Closed Then DBConnection.Close()
        End Try

        Return retCreditCardTran
    End Function

    ''' <summary>
    ''' Builds a CSV document from the web-order customerInfo table, a header plus one line per row,
    ''' and returns it as a string. initIsReplaceEmptyInfo fills a blank city, state and zip from
    ''' the restaurant's own address. initIsReplaceName puts "Current Resident" in place of every
    ''' name, and a blank email is replaced by the customer ID. Each value passes through
    ''' getQuotation before it is written.
    ''' </summary>
    Public Function exportWebOrderCustomerInfofromDBToCVS(initIsCustOrderBefore As Boolean,
                                                       initIsIncludeImportCus As Boolean,
                                                       initIsReplaceEmptyInfo As Boolean,
                                                       initIsReplaceName As Boolean
                                                       ) As String
        Dim DBConnection As DbConnection = DBfactory.CreateConnection()
        DBConnection.ConnectionString = webOrderConString
        Dim DBCommand As DbCommand = DBConnection.CreateCommand()
        Dim DBReader As DbDataReader
        Dim nItem As New customerInfo
        Dim sqlCommand As New StringBuilder()
        ' Counts the data lines appended; it is used only in the closing message.
        Dim recCount As Single = 0

        DBCommand.Connection = DBConnection
        DBCommand.CommandType = CommandType.Text

        ' No WHERE clause and no parameters, so every customer row is exported.
        sqlCommand.Append("SELECT * FROM [customerInfo]")

        ' The SQL text is copied into CommandText here, before the builder is replaced below, so
        ' reusing the variable for CSV output does not alter the query.
        DBCommand.CommandText = sqlCommand.ToString

        'Create CSV Header
        sqlCommand = New StringBuilder
        ' There are twelve header columns, and each data line below must append the same fields in
        ' this order, or the columns shift.
        sqlCommand.Append("FirstName")
        sqlCommand.Append(",")
        sqlCommand.Append("LastName")
        sqlCommand.Append(",")
        sqlCommand.Append("BusinessName")
        sqlCommand.Append(",")
        sqlCommand.Append("StreetNumber")
        sqlCommand.Append(",")
        sqlCommand.Append("StreetName")
        sqlCommand.Append(",")
        sqlCommand.Append("AptNo")
        sqlCommand.Append(",")
        sqlCommand.Append("City")
        sqlCommand.Append(",")
        sqlCommand.Append("State")
        sqlCommand.Append(",")
        sqlCommand.Append("Zip")
        sqlCommand.Append(",")
        sqlCommand.Append("PhoneNo")
        sqlCommand.Append(",")
        sqlCommand.Append("PhoneNoExtension")
        sqlCommand.Append(",")
        sqlCommand.AppendLine("Email")

        Dim currentState As ConnectionState = DBConnection.State

        Try
            If DBConnection.State = ConnectionState.Closed Then DBConnection.Open()
            qualifyParameterDBCommand(DBCommand)
            DBReader = DBCommand.ExecuteReader(CommandBehavior.Default)
            While DBReader.Read
                ' One customerInfo instance is reused for all rows. It stays correct because every
                ' field written to the CSV is reassigned on each row before it is used.
                With nItem
                    .vCustomerID = DBReader.Item("customerID").ToString
                    .vFirstName = DBReader.Item("firstName").ToString
                    .vLastName = DBReader.Item("lastName").ToString
                    .vBussinessName = DBReader.Item("businessName").ToString
                    .vStreetNumber = DBReader.Item("streetNumber").ToString
                    .vStreetName = DBReader.Item("streetName").ToString
                    .vAptNo = DBReader.Item("apartmentNo").ToString
                    .vAddress = DBReader.Item("address").ToString
                    .vCity = DBReader.Item("city").ToString
                    .vState = DBReader.Item("state").ToString
                    .vZip = DBReader.Item("zip").ToString
                    .vPhoneNo = DBReader.Item("phoneNo").ToString
                    .vPhoneNoExtension = DBReader.Item("phoneNoExtension").ToString
                    .vAmountYTD = valDB(DBReader.Item("amountYTD"), 0)
                    .vFirstComingDate = If(IsDBNull(DBReader.Item("firstComingDate")), Nothing, DBReader.Item("firstComingDate"))
                    .vLastShowingUpDate = If(IsDBNull(DBReader.Item("lastShowingUpDate")), Nothing, DBReader.Item("lastShowingUpDate"))
                    .vComment = DBReader.Item("comment").ToString
                    .vPoints = valDB(DBReader.Item("points"), 0)
                    .vDiscountRate = valDB(DBReader.Item("discountRate"), 0)
                    .vEmail = DBReader.Item("email").ToString
                    .vCompanyName = DBReader.Item("companyName").ToString
                    .vVipID = DBReader.Item("vipID").ToString
                    .vRewardID = DBReader.Item("rewardID").ToString
                    ' Only blank values are replaced: a customer with a city but a blank zip keeps
                    ' the city and takes only the restaurant's zip.
                    If initIsReplaceEmptyInfo = True Then
                        If .vCity = "" Then .vCity = restaurant.vCity
                        If .vState = "" Then .vState = restaurant.vState
                        If .vZip = "" Then .vZip = restaurant.vZipCode
                    End If
                    If initIsReplaceName Then
                        .vFirstName = "Current"
                        .vLastName = "Resident"
                    End If
                    ' Applied after the name and address replacements, so the email column is
                    ' never blank when customerID has a value.
                    If .vEmail = "" Then .vEmail = .vCustomerID
                    'Append Content 
                    sqlCommand.Append(getQuotation(.vFirstName))
                    sqlCommand.Append(",")
                    sqlCommand.Append(getQuotation(.vLastName))
                    sqlCommand.Append(",")
                    sqlCommand.Append(getQuotation(.vBussinessName))
                    sqlCommand.Append(",")
                    sqlCommand.Append(getQuotation(.vStreetNumber))
                    sqlCommand.Append(",")
                    sqlCommand.Append(getQuotation(.vStreetName))
                    sqlCommand.Append(",")
                    sqlCommand.Append(getQuotation(.vAptNo))
                    sqlCommand.Append(",")
                    sqlCommand.Append(getQuotation(.vCity))
                    sqlCommand.Append(",")
                    sqlCommand.Append(getQuotation(.vState))
                    sqlCommand.Append(",")
                    sqlCommand.Append(getQuotation(.vZip))
                    sqlCommand.Append(",")
                    sqlCommand.Append(getQuotation(.vPhoneNo))
                    sqlCommand.Append(",")
                    sqlCommand.Append(getQuotation(.vPhoneNoExtension))
                    sqlCommand.Append(",")
                    sqlCommand.AppendLine(getQuotation(.vEmail))
                End With
                recCount = recCount + 1
            End While
            DBReader.Close()

        Catch ex As Exception
            ' After a failure the method still returns the text built so far, which is the header
            ' plus any rows already appended.
            displayError(ex, errorType.sql, True, "Export Customer Info", False)
        Finally
            If currentState = ConnectionState.Closed Then DBConnection.Close()
        End Try

        ' Runs whether or not the read failed and passes the row count as the message, so after a
        ' failure the user sees both the SQL error and how many rows were exported before it.
        displayError(New Exception, errorType.application, True, "Export: " & recCount, True)

        Return sqlCommand.ToString
    End Function
End Class

' Runs the point-of-sale reports and the account-received reads and writes against the transaction
' database, as part of dbService. Each method builds SQL text with positional ? placeholders, adds
' one parameter per placeholder through cmdParameterAdd in the same order, then opens the
' connection if it is closed. It then passes the command to qualifyParameterDBCommand, executes
' it, and closes the connection again if it was closed on entry. trnConString and DBfactory are
' shared by every method, and some methods accept a replacement connection string. Failures are
' caught and turned into a fallback return value (an empty object, -1, 0, False or True), with
' displayError called on most paths.
Imports System.Data.Common
Imports System.Text

Partial Public Class dbService

    ''' <summary>
    ''' Totals the non-void orders whose checkInTime falls in the range, using the optional filters,
    ''' and folds them into a single returnData. The count, total, tax, tip, misc charge and
    ''' delivery fee are summed across every orderType group. An empty string or -1 means "no
    ''' filter" for that argument.
    ''' </summary>
    Public Function getTotalSaleOrderType(ByVal initStartTime As Date,
                                            ByVal initStopTime As Date,
                                            Optional ByVal initTerminalNo As Integer = -1,
                                            Optional ByVal initEmployeeID As String = "",
                                            Optional ByVal initStoreID As String = "",
                                            Optional ByVal initOrderType As String = "",
                                            Optional ByVal initPaymentType As String = "",
                                            Optional ByVal initIsShowErrorMsg As Boolean = True,
                                            Optional ByVal initAssignDriver As String = "") As returnData


        '-------var / instance
        Dim aryReturnData As New List(Of returnData)
        Dim aReturnData As New returnData
        '----------
        '-----db: connection / command /datareader
        Dim cnTrn As DbConnection = DBfactory.CreateConnection()
        Dim cmTrn As DbCommand = cnTrn.CreateCommand()
        Dim drTrn As DbDataReader

        '-----stringbuilder
        Dim sbSQLcmd As StringBuilder = New StringBuilder

        cnTrn.ConnectionString = trnConString
        cmTrn.Connection = cnTrn
        cmTrn.CommandType = CommandType.Text

        ' Aggregates are computed per orderType by the GROUP BY appended at the end, so the reader
        ' loop below gets one row per order type.
        sbSQLcmd.Append("SELECT count(*) as numOfOrder,sum([total]) as totalAmount ,[orderType],sum([tax]) as tax,sum(tip) as tip,sum(miscCharge) as miscCharge,sum(deliveryFee) as deliveryFee")
        sbSQLcmd.Append(" FROM [transactionPos].[dbo].[order]")
        ' BETWEEN includes both ends, so orders stamped exactly at initStartTime or initStopTime
        ' are counted.
        sbSQLcmd.Append(" where [checkInTime] BETWEEN ? AND ?")
        ' The excluded status is bound to the literal "Void" by the third parameter below, not
        ' typed into the SQL.
        sbSQLcmd.Append(" and [orderStatus] <> ? ")
        ' These placeholders are appended before their parameters are added. Only position links a
        ' ? to a parameter, so the If conditions here must stay identical to those in the
        ' parameter block below, or the values shift onto the wrong columns.
        If initTerminalNo <> -1 Then sbSQLcmd.Append(" and [terminalNo] = ?")
        If initEmployeeID <> "" Then sbSQLcmd.Append(" and [initialOrderBy] = ?")
        If initStoreID <> "" Then sbSQLcmd.Append(" and [storeID] = ?")

        ' The two dates and the status always fill the first three placeholders, in that order.
        ' The optional filters follow in the same order as their clauses were appended.
        cmdParameterAdd("@checkInTime", DbType.DateTime, initStartTime, cmTrn)
        cmdParameterAdd("@checkInTime1", DbType.DateTime, initStopTime, cmTrn)
        cmdParameterAdd("@orderStatus", DbType.String, "Void", cmTrn)
        If initTerminalNo <> -1 Then cmdParameterAdd("@terminalNo", DbType.Int32, initTerminalNo, cmTrn)
        If initEmployeeID <> "" Then cmdParameterAdd("@initialOrderBy", DbType.String, initEmployeeID, cmTrn)
        If initStoreID <> "" Then cmdParameterAdd("@storeID", DbType.String, initStoreID, cmTrn)
        ' Order type, payment type and driver each append their clause and add their parameter
        ' together, so they stay aligned while coming after terminal, employee and store.
        If initOrderType <> "" Then
            sbSQLcmd.Append(" and [orderType] = ?")
            cmdParameterAdd("@orderType", DbType.String, initOrderType, cmTrn)
        End If
        If initPaymentType <> "" Then
            sbSQLcmd.Append(" and [PaymentType] = ?")
            ' With positional placeholders the parameter name is not matched to anything. This
            ' value fills the [PaymentType] slot because of where it is added.
            cmdParameterAdd("@orderStatus2", DbType.String, initPaymentType, cmTrn)
        End If
        If initAssignDriver <> "" Then
            sbSQLcmd.Append(" and [assignDeliveryEmpID] = ? ")
            cmdParameterAdd("@assignDeliveryEmpID", DbType.String, initAssignDriver, cmTrn)
        End If
        ' Grouping by orderType alone means every row returned has a distinct order type.
        sbSQLcmd.Append(" group by [orderType]")

        cmTrn.CommandText = sbSQLcmd.ToString
        '----------

        Dim prevConState As ConnectionState = cnTrn.State
        ' The connection is opened here only if it is closed. The Finally block closes it only
        ' when it was closed before the Try, so a connection that was already open is left open.
        Try
            If cnTrn.State = ConnectionState.Closed Then
                cnTrn.Open()
            End If

            ' Called after the connection is open and before execution, and applied to the fully
            ' built parameter list.
            qualifyParameterDBCommand(cmTrn)

            drTrn = cmTrn.ExecuteReader(CommandBehavior.Default)
            ' Rows are grouped by orderType and each row is added into aReturnData. Passing
            ' initOrderType limits the result to one group. When nothing matches, an empty
            ' returnData is returned.
            While drTrn.Read
                aReturnData.vCount += drTrn("numOfOrder")
                aReturnData.vTotal += drTrn("totalAmount")
                ' This field is overwritten on each row, so with several groups it keeps the order
                ' type of the last row read. For example, DineIn with 10 orders and 200 total plus
                ' ToGo with 5 orders and 80 total gives vCount 15 and vTotal 280. vNameID then
                ' holds whichever type came last.
                aReturnData.vNameID = drTrn("orderType")
                aReturnData.vTax += drTrn("tax")
                aReturnData.vTip += drTrn("tip")
                aReturnData.vMiscCharge += drTrn("miscCharge")
                aReturnData.vDeliveryFee += drTrn("deliveryFee")
            End While
            drTrn.Close()

        Catch ex As Exception
            ' Any partial sums gathered before the failure are discarded, so the caller gets an
            ' all-default returnData.
            aReturnData = New returnData
            If initIsShowErrorMsg = True Then displayError(ex, defineVariable.errorType.sql, True, "", True)
        Finally
            If prevConState = ConnectionState.Closed Then
                cnTrn.Close()
            End If
        End Try

        Return aReturnData
    End Function
    ''' <summary>
    ''' Counts the non-void orders in the range whose assignDeliveryEmpID equals an empty string,
    ''' with the same optional filters as getTotalSaleOrderType. Returns -1 when the query fails.
    ''' </summary>
    Public Function getTotalNoAssignDriver(ByVal initStartTime As Date,
                                            ByVal initStopTime As Date,
                                            Optional ByVal initTerminalNo As Integer = -1,
                                            Optional ByVal initEmployeeID As String = "",
                                            Optional ByVal initStoreID As String = "",
                                            Optional ByVal initOrderType As String = "",
                                            Optional ByVal initPaymentType As String = "",
                                            Optional ByVal initIsShowErrorMsg As Boolean = True) As Integer


        '-------var / instance
        Dim result As Integer
        Dim aryReturnData As New ArrayList
        Dim aReturnData As New returnData
        '----------
        '-----db: connection / command /datareader
        Dim cnTrn As DbConnection = DBfactory.CreateConnection()
        Dim cmTrn As DbCommand = cnTrn.CreateCommand()
        Dim drTrn As DbDataReader

        '-----stringbuilder
        Dim sbSQLcmd As StringBuilder = New StringBuilder

        cnTrn.ConnectionString = trnConString
        cmTrn.Connection = cnTrn
        cmTrn.CommandType = CommandType.Text

        sbSQLcmd.Append("SELECT count(*) as countA ")
        sbSQLcmd.Append(" FROM [transactionPos].[dbo].[order]")
        sbSQLcmd.Append(" where [checkInTime] BETWEEN ? AND ?")
        sbSQLcmd.Append(" and [orderStatus] <> ? ")
        If initTerminalNo <> -1 Then sbSQLcmd.Append(" and [terminalNo] = ?")
        If initEmployeeID <> "" Then sbSQLcmd.Append(" and [initialOrderBy] = ?")
        If initStoreID <> "" Then sbSQLcmd.Append(" and [storeID] = ?")

        cmdParameterAdd("@checkInTime", DbType.DateTime, initStartTime, cmTrn)
        cmdParameterAdd("@checkInTime1", DbType.DateTime, initStopTime, cmTrn)
        cmdParameterAdd("@orderStatus", DbType.String, "Void", cmTrn)
        If initTerminalNo <> -1 Then cmdParameterAdd("@terminalNo", DbType.Int32, initTerminalNo, cmTrn)
        If initEmployeeID <> "" Then cmdParameterAdd("@initialOrderBy", DbType.String, initEmployeeID, cmTrn)
        If initStoreID <> "" Then cmdParameterAdd("@storeID", DbType.String, initStoreID, cmTrn)
        If initOrderType <> "" Then
            sbSQLcmd.Append(" and [orderType] = ?")
            cmdParameterAdd("@orderType", DbType.String, initOrderType, cmTrn)
        End If
        If initPaymentType <> "" Then
            sbSQLcmd.Append(" and [PaymentType] = ?")
            cmdParameterAdd("@orderStatus2", DbType.String, initPaymentType, cmTrn)
        End If
        ' This filter is unconditional. Its parameter is the empty string, so only orders stored
        ' with an empty driver ID match.
        sbSQLcmd.Append(" and [assignDeliveryEmpID] = ? ")
        cmdParameterAdd("@assignDeliveryEmpID", DbType.String, "", cmTrn)

        cmTrn.CommandText = sbSQLcmd.ToString
        '----------

        Dim prevConState As ConnectionState = cnTrn.State
        Try
            If cnTrn.State = ConnectionState.Closed Then
                cnTrn.Open()
            End If

            qualifyParameterDBCommand(cmTrn)

            drTrn = cmTrn.ExecuteReader(CommandBehavior.Default)
            ' A count(*) with no GROUP BY yields exactly one row, so result is set once. It is 0
            ' when no order matches.
            While drTrn.Read
                result = valDB(drTrn("countA"), 0)
            End While
            drTrn.Close()

        Catch ex As Exception
            ' -1 lets callers tell a failed query apart from a real count of zero.
            result = -1
            If initIsShowErrorMsg = True Then displayError(ex, defineVariable.errorType.sql, True, "", True)
        Finally
            If prevConState = ConnectionState.Closed Then
                cnTrn.Close()
            End If
        End Try

        Return result
    End Function

    ''' <summary>
    ''' Returns the orderID of every order whose checkInTime lies in the range, in check-in order.
    ''' The query can run against a different database when initConString is given.
    ''' </summary>
    Public Function getListOrderID(ByVal initStartTime As Date,
                                   ByVal initStopTime As Date,
                                   Optional ByVal initConString As String = "") As List(Of String)


        '-------var / instance
        Dim aryReturnData As New List(Of String)
        '----------
        Dim strConnectionString As String = trnConString
        ' A non-empty initConString replaces trnConString for this call only.
        If initConString <> "" Then strConnectionString = initConString
        '-----db: connection / command /datareader
        Dim cnTrn As DbConnection = DBfactory.CreateConnection()
        Dim cmTrn As DbCommand = cnTrn.CreateCommand()
        Dim drTrn As DbDataReader

        '-----stringbuilder
        Dim sbSQLcmd As StringBuilder = New StringBuilder

        cnTrn.ConnectionString = strConnectionString
        cmTrn.Connection = cnTrn
        cmTrn.CommandType = CommandType.Text

        sbSQLcmd.Append("SELECT orderID FROM [order] ")
        ' Sorting ascending on checkInTime keeps the returned IDs in chronological order.
        sbSQLcmd.Append(" where checkInTime Between ? and ?  order by checkInTime ASC")

        cmdParameterAdd("@checkInTime", DbType.DateTime, initStartTime, cmTrn)
        cmdParameterAdd("@checkInTime1", DbType.DateTime, initStopTime, cmTrn)
        cmTrn.CommandText = sbSQLcmd.ToString
        Dim prevConState As ConnectionState = cnTrn.State
        Try
            If cnTrn.State = ConnectionState.Closed Then
                cnTrn.Open()
            End If

            qualifyParameterDBCommand(cmTrn)

            drTrn = cmTrn.ExecuteReader(CommandBehavior.Default)
            While drTrn.Read
                aryReturnData.Add(drTrn("orderID").ToString)
            End While
            drTrn.Close()

        Catch ex As Exception
            ' A failure returns an empty list and shows no message, so callers see the same result
            ' as a range with no orders.
            aryReturnData = New List(Of String)
        Finally
            If prevConState = ConnectionState.Closed Then
                cnTrn.Close()
            End If
        End Try

        Return aryReturnData
    End Function

    ''' <summary>
    ''' Reports whether initOrderTime falls inside a closed closedOut period, optionally for one
    ''' terminal. initBankNo is passed ByRef and receives that period's bankNo.
    ''' </summary>
    Public Function isOrderCloseOut(ByVal initOrderTime As DateTime, Optional ByVal initOrderByPayTerminalNo As Integer = -1, Optional ByVal initConString As String = "", Optional ByRef initBankNo As Double = 0) As Boolean

        '-------var / instance
        Dim result As Boolean
        Dim aryReturnData As New ArrayList
        '----------
        Dim strConnectionString As String = trnConString
        If initConString <> "" Then strConnectionString = initConString
        '-----db: connection / command /datareader
        Dim cnTrn As DbConnection = DBfactory.CreateConnection()
        Dim cmTrn As DbCommand = cnTrn.CreateCommand()
        Dim drTrn As DbDataReader

        '-----stringbuilder
        Dim sbSQLcmd As StringBuilder = New StringBuilder

        cnTrn.ConnectionString = strConnectionString
        cmTrn.Connection = cnTrn
        cmTrn.CommandType = CommandType.Text

        sbSQLcmd.Append("SELECT [ID],[bankNo] FROM [closedOut] ")
        ' Both comparisons are strict, so an order stamped exactly at a period's startTime or
        ' stopTime is not inside it. The same time value is bound to both placeholders.
        sbSQLcmd.Append(" where  startTime < ? and stopTime > ? and isClosed = ?")

        cmdParameterAdd("@initOrderTime", DbType.DateTime, initOrderTime, cmTrn)
        cmdParameterAdd("@initOrderTime1", DbType.DateTime, initOrderTime, cmTrn)
        cmdParameterAdd("@isClosed", DbType.Boolean, True, cmTrn)

        ' Without a terminal number, a closed period on any terminal counts.
        If initOrderByPayTerminalNo <> -1 Then
            sbSQLcmd.Append(" and terminalNo = ?")
            cmdParameterAdd("@terminalNo", DbType.Int32, initOrderByPayTerminalNo, cmTrn)
        End If

        cmTrn.CommandText = sbSQLcmd.ToString
        Dim prevConState As ConnectionState = cnTrn.State
        Try
            If cnTrn.State = ConnectionState.Closed Then
                cnTrn.Open()
            End If

            qualifyParameterDBCommand(cmTrn)

            drTrn = cmTrn.ExecuteReader(CommandBehavior.Default)
            ' Any matching row makes the result True. If several periods match, initBankNo ends
            ' with the bankNo of the last row read. When none match, initBankNo keeps the value
            ' the caller passed in.
            While drTrn.Read
                initBankNo = valDB(drTrn("bankNo"), 0)
                result = True
            End While
            drTrn.Close()

        Catch ex As Exception
            displayError(ex, defineVariable.errorType.sql, True, "", True)
            ' On a query failure the method returns True, so callers treat the order as closed
            ' out. initBankNo is left unchanged in this case.
            result = True
        Finally
            If prevConState = ConnectionState.Closed Then
                cnTrn.Close()
            End If
        End Try

        Return result
    End Function

    ''' <summary>
    ''' Returns the next bank number: the highest bankNo in closedOut plus one, or 1 when the table
    ''' has no rows. If the query fails, it returns 0.
    ''' </summary>
    Public Function getBankReportNo() As Double

        '-------var / instance
        Dim result As Double
        Dim ReturnValue As Double
        '-----db: connection / command /datareader
        Dim cnTrn As DbConnection = DBfactory.CreateConnection()
        Dim cmTrn As DbCommand = cnTrn.CreateCommand()
        Dim drTrn As DbDataReader
        '----------'----------------------------------------------------
        cnTrn.ConnectionString = trnConString
        cmTrn.Connection = cnTrn
        cmTrn.CommandType = CommandType.Text
        ' Execution of this query is allowed up to 60 seconds.
        cmTrn.CommandTimeout = 60
        cmTrn.CommandText = "SELECT max([bankNo]) as bankNo FROM [closedOut]"
        '----------
        Dim prevConState As ConnectionState = cnTrn.State
        Try
            If cnTrn.State = ConnectionState.Closed Then
                cnTrn.Open()
            End If

            qualifyParameterDBCommand(cmTrn)

            drTrn = cmTrn.ExecuteReader(CommandBehavior.Default)
            While drTrn.Read
                ' max() over an empty table returns one row holding NULL. That becomes 0 here,
                ' which turns into bank number 1 below.
                If Convert.IsDBNull(drTrn("bankNo")) Then
                    ReturnValue = 0
                Else
                    ReturnValue = drTrn("bankNo")
                End If

            End While
            drTrn.Close()

        Catch ex As Exception
            ' -1 marks failure so the step below can map it to 0.
            ReturnValue = -1
            displayError(ex, defineVariable.errorType.sql, False, "", True)
        Finally
            If prevConState = ConnectionState.Closed Then
                cnTrn.Close()
            End If
        End Try

        ' Example: a stored maximum of 41 returns 42. CInt rounds half to even, so a stored 7.5
        ' becomes 8 and returns 9. Failure (-1) and any other negative value both leave result at
        ' 0.
        If ReturnValue >= 0 Then
            result = CInt(ReturnValue) + 1
        ElseIf ReturnValue = -1 Then
            result = 0
        End If

        Return result
    End Function

    ''' <summary>
    ''' Counts dine-in orders and guests in the time range, excluding void orders, with optional
    ''' terminal, employee and store filters. Only vCount and vGuestNo are filled in the returned
    ''' returnData.
    ''' </summary>
    Public Function getGuestNoByTimePeriod(ByVal initStartTime As Date,
                                            ByVal initStopTime As Date,
                                            Optional ByVal initTerminalNo As Integer = -1,
                                            Optional ByVal initEmployeeID As String = "",
                                            Optional ByVal initStoreID As String = "") As returnData


        '-------var / instance
        Dim aryReturnData As New List(Of returnData)
        Dim aReturnData As New returnData
        '----------
        '-----db: connection / command /datareader
        Dim cnTrn As DbConnection = DBfactory.CreateConnection()
        Dim cmTrn As DbCommand = cnTrn.CreateCommand()
        Dim drTrn As DbDataReader

        '-----stringbuilder
        Dim sbSQLcmd As StringBuilder = New StringBuilder

        cnTrn.ConnectionString = trnConString
        cmTrn.Connection = cnTrn
        cmTrn.CommandType = CommandType.Text

        sbSQLcmd.Append("Select sum (numOfOrder) as  numOfOrder, sum(guestNo) as guestNo,sum(total) as total,sum(childrenGuestNo) as childrenGuestNo from ")
        sbSQLcmd.Append(" ( ")
        ' Each inner group divides its guestNo sum by its row count. So a group of 3 order rows
        ' each recording 4 guests contributes 4 guests, not 12, while still contributing 3 to
        ' numOfOrder.
        sbSQLcmd.Append("SELECT sum([total]) as total, count(*) as numOfOrder, (sum([guestNo]) / count(*)) as guestNo, (sum(isnull([childrenGuestNo],0))/count(*)) as childrenGuestNo ")
        sbSQLcmd.Append(" FROM [transactionPos].[dbo].[order]")
        sbSQLcmd.Append(" where [checkInTime] BETWEEN ? AND ?")
        sbSQLcmd.Append(" and [orderStatus] <> ? ")
        ' Bound to "DineIn" by the fourth parameter, so only dine-in orders are counted.
        sbSQLcmd.Append(" and orderType = ? ")
        If initTerminalNo <> -1 Then sbSQLcmd.Append(" and [terminalNo] = ?")
        If initEmployeeID <> "" Then sbSQLcmd.Append(" and [initialOrderBy] = ?")
        If initStoreID <> "" Then sbSQLcmd.Append(" and [storeID] = ?")
        ' Rows sharing an invoice number, compared as an integer, and the same checkInTime form
        ' one group. The outer SELECT then sums across all groups.
        sbSQLcmd.Append(" group by CAST([invoiceNo] as integer),checkInTime")
        sbSQLcmd.Append(") as x")


        cmTrn.CommandText = sbSQLcmd.ToString
        '----------
        cmdParameterAdd("@checkInTime", DbType.DateTime, initStartTime, cmTrn)
        cmdParameterAdd("@checkInTime1", DbType.DateTime, initStopTime, cmTrn)
        cmdParameterAdd("@orderStatus", DbType.String, "Void", cmTrn)
        cmdParameterAdd("@orderType", DbType.String, "DineIn", cmTrn)

        If initTerminalNo <> -1 Then cmdParameterAdd("@terminalNo", DbType.Int32, initTerminalNo, cmTrn)
        If initEmployeeID <> "" Then cmdParameterAdd("@initialOrderBy", DbType.String, initEmployeeID, cmTrn)
        If initStoreID <> "" Then cmdParameterAdd("@storeID", DbType.String, initStoreID, cmTrn)

        Dim prevConState As ConnectionState = cnTrn.State
        Try
            If cnTrn.State = ConnectionState.Closed Then
                cnTrn.Open()
            End If

            qualifyParameterDBCommand(cmTrn)

            drTrn = cmTrn.ExecuteReader(CommandBehavior.Default)
            ' The outer aggregate has no GROUP BY, so one row comes back even when nothing
            ' matched. Both values then pass through valDB with a fallback of 0.
            While drTrn.Read
                aReturnData = New returnData
                aReturnData.vCount = valDB(drTrn("numOfOrder"), 0)
                aReturnData.vGuestNo = valDB(drTrn("guestNo"), 0)
            End While
            drTrn.Close()

        Catch ex As Exception
            aReturnData = New returnData
            displayError(ex, defineVariable.errorType.sql, True, "", True)
        Finally
            If prevConState = ConnectionState.Closed Then
                cnTrn.Close()
            End If
        End Try

        Return aReturnData
    End Function

#Region "accountReceived"
    ''' <summary>
    ''' Inserts one accountReceived row from the given object, stamping lastUpdateTime with
    ''' getServerTime. Returns True only when exactly one row was written; on failure it shows an
    ''' error and returns False.
    ''' </summary>
    Public Function addNewAccountReceived(ByVal initAccountReceived As accountReceived) As Boolean

        '-------var / instance
        Dim result As Boolean
        '----------------------------------------------------
        Dim sbSQLcmd As New Text.StringBuilder
        '--- connection / command /datareader
        Dim cnTrn As DbConnection = DBfactory.CreateConnection()
        cnTrn.ConnectionString = trnConString
        Dim cmTrn As DbCommand = cnTrn.CreateCommand()
        '----------------------------------------------------
        cmTrn.CommandType = CommandType.Text
        cmTrn.Connection = cnTrn
        '----------------------------------------------------
        sbSQLcmd.AppendLine(" INSERT INTO [accountReceived]")
        sbSQLcmd.AppendLine(" ([ID]")
        sbSQLcmd.AppendLine(" ,[category]")
        sbSQLcmd.AppendLine(" ,[ItemDescription]")
        sbSQLcmd.AppendLine(" ,[receivedFrom]")
        sbSQLcmd.AppendLine(" ,[receivedAmount]")
        sbSQLcmd.AppendLine(" ,[receivedTime]")
        sbSQLcmd.AppendLine(" ,[receivedBy]")
        sbSQLcmd.AppendLine(" ,[terminal]")
        sbSQLcmd.AppendLine(" ,[paymentType]")
        sbSQLcmd.AppendLine(" ,[storeID]")
        sbSQLcmd.AppendLine(" ,[lastUpdateTime]")
        sbSQLcmd.AppendLine(" )")
        ' The eleven placeholders follow the eleven columns listed above. The With block adds the
        ' parameters in that same column order.
        sbSQLcmd.AppendLine(" VALUES (?,?,?,?,?,?,?,?,?,?,?)")

        With initAccountReceived
            cmdParameterAdd("@ID", DbType.String, .vID, cmTrn)
            cmdParameterAdd("@category", DbType.String, .vCategory, cmTrn)
            cmdParameterAdd("@ItemDescription", DbType.String, .vItemDescription, cmTrn)
            cmdParameterAdd("@receivedFrom", DbType.String, .vReceivedFrom, cmTrn)
            cmdParameterAdd("@receivedAmount", DbType.Double, .vReceivedAmount, cmTrn)
            cmdParameterAdd("@receivedTime", DbType.DateTime, .vReceivedTime, cmTrn)
            cmdParameterAdd("@receivedBy", DbType.String, .vReceivedBy, cmTrn)
            cmdParameterAdd("@terminal", DbType.Int32, .vTerminal, cmTrn)
            cmdParameterAdd("@paymentType", DbType.String, .vPaymentType, cmTrn)
            cmdParameterAdd("@storeID", DbType.String, .vStoreID, cmTrn)
            ' The update time comes from getServerTime rather than from the object being saved.
            cmdParameterAdd("@lastUpdateTime", DbType.DateTime, getServerTime, cmTrn)
        End With
        '----------------------------------------------------
        cmTrn.CommandText = sbSQLcmd.ToString

        Dim prevConState As ConnectionState = cnTrn.State
        Try
            If cnTrn.State = ConnectionState.Closed Then cnTrn.Open()
            qualifyParameterDBCommand(cmTrn)

            ' Only an affected-row count of exactly 1 is treated as success.
            result = If(cmTrn.ExecuteNonQuery = 1, True, False)

        Catch ex As Exception
            result = False
            displayError(ex, defineVariable.errorType.sql, True, "", True)
        Finally
            If prevConState = ConnectionState.Closed Then cnTrn.Close()
        End Try

        Return result
    End Function
    ''' <summary>
    ''' Overwrites every column except ID for the accountReceived row whose ID matches, and
    ''' refreshes lastUpdateTime from getServerTime. Returns False when no row has that ID or the
    ''' update fails.
    ''' </summary>
    Public Function updateAccountReceived(ByVal initAccountReceived As accountReceived) As Boolean

        '-------var / instance
        Dim result As Boolean
        '----------------------------------------------------
        Dim sbSQLcmd As New Text.StringBuilder
        '--- connection / command /datareader
        Dim cnTrn As DbConnection = DBfactory.CreateConnection()
        cnTrn.ConnectionString = trnConString
        Dim cmTrn As DbCommand = cnTrn.CreateCommand()
        '----------------------------------------------------
        cmTrn.CommandType = CommandType.Text
        cmTrn.Connection = cnTrn
        '----------------------------------------------------
        ''====================================================
        sbSQLcmd.AppendLine(" UPDATE [dbo].[accountReceived]")
        sbSQLcmd.AppendLine(" SET [category] = ?")
        sbSQLcmd.AppendLine(" ,[ItemDescription] = ?")
        sbSQLcmd.AppendLine(" ,[receivedFrom] = ?")
        sbSQLcmd.AppendLine(" ,[receivedAmount] = ?")
        sbSQLcmd.AppendLine(" ,[receivedTime] = ?")
        sbSQLcmd.AppendLine(" ,[receivedBy] = ?")
        sbSQLcmd.AppendLine(" ,[terminal] = ?")
        sbSQLcmd.AppendLine(" ,[paymentType] = ?")
        sbSQLcmd.AppendLine(" ,[storeID] = ?")
        sbSQLcmd.AppendLine(" ,[lastUpdateTime] = ?")
        ' The WHERE placeholder comes last in the statement, so the ID parameter must be the last
        ' one added.
        sbSQLcmd.AppendLine(" WHERE ID = ?")
        '====================================================
        With initAccountReceived
            cmdParameterAdd("@category", DbType.String, .vCategory, cmTrn)
            cmdParameterAdd("@ItemDescription", DbType.String, .vItemDescription, cmTrn)
            cmdParameterAdd("@receivedFrom", DbType.String, .vReceivedFrom, cmTrn)
            cmdParameterAdd("@receivedAmount", DbType.Double, .vReceivedAmount, cmTrn)
            cmdParameterAdd("@receivedTime", DbType.DateTime, .vReceivedTime, cmTrn)
            cmdParameterAdd("@receivedBy", DbType.String, .vReceivedBy, cmTrn)
            cmdParameterAdd("@terminal", DbType.Int32, .vTerminal, cmTrn)
            cmdParameterAdd("@paymentType", DbType.String, .vPaymentType, cmTrn)
            cmdParameterAdd("@storeID", DbType.String, .vStoreID, cmTrn)
            cmdParameterAdd("@lastUpdateTime", DbType.DateTime, getServerTime, cmTrn)
            '----------------------------------------------------
            cmdParameterAdd("@ID", DbType.String, .vID, cmTrn)
        End With
        '----------------------------------------------------
        cmTrn.CommandText = sbSQLcmd.ToString

        Dim prevConState As ConnectionState = cnTrn.State
        Try
            If cnTrn.State = ConnectionState.Closed Then cnTrn.Open()
            qualifyParameterDBCommand(cmTrn)

            ' Zero rows affected, such as an unknown ID, also yields False.
            result = If(cmTrn.ExecuteNonQuery = 1, True, False)

        Catch ex As Exception
            result = False
            displayError(ex, defineVariable.errorType.sql, True, "", True)
        Finally
            If prevConState = ConnectionState.Closed Then cnTrn.Close()
        End Try

        Return result
    End Function
    ''' <summary>
    ''' Loads the accountReceived row with the given ID into a new accountReceived object. If no row
    ''' matches or the query fails, it returns an object with default values.
    ''' </summary>
    Public Function getAccountReceived(ByVal initID As String, Optional ByVal initShowMsg As Boolean = True) As accountReceived

        '-------var / instance
        Dim result As New accountReceived
        '----------------------------------------------------
        Dim sbSQLcmd As New Text.StringBuilder
        '----- connection / command /datareader
        Dim cnTrn As DbConnection = DBfactory.CreateConnection()
        cnTrn.ConnectionString = trnConString
        Dim cmTrn As DbCommand = cnTrn.CreateCommand()
        Dim drTrn As DbDataReader
        '----------------------------------------------------
        cmTrn.CommandType = CommandType.Text
        cmTrn.Connection = cnTrn
        '========================================================================================================================
        sbSQLcmd.Append("SELECT  * FROM [accountReceived] WHERE ID = ?")
        '========================================================================================================================
        cmdParameterAdd("@ID", DbType.String, initID, cmTrn)
        '----------------------------------------------------
        cmTrn.CommandText = sbSQLcmd.ToString

        Dim prevConState As ConnectionState = cnTrn.State
        Try
            If cnTrn.State = ConnectionState.Closed Then cnTrn.Open()

            qualifyParameterDBCommand(cmTrn)

            ' SELECT * is read by column name below, so the order of the table's columns does not
            ' matter.
            drTrn = cmTrn.ExecuteReader(CommandBehavior.Default)
            ' If more than one row shared the ID, each would overwrite the same object and the
            ' last row read would win.
            While drTrn.Read
                With result
                    .vID = drTrn("ID").ToString
                    .vCategory = drTrn("category").ToString
                    .vItemDescription = drTrn("ItemDescription").ToString
                    .vReceivedFrom = drTrn("receivedFrom").ToString
                    .vReceivedAmount = valDB(drTrn("receivedAmount"), 0)
                    ' Each date column is read in its own Try, so a value that cannot be assigned
                    ' leaves that field at its default without stopping the rest of the row.
                    Try
                        .vReceivedTime = drTrn("receivedTime")
                    Catch ex As Exception

                    End Try

                    .vReceivedBy = drTrn("receivedBy").ToString
                    ' vTerminal is saved as an Int32 parameter in the insert and update methods,
                    ' but here it is assigned from the column's string form.
                    .vTerminal = drTrn("terminal").ToString
                    .vPaymentType = drTrn("paymentType").ToString
                    .vStoreID = drTrn("storeID").ToString

                    Try
                        .vLastUpdateTime = drTrn("lastUpdateTime")
                    Catch ex As Exception

                    End Try

                    Try
                        ' A failure reading sychroTime is swallowed, so the other fields already
                        ' read are still returned.
                        .vSychroTime = drTrn("sychroTime")
                    Catch ex As Exception

                    End Try

                End With
            End While
            drTrn.Close()

        Catch ex As Exception
            ' On failure the caller receives a fresh, empty accountReceived, and the error is
            ' reported under the application error type.
            result = New accountReceived
            displayError(ex, defineVariable.errorType.application, True, "", True)
        Finally
            If prevConState = ConnectionState.Closed Then cnTrn.Close()
        End Try

        Return result
    End Function

#End Region


End Class

' Reads and deletes order-related rows and builds grouped sales and tip summaries from the order
' tables. Every method follows one pattern: it creates a connection from DBfactory with a chosen
' connection string, adds parameters through cmdParameterAdd, opens the connection, calls
' qualifyParameterDBCommand, and then executes the command. In each command the parameters are
' added in the same order as the '?' placeholders in the SQL text, because those placeholders are
' matched by position. The existence check lets exceptions reach its caller. Every other method
' sends errors to displayError and returns a default value, False, or an empty list.
Imports System.Text

Partial Public Class dbService

    ''' <summary>
    ''' Answers whether any orderCustomerInfo row in the log database has this order ID and printer
    ''' name. The result starts False and becomes True on the first row read, so one matching row or
    ''' several give the same answer. There is no Catch here, so a query error goes to the caller
    ''' after the Finally block has run.
    ''' </summary>
    Public Function isExistInOrderCustomerKitchenDisplayDB(ByVal initOrderID As String, ByVal initPrinterName As String) As Boolean
        isExistInOrderCustomerKitchenDisplayDB = False
        Dim connection As System.Data.Common.DbConnection = DBfactory.CreateConnection
        connection.ConnectionString = logConString
        Dim command As System.Data.Common.DbCommand = connection.CreateCommand()
        command.Connection = connection
        command.CommandType = CommandType.Text

        command.CommandText = "SELECT [orderID] FROM [orderCustomerInfo] where [orderID] = ? and printerName = ?"


        cmdParameterAdd("@orderID", DbType.String, initOrderID, command)
        cmdParameterAdd("@printerName", DbType.String, initPrinterName, command)

        Dim dbReader As System.Data.Common.DbDataReader

        ' The connection is closed afterwards only if it was closed before this method opened it.
        ' The same rule is used by every method below.
        Dim oldConnectionState As ConnectionState = connection.State
        Try
            If connection.State = ConnectionState.Closed Then
                connection.Open()
            End If
            qualifyParameterDBCommand(command)

            dbReader = command.ExecuteReader(CommandBehavior.Default)


            While dbReader.Read
                isExistInOrderCustomerKitchenDisplayDB = True
            End While

            dbReader.Close()
        Finally
            If oldConnectionState = ConnectionState.Closed Then
                connection.Close()
            End If
        End Try
    End Function

    ''' <summary>
    ''' Loads the customer details stored with an order. By default it uses trnConString, and a
    ''' caller can pass another connection string. If no row matches, the method returns a new
    ''' customerInfo with no fields set by this code. If an error occurs, vCustomerID is set to "-1"
    ''' so callers can tell a failed lookup from an empty one.
    ''' </summary>
    Public Function getOrderCustomerInfofromDB(ByVal initOrderID As String,
                                            Optional ByVal initShowMsg As Boolean = True,
                                            Optional ByVal initConString As String = "") As customerInfo
        If initConString = "" Then initConString = trnConString
        Dim connection As System.Data.Common.DbConnection = DBfactory.CreateConnection
        connection.ConnectionString = initConString
        Dim command As System.Data.Common.DbCommand = connection.CreateCommand()
        Dim initCustomerInfo As New customerInfo
        command.Connection = connection
        command.CommandType = CommandType.Text

        command.CommandText = "SELECT * FROM [orderCustomerInfo] where [orderID] = ?"


        cmdParameterAdd("@orderID", DbType.String, initOrderID, command)


        Dim dbReader As System.Data.Common.DbDataReader

        Dim oldConnectionState As ConnectionState = connection.State
        Try
            If connection.State = ConnectionState.Closed Then
                connection.Open()
            End If
            qualifyParameterDBCommand(command)

            dbReader = command.ExecuteReader(CommandBehavior.Default)


            ' Every row found overwrites the same object, so when several rows share the order ID
            ' the values from the last row read are kept.
            While dbReader.Read
                ' vCustomerID is filled from the orderID column, not from a customer key.
                initCustomerInfo.vCustomerID = dbReader("orderID").ToString
                initCustomerInfo.vFirstName = dbReader("firstName").ToString
                initCustomerInfo.vLastName = dbReader("lastName").ToString
                initCustomerInfo.vBussinessName = dbReader("businessName").ToString
                initCustomerInfo.vStreetNumber = dbReader("streetNumber").ToString
                initCustomerInfo.vStreetName = dbReader("streetName").ToString
                initCustomerInfo.vAptNo = dbReader("apartmentNo").ToString
                initCustomerInfo.vAddress = dbReader("address").ToString
                initCustomerInfo.vCity = dbReader("city").ToString
                initCustomerInfo.vState = dbReader("state").ToString
                initCustomerInfo.vZip = dbReader("zip").ToString
                initCustomerInfo.vPhoneNo = dbReader("phoneNo").ToString
                initCustomerInfo.vPhoneNoExtension = dbReader("phoneNoExtension").ToString
                ' CDbl and CDate raise a cast error when the column holds DBNull. The Catch block
                ' then marks the result with "-1", and fields already copied from the row stay
                ' filled.
                initCustomerInfo.vAmountYTD = CDbl(dbReader("amountYTD"))
                initCustomerInfo.vFirstComingDate = CDate(dbReader("firstComingDate"))
                initCustomerInfo.vLastShowingUpDate = CDate(dbReader("lastShowingUpDate"))
                initCustomerInfo.vComment = dbReader("comment").ToString
                initCustomerInfo.vPoints = CDbl(dbReader("points"))
                initCustomerInfo.vDiscountRate = CDbl(dbReader("discountRate"))
                initCustomerInfo.vEmail = dbReader("email").ToString
                initCustomerInfo.vCompanyName = dbReader("companyName").ToString
                initCustomerInfo.vVipID = dbReader("vipID").ToString
                initCustomerInfo.vRewardID = dbReader("rewardID").ToString
                getOrderCustomerInfofromDB = initCustomerInfo
            End While

            dbReader.Close()
        Catch ex As Exception
            ' Str(-1) produces "-1". Trim only matters for non-negative numbers, which Str prints
            ' with a leading space.
            initCustomerInfo.vCustomerID = Str(-1).Trim '#3.1e#
            displayError(ex, defineVariable.errorType.sql, initShowMsg, "", initShowMsg)
        Finally
            If oldConnectionState = ConnectionState.Closed Then
                connection.Close()
            End If
        End Try
        Return initCustomerInfo

    End Function

    ''' <summary>
    ''' This variant reads from the log database and also filters on printerName, so the same order
    ''' can hold separate customer rows for each printer. The default printer name "" matches only
    ''' rows whose printerName is an empty string, not rows where it is NULL. The empty, multi-row
    ''' and error results work as in getOrderCustomerInfofromDB.
    ''' </summary>
    Public Function getOrderCustomerInfoForBackKitchenfromDB(ByVal initOrderID As String,
                                                            Optional ByVal initShowMsg As Boolean = True, Optional ByVal initPrinterName As String = "") As customerInfo
        Dim connection As System.Data.Common.DbConnection = DBfactory.CreateConnection
        connection.ConnectionString = logConString
        Dim command As System.Data.Common.DbCommand = connection.CreateCommand()
        Dim initCustomerInfo As New customerInfo
        command.Connection = connection
        command.CommandType = CommandType.Text

        command.CommandText = "SELECT * FROM [orderCustomerInfo] where [orderID] = ? and printerName = ?"


        cmdParameterAdd("@orderID", DbType.String, initOrderID, command)
        cmdParameterAdd("@printerName", DbType.String, initPrinterName, command)

        Dim dbReader As System.Data.Common.DbDataReader

        Dim oldConnectionState As ConnectionState = connection.State
        Try
            If connection.State = ConnectionState.Closed Then
                connection.Open()
            End If
            qualifyParameterDBCommand(command)

            dbReader = command.ExecuteReader(CommandBehavior.Default)


            ' When several rows match, the last row read wins. A DBNull in a numeric or date
            ' column raises a cast error, which ends in the "-1" marker set below.
            While dbReader.Read
                initCustomerInfo.vCustomerID = dbReader("orderID").ToString
                initCustomerInfo.vFirstName = dbReader("firstName").ToString
                initCustomerInfo.vLastName = dbReader("lastName").ToString
                initCustomerInfo.vBussinessName = dbReader("businessName").ToString
                initCustomerInfo.vStreetNumber = dbReader("streetNumber").ToString
                initCustomerInfo.vStreetName = dbReader("streetName").ToString
                initCustomerInfo.vAptNo = dbReader("apartmentNo").ToString
                initCustomerInfo.vAddress = dbReader("address").ToString
                initCustomerInfo.vCity = dbReader("city").ToString
                initCustomerInfo.vState = dbReader("state").ToString
                initCustomerInfo.vZip = dbReader("zip").ToString
                initCustomerInfo.vPhoneNo = dbReader("phoneNo").ToString
                initCustomerInfo.vPhoneNoExtension = dbReader("phoneNoExtension").ToString
                initCustomerInfo.vAmountYTD = CDbl(dbReader("amountYTD"))
                initCustomerInfo.vFirstComingDate = CDate(dbReader("firstComingDate"))
                initCustomerInfo.vLastShowingUpDate = CDate(dbReader("lastShowingUpDate"))
                initCustomerInfo.vComment = dbReader("comment").ToString
                initCustomerInfo.vPoints = CDbl(dbReader("points"))
                initCustomerInfo.vDiscountRate = CDbl(dbReader("discountRate"))
                initCustomerInfo.vEmail = dbReader("email").ToString
                initCustomerInfo.vCompanyName = dbReader("companyName").ToString
                initCustomerInfo.vVipID = dbReader("vipID").ToString
                initCustomerInfo.vRewardID = dbReader("rewardID").ToString
                getOrderCustomerInfoForBackKitchenfromDB = initCustomerInfo
            End While

            dbReader.Close()
        Catch ex As Exception
            initCustomerInfo.vCustomerID = Str(-1).Trim '#3.1e#
            displayError(ex, defineVariable.errorType.sql, initShowMsg, "", initShowMsg)
        Finally
            If oldConnectionState = ConnectionState.Closed Then
                connection.Close()
            End If
        End Try
        Return initCustomerInfo

    End Function

    ''' <summary>
    ''' Removes the orderLock row for an order, but only when its openTime equals the given time
    ''' exactly. The method returns True only when exactly one row was deleted, so a lock with a
    ''' different open time gives False, as do zero deletions, more than one deletion, and any
    ''' error.
    ''' </summary>
    Public Function deletedLockOrder(ByVal initOrderID As String, ByVal initTime As DateTime) As Boolean
        Dim connection As System.Data.Common.DbConnection = DBfactory.CreateConnection
        connection.ConnectionString = trnConString
        Dim command As System.Data.Common.DbCommand = connection.CreateCommand()
        command.Connection = connection
        command.CommandType = CommandType.Text

        command.CommandText = "DELETE FROM [transactionPos].[dbo].[orderLock] WHERE [orderID] = ? and openTime = ?"

        cmdParameterAdd("@orderID", DbType.String, initOrderID, command)
        cmdParameterAdd("@openTime", DbType.DateTime, initTime, command)

        Dim oldConnectionState As ConnectionState = connection.State
        Try
            If connection.State = ConnectionState.Closed Then
                connection.Open()
            End If
            qualifyParameterDBCommand(command)
            ' The Return inside Try still runs the Finally block, so the connection is closed on
            ' the success path too.
            If command.ExecuteNonQuery = 1 Then
                Return True
            Else
                Return False
            End If

        Catch ex As Exception
            deletedLockOrder = False
            displayError(ex, defineVariable.errorType.sql, False, "", True)
        Finally
            If oldConnectionState = ConnectionState.Closed Then
                connection.Close()
            End If
        End Try
    End Function

    ''' <summary>
    ''' Summarises non-void orders checked in between the start and stop times, with one returnData
    ''' per orderType. Each entry holds the order count and the summed total, tax, tip, misc charge,
    ''' delivery fee and surcharge. The terminal, employee and store filters are added only when
    ''' their arguments differ from -1 or "". An optional time-of-day window limits each day to a
    ''' set span of hours.
    ''' </summary>
    Public Function saleForOrderType(ByVal initStartTime As DateTime, ByVal initStopTime As DateTime,
                            Optional ByVal initTerminalNo As Integer = -1, Optional ByVal initEmployeeID As String = "", Optional ByVal initStoreID As String = "", Optional ByVal initClause As String = "", Optional ByVal initIsUseCustomizeTime As Boolean = False, Optional ByVal initCustomizeStartTime As DateTime = Nothing, Optional ByVal initCustomizeStopTime As DateTime = Nothing) As List(Of returnData)
        Dim connection As System.Data.Common.DbConnection = DBfactory.CreateConnection
        connection.ConnectionString = trnConString
        Dim command As System.Data.Common.DbCommand = connection.CreateCommand()
        Dim dbReader As System.Data.Common.DbDataReader
        Dim initSQLString As New StringBuilder
        Dim initListReturnData As New List(Of returnData)
        Dim initReturnData As returnData
        command.Connection = connection
        command.CommandType = CommandType.Text

        ' Only surcharge is wrapped in isnull here. The other sums come back NULL for a group
        ' whose values are all NULL, and the reader loop below does not expect that.
        initSQLString.Append("SELECT count(*) as numOfOrder,sum([total]) as totalAmount ,[orderType],sum([tax]) as tax,sum(tip) as tip,sum(miscCharge) as miscCharge,sum(deliveryFee) as deliveryFee,sum(isnull(surcharge,0)) as surcharge ")
        initSQLString.Append(" FROM [transactionPos].[dbo].[order]")
        ' BETWEEN includes both end points, so an order checked in exactly at the stop time is
        ' counted.
        initSQLString.Append(" where [checkInTime] BETWEEN ? AND ?")
        initSQLString.Append(" and [orderStatus] <> ? ")

        If initTerminalNo <> -1 Then
            initSQLString.Append(" and [terminalNo] = ?")
        End If

        If initEmployeeID <> "" Then
            initSQLString.Append(" and [initialOrderBy] = ?")
        End If

        If initStoreID <> "" Then
            initSQLString.Append(" and [storeID] = ?")
        End If

        ' initClause is added as raw SQL with no parameters of its own. A '?' inside it would
        ' shift the pairing of every later placeholder with its parameter.
        If initClause <> "" Then
            initSQLString.Append(" and " & initClause)
        End If

        ' The parameters are added in the same order as the conditions above: the time range, the
        ' excluded "Void" status, then terminal, employee and store when present. The two
        ' time-window values come last, which matches where their clause is appended.
        cmdParameterAdd("@checkInTime", DbType.DateTime, initStartTime, command)
        cmdParameterAdd("@checkInTime1", DbType.DateTime, initStopTime, command)
        cmdParameterAdd("@orderStatus", DbType.String, "Void", command)


        If initTerminalNo <> -1 Then
            cmdParameterAdd("@terminalNo", DbType.Int32, initTerminalNo, command)
        End If

        If initEmployeeID <> "" Then
            cmdParameterAdd("@initialOrderBy", DbType.String, initEmployeeID, command)
        End If

        If initStoreID <> "" Then
            cmdParameterAdd("@storeID", DbType.String, initStoreID, command)
        End If

        ' For each order, this takes the date part of checkInTime, turns it into text, appends "
        ' HH:mm", and casts the result back to a datetime. For example, a start of 11:00 and a
        ' stop of 14:00 keep only orders checked in from 11:00 to 14:00 on their own day. A window
        ' that crosses midnight, such as 22:00 to 02:00, has its lower bound above its upper
        ' bound, so it matches nothing.
        If initIsUseCustomizeTime Then
            initSQLString.AppendLine("  and checkInTime between  CAST (CAST( CAST(checkInTime AS DATE) as nvarchar ) + ? as datetime) ")
            initSQLString.AppendLine("         and  CAST (CAST( CAST(checkInTime AS DATE) as nvarchar ) +  ? as datetime)  ")

            ' FormatDateTime with ShortTime gives a 24-hour "HH:mm" string. The leading space
            ' separates it from the date text in the SQL concatenation.
            cmdParameterAdd("@checkInTime2", DbType.String, " " & FormatDateTime(initCustomizeStartTime, DateFormat.ShortTime), command)
            cmdParameterAdd("@checkInTime3", DbType.String, " " & FormatDateTime(initCustomizeStopTime, DateFormat.ShortTime), command)
        End If
        ' The grouping clause must be appended last, after every optional filter, including the
        ' time window.
        initSQLString.Append(" group by [orderType]")

        command.CommandText = initSQLString.ToString

        Dim oldConnectionState As ConnectionState = connection.State
        Try
            If connection.State = ConnectionState.Closed Then
                connection.Open()
            End If
            qualifyParameterDBCommand(command)

            dbReader = command.ExecuteReader(CommandBehavior.Default)


            While dbReader.Read
                initReturnData = New returnData
                ' CInt, CDbl and CStr raise a cast error on DBNull, for example a NULL orderType
                ' or a tip sum that is all NULL. The Catch block then discards every row read so
                ' far.
                initReturnData.vCount = CInt(dbReader("numOfOrder"))
                initReturnData.vTotal = CDbl(dbReader("totalAmount"))
                initReturnData.vNameID = CStr(dbReader("orderType"))
                initReturnData.vTax = CDbl(dbReader("tax"))
                initReturnData.vTip = CDbl(dbReader("tip"))
                initReturnData.vMiscCharge = CDbl(dbReader("miscCharge"))
                initReturnData.vDeliveryFee = CDbl(dbReader("deliveryFee"))

                initReturnData.vSurcharge = valDB(dbReader("surcharge"), 0)
                initListReturnData.Add(initReturnData)
            End While
            dbReader.Close()

        Catch ex As Exception
            ' On failure the caller gets an empty list, never a partial one.
            initListReturnData = New List(Of returnData)
            displayError(ex, defineVariable.errorType.sql, True, "", True)
        Finally
            If oldConnectionState = ConnectionState.Closed Then
                connection.Close()
            End If
        End Try
        Return initListReturnData

    End Function

    ''' <summary>
    ''' Reports paid orders per employee who opened them. Each entry holds the employee ID and name,
    ''' summed tip, misc charge and total, and the order count, sorted by last name. IsInvoiceTime
    ''' chooses whether the time range is applied to invoiceOrderTime or to checkInTime. The other
    ''' filters are optional, as in saleForOrderType.
    ''' </summary>
    Public Function getEmployeeTipReport(ByVal initStartTime As DateTime, ByVal initStopTime As DateTime, Optional ByVal initTerminalNo As Integer = -1, Optional ByVal initEmployeeID As String = "", Optional ByVal initStoreID As String = "", Optional ByVal IsInvoiceTime As Boolean = False) As List(Of returnData)
        Dim connection As System.Data.Common.DbConnection = DBfactory.CreateConnection
        connection.ConnectionString = trnConString
        Dim command As System.Data.Common.DbCommand = connection.CreateCommand()
        Dim dbReader As System.Data.Common.DbDataReader
        Dim initSQLString As New StringBuilder
        Dim initListReturnData As New List(Of returnData)
        Dim initReturnData As returnData
        command.Connection = connection
        command.CommandType = CommandType.Text

        initSQLString.Append("SELECT  [initialOrderBy],firstName,lastName,sum(tip) as tip, count(*) as countN,sum(miscCharge) as miscCharge,sum(total) as total ")
        initSQLString.Append(" FROM [transactionPos].[dbo].[order] as ord")
        ' The left join keeps orders whose initialOrderBy has no row in employeeInfo. Those rows
        ' come back with empty first and last names, and they still carry the employee ID.
        initSQLString.Append(" left join [employeePos].[dbo].[employeeInfo] as emp ")
        initSQLString.Append(" on ord.initialOrderBy = emp.ID")
        If IsInvoiceTime Then
            initSQLString.Append(" where [invoiceOrderTime] BETWEEN ? AND ?")
        Else
            initSQLString.Append(" where [checkInTime] BETWEEN ? AND ?")
        End If
        ' Only the "Paid" status is counted here, while saleForOrderType counts every status
        ' except "Void", so the two reports can differ over the same time range.
        initSQLString.Append(" and [orderStatus] = ? ")

        If initTerminalNo <> -1 Then
            initSQLString.Append(" and [terminalNo] = ?")
        End If

        If initEmployeeID <> "" Then
            initSQLString.Append(" and [initialOrderBy] = ?")
        End If

        If initStoreID <> "" Then
            initSQLString.Append(" and [storeID] = ?")
        End If

        ' Grouping by ID and both name columns gives one row per employee. Sorting by lastName
        ' alone leaves the order between employees who share a last name unspecified.
        initSQLString.Append(" group by initialOrderBy,firstName,lastName")
        initSQLString.Append("  order by lastName ASC")

        command.CommandText = initSQLString.ToString

        ' The parameter names change with IsInvoiceTime, but both pairs sit in the first two
        ' positions, matching the two '?' in whichever time condition was appended.
        If IsInvoiceTime Then
            cmdParameterAdd("@invoiceOrderTime", DbType.DateTime, initStartTime, command)
            cmdParameterAdd("@invoiceOrderTime1", DbType.DateTime, initStopTime, command)
        Else
            cmdParameterAdd("@checkInTime", DbType.DateTime, initStartTime, command)
            cmdParameterAdd("@checkInTime2", DbType.DateTime, initStopTime, command)
        End If

        cmdParameterAdd("@orderStatus", DbType.String, "Paid", command)


        If initTerminalNo <> -1 Then
            cmdParameterAdd("@terminalNo", DbType.Int32, initTerminalNo, command)
        End If

        If initEmployeeID <> "" Then
            cmdParameterAdd("@initialOrderBy", DbType.String, initEmployeeID, command)
        End If

        If initStoreID <> "" Then
            cmdParameterAdd("@storeID", DbType.String, initStoreID, command)
        End If

        Dim oldConnectionState As ConnectionState = connection.State
        Try
            If connection.State = ConnectionState.Closed Then
                connection.Open()
            End If
            qualifyParameterDBCommand(command)

            dbReader = command.ExecuteReader(CommandBehavior.Default)


            While dbReader.Read
                initReturnData = New returnData
                initReturnData.vInitialOrderBy = dbReader("initialOrderBy").ToString()
                initReturnData.vLastName = dbReader("lastName").ToString()
                initReturnData.vFirstName = dbReader("firstName").ToString()
                ' Here every sum and the count go through valDB with 0 as the second argument,
                ' unlike the direct casts in saleForOrderType.
                initReturnData.vTip = valDB(dbReader("tip"), 0)
                initReturnData.vCount = CInt(valDB(dbReader("countN"), 0))
                initReturnData.vMiscCharge = valDB(dbReader("miscCharge"), 0)
                initReturnData.vTotal = valDB(dbReader("total"), 0)

                initListReturnData.Add(initReturnData)
            End While
            dbReader.Close()

        Catch ex As Exception
            initListReturnData = New List(Of returnData)
            displayError(ex, defineVariable.errorType.sql, True, "", True)
        Finally
            If oldConnectionState = ConnectionState.Closed Then
                connection.Close()
            End If
        End Try
        Return initListReturnData

    End Function

    ''' <summary>
    ''' Reports paid orders per table group. Each entry holds the group ID and its name1, summed
    ''' tip, misc charge and total, and the order count, sorted by name1. Orders with no table group
    ''' are grouped together and labelled "Other". The time-column choice and the optional filters
    ''' work as in getEmployeeTipReport.
    ''' </summary>
    Public Function getTableGroupTipReport(ByVal initStartTime As DateTime, ByVal initStopTime As DateTime, Optional ByVal initTerminalNo As Integer = -1, Optional ByVal initEmployeeID As String = "", Optional ByVal initStoreID As String = "", Optional ByVal IsInvoiceTime As Boolean = False) As List(Of returnData)
        Dim connection As System.Data.Common.DbConnection = DBfactory.CreateConnection
        connection.ConnectionString = trnConString
        Dim command As System.Data.Common.DbCommand = connection.CreateCommand()
        Dim dbReader As System.Data.Common.DbDataReader
        Dim initSQLString As New StringBuilder
        Dim initListReturnData As New List(Of returnData)
        Dim initReturnData As returnData
        command.Connection = connection
        command.CommandType = CommandType.Text

        initSQLString.Append("SELECT tableGroup,tg.name1 as name1 , sum(tip) as tip, count(*) as countN,sum(miscCharge) as miscCharge,sum(total) as total ")
        initSQLString.Append(" FROM [transactionPos].[dbo].[order] as ord")
        ' The left join keeps orders whose tableGroup has no match in the tableGroup table. Such a
        ' group keeps its ID but gets an empty name1.
        initSQLString.Append(" left join [restaurantPos].[dbo].[tableGroup] as tg")
        initSQLString.Append(" on ord.tableGroup = tg.ID")
        If IsInvoiceTime Then
            initSQLString.Append(" where [invoiceOrderTime] BETWEEN ? AND ?")
        Else
            initSQLString.Append(" where [checkInTime] BETWEEN ? AND ?")
        End If
        initSQLString.Append(" and [orderStatus] = ? ")

        If initTerminalNo <> -1 Then
            initSQLString.Append(" and [terminalNo] = ?")
        End If

        If initEmployeeID <> "" Then
            initSQLString.Append(" and [initialOrderBy] = ?")
        End If

        If initStoreID <> "" Then
            initSQLString.Append(" and [storeID] = ?")
        End If

        ' tg.name1 must be in the grouping because it is selected alongside the aggregates.
        initSQLString.Append(" group by tableGroup,tg.name1")
        ' In SQL Server an ascending sort puts NULL names first, so the unmatched groups and the
        ' no-group row come before the named groups.
        initSQLString.Append(" order by name1 asc")

        command.CommandText = initSQLString.ToString

        If IsInvoiceTime Then
            cmdParameterAdd("@invoiceOrderTime", DbType.DateTime, initStartTime, command)
            cmdParameterAdd("@invoiceOrderTime1", DbType.DateTime, initStopTime, command)
        Else
            cmdParameterAdd("@checkInTime", DbType.DateTime, initStartTime, command)
            cmdParameterAdd("@checkInTime2", DbType.DateTime, initStopTime, command)
        End If

        cmdParameterAdd("@orderStatus", DbType.String, "Paid", command)


        If initTerminalNo <> -1 Then
            cmdParameterAdd("@terminalNo", DbType.Int32, initTerminalNo, command)
        End If

        If initEmployeeID <> "" Then
            cmdParameterAdd("@initialOrderBy", DbType.String, initEmployeeID, command)
        End If

        If initStoreID <> "" Then
            cmdParameterAdd("@storeID", DbType.String, initStoreID, command)
        End If

        Dim oldConnectionState As ConnectionState = connection.State
        Try
            If connection.State = ConnectionState.Closed Then
                connection.Open()
            End If
            qualifyParameterDBCommand(command)

            dbReader = command.ExecuteReader(CommandBehavior.Default)


            While dbReader.Read
                initReturnData = New returnData
                With initReturnData
                    ' A NULL tableGroup turns into an empty string through ToString. That empty ID
                    ' is the case the relabelling below catches.
                    .vNameID = dbReader("tableGroup").ToString()
                    .vName1 = dbReader("name1").ToString()
                    .vTip = valDB(dbReader("tip"), 0)
                    .vCount = CInt(valDB(dbReader("countN"), 0))
                    .vMiscCharge = valDB(dbReader("miscCharge"), 0)
                    ' Only an empty group ID is renamed "Other". A group ID that exists but has no
                    ' name keeps its ID and an empty name.
                    If .vNameID = "" Then
                        .vNameID = "Other"
                        .vName1 = "Other"
                    End If
                    .vTotal = valDB(dbReader("total"), 0)
                End With
                initListReturnData.Add(initReturnData)
            End While
            dbReader.Close()

        Catch ex As Exception
            ' Any error discards the rows read so far and returns an empty list.
            initListReturnData = New List(Of returnData)
            displayError(ex, defineVariable.errorType.sql, True, "", True)
        Finally
            If oldConnectionState = ConnectionState.Closed Then
                connection.Close()
            End If
        End Try
        Return initListReturnData

    End Function

End Class

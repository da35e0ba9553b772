Imports System.Data.Common
Imports System.Text
Partial Public Class dbService
    ''' <summary>
    ''' Sums count, total, tip, delivery fee, misc charge and tax over orders whose checkInTime lies
    ''' in the range, leaving out Void orders. Filters with default values (-1 or "") add no
    ''' condition. initClause is appended raw after " and ", so it must be a complete SQL predicate.
    ''' initIsShowMsg is passed to displayError twice, so this is the only method here where a
    ''' caller can keep a SQL error from being shown.
    ''' </summary>
    Public Function getTotalOrderSaleReport(initStartTime As Date, initStopTime As Date, Optional initTerminalNo As Integer = -1,
                                   Optional initEmployeeID As String = "", Optional initStoreID As String = "",
                                   Optional initOrdersStatus As String = "", Optional initIsShowMsg As Boolean = True, Optional initClause As String = "",
                                  Optional initOrderType As String = "", Optional initPaymentType As String = "") As returnData
        ' A new connection is built on every call from the shared factory and trnConString, so
        ' each report query runs on its own connection.
        Dim tmpConnection As DbConnection = DBfactory.CreateConnection
        tmpConnection.ConnectionString = trnConString
        Dim tmpCommand As DbCommand = tmpConnection.CreateCommand
        Dim tmpReader As DbDataReader
        Dim tmpStringBuilder As New StringBuilder
        Dim tmpProductData As New List(Of returnData)
        Dim tmpData As New returnData
        tmpCommand.Connection = tmpConnection
        tmpCommand.CommandType = CommandType.Text
        ' There is no GROUP BY, so the query returns exactly one row even when nothing matches. In
        ' that case count is 0 and each sum is NULL.
        tmpStringBuilder.Append("SELECT count(*) as numOfOrder,sum([total]) as totalAmount,sum(tip) as tip,sum(deliveryFee) as deliveryFee,sum(miscCharge) as miscCharge,sum(tax) as tax ")
        tmpStringBuilder.Append(" FROM [transactionPos].[dbo].[order]")
        ' BETWEEN includes both ends. An order checked in exactly at initStopTime is counted.
        tmpStringBuilder.Append(" where [checkInTime] BETWEEN ? AND ?")
        tmpStringBuilder.Append(" and [orderStatus] <> ? ")
        ' Each optional filter adds its ? marker here and its parameter further down, in the same
        ' sequence. Because the markers are positional, a new filter must add its marker and its
        ' parameter at matching positions.
        If initTerminalNo <> -1 Then
            tmpStringBuilder.Append(" and [terminalNo] = ?")
        End If
        If initEmployeeID <> "" Then
            tmpStringBuilder.Append(" and [initialOrderBy] = ?")
        End If
        If initStoreID <> "" Then
            tmpStringBuilder.Append(" and [storeID] = ?")
        End If
        ' The parameters are added in the order the ? markers appear: start, stop, the excluded
        ' status, then only those optional filters that were supplied.
        cmdParameterAdd("@checkInTime", DbType.DateTime, initStartTime, tmpCommand)
        cmdParameterAdd("@checkInTime1", DbType.DateTime, initStopTime, tmpCommand)
        cmdParameterAdd("@orderStatus", DbType.String, "Void", tmpCommand)
        If initTerminalNo <> -1 Then
            cmdParameterAdd("@terminalNo", DbType.Int32, initTerminalNo, tmpCommand)
        End If
        If initEmployeeID <> "" Then
            cmdParameterAdd("@initialOrderBy", DbType.String, initEmployeeID, tmpCommand)
        End If
        If initStoreID <> "" Then
            cmdParameterAdd("@storeID", DbType.String, initStoreID, tmpCommand)
        End If

        ' This condition applies on top of the "<> Void" condition. Passing "Void" therefore
        ' matches no rows and returns a count of 0. Passing "Paid" narrows the report to that one
        ' status.
        If initOrdersStatus <> "" Then
            If initOrdersStatus <> "" Then
                tmpStringBuilder.Append(" and [orderStatus] = ?")
                cmdParameterAdd("@orderStatus2", DbType.String, initOrdersStatus, tmpCommand)
            End If
        End If
        '20220205
        If initOrderType <> "" Then
            ' The marker and its parameter are added together, after the status filter, so they
            ' keep their positional order.
            tmpStringBuilder.Append(" and [orderType] = ?")
            cmdParameterAdd("@orderType", DbType.String, initOrderType, tmpCommand)

        End If
        '20220218
        If initPaymentType <> "" Then
            ' The payment type filter follows the same pattern. It comes after the order type so
            ' that the markers and parameters stay in step.
            tmpStringBuilder.Append(" and [paymentType] = ?")
            cmdParameterAdd("@paymentType", DbType.String, initPaymentType, tmpCommand)
        End If
        ' This is appended last and has no parameters. Any ? inside initClause would have no
        ' matching parameter.
        If initClause <> "" Then
            tmpStringBuilder.Append(" and " & initClause)
        End If
        tmpCommand.CommandText = tmpStringBuilder.ToString
        ' The connection is created above and has not been opened, so it starts Closed. The
        ' Finally block therefore closes whatever this method opened.
        Dim prevConState As ConnectionState = tmpConnection.State
        Try
            If tmpConnection.State = ConnectionState.Closed Then
                tmpConnection.Open()
            End If
            qualifyParameterDBCommand(tmpCommand)
            tmpReader = tmpCommand.ExecuteReader(CommandBehavior.Default)
            ' The single aggregate row is copied into a new returnData. valDB receives 0 as the
            ' fallback for the NULL sums that an empty range produces.
            Do While tmpReader.Read
                tmpData = New returnData
                tmpData.vCount = CInt(valDB(tmpReader("numOfOrder"), 0))
                tmpData.vTotal = CDec(valDB(tmpReader("totalAmount"), 0))
                tmpData.vTip = CDec(valDB(tmpReader("tip"), 0))
                tmpData.vDeliveryFee = CDec(valDB(tmpReader("deliveryFee"), 0))
                tmpData.vMiscCharge = CDec(valDB(tmpReader("miscCharge"), 0))
                tmpData.vTax = CDec(valDB(tmpReader("tax"), 0))
            Loop
            tmpReader.Close()
        Catch ex As Exception
            ' After a failure the caller receives a fresh returnData in place of a partly filled
            ' one. No error marker is set here, unlike getTotalUnpaidOrder.
            tmpData = New returnData
            displayError(ex, defineVariable.errorType.sql, initIsShowMsg, "", initIsShowMsg)
        Finally
            ' The connection is closed only if it was closed before the call, so this method
            ' leaves the connection in the state it found it.
            If prevConState = ConnectionState.Closed Then
                tmpConnection.Close()
            End If
        End Try
        Return tmpData
    End Function
    ''' <summary>
    ''' Returns the same totals as the sale report, but only for non-Void orders flagged isNoTax.
    ''' Here the raw clause is initSqlClause, and SQL errors are always displayed.
    ''' </summary>
    Public Function getTotalOrderNoTax(initStartTime As Date, initStopTime As Date, Optional initTerminalNo As Integer = -1,
                                   Optional initEmployeeID As String = "", Optional initStoreID As String = "",
                                   Optional initSqlClause As String = "") As returnData
        Dim tmpConnection As DbConnection = DBfactory.CreateConnection
        tmpConnection.ConnectionString = trnConString
        Dim tmpCommand As DbCommand = tmpConnection.CreateCommand
        Dim tmpReader As DbDataReader
        Dim tmpStringBuilder As New StringBuilder
        Dim tmpProductData As New List(Of returnData)
        Dim tmpData As New returnData
        tmpCommand.Connection = tmpConnection
        tmpCommand.CommandType = CommandType.Text
        ' isnull turns empty sums into 0 on the server. An empty range therefore yields count 0
        ' and totals of 0 even before valDB runs.
        tmpStringBuilder.Append("select count(*) as numOfOrder, isnull(sum(total),0) as totalAmount")
        tmpStringBuilder.Append(" ,isnull(sum([tip]),0) as tip ,isnull(sum(miscCharge),0) as miscCharge, isnull(sum(tax),0) as tax, isnull(sum(deliveryFee),0) as deliveryFee")
        tmpStringBuilder.Append(" FROM [transactionPos].[dbo].[order]")
        tmpStringBuilder.Append(" where [checkInTime] BETWEEN ? AND ?")
        tmpStringBuilder.Append(" and [orderStatus] <> ? ")
        ' This marker is bound to the constant True below. It is the fourth positional parameter,
        ' after start, stop and the Void status.
        tmpStringBuilder.Append(" and [isNoTax] = ? ")
        If initTerminalNo <> -1 Then
            tmpStringBuilder.Append(" and [terminalNo] = ?")
        End If
        If initEmployeeID <> "" Then
            tmpStringBuilder.Append(" and [initialOrderBy] = ?")
        End If
        If initStoreID <> "" Then
            tmpStringBuilder.Append(" and [storeID] = ?")
        End If
        ' The raw clause is added before CommandText is set, so it is part of the executed text.
        If initSqlClause <> "" Then
            tmpStringBuilder.Append(" and " & initSqlClause)
        End If
        tmpCommand.CommandText = tmpStringBuilder.ToString
        cmdParameterAdd("@checkInTime", DbType.DateTime, initStartTime, tmpCommand)
        cmdParameterAdd("@checkInTime1", DbType.DateTime, initStopTime, tmpCommand)
        cmdParameterAdd("@orderStatus", DbType.String, "Void", tmpCommand)
        ' Only orders with isNoTax true are counted.
        cmdParameterAdd("@isNoTax", DbType.Boolean, True, tmpCommand)
        If initTerminalNo <> -1 Then
            cmdParameterAdd("@terminalNo", DbType.Int32, initTerminalNo, tmpCommand)
        End If
        If initEmployeeID <> "" Then
            cmdParameterAdd("@initialOrderBy", DbType.String, initEmployeeID, tmpCommand)
        End If
        If initStoreID <> "" Then
            cmdParameterAdd("@storeID", DbType.String, initStoreID, tmpCommand)
        End If

        Dim prevConState As ConnectionState = tmpConnection.State
        Try
            If tmpConnection.State = ConnectionState.Closed Then
                tmpConnection.Open()
            End If
            qualifyParameterDBCommand(tmpCommand)
            tmpReader = tmpCommand.ExecuteReader(CommandBehavior.Default)
            Do While tmpReader.Read
                tmpData = New returnData
                tmpData.vCount = CInt(valDB(tmpReader("numOfOrder"), 0))
                tmpData.vTotal = CDec(valDB(tmpReader("totalAmount"), 0))
                tmpData.vTax = CDec(valDB(tmpReader("tax"), 0))
                tmpData.vMiscCharge = CDec(valDB(tmpReader("miscCharge"), 0))
                tmpData.vDeliveryFee = CDec(valDB(tmpReader("deliveryFee"), 0))
                tmpData.vTip = CDec(valDB(tmpReader("tip"), 0))
            Loop
            tmpReader.Close()
        Catch ex As Exception
            tmpData = New returnData
            ' Unlike getTotalOrderSaleReport, errors are always shown here, whatever the caller
            ' wants.
            displayError(ex, defineVariable.errorType.sql, True, "", True)
        Finally
            If prevConState = ConnectionState.Closed Then
                tmpConnection.Close()
            End If
        End Try
        Return tmpData
    End Function
    ''' <summary>
    ''' Counts and sums payAmount from the payOut table for Cash payouts in the payOutTime range.
    ''' Terminal and employee are matched against the columns terminal and payBy, not terminalNo and
    ''' initialOrderBy.
    ''' </summary>
    Public Function getTotalCashPayout(initStartTime As Date, initStopTime As Date, Optional initTerminalNo As Integer = -1,
                                   Optional initEmployeeID As String = "", Optional initStoreID As String = "",
                                   Optional initSqlClause As String = "") As returnData
        Dim tmpConnection As DbConnection = DBfactory.CreateConnection
        tmpConnection.ConnectionString = trnConString
        Dim tmpCommand As DbCommand = tmpConnection.CreateCommand
        Dim tmpReader As DbDataReader
        Dim tmpStringBuilder As New StringBuilder
        Dim tmpProductData As New List(Of returnData)
        Dim tmpData As New returnData
        tmpCommand.Connection = tmpConnection
        tmpCommand.CommandType = CommandType.Text
        ' The count alias is countA here, not numOfOrder. The read loop below must use the same
        ' name.
        tmpStringBuilder.Append("SELECT count(*) as countA,sum([payAmount]) as totalAmount ")
        tmpStringBuilder.Append(" FROM [transactionPos].[dbo].[payOut]")
        tmpStringBuilder.Append(" where payOutTime BETWEEN ? AND ?")
        tmpStringBuilder.Append(" and [paymentType] = ? ")
        If initTerminalNo <> -1 Then
            ' The payOut table names its terminal column terminal, so the order-table column name
            ' would not work here.
            tmpStringBuilder.Append(" and [terminal] = ?")
        End If
        If initEmployeeID <> "" Then
            tmpStringBuilder.Append(" and [payBy] = ?")
        End If
        If initStoreID <> "" Then
            tmpStringBuilder.Append(" and [storeID] = ?")
        End If
        ' CommandText is set before the optional clause is appended. It is assigned again below
        ' when a clause is present, so the clause is still executed.
        tmpCommand.CommandText = tmpStringBuilder.ToString
        cmdParameterAdd("@payOutTime", DbType.DateTime, initStartTime, tmpCommand)
        cmdParameterAdd("@payOutTime1", DbType.DateTime, initStopTime, tmpCommand)
        cmdParameterAdd("@paymentType", DbType.String, "Cash", tmpCommand)
        If initTerminalNo <> -1 Then
            cmdParameterAdd("@terminal", DbType.Int32, initTerminalNo, tmpCommand)
        End If
        If initEmployeeID <> "" Then
            cmdParameterAdd("@payBy", DbType.String, initEmployeeID, tmpCommand)
        End If
        If initStoreID <> "" Then
            cmdParameterAdd("@storeID", DbType.String, initStoreID, tmpCommand)
        End If
        ' The raw clause goes after all positional markers and adds no parameter. The text is
        ' rebuilt so CommandText includes it.
        If initSqlClause <> "" Then
            tmpStringBuilder.Append(" and " & initSqlClause)
            tmpCommand.CommandText = tmpStringBuilder.ToString
        End If
        Dim prevConState As ConnectionState = tmpConnection.State
        Try
            If tmpConnection.State = ConnectionState.Closed Then
                tmpConnection.Open()
            End If
            qualifyParameterDBCommand(tmpCommand)
            tmpReader = tmpCommand.ExecuteReader(CommandBehavior.Default)
            Do While tmpReader.Read
                tmpData = New returnData
                tmpData.vCount = CInt(valDB(tmpReader("countA"), 0))
                tmpData.vTotal = CDec(valDB(tmpReader("totalAmount"), 0))
            Loop
            tmpReader.Close()
        Catch ex As Exception
            tmpData = New returnData
            displayError(ex, defineVariable.errorType.sql, True, "", True)
        Finally
            If prevConState = ConnectionState.Closed Then
                tmpConnection.Close()
            End If
        End Try
        Return tmpData
    End Function
    ''' <summary>
    ''' Same shape as getTotalCashPayout, but over the refund table: refundTime for the range,
    ''' refundBy for the employee, and only Cash refunds.
    ''' </summary>
    Public Function getTotalCashRefund(initStartTime As Date, initStopTime As Date, Optional initTerminalNo As Integer = -1,
                                   Optional initEmployeeID As String = "", Optional initStoreID As String = "",
                                   Optional initSqlClause As String = "") As returnData
        Dim tmpConnection As DbConnection = DBfactory.CreateConnection
        tmpConnection.ConnectionString = trnConString
        Dim tmpCommand As DbCommand = tmpConnection.CreateCommand
        Dim tmpReader As DbDataReader
        Dim tmpStringBuilder As New StringBuilder
        Dim tmpProductData As New List(Of returnData)
        Dim tmpData As New returnData
        tmpCommand.Connection = tmpConnection
        tmpCommand.CommandType = CommandType.Text
        ' With no matching refunds, count is 0 and the sum is NULL, which valDB falls back to 0 in
        ' the read loop.
        tmpStringBuilder.Append("SELECT count(*) as countA,sum([refundAmount]) as totalAmount ")
        tmpStringBuilder.Append(" FROM [transactionPos].[dbo].[refund]")
        tmpStringBuilder.Append(" where refundTime BETWEEN ? AND ?")
        tmpStringBuilder.Append(" and [paymentType] = ? ")
        If initTerminalNo <> -1 Then
            tmpStringBuilder.Append(" and [terminal] = ?")
        End If
        If initEmployeeID <> "" Then
            tmpStringBuilder.Append(" and [refundBy] = ?")
        End If
        If initStoreID <> "" Then
            tmpStringBuilder.Append(" and [storeID] = ?")
        End If
        cmdParameterAdd("@refundTime", DbType.DateTime, initStartTime, tmpCommand)
        cmdParameterAdd("@refundTime1", DbType.DateTime, initStopTime, tmpCommand)
        cmdParameterAdd("@paymentType", DbType.String, "Cash", tmpCommand)
        If initTerminalNo <> -1 Then
            cmdParameterAdd("@terminal", DbType.Int32, initTerminalNo, tmpCommand)
        End If
        If initEmployeeID <> "" Then
            cmdParameterAdd("@refundBy", DbType.String, initEmployeeID, tmpCommand)
        End If
        If initStoreID <> "" Then
            cmdParameterAdd("@storeID", DbType.String, initStoreID, tmpCommand)
        End If
        ' Here CommandText is set once, after the optional clause, so no second assignment is
        ' needed.
        If initSqlClause <> "" Then
            tmpStringBuilder.Append(" and " & initSqlClause)
        End If
        tmpCommand.CommandText = tmpStringBuilder.ToString
        Dim prevConState As ConnectionState = tmpConnection.State
        Try
            If tmpConnection.State = ConnectionState.Closed Then
                tmpConnection.Open()
            End If
            qualifyParameterDBCommand(tmpCommand)
            tmpReader = tmpCommand.ExecuteReader(CommandBehavior.Default)
            Do While tmpReader.Read
                tmpData = New returnData
                tmpData.vCount = CInt(valDB(tmpReader("countA"), 0))
                tmpData.vTotal = CDec(valDB(tmpReader("totalAmount"), 0))
            Loop
            tmpReader.Close()
        Catch ex As Exception
            tmpData = New returnData
            displayError(ex, defineVariable.errorType.sql, True, "", True)
        Finally
            If prevConState = ConnectionState.Closed Then
                tmpConnection.Close()
            End If
        End Try
        Return tmpData
    End Function
    ''' <summary>
    '''Total unpaid order between timesession...
    ''' </summary>
    Public Function getTotalUnpaidOrder(initStartTime As Date, initStopTime As Date, initTimeSession As Integer, Optional initTerminalNo As Integer = -1,
                                   Optional initEmployeeID As String = "", Optional initStoreID As String = "") As returnData
        ' Counts and sums the total of orders in the range whose status is Sent, Append or Check.
        ' It applies the same optional terminal, employee and store filters as the sale report.
        Dim tmpConnection As DbConnection = DBfactory.CreateConnection
        tmpConnection.ConnectionString = trnConString
        Dim tmpCommand As DbCommand = tmpConnection.CreateCommand
        Dim tmpReader As DbDataReader
        Dim tmpStringBuilder As New StringBuilder
        Dim tmpProductData As New List(Of returnData)
        Dim tmpData As New returnData
        tmpCommand.Connection = tmpConnection
        tmpCommand.CommandType = CommandType.Text
        tmpStringBuilder.Append("SELECT count(*) as numOfOrder,sum([total]) as totalAmount")
        tmpStringBuilder.Append(" FROM [transactionPos].[dbo].[order]")
        tmpStringBuilder.Append(" where [checkInTime] BETWEEN ? AND ?")
        ' The three status markers are grouped in parentheses. Without them, the following AND
        ' filters would bind only to the last OR branch.
        tmpStringBuilder.Append(" and ( [orderStatus] = ? or [orderStatus] = ? or [orderStatus] = ? )")
        If initTerminalNo <> -1 Then
            tmpStringBuilder.Append(" and [terminalNo] = ?")
        End If
        If initEmployeeID <> "" Then
            tmpStringBuilder.Append(" and [initialOrderBy] = ?")
        End If
        If initStoreID <> "" Then
            tmpStringBuilder.Append(" and [storeID] = ?")
        End If
        tmpCommand.CommandText = tmpStringBuilder.ToString
        cmdParameterAdd("@checkInTime", DbType.DateTime, initStartTime, tmpCommand)
        cmdParameterAdd("@checkInTime1", DbType.DateTime, initStopTime, tmpCommand)
        ' These three constants fill the three status markers in order: Sent, Append, Check.
        cmdParameterAdd("@orderStatus", DbType.String, "Sent", tmpCommand)
        cmdParameterAdd("@orderStatus2", DbType.String, "Append", tmpCommand)
        cmdParameterAdd("@orderStatus3", DbType.String, "Check", tmpCommand)
        If initTerminalNo <> -1 Then
            cmdParameterAdd("@terminalNo", DbType.Int32, initTerminalNo, tmpCommand)
        End If
        If initEmployeeID <> "" Then
            cmdParameterAdd("@initialOrderBy", DbType.String, initEmployeeID, tmpCommand)
        End If
        If initStoreID <> "" Then
            cmdParameterAdd("@storeID", DbType.String, initStoreID, tmpCommand)
        End If

        Dim prevConState As ConnectionState = tmpConnection.State
        Try
            If tmpConnection.State = ConnectionState.Closed Then
                tmpConnection.Open()
            End If
            qualifyParameterDBCommand(tmpCommand)
            tmpReader = tmpCommand.ExecuteReader(CommandBehavior.Default)
            Do While tmpReader.Read
                tmpData = New returnData
                tmpData.vCount = CInt(valDB(tmpReader("numOfOrder"), 0))
                tmpData.vTotal = CDec(valDB(tmpReader("totalAmount"), 0))
            Loop
            tmpReader.Close()
        Catch ex As Exception
            tmpData = New returnData
            ' Only this method marks a failure. vErrorIndex is set to -1, so a caller can tell a
            ' failed query from a real zero count.
            tmpData.vErrorIndex = -1
            displayError(ex, defineVariable.errorType.sql, True, "", True)
        Finally
            If prevConState = ConnectionState.Closed Then
                tmpConnection.Close()
            End If
        End Try
        Return tmpData
    End Function
    ''' <summary>
    ''' Returns one page of orderIDs for the kitchen display. initCurrentPage is zero-based and
    ''' initPageSize is the page length. initIsBump chooses between pending orders (oldest first)
    ''' and orders already marked as bumped (newest first). On error it returns an empty list.
    ''' </summary>
    Public Function getKitchenOrderID(initStartTime As Date, initStopTime As Date, initCurrentPage As Integer,
                                       initPageSize As Integer, initIsBump As Boolean,
                                   Optional initSqlClause As String = "") As List(Of String)
        Dim tmpConnection As DbConnection = DBfactory.CreateConnection
        tmpConnection.ConnectionString = trnConString
        Dim tmpCommand As DbCommand = tmpConnection.CreateCommand
        Dim tmpReader As DbDataReader
        Dim tmpData As New List(Of String)
        Dim tmpStr As String = ""
        Dim tmpStringBuilder As New StringBuilder
        tmpCommand.Connection = tmpConnection
        tmpCommand.CommandType = CommandType.Text
        ' The pending view selects orders printed to the kitchen at least once (printNumkitchen >
        ' 0) with kitchenDisplayStatus at or below 0, numbered by checkInTime ascending.
        If initIsBump = False Then
            tmpStringBuilder.Append("SELECT [orderID] FROM (SELECT ROW_NUMBER() OVER")
            tmpStringBuilder.Append("(ORDER BY checkInTime ASC) AS rownum, * FROM [transactionPos].[dbo].[order] where checkInTime between ? and ? and printNumkitchen > ? and kitchenDisplayStatus <= ? ")
            ' initSqlClause is appended with no leading " and ", so the caller must supply its own
            ' connective. It sits inside the subquery, so it filters rows before they are
            ' numbered.
            If initSqlClause <> "" Then
                tmpStringBuilder.Append(initSqlClause)
            End If
            ' Paging is done by filtering on the ROW_NUMBER value from the derived table, keeping
            ' rows from the page's first row number to its last.
            tmpStringBuilder.Append(" ) AS tmpOrderID ")
            tmpStringBuilder.Append(" WHERE (rownum >= ? And rownum <= ?)")
            cmdParameterAdd("@checkInTime", DbType.DateTime, initStartTime, tmpCommand)
            cmdParameterAdd("@checkInTime1", DbType.DateTime, initStopTime, tmpCommand)
            cmdParameterAdd("@printNumkitchen", DbType.Int32, 0, tmpCommand)
            cmdParameterAdd("@kitchenDisplayStatus", DbType.Int32, 0, tmpCommand)
            ' Page bounds: with page 2 and size 10, the rows kept are 21 through 30. Page 0 gives
            ' rows 1 through 10.
            cmdParameterAdd("@rowNum", DbType.Int32, (initCurrentPage * initPageSize) + 1, tmpCommand)
            cmdParameterAdd("@rowNum2", DbType.Int32, (initCurrentPage * initPageSize) + initPageSize, tmpCommand)
        Else
            ' The bump view reverses the order to newest first and keeps kitchenDisplayStatus at 1
            ' or more.
            tmpStringBuilder.Append("SELECT [orderID] FROM (SELECT ROW_NUMBER() OVER")
            tmpStringBuilder.Append("(ORDER BY checkInTime DESC) AS rownum, * FROM [transactionPos].[dbo].[order] where checkInTime between ? and ? and printNumkitchen > ? and kitchenDisplayStatus >= ? ")
            If initSqlClause <> "" Then
                tmpStringBuilder.Append(initSqlClause)
            End If
            tmpStringBuilder.Append(" ) AS tmpOrderID ")
            tmpStringBuilder.Append(" WHERE (rownum >= ? And rownum <= ?) ")

            cmdParameterAdd("@checkInTime3", DbType.DateTime, initStartTime, tmpCommand)
            cmdParameterAdd("@checkInTime4", DbType.DateTime, initStopTime, tmpCommand)
            cmdParameterAdd("@printNumkitchen5", DbType.Int32, 0, tmpCommand)
            ' This constant 1 is the lower bound for kitchenDisplayStatus in the bumped view. The
            ' pending view uses 0 as an upper bound, so the two views do not overlap for
            ' whole-number statuses.
            cmdParameterAdd("@kitchenDisplayStatus6", DbType.Int32, 1, tmpCommand)
            cmdParameterAdd("@rowNum7", DbType.Int32, (initCurrentPage * initPageSize) + 1, tmpCommand)
            cmdParameterAdd("@rowNum8", DbType.Int32, (initCurrentPage * initPageSize) + initPageSize, tmpCommand)
        End If

        tmpCommand.CommandText = tmpStringBuilder.ToString
        Dim prevConState As ConnectionState = tmpConnection.State
        Try
            If tmpConnection.State = ConnectionState.Closed Then
                tmpConnection.Open()
            End If
            qualifyParameterDBCommand(tmpCommand)
            tmpReader = tmpCommand.ExecuteReader(CommandBehavior.Default)
            Do While tmpReader.Read
                ' A NULL orderID becomes an empty string, so the list keeps one entry per returned
                ' row.
                If Convert.IsDBNull(tmpReader("orderID")) Then
                    tmpStr = ""
                Else
                    tmpStr = CStr(tmpReader("orderID"))
                End If
                tmpData.Add(tmpStr)
            Loop
            tmpReader.Close()
        Catch ex As Exception
            ' On failure any IDs already read are discarded, and the caller gets an empty list.
            tmpData = New List(Of String)
            displayError(ex, defineVariable.errorType.sql, True, "", True)
        Finally
            If prevConState = ConnectionState.Closed Then
                tmpConnection.Close()
            End If
        End Try
        Return tmpData
    End Function
    ''' <summary>
    ''' A paged orderID list like getKitchenOrderID, but read through logConString from an
    ''' unqualified [order] table, so the table comes from that connection's database. Results are
    ''' limited to one printerName, and no extra SQL clause is accepted.
    ''' </summary>
    Public Function getKitchenOrderIDForBackKitchenDisplay(initStartTime As Date, initStopTime As Date, initCurrentPage As Integer,
                                       initPageSize As Integer, initIsBump As Boolean, initPrinterName As String) As List(Of String)
        Dim tmpConnection As DbConnection = DBfactory.CreateConnection
        ' This is the only method here that uses logConString, not trnConString.
        tmpConnection.ConnectionString = logConString
        Dim tmpCommand As DbCommand = tmpConnection.CreateCommand
        Dim tmpReader As DbDataReader
        Dim tmpData As New List(Of String)
        Dim tmpStr As String = ""
        Dim tmpStringBuilder As New StringBuilder
        tmpCommand.Connection = tmpConnection
        tmpCommand.CommandType = CommandType.Text
        If initIsBump = False Then
            tmpStringBuilder.Append("SELECT [orderID] FROM (SELECT ROW_NUMBER() OVER")
            ' printNumkitchen >= 0 here, so unlike getKitchenOrderID, orders with a print count of
            ' 0 are included. printerName is the last marker inside the subquery, before the two
            ' row bounds.
            tmpStringBuilder.Append("(ORDER BY checkInTime ASC) AS rownum, * FROM [order] where checkInTime between ? and ? and printNumkitchen >= ? and kitchenDisplayStatus <= ? and printerName = ? ) AS tmpOrderID ")
            tmpStringBuilder.Append(" WHERE (rownum >= ? And rownum <= ?)")
            cmdParameterAdd("@checkInTime", DbType.DateTime, initStartTime, tmpCommand)
            cmdParameterAdd("@checkInTime1", DbType.DateTime, initStopTime, tmpCommand)
            cmdParameterAdd("@printNumkitchen", DbType.Int32, 0, tmpCommand)
            cmdParameterAdd("@kitchenDisplayStatus", DbType.Int32, 0, tmpCommand)
            ' The printer name is added between the status and the row bounds, matching where its
            ' marker sits in the text.
            cmdParameterAdd("@printerName", DbType.String, initPrinterName, tmpCommand)
            cmdParameterAdd("@rowNum", DbType.Int32, (initCurrentPage * initPageSize) + 1, tmpCommand)
            cmdParameterAdd("@rowNum2", DbType.Int32, (initCurrentPage * initPageSize) + initPageSize, tmpCommand)
        Else
            tmpStringBuilder.Append("SELECT [orderID] FROM (SELECT ROW_NUMBER() OVER")
            ' In the bumped branch, the same printer filter applies to orders with
            ' kitchenDisplayStatus of 1 or more, numbered newest first.
            tmpStringBuilder.Append("(ORDER BY checkInTime DESC) AS rownum, * FROM [order] where checkInTime between ? and ? and printNumkitchen >= ? and kitchenDisplayStatus >= ? and printerName = ? ) AS tmpOrderID ")
            tmpStringBuilder.Append(" WHERE (rownum >= ? And rownum <= ?) ")

            cmdParameterAdd("@checkInTime3", DbType.DateTime, initStartTime, tmpCommand)
            cmdParameterAdd("@checkInTime4", DbType.DateTime, initStopTime, tmpCommand)
            cmdParameterAdd("@printNumkitchen5", DbType.Int32, 0, tmpCommand)
            ' The bumped and pending branches differ only in sort direction and this status bound.
            ' The parameter names differ, but they still fill the markers in order.
            cmdParameterAdd("@kitchenDisplayStatus6", DbType.Int32, 1, tmpCommand)
            cmdParameterAdd("@printerName7", DbType.String, initPrinterName, tmpCommand)
            cmdParameterAdd("@rowNum8", DbType.Int32, (initCurrentPage * initPageSize) + 1, tmpCommand)
            cmdParameterAdd("@rowNum9", DbType.Int32, (initCurrentPage * initPageSize) + initPageSize, tmpCommand)
        End If

        tmpCommand.CommandText = tmpStringBuilder.ToString
        Dim prevConState As ConnectionState = tmpConnection.State
        Try
            If tmpConnection.State = ConnectionState.Closed Then
                tmpConnection.Open()
            End If
            qualifyParameterDBCommand(tmpCommand)
            tmpReader = tmpCommand.ExecuteReader(CommandBehavior.Default)
            Do While tmpReader.Read
                If Convert.IsDBNull(tmpReader("orderID")) Then
                    tmpStr = ""
                Else
                    tmpStr = CStr(tmpReader("orderID"))
                End If
                tmpData.Add(tmpStr)
            Loop
            tmpReader.Close()
        Catch ex As Exception
            tmpData = New List(Of String)
            displayError(ex, defineVariable.errorType.sql, True, "", True)
        Finally
            If prevConState = ConnectionState.Closed Then
                tmpConnection.Close()
            End If
        End Try
        Return tmpData
    End Function

End Class

' Reads sales and close-out data from the transaction database for reporting: per-item sales
' totals, orders modified in a time window with their sum and count, and the cash-in and close-out
' records of a terminal. Every method follows the same pattern. It creates its own connection,
' builds a command with "?" markers, adds parameters in the same order as the markers, and opens
' the connection only if it is closed. It then runs qualifyParameterDBCommand before executing and
' closes the connection afterwards only if it was closed at the start. On any exception, each
' method calls displayError and returns an empty or default result instead of throwing.
Imports System.Data.Common
Imports System.Text
Imports velmeTia.defineVariable


Partial Public Class dbService

    ''' <summary>
    ''' Returns quantity and price totals per menu name for orders checked in between the two times.
    ''' Dishes and sub dishes are combined in one result. Optional filters are skipped when they
    ''' keep their defaults: -1 for the terminal and an empty string for the IDs. initActionSort 2
    ''' sorts by quantity descending; 1 and any other value sort by name ascending.
    ''' </summary>
    Public Function saleForFoodTypeDetail(ByVal initStartTime As DateTime, ByVal initStopTime As DateTime,
                                    Optional ByVal initTerminalNo As Integer = -1,
                                    Optional ByVal initEmployeeID As String = "",
                                    Optional ByVal initStoreID As String = "",
                                    Optional ByVal initFoodTypeID As String = "",
                                    Optional ByVal initActionSort As Integer = -1) As List(Of returnData)
        Dim cn As DbConnection = DBfactory.CreateConnection()
        cn.ConnectionString = trnConString
        Dim cmd As DbCommand = cn.CreateCommand()
        Dim rd As DbDataReader
        Dim sql As New StringBuilder
        Dim returnList As New List(Of returnData)
        cmd.Connection = cn
        cmd.CommandType = CommandType.Text

        ' The first branch sums main dishes grouped by menu name. Because the status test on
        ' tranOrderDish sits in WHERE, orders with no orderDish rows drop out despite the left
        ' join.
        sql.Append(" SELECT sum(tranOrderDish.price) as Price ,menuDish.[name1] as name1,sum(tranOrderDish.quantity) as quantity")
        sql.Append(" FROM  [transactionPos].[dbo].[order] as fullOrder")
        sql.Append(" left join [transactionPos].[dbo].[orderDish] as tranOrderDish on fullOrder.orderID = tranOrderDish.orderID ")
        sql.Append(" left join [restaurantPos].[dbo].[menuDish] as menuDish on tranOrderDish.itemID = menuDish.dishID")
        sql.Append(" left join [restaurantPos].[dbo].[menuFoodType] as foodType on foodType.foodTypeID = menuDish.foodTypeID")
        sql.Append(" where [checkInTime] BETWEEN ? AND ?")
        sql.Append(" and tranOrderDish.status <> ?")
        ' Order dish IDs matching the pattern bound below ("S-" followed by anything) are left out
        ' of the totals.
        sql.Append(" and tranOrderDish.orderDishID  not like ? ")
        ' An order counts if its status is Append, Sent, Check or Paid. A Void order counts only
        ' when its splitStatus equals moneySplit or multiPay. This block is repeated in the sub
        ' dish branch and needs its own eight parameters there.
        sql.Append("  and ( orderStatus = ? or orderStatus = ? or orderStatus = ? or orderStatus = ? or (orderStatus = ? and splitStatus = ?) or (orderStatus = ? and splitStatus = ?) ) ")
        ' Each optional filter appended here must have a matching parameter added, in the same
        ' position, in the dish parameter block below.
        If initTerminalNo <> -1 Then
            sql.Append(" and [terminalNo] = ?")
        End If
        If initEmployeeID <> "" Then
            sql.Append(" and [initialOrderBy] = ?")
        End If
        If initStoreID <> "" Then
            sql.Append(" and fullOrder.[storeID] = ?")
        End If
        If initFoodTypeID <> "" Then
            sql.Append(" and [foodType].[foodTypeID] = ?")
        End If
        sql.Append(" group by menuDish.[name1]")
        ' UNION ALL keeps rows from both branches without merging them. A name that appears as
        ' both a dish and a sub dish, say "Rice", comes back as two separate rows.
        sql.Append(" union all")
        'sub dish
        sql.Append(" SELECT sum(tranOrderSubDish.price) as Price ,menuSubDish.[name1] as name1,sum(tranOrderSubDish.quantity) as quantity")
        ' The second branch sums sub dishes. It reaches them through orderDish, so the order-level
        ' filters apply to the parent order.
        sql.Append(" From [transactionPos].[dbo].[order] as fullOrder")
        sql.Append(" left join [transactionPos].[dbo].[orderDish] as tranOrderDish on tranOrderDish.orderID = fullOrder.OrderID")
        sql.Append(" left join [transactionPos].[dbo].[orderSubDish] as tranOrderSubDish on tranOrderSubDish.orderDishID = tranOrderDish.OrderDishID")
        sql.Append(" left join [restaurantPos].[dbo].[menuSubDish] as menuSubDish on  menuSubDish.subDishID =tranOrderSubDish.itemID")
        sql.Append(" left join [restaurantPos].[dbo].[menuFoodType] as foodType on foodType.foodTypeID = menuSubDish.foodTypeID")
        sql.Append(" where [checkInTime] BETWEEN ? AND ?")
        ' This branch has two status markers, one for the parent dish and one for the sub dish, so
        ' its parameter block has one more entry than the dish block.
        sql.Append(" and tranOrderDish.status <> ? and tranOrderSubDish.status <> ?")
        sql.Append(" and tranOrderDish.orderDishID not like ? ")
        sql.Append("  and ( orderStatus = ? or orderStatus = ? or orderStatus = ? or orderStatus = ? or (orderStatus = ? and splitStatus = ?) or (orderStatus = ? and splitStatus = ?) ) ")
        If initTerminalNo <> -1 Then
            sql.Append(" and [terminalNo] = ?")
        End If
        If initEmployeeID <> "" Then
            sql.Append(" and [initialOrderBy] = ?")
        End If
        If initStoreID <> "" Then
            sql.Append(" and fullOrder.[storeID] = ?")
        End If
        If initFoodTypeID <> "" Then
            sql.Append(" and [foodType].[foodTypeID] = ?")
        End If
        ' The ORDER BY below follows the last SELECT and therefore sorts the whole combined
        ' result, not just the sub dish rows.
        sql.Append(" group by menuSubDish.[name1]")
        If initActionSort = 1 Then
            sql.Append(" order by name1 asc")
        ElseIf initActionSort = 2 Then
            sql.Append(" order by quantity desc")
        Else
            sql.Append(" order by name1 asc")
        End If

        '--dish
        'by checkin time
        cmdParameterAdd("@checkInTime", DbType.DateTime, initStartTime, cmd)
        ' The "?" markers bind by position, so these values must follow the marker order exactly.
        ' The names passed are labels only. For example, with no optional filters the dish branch
        ' takes 12 values and the sub dish branch takes 13, 25 in total.
        cmdParameterAdd("@checkInTime1", DbType.DateTime, initStopTime, cmd)
        cmdParameterAdd("@tranOrderDish.status", DbType.String, "Deleted", cmd)
        cmdParameterAdd("@tranOrderDish.orderDishID", DbType.String, "S-%", cmd)
        cmdParameterAdd("@orderStatus", DbType.String, "Append", cmd)
        cmdParameterAdd("@orderStatus2", DbType.String, "Sent", cmd)
        cmdParameterAdd("@orderStatus3", DbType.String, "Check", cmd)
        cmdParameterAdd("@orderStatus4", DbType.String, "Paid", cmd)
        cmdParameterAdd("@orderStatus5", DbType.String, "Void", cmd)
        cmdParameterAdd("@splitStatus", DbType.Int32, splitStatus.moneySplit, cmd)
        cmdParameterAdd("@orderStatus6", DbType.String, "Void", cmd)
        cmdParameterAdd("@splitStatus7", DbType.Int32, splitStatus.multiPay, cmd)
        ' These optional values must be added in the same condition order as their clauses were
        ' appended (terminal, employee, store, food type). Otherwise values shift onto the wrong
        ' markers.
        If initTerminalNo <> -1 Then
            cmdParameterAdd("@terminalNo", DbType.Int32, initTerminalNo, cmd)
        End If
        If initEmployeeID <> "" Then
            cmdParameterAdd("@initialOrderBy", DbType.String, initEmployeeID, cmd)
        End If
        If initStoreID <> "" Then
            cmdParameterAdd("@storeID", DbType.String, initStoreID, cmd)
        End If
        If initFoodTypeID <> "" Then
            cmdParameterAdd("@foodTypeID", DbType.String, initFoodTypeID, cmd)
        End If

        '--sub dish
        'by checkin time
        cmdParameterAdd("@checkInTime8", DbType.DateTime, initStartTime, cmd)
        cmdParameterAdd("@checkInTime9", DbType.DateTime, initStopTime, cmd)
        cmdParameterAdd("@tranOrderDish.status10", DbType.String, "Deleted", cmd)
        cmdParameterAdd("@tranOrderSubDish.status", DbType.String, "Deleted", cmd)
        ' Despite its label, this value binds to the orderDishID LIKE marker of the sub dish
        ' branch.
        cmdParameterAdd("@tranOrderDish.ItemID", DbType.String, "S-%", cmd)
        cmdParameterAdd("@orderStatus11", DbType.String, "Append", cmd)
        cmdParameterAdd("@orderStatus12", DbType.String, "Sent", cmd)
        cmdParameterAdd("@orderStatus13", DbType.String, "Check", cmd)
        cmdParameterAdd("@orderStatus14", DbType.String, "Paid", cmd)
        cmdParameterAdd("@orderStatus15", DbType.String, "Void", cmd)
        cmdParameterAdd("@splitStatus16", DbType.Int32, splitStatus.moneySplit, cmd)
        cmdParameterAdd("@orderStatus17", DbType.String, "Void", cmd)
        cmdParameterAdd("@splitStatus18", DbType.Int32, splitStatus.multiPay, cmd)
        If initTerminalNo <> -1 Then
            cmdParameterAdd("@terminalNo19", DbType.Int32, initTerminalNo, cmd)
        End If
        If initEmployeeID <> "" Then
            cmdParameterAdd("@initialOrderBy20", DbType.String, initEmployeeID, cmd)
        End If
        If initStoreID <> "" Then
            cmdParameterAdd("@storeID21", DbType.String, initStoreID, cmd)
        End If
        If initFoodTypeID <> "" Then
            cmdParameterAdd("@foodTypeID22", DbType.String, initFoodTypeID, cmd)
        End If

        cmd.CommandText = sql.ToString

        ' The state is captured before opening so the Finally block closes only a connection this
        ' method opened itself.
        Dim currentState As ConnectionState = cn.State  'get current connection state as in some case connection already open 
        Try
            If cn.State = ConnectionState.Closed Then cn.Open()
            qualifyParameterDBCommand(cmd)
            rd = cmd.ExecuteReader(CommandBehavior.Default)
            Dim tmpData As returnData
            While rd.Read
                tmpData = New returnData
                With tmpData
                    'dish
                    If Convert.IsDBNull(rd("name1")) Then
                        .vDishName1 = "Misc"
                    Else
                        .vDishName1 = rd("name1").ToString
                    End If
                    If Convert.IsDBNull(rd("price")) Then
                        .vPrice = 0
                    Else
                        .vPrice = CDbl(rd("price"))
                    End If
                    ' A NULL quantity sum becomes 0 through valDB's default.
                    .vQuantity = valDB(rd("quantity"), 0)

                End With
                returnList.Add(tmpData)
            End While
            rd.Close()
        Catch ex As Exception
            ' Rows read before the failure are discarded, so callers get either the complete list
            ' or an empty one.
            returnList = New List(Of returnData)
            displayError(ex, errorType.sql, True, "", True)
        Finally
            If currentState = ConnectionState.Closed Then cn.Close()
        End Try
        Return returnList
    End Function
    ''' <summary>
    ''' Get modify order by time.
    ''' </summary>
    Public Function getModifyOrder(ByVal initStartTime As DateTime, ByVal initEndTime As DateTime,
                             Optional ByVal initTerminalNo As Integer = -1,
                             Optional ByVal initEmployeeID As String = "",
                             Optional ByVal initStoreID As String = "") As List(Of order)
        Dim cn As DbConnection = DBfactory.CreateConnection()
        cn.ConnectionString = trnConString
        Dim cmd As DbCommand = cn.CreateCommand()
        Dim rd As DbDataReader
        Dim tmpData As New order
        Dim returnList As New List(Of order)
        Dim customerInfo As New customerInfo
        Dim isError As Boolean
        cmd.Connection = cn
        cmd.CommandType = CommandType.Text
        ' The timeout allows 90 seconds, longer than the provider's usual default.
        cmd.CommandTimeout = 90

        Dim sql As String
        sql = "SELECT orderID,invoiceNo,checkInTime,orderStatus,orderType,total,modifyOrderTime,modifyOrderBy,splitStatus,xmlNote FROM [transactionPos].[dbo].[order] where modifyOrderTime between ? and ? "
        cmdParameterAdd("@modifyOrderTime", DbType.DateTime, initStartTime, cmd)
        cmdParameterAdd("@modifyOrderTime1", DbType.DateTime, initEndTime, cmd)
        If initTerminalNo <> -1 Then
            sql += " and [terminalNo] = ?"
            cmdParameterAdd("@terminalNo", DbType.Int32, initTerminalNo, cmd)
        End If
        If initEmployeeID <> "" Then
            sql += " and [initialOrderBy] = ?"
            cmdParameterAdd("@initialOrderBy", DbType.String, initEmployeeID, cmd)
        End If
        If initStoreID <> "" Then
            sql += " and [storeID] = ?"
            cmdParameterAdd("@storeID", DbType.String, initStoreID, cmd)
        End If
        cmd.CommandText = sql

        Dim currentState As ConnectionState = cn.State  'get current connection state as in some case connection already open 
        Try
            If cn.State = ConnectionState.Closed Then cn.Open()
            qualifyParameterDBCommand(cmd)
            rd = cmd.ExecuteReader(CommandBehavior.Default)
            While rd.Read
                tmpData = New order
                With tmpData
                    ' Except for splitStatus, every column here is converted directly with CStr,
                    ' CDbl or CDate. A NULL in any of them throws, which sends control to the
                    ' Catch block.
                    .vOrderID = CStr(rd("orderID"))
                    .vInvoiceNo = CDbl(rd("invoiceNo"))
                    .vCheckInTime = CDate(rd("checkInTime"))
                    .vOrderStatus = (rd("orderStatus").ToString)
                    .vOrderType = (rd("orderType").ToString)
                    .vModifyOrderBy = (rd("modifyOrderBy").ToString)
                    .vModifyOrderTime = CDate(rd("modifyOrderTime"))
                    .vTotal = CDbl(rd("total"))
                    .vSplitStatus = valDB(rd("splitStatus"), 0)
                    .vXmlNote = rd("xmlNote").ToString

                End With
                returnList.Add(tmpData)
            End While
            rd.Close()
        Catch ex As Exception
            ' The error flag makes the method return an empty list after Finally, even if some
            ' rows were read first. One bad row empties the whole result.
            isError = True
            displayError(ex, errorType.sql, True, "", True)
        Finally
            If currentState = ConnectionState.Closed Then cn.Close()
        End Try
        If isError Then
            returnList = New List(Of order)
        End If
        Return returnList
    End Function
    ''' <summary>
    ''' Returns the sum of total and the count of orders whose modifyOrderTime falls in the range,
    ''' using the same optional filters as getModifyOrder.
    ''' </summary>
    Public Function getSumModifyOrder(ByVal initStartTime As DateTime, ByVal initEndTime As DateTime,
                             Optional ByVal initTerminalNo As Integer = -1,
                           Optional ByVal initEmployeeID As String = "",
                           Optional ByVal initStoreID As String = "",
                           Optional ByVal initSqlClause As String = "") As returnData
        Dim cn As DbConnection = DBfactory.CreateConnection()
        cn.ConnectionString = trnConString
        Dim cmd As DbCommand = cn.CreateCommand()
        Dim rd As DbDataReader
        Dim tmpData As New returnData
        Dim returnList As New List(Of returnData)
        Dim customerInfo As New customerInfo
        Dim isError As Boolean
        cmd.Connection = cn
        cmd.CommandType = CommandType.Text
        ' The timeout here is 120 seconds.
        cmd.CommandTimeout = 120

        Dim sql As String
        sql = "SELECT sum(total) as total, count(*) as countA FROM [transactionPos].[dbo].[order] where modifyOrderTime between ? and ? "
        cmdParameterAdd("@modifyOrderTime", DbType.DateTime, initStartTime, cmd)
        cmdParameterAdd("@modifyOrderTime1", DbType.DateTime, initEndTime, cmd)
        If initTerminalNo <> -1 Then
            sql += " and [terminalNo] = ?"
            cmdParameterAdd("@terminalNo", DbType.Int32, initTerminalNo, cmd)
        End If
        If initEmployeeID <> "" Then
            sql += " and [initialOrderBy] = ?"
            cmdParameterAdd("@initialOrderBy", DbType.String, initEmployeeID, cmd)
        End If
        If initStoreID <> "" Then
            sql += " and [storeID] = ?"
            cmdParameterAdd("@storeID", DbType.String, initStoreID, cmd)
        End If
        If initSqlClause <> "" Then
            ' The extra clause is appended as raw SQL text with no parameters. It must be a valid
            ' condition and contain no "?" markers, or the positional binding would shift.
            sql += " and " & initSqlClause
        End If

        cmd.CommandText = sql

        Dim currentState As ConnectionState = cn.State  'get current connection state as in some case connection already open 
        Try
            If cn.State = ConnectionState.Closed Then cn.Open()
            qualifyParameterDBCommand(cmd)
            rd = cmd.ExecuteReader(CommandBehavior.Default)
            ' An aggregate without GROUP BY returns exactly one row, even when no order matches.
            ' In that case the sum is NULL and valDB turns it into 0, with a count of 0.
            While rd.Read
                tmpData = New returnData
                With tmpData
                    .vTotal = valDB(rd("total"), 0)
                    .vCount = CInt(valDB(rd("countA"), 0))
                End With
            End While
            rd.Close()
        Catch ex As Exception
            tmpData = New returnData
            isError = True
            displayError(ex, errorType.sql, True, "", True)
        Finally
            If currentState = ConnectionState.Closed Then cn.Close()
        End Try
        ' On error the caller receives a fresh returnData, so its total and count keep their
        ' default values.
        If isError Then
            tmpData = New returnData
        End If
        Return tmpData
    End Function

    ''' <summary>
    ''' Reports whether the terminal has an open cash-in record: 1 if at least one closedOut row has
    ''' isCashIn true and isClosed false, 0 if none, and -1 if the query fails.
    ''' </summary>
    Public Function isCashInDB(ByVal initTerminal As Integer) As Integer
        Dim cn As DbConnection = DBfactory.CreateConnection()
        cn.ConnectionString = trnConString
        Dim cmd As DbCommand = cn.CreateCommand()
        Dim rd As DbDataReader
        Dim tmpData As New closedOut
        cmd.Connection = cn
        cmd.CommandType = CommandType.Text
        ' The three parameters are added in the same order as the markers: isCashIn, terminalNo,
        ' isClosed.
        cmd.CommandText = "SELECT [ID] FROM [transactionPos].[dbo].[closedOut] where isCashIn = ? and terminalNo = ? and isClosed = ?"
        cmdParameterAdd("isCashIn", DbType.Boolean, True, cmd)
        cmdParameterAdd("terminalNo", DbType.Int32, initTerminal, cmd)
        cmdParameterAdd("isClosed", DbType.Boolean, False, cmd)

        Dim currentState As ConnectionState = cn.State  'get current connection state as in some case connection already open 
        Try
            If cn.State = ConnectionState.Closed Then cn.Open()
            qualifyParameterDBCommand(cmd)
            rd = cmd.ExecuteReader(CommandBehavior.Default)
            While rd.Read
                ' Any number of matching rows gives 1. Without a match the function value stays at
                ' the Integer default of 0.
                isCashInDB = 1
            End While
            rd.Close()
        Catch ex As Exception
            isCashInDB = -1
            displayError(ex, errorType.sql, True, "", True)
        Finally
            If currentState = ConnectionState.Closed Then cn.Close()
        End Try

        Return isCashInDB
    End Function
    ''' <summary>
    ''' Loads one closedOut record by its ID. If no row matches, an empty closedOut with default
    ''' values is returned.
    ''' </summary>
    Public Function getClosedOut(ByVal initID As String) As closedOut
        Dim cn As DbConnection = DBfactory.CreateConnection()
        cn.ConnectionString = trnConString
        Dim cmd As DbCommand = cn.CreateCommand()
        Dim rd As DbDataReader
        Dim tmpData As New closedOut
        cmd.Connection = cn
        cmd.CommandType = CommandType.Text
        cmd.CommandText = "SELECT *  FROM [transactionPos].[dbo].[closedOut] where ID = ?"
        cmdParameterAdd("ID", DbType.String, initID, cmd)

        Dim currentState As ConnectionState = cn.State  'get current connection state as in some case connection already open 
        Try
            If cn.State = ConnectionState.Closed Then cn.Open()
            qualifyParameterDBCommand(cmd)
            rd = cmd.ExecuteReader(CommandBehavior.Default)
            ' Each row overwrites the same object, so if several rows shared the ID the last one
            ' read would win.
            While rd.Read
                With tmpData
                    .vID = rd("ID").ToString
                    ' The terminal number is converted from its text form. A NULL gives an empty
                    ' string, CInt throws, and the whole record is reset in the Catch block.
                    .vTerminalNo = CInt(rd("terminalNo").ToString)
                    ' CDate throws on NULL start or stop times, which also ends in the reset
                    ' record.
                    .vStartTime = CDate(rd("startTime"))
                    .vStopTime = CDate(rd("stopTime"))
                    .vCloseByID = rd("closeByID").ToString
                    ' Flags are stored as numbers here: any non-zero value means true, and NULL
                    ' falls back to 0, which means false.
                    .vIsClosed = (valDB(rd("isClosed"), 0) <> 0)
                    .vCashInAmount = valDB(rd("cashInAmount"), 0)
                    .vCashOutAmount = valDB(rd("cashOutAmount"), 0)
                    .vCashNetAmount = valDB(rd("cashNetAmount"), 0)
                    .vCashInXml = rd("cashInXml").ToString
                    .vCashOutXml = rd("cashOutXml").ToString
                    .vCloseOutReportXml = rd("closeOutReportXml").ToString
                    .vCashInByWho = rd("cashInByWho").ToString
                    .vCashOutByWho = rd("cashOutByWho").ToString
                    .vRemark = rd("remark").ToString
                    .vCashierID = rd("cashierID").ToString
                    .vIsCashIn = (valDB(rd("isCashIn"), 0) <> 0)
                    .vIsCashOut = (valDB(rd("isCashOut"), 0) <> 0)
                    ' The cash-in and cash-out times can be missing. Each conversion has its own
                    ' empty Catch, so a NULL leaves that field at its default instead of
                    ' discarding the record.
                    Try
                        .vCashInTime = CDate(rd("cashInTime"))
                    Catch ex As Exception

                    End Try
                    Try
                        .vCashOutTime = CDate(rd("cashOutTime"))
                    Catch ex As Exception

                    End Try
                    .vCashierClosingReportXml = rd("cashierClosingReportXml").ToString
                    .vBankNo = valDB(rd("bankNo"), 0)
                    .vCashInTotalCash = valDB(rd("cashInTotalCash"), 0)
                    .vCashInTotalCheck = valDB(rd("cashInTotalCheck"), 0)
                    .vCashInTotalCreditCard = valDB(rd("cashInTotalCreditCard"), 0)
                    .vCashOutTotalCash = valDB(rd("cashOutTotalCash"), 0)
                    .vCashOutTotalCheck = valDB(rd("cashOutTotalCheck"), 0)
                    .vCashOutTotalCreditCard = valDB(rd("cashOutTotalCreditCard"), 0)
                    .vCashierLiabilityReportXml = rd("cashierLiabilityReportXml").ToString
                End With
            End While
            rd.Close()
        Catch ex As Exception
            ' Partial values already copied are dropped by replacing the object, so callers see
            ' either a fully loaded record or a default one.
            tmpData = New closedOut
            displayError(ex, errorType.sql, True, "", True)
        Finally
            If currentState = ConnectionState.Closed Then cn.Close()
        End Try

        Return tmpData
    End Function
    ''' <summary>
    ''' Returns True when at least one closedOut row has the given ID.
    ''' </summary>
    Public Function isExistClosedOut(ByVal initID As String) As Boolean
        Dim cn As DbConnection = DBfactory.CreateConnection()
        cn.ConnectionString = trnConString
        Dim cmd As DbCommand = cn.CreateCommand()
        Dim rd As DbDataReader
        cmd.Connection = cn
        cmd.CommandType = CommandType.Text
        cmd.CommandText = "SELECT ID  FROM [transactionPos].[dbo].[closedOut] where ID = ?"
        cmdParameterAdd("ID", DbType.String, initID, cmd)

        Dim currentState As ConnectionState = cn.State  'get current connection state as in some case connection already open 
        Try
            If cn.State = ConnectionState.Closed Then cn.Open()
            qualifyParameterDBCommand(cmd)
            rd = cmd.ExecuteReader(CommandBehavior.Default)
            While rd.Read
                isExistClosedOut = True
            End While
            rd.Close()
        Catch ex As Exception
            ' A failed query also returns False, so callers cannot tell a missing record from a
            ' database error by the result alone.
            isExistClosedOut = False
            displayError(ex, errorType.sql, True, "", True)
        Finally
            If currentState = ConnectionState.Closed Then cn.Close()
        End Try

        Return isExistClosedOut
    End Function
End Class

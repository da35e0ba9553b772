' Queries the point-of-sale databases for order-level and item-level discount reports, split-order
' lookups, inventory summaries, and a transactional delete of order dishes. Each method creates
' its own connection through DBfactory, builds SQL text with positional ? markers, and adds
' parameters through cmdParameterAdd in the same order the markers appear. Every command then
' passes through qualifyParameterDBCommand before it runs. Readers copy rows into returnData or
' order objects. getSplitInvoiceNo and getAllSplitOrderAndOrignalOrderID share one numbering
' scheme, in which split orders of invoice n carry numbers from n up to, but not including, n + 1.
Imports System.Text
Imports Newtonsoft.Json
Imports System.Data.Common

Partial Public Class dbService

    ''' <summary>
    ''' Returns one returnData per non-void order in the time window whose discount, coupon and VIP
    ''' discount add up to something other than zero. The rows are sorted by check-in time, then by
    ''' invoice number. isInvoiceTime switches the window from checkInTime to invoiceOrderTime. The
    ''' sentinels -1 and "" turn off the terminal, employee and store filters. On any error, the
    ''' caller gets an empty list after displayError has been called.
    ''' </summary>
    Public Function getAllOrderDiscountDetail(ByVal initStartTime As Date, ByVal initStopTime As Date, Optional initTerminalNo As Integer = -1, Optional ByVal initEmployeeID As String = "", Optional ByVal isInvoiceTime As Boolean = False, Optional ByVal initStoreID As String = "") As List(Of returnData)

        Dim dbConnection As DbConnection = DBfactory.CreateConnection
        dbConnection.ConnectionString = trnConString

        Dim dbCommand As DbCommand = dbConnection.CreateCommand
        Dim dbReader As DbDataReader
        Dim sqlStr As New StringBuilder
        Dim returnList As New List(Of returnData)
        Dim rd As New returnData
        dbCommand.Connection = dbConnection
        dbCommand.CommandType = CommandType.Text

        sqlStr.Append("SELECT [invoiceNo],[total],[discount],[coupon],[vipDiscount],[initialOrderBy],[xmlNote],checkInTime")
        sqlStr.Append(" FROM [transactionPos].[dbo].[order]")
        ' The column chosen here must match the pair of parameters added further down under the
        ' same isInvoiceTime test, or the wrong dates would bind to the markers.
        If isInvoiceTime Then
            sqlStr.Append(" where [invoiceOrderTime] BETWEEN ? AND ?")
        Else
            sqlStr.Append(" where [checkInTime] BETWEEN ? AND ?")
        End If
        sqlStr.Append(" and [orderStatus] <> ? ")
        ' Each optional filter appends its clause under the same condition that later adds its
        ' parameter, which keeps the clauses and the ? markers aligned in order.
        If initTerminalNo <> -1 Then
            sqlStr.Append(" and [terminalNo] = ?")
        End If
        If initEmployeeID <> "" Then
            sqlStr.Append(" and [initialOrderBy] = ?")
        End If
        If initStoreID <> "" Then
            sqlStr.Append(" and [storeID] = ?")
        End If
        ' The test is on the sum, so an order with discount 5 and coupon -5 gives 0 and is left
        ' out, even though each field is nonzero.
        sqlStr.Append(" and [discount]+[coupon]+[vipDiscount] <> 0")
        sqlStr.Append(" order by checkInTime , invoiceNo ASC ")
        dbCommand.CommandText = sqlStr.ToString

        ' Parameters bind by position, so they are added in clause order: the two dates, the
        ' "Void" status, then terminal, employee and store.
        If isInvoiceTime Then
            cmdParameterAdd("@invoiceOrderTime", DbType.DateTime, initStartTime, dbCommand)
            cmdParameterAdd("@invoiceOrderTime1", DbType.DateTime, initStopTime, dbCommand)
        Else
            cmdParameterAdd("@checkInTime", DbType.DateTime, initStartTime, dbCommand)
            cmdParameterAdd("@checkInTime2", DbType.DateTime, initStopTime, dbCommand)
        End If
        cmdParameterAdd("@orderStatus", DbType.String, "Void", dbCommand)
        If initTerminalNo <> -1 Then
            cmdParameterAdd("@terminalNo", DbType.Int32, initTerminalNo, dbCommand)
        End If
        If initEmployeeID <> "" Then
            cmdParameterAdd("@initialOrderBy", DbType.String, initEmployeeID, dbCommand)
        End If
        If initStoreID <> "" Then
            cmdParameterAdd("@storeID", DbType.String, initStoreID, dbCommand)
        End If
        ' The state is recorded before opening, so Finally closes the connection only when this
        ' method was the one that opened it.
        Dim dbState As ConnectionState = dbConnection.State
        Try
            If dbConnection.State = ConnectionState.Closed Then
                dbConnection.Open()
            End If

            qualifyParameterDBCommand(dbCommand)

            dbReader = dbCommand.ExecuteReader(CommandBehavior.Default)

            While (dbReader.Read())

                rd = New returnData
                rd.vDiscount = posCommonApi.valDB(dbReader.Item("discount"), 0)
                rd.vCoupon = posCommonApi.valDB(dbReader.Item("coupon"), 0)
                rd.vVipDiscount = posCommonApi.valDB(dbReader.Item("vipDiscount"), 0)
                rd.vTotal = posCommonApi.valDB(dbReader.Item("total"), 0)
                ' A DBNull in invoiceNo or checkInTime makes this conversion or CDate throw, and
                ' the Catch then replaces the whole list with an empty one.
                rd.vInvoiceNo = CDbl(dbReader.Item("invoiceNo").ToString)
                rd.vNameByID = dbReader.Item("initialOrderBy").ToString
                rd.vComment = dbReader.Item("xmlNote").ToString
                rd.vCheckInTime = CDate(dbReader.Item("checkInTime"))

                returnList.Add(rd)

            End While

            dbReader.Close()


        Catch ex As Exception
            ' Rows already read are thrown away on failure, so callers never receive a partial
            ' list.
            returnList = New List(Of returnData)
            displayError(ex, defineVariable.errorType.sql, True, "", True)
        Finally
            If dbState = ConnectionState.Closed Then
                dbConnection.Close()
            End If

        End Try

Over:
        getAllOrderDiscountDetail = returnList

    End Function


    ''' <summary>
    ''' Lists each discount sub-dish line, with its price as itemDiscount, its comment, the parent
    ''' dish's menu name and the order's invoice number and check-in time. It walks from order to
    ''' orderDish to orderSubDish and joins menuDish for the name. It takes the same window and
    ''' optional filters as getAllOrderDiscountDetail, and on error it likewise returns an empty
    ''' list.
    ''' </summary>
    Public Function getAllOrderItemDiscountDetail(ByVal initStartTime As Date, ByVal initStopTime As Date, Optional initTerminalNo As Integer = -1, Optional ByVal initEmployeeID As String = "", Optional ByVal isInvoiceTime As Boolean = False, Optional ByVal initStoreID As String = "") As List(Of returnData)

        Dim dbConnection As DbConnection = DBfactory.CreateConnection
        dbConnection.ConnectionString = trnConString

        Dim dbCommand As DbCommand = dbConnection.CreateCommand
        Dim dbReader As DbDataReader
        Dim sqlStr As New StringBuilder
        Dim returnList As New List(Of returnData)
        Dim rd As New returnData
        dbCommand.Connection = dbConnection
        dbCommand.CommandType = CommandType.Text
        Dim dbState As ConnectionState = dbConnection.State
        Try
            dbCommand.Parameters.Clear()

            sqlStr = New StringBuilder
            ' The joins are written as left joins, but the WHERE tests on tranOrderSubDish columns
            ' drop every row that has no matching sub-dish, because those columns are NULL there.
            sqlStr.Append("SELECT invoiceNo,tranOrderSubDish.price as itemDiscount ,tranOrderSubDish.comment as comment, menuDish.name1 as name1,checkInTime From [transactionPos].[dbo].[order] as fullOrder")
            sqlStr.Append(" left join [transactionPos].[dbo].[orderDish] as tranOrderDish on tranOrderDish.orderID = fullOrder.OrderID")
            sqlStr.Append(" left join [transactionPos].[dbo].[orderSubDish] as tranOrderSubDish on tranOrderSubDish.orderDishID = tranOrderDish.OrderDishID")
            sqlStr.Append(" left join [restaurantPos].[dbo].[menuDish] as menuDish on menuDish.dishID = tranOrderDish.itemID")
            If isInvoiceTime Then
                sqlStr.Append(" where [invoiceOrderTime] BETWEEN ? AND ?")
            Else
                sqlStr.Append(" where [checkInTime] BETWEEN ? AND ?")
            End If
            ' A sub-dish counts as a discount only when its itemID contains the literal text
            ' <Disc>Disc</Disc>.
            sqlStr.Append(" and tranOrderSubDish.itemID like '%<Disc>Disc</Disc>%' ")
            sqlStr.Append(" and tranOrderDish.status <> ?")
            sqlStr.Append(" and tranOrderSubDish.price <> 0")
            sqlStr.Append(" and tranOrderSubDish.status <> ?")
            ' Normal orders count when they are Append, Sent, Check or Paid. Void orders count
            ' only when their splitStatus is moneySplit or multiPay, which is the Void/splitStatus
            ' pairs bound further down.
            sqlStr.Append("  and ( orderStatus = ? or orderStatus = ? or orderStatus = ? or orderStatus = ? or (orderStatus = ? and splitStatus = ?) or (orderStatus = ? and splitStatus = ?) ) ")

            If initTerminalNo <> -1 Then
                sqlStr.Append(" and [terminalNo] = ?")
            End If
            If initEmployeeID <> "" Then
                sqlStr.Append(" and [initialOrderBy] = ?")
            End If
            If initStoreID <> "" Then
                ' The store filter is qualified with fullOrder so that it tests the order table's
                ' storeID.
                sqlStr.Append(" and fullOrder.[storeID] = ?")
            End If

            dbCommand.CommandText = sqlStr.ToString

            If isInvoiceTime Then
                cmdParameterAdd("@invoiceOrderTime", DbType.DateTime, initStartTime, dbCommand)
                cmdParameterAdd("@invoiceOrderTime1", DbType.DateTime, initStopTime, dbCommand)
            Else
                cmdParameterAdd("@checkInTime", DbType.DateTime, initStartTime, dbCommand)
                cmdParameterAdd("@checkInTime2", DbType.DateTime, initStopTime, dbCommand)
            End If
            ' The order here follows the markers: dates, dish status, sub-dish status, four plain
            ' statuses, then two Void/splitStatus pairs. The optional filters come last.
            cmdParameterAdd("@tranOrderDish.status", DbType.String, "Deleted", dbCommand)
            cmdParameterAdd("@tranOrderSubDish.status", DbType.String, "Deleted", dbCommand)
            cmdParameterAdd("@orderStatus", DbType.String, "Append", dbCommand)
            cmdParameterAdd("@orderStatus3", DbType.String, "Sent", dbCommand)
            cmdParameterAdd("@orderStatus4", DbType.String, "Check", dbCommand)
            cmdParameterAdd("@orderStatus5", DbType.String, "Paid", dbCommand)

            cmdParameterAdd("@orderStatus6", DbType.String, "Void", dbCommand)
            cmdParameterAdd("@splitStatus", DbType.Int32, defineVariable.splitStatus.moneySplit, dbCommand)
            cmdParameterAdd("@orderStatus7", DbType.String, "Void", dbCommand)
            cmdParameterAdd("@splitStatus8", DbType.Int32, defineVariable.splitStatus.multiPay, dbCommand)

            If initTerminalNo <> -1 Then
                cmdParameterAdd("@terminalNo", DbType.Int32, initTerminalNo, dbCommand)
            End If
            If initEmployeeID <> "" Then
                cmdParameterAdd("@initialOrderBy", DbType.String, initEmployeeID, dbCommand)
            End If
            If initStoreID <> "" Then
                cmdParameterAdd("@storeID", DbType.String, initStoreID, dbCommand)
            End If

            ' ORDER BY is appended after the parameters are added and CommandText is set again
            ' below. Only this second assignment is the text that actually runs.
            sqlStr.Append(" order by checkInTime , invoiceNo ASC")

            dbCommand.CommandText = sqlStr.ToString

            If dbConnection.State = ConnectionState.Closed Then
                dbConnection.Open()
            End If

            qualifyParameterDBCommand(dbCommand)

            dbReader = dbCommand.ExecuteReader(CommandBehavior.Default)

            While (dbReader.Read())
                rd = New returnData
                rd.vDiscount = posCommonApi.valDB(dbReader.Item("itemDiscount"), 0)
                rd.vComment = dbReader.Item("comment").ToString
                rd.vDishName1 = dbReader.Item("name1").ToString
                rd.vInvoiceNo = CDbl(dbReader.Item("invoiceNo"))
                rd.vCheckInTime = CDate(dbReader.Item("checkInTime"))
                returnList.Add(rd)

            End While

            dbReader.Close()


        Catch ex As Exception
            returnList = New List(Of returnData)
            displayError(ex, defineVariable.errorType.sql, True, "", True)
        Finally
            If dbState = ConnectionState.Closed Then
                dbConnection.Close()
            End If

        End Try

Over:
        getAllOrderItemDiscountDetail = returnList

    End Function

    ''' <summary>
    ''' Returns the orders in the check-in window whose status is "Check" and whose invoice number
    ''' lies in one whole-number band, which means the base invoice and its split numbers. On error,
    ''' it returns an empty list after displayError.
    ''' </summary>
    Public Function getAllSplitOrderAndOrignalOrderID(ByVal initStartTime As Date, ByVal initStopTime As Date, ByVal initInovice As Double) As List(Of order)
        Dim sqlStr As New StringBuilder
        Dim dbConnection As DbConnection = DBfactory.CreateConnection
        dbConnection.ConnectionString = trnConString

        Dim dbCommand As DbCommand = dbConnection.CreateCommand
        Dim dbReader As DbDataReader
        Dim returnList As New List(Of order)
        Dim returnOrder As New order
        dbCommand.Connection = dbConnection
        dbCommand.CommandType = CommandType.Text

        sqlStr.Append("SELECT [orderID],[invoiceNo],[orderStatus],splitStatus FROM [transactionPos].[dbo].[order]  ")
        sqlStr.Append(" where [checkInTime] BETWEEN ? AND ? and invoiceNo >= ? and invoiceNo < ? and orderstatus = ? ")
        cmdParameterAdd("@checkInTime", DbType.DateTime, initStartTime, dbCommand)
        cmdParameterAdd("@checkInTime1", DbType.DateTime, initStopTime, dbCommand)
        ' CInt rounds to the nearest integer, and on an exact .5 it rounds to the even one. An
        ' argument of 12.001 gives the band 12 <= invoiceNo < 13, but 12.6 gives 13 <= invoiceNo <
        ' 14.
        cmdParameterAdd("@invoiceNo", DbType.Double, CInt(initInovice), dbCommand)
        cmdParameterAdd("@invoiceNo2", DbType.Double, CInt(initInovice + 1), dbCommand)
        cmdParameterAdd("@orderstatus", DbType.String, "Check", dbCommand)

        dbCommand.CommandText = sqlStr.ToString

        Dim dbState As ConnectionState = dbConnection.State
        Try
            If dbConnection.State = ConnectionState.Closed Then
                dbConnection.Open()
            End If

            qualifyParameterDBCommand(dbCommand)

            dbReader = dbCommand.ExecuteReader(CommandBehavior.Default)

            While (dbReader.Read())
                returnOrder = New order
                returnOrder.vOrderID = dbReader.Item("orderID").ToString
                returnOrder.vInvoiceNo = posCommonApi.valDB(dbReader.Item("invoiceNo"), 0)
                returnOrder.vOrderStatus = dbReader.Item("orderStatus").ToString
                returnOrder.vSplitStatus = posCommonApi.valDB(dbReader.Item("splitStatus"), 0)
                returnList.Add(returnOrder)
            End While

            dbReader.Close()


        Catch ex As Exception
            returnList = New List(Of order)
            displayError(ex, defineVariable.errorType.sql, True, "Get All Spit Order And Original OrderID", True)
        Finally
            If dbState = ConnectionState.Closed Then
                dbConnection.Close()
            End If

        End Try
over:
        getAllSplitOrderAndOrignalOrderID = returnList
    End Function

    ''' <summary>
    ''' Returns every order whose splitOrderID equals the given ID. No status or time filter is
    ''' applied.
    ''' </summary>
    Public Function getAllSplitOrder(ByVal initOriginalSplitOrderID As String) As List(Of order)

        Dim dbConnection As DbConnection = DBfactory.CreateConnection
        dbConnection.ConnectionString = trnConString

        Dim dbCommand As DbCommand = dbConnection.CreateCommand
        Dim dbReader As DbDataReader
        Dim returnList As New List(Of order)
        Dim returnOrder As New order
        dbCommand.Connection = dbConnection
        dbCommand.CommandType = CommandType.Text
        dbCommand.CommandText = "SELECT [orderID],[invoiceNo],[orderStatus],splitStatus FROM [transactionPos].[dbo].[order] where splitOrderID = ?"

        cmdParameterAdd("@splitOrderID", DbType.String, initOriginalSplitOrderID, dbCommand)
        Dim dbState As ConnectionState = dbConnection.State
        Try
            If dbConnection.State = ConnectionState.Closed Then
                dbConnection.Open()
            End If

            qualifyParameterDBCommand(dbCommand)

            dbReader = dbCommand.ExecuteReader(CommandBehavior.Default)

            While (dbReader.Read())
                returnOrder = New order
                returnOrder.vOrderID = dbReader.Item("orderID").ToString
                returnOrder.vInvoiceNo = posCommonApi.valDB(dbReader.Item("invoiceNo"), 0)
                returnOrder.vOrderStatus = dbReader.Item("orderStatus").ToString
                returnOrder.vSplitStatus = posCommonApi.valDB(dbReader.Item("splitStatus"), 0)
                returnList.Add(returnOrder)
            End While

            dbReader.Close()


        Catch ex As Exception
            ' Unlike the other readers, this one calls no displayError. Callers tell an error
            ' apart from an empty result by the single entry whose vOrderStatus is "Error".
            returnList = New List(Of order)
            ' The entry is the order object created last, so after a failure partway through it
            ' may still hold the fields of a row that was read.
            returnOrder.vOrderStatus = "Error"
            returnList.Add(returnOrder)
        Finally
            If dbState = ConnectionState.Closed Then
                dbConnection.Close()
            End If

        End Try

Over:
        getAllSplitOrder = returnList
    End Function


    ''' <summary>
    ''' Computes the next split invoice number for a whole invoice number n. It finds the highest
    ''' invoiceNo in n &lt;= invoiceNo &lt; n + 1 among today's orders, adds 0.001, and passes the
    ''' result to posCommonApi.myMathRound with 3 decimals. For example, an existing maximum of
    ''' 12.002 yields 12.003 before rounding.
    ''' </summary>
    Public Function getSplitInvoiceNo(initInvoiceNo As Double) As Double

        Dim dbConnection As DbConnection = DBfactory.CreateConnection
        dbConnection.ConnectionString = trnConString

        Dim dbCommand As DbCommand = dbConnection.CreateCommand
        dbCommand.Connection = dbConnection
        dbCommand.CommandType = CommandType.Text
        dbCommand.CommandText = "SELECT max([invoiceNo]) as invoiceNo FROM [transactionPos].[dbo].[order] where checkInTime between ? and ? and invoiceNo >= ? and invoiceNo < ?"


        ' The day bounds come from takeOrderFunction for Date.Now, so only orders checked in
        ' during the current period are considered, whatever date the invoice has.
        cmdParameterAdd("@checkInTime", DbType.DateTime, takeOrderFunction.getRstStartTime(Date.Now), dbCommand)
        cmdParameterAdd("@checkInTime1", DbType.DateTime, takeOrderFunction.getRstEndTime(Date.Now), dbCommand)
        cmdParameterAdd("@invoiceNo", DbType.Double, initInvoiceNo, dbCommand)
        ' The band is computed directly from initInvoiceNo, with no rounding. Passing 12 covers 12
        ' through 12.999..., but a fractional argument such as 12.001 would shift the band to
        ' 12.001 up to 13.001.
        cmdParameterAdd("@invoiceNo2", DbType.Double, initInvoiceNo + 1, dbCommand)

        Dim dbReader As DbDataReader
        Dim resultNum As Double
        Dim dbState As ConnectionState = dbConnection.State
        Try
            If dbConnection.State = ConnectionState.Closed Then
                dbConnection.Open()
            End If

            qualifyParameterDBCommand(dbCommand)

            dbReader = dbCommand.ExecuteReader(CommandBehavior.Default)

            ' MAX always returns one row. With no matching order, that row holds NULL, so
            ' resultNum becomes 0.
            While (dbReader.Read())
                If Convert.IsDBNull(dbReader.Item("invoiceNo")) Then
                    resultNum = 0
                Else
                    resultNum = CDbl(dbReader.Item("invoiceNo"))
                End If
            End While

            dbReader.Close()


        Catch ex As Exception
            resultNum = -1
            displayError(ex, defineVariable.errorType.sql, True, "", True)
        Finally
            If dbState = ConnectionState.Closed Then
                dbConnection.Close()
            End If

        End Try

Over:
        ' No match gives 0 + 0.001, so the result is 0.001 and not n + 0.001. A failure gives -1 +
        ' 0.001, so the caller sees -0.999. Both branches evaluate the same expression.
        If resultNum >= 0 Then
            getSplitInvoiceNo = posCommonApi.myMathRound(resultNum + 0.001, 3)
        ElseIf resultNum = -1 Then
            getSplitInvoiceNo = posCommonApi.myMathRound(resultNum + 0.001, 3)
        End If
    End Function


    ''' <summary>
    ''' Lists every inventory item that has a matching menu dish, with its name, recall value and
    ''' stock count, sorted by name. The inner join drops items with no menuDish row. It runs on
    ''' rstConString, not the transaction connection, and returns an empty list on error.
    ''' </summary>
    Public Function getInventoryItemSummary() As List(Of returnData)
        Dim dbConnection As DbConnection
        Dim dbCommand As DbCommand
        Dim dbReader As DbDataReader
        Dim rd As New returnData
        dbConnection = DBfactory.CreateConnection
        dbConnection.ConnectionString = rstConString

        dbCommand = dbConnection.CreateCommand
        dbCommand.CommandType = CommandType.Text
        dbCommand.Connection = dbConnection
        Dim returnList As New List(Of returnData)
        Dim sqlStr As New StringBuilder
        sqlStr.Append("SELECT name1,recall,inventoryItem.[inStock]")
        sqlStr.Append("  FROM [inventoryPos].[dbo].[inventoryItem]")
        sqlStr.Append(" inner join [restaurantPos].[dbo].[menuDish]")
        sqlStr.Append("  on menudish.dishID = inventoryItem.itemID")
        sqlStr.Append(" order by name1")
        dbCommand.CommandText = sqlStr.ToString

        Dim dbState As ConnectionState = dbConnection.State
        Try
            If dbConnection.State = ConnectionState.Closed Then
                dbConnection.Open()
            End If

            ' The command has no parameters, yet it still passes through qualifyParameterDBCommand
            ' like every other command in this class.
            qualifyParameterDBCommand(dbCommand)

            dbReader = dbCommand.ExecuteReader(CommandBehavior.Default)

            While (dbReader.Read())

                rd = New returnData
                rd.vDishName1 = dbReader.Item("name1").ToString
                rd.vRecall = posCommonApi.valDB(dbReader.Item("recall"), 0)
                rd.vInStock = posCommonApi.valDB(dbReader.Item("inStock"), 0)
                returnList.Add(rd)
            End While

            dbReader.Close()

        Catch ex As Exception
            returnList = New List(Of returnData)
            displayError(ex, defineVariable.errorType.sql, True, "", True)
        Finally
            If dbState = ConnectionState.Closed Then
                dbConnection.Close()
            End If

        End Try

Over:
        getInventoryItemSummary = returnList

    End Function


    ''' <summary>
    ''' Builds a stock movement report per inventory item from inventoryTran sums by transaction
    ''' type. The opening balance is Add minus Voided minus Sale plus Return, counted strictly
    ''' before initStartTime. Import is Add, void is Voided, and sale is Sale minus Return, each
    ''' counted within the window.
    ''' </summary>
    Public Function getInventoryTransactionSummary(ByVal initStartTime As Date, ByVal initStopTime As Date) As List(Of returnData)

        Dim dbConnection As DbConnection
        Dim dbCommand As DbCommand
        Dim dbReader As DbDataReader
        Dim rd As New returnData
        dbConnection = DBfactory.CreateConnection
        dbConnection.ConnectionString = rstConString

        dbCommand = dbConnection.CreateCommand
        dbCommand.CommandType = CommandType.Text
        dbCommand.Connection = dbConnection
        Dim returnList As New List(Of returnData)
        Dim sqlStr As New StringBuilder

        sqlStr.Append("SELECT name1")
        ' Each subquery wraps its SUM in isnull(...,0), so an item with no transactions of a given
        ' type contributes 0 instead of making the whole expression NULL.
        sqlStr.Append("  ,(select isnull(sum(quantity),0) from [inventoryPos].[dbo].[inventoryTran] where itemID = invItem.ItemID  and  transactionTime < ? and [transactionType] = ? )")
        sqlStr.Append("   -(select isnull(sum(quantity),0) from [inventoryPos].[dbo].[inventoryTran] where itemID = invItem.ItemID  and  transactionTime < ? and [transactionType] = ? )")
        sqlStr.Append("   -(select isnull(sum(quantity),0) from [inventoryPos].[dbo].[inventoryTran] where itemID = invItem.ItemID  and  transactionTime < ? and [transactionType] = ? )")
        sqlStr.Append("   +(select isnull(sum(quantity),0) from [inventoryPos].[dbo].[inventoryTran] where itemID = invItem.ItemID and  transactionTime < ? and [transactionType] = ? ) as inventoryLastRemain")
        ' BETWEEN includes both ends, while the opening balance uses < start. A transaction at
        ' exactly initStartTime is therefore counted once, in the window, and one at initStopTime
        ' is also counted in the window.
        sqlStr.Append(" ,(select isnull(sum(quantity),0) from [inventoryPos].[dbo].[inventoryTran] where itemID = invItem.ItemID and transactionTime between ? and ? and [transactionType] = ?  ) as inventoryImport")
        sqlStr.Append(" ,(select isnull(sum(quantity),0) from [inventoryPos].[dbo].[inventoryTran] where itemID = invItem.ItemID and transactionTime between ? and ? and [transactionType] = ? ) as inventoryVoid")
        sqlStr.Append(" ,(select isnull(sum(quantity),0) from [inventoryPos].[dbo].[inventoryTran] where itemID = invItem.ItemID and transactionTime between ? and ? and [transactionType] = ? ) ")
        sqlStr.Append("   -(select isnull(sum(quantity),0) from [inventoryPos].[dbo].[inventoryTran] where itemID = invItem.ItemID and transactionTime between ? and ? and [transactionType] = ?  ) as inventorySale")
        sqlStr.Append(" FROM [inventoryPos].[dbo].[inventoryItem] as invItem")
        ' This is a left join, so items without a menu dish still appear, with a NULL name1 that
        ' ToString turns into an empty string.
        sqlStr.Append(" left join [restaurantPos].[dbo].[menuDish] as menuDish")
        sqlStr.Append(" on menuDish.dishID = invItem.ItemID order by name1")
        dbCommand.CommandText = sqlStr.ToString
        ' There are eighteen positional parameters. Four time/type pairs feed the opening-balance
        ' subqueries, then four start/stop/type triples feed import, void, sale and return.
        ' Reordering any subquery means reordering these calls to match.
        cmdParameterAdd("@transactionTime", DbType.DateTime, initStartTime, dbCommand)
        cmdParameterAdd("@transactionType", DbType.String, "Add", dbCommand)
        cmdParameterAdd("@transactionTime1", DbType.DateTime, initStartTime, dbCommand)
        cmdParameterAdd("@transactionType2", DbType.String, "Voided", dbCommand)

        cmdParameterAdd("@transactionTime3", DbType.DateTime, initStartTime, dbCommand)
        cmdParameterAdd("@transactionType4", DbType.String, "Sale", dbCommand)
        cmdParameterAdd("@transactionTime5", DbType.DateTime, initStartTime, dbCommand)
        cmdParameterAdd("@transactionType6", DbType.String, "Return", dbCommand)
        cmdParameterAdd("@transactionTime7", DbType.DateTime, initStartTime, dbCommand)
        cmdParameterAdd("@transactionTime8", DbType.DateTime, initStopTime, dbCommand)
        cmdParameterAdd("@transactionType9", DbType.String, "Add", dbCommand)
        cmdParameterAdd("@transactionTime10", DbType.DateTime, initStartTime, dbCommand)
        cmdParameterAdd("@transactionTime11", DbType.DateTime, initStopTime, dbCommand)
        cmdParameterAdd("@transactionType12", DbType.String, "Voided", dbCommand)
        cmdParameterAdd("@transactionTime13", DbType.DateTime, initStartTime, dbCommand)
        cmdParameterAdd("@transactionTime14", DbType.DateTime, initStopTime, dbCommand)
        cmdParameterAdd("@transactionType15", DbType.String, "Sale", dbCommand)
        cmdParameterAdd("@transactionTime16", DbType.DateTime, initStartTime, dbCommand)
        cmdParameterAdd("@transactionTime17", DbType.DateTime, initStopTime, dbCommand)
        cmdParameterAdd("@transactionType18", DbType.String, "Return", dbCommand)

        Dim dbState As ConnectionState = dbConnection.State
        Try
            If dbConnection.State = ConnectionState.Closed Then
                dbConnection.Open()

            End If

            qualifyParameterDBCommand(dbCommand)

            dbReader = dbCommand.ExecuteReader(CommandBehavior.Default)

            While (dbReader.Read())

                rd = New returnData
                With rd
                    .vDishName1 = dbReader.Item("name1").ToString
                    .vLastRemain = posCommonApi.valDB(dbReader.Item("inventoryLastRemain"), 0)
                    .vImport = posCommonApi.valDB(dbReader.Item("inventoryImport"), 0)
                    .vVoid = posCommonApi.valDB(dbReader.Item("inventoryVoid"), 0)
                    .vSale = posCommonApi.valDB(dbReader.Item("inventorySale"), 0)
                    ' For example, suppose that before the window there are Add 50, Voided 2, Sale
                    ' 30 and Return 1, giving an opening balance of 19. Suppose that inside the
                    ' window there are Add 10, Voided 1, Sale 8 and Return 2, giving a sale of 6.
                    ' The remaining stock is then 19 + 10 - 1 - 6 = 22.
                    .vRemain = .vLastRemain + .vImport - .vVoid - .vSale

                End With
                returnList.Add(rd)

            End While

            dbReader.Close()

        Catch ex As Exception
            returnList = New List(Of returnData)
            displayError(ex, defineVariable.errorType.sql, True, "", True)
        Finally
            If dbState = ConnectionState.Closed Then
                dbConnection.Close()
            End If

        End Try

Over:
        getInventoryTransactionSummary = returnList
    End Function
    ''' <summary>
    ''' Deletes order sub-dishes and dishes in one transaction. It returns True after commit, or
    ''' False after rollback and displayError. Two empty lists commit nothing and return True.
    ''' </summary>
    Public Function deleteListOfOrderDishDB(initOrderDishList As List(Of orderDish), initOrderSubDishList As List(Of orderSubDish)) As Boolean


        Dim dbConnection As DbConnection = DBfactory.CreateConnection
        dbConnection.ConnectionString = trnConString
        Dim dbCommand As DbCommand = dbConnection.CreateCommand
        Dim dbTransaction As DbTransaction
        Dim sqlStr As New StringBuilder
        dbCommand.Connection = dbConnection
        dbCommand.CommandType = CommandType.Text
        ' A CommandTimeout of 0 lets each DELETE wait with no time limit, which matters when the
        ' lists are long.
        dbCommand.CommandTimeout = 0
        Dim dbState As ConnectionState = dbConnection.State
        ' The connection is opened and the transaction begun outside the Try. A failure at either
        ' point reaches the caller as an exception and does not return False.
        If dbConnection.State = ConnectionState.Closed Then
            dbConnection.Open()
        End If
        dbTransaction = dbConnection.BeginTransaction
        dbCommand.Transaction = dbTransaction
        Try
            ' The sub-dishes passed in explicitly are removed first, one statement per ID, all on
            ' the same command and transaction.
            For Each orderSub As orderSubDish In initOrderSubDishList
                dbCommand.Parameters.Clear()
                sqlStr = New StringBuilder
                sqlStr.Append("DELETE FROM [transactionPos].[dbo].[orderSubDish] WHERE orderSubDishID = ?")
                cmdParameterAdd("@orderSubDishID", DbType.String, orderSub.vOrderSubDishID, dbCommand)
                dbCommand.CommandText = sqlStr.ToString
                qualifyParameterDBCommand(dbCommand)
                dbCommand.ExecuteNonQuery()

            Next
            ' For each dish, all of its sub-dishes are deleted before the dish row itself, so no
            ' orderSubDish row is left referring to a removed orderDish.
            For Each orderDishItem As orderDish In initOrderDishList
                ' Clearing the parameters before each statement keeps exactly one bound value for
                ' the single ? marker.
                dbCommand.Parameters.Clear()
                sqlStr = New StringBuilder
                sqlStr.Append("DELETE FROM [transactionPos].[dbo].[orderSubDish] WHERE orderDishID = ?")
                cmdParameterAdd("@orderDishID", DbType.String, orderDishItem.vOrderDishID, dbCommand)
                dbCommand.CommandText = sqlStr.ToString
                qualifyParameterDBCommand(dbCommand)
                dbCommand.ExecuteNonQuery()

                dbCommand.Parameters.Clear()
                sqlStr = New StringBuilder
                sqlStr.Append("DELETE FROM [transactionPos].[dbo].[orderDish] where orderDishID = ?")
                cmdParameterAdd("@orderDishID1", DbType.String, orderDishItem.vOrderDishID, dbCommand)
                dbCommand.CommandText = sqlStr.ToString
                qualifyParameterDBCommand(dbCommand)
                dbCommand.ExecuteNonQuery()
            Next

            dbTransaction.Commit()
            deleteListOfOrderDishDB = True

        Catch ex As Exception
            ' Any failing statement undoes every delete made so far, including those from earlier
            ' loop passes.
            dbTransaction.Rollback()
            deleteListOfOrderDishDB = False
            displayError(ex, defineVariable.errorType.sql, True, "", True)

        Finally
            If dbState = ConnectionState.Closed Then
                dbConnection.Close()
            End If
        End Try
    End Function

End Class

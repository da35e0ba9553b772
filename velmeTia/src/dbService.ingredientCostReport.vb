' Totals, per inventory ingredient, how much was used by sold dishes and sub-dishes within a
' check-in time range, together with a box count and a cost. getIngredientCostReportByDateRange
' builds one SQL statement. It unions a dish-level subquery and a sub-dish-level subquery over one
' range, then groups the rows by ingredient. getIngredientCostReport hands the call to it unless a
' second range is given; in that case it unions four subqueries, two per range, and halves each
' row's quantity before summing. Both methods open their own connection, fill the "?" markers
' through cmdParameterAdd in the order the markers appear, map each grouped row to an
' invIngredient, and return an empty list after reporting any error through displayError.
Imports System
Imports System.Collections.Generic
Imports System.Data
Imports System.Data.Common
Imports System.Text
Imports Newtonsoft.Json.Linq
Imports Newtonsoft.Json

Partial Public Class dbService

    ''' <summary>
    ''' Takes two ranges, initStartTime to initStopTime and initSecondStartTime to
    ''' initSecondStopTime, and each is inclusive at both ends because the SQL uses BETWEEN. An
    ''' empty initStoreID means every store is counted, and an empty initConString means
    ''' invConString is used. initIsShowMsg is passed on to displayError unchanged.
    ''' </summary>
    Public Function getIngredientCostReport(ByVal initStartTime As Date, ByVal initStopTime As Date, Optional ByVal initStoreID As String = "", Optional ByVal initConString As String = "", Optional ByVal initIsShowMsg As Boolean = True, Optional ByVal initSecondStartTime As Date = #12:00:00 AM#, Optional ByVal initSecondStopTime As Date = #12:00:00 AM#) As List(Of invIngredient)

        ' The default #12:00:00 AM# equals the Date default, so comparing with Nothing is true
        ' when the caller omits the second range. The method delegates only when both bounds are
        ' unset. If just one is given, the four-block query runs and the other bound stays at the
        ' earliest Date value.
        If initSecondStartTime = Nothing And initSecondStopTime = Nothing Then
            Return getIngredientCostReportByDateRange(initStartTime, initStopTime, initStoreID, initConString, initIsShowMsg)
        End If

        Dim sqlStr As New StringBuilder
        ' The connection string defaults to invConString and is replaced only by a non-empty
        ' initConString.
        Dim targetConString As String = invConString

        If initConString <> "" Then
            targetConString = initConString
        End If

        Dim aReturnData As List(Of invIngredient)
        ' The connection is created fresh here, so it starts Closed; the state check in Finally
        ' therefore closes it again on every path.
        Dim dbConnection As DbConnection = DBfactory.CreateConnection
        Dim dbCommand As DbCommand
        Dim dr As DbDataReader
        Dim rtnData As New returnData
        Dim aData As New invIngredient

        aReturnData = New List(Of invIngredient)
        dbConnection.ConnectionString = targetConString
        dbCommand = dbConnection.CreateCommand
        dbCommand.Connection = dbConnection
        dbCommand.CommandType = CommandType.Text
        dbCommand.CommandTimeout = 120    'set for 2 minutes

        ' 計算每個材料明細的方法  假設報表時間是 0731到 0802    .................. 分兩段處理 0731到0801  和 0802
        ' 1. 先 union 材料 + 品項庫存(ItemIngred)    ,    得到完整Ingred的quantity
        ' 2. 將上面的數字 * 有賣此品項的 quantity - note  已作廢,刪除的不計          ,   得到quantity的總數 (目前總庫存)
        ' 3  將上面的數字 除以 quantityPerbbox                                       ,   得到num of box ( 目前箱數 )


        'first 0731 to 0801 ( 可以是 所選時間範圍的第一天  或 報表結束日 )
        sqlStr.Append("select boxUnitName,unitName,ID,name1,name2,sum(totalQuantity / 2) as totalQuantity,round( sum(totalQuantity / 2) /   " & _
                          "case when ( sum( quantityPerBox) / count(*))  = 0 then 1 else sum( quantityPerBox) / count(*) end       ,2) as numOfBox,sum(totalQuantity / 2 * unitCost) as totalCost")

        ' The outer select (above) sums the union of all four blocks per ingredient, halving each
        ' row's quantity first. numOfBox divides that halved sum by the group's average
        ' quantityPerBox (sum over count), with an average of 0 replaced by 1, and rounds to 2
        ' places. Example: two rows with totalQuantity 10 and 6 and quantityPerBox 4 give
        ' totalQuantity 8, numOfBox 2.00 and totalCost 5u+3u for unit cost u.
        sqlStr.Append(" from (")

        '1. 先 用 invItemIngred & tranOrderDish  得到完整Ingred的quantity
        sqlStr.Append(" (SELECT invIngred.[ID],invIngred.[name1],invIngred.[name2],invIngred.[unitName],invIngred.[boxUnitName],")
        ' Each row's quantity is the recipe amount times the number of dishes ordered. For
        ' example, 0.2 per dish on a line of 3 dishes gives 0.6.
        sqlStr.Append(" (invItemIngred.quantity * tranOrderDish.quantity) as totalQuantity,invIngred.quantityPerBox ,invIngred.unitCost")
        sqlStr.Append(" FROM [inventoryPos].[dbo].[invIngredient] as invIngred")
        sqlStr.Append(" inner join [inventoryPos].[dbo].[allIngredientForInv] as invItemIngred")
        sqlStr.Append(" on invIngred.ID = invItemIngred.ingredientItemID")
        ' Dish lines match recipe rows by itemID, and the size test further down narrows this to
        ' the recipe row for the size that was sold.
        sqlStr.Append(" inner join [transactionPos].[dbo].[orderDish] as tranOrderDish")
        sqlStr.Append(" on tranOrderDish.itemID = invItemIngred.itemID")
        sqlStr.Append(" inner join [transactionPos].[dbo].[order] as fullOrder on fullOrder.orderID = tranOrderDish.orderID")
        ' Orders are selected by the order's check-in time, with both ends included. Dish lines
        ' marked Deleted are dropped.
        sqlStr.Append(" where [checkInTime] BETWEEN ? AND ? and tranOrderDish.status <> ? ")
        ' Orders in the first four statuses count outright. A Void order counts only with one of
        ' two split statuses; the values are bound by the nine status parameters that follow each
        ' range's time bounds.
        sqlStr.Append(" and ( orderStatus = ? or orderStatus = ? or orderStatus = ? or orderStatus = ? or (orderStatus = ? and splitStatus = ?) or (orderStatus = ? and splitStatus = ?) ) ")
        ' This block uses only recipe rows whose type equals the dish type value, and only where
        ' the recipe size equals the dish line's size.
        sqlStr.Append(" and invItemIngred.size=tranOrderDish.size and invItemIngred.type = ? ")

        ' The store filter adds two markers, one on the recipe table and one on the order. The
        ' parameter code adds its two values under the same condition, so the marker count and the
        ' value count stay equal.
        If initStoreID <> "" Then
            sqlStr.Append(" and invItemIngred.storeID = ?")
            sqlStr.Append(" and fullOrder.storeID =?")
        End If
        sqlStr.Append(")")
        ' UNION ALL keeps identical rows. A plain UNION would merge, for example, two separate
        ' orders of the same dish and quantity into one row and undercount the total.
        sqlStr.Append(" union all")
        sqlStr.Append(" (SELECT invIngred.[ID],invIngred.[name1] ,invIngred.[name2],invIngred.[unitName],invIngred.[boxUnitName],")
        ' The sub-dish quantity, not the parent dish quantity, multiplies the recipe amount here.
        sqlStr.Append(" (invItemIngred.quantity * tranSubDish.quantity) as totalQuantity,invIngred.quantityPerBox,invIngred.unitCost")
        sqlStr.Append(" FROM [inventoryPos].[dbo].[invIngredient] as invIngred")
        sqlStr.Append(" inner join [inventoryPos].[dbo].[allIngredientForInv] as invItemIngred")
        sqlStr.Append(" on invIngred.ID = invItemIngred.ingredientItemID")
        ' Sub-dishes reach their order through the parent orderDish row, so the order-status and
        ' check-in filters apply through the parent.
        sqlStr.Append(" inner join [transactionPos].[dbo].[orderSubDish] as tranSubDish")
        sqlStr.Append(" on invItemIngred.itemID = tranSubDish.itemID")
        sqlStr.Append(" inner join [transactionPos].[dbo].[orderDish] as tranDish ")
        sqlStr.Append(" on tranDish.orderDishID = tranSubDish.orderDishID")
        sqlStr.Append(" inner join [transactionPos].[dbo].[order] as fullOrder on fullOrder.orderID = tranDish.orderID ")
        ' A row counts only if neither the parent dish line nor the sub-dish line is Deleted, so
        ' this block has two status markers where the dish block has one.
        sqlStr.Append(" where checkInTime BETWEEN ? AND ? and tranDish.status <> ? and tranSubDish.status <> ?")
        sqlStr.Append(" and ( orderStatus = ? or orderStatus = ? or orderStatus = ? or orderStatus = ? or (orderStatus = ? and splitStatus = ?) or (orderStatus = ? and splitStatus = ?) ) ")
        ' Recipe rows with a type above the dish value are matched here, and size is not compared,
        ' unlike the dish block.
        sqlStr.Append(" and invItemIngred.type > ? ")

        If initStoreID <> "" Then
            sqlStr.Append(" and invItemIngred.storeID = ?")
            sqlStr.Append(" and fullOrder.storeID =?")
        End If
        sqlStr.Append(")")

        ' second 0802 to last day of report

        sqlStr.Append(" union all ")
        ' The third and fourth blocks repeat the first two exactly. They differ only in that their
        ' time markers are bound to the second range.
        sqlStr.Append(" (SELECT invIngred.[ID],invIngred.[name1],invIngred.[name2],invIngred.[unitName],invIngred.[boxUnitName],")
        sqlStr.Append(" (invItemIngred.quantity * tranOrderDish.quantity) as totalQuantity,invIngred.quantityPerBox ,invIngred.unitCost")
        sqlStr.Append(" FROM [inventoryPos].[dbo].[invIngredient] as invIngred")
        sqlStr.Append(" inner join [inventoryPos].[dbo].[allIngredientForInv] as invItemIngred")
        sqlStr.Append(" on invIngred.ID = invItemIngred.ingredientItemID")
        sqlStr.Append(" inner join [transactionPos].[dbo].[orderDish] as tranOrderDish")
        sqlStr.Append(" on tranOrderDish.itemID = invItemIngred.itemID")
        sqlStr.Append(" inner join [transactionPos].[dbo].[order] as fullOrder on fullOrder.orderID = tranOrderDish.orderID")
        sqlStr.Append(" where [checkInTime] BETWEEN ? AND ? and tranOrderDish.status <> ? ")
        sqlStr.Append(" and ( orderStatus = ? or orderStatus = ? or orderStatus = ? or orderStatus = ? or (orderStatus = ? and splitStatus = ?) or (orderStatus = ? and splitStatus = ?) ) ")
        sqlStr.Append(" and invItemIngred.size=tranOrderDish.size and invItemIngred.type = ? ")

        If initStoreID <> "" Then
            sqlStr.Append(" and invItemIngred.storeID = ?")
            sqlStr.Append(" and fullOrder.storeID =?")
        End If
        ' This closes the third block. Its store markers exist only when initStoreID is set, which
        ' matches the parameter adds for the third block.
        sqlStr.Append(")")
        sqlStr.Append(" union all ")
        sqlStr.Append(" (SELECT invIngred.[ID],invIngred.[name1] ,invIngred.[name2],invIngred.[unitName],invIngred.[boxUnitName],")
        sqlStr.Append(" (invItemIngred.quantity * tranSubDish.quantity) as totalQuantity,invIngred.quantityPerBox,invIngred.unitCost")
        sqlStr.Append(" FROM [inventoryPos].[dbo].[invIngredient] as invIngred")
        sqlStr.Append(" inner join [inventoryPos].[dbo].[allIngredientForInv] as invItemIngred")
        sqlStr.Append(" on invIngred.ID = invItemIngred.ingredientItemID")
        sqlStr.Append(" inner join [transactionPos].[dbo].[orderSubDish] as tranSubDish")
        sqlStr.Append(" on invItemIngred.itemID = tranSubDish.itemID")
        sqlStr.Append(" inner join [transactionPos].[dbo].[orderDish] as tranDish ")
        sqlStr.Append(" on tranDish.orderDishID = tranSubDish.orderDishID")
        sqlStr.Append(" inner join [transactionPos].[dbo].[order] as fullOrder on fullOrder.orderID = tranDish.orderID ")
        sqlStr.Append(" where checkInTime BETWEEN ? AND ? and tranDish.status <> ? and tranSubDish.status <> ?")
        sqlStr.Append(" and ( orderStatus = ? or orderStatus = ? or orderStatus = ? or orderStatus = ? or (orderStatus = ? and splitStatus = ?) or (orderStatus = ? and splitStatus = ?) ) ")
        sqlStr.Append(" and invItemIngred.type > ? ")

        If initStoreID <> "" Then
            sqlStr.Append(" and invItemIngred.storeID = ?")
            sqlStr.Append(" and fullOrder.storeID =?")
        End If
        ' This closes the fourth block. The next line wraps all four blocks as the derived table x
        ' and groups by ID, both names and both unit names, so each ingredient yields one row,
        ' ordered by name1.
        sqlStr.Append(")")


        'ready for group by
        sqlStr.Append(" ) as x group by ID,name1,name2 , boxUnitName,unitName order by name1")


        'first date range' parameter
        cmdParameterAdd("@checkInTime", DbType.DateTime, initStartTime, dbCommand)
        ' The text contains only "?" markers, so these calls must stay in the markers' order. The
        ' dish block takes 12 values and the sub-dish block takes 13, plus 2 each when a store is
        ' given, and that pattern repeats for every block.
        cmdParameterAdd("@checkInTime1", DbType.DateTime, initStopTime, dbCommand)

        ' A single Deleted value serves the dish block's one status marker.
        cmdParameterAdd("@tranOrderDish.status", DbType.String, "Deleted", dbCommand)

        cmdParameterAdd("@orderStatus", DbType.String, "Append", dbCommand)
        cmdParameterAdd("@orderStatus2", DbType.String, "Sent", dbCommand)
        cmdParameterAdd("@orderStatus3", DbType.String, "Check", dbCommand)
        cmdParameterAdd("@orderStatus4", DbType.String, "Paid", dbCommand)
        ' Void appears twice, each time followed by its split status, filling the two (orderStatus
        ' = ? and splitStatus = ?) pairs in sequence.
        cmdParameterAdd("@orderStatus5", DbType.String, "Void", dbCommand)
        cmdParameterAdd("@splitStatus", DbType.Int32, defineVariable.splitStatus.moneySplit, dbCommand)
        cmdParameterAdd("@orderStatus6", DbType.String, "Void", dbCommand)
        cmdParameterAdd("@splitStatus7", DbType.Int32, defineVariable.splitStatus.multiPay, dbCommand)

        ' The dish block compares type to this value for equality.
        cmdParameterAdd("@type", DbType.Int32, defineVariable.foodType.dish, dbCommand)

        ' The condition matches the one that appended the store markers to the dish block, keeping
        ' the values aligned with the markers.
        If initStoreID <> "" Then
            cmdParameterAdd("@storeID", DbType.String, initStoreID, dbCommand)
            cmdParameterAdd("@storeID8", DbType.String, initStoreID, dbCommand)
        End If

        '-----------------------------------------

        'second date
        cmdParameterAdd("@checkInTime9", DbType.DateTime, initStartTime, dbCommand)
        ' The sub-dish block of the first range reuses the same start and stop times.
        cmdParameterAdd("@checkInTime10", DbType.DateTime, initStopTime, dbCommand)

        ' Two Deleted values fill the parent-dish and sub-dish status markers, in that order.
        cmdParameterAdd("@tranDish.status", DbType.String, "Deleted", dbCommand)
        cmdParameterAdd("@tranSubDish.status", DbType.String, "Deleted", dbCommand)

        cmdParameterAdd("@orderStatus11", DbType.String, "Append", dbCommand)
        cmdParameterAdd("@orderStatus12", DbType.String, "Sent", dbCommand)
        cmdParameterAdd("@orderStatus13", DbType.String, "Check", dbCommand)
        cmdParameterAdd("@orderStatus14", DbType.String, "Paid", dbCommand)
        cmdParameterAdd("@orderStatus15", DbType.String, "Void", dbCommand)
        cmdParameterAdd("@splitStatus16", DbType.Int32, defineVariable.splitStatus.moneySplit, dbCommand)
        cmdParameterAdd("@orderStatus17", DbType.String, "Void", dbCommand)
        cmdParameterAdd("@splitStatus18", DbType.Int32, defineVariable.splitStatus.multiPay, dbCommand)


        ' The same dish value serves here as the lower bound in the sub-dish block's type > test.
        cmdParameterAdd("@type19", DbType.Int32, defineVariable.foodType.dish, dbCommand)

        If initStoreID <> "" Then
            cmdParameterAdd("@storeID20", DbType.String, initStoreID, dbCommand)
            cmdParameterAdd("@storeID21", DbType.String, initStoreID, dbCommand)
        End If

        '-----------------------------------------

        'first date range' parameter
        cmdParameterAdd("@checkInTime22", DbType.DateTime, initSecondStartTime, dbCommand)
        ' From here on, the values bind to the third block, which takes the second range.
        cmdParameterAdd("@checkInTime23", DbType.DateTime, initSecondStopTime, dbCommand)

        cmdParameterAdd("@tranOrderDish.status24", DbType.String, "Deleted", dbCommand)

        cmdParameterAdd("@orderStatus25", DbType.String, "Append", dbCommand)
        cmdParameterAdd("@orderStatus26", DbType.String, "Sent", dbCommand)
        cmdParameterAdd("@orderStatus27", DbType.String, "Check", dbCommand)
        cmdParameterAdd("@orderStatus28", DbType.String, "Paid", dbCommand)
        cmdParameterAdd("@orderStatus29", DbType.String, "Void", dbCommand)
        cmdParameterAdd("@splitStatus30", DbType.Int32, defineVariable.splitStatus.moneySplit, dbCommand)
        cmdParameterAdd("@orderStatus31", DbType.String, "Void", dbCommand)
        cmdParameterAdd("@splitStatus32", DbType.Int32, defineVariable.splitStatus.multiPay, dbCommand)

        cmdParameterAdd("@type33", DbType.Int32, defineVariable.foodType.dish, dbCommand)

        If initStoreID <> "" Then
            cmdParameterAdd("@storeID34", DbType.String, initStoreID, dbCommand)
            cmdParameterAdd("@storeID35", DbType.String, initStoreID, dbCommand)
        End If

        '-----------------------------------------

        'second date
        cmdParameterAdd("@checkInTime36", DbType.DateTime, initSecondStartTime, dbCommand)
        ' The fourth block also takes the second range. Its type and optional store values come
        ' last, so they match the final markers in the text.
        cmdParameterAdd("@checkInTime37", DbType.DateTime, initSecondStopTime, dbCommand)

        cmdParameterAdd("@tranDish.status38", DbType.String, "Deleted", dbCommand)
        cmdParameterAdd("@tranSubDish.status39", DbType.String, "Deleted", dbCommand)

        cmdParameterAdd("@orderStatus40", DbType.String, "Append", dbCommand)
        cmdParameterAdd("@orderStatus41", DbType.String, "Sent", dbCommand)
        cmdParameterAdd("@orderStatus42", DbType.String, "Check", dbCommand)
        cmdParameterAdd("@orderStatus43", DbType.String, "Paid", dbCommand)
        cmdParameterAdd("@orderStatus44", DbType.String, "Void", dbCommand)
        cmdParameterAdd("@splitStatus45", DbType.Int32, defineVariable.splitStatus.moneySplit, dbCommand)
        cmdParameterAdd("@orderStatus46", DbType.String, "Void", dbCommand)
        cmdParameterAdd("@splitStatus47", DbType.Int32, defineVariable.splitStatus.multiPay, dbCommand)

        cmdParameterAdd("@type48", DbType.Int32, defineVariable.foodType.dish, dbCommand)

        If initStoreID <> "" Then
            cmdParameterAdd("@storeID49", DbType.String, initStoreID, dbCommand)
            cmdParameterAdd("@storeID50", DbType.String, initStoreID, dbCommand)
        End If


        ' The text is assigned only after all parameters are added. Parameter order, not timing,
        ' must match the text.
        dbCommand.CommandText = sqlStr.ToString

        ' Records the starting state so that Finally closes only a connection this method opened.
        Dim oriConnState As ConnectionState = dbConnection.State

        Try

            If dbConnection.State = ConnectionState.Closed Then
                dbConnection.Open()
            End If

            qualifyParameterDBCommand(dbCommand)
            dr = dbCommand.ExecuteReader(CommandBehavior.Default)
            ' Each grouped row becomes a new invIngredient, so the list never holds the same
            ' object twice.
            While dr.Read
                aData = New invIngredient
                With aData
                    .vID = dr("ID").ToString
                    .vName(0) = dr("name1").ToString
                    .vName(1) = dr("name2").ToString

                    ' A group's SUM can come back as DBNull, which is stored here as 0.
                    If IsDBNull(dr("totalQuantity")) Then
                        .vQuantity = 0.0
                    Else
                        ' The halved quantity is rounded to 2 decimal places through
                        ' posCommonApi.myMathRound.
                        .vQuantity = posCommonApi.myMathRound(CDbl(dr("totalQuantity")), 2)
                    End If

                    If IsDBNull(dr("totalCost")) Then
                        .vUnitCost = 0.0
                    Else
                        ' vUnitCost receives the grouped totalCost, the summed
                        ' quantity-times-unitCost, and not the per-unit price.
                        .vUnitCost = CDbl(dr("totalCost"))
                    End If

                    If IsDBNull(dr("numOfBox")) Then
                        .vQuantityPerBox = 0
                    Else
                        ' vQuantityPerBox receives the computed numOfBox, not the ingredient's
                        ' quantityPerBox column.
                        .vQuantityPerBox = CDbl(dr("numOfBox"))
                    End If
                    .vUnitName = dr("unitName").ToString
                    .vBoxUnitName = dr("boxUnitName").ToString
                End With

                aReturnData.Add(aData)
            End While
            dr.Close()
        Catch ex As Exception
            ' If opening, executing or reading throws, any rows already read are discarded and an
            ' empty list is returned. The caller sees the same result as a period with no sales,
            ' and learns of the failure only through displayError.
            aReturnData = New List(Of invIngredient)
            displayError(ex, defineVariable.errorType.sql, initIsShowMsg, "", initIsShowMsg)
        Finally
            'Close connection if open connection inside this function
            If oriConnState = ConnectionState.Closed Then
                ' The connection was opened inside this method, so it is closed here whether or
                ' not the query succeeded.
                dbConnection.Close()
            End If
        End Try
        ' Returns the rows in name1 order, one per ingredient, or an empty list on failure.
        Return aReturnData

    End Function
    ''' <summary>
    ''' Handles one inclusive check-in range with two union blocks and no halving. The store,
    ''' connection and message arguments behave as in getIngredientCostReport, which delegates here
    ''' when no second range is given.
    ''' </summary>
    Public Function getIngredientCostReportByDateRange(ByVal initStartTime As Date, ByVal initStopTime As Date, Optional ByVal initStoreID As String = "", Optional ByVal initConString As String = "", Optional ByVal initIsShowMsg As Boolean = True) As List(Of invIngredient)
        Dim sqlStr As New StringBuilder
        Dim targetConString As String = invConString

        If initConString <> "" Then
            targetConString = initConString
        End If

        Dim aReturnData As List(Of invIngredient)
        Dim dbConnection As DbConnection = DBfactory.CreateConnection
        Dim dbCommand As DbCommand
        Dim dr As DbDataReader
        Dim rtnData As New returnData
        Dim aData As New invIngredient

        aReturnData = New List(Of invIngredient)
        dbConnection.ConnectionString = targetConString
        dbCommand = dbConnection.CreateCommand
        dbCommand.Connection = dbConnection
        dbCommand.CommandType = CommandType.Text
        dbCommand.CommandTimeout = 120    'set for 2 minutes

        ' 計算每個材料明細的方法
        ' 1. 先 union 材料 + 品項庫存(ItemIngred)    ,    得到完整Ingred的quantity
        ' 2. 將上面的數字 * 有賣此品項的 quantity - note  已作廢,刪除的不計          ,   得到quantity的總數 (目前總庫存)
        ' 3  將上面的數字 除以 quantityPerbbox                                       ,   得到num of box ( 目前箱數 )

        sqlStr.Append("select boxUnitName,unitName,ID,name1,name2,sum(totalQuantity) as totalQuantity,round( sum(totalQuantity) /   " &
                          "case when ( sum( quantityPerBox) / count(*))  = 0 then 1 else sum( quantityPerBox) / count(*) end ,2) as numOfBox,sum(totalQuantity * unitCost) as totalCost")

        ' The outer select (above) sums full quantities. For example, rows with totalQuantity 10
        ' and 6, quantityPerBox 4 and unit cost u give totalQuantity 16, numOfBox 4.00 and
        ' totalCost 16u.
        sqlStr.Append(" from (")

        '1. 先 用 invItemIngred & tranOrderDish  得到完整Ingred的quantity
        sqlStr.Append(" (SELECT invIngred.[ID],invIngred.[name1],invIngred.[name2],invIngred.[unitName],invIngred.[boxUnitName],")
        ' Each row's quantity is the recipe amount per dish times the ordered dish quantity.
        ' Recipe rows are limited to the dish type and the matching size.
        sqlStr.Append(" (invItemIngred.quantity * tranOrderDish.quantity) as totalQuantity,invIngred.quantityPerBox ,invIngred.unitCost")
        sqlStr.Append(" FROM [inventoryPos].[dbo].[invIngredient] as invIngred")
        sqlStr.Append(" inner join [inventoryPos].[dbo].[allIngredientForInv] as invItemIngred")
        sqlStr.Append(" on invIngred.ID = invItemIngred.ingredientItemID")
        sqlStr.Append(" inner join [transactionPos].[dbo].[orderDish] as tranOrderDish")
        sqlStr.Append(" on tranOrderDish.itemID = invItemIngred.itemID")
        sqlStr.Append(" inner join [transactionPos].[dbo].[order] as fullOrder on fullOrder.orderID = tranOrderDish.orderID")
        sqlStr.Append(" where [checkInTime] BETWEEN ? AND ? and tranOrderDish.status <> ? ")
        sqlStr.Append(" and ( orderStatus = ? or orderStatus = ? or orderStatus = ? or orderStatus = ? or (orderStatus = ? and splitStatus = ?) or (orderStatus = ? and splitStatus = ?) ) ")
        sqlStr.Append(" and invItemIngred.size=tranOrderDish.size and invItemIngred.type = ? ")

        If initStoreID <> "" Then
            sqlStr.Append(" and invItemIngred.storeID = ?")
            sqlStr.Append(" and fullOrder.storeID =?")
        End If
        sqlStr.Append(")")
        ' UNION ALL keeps identical dish and sub-dish rows, so each sold line is counted.
        sqlStr.Append(" union all")
        sqlStr.Append(" (SELECT invIngred.[ID],invIngred.[name1] ,invIngred.[name2],invIngred.[unitName],invIngred.[boxUnitName],")
        sqlStr.Append(" (invItemIngred.quantity * tranSubDish.quantity) as totalQuantity,invIngred.quantityPerBox,invIngred.unitCost")
        sqlStr.Append(" FROM [inventoryPos].[dbo].[invIngredient] as invIngred")
        sqlStr.Append(" inner join [inventoryPos].[dbo].[allIngredientForInv] as invItemIngred")
        sqlStr.Append(" on invIngred.ID = invItemIngred.ingredientItemID")
        sqlStr.Append(" inner join [transactionPos].[dbo].[orderSubDish] as tranSubDish")
        sqlStr.Append(" on invItemIngred.itemID = tranSubDish.itemID")
        sqlStr.Append(" inner join [transactionPos].[dbo].[orderDish] as tranDish ")
        sqlStr.Append(" on tranDish.orderDishID = tranSubDish.orderDishID")
        sqlStr.Append(" inner join [transactionPos].[dbo].[order] as fullOrder on fullOrder.orderID = tranDish.orderID ")
        ' Both the parent dish line and the sub-dish line must be non-Deleted, and a Void order
        ' counts only with one of the two split statuses.
        sqlStr.Append(" where checkInTime BETWEEN ? AND ? and tranDish.status <> ? and tranSubDish.status <> ?")
        sqlStr.Append(" and ( orderStatus = ? or orderStatus = ? or orderStatus = ? or orderStatus = ? or (orderStatus = ? and splitStatus = ?) or (orderStatus = ? and splitStatus = ?) ) ")
        sqlStr.Append(" and invItemIngred.type > ? ")

        If initStoreID <> "" Then
            sqlStr.Append(" and invItemIngred.storeID = ?")
            sqlStr.Append(" and fullOrder.storeID =?")
        End If
        sqlStr.Append(")")
        ' Groups the union into one row per ingredient, ordered by name1.
        sqlStr.Append(" ) as x group by ID,name1,name2 , boxUnitName,unitName order by name1")


        'first date
        cmdParameterAdd("@checkInTime", DbType.DateTime, initStartTime, dbCommand)
        ' Values are added in the markers' order: 12 for the dish block, then 13 for the sub-dish
        ' block, plus 2 per block when initStoreID is set.
        cmdParameterAdd("@checkInTime1", DbType.DateTime, initStopTime, dbCommand)

        cmdParameterAdd("@tranOrderDish.status", DbType.String, "Deleted", dbCommand)

        cmdParameterAdd("@orderStatus", DbType.String, "Append", dbCommand)
        cmdParameterAdd("@orderStatus2", DbType.String, "Sent", dbCommand)
        cmdParameterAdd("@orderStatus3", DbType.String, "Check", dbCommand)
        cmdParameterAdd("@orderStatus4", DbType.String, "Paid", dbCommand)
        cmdParameterAdd("@orderStatus5", DbType.String, "Void", dbCommand)
        cmdParameterAdd("@splitStatus", DbType.Int32, defineVariable.splitStatus.moneySplit, dbCommand)
        cmdParameterAdd("@orderStatus6", DbType.String, "Void", dbCommand)
        cmdParameterAdd("@splitStatus7", DbType.Int32, defineVariable.splitStatus.multiPay, dbCommand)

        cmdParameterAdd("@type", DbType.Int32, defineVariable.foodType.dish, dbCommand)

        ' Added under the same condition that appended the store markers, so the counts stay
        ' equal.
        If initStoreID <> "" Then
            cmdParameterAdd("@storeID", DbType.String, initStoreID, dbCommand)
            cmdParameterAdd("@storeID8", DbType.String, initStoreID, dbCommand)
        End If

        '-----------------------------------------

        'second date
        cmdParameterAdd("@checkInTime9", DbType.DateTime, initStartTime, dbCommand)
        cmdParameterAdd("@checkInTime10", DbType.DateTime, initStopTime, dbCommand)

        cmdParameterAdd("@tranDish.status", DbType.String, "Deleted", dbCommand)
        cmdParameterAdd("@tranSubDish.status", DbType.String, "Deleted", dbCommand)

        cmdParameterAdd("@orderStatus11", DbType.String, "Append", dbCommand)
        cmdParameterAdd("@orderStatus12", DbType.String, "Sent", dbCommand)
        cmdParameterAdd("@orderStatus13", DbType.String, "Check", dbCommand)
        cmdParameterAdd("@orderStatus14", DbType.String, "Paid", dbCommand)
        cmdParameterAdd("@orderStatus15", DbType.String, "Void", dbCommand)
        cmdParameterAdd("@splitStatus16", DbType.Int32, defineVariable.splitStatus.moneySplit, dbCommand)
        cmdParameterAdd("@orderStatus17", DbType.String, "Void", dbCommand)
        cmdParameterAdd("@splitStatus18", DbType.Int32, defineVariable.splitStatus.multiPay, dbCommand)

        ' The dish type value serves as the lower bound for the sub-dish block's type > test.
        cmdParameterAdd("@type19", DbType.Int32, defineVariable.foodType.dish, dbCommand)

        If initStoreID <> "" Then
            cmdParameterAdd("@storeID20", DbType.String, initStoreID, dbCommand)
            cmdParameterAdd("@storeID21", DbType.String, initStoreID, dbCommand)
        End If

        '-----------------------------------------

        dbCommand.CommandText = sqlStr.ToString

        ' The connection was created just above and is Closed, so Finally will close it.
        Dim oriConnState As ConnectionState = dbConnection.State

        Try

            If dbConnection.State = ConnectionState.Closed Then
                dbConnection.Open()
            End If

            qualifyParameterDBCommand(dbCommand)
            dr = dbCommand.ExecuteReader(CommandBehavior.Default)
            While dr.Read
                aData = New invIngredient
                With aData
                    .vID = dr("ID").ToString
                    .vName(0) = dr("name1").ToString
                    .vName(1) = dr("name2").ToString

                    If IsDBNull(dr("totalQuantity")) Then
                        .vQuantity = 0.0
                    Else
                        ' Totals are rounded to 2 places; DBNull sums fall back to 0.
                        .vQuantity = posCommonApi.myMathRound(CDbl(dr("totalQuantity")), 2)
                    End If

                    If IsDBNull(dr("totalCost")) Then
                        .vUnitCost = 0.0
                    Else
                        ' vUnitCost here, as in the two-range method, holds the summed cost for
                        ' the ingredient.
                        .vUnitCost = CDbl(dr("totalCost"))
                    End If

                    If IsDBNull(dr("numOfBox")) Then
                        .vQuantityPerBox = 0
                    Else
                        .vQuantityPerBox = CDbl(dr("numOfBox"))
                    End If
                    .vUnitName = dr("unitName").ToString
                    .vBoxUnitName = dr("boxUnitName").ToString
                End With

                aReturnData.Add(aData)
            End While
            dr.Close()
        Catch ex As Exception
            ' On any exception, partial results are dropped and an empty list is returned after
            ' displayError runs.
            aReturnData = New List(Of invIngredient)
            displayError(ex, defineVariable.errorType.sql, initIsShowMsg, "", initIsShowMsg)
        Finally
            'Close connection if open connection inside this function
            If oriConnState = ConnectionState.Closed Then
                dbConnection.Close()
            End If
        End Try
        ' Returns one invIngredient per ingredient, ordered by name1.
        Return aReturnData
    End Function
End Class

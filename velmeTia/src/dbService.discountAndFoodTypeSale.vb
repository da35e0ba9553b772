' Builds reporting figures from the order tables for a time window: summed order discounts,
' coupons, VIP discounts and discount sub-items; a count of orders with a coupon; and sales per
' food type. Each method builds SQL text with unnamed ? markers and appends the optional terminal,
' employee and store filters only when their argument differs from its default. It then adds one
' parameter per marker, in marker order, through cmdParameterAdd, calls qualifyParameterDBCommand
' and reads the rows with a DbDataReader. Each method creates its own connection from DBfactory
' and trnConString, opens it only if it is closed, and in Finally closes it only if it had been
' closed. Errors go to displayError: the list methods return an empty list, and the count method
' returns whatever count it read before the failure.
Imports System.Data.Common
Imports System.Text
Imports System.ComponentModel.ByteConverter
Imports velmeTia.defineVariable

Partial Public Class dbService

    ''' <summary>
    ''' Returns a one-element list with the summed order discount, coupon and vipDiscount, and the
    ''' summed price and row count of discount sub-items. It covers orders whose checkInTime, or
    ''' invoiceOrderTime when isInvoiceTime is True, falls in the window. The two queries filter
    ''' orders differently: the first drops only Void orders, while the item-discount query keeps
    ''' Append, Sent, Check and Paid orders, plus Void orders whose splitStatus is moneySplit or
    ''' multiPay. Pass -1 or an empty string to skip a filter.
    ''' </summary>
    Public Function getSumOfAllOrderDiscount(ByVal initStartTime As DateTime, ByVal initStopTime As DateTime, Optional ByVal initTerminalNo As Integer = -1, Optional ByVal initEmployeeID As String = "",
                                        Optional ByVal isInvoiceTime As Boolean = False, Optional ByVal initStoreID As String = "") As List(Of returnData)
        Dim trnConnection As DbConnection = DBfactory.CreateConnection
        trnConnection.ConnectionString = trnConString
        Dim trnCommand As DbCommand = trnConnection.CreateCommand
        Dim trnDbReader As Common.DbDataReader
        Dim trnStrBuild As New StringBuilder

        Dim returnResult As New List(Of returnData)
        ' One record is filled by both queries and added to the list only after both have run, so
        ' a failure in either yields no partial record.
        Dim returnTypeData As New returnData
        trnCommand.Connection = trnConnection
        trnCommand.CommandType = CommandType.Text

        'get discount and coupon and vipDiscount 
        trnStrBuild.Append("SELECT sum(discount) as discount ,sum([coupon]) as coupon,sum([vipDiscount]) as vipDiscount")
        trnStrBuild.Append(" FROM [transactionPos].[dbo].[order]")
        ' BETWEEN includes both ends, so an order stamped exactly at initStopTime is counted.
        If isInvoiceTime Then
            trnStrBuild.Append(" where [invoiceOrderTime] BETWEEN ? AND ?")
        Else
            trnStrBuild.Append(" where [checkInTime] BETWEEN ? AND ?")
        End If
        trnStrBuild.Append(" and [orderStatus] <> ? ")
        ' Each optional filter is appended under the same condition later used to add its
        ' parameter; changing one condition without the other shifts every later value onto the
        ' wrong marker.
        If initTerminalNo <> -1 Then
            trnStrBuild.Append(" and [terminalNo] = ?")
        End If
        If initEmployeeID <> "" Then
            trnStrBuild.Append(" and [initialOrderBy] = ?")
        End If
        If initStoreID <> "" Then
            trnStrBuild.Append(" and [storeID] = ?")
        End If
        trnCommand.CommandText = trnStrBuild.ToString

        ' With unnamed ? markers, only the position of each added parameter decides which marker
        ' it fills, here two times, Void, then the optional filters; the names are just distinct
        ' labels.
        If isInvoiceTime Then
            cmdParameterAdd("@invoiceOrderTime", DbType.DateTime, initStartTime, trnCommand)
            cmdParameterAdd("@invoiceOrderTime1", DbType.DateTime, initStopTime, trnCommand)
        Else
            cmdParameterAdd("@checkInTime", DbType.DateTime, initStartTime, trnCommand)
            cmdParameterAdd("@checkInTime2", DbType.DateTime, initStopTime, trnCommand)
        End If
        cmdParameterAdd("@orderStatus", DbType.String, "Void", trnCommand)
        If initTerminalNo <> -1 Then
            cmdParameterAdd("@terminalNo", DbType.Int32, initTerminalNo, trnCommand)
        End If
        If initEmployeeID <> "" Then
            cmdParameterAdd("@initialOrderBy", DbType.String, initEmployeeID, trnCommand)
        End If
        If initStoreID <> "" Then
            cmdParameterAdd("@storeID", DbType.String, initStoreID, trnCommand)
        End If

        Dim previousConnectionState As ConnectionState = trnConnection.State
        Try
            If trnConnection.State = ConnectionState.Closed Then trnConnection.Open()
            qualifyParameterDBCommand(trnCommand)

            trnDbReader = trnCommand.ExecuteReader(CommandBehavior.Default)
            ' An aggregate with no GROUP BY returns exactly one row, so this loop runs once. SUM
            ' over no rows, or over only NULLs, is NULL and is stored as 0. Orders with discount
            ' 5, 3 and NULL sum to 8.
            While trnDbReader.Read()
                With returnTypeData
                    If Convert.IsDBNull(trnDbReader("discount")) Then
                        .vDiscount = 0
                    Else
                        .vDiscount = CDbl(trnDbReader("discount"))
                    End If
                    If Convert.IsDBNull(trnDbReader("coupon")) Then
                        .vCoupon = 0
                    Else
                        .vCoupon = CDbl(trnDbReader("coupon"))
                    End If
                    If Convert.IsDBNull(trnDbReader("vipDiscount")) Then
                        .vVipDiscount = 0
                    Else
                        .vVipDiscount = CDbl(trnDbReader("vipDiscount"))
                    End If
                End With
            End While
            trnDbReader.Close()

            'get Item discount
            Dim vDblItemDiscount As Double = 0

            ' The same command is reused for the second query, so the old parameters must be
            ' cleared; otherwise they would stay ahead of the new ones and misalign every marker.
            trnCommand.Parameters.Clear()

            trnStrBuild = New StringBuilder
            ' A discount item is a sub-dish whose itemID contains the Disc tag, and countA counts
            ' matching sub-dish rows, not orders. Because the WHERE clause tests sub-dish columns,
            ' orders without such a sub-dish drop out despite the left joins.
            trnStrBuild.Append("SELECT sum(tranOrderSubDish.price) as itemDiscount ,count(*) as countA From [transactionPos].[dbo].[order] as fullOrder")
            trnStrBuild.Append(" left join [transactionPos].[dbo].[orderDish] as tranOrderDish on tranOrderDish.orderID = fullOrder.OrderID")
            trnStrBuild.Append(" left join [transactionPos].[dbo].[orderSubDish] as tranOrderSubDish on tranOrderSubDish.orderDishID = tranOrderDish.OrderDishID")
            If isInvoiceTime Then
                trnStrBuild.Append(" where [invoiceOrderTime] BETWEEN ? AND ?")
            Else
                trnStrBuild.Append(" where [checkInTime] BETWEEN ? AND ?")
            End If
            ' This LIKE pattern is written into the SQL text, so it takes no parameter and adds
            ' nothing to the marker count.
            trnStrBuild.Append(" and tranOrderSubDish.itemID like '%<Disc>Disc</Disc>%' ")
            trnStrBuild.Append(" and tranOrderDish.status <> ?")
            trnStrBuild.Append(" and tranOrderSubDish.price <> 0")
            trnStrBuild.Append(" and tranOrderSubDish.status <> ?")
            ' Eight markers: four plain statuses, then two Void pairs that admit a voided order
            ' only when its splitStatus equals the paired value.
            trnStrBuild.Append("  and ( orderStatus = ? or orderStatus = ? or orderStatus = ? or orderStatus = ? or (orderStatus = ? and splitStatus = ?) or (orderStatus = ? and splitStatus = ?) ) ")
            If initTerminalNo <> -1 Then
                trnStrBuild.Append(" and [terminalNo] = ?")
            End If
            If initEmployeeID <> "" Then
                trnStrBuild.Append(" and [initialOrderBy] = ?")
            End If
            If initStoreID <> "" Then
                trnStrBuild.Append(" and [storeID] = ?")
            End If

            trnCommand.CommandText = trnStrBuild.ToString

            ' Marker order for this query: two times, dish status, sub-dish status, the eight
            ' status and split values in OR-list order, then the optional filters, which gives
            ' twelve fixed parameters before the optional ones.
            If isInvoiceTime Then
                cmdParameterAdd("@invoiceOrderTime3", DbType.DateTime, initStartTime, trnCommand)
                cmdParameterAdd("@invoiceOrderTime4", DbType.DateTime, initStopTime, trnCommand)
            Else
                cmdParameterAdd("@checkInTime5", DbType.DateTime, initStartTime, trnCommand)
                cmdParameterAdd("@checkInTime6", DbType.DateTime, initStopTime, trnCommand)
            End If
            cmdParameterAdd("@tranOrderDish.status", DbType.String, "Deleted", trnCommand)
            cmdParameterAdd("@tranOrderSubDish.status", DbType.String, "Deleted", trnCommand)
            cmdParameterAdd("@orderStatus7", DbType.String, "Append", trnCommand)
            cmdParameterAdd("@orderStatus8", DbType.String, "Sent", trnCommand)
            cmdParameterAdd("@orderStatus9", DbType.String, "Check", trnCommand)
            cmdParameterAdd("@orderStatus10", DbType.String, "Paid", trnCommand)
            cmdParameterAdd("@orderStatus11", DbType.String, "Void", trnCommand)
            ' The splitStatus enum members are bound as Int32, so the column is compared with
            ' their numeric values.
            cmdParameterAdd("@splitStatus", DbType.Int32, defineVariable.splitStatus.moneySplit, trnCommand)
            cmdParameterAdd("@orderStatus12", DbType.String, "Void", trnCommand)
            cmdParameterAdd("@splitStatus13", DbType.Int32, defineVariable.splitStatus.multiPay, trnCommand)
            If initTerminalNo <> -1 Then
                cmdParameterAdd("@terminalNo14", DbType.Int32, initTerminalNo, trnCommand)
            End If
            If initEmployeeID <> "" Then
                cmdParameterAdd("@initialOrderBy15", DbType.String, initEmployeeID, trnCommand)
            End If
            If initStoreID <> "" Then
                cmdParameterAdd("@storeID16", DbType.String, initStoreID, trnCommand)
            End If

            trnCommand.CommandText = trnStrBuild.ToString

            qualifyParameterDBCommand(trnCommand)

            trnDbReader = trnCommand.ExecuteReader(CommandBehavior.Default)

            ' This is also a single aggregate row. With no discount sub-items the SUM is NULL and
            ' falls back to vDblItemDiscount, which is 0, and count(*) gives 0.
            While trnDbReader.Read()
                If Convert.IsDBNull(trnDbReader("itemDiscount")) Then
                    returnTypeData.vItemDiscount = vDblItemDiscount
                Else
                    returnTypeData.vItemDiscount = CDbl(trnDbReader("itemDiscount"))
                End If
                returnTypeData.vItemDiscountCount = CInt(posCommonApi.valDB(trnDbReader("countA"), 0))
            End While
            trnDbReader.Close()


            returnResult.Add(returnTypeData)
        Catch ex As Exception
            ' A failure in either query discards the partly filled record, so callers must read an
            ' empty list as an error and not as zero totals.
            returnResult = New List(Of returnData)
            displayError(ex, errorType.sql, True, "", True)
        Finally
            If previousConnectionState = ConnectionState.Closed Then trnConnection.Close()
        End Try
        Return returnResult
    End Function

    ''' <summary>
    ''' Counts non-Void orders in the window with coupon above 0, using the same optional filters as
    ''' the discount totals, and returns the count as a Double. A non-empty initSqlClause is joined
    ''' with AND as raw SQL after every parameterized filter and gets no parameters of its own, so
    ''' it must be a complete condition with no ? markers.
    ''' </summary>
    Public Function getTotalCountCoupon(ByVal initStartTime As DateTime, ByVal initStopTime As DateTime, Optional ByVal initTerminalNo As Integer = -1, Optional ByVal initEmployeeID As String = "",
                                        Optional ByVal isInvoiceTime As Boolean = False, Optional ByVal initStoreID As String = "",
                                        Optional ByVal initSqlClause As String = "") As Double
        Dim tmpSold As Double
        Dim trnConnection As DbConnection = DBfactory.CreateConnection
        trnConnection.ConnectionString = trnConString
        Dim trnCommand As DbCommand = trnConnection.CreateCommand
        Dim trnDbReader As Common.DbDataReader
        Dim trnStrBuild As New StringBuilder

        Dim tmpArrayList As New ArrayList
        Dim returnTypeData As New returnData
        trnCommand.Connection = trnConnection
        trnCommand.CommandType = CommandType.Text
        trnStrBuild.Append("SELECT count(*) as countA")
        trnStrBuild.Append(" FROM [transactionPos].[dbo].[order]")
        If isInvoiceTime Then
            trnStrBuild.Append(" where [invoiceOrderTime] BETWEEN ? AND ?")
        Else
            trnStrBuild.Append(" where [checkInTime] BETWEEN ? AND ?")
        End If
        trnStrBuild.Append(" and [orderStatus] <> ? ")
        If initTerminalNo <> -1 Then
            trnStrBuild.Append(" and [terminalNo] = ?")
        End If
        If initEmployeeID <> "" Then
            trnStrBuild.Append(" and [initialOrderBy] = ?")
        End If
        If initStoreID <> "" Then
            trnStrBuild.Append(" and [storeID] = ?")
        End If
        ' NULL, zero and negative coupons all fail this test, so only orders that carry a coupon
        ' amount are counted.
        trnStrBuild.Append(" and coupon > 0")
        If initSqlClause <> "" Then
            trnStrBuild.Append(" and " & initSqlClause)
        End If
        trnCommand.CommandText = trnStrBuild.ToString

        ' The parameters mirror the markers above: two times, Void, then the optional filters. The
        ' coupon test and initSqlClause add no markers.
        If isInvoiceTime Then
            cmdParameterAdd("@invoiceOrderTime", DbType.DateTime, initStartTime, trnCommand)
            cmdParameterAdd("@invoiceOrderTime1", DbType.DateTime, initStopTime, trnCommand)
        Else
            cmdParameterAdd("@checkInTime", DbType.DateTime, initStartTime, trnCommand)
            cmdParameterAdd("@checkInTime2", DbType.DateTime, initStopTime, trnCommand)
        End If
        cmdParameterAdd("@orderStatus", DbType.String, "Void", trnCommand)
        If initTerminalNo <> -1 Then
            cmdParameterAdd("@terminalNo", DbType.Int32, initTerminalNo, trnCommand)
        End If
        If initEmployeeID <> "" Then
            cmdParameterAdd("@initialOrderBy", DbType.String, initEmployeeID, trnCommand)
        End If
        If initStoreID <> "" Then
            cmdParameterAdd("@storeID", DbType.String, initStoreID, trnCommand)
        End If
        Dim previousConnectionState As ConnectionState = trnConnection.State
        Try
            If trnConnection.State = ConnectionState.Closed Then trnConnection.Open()
            qualifyParameterDBCommand(trnCommand)
            trnDbReader = trnCommand.ExecuteReader(CommandBehavior.Default)
            ' count(*) without GROUP BY returns one row, so tmpSold ends as the number of matching
            ' orders, or 0 when none match.
            While trnDbReader.Read()
                tmpSold = posCommonApi.valDB(trnDbReader("countA"), 0)
            End While
            trnDbReader.Close()
        Catch ex As Exception
            displayError(ex, errorType.sql, True, "", True)
        Finally
            If previousConnectionState = ConnectionState.Closed Then trnConnection.Close()
        End Try
        Return tmpSold
    End Function

    ''' <summary>
    ''' Returns one record per food-type name with the summed price and quantity of sold dishes and
    ''' sub-dishes for orders whose checkInTime is in the window; there is no invoice-time option
    ''' here. The dish totals and the sub-dish totals are each grouped by food type, joined with
    ''' UNION ALL, then grouped again by name. initActionSort 2 sorts by quantity descending; any
    ''' other value, including -1, sorts by name.
    ''' </summary>
    Public Function saleForFoodType(ByVal initStartTime As DateTime, ByVal initStopTime As DateTime, Optional ByVal initTerminalNo As Integer = -1, Optional ByVal initEmployeeID As String = "",
                                Optional ByVal initStoreID As String = "", Optional ByVal initActionSort As Integer = -1) As List(Of returnData)
        Dim trnConnection As DbConnection = DBfactory.CreateConnection
        trnConnection.ConnectionString = trnConString
        Dim trnCommand As DbCommand = trnConnection.CreateCommand
        Dim trnDbReader As Common.DbDataReader
        Dim trnStrBuild As New StringBuilder

        Dim returnResult As New List(Of returnData)
        Dim returnTypeData As returnData
        trnCommand.Connection = trnConnection
        trnCommand.CommandType = CommandType.Text
        ' The outer select re-sums the union rows per name1. If Drinks has dish rows totalling
        ' price 20 and quantity 4 and sub-dish rows totalling 3 and 2, the result is one Drinks
        ' row with price 23 and quantity 5.
        trnStrBuild.Append("select sum(price)as price ,[name1],sum(quantity) as quantity from (")

        '----Get dish level
        trnStrBuild.Append(" (SELECT sum(tranOrderDish.price) as Price ,foodType.[name1] as name1,sum(tranOrderDish.quantity) as quantity")
        trnStrBuild.Append(" FROM  [transactionPos].[dbo].[order] as fullOrder")
        trnStrBuild.Append(" left join [transactionPos].[dbo].[orderDish] as tranOrderDish on fullOrder.orderID = tranOrderDish.orderID ")
        ' The menu tables are left-joined from another database, so a dish with no matching
        ' menuDish or food type keeps its price under a NULL name1.
        trnStrBuild.Append(" left join [restaurantPos].[dbo].[menuDish] as menuDish on tranOrderDish.itemID = menuDish.dishID")
        trnStrBuild.Append(" left join [restaurantPos].[dbo].[menuFoodType] as foodType on foodType.foodTypeID = menuDish.foodTypeID")
        trnStrBuild.Append(" where [checkInTime] BETWEEN ? AND ?")
        trnStrBuild.Append(" and tranOrderDish.status <> ?")
        ' Dishes whose orderDishID starts with S- are left out of both halves by the S-%
        ' parameters.
        trnStrBuild.Append(" and tranOrderDish.orderDishID  not like ? ")
        trnStrBuild.Append("  and ( orderStatus = ? or orderStatus = ? or orderStatus = ? or orderStatus = ? or (orderStatus = ? and splitStatus = ?) or (orderStatus = ? and splitStatus = ?) ) ")
        If initTerminalNo <> -1 Then
            trnStrBuild.Append(" and [terminalNo] = ?")
        End If
        If initEmployeeID <> "" Then
            trnStrBuild.Append(" and [initialOrderBy] = ?")
        End If
        If initStoreID <> "" Then
            trnStrBuild.Append(" and fullOrder.[storeID] = ?")
        End If
        trnStrBuild.Append(" group by foodType.[name1])")

        '----Get subDish Level
        trnStrBuild.Append(" union all")
        trnStrBuild.Append("(SELECT sum(tranOrderSubDish.price) as Price ,foodType.[name1] as name1,sum(tranOrderSubDish.quantity) as quantity")
        trnStrBuild.Append(" From [transactionPos].[dbo].[order] as fullOrder")
        trnStrBuild.Append(" left join [transactionPos].[dbo].[orderDish] as tranOrderDish on tranOrderDish.orderID = fullOrder.OrderID")
        trnStrBuild.Append(" left join [transactionPos].[dbo].[orderSubDish] as tranOrderSubDish on tranOrderSubDish.orderDishID = tranOrderDish.OrderDishID")
        trnStrBuild.Append(" left join [restaurantPos].[dbo].[menuSubDish] as menuSubDish on  menuSubDish.subDishID =tranOrderSubDish.itemID")
        trnStrBuild.Append(" left join [restaurantPos].[dbo].[menuFoodType] as foodType on foodType.foodTypeID = menuSubDish.foodTypeID")
        trnStrBuild.Append(" where [checkInTime] BETWEEN ? AND ?")
        trnStrBuild.Append(" and tranOrderDish.status <> ? and tranOrderSubDish.status <> ?")
        trnStrBuild.Append(" and tranOrderDish.orderDishID not like ? ")
        ' Discount sub-items are excluded with the parameterized Disc-tag pattern, so the
        ' food-type totals hold sold items only.
        trnStrBuild.Append(" and tranOrderSubDish.itemID not like ? ")
        trnStrBuild.Append("  and ( orderStatus = ? or orderStatus = ? or orderStatus = ? or orderStatus = ? or (orderStatus = ? and splitStatus = ?) or (orderStatus = ? and splitStatus = ?) ) ")
        If initTerminalNo <> -1 Then
            trnStrBuild.Append(" and [terminalNo] = ?")
        End If
        If initEmployeeID <> "" Then
            trnStrBuild.Append(" and [initialOrderBy] = ?")
        End If
        If initStoreID <> "" Then
            trnStrBuild.Append(" and fullOrder.[storeID] = ?")
        End If
        trnStrBuild.Append(" group by foodType.[name1])")

        trnStrBuild.Append(") as x group by x.[name1]")
        If initActionSort = 1 Then
            trnStrBuild.Append(" order by name1 asc")
        ElseIf initActionSort = 2 Then
            trnStrBuild.Append(" order by quantity desc")
        Else
            trnStrBuild.Append(" order by name1 asc")

        End If


        '----Dish Add the sum up parameters
        cmdParameterAdd("@checkInTime", DbType.DateTime, initStartTime, trnCommand)
        ' The dish-half parameters must all come first, in SQL order: start and stop time, dish
        ' status, the S-% pattern, the eight status and split values, then the optional filters.
        cmdParameterAdd("@checkInTime1", DbType.DateTime, initStopTime, trnCommand)
        cmdParameterAdd("@tranOrderDish.status", DbType.String, "Deleted", trnCommand)
        cmdParameterAdd("@tranOrderDish.orderDishID", DbType.String, "S-%", trnCommand)
        cmdParameterAdd("@orderStatus", DbType.String, "Append", trnCommand)
        cmdParameterAdd("@orderStatus2", DbType.String, "Sent", trnCommand)
        cmdParameterAdd("@orderStatus3", DbType.String, "Check", trnCommand)
        cmdParameterAdd("@orderStatus4", DbType.String, "Paid", trnCommand)
        cmdParameterAdd("@orderStatus5", DbType.String, "Void", trnCommand)
        cmdParameterAdd("@splitStatus", DbType.Int32, defineVariable.splitStatus.moneySplit, trnCommand)
        cmdParameterAdd("@orderStatus6", DbType.String, "Void", trnCommand)
        cmdParameterAdd("@splitStatus7", DbType.Int32, defineVariable.splitStatus.multiPay, trnCommand)

        If initTerminalNo <> -1 Then
            cmdParameterAdd("@terminalNo", DbType.Int32, initTerminalNo, trnCommand)
        End If
        If initEmployeeID <> "" Then
            cmdParameterAdd("@initialOrderBy", DbType.String, initEmployeeID, trnCommand)
        End If
        If initStoreID <> "" Then
            cmdParameterAdd("@storeID", DbType.String, initStoreID, trnCommand)
        End If
        '----Add SubDish SumUp parameters
        cmdParameterAdd("@checkInTime8", DbType.DateTime, initStartTime, trnCommand)
        ' The sub-dish half follows: two times, dish and sub-dish status, the S-% pattern that
        ' fills the orderDishID marker despite its ItemID label, the Disc-tag pattern, the eight
        ' status and split values, then the optional filters again under new labels.
        cmdParameterAdd("@checkInTime9", DbType.DateTime, initStopTime, trnCommand)
        cmdParameterAdd("@tranOrderDish.status10", DbType.String, "Deleted", trnCommand)
        cmdParameterAdd("@tranOrderSubDish.status", DbType.String, "Deleted", trnCommand)
        cmdParameterAdd("@tranOrderDish.ItemID", DbType.String, "S-%", trnCommand)
        cmdParameterAdd("@tranOrderSubDish.itemID", DbType.String, "%<Disc>Disc</Disc>%", trnCommand)
        cmdParameterAdd("@orderStatus11", DbType.String, "Append", trnCommand)
        cmdParameterAdd("@orderStatus12", DbType.String, "Sent", trnCommand)
        cmdParameterAdd("@orderStatus13", DbType.String, "Check", trnCommand)
        cmdParameterAdd("@orderStatus14", DbType.String, "Paid", trnCommand)
        cmdParameterAdd("@orderStatus15", DbType.String, "Void", trnCommand)
        cmdParameterAdd("@splitStatus16", DbType.Int32, defineVariable.splitStatus.moneySplit, trnCommand)
        cmdParameterAdd("@orderStatus17", DbType.String, "Void", trnCommand)
        cmdParameterAdd("@splitStatus18", DbType.Int32, defineVariable.splitStatus.multiPay, trnCommand)
        If initTerminalNo <> -1 Then
            cmdParameterAdd("@terminalNo19", DbType.Int32, initTerminalNo, trnCommand)
        End If
        If initEmployeeID <> "" Then
            cmdParameterAdd("@initialOrderBy20", DbType.String, initEmployeeID, trnCommand)
        End If
        If initStoreID <> "" Then
            cmdParameterAdd("@storeID21", DbType.String, initStoreID, trnCommand)
        End If
        trnCommand.CommandText = trnStrBuild.ToString

        Dim previousConnectionState As ConnectionState = trnConnection.State
        Try
            If trnConnection.State = ConnectionState.Closed Then trnConnection.Open()
            qualifyParameterDBCommand(trnCommand)

            trnDbReader = trnCommand.ExecuteReader(CommandBehavior.Default)
            While trnDbReader.Read()
                returnTypeData = New returnData
                With returnTypeData
                    ' The outer GROUP BY gathers every NULL name1 into one group, so at most one
                    ' Self Input Item record is produced.
                    If Convert.IsDBNull(trnDbReader("name1")) Then
                        .vNameID = "Self Input Item"
                    Else
                        .vNameID = trnDbReader("name1").ToString
                    End If
                    If Convert.IsDBNull(trnDbReader("price")) Then
                        .vTotal = 0
                    Else
                        .vTotal = CDbl(trnDbReader("price"))
                    End If
                    ' CInt rounds a fractional quantity total to the nearest whole number, with
                    ' halves going to the even neighbour, so 2.5 becomes 2.
                    .vCount = CInt(posCommonApi.valDB(trnDbReader("quantity"), 0))
                End With
                returnResult.Add(returnTypeData)
            End While
            trnDbReader.Close()
            qualifyParameterDBCommand(trnCommand)

        Catch ex As Exception
            '---clear the list
            returnResult = New List(Of returnData)
            displayError(ex, errorType.sql, True, "", True)
        Finally
            If previousConnectionState = ConnectionState.Closed Then trnConnection.Close()
        End Try
        Return returnResult
    End Function
End Class

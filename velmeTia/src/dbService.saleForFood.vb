Imports System.Text
Imports System.Data.Common

Partial Public Class dbService
    ''' <summary>
    ''' Builds a sales summary for orders whose checkInTime falls between initStartTime and
    ''' initStopTime, running three queries one after another on a single connection and command.
    ''' The first query returns one row per menu family group, with dish and modifier prices summed.
    ''' The second gives one total for modifiers that carry the discount marker. The third sums
    ''' order-level amounts and turns them into seven labelled rows. Each optional filter is skipped
    ''' at its default, which is -1 for initTerminalNo and an empty string for the text filters.
    ''' </summary>
    Public Function saleForFood(ByVal initStartTime As Date,
                                    ByVal initStopTime As Date,
                                    Optional ByVal initTerminalNo As Integer = -1,
                                    Optional ByVal initEmployeeID As String = "",
                                    Optional ByVal initTableGroup As String = "",
                                    Optional ByVal initStoreID As String = "",
                                    Optional ByVal initShowMsg As Boolean = True,
                                    Optional ByVal initClause As String = "") As List(Of returnData)
        ' A new connection is made from DBfactory with trnConString on each call, so it starts
        ' closed and this method both opens and closes it.
        Dim dbFcon As DbConnection = DBfactory.CreateConnection()
        dbFcon.ConnectionString = trnConString
        Dim cmd As DbCommand = dbFcon.CreateCommand
        Dim dataReader As DbDataReader
        Dim strSql As New StringBuilder
        ' Rows are appended in query order. Callers therefore see the family groups first, then
        ' Discount, Tip, deliveryFee, Round Off, the misc charge, Tax and surcharge, in that
        ' order.
        Dim returnResult As New List(Of returnData)

        cmd.Connection = dbFcon
        cmd.CommandType = CommandType.Text
        ' The limit is 120 seconds per statement. It covers all three queries, because the same
        ' command object runs each of them.
        cmd.CommandTimeout = 120
        'Food
        strSql.Append("select sum(price)as price ,[familyGroup] from (")
        strSql.Append(" (SELECT sum(tranOrderDish.price) as Price ,[familyGroup]")
        strSql.Append(" FROM  [transactionPos].[dbo].[order] as fullOrder")
        ' Dishes are left-joined to the menu tables, so a dish with no matching menu dish or food
        ' type is still counted. Its familyGroup is NULL, and the reader later labels it "Self
        ' Input Item". The WHERE tests on tranOrderDish columns drop orders that found no dish,
        ' because comparisons with NULL are not true.
        strSql.Append(" left join [transactionPos].[dbo].[orderDish] as tranOrderDish on fullOrder.orderID = tranOrderDish.orderID ")
        strSql.Append(" left join [restaurantPos].[dbo].[menuDish] as menuDish on tranOrderDish.itemID = menuDish.dishID")
        strSql.Append(" left join [restaurantPos].[dbo].[menuFoodType] as foodType on foodType.foodTypeID = menuDish.foodTypeID")
        ' BETWEEN includes both ends, so an order checked in exactly at initStopTime is counted.
        strSql.Append(" where [checkInTime] BETWEEN ? AND ?")
        ' Each optional placeholder appended here needs a parameter added under the same condition
        ' and at the same position below. The ? marks are bound by order, not by name.
        If initTableGroup <> "" Then
            strSql.Append(" and [tableGroup] = ? ")
        End If
        strSql.Append(" and tranOrderDish.status <> ?")
        ' Dish lines whose orderDishID starts with "S-" are left out of the food totals.
        strSql.Append(" and tranOrderDish.orderDishID  not like ? ")
        ' Orders in the four listed statuses are counted. A Void order is counted only when its
        ' splitStatus equals one of the two split values bound further down.
        strSql.Append("  and ( orderStatus = ? or orderStatus = ? or orderStatus = ? or orderStatus = ? or (orderStatus = ? and splitStatus = ?) or (orderStatus = ? and splitStatus = ?) ) ")
        If initTerminalNo <> -1 Then
            strSql.Append(" and [terminalNo] = ?")
        End If
        If initEmployeeID <> "" Then
            strSql.Append(" and [initialOrderBy] = ?")
        End If
        If initStoreID <> "" Then
            strSql.Append(" and fullOrder.[storeID] = ?")
        End If
        ' initClause is inserted as raw SQL text with no parameters of its own. It is appended to
        ' every query in this method, so it may only name columns that exist in each of them. The
        ' last query reads the order table alone. A ? inside it would shift every later positional
        ' binding.
        If initClause <> "" Then
            strSql.Append(" and " & initClause)
        End If

        strSql.Append(" group by [familyGroup])")
        ' UNION ALL keeps both inner rows even when they are identical. With plain UNION, a family
        ' group whose dishes and modifiers each summed to 12 would lose one of the two rows and be
        ' reported as 12 instead of 24.
        strSql.Append(" union all")
        ' This branch takes familyGroup from the modifier's own menu entry through menuSubDish. A
        ' modifier can therefore be counted under a different group from its parent dish.
        strSql.Append("(SELECT sum(tranOrderSubDish.price) as Price ,[familyGroup]")
        strSql.Append(" From [transactionPos].[dbo].[order] as fullOrder")
        strSql.Append(" left join [transactionPos].[dbo].[orderDish] as tranOrderDish on tranOrderDish.orderID = fullOrder.OrderID")
        strSql.Append(" left join [transactionPos].[dbo].[orderSubDish] as tranOrderSubDish on tranOrderSubDish.orderDishID = tranOrderDish.OrderDishID")
        strSql.Append(" left join [restaurantPos].[dbo].[menuSubDish] as menuSubDish on  menuSubDish.subDishID =tranOrderSubDish.itemID")
        strSql.Append(" left join [restaurantPos].[dbo].[menuFoodType] as foodType on foodType.foodTypeID = menuSubDish.foodTypeID")
        strSql.Append(" where [checkInTime] BETWEEN ? AND ?")
        If initTableGroup <> "" Then
            strSql.Append(" and [tableGroup] = ? ")
        End If
        strSql.Append(" and tranOrderDish.status <> ? and tranOrderSubDish.status <> ?")
        ' Zero-priced modifiers are dropped. A group that holds only zero-priced modifiers
        ' produces no row from this branch.
        strSql.Append(" and tranOrderSubDish.price <> 0")
        strSql.Append(" and tranOrderDish.orderDishID  not like ? ")
        ' Modifiers whose itemID contains the <Disc>Disc</Disc> marker are kept out of the family
        ' totals. The second query sums them separately into the discount figure.
        strSql.Append(" and tranOrderSubDish.itemID  not like ? ")
        strSql.Append("  and ( orderStatus = ? or orderStatus = ? or orderStatus = ? or orderStatus = ? or (orderStatus = ? and splitStatus = ?) or (orderStatus = ? and splitStatus = ?) ) ")
        If initTerminalNo <> -1 Then
            strSql.Append(" and [terminalNo] = ?")
        End If
        If initEmployeeID <> "" Then
            strSql.Append(" and [initialOrderBy] = ?")
        End If
        If initStoreID <> "" Then
            strSql.Append(" and fullOrder.[storeID] = ?")
        End If
        If initClause <> "" Then
            strSql.Append(" and " & initClause)
        End If
        strSql.Append(" group by [familyGroup])")
        ' The derived table needs an alias, here x, before the outer GROUP BY can refer to its
        ' columns.
        strSql.Append(") as x group by x.[familyGroup]")

        ' Parameters are added in exactly the order the ? marks appear in the text above. Their
        ' names only need to differ from one another.
        cmdParameterAdd("@checkInTime", DbType.DateTime, initStartTime, cmd)
        cmdParameterAdd("@checkInTime1", DbType.DateTime, initStopTime, cmd)
        If initTableGroup <> "" Then
            cmdParameterAdd("@tableGroup", DbType.String, initTableGroup, cmd)
        End If
        cmdParameterAdd("@tranOrderDish.status", DbType.String, "Deleted", cmd)
        cmdParameterAdd("@tranOrderDish.orderDishID", DbType.String, "S-%", cmd)
        cmdParameterAdd("@orderStatus", DbType.String, "Append", cmd)
        cmdParameterAdd("@orderStatus2", DbType.String, "Sent", cmd)
        cmdParameterAdd("@orderStatus3", DbType.String, "Check", cmd)
        cmdParameterAdd("@orderStatus4", DbType.String, "Paid", cmd)
        cmdParameterAdd("@orderStatus5", DbType.String, "Void", cmd)
        ' The split values are passed as Int32 from the defineVariable.splitStatus members, the
        ' same type saveOrderDB uses when it writes splitStatus.
        cmdParameterAdd("@splitStatus", DbType.Int32, defineVariable.splitStatus.moneySplit, cmd)
        cmdParameterAdd("@orderStatus6", DbType.String, "Void", cmd)
        cmdParameterAdd("@splitStatus7", DbType.Int32, defineVariable.splitStatus.multiPay, cmd)
        If initTerminalNo <> -1 Then
            cmdParameterAdd("@terminalNo", DbType.Int32, initTerminalNo, cmd)
        End If
        If initEmployeeID <> "" Then
            cmdParameterAdd("@initialOrderBy", DbType.String, initEmployeeID, cmd)
        End If
        If initStoreID <> "" Then
            cmdParameterAdd("@storeID", DbType.String, initStoreID, cmd)
        End If

        ' The second branch repeats the whole filter set. Its parameters start again from the two
        ' check-in times and put the extra modifier status and marker values where its WHERE
        ' clause expects them.
        cmdParameterAdd("@checkInTime8", DbType.DateTime, initStartTime, cmd)
        cmdParameterAdd("@checkInTime9", DbType.DateTime, initStopTime, cmd)
        If initTableGroup <> "" Then
            cmdParameterAdd("@tableGroup10", DbType.String, initTableGroup, cmd)
        End If
        cmdParameterAdd("@tranOrderDish.status11", DbType.String, "Deleted", cmd)
        cmdParameterAdd("@tranOrderSubDish.status", DbType.String, "Deleted", cmd)
        cmdParameterAdd("@tranOrderDish.orderDishID12", DbType.String, "S-%", cmd)
        ' The % on both sides matches the marker anywhere in the itemID.
        cmdParameterAdd("@tranOrderSubDish.itemID", DbType.String, "%<Disc>Disc</Disc>%", cmd)
        cmdParameterAdd("@orderStatus13", DbType.String, "Append", cmd)
        cmdParameterAdd("@orderStatus14", DbType.String, "Sent", cmd)
        cmdParameterAdd("@orderStatus15", DbType.String, "Check", cmd)
        cmdParameterAdd("@orderStatus16", DbType.String, "Paid", cmd)
        cmdParameterAdd("@orderStatus17", DbType.String, "Void", cmd)
        cmdParameterAdd("@splitStatus18", DbType.Int32, defineVariable.splitStatus.moneySplit, cmd)
        cmdParameterAdd("@orderStatus19", DbType.String, "Void", cmd)
        cmdParameterAdd("@splitStatus20", DbType.Int32, defineVariable.splitStatus.multiPay, cmd)
        If initTerminalNo <> -1 Then
            cmdParameterAdd("@terminalNo21", DbType.Int32, initTerminalNo, cmd)
        End If
        If initEmployeeID <> "" Then
            cmdParameterAdd("@initialOrderBy22", DbType.String, initEmployeeID, cmd)
        End If
        If initStoreID <> "" Then
            cmdParameterAdd("@storeID23", DbType.String, initStoreID, cmd)
        End If
        cmd.CommandText = strSql.ToString()

        Dim rtnData As returnData
        ' The state is read before opening, so Finally closes the connection only when this method
        ' opened it.
        Dim dbConState As ConnectionState = dbFcon.State
        Try

            If dbFcon.State = ConnectionState.Closed Then dbFcon.Open()
            qualifyParameterDBCommand(cmd)
            dataReader = cmd.ExecuteReader(CommandBehavior.Default)
            Dim itemDisc As Double
            Do While dataReader.Read
                rtnData = New returnData
                With rtnData
                    If Convert.IsDBNull(dataReader("familyGroup")) = True Then
                        .vNameID = "Self Input Item"
                    Else
                        .vNameID = dataReader("familyGroup").ToString
                    End If

                    If Convert.IsDBNull(dataReader("price")) = True Then
                        .vTotal = 0
                    Else
                        .vTotal = CDbl(dataReader("price"))
                    End If
                End With
                returnResult.Add(rtnData)
            Loop
            ' The reader is closed before the command is reused. By default, an ADO.NET connection
            ' does not let another command execute while a reader on it is still open.
            dataReader.Close()

            qualifyParameterDBCommand(cmd)
            itemDisc = 0
            ' Clearing gives the discount query a fresh positional list, because its placeholder
            ' order differs from the first query's.
            cmd.Parameters.Clear()

            strSql = New StringBuilder
            ' This query joins no menu tables and has no grouping. It yields one total across
            ' every matching modifier that carries the discount marker.
            strSql.Append("SELECT sum(tranOrderSubDish.price) as itemDiscount From [transactionPos].[dbo].[order] as fullOrder")
            strSql.Append(" left join [transactionPos].[dbo].[orderDish] as tranOrderDish on tranOrderDish.orderID = fullOrder.OrderID")
            strSql.Append(" left join [transactionPos].[dbo].[orderSubDish] as tranOrderSubDish on tranOrderSubDish.orderDishID = tranOrderDish.OrderDishID")
            strSql.Append(" where [checkInTime] BETWEEN ? AND ?")
            ' The marker pattern is written into the SQL text rather than bound, so it adds no ?
            ' to the positional count.
            strSql.Append(" and tranOrderSubDish.itemID like '%<Disc>Disc</Disc>%' ")
            strSql.Append(" and tranOrderDish.status <> ?")
            strSql.Append(" and tranOrderSubDish.price <> 0")
            strSql.Append(" and tranOrderSubDish.status <> ?")
            strSql.Append("  and ( orderStatus = ? or orderStatus = ? or orderStatus = ? or orderStatus = ? or (orderStatus = ? and splitStatus = ?) or (orderStatus = ? and splitStatus = ?) ) ")

            ' Here tableGroup comes last among the optional filters, unlike the first query, and
            ' the parameters below follow that same order.
            If initTerminalNo <> -1 Then
                strSql.Append(" and [terminalNo] = ?")
            End If
            If initEmployeeID <> "" Then
                strSql.Append(" and [initialOrderBy] = ?")
            End If
            If initStoreID <> "" Then
                strSql.Append(" and [storeID] = ?")
            End If
            If initTableGroup <> "" Then
                strSql.Append(" and [tableGroup] = ? ")
            End If
            If initClause <> "" Then
                strSql.Append(" and " & initClause)
            End If
            cmd.CommandText = strSql.ToString()

            cmdParameterAdd("@checkInTime24", DbType.DateTime, initStartTime, cmd)
            cmdParameterAdd("@checkInTime25", DbType.DateTime, initStopTime, cmd)
            cmdParameterAdd("@tranOrderDish.status26", DbType.String, "Deleted", cmd)
            cmdParameterAdd("@tranOrderSubDish.status27", DbType.String, "Deleted", cmd)
            cmdParameterAdd("@orderStatus28", DbType.String, "Append", cmd)
            cmdParameterAdd("@orderStatus29", DbType.String, "Sent", cmd)
            cmdParameterAdd("@orderStatus30", DbType.String, "Check", cmd)
            cmdParameterAdd("@orderStatus31", DbType.String, "Paid", cmd)
            cmdParameterAdd("@orderStatus32", DbType.String, "Void", cmd)
            cmdParameterAdd("@splitStatus33", DbType.Int32, defineVariable.splitStatus.moneySplit, cmd)
            cmdParameterAdd("@orderStatus34", DbType.String, "Void", cmd)
            cmdParameterAdd("@splitStatus35", DbType.Int32, defineVariable.splitStatus.multiPay, cmd)
            If initTerminalNo <> -1 Then
                cmdParameterAdd("@terminalNo36", DbType.Int32, initTerminalNo, cmd)
            End If
            If initEmployeeID <> "" Then
                cmdParameterAdd("@initialOrderBy37", DbType.String, initEmployeeID, cmd)
            End If
            If initStoreID <> "" Then
                cmdParameterAdd("@storeID38", DbType.String, initStoreID, cmd)
            End If
            If initTableGroup <> "" Then
                cmdParameterAdd("@tableGroup39", DbType.String, initTableGroup, cmd)
            End If
            cmd.CommandText = strSql.ToString()
            qualifyParameterDBCommand(cmd)
            dataReader = cmd.ExecuteReader(CommandBehavior.Default)
            ' An aggregate without GROUP BY returns exactly one row, so this loop runs once. The
            ' sum is NULL when no modifier matches, and itemDisc then stays 0.
            Do While dataReader.Read
                If Convert.IsDBNull(dataReader("itemDiscount")) = True Then
                    itemDisc = 0
                Else
                    itemDisc = CDbl(dataReader("itemDiscount"))
                End If
            Loop
            dataReader.Close()

            cmd.Parameters.Clear()
            strSql = New StringBuilder
            ' The three discount columns are summed separately and then added together, so if any
            ' one of them sums to NULL the whole discount value is NULL. That happens, for
            ' example, when no order matches. surcharge is wrapped in isnull for each row, so a
            ' NULL surcharge counts as 0.
            strSql.Append("SELECT sum([tax]) as tax ,(sum(discount)+ sum([coupon]) + sum([vipDiscount])) as discount,sum(tip) as tip, sum(deliveryFee) as deliveryFee,sum(RoundOffMoney) as roundOffMoney,sum(miscCharge) as miscCharge,sum(isnull(surcharge,0)) as surcharge ")
            strSql.Append(" FROM [transactionPos].[dbo].[order] as fullOrder")
            strSql.Append(" where [checkInTime] BETWEEN ? AND ?")
            ' Only Void orders are excluded, which lets in a wider set than the status list used
            ' by the food queries. Split status plays no part here.
            strSql.Append(" and [orderStatus] <> ? ")
            If initTerminalNo <> -1 Then
                strSql.Append(" and [terminalNo] = ?")
            End If
            If initEmployeeID <> "" Then
                strSql.Append(" and [initialOrderBy] = ?")
            End If
            If initStoreID <> "" Then
                strSql.Append(" and [storeID] = ?")
            End If
            If initTableGroup <> "" Then
                strSql.Append(" and [tableGroup] = ? ")
            End If
            If initClause <> "" Then
                strSql.Append(" and " & initClause)
            End If
            cmd.CommandText = strSql.ToString()

            cmdParameterAdd("@checkInTime40", DbType.DateTime, initStartTime, cmd)
            cmdParameterAdd("@checkInTime41", DbType.DateTime, initStopTime, cmd)
            cmdParameterAdd("@orderStatus42", DbType.String, "Void", cmd)
            If initTerminalNo <> -1 Then
                cmdParameterAdd("@terminalNo43", DbType.Int32, initTerminalNo, cmd)
            End If
            If initEmployeeID <> "" Then
                cmdParameterAdd("@initialOrderBy44", DbType.String, initEmployeeID, cmd)
            End If
            If initStoreID <> "" Then
                cmdParameterAdd("@storeID45", DbType.String, initStoreID, cmd)
            End If
            If initTableGroup <> "" Then
                cmdParameterAdd("@tableGroup46", DbType.String, initTableGroup, cmd)
            End If

            cmd.CommandText = strSql.ToString()
            qualifyParameterDBCommand(cmd)

            dataReader = cmd.ExecuteReader(CommandBehavior.Default)
            Do While dataReader.Read
                rtnData = New returnData
                With rtnData
                    ' A NULL discount still produces a Discount row, which then holds only the
                    ' item discount total.
                    If Convert.IsDBNull(dataReader("discount")) = True Then
                        .vNameID = "Discount(less)"
                        .vTotal = 0 + itemDisc
                    Else
                        .vNameID = "Discount(Less)"
                        ' The order-level discount is negated, and the item discount total is
                        ' added as it stands. For example, discount 10, coupon 5 and vipDiscount 2
                        ' sum to 17, which gives -17 plus itemDisc.
                        .vTotal = (posCommonApi.valDB(dataReader("discount"), 0) * -1) + itemDisc

                    End If
                End With
                returnResult.Add(rtnData)

                rtnData = New returnData
                With rtnData
                    ' Each remaining amount becomes its own row, set to 0 when its sum is NULL.
                    ' All seven labels therefore appear even for an empty date range.
                    If Convert.IsDBNull(dataReader("tip")) = True Then
                        .vNameID = "Tip"
                        .vTotal = 0
                    Else
                        .vNameID = "Tip"
                        .vTotal = CDbl(dataReader("tip"))
                    End If
                End With
                returnResult.Add(rtnData)

                rtnData = New returnData
                With rtnData
                    If Convert.IsDBNull(dataReader("deliveryFee")) = True Then
                        .vNameID = "deliveryFee"
                        .vTotal = 0
                    Else
                        .vNameID = "deliveryFee"
                        .vTotal = CDbl(dataReader("deliveryFee"))
                    End If
                End With
                returnResult.Add(rtnData)

                rtnData = New returnData
                With rtnData
                    If Convert.IsDBNull(dataReader("roundOffMoney")) = True Then
                        .vNameID = "Round Off"
                        .vTotal = 0
                    Else
                        .vNameID = "Round Off"
                        .vTotal = CDbl(dataReader("roundOffMoney"))
                    End If
                End With
                returnResult.Add(rtnData)

                rtnData = New returnData
                With rtnData
                    If Convert.IsDBNull(dataReader("miscCharge")) = True Then
                        ' On both branches the label comes from
                        ' takeOrderFunction.getMiscChargeName(0). It is the only summary label not
                        ' written into this method.
                        .vNameID = takeOrderFunction.getMiscChargeName(0)
                        .vTotal = 0
                    Else
                        .vNameID = takeOrderFunction.getMiscChargeName(0)
                        .vTotal = CDbl(dataReader("miscCharge"))
                    End If
                End With
                returnResult.Add(rtnData)

                rtnData = New returnData
                With rtnData
                    If Convert.IsDBNull(dataReader("tax")) = True Then
                        .vNameID = "Tax"
                        .vTotal = 0
                    Else
                        .vNameID = "Tax"
                        .vTotal = CDbl(dataReader("tax"))
                    End If
                End With
                returnResult.Add(rtnData)

                rtnData = New returnData
                With rtnData
                    If Convert.IsDBNull(dataReader("surcharge")) = True Then
                        .vNameID = "surcharge"
                        .vTotal = 0
                    Else
                        .vNameID = "surcharge"
                        .vTotal = CDbl(dataReader("surcharge"))
                    End If
                End With
                returnResult.Add(rtnData)
            Loop
            dataReader.Close()

        Catch ex As Exception
            ' Any failure throws away the rows gathered so far. The caller gets either the
            ' complete list or an empty one.
            returnResult = New List(Of returnData)
            displayError(ex, defineVariable.errorType.sql, initShowMsg, "", initShowMsg)
        Finally
            If dbConState = ConnectionState.Closed Then
                dbFcon.Close()
            End If
        End Try

        Return returnResult
    End Function

End Class

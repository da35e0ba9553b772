' Reports sales per dish for a time window, split into twelve size buckets, and returns one
' returnData for each dish that sold in at least one bucket. getDishSaleDetail builds a single SQL
' statement: a grouped list of every dish is left-joined to twelve subqueries, one for each size
' value from 0 to 11. Each subquery sums the quantity and price of the order lines that qualify.
' The optional family group, food type and food type list filters are added to every subquery, and
' the matching parameter values are then added twelve times in the same order. The reader loop
' turns each row into two parallel twelve-item lists, and a bucket with no sales is read as zero.
Imports System.Text
Imports Newtonsoft.Json
Partial Public Class dbService
    ''' <summary>
    ''' Both times bound the check-in window and are inclusive, because the SQL uses BETWEEN. Every
    ''' filter argument that is empty or Nothing is left out of the SQL. If initFoodTypeID and
    ''' initListFoodTypeID are both given, they are joined with AND, so a line must match the single
    ''' ID and also one of the list IDs. The result is sorted by name1, and a dish appears only if
    ''' at least one bucket has a sale. When an error occurs, the method returns an empty list.
    ''' </summary>
    Public Function getDishSaleDetail(ByVal initStartTime As Date, ByVal initStopTime As Date,
                                      Optional ByVal initFoodTypeID As String = "", Optional ByVal initFamilyGroup As String = "", Optional ByVal initListFoodTypeID As List(Of String) = Nothing) As List(Of returnData)
        ' The connection string comes from trnConString, but the statement names its databases in
        ' full (restaurantPos and transactionPos). This lets one connection read the menu tables
        ' and the transaction tables together.
        Dim conn As System.Data.Common.DbConnection = DBfactory.CreateConnection
        Dim sqlStr As New StringBuilder
        conn.ConnectionString = trnConString
        Dim com As System.Data.Common.DbCommand = conn.CreateCommand
        ' The result list. In the Catch block it is replaced with a new empty list, so a failure
        ' partway through returns no rows instead of a partial report.
        Dim vReturnData As New List(Of returnData)
        Dim dataReader As System.Data.Common.DbDataReader
        ' Set to 1 for the current row when any of the twelve quantity columns is not NULL, then
        ' reset to 0 after the row. It decides whether the dish is added to the result.
        Dim vQty As Integer = 0

        ' A new instance is made for each row inside the reader loop, so objects already added to
        ' vReturnData are never changed later.
        Dim vData As New returnData
        ' Builds the OR chain for the food type list, with one "?" marker for each list entry.
        ' vSlqStrFoodTypeID8 holds the padded copy that is inserted into each subquery.
        Dim vFoodTypeID_8data As String = ""
        Dim vSlqStrFoodTypeID8 As String = ""
        ' A Nothing list becomes an empty list. The two For Each loops can then run without a null
        ' check, and an empty list adds neither SQL nor parameters.
        If initListFoodTypeID Is Nothing Then
            initListFoodTypeID = New List(Of String)
        End If
        ' For a list {"A","B"} the first pass sets " menuDish.foodTypeID = ? " and the second adds
        ' " or menuDish.foodTypeID = ? ". The result is two markers, and later one parameter is
        ' added for each entry in the same list order.
        For Each FoodTypeID In initListFoodTypeID
            If vFoodTypeID_8data = "" Then
                vFoodTypeID_8data = " menuDish.foodTypeID = ? "
            Else
                vFoodTypeID_8data = vFoodTypeID_8data & " or menuDish.foodTypeID = ? "
            End If
        Next
        ' The chain is padded and stored only when the list had entries. An empty
        ' vSlqStrFoodTypeID8 is the signal that all later "If vSlqStrFoodTypeID8 <> """ checks use
        ' to skip both the SQL clause and its parameters.
        If vFoodTypeID_8data <> "" Then
            vSlqStrFoodTypeID8 = " " & vFoodTypeID_8data & " "
        End If
        com.Connection = conn
        com.CommandType = CommandType.Text
        ' Set to 180 seconds. The statement scans the order tables thirteen times, once for the
        ' base list and once for each of the twelve buckets.
        com.CommandTimeout = 180
        ' The final select takes only dishID and the two names from the base list. For each bucket
        ' it takes qty and price under its own alias. The reader loop looks these aliases up by
        ' name.
        sqlStr.Append("select  menuDish.dishID, menuDish.name1,menuDish.name2, dishSmall.qty as smallQty,dishSmall.price as smallPrice,dishMedium.qty as mediumQty,dishMedium.price as mediumPrice ")
        sqlStr.Append(" ,dishLarge.qty as largeQty ,dishLarge.price as largePrice,dishLunch.qty as lunchQty,dishLunch.price as lunchPrice ")
        sqlStr.Append(" ,dishCombo.qty as comboQty,dishCombo.price as comboPrice,dishNormal.qty as normalQty,dishNormal.price as normalPrice ")
        sqlStr.Append(" ,dishRoll.qty as rollQty ,dishRoll.price as rollPrice,dishHandRoll.qty as handRollQty,dishHandRoll.price as handRollPrice ")
        sqlStr.Append(" ,dishSushi.qty as sushiQty,dishSushi.price as sushiPrice,dishSashimi.qty as sashimiQty,dishSashimi.price as sashimiPrice ")
        sqlStr.Append(" ,dishChef.qty as chefQty ,dishChef.price as chefPrice,dishCustomized.qty as customizedQty,dishCustomized.price as customizedPrice ")
        sqlStr.Append(" from(")
        ' The base derived table has no WHERE clause and is grouped by dish, so every menu dish
        ' appears exactly once. Its own qty and price are not selected. It acts only as the left
        ' side that the twelve buckets join to, and it reuses the alias menuDish for the outer
        ' query.
        sqlStr.Append("(SELECT  menuDish.dishID,menuDish.name1,menuDish.name2,sum(quantity) as qty,sum(tranOrderDish.price) as price")
        sqlStr.Append(" From [restaurantPos].[dbo].[menuDish] as menuDish left join [transactionPos].[dbo].[orderDish] as tranOrderDish")
        sqlStr.Append(" on tranOrderDish.itemID = menuDish.dishID left join [transactionPos].[dbo].[order] as fullOrder on fullOrder.orderID = tranOrderDish.orderID")
        sqlStr.Append(" group by menuDish.DishID,menuDish.name1,menuDish.name2) as menuDish")
        sqlStr.Append(" left join")
        sqlStr.Append("(SELECT  menuDish.dishID,menuDish.name1,menuDish.name2,sum(quantity) as qty,sum(tranOrderDish.price) as price")
        sqlStr.Append(" From [restaurantPos].[dbo].[menuDish] as menuDish left join [transactionPos].[dbo].[orderDish] as tranOrderDish")
        sqlStr.Append(" on tranOrderDish.itemID = menuDish.dishID left join [transactionPos].[dbo].[order] as fullOrder on fullOrder.orderID = tranOrderDish.orderID")
        ' The menuFoodType join is added only when a family group is requested, because only the
        ' familyGroup condition added further down uses it.
        If initFamilyGroup <> "" Then '(2020/01/10 add)
            sqlStr.Append(" left join [restaurantPos].[dbo].[menuFoodType] as menuFT ")
            sqlStr.Append("on menuFT.foodTypeID =  menuDish.foodTypeID ")
        End If
        ' Each subquery keeps only lines of one size value. Here the value is 0, and it feeds the
        ' small columns. The following blocks use 1 to 11, in the same order as the columns in the
        ' select list.
        sqlStr.Append(" where size = 0")  'new
        ' Three markers: window start, window end, and the status to exclude. Because these
        ' conditions test columns of the joined order tables, dishes without a qualifying order
        ' line have no row in the subquery, and their bucket columns come back NULL.
        sqlStr.Append(" and [checkInTime] BETWEEN ? AND ? and tranOrderDish.status <> ? ")  'new
        ' Seven order-status markers and two split-status markers, in this order: four plain
        ' statuses, then two pairs of status and split status. The parameter loop supplies exactly
        ' this sequence, so the two must change together.
        sqlStr.Append("  and ( orderStatus = ? or orderStatus = ? or orderStatus = ? or orderStatus = ? or (orderStatus = ? and splitStatus = ?) or (orderStatus = ? and splitStatus = ?) ) ")
        ' The optional markers come in a fixed order: family group, then single food type, then
        ' the food type list. The parameter loop adds their values in this same order.
        If initFamilyGroup <> "" Then
            sqlStr.Append(" and menuFT.familyGroup = ? ")
        End If
        ' Narrows the bucket to one food type. Its marker comes after the family group marker and
        ' before the list markers.
        If initFoodTypeID <> "" Then 'get total
            sqlStr.Append(" and menuDish.foodTypeID = ? ")
        End If
        ' The OR chain is wrapped in parentheses so that it does not bind with the ANDed
        ' conditions before it.
        If vSlqStrFoodTypeID8 <> "" Then 'get total
            sqlStr.Append(" and (" & vSlqStrFoodTypeID8 & ")")
        End If
        ' Each bucket is grouped by dish and joined back to the base list on dishID. The alias
        ' (dishSmall here) is the prefix used in the outer select list.
        sqlStr.Append(" group by menuDish.DishID,menuDish.name1,menuDish.name2) as dishSmall")
        sqlStr.Append(" on  menuDish.dishID = dishSmall.dishID ")
        sqlStr.Append(" left join")
        sqlStr.Append(" (SELECT  menuDish.dishID,menuDish.name1,menuDish.name2,sum(quantity) as qty,sum(tranOrderDish.price) as price ")
        sqlStr.Append(" From [restaurantPos].[dbo].[menuDish] as menuDish left join [transactionPos].[dbo].[orderDish] as tranOrderDish ")
        sqlStr.Append(" on tranOrderDish.itemID = menuDish.dishID left join [transactionPos].[dbo].[order] as fullOrder on fullOrder.orderID = tranOrderDish.orderID ")
        If initFamilyGroup <> "" Then '(2020/01/10 add)
            sqlStr.Append(" left join [restaurantPos].[dbo].[menuFoodType] as menuFT ")
            sqlStr.Append("on menuFT.foodTypeID =  menuDish.foodTypeID ")
        End If
        ' Same shape as the size 0 block, with size 1 feeding the medium columns. Each of the
        ' twelve blocks needs the same marker sequence, because the parameter loop repeats one
        ' fixed set of values for each block.
        sqlStr.Append(" where size = 1")  'new
        sqlStr.Append(" and [checkInTime] BETWEEN ? AND ? and tranOrderDish.status <> ? ")  'new
        sqlStr.Append("  and ( orderStatus = ? or orderStatus = ? or orderStatus = ? or orderStatus = ? or (orderStatus = ? and splitStatus = ?) or (orderStatus = ? and splitStatus = ?) ) ")
        If initFamilyGroup <> "" Then
            sqlStr.Append(" and menuFT.familyGroup = ? ")
        End If
        If initFoodTypeID <> "" Then 'get total
            sqlStr.Append(" and menuDish.foodTypeID = ? ")
        End If
        If vSlqStrFoodTypeID8 <> "" Then 'get total
            sqlStr.Append(" and (" & vSlqStrFoodTypeID8 & ")")
        End If
        sqlStr.Append(" group by menuDish.DishID,menuDish.name1,menuDish.name2) as dishMedium ")
        sqlStr.Append(" on   menuDish.dishID = dishMedium.dishID ")
        sqlStr.Append(" left join")
        sqlStr.Append(" (SELECT  menuDish.dishID,menuDish.name1,menuDish.name2,sum(quantity) as qty,sum(tranOrderDish.price) as price ")
        sqlStr.Append(" From [restaurantPos].[dbo].[menuDish] as menuDish left join [transactionPos].[dbo].[orderDish] as tranOrderDish ")
        sqlStr.Append(" on tranOrderDish.itemID = menuDish.dishID left join [transactionPos].[dbo].[order] as fullOrder on fullOrder.orderID = tranOrderDish.orderID ")
        If initFamilyGroup <> "" Then '(2020/01/10 add)
            sqlStr.Append(" left join [restaurantPos].[dbo].[menuFoodType] as menuFT ")
            sqlStr.Append("on menuFT.foodTypeID =  menuDish.foodTypeID ")
        End If
        ' Size 2 is the large bucket. Changing a filter here without making the same change in the
        ' other eleven blocks would shift the positions of every later parameter.
        sqlStr.Append(" where size = 2")  'new
        sqlStr.Append(" and [checkInTime] BETWEEN ? AND ? and tranOrderDish.status <> ? ")  'new
        sqlStr.Append("  and ( orderStatus = ? or orderStatus = ? or orderStatus = ? or orderStatus = ? or (orderStatus = ? and splitStatus = ?) or (orderStatus = ? and splitStatus = ?) ) ")
        If initFamilyGroup <> "" Then
            sqlStr.Append(" and menuFT.familyGroup = ? ")
        End If
        If initFoodTypeID <> "" Then 'get total
            sqlStr.Append(" and menuDish.foodTypeID = ? ")
        End If
        If vSlqStrFoodTypeID8 <> "" Then 'get total
            sqlStr.Append(" and (" & vSlqStrFoodTypeID8 & ")")
        End If
        sqlStr.Append(" group by menuDish.DishID,menuDish.name1,menuDish.name2) as dishLarge ")
        sqlStr.Append(" on   menuDish.dishID = dishLarge.dishID ")
        sqlStr.Append(" left join")
        sqlStr.Append(" (SELECT  menuDish.dishID,menuDish.name1,menuDish.name2,sum(quantity) as qty,sum(tranOrderDish.price) as price ")
        sqlStr.Append(" From [restaurantPos].[dbo].[menuDish] as menuDish left join [transactionPos].[dbo].[orderDish] as tranOrderDish ")
        sqlStr.Append(" on tranOrderDish.itemID = menuDish.dishID left join [transactionPos].[dbo].[order] as fullOrder on fullOrder.orderID = tranOrderDish.orderID ")
        If initFamilyGroup <> "" Then '(2020/01/10 add)
            sqlStr.Append(" left join [restaurantPos].[dbo].[menuFoodType] as menuFT ")
            sqlStr.Append("on menuFT.foodTypeID =  menuDish.foodTypeID ")
        End If
        ' Size 3 fills the lunch columns. The optional filters are applied to each bucket
        ' separately, so a dish outside the filters still shows in the base list but has NULL in
        ' every bucket.
        sqlStr.Append(" where size = 3")  'new
        sqlStr.Append(" and [checkInTime] BETWEEN ? AND ? and tranOrderDish.status <> ? ")  'new
        sqlStr.Append("  and ( orderStatus = ? or orderStatus = ? or orderStatus = ? or orderStatus = ? or (orderStatus = ? and splitStatus = ?) or (orderStatus = ? and splitStatus = ?) ) ")
        If initFamilyGroup <> "" Then
            sqlStr.Append(" and menuFT.familyGroup = ? ")
        End If
        If initFoodTypeID <> "" Then 'get total
            sqlStr.Append(" and menuDish.foodTypeID = ? ")
        End If
        If vSlqStrFoodTypeID8 <> "" Then 'get total
            sqlStr.Append(" and (" & vSlqStrFoodTypeID8 & ")")
        End If
        sqlStr.Append(" group by menuDish.DishID,menuDish.name1,menuDish.name2) as dishLunch ")
        sqlStr.Append(" on   menuDish.dishID = dishLunch.dishID ")
        sqlStr.Append(" left join")
        sqlStr.Append(" (SELECT  menuDish.dishID,menuDish.name1,menuDish.name2,sum(quantity) as qty,sum(tranOrderDish.price) as price ")
        sqlStr.Append(" From [restaurantPos].[dbo].[menuDish] as menuDish left join [transactionPos].[dbo].[orderDish] as tranOrderDish ")
        sqlStr.Append(" on tranOrderDish.itemID = menuDish.dishID left join [transactionPos].[dbo].[order] as fullOrder on fullOrder.orderID = tranOrderDish.orderID ")
        If initFamilyGroup <> "" Then '(2020/01/10 add)
            sqlStr.Append(" left join [restaurantPos].[dbo].[menuFoodType] as menuFT ")
            sqlStr.Append("on menuFT.foodTypeID =  menuDish.foodTypeID ")
        End If
        sqlStr.Append(" where size = 4")  'new
        sqlStr.Append(" and [checkInTime] BETWEEN ? AND ? and tranOrderDish.status <> ? ")  'new
        sqlStr.Append("  and ( orderStatus = ? or orderStatus = ? or orderStatus = ? or orderStatus = ? or (orderStatus = ? and splitStatus = ?) or (orderStatus = ? and splitStatus = ?) ) ")
        If initFamilyGroup <> "" Then
            sqlStr.Append(" and menuFT.familyGroup = ? ")
        End If
        If initFoodTypeID <> "" Then 'get total
            sqlStr.Append(" and menuDish.foodTypeID = ? ")
        End If
        If vSlqStrFoodTypeID8 <> "" Then 'get total
            sqlStr.Append(" and (" & vSlqStrFoodTypeID8 & ")")
        End If
        sqlStr.Append(" group by menuDish.DishID,menuDish.name1,menuDish.name2) as dishCombo ")
        sqlStr.Append(" on   menuDish.dishID = dishCombo.dishID ")
        sqlStr.Append(" left join")
        sqlStr.Append(" (SELECT  menuDish.dishID,menuDish.name1,menuDish.name2,sum(quantity) as qty,sum(tranOrderDish.price) as price ")
        sqlStr.Append(" From [restaurantPos].[dbo].[menuDish] as menuDish left join [transactionPos].[dbo].[orderDish] as tranOrderDish ")
        sqlStr.Append(" on tranOrderDish.itemID = menuDish.dishID left join [transactionPos].[dbo].[order] as fullOrder on fullOrder.orderID = tranOrderDish.orderID ")
        If initFamilyGroup <> "" Then '(2020/01/10 add)
            sqlStr.Append(" left join [restaurantPos].[dbo].[menuFoodType] as menuFT ")
            sqlStr.Append("on menuFT.foodTypeID =  menuDish.foodTypeID ")
        End If
        sqlStr.Append(" where size = 5")  'new
        sqlStr.Append(" and [checkInTime] BETWEEN ? AND ? and tranOrderDish.status <> ? ")  'new
        sqlStr.Append("  and ( orderStatus = ? or orderStatus = ? or orderStatus = ? or orderStatus = ? or (orderStatus = ? and splitStatus = ?) or (orderStatus = ? and splitStatus = ?) ) ")
        If initFamilyGroup <> "" Then
            sqlStr.Append(" and menuFT.familyGroup = ? ")
        End If
        If initFoodTypeID <> "" Then 'get total
            sqlStr.Append(" and menuDish.foodTypeID = ? ")
        End If
        If vSlqStrFoodTypeID8 <> "" Then 'get total
            sqlStr.Append(" and (" & vSlqStrFoodTypeID8 & ")")
        End If
        sqlStr.Append(" group by menuDish.DishID,menuDish.name1,menuDish.name2) as dishNormal ")
        sqlStr.Append(" on   menuDish.dishID= dishNormal.dishID ")
        sqlStr.Append(" left join")
        sqlStr.Append(" (SELECT  menuDish.dishID,menuDish.name1,menuDish.name2,sum(quantity) as qty,sum(tranOrderDish.price) as price ")
        sqlStr.Append(" From [restaurantPos].[dbo].[menuDish] as menuDish left join [transactionPos].[dbo].[orderDish] as tranOrderDish ")
        sqlStr.Append(" on tranOrderDish.itemID = menuDish.dishID left join [transactionPos].[dbo].[order] as fullOrder on fullOrder.orderID = tranOrderDish.orderID ")
        If initFamilyGroup <> "" Then '(2020/01/10 add)
            sqlStr.Append(" left join [restaurantPos].[dbo].[menuFoodType] as menuFT ")
            sqlStr.Append("on menuFT.foodTypeID =  menuDish.foodTypeID ")
        End If
        ' Size 6 is the roll bucket, and the blocks continue in column order through size 11.
        sqlStr.Append(" where size = 6")  'new
        sqlStr.Append(" and [checkInTime] BETWEEN ? AND ? and tranOrderDish.status <> ? ")  'new
        sqlStr.Append("  and ( orderStatus = ? or orderStatus = ? or orderStatus = ? or orderStatus = ? or (orderStatus = ? and splitStatus = ?) or (orderStatus = ? and splitStatus = ?) ) ")
        If initFamilyGroup <> "" Then
            sqlStr.Append(" and menuFT.familyGroup = ? ")
        End If
        If initFoodTypeID <> "" Then 'get total
            sqlStr.Append(" and menuDish.foodTypeID = ? ")
        End If
        If vSlqStrFoodTypeID8 <> "" Then 'get total
            sqlStr.Append(" and (" & vSlqStrFoodTypeID8 & ")")
        End If
        sqlStr.Append(" group by menuDish.DishID,menuDish.name1,menuDish.name2) as dishRoll ")
        sqlStr.Append(" on   menuDish.dishID= dishRoll.dishID ")
        sqlStr.Append(" left join")
        sqlStr.Append(" (SELECT  menuDish.dishID,menuDish.name1,menuDish.name2,sum(quantity) as qty,sum(tranOrderDish.price) as price ")
        sqlStr.Append(" From [restaurantPos].[dbo].[menuDish] as menuDish left join [transactionPos].[dbo].[orderDish] as tranOrderDish ")
        sqlStr.Append(" on tranOrderDish.itemID = menuDish.dishID left join [transactionPos].[dbo].[order] as fullOrder on fullOrder.orderID = tranOrderDish.orderID ")
        If initFamilyGroup <> "" Then '(2020/01/10 add)
            sqlStr.Append(" left join [restaurantPos].[dbo].[menuFoodType] as menuFT ")
            sqlStr.Append("on menuFT.foodTypeID =  menuDish.foodTypeID ")
        End If
        sqlStr.Append(" where size = 7")  'new
        sqlStr.Append(" and [checkInTime] BETWEEN ? AND ? and tranOrderDish.status <> ? ")  'new
        sqlStr.Append("  and ( orderStatus = ? or orderStatus = ? or orderStatus = ? or orderStatus = ? or (orderStatus = ? and splitStatus = ?) or (orderStatus = ? and splitStatus = ?) ) ")
        If initFamilyGroup <> "" Then
            sqlStr.Append(" and menuFT.familyGroup = ? ")
        End If
        If initFoodTypeID <> "" Then 'get total
            sqlStr.Append(" and menuDish.foodTypeID = ? ")
        End If
        If vSlqStrFoodTypeID8 <> "" Then 'get total
            sqlStr.Append(" and (" & vSlqStrFoodTypeID8 & ")")
        End If
        sqlStr.Append(" group by menuDish.DishID,menuDish.name1,menuDish.name2) as dishHandRoll ")
        sqlStr.Append(" on   menuDish.dishID = dishHandRoll.dishID ")
        sqlStr.Append(" left join")
        sqlStr.Append(" (SELECT  menuDish.dishID,menuDish.name1,menuDish.name2,sum(quantity) as qty,sum(tranOrderDish.price) as price ")
        sqlStr.Append(" From [restaurantPos].[dbo].[menuDish] as menuDish left join [transactionPos].[dbo].[orderDish] as tranOrderDish ")
        sqlStr.Append(" on tranOrderDish.itemID = menuDish.dishID left join [transactionPos].[dbo].[order] as fullOrder on fullOrder.orderID = tranOrderDish.orderID ")
        If initFamilyGroup <> "" Then '(2020/01/10 add)
            sqlStr.Append(" left join [restaurantPos].[dbo].[menuFoodType] as menuFT ")
            sqlStr.Append("on menuFT.foodTypeID =  menuDish.foodTypeID ")
        End If
        sqlStr.Append(" where size = 8")  'new
        sqlStr.Append(" and [checkInTime] BETWEEN ? AND ? and tranOrderDish.status <> ? ")  'new
        sqlStr.Append("  and ( orderStatus = ? or orderStatus = ? or orderStatus = ? or orderStatus = ? or (orderStatus = ? and splitStatus = ?) or (orderStatus = ? and splitStatus = ?) ) ")
        If initFamilyGroup <> "" Then
            sqlStr.Append(" and menuFT.familyGroup = ? ")
        End If
        If initFoodTypeID <> "" Then 'get total
            sqlStr.Append(" and menuDish.foodTypeID = ? ")
        End If
        If vSlqStrFoodTypeID8 <> "" Then 'get total
            sqlStr.Append(" and (" & vSlqStrFoodTypeID8 & ")")
        End If
        sqlStr.Append(" group by menuDish.DishID,menuDish.name1,menuDish.name2) as dishSushi ")
        sqlStr.Append(" on   menuDish.dishID = dishSushi.dishID ")
        sqlStr.Append(" left join")
        sqlStr.Append(" (SELECT  menuDish.dishID,menuDish.name1,menuDish.name2,sum(quantity) as qty,sum(tranOrderDish.price) as price ")
        sqlStr.Append(" From [restaurantPos].[dbo].[menuDish] as menuDish left join [transactionPos].[dbo].[orderDish] as tranOrderDish ")
        sqlStr.Append(" on tranOrderDish.itemID = menuDish.dishID left join [transactionPos].[dbo].[order] as fullOrder on fullOrder.orderID = tranOrderDish.orderID ")
        If initFamilyGroup <> "" Then '(2020/01/10 add)
            sqlStr.Append(" left join [restaurantPos].[dbo].[menuFoodType] as menuFT ")
            sqlStr.Append("on menuFT.foodTypeID =  menuDish.foodTypeID ")
        End If
        sqlStr.Append(" where size = 9")  'new
        sqlStr.Append(" and [checkInTime] BETWEEN ? AND ? and tranOrderDish.status <> ? ")  'new
        sqlStr.Append("  and ( orderStatus = ? or orderStatus = ? or orderStatus = ? or orderStatus = ? or (orderStatus = ? and splitStatus = ?) or (orderStatus = ? and splitStatus = ?) ) ")
        If initFamilyGroup <> "" Then
            sqlStr.Append(" and menuFT.familyGroup = ? ")
        End If
        If initFoodTypeID <> "" Then 'get total
            sqlStr.Append(" and menuDish.foodTypeID = ? ")
        End If
        If vSlqStrFoodTypeID8 <> "" Then 'get total
            sqlStr.Append(" and (" & vSlqStrFoodTypeID8 & ")")
        End If
        sqlStr.Append(" group by menuDish.DishID,menuDish.name1,menuDish.name2) as dishSashimi ")
        sqlStr.Append(" on   menuDish.dishID = dishSashimi.dishID ")
        sqlStr.Append(" left join")
        sqlStr.Append(" (SELECT  menuDish.dishID,menuDish.name1,menuDish.name2,sum(quantity) as qty,sum(tranOrderDish.price) as price ")
        sqlStr.Append(" From [restaurantPos].[dbo].[menuDish] as menuDish left join [transactionPos].[dbo].[orderDish] as tranOrderDish ")
        sqlStr.Append(" on tranOrderDish.itemID = menuDish.dishID left join [transactionPos].[dbo].[order] as fullOrder on fullOrder.orderID = tranOrderDish.orderID ")
        If initFamilyGroup <> "" Then '(2020/01/10 add)
            sqlStr.Append(" left join [restaurantPos].[dbo].[menuFoodType] as menuFT ")
            sqlStr.Append("on menuFT.foodTypeID =  menuDish.foodTypeID ")
        End If
        ' Size 10 fills the chef columns.
        sqlStr.Append(" where size = 10")  'new
        sqlStr.Append(" and [checkInTime] BETWEEN ? AND ? and tranOrderDish.status <> ? ")  'new
        sqlStr.Append("  and ( orderStatus = ? or orderStatus = ? or orderStatus = ? or orderStatus = ? or (orderStatus = ? and splitStatus = ?) or (orderStatus = ? and splitStatus = ?) ) ")
        If initFamilyGroup <> "" Then
            sqlStr.Append(" and menuFT.familyGroup = ? ")
        End If
        If initFoodTypeID <> "" Then 'get total
            sqlStr.Append(" and menuDish.foodTypeID = ? ")
        End If
        If vSlqStrFoodTypeID8 <> "" Then 'get total
            sqlStr.Append(" and (" & vSlqStrFoodTypeID8 & ")")
        End If
        sqlStr.Append(" group by menuDish.DishID,menuDish.name1,menuDish.name2) as dishChef ")
        sqlStr.Append(" on   menuDish.dishID = dishChef.dishID ")
        sqlStr.Append(" left join")
        sqlStr.Append(" (SELECT  menuDish.dishID,menuDish.name1,menuDish.name2,sum(quantity) as qty,sum(tranOrderDish.price) as price ")
        sqlStr.Append(" From [restaurantPos].[dbo].[menuDish] as menuDish left join [transactionPos].[dbo].[orderDish] as tranOrderDish ")
        sqlStr.Append(" on tranOrderDish.itemID = menuDish.dishID left join [transactionPos].[dbo].[order] as fullOrder on fullOrder.orderID = tranOrderDish.orderID ")
        If initFamilyGroup <> "" Then '(2020/01/10 add)
            sqlStr.Append(" left join [restaurantPos].[dbo].[menuFoodType] as menuFT ")
            sqlStr.Append("on menuFT.foodTypeID =  menuDish.foodTypeID ")
        End If
        ' Size 11 is the last bucket and fills the customized columns.
        sqlStr.Append(" where size = 11")  'new
        sqlStr.Append(" and [checkInTime] BETWEEN ? AND ? and tranOrderDish.status <> ? ")  'new
        sqlStr.Append("  and ( orderStatus = ? or orderStatus = ? or orderStatus = ? or orderStatus = ? or (orderStatus = ? and splitStatus = ?) or (orderStatus = ? and splitStatus = ?) ) ")
        If initFamilyGroup <> "" Then
            sqlStr.Append(" and menuFT.familyGroup = ? ")
        End If
        If initFoodTypeID <> "" Then 'get total
            sqlStr.Append(" and menuDish.foodTypeID = ? ")
        End If
        If vSlqStrFoodTypeID8 <> "" Then 'get total
            sqlStr.Append(" and (" & vSlqStrFoodTypeID8 & ")")
        End If
        sqlStr.Append(" group by menuDish.DishID,menuDish.name1,menuDish.name2) as dishCustomized ")
        sqlStr.Append(" on   menuDish.dishID = dishCustomized.dishID ")
        ' Closes the parenthesis opened after "from" and sorts the dishes by their first name.
        sqlStr.Append(" )  order by menuDish.name1 ASC ")

        com.CommandText = sqlStr.ToString
        ' The loop runs twelve times, once for each bucket subquery, in the same order the blocks
        ' were appended. Each pass adds 11 fixed values plus the optional ones. For example, a
        ' family group and a two-item list with no single food type give 11+1+2 = 14 values per
        ' pass, which is 168 in total.
        For index = 0 To 11
            ' The names repeat on every pass, so each value is tied to its "?" marker only by its
            ' position. The values must be added in the order the markers appear in a block.
            cmdParameterAdd("@checkInTime", DbType.DateTime, initStartTime, com) 'new
            cmdParameterAdd("@checkInTime1", DbType.DateTime, initStopTime, com)  'new
            ' Lines with the status "Deleted" are excluded from every bucket.
            cmdParameterAdd("@tranOrderDish.status", DbType.String, "Deleted", com)
            cmdParameterAdd("@orderStatus", DbType.String, "Append", com)
            cmdParameterAdd("@orderStatus2", DbType.String, "Sent", com)
            cmdParameterAdd("@orderStatus3", DbType.String, "Check", com)
            cmdParameterAdd("@orderStatus4", DbType.String, "Paid", com)
            ' Void orders are counted only together with the split status that follows, either
            ' moneySplit or multiPay. Other void orders are left out.
            cmdParameterAdd("@orderStatus5", DbType.String, "Void", com)
            cmdParameterAdd("@splitStatus", DbType.Int32, splitStatus.moneySplit, com)
            cmdParameterAdd("@orderStatus6", DbType.String, "Void", com)
            cmdParameterAdd("@splitStatus7", DbType.Int32, splitStatus.multiPay, com)
            ' These conditions must match the ones used to append the SQL clauses. A value added
            ' without its marker, or a marker without its value, would misalign the parameters.
            If initFamilyGroup <> "" Then
                cmdParameterAdd("@familyGroup", DbType.String, initFamilyGroup, com)
            End If
            If initFoodTypeID <> "" Then 'get total
                cmdParameterAdd("@foodTypeID", DbType.String, initFoodTypeID, com)
            End If
            If vSlqStrFoodTypeID8 <> "" Then 'get total
                ' One value is added for each list entry, in list order, matching the OR chain
                ' built earlier from the same list.
                For Each ftID In initListFoodTypeID
                    cmdParameterAdd("@foodTypeID8", DbType.String, ftID, com)
                Next
            End If
        Next
        ' The state is recorded before opening, so the Finally block closes the connection only if
        ' this method opened it.
        Dim beforeExecuteConnState As ConnectionState = conn.State
        Try
            If (conn.State = ConnectionState.Closed) Then
                conn.Open()
            End If
            ' Called after the connection is open and before the command runs, with the full
            ' parameter list in place.
            qualifyParameterDBCommand(com)
            dataReader = com.ExecuteReader(CommandBehavior.Default)
            ' Each row is one dish from the base list, already sorted by name1.
            While dataReader.Read
                vData = New returnData
                With vData
                    ' The names are read with ToString, so a NULL name gives the DBNull text
                    ' instead of raising an error.
                    .vDishName1 = dataReader("name1").ToString
                    .vDishName2 = dataReader("name2").ToString
                    ' The quantity list is always filled in a fixed order: small, medium, large,
                    ' lunch, combo, normal, roll, handRoll, sushi, sashimi, chef, customized. A
                    ' NULL bucket adds 0, so index n always means the same bucket.
                    If IsDBNull(dataReader("smallQty")) Then
                        .vDishQt.Add(0)
                    Else
                        .vDishQt.Add(dataReader("smallQty"))
                        ' Any bucket that is not NULL marks the dish as sold. A bucket summing to
                        ' exactly 0 still counts, because only NULL is tested.
                        vQty = 1
                    End If
                    If IsDBNull(dataReader("mediumQty")) Then
                        .vDishQt.Add(0)
                    Else
                        .vDishQt.Add(dataReader("mediumQty"))
                        vQty = 1
                    End If

                    If IsDBNull(dataReader("largeQty")) Then
                        .vDishQt.Add(0)
                    Else
                        .vDishQt.Add(dataReader("largeQty"))
                        vQty = 1
                    End If
                    If IsDBNull(dataReader("lunchQty")) Then
                        .vDishQt.Add(0)
                    Else
                        .vDishQt.Add(dataReader("lunchQty"))
                        vQty = 1
                    End If

                    If IsDBNull(dataReader("comboQty")) Then
                        .vDishQt.Add(0)
                    Else
                        .vDishQt.Add(dataReader("comboQty"))
                        vQty = 1
                    End If
                    If IsDBNull(dataReader("normalQty")) Then
                        .vDishQt.Add(0)
                    Else
                        .vDishQt.Add(dataReader("normalQty"))
                        vQty = 1
                    End If

                    If IsDBNull(dataReader("rollQty")) Then
                        .vDishQt.Add(0)
                    Else
                        .vDishQt.Add(dataReader("rollQty"))
                        vQty = 1

                    End If
                    If IsDBNull(dataReader("handRollQty")) Then
                        .vDishQt.Add(0)
                    Else
                        .vDishQt.Add(dataReader("handRollQty"))
                        vQty = 1
                    End If

                    If IsDBNull(dataReader("sushiQty")) Then
                        .vDishQt.Add(0)
                    Else
                        .vDishQt.Add(dataReader("sushiQty"))
                        vQty = 1
                    End If
                    If IsDBNull(dataReader("sashimiQty")) Then
                        .vDishQt.Add(0)
                    Else
                        .vDishQt.Add(dataReader("sashimiQty"))
                        vQty = 1
                    End If
                    If IsDBNull(dataReader("chefQty")) Then
                        .vDishQt.Add(0)
                    Else
                        .vDishQt.Add(dataReader("chefQty"))
                        vQty = 1
                    End If
                    If IsDBNull(dataReader("customizedQty")) Then
                        .vDishQt.Add(0)
                    Else
                        .vDishQt.Add(dataReader("customizedQty"))
                        vQty = 1
                    End If
                    ' The price list follows the same twelve-item order as vDishQt, so both lists
                    ' can be read by the same index. Price values do not affect vQty.
                    If IsDBNull(dataReader("smallPrice")) Then
                        .vDishPrice.Add(0)
                    Else
                        .vDishPrice.Add(dataReader("smallPrice"))

                    End If
                    If IsDBNull(dataReader("mediumPrice")) Then
                        .vDishPrice.Add(0)
                    Else
                        .vDishPrice.Add(dataReader("mediumPrice"))

                    End If

                    If IsDBNull(dataReader("largePrice")) Then
                        .vDishPrice.Add(0)
                    Else
                        .vDishPrice.Add(dataReader("largePrice"))

                    End If
                    If IsDBNull(dataReader("lunchPrice")) Then
                        .vDishPrice.Add(0)
                    Else
                        .vDishPrice.Add(dataReader("lunchPrice"))

                    End If

                    If IsDBNull(dataReader("comboPrice")) Then
                        .vDishPrice.Add(0)
                    Else
                        .vDishPrice.Add(dataReader("comboPrice"))

                    End If
                    If IsDBNull(dataReader("normalPrice")) Then
                        .vDishPrice.Add(0)
                    Else
                        .vDishPrice.Add(dataReader("normalPrice"))

                    End If

                    If IsDBNull(dataReader("rollPrice")) Then
                        .vDishPrice.Add(0)
                    Else
                        .vDishPrice.Add(dataReader("rollPrice"))
                    End If
                    If IsDBNull(dataReader("handRollPrice")) Then
                        .vDishPrice.Add(0)
                    Else
                        .vDishPrice.Add(dataReader("handRollPrice"))
                    End If
                    If IsDBNull(dataReader("sushiPrice")) Then
                        .vDishPrice.Add(0)
                    Else
                        .vDishPrice.Add(dataReader("sushiPrice"))
                    End If
                    If IsDBNull(dataReader("sashimiPrice")) Then
                        .vDishPrice.Add(0)
                    Else
                        .vDishPrice.Add(dataReader("sashimiPrice"))

                    End If
                    If IsDBNull(dataReader("chefPrice")) Then
                        .vDishPrice.Add(0)
                    Else
                        .vDishPrice.Add(dataReader("chefPrice"))

                    End If
                    If IsDBNull(dataReader("customizedPrice")) Then
                        .vDishPrice.Add(0)
                    Else
                        .vDishPrice.Add(dataReader("customizedPrice"))

                    End If

                End With
                ' Only dishes with at least one bucket that is not NULL are kept. For example, a
                ' dish with no qualifying lines in any size gets twelve zeros and is not added.
                If vQty = 1 Then
                    vReturnData.Add(vData)
                End If
                ' The flag is reset after every row, so one row's sale cannot make the next row
                ' count.
                vQty = 0
            End While
            ' The reader is closed before the Finally block runs, so a connection this method
            ' opened can then be closed.
            dataReader.Close()
        Catch ex As Exception
            ' The catch discards any rows already collected and reports the exception through
            ' displayError as an SQL error.
            vReturnData = New List(Of returnData)
            displayError(ex, errorType.sql, True, "", True)
        Finally
            ' A connection that was already open when the method started is left open for the
            ' caller.
            If beforeExecuteConnState = ConnectionState.Closed Then
                conn.Close()
            End If
        End Try

        ' The list is sorted by name1. It is empty when nothing sold in the window under the
        ' filters, and also after an error.
        Return vReturnData
    End Function

End Class

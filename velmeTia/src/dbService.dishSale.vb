' Builds and runs parameterized SQL sales summaries that join menu dishes to order lines, orders
' and, in some methods, food types and employees across several databases, then turns each grouped
' row into a returnData item. Every method uses the same path: a new connection from DBfactory
' with trnConString, SQL text appended piece by piece with unnamed ? markers, and cmdParameterAdd
' calls made in the same order as those markers. Each method then opens the connection if it is
' closed, passes the command to qualifyParameterDBCommand, and reads rows until the reader ends.
' All methods apply one shared filter: a check-in time range, no deleted order lines, and only
' certain order statuses. Any exception yields an empty list after displayError is called, so
' callers cannot tell a failed query from a period with no sales.
Imports System.Data.Common
Imports System.Text
Imports velmeTia.defineVariable

Partial Public Class dbService

    ''' <summary>
    ''' Sums quantity and price per dish for orders checked in between initStartTime and
    ''' initStopTime. The optional filters can be combined and each adds its own AND condition: one
    ''' food type, one family group, a list of food types, or a part of name1. initActionSort picks
    ''' the row order. Rows are grouped by dishID as well as the names, so two dishes with identical
    ''' names still come back as separate items.
    ''' </summary>
    Public Function getDishSale(ByVal initStartTime As DateTime, ByVal initStopTime As DateTime, Optional ByVal initFoodTypeID As String = "", Optional ByVal initFamilyGroup As String = "",
                                Optional initListFoodTypeID As List(Of String) = Nothing, Optional ByVal initActionSort As Integer = -1, Optional ByVal initSimilarName As String = "") As List(Of returnData)
        'sale for each dish sale
        Dim DBConnection As DbConnection = DBfactory.CreateConnection
        ' Each call builds and owns its own connection, so these methods share no open connection
        ' or reader with one another.
        DBConnection.ConnectionString = trnConString
        Dim DBCommand As DbCommand = DBConnection.CreateCommand
        Dim DBReader As DbDataReader
        Dim stringSQL As New StringBuilder
        Dim returnValue As New List(Of returnData)
        ' Acts as a per-row flag. It is set to 1 only when qty is not null, checked before the row
        ' is added, and reset to 0 after every row so that one row's value cannot carry into the
        ' next.
        Dim countData As Integer = 0
        Dim eachReturn As New returnData

        DBCommand.Connection = DBConnection
        DBCommand.CommandType = CommandType.Text


        stringSQL.Append("SELECT  menuDish.dishID,menuDish.name1,menuDish.name2,sum(quantity) as qty,sum(tranOrderDish.price) as price")
        stringSQL.Append(" from [restaurantPos].[dbo].[menuDish] as menuDish left join [transactionPos].[dbo].[orderDish] as tranOrderDish")
        stringSQL.Append(" on tranOrderDish.itemID = menuDish.dishID left join [transactionPos].[dbo].[order] as fullOrder on fullOrder.orderID = tranOrderDish.orderID")

        If initFamilyGroup <> "" Then
            stringSQL.Append(" left join [restaurantPos].[dbo].[menuFoodType] as menuFT ")
            stringSQL.Append("on menuFT.foodTypeID =  menuDish.foodTypeID ")
        End If

        ' BETWEEN includes both ends. For example, a start of 00:00:00 and a stop of 23:59:59 on
        ' the same day count orders checked in at exactly either time.
        stringSQL.Append(" where [checkInTime] BETWEEN ? AND ? and tranOrderDish.status <> ? ")
        stringSQL.Append("  and ( orderStatus = ? or orderStatus = ? or orderStatus = ? or orderStatus = ? or (orderStatus = ? and splitStatus = ?) or (orderStatus = ? and splitStatus = ?) ) ")

        cmdParameterAdd("@checkInTime", DbType.DateTime, initStartTime, DBCommand)
        cmdParameterAdd("@checkInTime1", DbType.DateTime, initStopTime, DBCommand)
        cmdParameterAdd("@tranOrderDish.status", DbType.String, "Deleted", DBCommand)
        cmdParameterAdd("@orderStatus", DbType.String, "Append", DBCommand)
        cmdParameterAdd("@orderStatus2", DbType.String, "Sent", DBCommand)
        cmdParameterAdd("@orderStatus3", DbType.String, "Check", DBCommand)
        cmdParameterAdd("@orderStatus4", DbType.String, "Paid", DBCommand)
        cmdParameterAdd("@orderStatus5", DbType.String, "Void", DBCommand)
        ' These two pairs let Void orders count, but only when splitStatus equals moneySplit or
        ' multiPay. Append, Sent, Check and Paid orders count whatever their split status is.
        cmdParameterAdd("@splitStatus", DbType.Int32, splitStatus.moneySplit, DBCommand)
        cmdParameterAdd("@orderStatus6", DbType.String, "Void", DBCommand)
        cmdParameterAdd("@splitStatus7", DbType.Int32, splitStatus.multiPay, DBCommand)

        If initFoodTypeID <> "" Then
            'requirement by foodtypeID when click to food type button to check sale detail
            stringSQL.Append(" and menuDish.foodTypeID = ? ")
            cmdParameterAdd("@foodTypeID", DbType.String, initFoodTypeID, DBCommand)
        End If

        If initFamilyGroup <> "" Then
            'usually requirement in report EOD, because want to see by family group
            stringSQL.Append(" and menuFT.familyGroup = ? ")
            cmdParameterAdd("@familyGroup", DbType.String, initFamilyGroup, DBCommand)
        End If

        Dim sqlForFoodTypeGroup As String = ""
        ' Replacing Nothing with an empty list lets the loop below run without a null check. An
        ' empty list adds no condition at all.
        If initListFoodTypeID Is Nothing Then
            initListFoodTypeID = New List(Of String)
        End If

        ' With the list {"A","B"}, the loop builds " menuDish.foodTypeID = ?  or
        ' menuDish.foodTypeID = ? " and adds two parameters, in list order and all under the same
        ' name, to fill those markers.
        For Each eachFoodTypeID In initListFoodTypeID
            If sqlForFoodTypeGroup = "" Then
                sqlForFoodTypeGroup = " menuDish.foodTypeID = ? "
            Else
                sqlForFoodTypeGroup = sqlForFoodTypeGroup & " or menuDish.foodTypeID = ? "
            End If
            cmdParameterAdd("@foodTypeID8", DbType.String, eachFoodTypeID, DBCommand)
        Next

        ' The parentheses keep the OR chain from mixing with the ANDs before it. Without them, a
        ' single matching food type would bypass the time and status filters.
        If sqlForFoodTypeGroup <> "" Then
            stringSQL.Append(" and (" & sqlForFoodTypeGroup & ")")
        End If

        If initSimilarName <> "" Then
            stringSQL.Append(" and name1 like ? ")
            ' The value is wrapped as "%" & text & "%". For example, "soup" matches any name1 that
            ' contains "soup". Characters such as % or _ inside initSimilarName keep their LIKE
            ' pattern meaning.
            cmdParameterAdd("@name1", DbType.String, "%" & initSimilarName & "%", DBCommand)
        End If

        stringSQL.Append(" group by menuDish.DishID,menuDish.name1,menuDish.name2")

        ' Only the value 1 sorts by name1 ascending. The values 2, -1 and any other value all sort
        ' by qty descending.
        If initActionSort = 1 Then
            stringSQL.Append(" order by name1 ASC")
        ElseIf initActionSort = 2 Then
            stringSQL.Append(" order by qty DESC")
        Else
            stringSQL.Append(" order by qty DESC")
        End If

        DBCommand.CommandText = stringSQL.ToString

        ' A freshly created connection is Closed, so this saved state makes the Finally block
        ' close the connection that this method opened.
        Dim current_ConnectionState As ConnectionState = DBConnection.State

        Try
            If DBConnection.State = ConnectionState.Closed Then DBConnection.Open()
            ' Called only after the SQL text and every parameter are set, and before execution, so
            ' that it sees the finished command.
            qualifyParameterDBCommand(DBCommand)
            DBReader = DBCommand.ExecuteReader(CommandBehavior.Default)

            Do While DBReader.Read
                eachReturn = New returnData
                With eachReturn
                    .vDishName1 = DBReader("name1").ToString
                    .vDishName2 = DBReader("name2").ToString
                    ' SUM over quantities that are all null gives DBNull. Such rows get zero
                    ' values here but are then dropped by the countData check.
                    If Convert.IsDBNull(DBReader("qty")) Then
                        .vQuantity = 0
                    Else
                        .vQuantity = DBReader("qty")
                        countData = 1
                    End If
                    If Convert.IsDBNull(DBReader("price")) Then
                        .vPrice = 0
                    Else
                        .vPrice = DBReader("price")
                    End If
                End With
                ' Only rows whose qty was not null are returned. A null price alone does not
                ' exclude a row; it is recorded as 0.
                If countData = 1 Then
                    returnValue.Add(eachReturn)
                End If
                countData = 0
            Loop
            DBReader.Close()

        Catch ex As Exception
            ' Any rows already read are discarded, so a failure partway through the reader returns
            ' an empty list instead of partial totals.
            returnValue = New List(Of returnData)
            displayError(ex, errorType.sql, True, "", True)
        Finally
            ' Runs on both the success path and the error path, and closes the connection only if
            ' it was closed before this method opened it.
            If current_ConnectionState = ConnectionState.Closed Then
                DBConnection.Close()

            End If
        End Try

        Return returnValue
    End Function

    ''' <summary>
    ''' Works like getDishSale, but it filters by any of several family groups and has no other
    ''' optional filters. The list must not be Nothing: the loop that reads it runs before the Try
    ''' block, so Nothing raises an exception to the caller instead of reaching displayError.
    ''' </summary>
    Public Function getDishSaleByMultiFamilyGroup(ByVal initStartTime As DateTime, ByVal initStopTime As DateTime,
                                                    ByVal initListFamilyGroup As List(Of String),
                                                                        Optional ByVal initActionSort As Integer = -1) As List(Of returnData)
        'sale for each dish sale

        Dim DBConnection As DbConnection = DBfactory.CreateConnection
        DBConnection.ConnectionString = trnConString
        Dim DBCommand As DbCommand = DBConnection.CreateCommand
        Dim DBReader As DbDataReader
        Dim stringSQL As New StringBuilder
        Dim returnValue As New List(Of returnData)
        Dim countData As Integer = 0
        Dim eachReturn As New returnData

        DBCommand.Connection = DBConnection
        DBCommand.CommandType = CommandType.Text

        stringSQL.Append("SELECT  menuDish.dishID,menuDish.name1,menuDish.name2,sum(quantity) as qty,sum(tranOrderDish.price) as price")
        stringSQL.Append(" from [restaurantPos].[dbo].[menuDish] as menuDish left join [transactionPos].[dbo].[orderDish] as tranOrderDish")
        stringSQL.Append(" on tranOrderDish.itemID = menuDish.dishID left join [transactionPos].[dbo].[order] as fullOrder on fullOrder.orderID = tranOrderDish.orderID")


        ' The menuFoodType join is always present here because the family group conditions built
        ' below refer to menuFT.
        stringSQL.Append(" left join [restaurantPos].[dbo].[menuFoodType] as menuFT ")
        stringSQL.Append("on menuFT.foodTypeID =  menuDish.foodTypeID ")


        stringSQL.Append(" where [checkInTime] BETWEEN ? AND ? and tranOrderDish.status <> ? ")
        stringSQL.Append("  and ( orderStatus = ? or orderStatus = ? or orderStatus = ? or orderStatus = ? or (orderStatus = ? and splitStatus = ?) or (orderStatus = ? and splitStatus = ?) ) ")

        cmdParameterAdd("@checkInTime", DbType.DateTime, initStartTime, DBCommand)
        cmdParameterAdd("@checkInTime1", DbType.DateTime, initStopTime, DBCommand)
        cmdParameterAdd("@tranOrderDish.status", DbType.String, "Deleted", DBCommand)
        cmdParameterAdd("@orderStatus", DbType.String, "Append", DBCommand)
        cmdParameterAdd("@orderStatus2", DbType.String, "Sent", DBCommand)
        cmdParameterAdd("@orderStatus3", DbType.String, "Check", DBCommand)
        cmdParameterAdd("@orderStatus4", DbType.String, "Paid", DBCommand)
        cmdParameterAdd("@orderStatus5", DbType.String, "Void", DBCommand)
        cmdParameterAdd("@splitStatus", DbType.Int32, splitStatus.moneySplit, DBCommand)
        cmdParameterAdd("@orderStatus6", DbType.String, "Void", DBCommand)
        cmdParameterAdd("@splitStatus7", DbType.Int32, splitStatus.multiPay, DBCommand)

        Dim sqlForFoodTypeGroup As String = ""
        ' For {"Bar","Kitchen"}, the loop builds " menuFT.familyGroup = ? or menuFT.familyGroup =
        ' ?" with two parameters added in list order, all under the same name.
        For Each eachFamilyGroup In initListFamilyGroup
            If sqlForFoodTypeGroup = "" Then
                sqlForFoodTypeGroup = " menuFT.familyGroup = ?"
            Else
                sqlForFoodTypeGroup = sqlForFoodTypeGroup & " or menuFT.familyGroup = ?"
            End If
            cmdParameterAdd("@familyGroup", DbType.String, eachFamilyGroup, DBCommand)
        Next

        ' An empty list adds no family condition. In that case every dish that passes the time and
        ' status filters is returned.
        If sqlForFoodTypeGroup <> "" Then
            stringSQL.Append(" and  (" & sqlForFoodTypeGroup & ")")
        End If

        stringSQL.Append(" group by menuDish.DishID,menuDish.name1,menuDish.name2")

        If initActionSort = 1 Then
            stringSQL.Append(" order by name1 ASC")
        ElseIf initActionSort = 2 Then
            stringSQL.Append(" order by qty DESC")
        Else
            stringSQL.Append(" order by qty DESC")
        End If

        DBCommand.CommandText = stringSQL.ToString

        Dim current_ConnectionState As ConnectionState = DBConnection.State

        Try
            If DBConnection.State = ConnectionState.Closed Then DBConnection.Open()
            qualifyParameterDBCommand(DBCommand)
            DBReader = DBCommand.ExecuteReader(CommandBehavior.Default)

            Do While DBReader.Read
                eachReturn = New returnData
                With eachReturn
                    .vDishName1 = DBReader("name1").ToString
                    .vDishName2 = DBReader("name2").ToString
                    If Convert.IsDBNull(DBReader("qty")) Then
                        .vQuantity = 0
                    Else
                        .vQuantity = DBReader("qty")
                        countData = 1
                    End If
                    If Convert.IsDBNull(DBReader("price")) Then
                        .vPrice = 0
                    Else
                        .vPrice = DBReader("price")
                    End If
                End With
                If countData = 1 Then
                    returnValue.Add(eachReturn)
                End If
                countData = 0
            Loop
            DBReader.Close()

        Catch ex As Exception
            returnValue = New List(Of returnData)
            displayError(ex, errorType.sql, True, "", True)
        Finally
            If current_ConnectionState = ConnectionState.Closed Then
                DBConnection.Close()

            End If
        End Try

        Return returnValue
    End Function

    ''' <summary>
    ''' Returns, for one dish, the total quantity and price per employee name over the time range,
    ''' using the shared status filter. The dish filter has no empty check, so initDishID is always
    ''' bound and compared.
    ''' </summary>
    Public Function getADishSaleByServer(ByVal initStartTime As DateTime, ByVal initStopTime As DateTime, ByVal initDishID As String) As List(Of returnData)
        'sale for each dish sale and each server
        Dim DBConnection As DbConnection = DBfactory.CreateConnection
        DBConnection.ConnectionString = trnConString
        Dim DBCommand As DbCommand = DBConnection.CreateCommand
        Dim DBReader As DbDataReader
        Dim stringSQL As New StringBuilder
        Dim returnValue As New List(Of returnData)
        Dim countData As Integer = 0
        Dim eachReturn As New returnData

        DBCommand.Connection = DBConnection
        DBCommand.CommandType = CommandType.Text
        ' Allows 180 seconds before the command times out, because this query joins a third
        ' database on top of the order data.
        DBCommand.CommandTimeout = 180

        stringSQL.Append("SELECT  firstName + ' ' + lastName as employeeName,menuDish.dishID,menuDish.name1,menuDish.name2,sum(quantity) as qty,sum(tranOrderDish.price) as price")
        stringSQL.Append(" from [restaurantPos].[dbo].[menuDish] as menuDish left join [transactionPos].[dbo].[orderDish] as tranOrderDish")
        stringSQL.Append(" on tranOrderDish.itemID = menuDish.dishID left join [transactionPos].[dbo].[order] as fullOrder on fullOrder.orderID = tranOrderDish.orderID")
        stringSQL.Append(" left join [employeePos].[dbo].[employeeInfo]")
        stringSQL.Append("on addBy =  employeeInfo.ID ")


        stringSQL.Append(" where [checkInTime] BETWEEN ? AND ? and tranOrderDish.status <> ? ")
        stringSQL.Append("  and ( orderStatus = ? or orderStatus = ? or orderStatus = ? or orderStatus = ? or (orderStatus = ? and splitStatus = ?) or (orderStatus = ? and splitStatus = ?) ) ")

        cmdParameterAdd("@checkInTime", DbType.DateTime, initStartTime, DBCommand)
        cmdParameterAdd("@checkInTime1", DbType.DateTime, initStopTime, DBCommand)
        cmdParameterAdd("@tranOrderDish.status", DbType.String, "Deleted", DBCommand)
        cmdParameterAdd("@orderStatus", DbType.String, "Append", DBCommand)
        cmdParameterAdd("@orderStatus2", DbType.String, "Sent", DBCommand)
        cmdParameterAdd("@orderStatus3", DbType.String, "Check", DBCommand)
        cmdParameterAdd("@orderStatus4", DbType.String, "Paid", DBCommand)
        cmdParameterAdd("@orderStatus5", DbType.String, "Void", DBCommand)
        cmdParameterAdd("@splitStatus", DbType.Int32, splitStatus.moneySplit, DBCommand)
        cmdParameterAdd("@orderStatus6", DbType.String, "Void", DBCommand)
        cmdParameterAdd("@splitStatus7", DbType.Int32, splitStatus.multiPay, DBCommand)


        ' This marker comes after the eleven status and time markers, so its parameter must be
        ' added after those parameters too.
        stringSQL.Append(" and menuDish.dishID = ? ")
        cmdParameterAdd("@menuDish.dishID", DbType.String, initDishID, DBCommand)


        ' Grouping by dish and employee name gives one row per employee who has a line for this
        ' dish. Rows come back with the highest quantity first.
        stringSQL.Append(" group by menuDish.DishID,menuDish.name1,menuDish.name2,firstName + ' ' + lastName")
        'requirement by sql
        stringSQL.Append(" order by qty DESC")


        DBCommand.CommandText = stringSQL.ToString
        Dim current_ConnectionState As ConnectionState = DBConnection.State

        Try
            If DBConnection.State = ConnectionState.Closed Then DBConnection.Open()
            qualifyParameterDBCommand(DBCommand)
            DBReader = DBCommand.ExecuteReader(CommandBehavior.Default)

            Do While DBReader.Read
                eachReturn = New returnData
                With eachReturn
                    .vDishName1 = DBReader("name1").ToString
                    .vDishName2 = DBReader("name2").ToString
                    If Convert.IsDBNull(DBReader("qty")) Then
                        .vQuantity = 0
                    Else
                        .vQuantity = DBReader("qty")
                        countData = 1
                    End If
                    If Convert.IsDBNull(DBReader("price")) Then
                        .vPrice = 0
                    Else
                        .vPrice = DBReader("price")
                    End If
                    ' DBNull.ToString gives an empty string, so a row with no matching employee
                    ' name gets an empty vNameID instead of raising an error.
                    .vNameID = DBReader("employeeName").ToString
                End With
                If countData = 1 Then
                    returnValue.Add(eachReturn)
                End If
                countData = 0
            Loop
            DBReader.Close()

        Catch ex As Exception
            returnValue = New List(Of returnData)
            displayError(ex, errorType.sql, True, "", True)
        Finally
            If current_ConnectionState = ConnectionState.Closed Then
                DBConnection.Close()

            End If
        End Try

        Return returnValue
    End Function

    ''' <summary>
    ''' Totals quantity and price per food type and employee name over the time range. An empty
    ''' initFoodTypeID adds no food type condition, so every food type is included.
    ''' </summary>
    Public Function getFoodTypeSaleByServer(ByVal initStartTime As DateTime, ByVal initStopTime As DateTime, ByVal initFoodTypeID As String) As List(Of returnData)
        'sale for each foodType and each server
        Dim DBConnection As DbConnection = DBfactory.CreateConnection
        DBConnection.ConnectionString = trnConString
        Dim DBCommand As DbCommand = DBConnection.CreateCommand
        Dim DBReader As DbDataReader
        Dim stringSQL As New StringBuilder
        Dim returnValue As New List(Of returnData)
        Dim countData As Integer = 0
        Dim eachReturn As New returnData

        DBCommand.Connection = DBConnection
        DBCommand.CommandType = CommandType.Text
        DBCommand.CommandTimeout = 180

        ' name1 and name2 here come from menuFoodType, not from menuDish. They are still stored in
        ' vDishName1 and vDishName2 below.
        stringSQL.Append("SELECT firstName + ' ' + lastName as employeeName,menuFoodType.foodTypeID,menuFoodType.name1,menufoodType.name2,sum(quantity) as qty,sum(tranOrderDish.price) as price")
        stringSQL.Append(" from [restaurantPos].[dbo].[menuDish] as menuDish ")
        stringSQL.Append(" left join [restaurantPos].[dbo].[menuFoodType]")
        stringSQL.Append(" on [menuFoodType].foodTypeID = menuDish.foodTypeID")
        stringSQL.Append(" left join [transactionPos].[dbo].[orderDish] as tranOrderDish")
        stringSQL.Append(" on tranOrderDish.itemID = menuDish.dishID left join [transactionPos].[dbo].[order] as fullOrder on fullOrder.orderID = tranOrderDish.orderID")
        stringSQL.Append(" left join [employeePos].[dbo].[employeeInfo]")
        stringSQL.Append("on addBy =  employeeInfo.ID ")

        stringSQL.Append(" where [checkInTime] BETWEEN ? AND ? and tranOrderDish.status <> ? ")
        stringSQL.Append("  and ( orderStatus = ? or orderStatus = ? or orderStatus = ? or orderStatus = ? or (orderStatus = ? and splitStatus = ?) or (orderStatus = ? and splitStatus = ?) ) ")

        cmdParameterAdd("@checkInTime", DbType.DateTime, initStartTime, DBCommand)
        cmdParameterAdd("@checkInTime1", DbType.DateTime, initStopTime, DBCommand)
        cmdParameterAdd("@tranOrderDish.status", DbType.String, "Deleted", DBCommand)
        cmdParameterAdd("@orderStatus", DbType.String, "Append", DBCommand)
        cmdParameterAdd("@orderStatus2", DbType.String, "Sent", DBCommand)
        cmdParameterAdd("@orderStatus3", DbType.String, "Check", DBCommand)
        cmdParameterAdd("@orderStatus4", DbType.String, "Paid", DBCommand)
        cmdParameterAdd("@orderStatus5", DbType.String, "Void", DBCommand)
        cmdParameterAdd("@splitStatus", DbType.Int32, splitStatus.moneySplit, DBCommand)
        cmdParameterAdd("@orderStatus6", DbType.String, "Void", DBCommand)
        cmdParameterAdd("@splitStatus7", DbType.Int32, splitStatus.multiPay, DBCommand)

        If initFoodTypeID <> "" Then
            stringSQL.Append(" and menuDish.foodTypeID = ? ")
            cmdParameterAdd("@foodTypeID", DbType.String, initFoodTypeID, DBCommand)
        End If

        ' Grouping by food type ID, its two names and the employee name gives one row per food
        ' type per employee name.
        stringSQL.Append(" group by [menuFoodType].foodTypeID,[menuFoodType].name1,[menuFoodType].name2,firstName + ' ' + lastName")
        'requirement by sql
        stringSQL.Append(" order by qty DESC")


        DBCommand.CommandText = stringSQL.ToString
        Dim current_ConnectionState As ConnectionState = DBConnection.State

        Try
            If DBConnection.State = ConnectionState.Closed Then DBConnection.Open()
            qualifyParameterDBCommand(DBCommand)
            DBReader = DBCommand.ExecuteReader(CommandBehavior.Default)

            Do While DBReader.Read
                eachReturn = New returnData
                With eachReturn
                    ' The food type names fill the dish name fields, so callers read food type
                    ' rows through the same returnData fields used for dishes.
                    .vDishName1 = DBReader("name1").ToString
                    .vDishName2 = DBReader("name2").ToString
                    If Convert.IsDBNull(DBReader("qty")) Then
                        .vQuantity = 0
                    Else
                        .vQuantity = DBReader("qty")
                        countData = 1
                    End If
                    If Convert.IsDBNull(DBReader("price")) Then
                        .vPrice = 0
                    Else
                        .vPrice = DBReader("price")
                    End If
                    .vNameID = DBReader("employeeName").ToString
                End With
                If countData = 1 Then
                    returnValue.Add(eachReturn)
                End If
                countData = 0
            Loop
            DBReader.Close()

        Catch ex As Exception
            returnValue = New List(Of returnData)
            displayError(ex, errorType.sql, True, "", True)
        Finally
            If current_ConnectionState = ConnectionState.Closed Then
                DBConnection.Close()

            End If
        End Try

        Return returnValue
    End Function

    ''' <summary>
    ''' Totals quantity and price per family group and employee name over the time range. An empty
    ''' initFamilyGroup adds no condition, so every family group is returned.
    ''' </summary>
    Public Function getFoodGroupSaleByServer(ByVal initStartTime As DateTime, ByVal initStopTime As DateTime, ByVal initFamilyGroup As String) As List(Of returnData)
        'sale for each family group and each server
        Dim DBConnection As DbConnection = DBfactory.CreateConnection
        DBConnection.ConnectionString = trnConString
        Dim DBCommand As DbCommand = DBConnection.CreateCommand
        Dim DBReader As DbDataReader
        Dim stringSQL As New StringBuilder
        Dim returnValue As New List(Of returnData)
        Dim countData As Integer = 0
        Dim eachReturn As New returnData

        DBCommand.Connection = DBConnection
        DBCommand.CommandType = CommandType.Text
        DBCommand.CommandTimeout = 180

        ' No dish or food type names are selected, only familyGroup. The result therefore has one
        ' row per family group per employee name.
        stringSQL.Append("SELECT firstName + ' ' + lastName as employeeName,menuFoodType.familyGroup,sum(quantity) as qty,sum(tranOrderDish.price) as price")
        stringSQL.Append(" from [restaurantPos].[dbo].[menuDish] as menuDish ")
        stringSQL.Append(" left join [restaurantPos].[dbo].[menuFoodType]")
        stringSQL.Append(" on [menuFoodType].foodTypeID = menuDish.foodTypeID")
        stringSQL.Append(" left join [transactionPos].[dbo].[orderDish] as tranOrderDish")
        stringSQL.Append(" on tranOrderDish.itemID = menuDish.dishID left join [transactionPos].[dbo].[order] as fullOrder on fullOrder.orderID = tranOrderDish.orderID")
        stringSQL.Append(" left join [employeePos].[dbo].[employeeInfo]")
        stringSQL.Append("on addBy =  employeeInfo.ID ")

        stringSQL.Append(" where [checkInTime] BETWEEN ? AND ? and tranOrderDish.status <> ? ")
        stringSQL.Append("  and ( orderStatus = ? or orderStatus = ? or orderStatus = ? or orderStatus = ? or (orderStatus = ? and splitStatus = ?) or (orderStatus = ? and splitStatus = ?) ) ")

        cmdParameterAdd("@checkInTime", DbType.DateTime, initStartTime, DBCommand)
        cmdParameterAdd("@checkInTime1", DbType.DateTime, initStopTime, DBCommand)
        cmdParameterAdd("@tranOrderDish.status", DbType.String, "Deleted", DBCommand)
        cmdParameterAdd("@orderStatus", DbType.String, "Append", DBCommand)
        cmdParameterAdd("@orderStatus2", DbType.String, "Sent", DBCommand)
        cmdParameterAdd("@orderStatus3", DbType.String, "Check", DBCommand)
        cmdParameterAdd("@orderStatus4", DbType.String, "Paid", DBCommand)
        cmdParameterAdd("@orderStatus5", DbType.String, "Void", DBCommand)
        cmdParameterAdd("@splitStatus", DbType.Int32, splitStatus.moneySplit, DBCommand)
        cmdParameterAdd("@orderStatus6", DbType.String, "Void", DBCommand)
        cmdParameterAdd("@splitStatus7", DbType.Int32, splitStatus.multiPay, DBCommand)

        ' When it is present, this marker is the twelfth and last one, so its parameter is added
        ' after the eleven shared parameters.
        If initFamilyGroup <> "" Then
            stringSQL.Append(" and menuFoodType.familyGroup = ? ")
            cmdParameterAdd("@familyGrou", DbType.String, initFamilyGroup, DBCommand)
        End If

        stringSQL.Append(" group by familyGroup,firstName + ' ' + lastName")
        'requirement by sql
        stringSQL.Append(" order by qty DESC")


        DBCommand.CommandText = stringSQL.ToString
        Dim current_ConnectionState As ConnectionState = DBConnection.State

        Try
            If DBConnection.State = ConnectionState.Closed Then DBConnection.Open()
            qualifyParameterDBCommand(DBCommand)
            DBReader = DBCommand.ExecuteReader(CommandBehavior.Default)

            Do While DBReader.Read
                eachReturn = New returnData
                With eachReturn
                    ' The family group value fills both name fields, because this query has no
                    ' separate second name to put in vDishName2.
                    .vDishName1 = DBReader("familyGroup").ToString
                    .vDishName2 = DBReader("familyGroup").ToString
                    If Convert.IsDBNull(DBReader("qty")) Then
                        .vQuantity = 0
                    Else
                        .vQuantity = DBReader("qty")
                        countData = 1
                    End If
                    If Convert.IsDBNull(DBReader("price")) Then
                        .vPrice = 0
                    Else
                        .vPrice = DBReader("price")
                    End If
                    .vNameID = DBReader("employeeName").ToString
                End With
                If countData = 1 Then
                    returnValue.Add(eachReturn)
                End If
                countData = 0
            Loop
            DBReader.Close()

        Catch ex As Exception
            returnValue = New List(Of returnData)
            displayError(ex, errorType.sql, True, "", True)
        Finally
            If current_ConnectionState = ConnectionState.Closed Then
                DBConnection.Close()

            End If
        End Try

        Return returnValue
    End Function
End Class

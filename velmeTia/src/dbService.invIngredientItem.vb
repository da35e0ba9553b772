' Provides database access for removing a menu sub-dish and its link rows, checking whether food
' types still have child types, dishes or sub-dishes, storing and reading the store's last invoice
' reset time, and creating, updating, deleting, checking and loading inventory ingredient rows.
' Every method builds its own connection from DBfactory, using rstConString for the restaurant
' tables and invConString for the inventory tables. Each one opens the connection only if it is
' closed, then binds values to positional ? placeholders with cmdParameterAdd and runs the command
' after qualifyParameterDBCommand. It closes the connection in Finally only when it found it
' closed. Errors go to displayError and come back as False, a fallback value or an empty object,
' so callers can't tell a failure from a missing row.
Imports System.Data.Common
Imports System.Text

Partial Public Class dbService

#Region "delete"
    ''' <summary>
    ''' 删除单个子菜
    ''' </summary>
    ''' <param name="initSubDishID"></param>
    ''' <param name="initIsShowWindowsMsg"></param>
    ''' <returns></returns>
    Public Function deleteSingleMenuSubDish(initSubDishID As String, Optional initIsShowWindowsMsg As Boolean = True)

        ' A connection fresh from CreateConnection starts Closed, so the state check below always
        ' opens it and the Finally always closes it.
        Dim connection As DbConnection = DBfactory.CreateConnection
        connection.ConnectionString = rstConString
        Dim command As DbCommand = connection.CreateCommand()
        Dim transaction As DbTransaction
        Dim htmlString As New StringBuilder
        Dim isError As Boolean
        command.Connection = connection
        command.CommandType = CommandType.Text


        ' Open and BeginTransaction sit before the Try, so an exception while connecting or
        ' starting the transaction goes to the caller instead of displayError.
        Dim oldConnectionState As ConnectionState = connection.State
        If connection.State = ConnectionState.Closed Then
            connection.Open()
        End If

        ' All three deletes share this transaction, so a rollback also undoes the link-row deletes
        ' that already ran.
        transaction = connection.BeginTransaction
        command.Transaction = transaction

        ' Rows that point at the sub-dish are removed first (menuDishRelate, then menuDishCombo),
        ' and the menuSubDish row itself last.
        Try
            htmlString.Append("DELETE FROM [restaurantPos].[dbo].[menuDishRelate] " &
                              " WHERE subDishID = ?")
            ' The statement has one unnamed ? mark, so the value is matched by position and the
            ' parameter name is only a label.
            cmdParameterAdd("@subDishID", DbType.String, initSubDishID, command)

            command.CommandText = htmlString.ToString
            qualifyParameterDBCommand(command)
            command.ExecuteNonQuery()

            ' The builder and the parameter list are reset before each statement. A leftover
            ' parameter would stay bound by position and give the command more values than it has
            ' ? marks.
            htmlString = New StringBuilder
            command.Parameters.Clear()

            htmlString.Append("DELETE FROM [restaurantPos].[dbo].[menuDishCombo]" &
                              " WHERE subDishID = ?")
            ' Each statement uses a distinct parameter name (@subDishID, @subDishID1,
            ' @subDishID2), though all three carry the same ID.
            cmdParameterAdd("@subDishID1", DbType.String, initSubDishID, command)

            command.CommandText = htmlString.ToString
            qualifyParameterDBCommand(command)
            command.ExecuteNonQuery()


            htmlString = New StringBuilder
            command.Parameters.Clear()

            htmlString.Append("DELETE FROM [restaurantPos].[dbo].[menuSubDish]" &
                              " WHERE subDishID = ?")
            cmdParameterAdd("@subDishID2", DbType.String, initSubDishID, command)

            command.CommandText = htmlString.ToString
            qualifyParameterDBCommand(command)
            ' Only the final delete is checked. If no menuSubDish row matched, the ID is treated
            ' as unknown and the earlier link deletes are rolled back too. Zero rows from the
            ' first two deletes is normal.
            If command.ExecuteNonQuery = 0 Then
                isError = True
            End If

            If isError Then
                transaction.Rollback()
            Else
                transaction.Commit()
            End If

        Catch ex As Exception
            ' The flag is set before Rollback, so the method returns False even when displayError
            ' does not show a window.
            isError = True
            transaction.Rollback()
            displayError(ex, errorType.sql, initIsShowWindowsMsg, "", True)
        Finally
            If oldConnectionState = ConnectionState.Closed Then
                connection.Close()
            End If
        End Try

        ' The function declares no return type, so the Boolean goes back boxed as Object, and
        ' callers compare or convert it.
        If isError Then
            Return False
        Else
            Return True
        End If
    End Function

#End Region


    ''' <summary>
    ''' 判断父菜别/菜类型是否有子父类
    ''' 父菜别
    ''' </summary>
    ''' <param name="initFoodTypeID"></param>
    ''' <returns></returns>
    Public Function isFoodTypeHasChildFoodType(initFoodTypeID As String) As Boolean
        Dim htmlString As New StringBuilder
        Dim readStore As New storeInfo
        Dim isExist As Boolean


#Region "assign value"


        Dim connection As DbConnection = DBfactory.CreateConnection
        connection.ConnectionString = rstConString
        Dim command As DbCommand = connection.CreateCommand()
        command.CommandType = CommandType.Text
        command.Connection = connection
#End Region

        htmlString.Append("SELECT [foodTypeID] FROM [restaurantPos].[dbo].[menuFoodType] WHERE [foodTypeGroup] = ?")
        cmdParameterAdd("@foodTypeGroup", DbType.String, initFoodTypeID, command)

        command.CommandText = htmlString.ToString

        Dim oldConnectionState As ConnectionState = connection.State
        Try
            If connection.State = ConnectionState.Closed Then
                connection.Open()
            End If

            qualifyParameterDBCommand(command)

            Dim reader As DbDataReader = command.ExecuteReader(CommandBehavior.Default)
            While reader.Read


                isExist = True

            End While
            reader.Close()

        Catch ex As Exception
            ' A failed query reports False, the same as "no children", so a caller that deletes
            ' when this is False would go ahead after an error.
            isExist = False
            displayError(ex, errorType.sql, True, "", True)
        Finally
            If oldConnectionState = ConnectionState.Closed Then
                connection.Close()
            End If

        End Try

        Return isExist
    End Function

    ''' <summary>
    ''' 判断菜是否有子父类
    ''' 父菜别
    ''' </summary>
    ''' <param name="initFoodTypeID"></param>
    ''' <returns></returns>
    Public Function isFoodTypeHasMenuDish(initFoodTypeID As String) As Boolean


        Dim htmlString As New StringBuilder
        Dim readStore As New storeInfo
        Dim isExist As Boolean


#Region "assign value"


        Dim connection As DbConnection = DBfactory.CreateConnection
        connection.ConnectionString = rstConString
        Dim command As DbCommand = connection.CreateCommand()
        command.CommandType = CommandType.Text
        command.Connection = connection
#End Region

        htmlString.Append("SELECT foodTypeID FROM [restaurantPos].[dbo].[menuDish] where foodTypeID = ?")
        cmdParameterAdd("@foodTypeID", DbType.String, initFoodTypeID, command)

        command.CommandText = htmlString.ToString

        Dim oldConnectionState As ConnectionState = connection.State
        Try
            If connection.State = ConnectionState.Closed Then
                connection.Open()
            End If

            qualifyParameterDBCommand(command)

            Dim reader As DbDataReader = command.ExecuteReader(CommandBehavior.Default)
            ' Any single row makes the answer True, and more rows don't change it.
            While reader.Read


                isExist = True

            End While
            reader.Close()

        Catch ex As Exception
            ' An error reads as "no dishes", the same answer as an empty result.
            isExist = False
            displayError(ex, errorType.sql, True, "", True)
        Finally
            If oldConnectionState = ConnectionState.Closed Then
                connection.Close()
            End If

        End Try

        Return isExist
    End Function

    ''' <summary>
    ''' 判断菜别的子菜是否有子父类
    ''' 父菜别
    ''' </summary>
    ''' <param name="initFoodTypeID"></param>
    ''' <returns></returns>
    Public Function isFoodTypeHasMenuSubDish(initFoodTypeID As String) As Boolean
        Dim htmlString As New StringBuilder
        Dim readStore As New storeInfo
        Dim isExist As Boolean


#Region "assign value"


        Dim connection As DbConnection = DBfactory.CreateConnection
        connection.ConnectionString = rstConString
        Dim command As DbCommand = connection.CreateCommand()
        command.CommandType = CommandType.Text
        command.Connection = connection
#End Region

        htmlString.Append("SELECT [foodTypeID] FROM [restaurantPos].[dbo].[menuSubDish] where [foodTypeID] = ?")
        cmdParameterAdd("@foodTypeID", DbType.String, initFoodTypeID, command)

        command.CommandText = htmlString.ToString

        Dim oldConnectionState As ConnectionState = connection.State
        Try
            If connection.State = ConnectionState.Closed Then
                connection.Open()
            End If

            qualifyParameterDBCommand(command)

            Dim reader As DbDataReader = command.ExecuteReader(CommandBehavior.Default)
            While reader.Read

                ' Reading stops only when the reader runs out. The flag cannot flip back to False
                ' once set.
                isExist = True

            End While
            reader.Close()

        Catch ex As Exception
            isExist = False
            displayError(ex, errorType.sql, True, "", True)
        Finally
            If oldConnectionState = ConnectionState.Closed Then
                connection.Close()
            End If

        End Try

        Return isExist
    End Function

    ''' <summary>
    ''' Writes the given time into lastRestInvoiceTime of the storeInfo row whose ID is
    ''' restaurant.vID. Returns False when no row matched or the update threw.
    ''' </summary>
    Public Function updateLastRestInvoiceTime(initRestTime As Date) As Boolean
        Dim htmlString As New StringBuilder

#Region "assign value"


        Dim connection As DbConnection = DBfactory.CreateConnection
        connection.ConnectionString = rstConString
        Dim command As DbCommand = connection.CreateCommand()
        command.CommandType = CommandType.Text
        command.Connection = connection
#End Region
        htmlString.Append("UPDATE [restaurantPos].[dbo].[storeInfo]")
        htmlString.Append(" SET [lastRestInvoiceTime] = ?")
        htmlString.Append("  WHERE ID = ?")
        ' The value parameter is added before the ID because its ? comes first in the text.
        ' Swapping the two calls would bind the date to the WHERE clause.
        cmdParameterAdd("@lastRestInvoiceTime", DbType.DateTime, initRestTime, command)
        cmdParameterAdd("@ID", DbType.String, restaurant.vID, command)

        command.CommandText = htmlString.ToString

        Dim oldConnectionState As ConnectionState = connection.State
        Try
            If connection.State = ConnectionState.Closed Then
                connection.Open()
            End If

            qualifyParameterDBCommand(command)

            ' The Return runs inside Try, but the Finally still closes the connection before the
            ' value leaves the method.
            If command.ExecuteNonQuery = 0 Then
                Return False
            Else
                Return True

            End If

        Catch ex As Exception
            displayError(ex, errorType.sql, True, "", True)
            Return False
        Finally
            If oldConnectionState = ConnectionState.Closed Then
                connection.Close()
            End If

        End Try

    End Function


    ''' <summary>
    ''' Reads lastRestInvoiceTime for restaurant.vID, falling back to the in-memory
    ''' restaurant.vLastRestInvoiceTime when no row matches or the read fails.
    ''' </summary>
    Public Function getLastRestInvoiceTime() As Date


        Dim htmlString As New StringBuilder
        Dim readStore As New storeInfo
        ' The fallback is taken up front, so an empty result or an exception leaves this value
        ' untouched.
        Dim returnDate As Date = restaurant.vLastRestInvoiceTime
        Dim isExist As Boolean


#Region "assign value"


        Dim connection As DbConnection = DBfactory.CreateConnection
        connection.ConnectionString = rstConString
        Dim command As DbCommand = connection.CreateCommand()
        Dim reader As DbDataReader
        command.CommandType = CommandType.Text
        command.Connection = connection
#End Region


        htmlString.Append(" SELECT [lastRestInvoiceTime] FROM [restaurantPos].[dbo].[storeInfo] Where ID = ?")
        cmdParameterAdd("@ID", DbType.String, restaurant.vID, command)

        command.CommandText = htmlString.ToString
        Dim oldConnectionState As ConnectionState = connection.State
        Try
            If connection.State = ConnectionState.Closed Then
                connection.Open()
            End If

            qualifyParameterDBCommand(command)

            reader = command.ExecuteReader(CommandBehavior.Default)
            ' If more than one row matched, the last one read wins.
            While reader.Read
                ' A NULL column value can't be assigned to Date, so it raises an exception, and
                ' the Catch below silently keeps the fallback.
                returnDate = reader.Item("lastRestInvoiceTime")
            End While
            reader.Close()

        Catch ex As Exception

        Finally
            If oldConnectionState = ConnectionState.Closed Then
                connection.Close()
            End If
        End Try


        Return returnDate
    End Function

#Region "invIngredient"


    ''' <summary>
    ''' Inserts one invIngredient row into the inventory database with all 22 listed columns.
    ''' Returns True when a row was written and False on a zero count or an exception, such as a
    ''' duplicate key.
    ''' </summary>
    Public Function addNewInvIngredientItem(initInvIngredient As invIngredient) As Boolean

        Dim htmlString As New StringBuilder

#Region "assign value"


        Dim connection As DbConnection = DBfactory.CreateConnection
        ' Uses invConString, so the ingredient tables may sit on a different server or database
        ' from the restaurant tables above.
        connection.ConnectionString = invConString
        Dim command As DbCommand = connection.CreateCommand()
        command.CommandType = CommandType.Text
        command.Connection = connection
#End Region
        htmlString.AppendLine(" INSERT INTO [inventoryPos].[dbo].[invIngredient]")
        htmlString.AppendLine(" ([ID]")
        htmlString.AppendLine(" ,[name1]")
        htmlString.AppendLine(" ,[name2]")
        htmlString.AppendLine(" ,[familyGroup]")
        htmlString.AppendLine(" ,[category]")
        htmlString.AppendLine(" ,[unitCost]")
        htmlString.AppendLine(" ,[unitSellPrice]")
        htmlString.AppendLine(" ,[quantityPerBox]")
        htmlString.AppendLine(" ,[minQty]")
        htmlString.AppendLine(" ,[expectReceivedQt]")
        htmlString.AppendLine(" ,[unitName]")
        htmlString.AppendLine(" ,[lastUpdateTime]")
        ' Columns not named here, such as inStock, which getInvIngredient reads, take whatever
        ' default the table defines on insert.
        htmlString.AppendLine(" ,[markUpPercentageInStock],[boxUnitName],[storeID],[caseCost],[maxQty],[status],[roundToCaseInt],[parentIngredientItemID],[predictedSalesQty],[isUsePredicted]")
        htmlString.AppendLine(")")
        ' There are exactly 22 ? marks for the 22 columns. The cmdParameterAdd calls below must
        ' follow the same column order, because the marks carry no names.
        htmlString.AppendLine(" VALUES (?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?)")
        With initInvIngredient
            cmdParameterAdd("@ID", DbType.String, .vID, command)
            ' vName is indexed: element 0 goes to name1 and element 1 to name2, so the array needs
            ' at least two entries or this line throws before the command runs.
            cmdParameterAdd("@name1", DbType.String, .vName(0), command)
            cmdParameterAdd("@name2", DbType.String, .vName(1), command)
            cmdParameterAdd("@familyGroup", DbType.String, .vFamilyGroup, command)
            cmdParameterAdd("@category", DbType.String, .vCategory, command)

            cmdParameterAdd("@unitCost", DbType.Double, .vUnitCost, command)
            cmdParameterAdd("@unitSellPrice", DbType.Double, .vUnitSellPrice, command)
            cmdParameterAdd("@quantityPerBox", DbType.Double, .vQuantityPerBox, command)
            cmdParameterAdd("@minQty", DbType.Double, .vMinQty, command)
            cmdParameterAdd("@expectReceivedQt", DbType.Double, .vExpectReceivedQt, command)
            cmdParameterAdd("@unitName", DbType.String, .vUnitName, command)
            ' lastUpdateTime is always stamped with the local clock at insert time, not taken from
            ' the object.
            cmdParameterAdd("@lastUpdateTime", DbType.DateTime, Date.Now, command)
            cmdParameterAdd("@markUpPercentageInStock", DbType.Double, .vMarkUpPercentageInStock, command)
            cmdParameterAdd("@boxUnitName", DbType.String, .vBoxUnitName, command)
            cmdParameterAdd("@storeID", DbType.String, .vStoreID, command)
            cmdParameterAdd("@caseCost", DbType.Double, .vCaseCost, command)
            cmdParameterAdd("@maxQty", DbType.Double, .vMaxQty, command)
            cmdParameterAdd("@status", DbType.Int32, .vStatus, command)
            cmdParameterAdd("@roundToCaseInt", DbType.Int32, .vRoundToCaseInt, command)
            cmdParameterAdd("@parentIngredientItemID", DbType.String, .vParentIngredientItemID, command)
            cmdParameterAdd("@predictedSalesQty", DbType.Double, .vPredictedSalesQty, command)
            ' The Boolean is sent as DbType.Boolean. getInvIngredient reads it back by comparing
            ' against 0.
            cmdParameterAdd("@isUsePredicted", DbType.Boolean, .vIsUsePredicted, command)

        End With

        command.CommandText = htmlString.ToString

        Dim oldConnectionState As ConnectionState = connection.State
        Try
            If connection.State = ConnectionState.Closed Then
                connection.Open()
            End If

            qualifyParameterDBCommand(command)

            ' A plain INSERT ... VALUES adds one row, so the zero-count branch is a guard.
            ' Failures mostly arrive as exceptions.
            If command.ExecuteNonQuery = 0 Then
                Return False
            Else
                Return True

            End If

        Catch ex As Exception
            displayError(ex, errorType.sql, True, "", True)
            Return False
        Finally
            If oldConnectionState = ConnectionState.Closed Then
                connection.Close()
            End If

        End Try


    End Function

    ''' <summary>
    ''' Overwrites every stored field of the invIngredient row matching vID, and also vStoreID when
    ''' that is set. Returns True only if at least one row changed.
    ''' </summary>
    Public Function updateInvIngredientItem(initInvIngredient As invIngredient) As Boolean


        Dim htmlString As New StringBuilder

#Region "assign value"


        Dim connection As DbConnection = DBfactory.CreateConnection
        connection.ConnectionString = invConString
        Dim command As DbCommand = connection.CreateCommand()
        command.CommandType = CommandType.Text
        command.Connection = connection
#End Region
        htmlString.AppendLine(" UPDATE [inventoryPos].[dbo].[invIngredient]")
        htmlString.AppendLine(" SET [name1] = ?")
        htmlString.AppendLine(" ,[name2] = ?")
        htmlString.AppendLine(" ,[familyGroup] = ?")
        htmlString.AppendLine(" ,[category] = ?")
        htmlString.AppendLine(" ,[unitCost] = ?")
        htmlString.AppendLine(" ,[unitSellPrice] = ?")
        htmlString.AppendLine(" ,[quantityPerBox] = ?")
        ' storeID appears both in SET and, when not empty, in the WHERE filter below, so an update
        ' cannot move a row to a different store.
        htmlString.AppendLine(" ,minQty =?,expectReceivedQt = ?,unitName = ?,lastUpdateTime = ?,markUpPercentageInStock = ?,boxUnitName = ?,storeID = ?")
        htmlString.AppendLine(" ,[caseCost] = ?,[maxQty] = ?,[status] = ?,[roundToCaseInt] = ?,[parentIngredientItemID] = ?,[predictedSalesQty] = ?,[isUsePredicted] = ?")
        ' This WHERE line is appended last on purpose, so the optional store condition added below
        ' can be tacked straight onto it.
        htmlString.AppendLine(" WHERE [ID] = ?")

        With initInvIngredient


            cmdParameterAdd("@name1", DbType.String, .vName(0), command)
            cmdParameterAdd("@name2", DbType.String, .vName(1), command)
            cmdParameterAdd("@familyGroup", DbType.String, .vFamilyGroup, command)
            cmdParameterAdd("@category", DbType.String, .vCategory, command)
            cmdParameterAdd("@unitCost", DbType.Double, .vUnitCost, command)
            cmdParameterAdd("@unitSellPrice", DbType.Double, .vUnitSellPrice, command)
            cmdParameterAdd("@quantityPerBox", DbType.Double, .vQuantityPerBox, command)
            cmdParameterAdd("@minQty", DbType.Double, .vMinQty, command)
            cmdParameterAdd("@expectReceivedQt", DbType.Double, .vExpectReceivedQt, command)
            cmdParameterAdd("@unitName", DbType.String, .vUnitName, command)
            ' lastUpdateTime is refreshed to Date.Now on every update, whatever the object holds.
            cmdParameterAdd("@lastUpdateTime", DbType.DateTime, Date.Now, command)
            cmdParameterAdd("@markUpPercentageInStock", DbType.Double, .vMarkUpPercentageInStock, command)
            cmdParameterAdd("@boxUnitName", DbType.String, .vBoxUnitName, command)
            cmdParameterAdd("@storeID", DbType.String, .vStoreID, command)
            cmdParameterAdd("@caseCost", DbType.Double, .vCaseCost, command)
            cmdParameterAdd("@maxQty", DbType.Double, .vMaxQty, command)
            cmdParameterAdd("@status", DbType.Int32, .vStatus, command)
            cmdParameterAdd("@roundToCaseInt", DbType.Int32, .vRoundToCaseInt, command)
            cmdParameterAdd("@parentIngredientItemID", DbType.String, .vParentIngredientItemID, command)
            cmdParameterAdd("@predictedSalesQty", DbType.Double, .vPredictedSalesQty, command)
            cmdParameterAdd("@isUsePredicted", DbType.Boolean, .vIsUsePredicted, command)

            ' The ID parameter follows the 21 SET values, matching the ? in WHERE [ID] = ?. The
            ' position decides the binding, not the name.
            cmdParameterAdd("@ID", DbType.String, .vID, command)

            ' With vStoreID = "S1", the text ends in WHERE [ID] = ? and [storeID] = ? with 23
            ' parameters. The match then needs both ID and store, so the same ID under store "S2"
            ' is left alone. An empty vStoreID matches by ID alone and can update that ID in every
            ' store.
            If initInvIngredient.vStoreID <> "" Then
                htmlString.AppendLine(" and [storeID] = ?")
                ' The name @storeID1 keeps this parameter apart from the @storeID already bound
                ' for the SET clause.
                cmdParameterAdd("@storeID1", DbType.String, .vStoreID, command)
            End If


        End With

        command.CommandText = htmlString.ToString

        Dim oldConnectionState As ConnectionState = connection.State
        Try
            If connection.State = ConnectionState.Closed Then
                connection.Open()
            End If

            qualifyParameterDBCommand(command)

            ' Zero rows means no matching ID, or the ID exists under a different store. The caller
            ' gets False in either case.
            If command.ExecuteNonQuery = 0 Then
                Return False
            Else
                Return True

            End If

        Catch ex As Exception
            displayError(ex, errorType.sql, True, "", True)
            Return False
        Finally
            If oldConnectionState = ConnectionState.Closed Then
                connection.Close()
            End If

        End Try


    End Function

    ''' <summary>
    ''' Deletes the ingredient row or rows with this ID across all stores. Returns False when
    ''' nothing matched or the delete threw.
    ''' </summary>
    Public Function deleteInvIngredientItem(initID As String) As Boolean

        Dim htmlString As New StringBuilder

#Region "assign value"


        Dim connection As DbConnection = DBfactory.CreateConnection
        connection.ConnectionString = invConString
        Dim command As DbCommand = connection.CreateCommand()
        command.CommandType = CommandType.Text
        command.Connection = connection
#End Region
        htmlString.AppendLine("DELETE FROM [inventoryPos].[dbo].[invIngredient] " &
                                    " WHERE ID = ?")
        cmdParameterAdd("@ID", DbType.String, initID, command)


        command.CommandText = htmlString.ToString

        Dim oldConnectionState As ConnectionState = connection.State
        Try
            If connection.State = ConnectionState.Closed Then
                connection.Open()
            End If

            qualifyParameterDBCommand(command)

            ' The count covers every store, so True means at least one row went, possibly several.
            If command.ExecuteNonQuery = 0 Then
                Return False
            Else
                Return True

            End If

        Catch ex As Exception
            displayError(ex, errorType.sql, True, "", True)
            Return False
        Finally
            If oldConnectionState = ConnectionState.Closed Then
                connection.Close()
            End If

        End Try

    End Function

    ''' <summary>
    ''' Deletes every ingredient row belonging to one store.
    ''' </summary>
    Public Function deleteInvIngredientItemByStoreID(initStoreID As String) As Boolean

        Dim htmlString As New StringBuilder

#Region "assign value"


        Dim connection As DbConnection = DBfactory.CreateConnection
        connection.ConnectionString = invConString
        Dim command As DbCommand = connection.CreateCommand()
        command.CommandType = CommandType.Text
        command.Connection = connection
#End Region
        htmlString.AppendLine("DELETE FROM [inventoryPos].[dbo].[invIngredient] " &
                                    " WHERE storeID = ?")
        ' The parameter is named @ID but is bound to the single ? in WHERE storeID = ?, which is
        ' all that matters positionally.
        cmdParameterAdd("@ID", DbType.String, initStoreID, command)


        command.CommandText = htmlString.ToString

        Dim oldConnectionState As ConnectionState = connection.State
        Try
            If connection.State = ConnectionState.Closed Then
                connection.Open()
            End If

            qualifyParameterDBCommand(command)
            ' The row count is ignored: a store with no ingredients still returns True. Only an
            ' exception produces False.
            command.ExecuteNonQuery()
            Return True

        Catch ex As Exception
            displayError(ex, errorType.sql, True, "", True)
            Return False
        Finally
            If oldConnectionState = ConnectionState.Closed Then
                connection.Close()
            End If

        End Try

    End Function

    ''' <summary>
    ''' Checks whether an ingredient ID exists, optionally only within one store. Returns False both
    ''' for "not found" and for a query error, which is reported through displayError.
    ''' </summary>
    Public Function isInvIngredientExist(initID As String, Optional initStoreID As String = "") As Boolean

        Dim htmlString As New StringBuilder
        Dim returnValue As Boolean
        Dim readerInvIng As New inventoryItem

#Region "assign value"


        Dim connection As DbConnection = DBfactory.CreateConnection
        connection.ConnectionString = invConString
        Dim command As DbCommand = connection.CreateCommand()
        command.CommandType = CommandType.Text
        command.Connection = connection
        Dim reader As DbDataReader
#End Region

        htmlString.Append("SELECT [ID] FROM [inventoryPos].[dbo].[invIngredient] where ID = ?")
        cmdParameterAdd("@ID", DbType.String, initID, command)
        ' An empty initStoreID, the default, leaves the store filter off, so the answer is True if
        ' the ID exists in any store.
        If initStoreID <> "" Then
            htmlString.Append(" and storeID = ?")
            cmdParameterAdd("@storeID", DbType.String, initStoreID, command)
        End If
        command.CommandText = htmlString.ToString

        Dim oldConnectionState As ConnectionState = connection.State
        Try
            If connection.State = ConnectionState.Closed Then
                connection.Open()
            End If

            qualifyParameterDBCommand(command)

            reader = command.ExecuteReader(CommandBehavior.Default)
            ' Only whether any row came back matters. The ID column itself is never read.
            While reader.Read

                returnValue = True

            End While
            reader.Close()

        Catch ex As Exception
            Dim readerInvenItem As New inventoryItem
            displayError(ex, errorType.sql, True, "", True)
        Finally
            If oldConnectionState = ConnectionState.Closed Then
                connection.Close()
            End If

        End Try

        Return returnValue
    End Function

    ''' <summary>
    ''' Loads one ingredient by ID, optionally limited to a store. Returns a freshly constructed
    ''' invIngredient when nothing matches or the read fails, so callers must check its fields, such
    ''' as vID, rather than test for Nothing.
    ''' </summary>
    Public Function getInvIngredient(initID As String,
                                Optional initIsShowMsg As Boolean = True,
                                Optional initStoreID As String = "") _
                                As invIngredient

        Dim htmlString As New StringBuilder
        Dim readInvIngredient As New invIngredient

#Region "assign value"


        Dim connection As DbConnection = DBfactory.CreateConnection
        connection.ConnectionString = invConString
        Dim command As DbCommand = connection.CreateCommand()
        command.CommandType = CommandType.Text
        command.Connection = connection
#End Region

        ' SELECT * is used so the optional columns read below can be probed one by one. A name the
        ' result set lacks makes the reader indexer throw.
        htmlString.Append("SELECT * FROM [inventoryPos].[dbo].[invIngredient] where ID = ?")
        cmdParameterAdd("@ID", DbType.String, initID, command)
        ' Without a store filter, an ID present in several stores returns several rows, and the
        ' loop keeps the last one.
        If initStoreID <> "" Then
            htmlString.Append(" and storeID = ?")
            cmdParameterAdd("@storeID", DbType.String, initStoreID, command)
        End If
        command.CommandText = htmlString.ToString

        Dim reader As DbDataReader
        Dim oldConnectionState As ConnectionState = connection.State
        Try
            If connection.State = ConnectionState.Closed Then
                connection.Open()
            End If

            qualifyParameterDBCommand(command)

            reader = command.ExecuteReader(CommandBehavior.Default)
            While reader.Read

                With readInvIngredient
                    .vID = reader("ID").ToString
                    .vCategory = reader("category").ToString
                    .vFamilyGroup = reader("familyGroup").ToString
                    .vName(0) = reader("name1").ToString
                    .vName(1) = reader("name2").ToString
                    ' Numeric columns go through valDB with 0 as the second argument before being
                    ' assigned.
                    .vQuantityPerBox = valDB(reader("quantityPerBox"), 0)
                    .vUnitCost = valDB(reader("unitCost"), 0)
                    .vUnitSellPrice = valDB(reader("unitSellPrice"), 0)
                    .vMinQty = valDB(reader("minQty"), 0)
                    .vExpectReceivedQt = valDB(reader("expectReceivedQt"), 0)
                    ' Each of these small Try blocks swallows the error on its own, so a missing
                    ' or unconvertible column leaves that field at its default while the rest of
                    ' the row still loads.
                    Try
                        .vUnitName = reader("unitName").ToString
                    Catch ex As Exception

                    End Try
                    Try
                        ' Both lastUpdateTime and sychroTime feed vSychroTime. If both columns
                        ' exist, sychroTime wins because it is read second. If neither assignment
                        ' succeeds, the field keeps its default.
                        .vSychroTime = reader("lastUpdateTime")
                    Catch ex As Exception

                    End Try
                    Try
                        .vSychroTime = reader("sychroTime")
                    Catch ex As Exception

                    End Try
                    ' inStock is read here without its own guard, so a result without that column
                    ' aborts the whole read and falls into the outer Catch.
                    .vInStock = valDB(reader("inStock"), 0)
                    .vMarkUpPercentageInStock = valDB(reader("markUpPercentageInStock"), 0)
                    .vBoxUnitName = reader("boxUnitName").ToString
                    .vStoreID = reader("storeID").ToString
                    .vCaseCost = valDB(reader("caseCost"), 0)
                    ' status and roundToCaseInt are stored as Int32 on write, so they are narrowed
                    ' back with CInt after valDB.
                    .vStatus = CInt(valDB(reader("status"), 0))
                    .vMaxQty = valDB(reader("maxQty"), 0)
                    .vRoundToCaseInt = CInt(valDB(reader("roundToCaseInt"), 0))
                    .vParentIngredientItemID = reader("parentIngredientItemID").ToString
                    .vPredictedSalesQty = valDB(reader("predictedSalesQty"), 0)
                    ' Any non-zero stored value reads as True. A value of 1 gives True, and 0, or
                    ' whatever valDB yields for an empty field, gives False.
                    .vIsUsePredicted = valDB(reader("isUsePredicted"), 0) <> 0

                End With
            End While
            reader.Close()

        Catch ex As Exception
            ' Replacing the object drops any fields already filled from a row that failed partway,
            ' so the caller never sees a half-loaded ingredient.
            readInvIngredient = New invIngredient() ' read nothing
            ' initIsShowMsg is passed in both flag positions, so turning the message off also
            ' changes the last displayError argument, which the other methods always pass as True.
            displayError(ex, errorType.sql, initIsShowMsg, "", initIsShowMsg)
        Finally
            If oldConnectionState = ConnectionState.Closed Then
                connection.Close()
            End If

        End Try


        Return readInvIngredient
    End Function

#End Region

End Class

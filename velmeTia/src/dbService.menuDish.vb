' Maintains menu data in the restaurantPos database: existence checks for food types, dishes and
' sub-dishes, an insert-or-update for food types, a full insert and update of a dish row, and a
' read and write of a dish's out-of-stock flag. Each method builds its own connection from
' DBfactory and rstConString and binds values through cmdParameterAdd against positional ?
' markers. It then calls qualifyParameterDBCommand just before executing and closes the connection
' in Finally. Failures go to displayError and come back as False, so callers cannot tell a
' database error from a missing or unchanged row. saveFoodType relies on isFoodTypeExist to choose
' between update and insert.
Imports velmeTia.defineVariable
Imports System.Data.Common
Imports System.Net.Mail
Partial Public Class dbService

    ''' <summary>
    ''' Returns True when at least one menuFoodType row has the given ID. The result starts as the
    ''' Boolean default False, so both "no rows" and a failed query yield False. isShowMsgWindows is
    ''' passed through to displayError on failure.
    ''' </summary>
    Public Function isFoodTypeExist(ByVal initFoodTypeID As String, Optional ByVal isShowMsgWindows As Boolean = True) As Boolean
        Dim strSqlStatement As New System.Text.StringBuilder
        Dim tempStoreInfo As New storeInfo
        ' Each call creates its own connection from the shared factory and connection string, so
        ' nothing is shared between calls and no transaction spans them.
        Dim connection As DbConnection = Me.DBfactory.CreateConnection()
        connection.ConnectionString = Me.rstConString
        Dim command As DbCommand = connection.CreateCommand
        command.CommandType = CommandType.Text
        command.Connection = connection

        Dim reader As DbDataReader
        strSqlStatement.Append("SELECT [foodTypeID] FROM [restaurantPos].[dbo].[menuFoodType] WHERE [foodTypeID] = ?")
        ' The ? marker takes the parameter added in the same position, so keep exactly one
        ' cmdParameterAdd per marker, in marker order.
        cmdParameterAdd("@foodTypeID", DbType.String, initFoodTypeID, command)
        command.CommandText = strSqlStatement.ToString

        ' The state is recorded before opening so that Finally closes only a connection this
        ' method opened. A freshly created connection starts Closed, so here it is always opened
        ' and then closed again.
        Dim oldConnectionState As ConnectionState = connection.State
        Try
            If (connection.State() = ConnectionState.Closed) Then

                connection.Open()
            End If

            ' Called once the text and parameters are set and the connection is open, immediately
            ' before execution; every method in this file keeps that same order.
            qualifyParameterDBCommand(command)
            reader = command.ExecuteReader(CommandBehavior.Default)
            ' Any row sets the result. The loop reads every match, but the answer is only present
            ' or absent.
            While reader.Read
                isFoodTypeExist = True
            End While
            reader.Close()

        Catch ex As Exception
            ' Resetting here matters when an error occurs after a row was already read: the caller
            ' then sees False, not a partial True.
            isFoodTypeExist = False
            displayError(ex, errorType.sql, isShowMsgWindows, "", isShowMsgWindows)

        Finally
            ' Runs on every exit path, including an exception, so the connection is closed before
            ' the result reaches the caller.
            If oldConnectionState = ConnectionState.Closed Then
                connection.Close()

            End If
        End Try
    End Function
    ''' <summary>
    ''' Insert-or-update keyed on vFoodTypeID: an existing ID goes to updateFoodType, otherwise to
    ''' addNewFoodType. The result stays False unless the chosen call returns True. Because
    ''' isFoodTypeExist also returns False when its query fails (showing its error window by
    ''' default), a lookup error sends the record down the insert path.
    ''' </summary>
    Public Function saveFoodType(ByVal initMenuFoodType As menuFoodType) As Boolean
        If isFoodTypeExist(initMenuFoodType.vFoodTypeID) = True Then
            If updateFoodType(initMenuFoodType) = True Then
                saveFoodType = True
            End If
        Else
            If addNewFoodType(initMenuFoodType, True) = True Then
                saveFoodType = True

            End If
        End If
    End Function
    ''' <summary>
    ''' Same lookup pattern as isFoodTypeExist, against menuDish.dishID. Errors always go to
    ''' displayError with True for both flags, and the caller has no parameter to change that.
    ''' </summary>
    Public Function isMenuDishExist(ByVal initID As String) As Boolean
        Dim strSqlStatement As New System.Text.StringBuilder
        Dim tempStoreInfo As New storeInfo
        Dim connection As DbConnection = Me.DBfactory.CreateConnection()
        connection.ConnectionString = Me.rstConString
        Dim command As DbCommand = connection.CreateCommand
        command.CommandType = CommandType.Text
        command.Connection = connection

        Dim reader As DbDataReader
        strSqlStatement.Append("SELECT [dishID] FROM [restaurantPos].[dbo].[menuDish] where dishID = ?")
        cmdParameterAdd("@dishID", DbType.String, initID, command)
        command.CommandText = strSqlStatement.ToString

        Dim oldConnectionState As ConnectionState = connection.State
        Try
            If (connection.State() = ConnectionState.Closed) Then

                connection.Open()
            End If

            qualifyParameterDBCommand(command)
            reader = command.ExecuteReader(CommandBehavior.Default)
            While reader.Read
                isMenuDishExist = True
            End While
            reader.Close()

        Catch ex As Exception
            isMenuDishExist = False
            displayError(ex, errorType.sql, True, "", True)

        Finally
            If oldConnectionState = ConnectionState.Closed Then
                connection.Close()

            End If
        End Try
    End Function
    ''' <summary>
    ''' Reads one dish's stock flags. The return value is isOutOfStock, and as a side effect
    ''' initMenuDish.vIsInventory is overwritten from the same row. If no row matches, it returns
    ''' False and leaves initMenuDish unchanged.
    ''' </summary>
    Public Function isMenuDishOutOfStock(ByVal initID As String, ByRef initMenuDish As menuDish) As Boolean
        Dim strSqlStatement As New System.Text.StringBuilder
        Dim tempStoreInfo As New storeInfo
        Dim connection As DbConnection = Me.DBfactory.CreateConnection()
        connection.ConnectionString = Me.rstConString
        Dim command As DbCommand = connection.CreateCommand
        command.CommandType = CommandType.Text
        command.Connection = connection

        Dim reader As DbDataReader
        ' Only the two flag columns are selected; nothing else from the dish row is loaded into
        ' initMenuDish.
        strSqlStatement.Append("SELECT isInventory,isOutOfStock FROM [restaurantPos].[dbo].[menuDish] where dishID = ?")
        cmdParameterAdd("@dishID", DbType.String, initID, command)
        command.CommandText = strSqlStatement.ToString

        Dim oldConnectionState As ConnectionState = connection.State
        Try
            If (connection.State() = ConnectionState.Closed) Then

                connection.Open()
            End If

            qualifyParameterDBCommand(command)
            reader = command.ExecuteReader(CommandBehavior.Default)
            While reader.Read
                ' valDB is given 0 as its fallback, and any result other than 0 counts as True.
                ' For example, a stored isOutOfStock of 1 returns True and 0 returns False. If
                ' several rows matched, the last one read wins for both flags.
                isMenuDishOutOfStock = IIf(valDB(reader("isOutOfStock"), 0) = 0, False, True)
                initMenuDish.vIsInventory = IIf(valDB(reader("isInventory"), 0) = 0, False, True)
            End While
            reader.Close()

        Catch ex As Exception
            isMenuDishOutOfStock = False
            ' The result is forced to False here even if a row had already set it to True before
            ' the error.
            displayError(ex, errorType.sql, True, "", True)

        Finally
            If oldConnectionState = ConnectionState.Closed Then
                connection.Close()

            End If
        End Try
    End Function
    ''' <summary>
    ''' Sets isOutOfStock for one dishID. Returns True when the update touched at least one row, and
    ''' False when none matched or the statement failed.
    ''' </summary>
    Public Function updateMenuDishOutOfStock(ByVal initID As String, ByRef initMenuDish As menuDish, ByVal initIsOutStock As Boolean) As Boolean
        Dim strSqlStatement As New System.Text.StringBuilder

        Dim connection As DbConnection = Me.DBfactory.CreateConnection()
        connection.ConnectionString = Me.rstConString
        Dim command As DbCommand = connection.CreateCommand
        command.CommandType = CommandType.Text
        command.Connection = connection

        ' The table is named without database and schema, so it resolves against the connection's
        ' default database and schema, unlike the fully qualified names elsewhere in this file.
        strSqlStatement.Append("UPDATE [menuDish] SET [isOutOfStock] = ? WHERE [dishID] = ?")


        ' Parameters follow the order of the ? markers: the new flag first, then the dishID for
        ' the WHERE clause. Swapping these two calls would bind the ID to the flag column.
        cmdParameterAdd("@isOutStock", DbType.Boolean, initIsOutStock, command)

        cmdParameterAdd("@dishID", DbType.String, initID, command)
        command.CommandText = strSqlStatement.ToString

        Dim oldConnectionState As ConnectionState = connection.State
        Try
            If (connection.State() = ConnectionState.Closed) Then

                connection.Open()
            End If

            qualifyParameterDBCommand(command)

            ' Zero affected rows means no dish has this ID. Any other count, including more than
            ' one, is reported as success.
            If command.ExecuteNonQuery() = 0 Then
                Return False
            Else
                Return True
            End If

        Catch ex As Exception
            displayError(ex, errorType.sql, True, "", True)
            Return False

        Finally
            ' Finally still runs after the Return statements inside Try, so the connection is
            ' closed on success as well as on failure.
            If oldConnectionState = ConnectionState.Closed Then
                connection.Close()

            End If
        End Try
    End Function

    ''' <summary>
    ''' Inserts one full menuDish row from initMenuDish and returns True only when exactly one row
    ''' is inserted. isShowMsgWindows controls only the third displayError argument. No existence
    ''' check is made here, so callers choose between this and updateMenuDish themselves, for
    ''' example by calling isMenuDishExist first.
    ''' </summary>
    Public Function addMenuDish(ByVal initMenuDish As menuDish, Optional ByVal isShowMsgWindows As Boolean = True) As Boolean
        Dim strSqlStatement As New System.Text.StringBuilder

        Dim connection As DbConnection = Me.DBfactory.CreateConnection()
        connection.ConnectionString = Me.rstConString
        Dim command As DbCommand = connection.CreateCommand
        command.CommandType = CommandType.Text
        command.Connection = connection

        ' The column list names 62 columns and VALUES carries one ? per column. The
        ' cmdParameterAdd calls below must stay in exactly this column order: a column added or
        ' moved in one place and not the other shifts every later value into the wrong column.
        strSqlStatement.Append("INSERT INTO [restaurantPos].[dbo].[menuDish]")
        strSqlStatement.Append(" ([dishID],[menuNo],[abbr],[name1],[name2]")
        strSqlStatement.Append(" ,[smallPrice],[mediumPrice],[largePrice],[lunchPrice],[comboPrice]")
        strSqlStatement.Append(",[normalPrice],[introduction],[foodTypeID],[image]")
        strSqlStatement.Append(" ,[color],[foodType],[defaultSize],[printToWhere],[position]")
        strSqlStatement.Append(" ,[rollPrice] ,[handRollPrice],[sushiPrice],[sashimiPrice],[chefPrice],[isAutoAccessory],[isSelectAccessorySize],[numberOfAccessory]")
        strSqlStatement.Append(" ,[isAutoRequest],[isSelectRequestSize],[numberOfRequest],[isOpenPrice],[isScaleItem],[defaultAccessorySize]")
        strSqlStatement.Append(" ,[strItemDiscount],[enableItemDiscount],[enableItemScheduleDiscount],[taxID],[accessoryFT],[requestFt],[isInventory],[cookingStyleFt]")
        strSqlStatement.Append("  ,[isUseAdvancePrice],[strAdvancePrice],[storeID],[lastUpdateTime],[isWebOrder],[isSpicy],[isAutoDish],[typeDish],[autoDishFtID],[numOfAutoDish],[xmlDish],[typeDishGroup],[displayName],[isUsedDefaultPrice],[linkToAnotherFoodType],[netWeight],[unitForItem],[displayName2],[isOutOfStock],[groupDisc],[inActive])")
        strSqlStatement.Append("VALUES(?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?)")
        ' vItemID supplies dishID, the key that isMenuDishExist and updateMenuDish look up.
        cmdParameterAdd("@dishID", DbType.String, initMenuDish.vItemID, command)
        cmdParameterAdd("@menuNo", DbType.String, initMenuDish.vMenuNo, command)
        cmdParameterAdd("@abbr", DbType.String, initMenuDish.vAbbr, command)
        cmdParameterAdd("@name1", DbType.String, initMenuDish.vDishName(0), command)
        cmdParameterAdd("@name2", DbType.String, initMenuDish.vDishName(1), command)
        ' vDishPrice is indexed by price slot: 0 small, 1 medium, 2 large, 3 lunch, 4 combo, 5
        ' normal, then 6 roll through 10 chef further down. The array therefore needs at least 11
        ' entries, and vDishName needs at least 2.
        cmdParameterAdd("@smallPrice", DbType.Double, initMenuDish.vDishPrice(0), command)
        cmdParameterAdd("@mediumProce", DbType.Double, initMenuDish.vDishPrice(1), command)
        cmdParameterAdd("@largePrice", DbType.Double, initMenuDish.vDishPrice(2), command)
        cmdParameterAdd("@lunchPrice", DbType.Double, initMenuDish.vDishPrice(3), command)
        cmdParameterAdd("@comboPrice", DbType.Double, initMenuDish.vDishPrice(4), command)
        cmdParameterAdd("@normalPrice", DbType.Double, initMenuDish.vDishPrice(5), command)
        cmdParameterAdd("@introduction", DbType.String, initMenuDish.vIntroduction, command)
        cmdParameterAdd("@foodTypeID", DbType.String, initMenuDish.vFoodTypeID, command)
        cmdParameterAdd("@image", DbType.String, initMenuDish.vImage, command)
        cmdParameterAdd("@color", DbType.String, initMenuDish.vColor, command)
        cmdParameterAdd("@foodType", DbType.String, initMenuDish.vFoodType, command)
        cmdParameterAdd("@defaultSize", DbType.Int32, initMenuDish.vDefaultSize, command)
        cmdParameterAdd("@printToWhere", DbType.Int32, initMenuDish.vPrintToWhere, command)
        cmdParameterAdd("@position", DbType.Int32, initMenuDish.vPosition, command)

        cmdParameterAdd("@rollPrice", DbType.Double, initMenuDish.vDishPrice(6), command)
        cmdParameterAdd("@handRollPrice", DbType.Double, initMenuDish.vDishPrice(7), command)
        cmdParameterAdd("@sushiPrice", DbType.Double, initMenuDish.vDishPrice(8), command)
        cmdParameterAdd("@sashimiPrice", DbType.Double, initMenuDish.vDishPrice(9), command)
        cmdParameterAdd("@chefPrice", DbType.Double, initMenuDish.vDishPrice(10), command)

        cmdParameterAdd("@isAutoAccessory", DbType.Boolean, initMenuDish.vIsAutoAccessory, command)
        cmdParameterAdd("@isSelectAccessorySize", DbType.Boolean, initMenuDish.vIsSelectAccessorySize, command)
        cmdParameterAdd("@numberOfAccessory", DbType.Int32, initMenuDish.vNumberOfAccessory, command)
        cmdParameterAdd("@isAutoRequest", DbType.Boolean, initMenuDish.vIsAutoRequest, command)
        cmdParameterAdd("@isSelectRequestSize", DbType.Boolean, initMenuDish.vIsSelectRequestSize, command)
        cmdParameterAdd("@numberOfRequest", DbType.Int32, initMenuDish.vNumberOfRequest, command)
        cmdParameterAdd("@isOpenPrice", DbType.Boolean, initMenuDish.vIsOpenPrice, command)
        cmdParameterAdd("@isScaleItem", DbType.Boolean, initMenuDish.vIsScaleItem, command)

        cmdParameterAdd("@defaultAccessorySize", DbType.Int32, initMenuDish.vDefaultAccessorySize, command)
        cmdParameterAdd("@strItemDiscount", DbType.String, initMenuDish.vStrItemDiscount, command)
        cmdParameterAdd("@enableItemDiscount", DbType.Boolean, initMenuDish.vEnableItemDiscount, command)
        cmdParameterAdd("@enableItemScheduleDiscount", DbType.Boolean, initMenuDish.vEnableItemScheduleDiscount, command)
        cmdParameterAdd("@taxID", DbType.String, initMenuDish.vTaxID, command)
        cmdParameterAdd("@accessoryFT", DbType.String, initMenuDish.vAccessoryFT, command)

        cmdParameterAdd("@requestFt", DbType.String, initMenuDish.vRequestFT, command)
        cmdParameterAdd("@isInventory", DbType.Boolean, initMenuDish.vIsInventory, command)
        cmdParameterAdd("@cookingStyleFt", DbType.String, initMenuDish.vCookingStyleFt, command)
        cmdParameterAdd("@isUseAdvancePrice", DbType.Boolean, initMenuDish.vIsUseAdvancePrice, command)
        cmdParameterAdd("@strAdvancePrice", DbType.String, initMenuDish.vStrAdvancePrice, command)
        cmdParameterAdd("@storeID", DbType.String, initMenuDish.vStoreID, command)
        ' lastUpdateTime is stamped from the local clock when the command is built, not taken from
        ' initMenuDish.
        cmdParameterAdd("@lastUpdateTime", DbType.DateTime, DateTime.Now, command)
        cmdParameterAdd("@isWebOrder", DbType.Boolean, initMenuDish.vIsWebOrder, command)
        cmdParameterAdd("@isSpicy", DbType.Boolean, initMenuDish.vIsSpicy, command)

        cmdParameterAdd("@isAutoDish", DbType.Boolean, initMenuDish.vIsAutoDish, command)
        cmdParameterAdd("@typeDish", DbType.Int32, initMenuDish.vTypeDish, command)
        cmdParameterAdd("@autoDishFtID", DbType.String, initMenuDish.vAutoDishFtID, command)
        cmdParameterAdd("@numOfAutoDish", DbType.Int32, initMenuDish.vNumOfAutoDish, command)
        cmdParameterAdd("@xmlDish", DbType.String, initMenuDish.vXmlDish, command)
        cmdParameterAdd("@typeDishGroup", DbType.Int32, initMenuDish.vTypeDishGroup, command)

        cmdParameterAdd("@displayName", DbType.String, initMenuDish.vDisplayName, command)
        cmdParameterAdd("@isUsedDefaultPrice", DbType.Boolean, initMenuDish.vIsUseDefaultPrice, command)

        cmdParameterAdd("@linkToAnotherFoodType", DbType.String, initMenuDish.vLinkToAnotherFoodType, command)
        cmdParameterAdd("@netWeight", DbType.Double, initMenuDish.vNetWeight, command)
        cmdParameterAdd("@unitForItem", DbType.String, initMenuDish.vUnitForItem, command)
        cmdParameterAdd("@displayName2", DbType.String, initMenuDish.vDisplayName2, command)

        cmdParameterAdd("@isOutOfStock", DbType.Boolean, initMenuDish.vIsOutOfStock, command)
        cmdParameterAdd("@groupDisc", DbType.Int32, initMenuDish.vGroupDisc, command)
        cmdParameterAdd("@inActive", DbType.Boolean, initMenuDish.vInActive, command)

        command.CommandText = strSqlStatement.ToString

        Dim oldConnectionState As ConnectionState = connection.State
        Try
            If (connection.State() = ConnectionState.Closed) Then

                connection.Open()
            End If

            qualifyParameterDBCommand(command)

            ' Success requires exactly one affected row. Any exception lands in Catch and returns
            ' False.
            If command.ExecuteNonQuery() = 1 Then
                Return True
            Else
                Return False
            End If

        Catch ex As Exception
            displayError(ex, errorType.sql, isShowMsgWindows, "", True)
            Return False

        Finally
            If oldConnectionState = ConnectionState.Closed Then
                connection.Close()

            End If
        End Try
    End Function
    ''' <summary>
    ''' Overwrites every stored column of the dish identified by vItemID with the values in
    ''' initMenuDish, so fields left at their defaults on the object replace stored data. Returns
    ''' True only when exactly one row changes. A missing dishID gives False without any error
    ''' message.
    ''' </summary>
    Public Function updateMenuDish(ByVal initMenuDish As menuDish) As Boolean
        Dim strSqlStatement As New System.Text.StringBuilder

        Dim connection As DbConnection = Me.DBfactory.CreateConnection()
        connection.ConnectionString = Me.rstConString
        Dim command As DbCommand = connection.CreateCommand
        command.CommandType = CommandType.Text
        command.Connection = connection

        ' The SET list mirrors the insert's columns minus dishID, in the same order, and dishID
        ' moves to the WHERE clause. The parameter calls below follow that order, ending with
        ' dishID.
        strSqlStatement.Append("UPDATE [restaurantPos].[dbo].[menuDish]")
        strSqlStatement.Append(" SET [menuNo] = ? ,[abbr] = ?,[name1] = ?,[name2] =? ,[smallPrice] = ?,[mediumPrice] =?")
        strSqlStatement.Append(",[largePrice] =?,[lunchPrice] =?,[comboPrice] = ?,[normalPrice] =?")
        strSqlStatement.Append(" ,[introduction] = ?,[foodTypeID] = ? ,[image] =?,[color] = ?,[foodType] = ?")
        strSqlStatement.Append(" ,[defaultSize] = ? ,[printToWhere] =? ,[position] = ?")
        strSqlStatement.Append(",[rollPrice] =?,[handRollPrice] = ?,[sushiPrice] = ?,[sashimiPrice] = ?,[chefPrice] = ?")
        strSqlStatement.Append(",[isAutoAccessory] = ?,[isSelectAccessorySize] = ?,[numberOfAccessory] =?")
        strSqlStatement.Append(",[isAutoRequest] = ? ,[isSelectRequestSize] = ? ,[numberOfRequest] = ?")
        strSqlStatement.Append(",[isOpenPrice] = ? ,[isScaleItem] = ?,[defaultAccessorySize]= ?")
        strSqlStatement.Append(",[strItemDiscount] = ?,[enableItemDiscount] =?,[enableItemScheduleDiscount] = ?")
        strSqlStatement.Append(",[taxID] =?,[accessoryFT] = ?,[requestFt] = ?,[isInventory] =?,[cookingStyleFt] = ?")
        strSqlStatement.Append(",[isUseAdvancePrice] =?,[strAdvancePrice] = ? ,[storeID] = ?,[lastUpdateTime] = ?")
        strSqlStatement.Append(",[isWebOrder]=?,[isSpicy]=? ,[isAutoDish]=?,[typeDish]=?,[autoDishFtID]=?,[numOfAutoDish]=?,[xmlDish]=? ,[typeDishGroup]= ?,[displayName] =?,[isUsedDefaultPrice] = ?,[linkToAnotherFoodType] = ?")
        strSqlStatement.Append(",[netWeight] =?,[unitForItem] = ?,[displayName2] =? ,[isOutOfStock] = ?,[groupDisc]= ?,[inActive] = ?")
        strSqlStatement.Append(" WHERE [dishID]= ?")
        cmdParameterAdd("@menuNo", DbType.String, initMenuDish.vMenuNo, command)
        cmdParameterAdd("@abbr", DbType.String, initMenuDish.vAbbr, command)
        cmdParameterAdd("@name1", DbType.String, initMenuDish.vDishName(0), command)
        cmdParameterAdd("@name2", DbType.String, initMenuDish.vDishName(1), command)
        cmdParameterAdd("@smallPrice", DbType.Double, initMenuDish.vDishPrice(0), command)
        cmdParameterAdd("@mediumProce", DbType.Double, initMenuDish.vDishPrice(1), command)
        cmdParameterAdd("@largePrice", DbType.Double, initMenuDish.vDishPrice(2), command)
        cmdParameterAdd("@lunchPrice", DbType.Double, initMenuDish.vDishPrice(3), command)
        cmdParameterAdd("@comboPrice", DbType.Double, initMenuDish.vDishPrice(4), command)
        cmdParameterAdd("@normalPrice", DbType.Double, initMenuDish.vDishPrice(5), command)
        cmdParameterAdd("@introduction", DbType.String, initMenuDish.vIntroduction, command)
        cmdParameterAdd("@foodTypeID", DbType.String, initMenuDish.vFoodTypeID, command)
        cmdParameterAdd("@image", DbType.String, initMenuDish.vImage, command)
        cmdParameterAdd("@color", DbType.String, initMenuDish.vColor, command)
        cmdParameterAdd("@foodType", DbType.String, initMenuDish.vFoodType, command)
        cmdParameterAdd("@defaultSize", DbType.Int32, initMenuDish.vDefaultSize, command)
        cmdParameterAdd("@printToWhere", DbType.Int32, initMenuDish.vPrintToWhere, command)
        cmdParameterAdd("@position", DbType.Int32, initMenuDish.vPosition, command)

        cmdParameterAdd("@rollPrice", DbType.Double, initMenuDish.vDishPrice(6), command)
        cmdParameterAdd("@handRollPrice", DbType.Double, initMenuDish.vDishPrice(7), command)
        cmdParameterAdd("@sushiPrice", DbType.Double, initMenuDish.vDishPrice(8), command)
        cmdParameterAdd("@sashimiPrice", DbType.Double, initMenuDish.vDishPrice(9), command)
        cmdParameterAdd("@chefPrice", DbType.Double, initMenuDish.vDishPrice(10), command)

        cmdParameterAdd("@isAutoAccessory", DbType.Boolean, initMenuDish.vIsAutoAccessory, command)
        cmdParameterAdd("@isSelectAccessorySize", DbType.Boolean, initMenuDish.vIsSelectAccessorySize, command)
        cmdParameterAdd("@numberOfAccessory", DbType.Int32, initMenuDish.vNumberOfAccessory, command)
        cmdParameterAdd("@isAutoRequest", DbType.Boolean, initMenuDish.vIsAutoRequest, command)
        cmdParameterAdd("@isSelectRequestSize", DbType.Boolean, initMenuDish.vIsSelectRequestSize, command)
        cmdParameterAdd("@numberOfRequest", DbType.Int32, initMenuDish.vNumberOfRequest, command)
        cmdParameterAdd("@isOpenPrice", DbType.Boolean, initMenuDish.vIsOpenPrice, command)
        cmdParameterAdd("@isScaleItem", DbType.Boolean, initMenuDish.vIsScaleItem, command)

        cmdParameterAdd("@defaultAccessorySize", DbType.Int32, initMenuDish.vDefaultAccessorySize, command)
        cmdParameterAdd("@strItemDiscount", DbType.String, initMenuDish.vStrItemDiscount, command)
        cmdParameterAdd("@enableItemDiscount", DbType.Boolean, initMenuDish.vEnableItemDiscount, command)
        cmdParameterAdd("@enableItemScheduleDiscount", DbType.Boolean, initMenuDish.vEnableItemScheduleDiscount, command)
        cmdParameterAdd("@taxID", DbType.String, initMenuDish.vTaxID, command)
        cmdParameterAdd("@accessoryFT", DbType.String, initMenuDish.vAccessoryFT, command)

        cmdParameterAdd("@requestFt", DbType.String, initMenuDish.vRequestFT, command)
        cmdParameterAdd("@isInventory", DbType.Boolean, initMenuDish.vIsInventory, command)
        cmdParameterAdd("@cookingStyleFt", DbType.String, initMenuDish.vCookingStyleFt, command)
        cmdParameterAdd("@isUseAdvancePrice", DbType.Boolean, initMenuDish.vIsUseAdvancePrice, command)
        cmdParameterAdd("@strAdvancePrice", DbType.String, initMenuDish.vStrAdvancePrice, command)
        cmdParameterAdd("@storeID", DbType.String, initMenuDish.vStoreID, command)
        ' Each update refreshes lastUpdateTime to the current local time, whatever the object
        ' holds.
        cmdParameterAdd("@lastUpdateTime", DbType.DateTime, DateTime.Now, command)
        cmdParameterAdd("@isWebOrder", DbType.Boolean, initMenuDish.vIsWebOrder, command)
        cmdParameterAdd("@isSpicy", DbType.Boolean, initMenuDish.vIsSpicy, command)

        cmdParameterAdd("@isAutoDish", DbType.Boolean, initMenuDish.vIsAutoDish, command)
        cmdParameterAdd("@typeDish", DbType.Int32, initMenuDish.vTypeDish, command)
        cmdParameterAdd("@autoDishFtID", DbType.String, initMenuDish.vAutoDishFtID, command)
        cmdParameterAdd("@numOfAutoDish", DbType.Int32, initMenuDish.vNumOfAutoDish, command)
        cmdParameterAdd("@xmlDish", DbType.String, initMenuDish.vXmlDish, command)
        cmdParameterAdd("@typeDishGroup", DbType.Int32, initMenuDish.vTypeDishGroup, command)

        cmdParameterAdd("@displayName", DbType.String, initMenuDish.vDisplayName, command)
        cmdParameterAdd("@isUsedDefaultPrice", DbType.Boolean, initMenuDish.vIsUseDefaultPrice, command)

        cmdParameterAdd("@linkToAnotherFoodType", DbType.String, initMenuDish.vLinkToAnotherFoodType, command)

        cmdParameterAdd("@netWeight", DbType.Double, initMenuDish.vNetWeight, command)
        cmdParameterAdd("@unitForItem", DbType.String, initMenuDish.vUnitForItem, command)
        cmdParameterAdd("@displayName2", DbType.String, initMenuDish.vDisplayName2, command)

        cmdParameterAdd("@isOutOfStock", DbType.Boolean, initMenuDish.vIsOutOfStock, command)
        cmdParameterAdd("@groupDisc", DbType.Int32, initMenuDish.vGroupDisc, command)
        cmdParameterAdd("@inActive", DbType.Boolean, initMenuDish.vInActive, command)
        ' Added last because its ? is the one in WHERE, which comes after all the SET markers.
        cmdParameterAdd("@dishID", DbType.String, initMenuDish.vItemID, command)

        command.CommandText = strSqlStatement.ToString

        Dim oldConnectionState As ConnectionState = connection.State
        Try
            If (connection.State() = ConnectionState.Closed) Then

                connection.Open()
            End If

            qualifyParameterDBCommand(command)

            ' An update that matches no row, or more than one, returns False. The row count is the
            ' only signal here, since a missing dish raises no error.
            If command.ExecuteNonQuery() = 1 Then
                Return True
            Else
                Return False
            End If

        Catch ex As Exception
            ' Unlike the insert, the third displayError argument is fixed to False here, and no
            ' parameter lets the caller change it.
            displayError(ex, errorType.sql, False, "", True)
            Return False

        Finally
            If oldConnectionState = ConnectionState.Closed Then
                connection.Close()

            End If
        End Try
    End Function

    ''' <summary>
    ''' Same existence check as isMenuDishExist, but against menuSubDish.subDishID. An error is
    ''' shown through displayError and returns False, which looks the same as "not found".
    ''' </summary>
    Public Function isMenuSubDishExistDB(ByVal initID As String) As Boolean
        Dim strSqlStatement As New System.Text.StringBuilder
        Dim tempStoreInfo As New storeInfo
        Dim connection As DbConnection = Me.DBfactory.CreateConnection()
        connection.ConnectionString = Me.rstConString
        Dim command As DbCommand = connection.CreateCommand
        command.CommandType = CommandType.Text
        command.Connection = connection

        Dim reader As DbDataReader
        strSqlStatement.Append("SELECT [subDishID] FROM [restaurantPos].[dbo].[menuSubDish] WHERE subDishID = ? ")
        cmdParameterAdd("@subDishID", DbType.String, initID, command)
        command.CommandText = strSqlStatement.ToString

        Dim oldConnectionState As ConnectionState = connection.State
        Try
            If (connection.State() = ConnectionState.Closed) Then

                connection.Open()
            End If

            qualifyParameterDBCommand(command)
            reader = command.ExecuteReader(CommandBehavior.Default)
            ' Any matching row makes the result True; no rows leaves the Boolean default False.
            While reader.Read
                isMenuSubDishExistDB = True
            End While
            reader.Close()

        Catch ex As Exception
            isMenuSubDishExistDB = False
            displayError(ex, errorType.sql, True, "", True)

        Finally
            If oldConnectionState = ConnectionState.Closed Then
                connection.Close()

            End If
        End Try
    End Function

End Class

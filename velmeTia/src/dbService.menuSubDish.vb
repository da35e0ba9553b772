' Reads and writes menu records in a restaurant POS database. It updates, inserts and deletes
' menuSubDish rows, deletes menuDish, menuFoodType and printer rows, and reads food types and
' distinct family groups from menuFoodType. Every method follows the same shape: create a
' connection from DBfactory, build a text command with positional ? markers, add values through
' cmdParameterAdd in marker order, open the connection, pass the command to
' qualifyParameterDBCommand, execute, then close the connection in Finally. Write methods report
' success only when exactly one row is affected, and read methods return lists that are replaced
' by empty ones on any exception. Exceptions are caught and handed to displayError rather than
' rethrown, so callers see only False or an empty list.
Imports System.Data.Common
Imports System.Data
Imports Newtonsoft.Json

Partial Public Class dbService

    ''' <summary>
    ''' 修改套餐明细
    ''' </summary>
    ''' <param name="initMenuSubDish"></param>
    ''' <returns></returns>
    Public Function updateMenuSubDishDB(ByVal initMenuSubDish As menuSubDish) As Boolean
        ' Writes every editable column of the one menuSubDish row whose subDishID equals vItemID,
        ' and stamps lastUpdateTime. It returns True only when exactly one row changed, so an
        ' unknown ID gives False without raising an exception.
        Dim fResult As Boolean

        Dim sbSql As New Text.StringBuilder
        Dim DBcon As DbConnection
        Dim DBcmd As DbCommand

        ' A connection created here starts Closed, so the state captured further down is Closed
        ' and the Finally block closes the connection this call opened.
        DBcon = DBfactory.CreateConnection
        DBcon.ConnectionString = rstConString

        DBcmd = DBcon.CreateCommand
        DBcmd.CommandType = CommandType.Text
        DBcmd.Connection = DBcon

        ' The ? markers are positional, so the order of the cmdParameterAdd calls below decides
        ' which value lands in which column; the parameter names do not. The SET list holds 36
        ' markers and the WHERE clause one more, matching the 37 parameters added.
        sbSql.Append("UPDATE [restaurantPos].[dbo].[menuSubDish]")
        sbSql.Append(" SET [abbr] = ?,[name1] = ?,[name2] = ?")
        sbSql.Append(",[smallPrice] = ?,[mediumPrice] = ?,[largePrice] = ?")
        sbSql.Append(" ,[lunchPrice] = ?,[comboPrice] =?,[normalPrice] = ?")
        sbSql.Append(",[foodTypeID] =?,[image] = ?,[color] = ?,[category] = ?")
        sbSql.Append(",[defaultSize] = ?,[printToWhere] = ?,[position] = ?,[subDishType] = ?")
        sbSql.Append(",[rollPrice] = ?,[handRollPrice] = ?,[sushiPrice] = ?,[sashimiPrice] = ?,[chefPrice] = ?,[subMenuNo] = ?,[cookingStyleAction] = ?,[sizeShow] = ?")
        sbSql.Append(",[isUseAdvancePrice] =?,[strAdvancePrice] = ? ,[storeID] = ?,[lastUpdateTime] = ?,[isWebOrder]=?,[isSpicy]=?,[IsSelectSize] = ?,[linkToAnotherFoodType] = ?,[isOpenPrice] = ?,[xmlData] = ?,inActive = ?")
        sbSql.Append(" WHERE [subDishID] =?")

        ' Parameters are added in exactly the SET order. Adding or moving a column means placing
        ' its cmdParameterAdd call at the same position.
        cmdParameterAdd("@abbr", DbType.String, initMenuSubDish.vAbbr, DBcmd)
        cmdParameterAdd("@name1", DbType.String, initMenuSubDish.vDishName(0), DBcmd)
        cmdParameterAdd("@name2", DbType.String, initMenuSubDish.vDishName(1), DBcmd)

        ' vDishPrice is read by fixed index: 0 small, 1 medium, 2 large, 3 lunch, 4 combo and 5
        ' normal, then 6 to 10 further down. It must therefore hold at least eleven entries,
        ' indices 0 to 10.
        cmdParameterAdd("@smallPrice", DbType.Double, initMenuSubDish.vDishPrice(0), DBcmd)
        cmdParameterAdd("@mediumProce", DbType.Double, initMenuSubDish.vDishPrice(1), DBcmd)
        cmdParameterAdd("@largePrice", DbType.Double, initMenuSubDish.vDishPrice(2), DBcmd)
        cmdParameterAdd("@lunchPrice", DbType.Double, initMenuSubDish.vDishPrice(3), DBcmd)
        cmdParameterAdd("@comboPrice", DbType.Double, initMenuSubDish.vDishPrice(4), DBcmd)
        cmdParameterAdd("@normalPrice", DbType.Double, initMenuSubDish.vDishPrice(5), DBcmd)

        cmdParameterAdd("@foodTypeID", DbType.String, initMenuSubDish.vFoodTypeID, DBcmd)
        cmdParameterAdd("@image", DbType.String, initMenuSubDish.vImage, DBcmd)
        cmdParameterAdd("@color", DbType.String, initMenuSubDish.vColor, DBcmd)
        cmdParameterAdd("@category", DbType.String, initMenuSubDish.vCategory, DBcmd)

        cmdParameterAdd("@defaultSize", DbType.Int32, initMenuSubDish.vDefaultSize, DBcmd)
        cmdParameterAdd("@printToWhere", DbType.Int32, initMenuSubDish.vPrintToWhere, DBcmd)
        cmdParameterAdd("@position", DbType.Int32, initMenuSubDish.vPosition, DBcmd)
        cmdParameterAdd("@subDishType", DbType.Int32, initMenuSubDish.vType, DBcmd)

        ' Indices 6 to 10 continue the same vDishPrice sequence. For example, vDishPrice(8) is
        ' written to sushiPrice.
        cmdParameterAdd("@rollPrice", DbType.Double, initMenuSubDish.vDishPrice(6), DBcmd)
        cmdParameterAdd("@handRollPrice", DbType.Double, initMenuSubDish.vDishPrice(7), DBcmd)
        cmdParameterAdd("@sushiPrice", DbType.Double, initMenuSubDish.vDishPrice(8), DBcmd)
        cmdParameterAdd("@sashimiPrice", DbType.Double, initMenuSubDish.vDishPrice(9), DBcmd)
        cmdParameterAdd("@chefPrice", DbType.Double, initMenuSubDish.vDishPrice(10), DBcmd)
        cmdParameterAdd("@subMenuNo", DbType.String, initMenuSubDish.vSubMenuNo, DBcmd)
        cmdParameterAdd("@cookingStyleAction", DbType.Int32, initMenuSubDish.vCookingStyleAction, DBcmd)
        cmdParameterAdd("@sizeShow", DbType.String, initMenuSubDish.vSizeShow, DBcmd)

        cmdParameterAdd("@isUseAdvancePrice", DbType.Boolean, initMenuSubDish.vIsUseAdvancePrice, DBcmd)
        cmdParameterAdd("@strAdvancePrice", DbType.String, initMenuSubDish.vStrAdvancePrice, DBcmd)
        cmdParameterAdd("@storeID", DbType.String, initMenuSubDish.vStoreID, DBcmd)
        ' lastUpdateTime takes the local clock at the moment of the call, not a value carried on
        ' initMenuSubDish.
        cmdParameterAdd("@lastUpdateTime", DbType.DateTime, Date.Now, DBcmd)
        cmdParameterAdd("@isWebOrder", DbType.Boolean, initMenuSubDish.vIsWebOrder, DBcmd)
        cmdParameterAdd("@isSpicy", DbType.Boolean, initMenuSubDish.vIsSpicy, DBcmd)
        cmdParameterAdd("@IsSelectSize", DbType.Boolean, initMenuSubDish.vIsSelectSize, DBcmd)
        cmdParameterAdd("@linkToAnotherFoodType", DbType.String, initMenuSubDish.vLinkToAnotherFoodType, DBcmd)
        cmdParameterAdd("@isOpenPrice", DbType.Boolean, initMenuSubDish.vIsOpenPrice, DBcmd)
        cmdParameterAdd("@xmlData", DbType.String, initMenuSubDish.vXmlData, DBcmd)
        cmdParameterAdd("@inActive", DbType.Boolean, initMenuSubDish.vInActive, DBcmd)
        ' The key is bound last because its marker is the final one, in the WHERE clause.
        cmdParameterAdd("@subDishID", DbType.String, initMenuSubDish.vItemID, DBcmd)

        DBcmd.CommandText = sbSql.ToString
        ' The state is captured before opening so that Finally only closes a connection this
        ' method opened itself.
        Dim previousConnectionState As ConnectionState = DBcon.State
        Try
            If DBcon.State = ConnectionState.Closed Then Call DBcon.Open()
            ' qualifyParameterDBCommand runs once the parameters and CommandText are final and the
            ' connection is open, just before execution.
            qualifyParameterDBCommand(DBcmd)
            ' Exactly one affected row counts as success. Zero rows (no matching ID) and more than
            ' one row both yield False.
            If DBcmd.ExecuteNonQuery = 1 Then
                fResult = True
            Else
                fResult = False
            End If
        Catch ex As Exception
            fResult = False
            ' Failures go to displayError with True as the third argument instead of propagating,
            ' so the caller only sees False.
            displayError(ex, defineVariable.errorType.sql, True, "", True)
        Finally
            If previousConnectionState = ConnectionState.Closed Then
                DBcon.Close()
            End If
        End Try
        Return fResult
    End Function


    ''' <summary>
    ''' 新建一个特价菜单明细
    ''' </summary>
    ''' <param name="initMenuSubDish"></param>
    ''' <returns></returns>
    Public Function addNewMenuSubDish(ByVal initMenuSubDish As menuSubDish, Optional isShowWindowsMsg As Boolean = True) As Boolean
        ' Inserts one menuSubDish row built from initMenuSubDish, using vItemID as subDishID, and
        ' returns True when the insert affects exactly one row. isShowWindowsMsg is forwarded to
        ' displayError in place of the fixed True the other methods pass.
        Dim fResult As Boolean

        Dim sbSql As New Text.StringBuilder
        Dim DBcon As DbConnection
        Dim DBcmd As DbCommand


        DBcon = DBfactory.CreateConnection
        DBcon.ConnectionString = rstConString

        DBcmd = DBcon.CreateCommand
        DBcmd.CommandType = CommandType.Text
        DBcmd.Connection = DBcon

        ' The column list, the VALUES markers and the parameter order below must stay aligned.
        ' subDishID comes first here, whereas the update binds it last in its WHERE clause.
        sbSql.Append("INSERT INTO [restaurantPos].[dbo].[menuSubDish]")
        sbSql.Append("  ([subDishID],[abbr],[name1],[name2]")
        sbSql.Append(" ,[smallPrice],[mediumPrice],[largePrice]")
        sbSql.Append("  ,[lunchPrice],[comboPrice],[normalPrice]")
        sbSql.Append(" ,[foodTypeID],[image],[color],[category]")
        sbSql.Append(",[defaultSize],[printToWhere],[position],[subDishType]")
        sbSql.Append(",[rollPrice],[handRollPrice],[sushiPrice],[sashimiPrice],[chefPrice],[subMenuNo],[cookingStyleAction],[sizeShow]")
        sbSql.Append(",[isUseAdvancePrice],[strAdvancePrice],[storeID],[lastUpdateTime],[isWebOrder],[isSpicy],[isSelectSize],[linkToAnotherFoodType],[isOpenPrice],[xmlData],[inActive])")
        sbSql.Append("VALUES (?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?)")


        ' The 37 parameters follow in column order. For example, the sixth call passes
        ' vDishPrice(1) and binds to mediumPrice, the sixth column.
        cmdParameterAdd("@subDishID", DbType.String, initMenuSubDish.vItemID, DBcmd)
        cmdParameterAdd("@abbr", DbType.String, initMenuSubDish.vAbbr, DBcmd)
        cmdParameterAdd("@name1", DbType.String, initMenuSubDish.vDishName(0), DBcmd)
        cmdParameterAdd("@name2", DbType.String, initMenuSubDish.vDishName(1), DBcmd)

        cmdParameterAdd("@smallPrice", DbType.Double, initMenuSubDish.vDishPrice(0), DBcmd)
        cmdParameterAdd("@mediumProce", DbType.Double, initMenuSubDish.vDishPrice(1), DBcmd)
        cmdParameterAdd("@largePrice", DbType.Double, initMenuSubDish.vDishPrice(2), DBcmd)
        cmdParameterAdd("@lunchPrice", DbType.Double, initMenuSubDish.vDishPrice(3), DBcmd)
        cmdParameterAdd("@comboPrice", DbType.Double, initMenuSubDish.vDishPrice(4), DBcmd)
        cmdParameterAdd("@normalPrice", DbType.Double, initMenuSubDish.vDishPrice(5), DBcmd)


        cmdParameterAdd("@foodTypeID", DbType.String, initMenuSubDish.vFoodTypeID, DBcmd)
        cmdParameterAdd("@image", DbType.String, initMenuSubDish.vImage, DBcmd)
        cmdParameterAdd("@color", DbType.String, initMenuSubDish.vColor, DBcmd)
        cmdParameterAdd("@category", DbType.String, initMenuSubDish.vCategory, DBcmd)

        cmdParameterAdd("@defaultSize", DbType.Int32, initMenuSubDish.vDefaultSize, DBcmd)
        cmdParameterAdd("@printToWhere", DbType.Int32, initMenuSubDish.vPrintToWhere, DBcmd)
        cmdParameterAdd("@position", DbType.Int32, initMenuSubDish.vPosition, DBcmd)
        cmdParameterAdd("@subDishType", DbType.Int32, initMenuSubDish.vType, DBcmd)


        cmdParameterAdd("@rollPrice", DbType.Double, initMenuSubDish.vDishPrice(6), DBcmd)
        cmdParameterAdd("@handRollPrice", DbType.Double, initMenuSubDish.vDishPrice(7), DBcmd)
        cmdParameterAdd("@sushiPrice", DbType.Double, initMenuSubDish.vDishPrice(8), DBcmd)
        cmdParameterAdd("@sashimiPrice", DbType.Double, initMenuSubDish.vDishPrice(9), DBcmd)
        cmdParameterAdd("@chefPrice", DbType.Double, initMenuSubDish.vDishPrice(10), DBcmd)
        cmdParameterAdd("@subMenuNo", DbType.String, initMenuSubDish.vSubMenuNo, DBcmd)
        cmdParameterAdd("@cookingStyleAction", DbType.Int32, initMenuSubDish.vCookingStyleAction, DBcmd)
        cmdParameterAdd("@sizeShow", DbType.String, initMenuSubDish.vSizeShow, DBcmd)

        cmdParameterAdd("@isUseAdvancePrice", DbType.Boolean, initMenuSubDish.vIsUseAdvancePrice, DBcmd)
        cmdParameterAdd("@strAdvancePrice", DbType.String, initMenuSubDish.vStrAdvancePrice, DBcmd)
        cmdParameterAdd("@storeID", DbType.String, initMenuSubDish.vStoreID, DBcmd)
        ' As in the update, the timestamp is the local time of this call.
        cmdParameterAdd("@lastUpdateTime", DbType.DateTime, Date.Now, DBcmd)


        cmdParameterAdd("@isWebOrder", DbType.Boolean, initMenuSubDish.vIsWebOrder, DBcmd)
        cmdParameterAdd("@isSpicy", DbType.Boolean, initMenuSubDish.vIsSpicy, DBcmd)
        cmdParameterAdd("@IsSelectSize", DbType.Boolean, initMenuSubDish.vIsSelectSize, DBcmd)

        cmdParameterAdd("@linkToAnotherFoodType", DbType.String, initMenuSubDish.vLinkToAnotherFoodType, DBcmd)


        cmdParameterAdd("@isOpenPrice", DbType.Boolean, initMenuSubDish.vIsOpenPrice, DBcmd)
        cmdParameterAdd("@xmlData", DbType.String, initMenuSubDish.vXmlData, DBcmd)
        cmdParameterAdd("@inActive", DbType.Boolean, initMenuSubDish.vInActive, DBcmd)


        DBcmd.CommandText = sbSql.ToString
        Dim previousConnectionState As ConnectionState = DBcon.State
        Try
            If DBcon.State = ConnectionState.Closed Then Call DBcon.Open()
            qualifyParameterDBCommand(DBcmd)
            ' If the database rejects the row, ExecuteNonQuery throws and the Catch returns False.
            If DBcmd.ExecuteNonQuery = 1 Then
                fResult = True
            Else
                fResult = False
            End If
        Catch ex As Exception
            fResult = False
            ' Passing isShowWindowsMsg lets each caller choose that displayError argument; the
            ' rest of the error path matches the update.
            displayError(ex, defineVariable.errorType.sql, isShowWindowsMsg, "", True)
        Finally
            If previousConnectionState = ConnectionState.Closed Then
                DBcon.Close()
            End If
        End Try
        Return fResult
    End Function

    ''' <summary>
    ''' 删除套餐明细
    ''' </summary>
    ''' <param name="initID"></param>
    ''' <returns></returns>
    Public Function deleteMenuSubDish(ByVal initID As String) As Boolean
        ' Deletes the menuSubDish rows whose subDishID equals initID and returns True only when
        ' exactly one row was removed. fResult is not assigned in the Catch, but an unassigned
        ' Boolean is False, so a failure still returns False.
        Dim fResult As Boolean
        Dim sbSql As New Text.StringBuilder
        Dim DBcon As DbConnection
        Dim DBcmd As DbCommand

        DBcon = DBfactory.CreateConnection
        DBcon.ConnectionString = rstConString

        DBcmd = DBcon.CreateCommand
        DBcmd.CommandType = CommandType.Text
        DBcmd.Connection = DBcon

        sbSql.Append("DELETE FROM [restaurantPos].[dbo].[menuSubDish] WHERE subDishID = ?")

        cmdParameterAdd("@subDishID", DbType.String, initID, DBcmd)

        DBcmd.CommandText = sbSql.ToString
        Dim previousConnectionState As ConnectionState = DBcon.State
        Try
            If DBcon.State = ConnectionState.Closed Then Call DBcon.Open()
            qualifyParameterDBCommand(DBcmd)
            ' A count of 0 (nothing matched) returns False. If several rows shared the ID, all
            ' would be deleted and the method would still return False.
            If DBcmd.ExecuteNonQuery = 1 Then
                fResult = True
            Else
                fResult = False
            End If
        Catch ex As Exception
            displayError(ex, defineVariable.errorType.sql, True, "", True)
        Finally
            If previousConnectionState = ConnectionState.Closed Then
                DBcon.Close()
            End If
        End Try
        Return fResult
    End Function
    ''' <summary>
    ''' 删除菜
    ''' </summary>
    ''' <param name="initID"></param>
    ''' <returns></returns>
    Public Function deleteMenuDish(ByVal initID As String, Optional initStoreID As String = "") As Boolean
        ' Deletes menuDish rows by dishID, optionally narrowed to one store. With initStoreID
        ' empty, the filter is dishID alone, so matching rows in every store are removed.
        Dim fResult As Boolean
        Dim sbSql As New Text.StringBuilder
        Dim DBcon As DbConnection
        Dim DBcmd As DbCommand

        DBcon = DBfactory.CreateConnection
        DBcon.ConnectionString = rstConString

        DBcmd = DBcon.CreateCommand
        DBcmd.CommandType = CommandType.Text
        DBcmd.Connection = DBcon

        sbSql.Append("DELETE FROM [restaurantPos].[dbo].[menuDish] WHERE [dishID] = ? ")

        cmdParameterAdd("@dishID", DbType.String, initID, DBcmd)
        ' The storeID clause and its parameter are added together so the second ? always has a
        ' value. For example, deleteMenuDish("D1", "S2") runs "WHERE [dishID] = ? and [storeID] =
        ' ?" with D1 then S2.
        If initStoreID <> "" Then
            sbSql.AppendLine(" and [storeID] = ? ")
            cmdParameterAdd("@storeID", DbType.String, initStoreID, DBcmd)
        End If

        DBcmd.CommandText = sbSql.ToString
        Dim previousConnectionState As ConnectionState = DBcon.State
        Try
            If DBcon.State = ConnectionState.Closed Then Call DBcon.Open()
            qualifyParameterDBCommand(DBcmd)
            ' Without a store filter, removing a dish present in two stores affects two rows and
            ' returns False, even though both rows are gone.
            If DBcmd.ExecuteNonQuery = 1 Then
                fResult = True
            Else
                fResult = False
            End If
        Catch ex As Exception
            displayError(ex, defineVariable.errorType.sql, True, "", True)
        Finally
            If previousConnectionState = ConnectionState.Closed Then
                DBcon.Close()
            End If
        End Try
        Return fResult
    End Function
    ''' <summary>
    '''     删除菜系
    ''' </summary>
    ''' <param name="initID"></param>
    ''' <returns></returns>
    Public Function deleteFoodType(ByVal initID As String, Optional initStoreID As String = "") As Boolean
        ' Deletes menuFoodType rows by foodTypeID, using the same optional store narrowing and
        ' exactly-one-row success rule as deleteMenuDish. Rows in other tables that refer to this
        ' food type are not touched by this method.
        Dim fResult As Boolean
        Dim sbSql As New Text.StringBuilder
        Dim DBcon As DbConnection
        Dim DBcmd As DbCommand

        DBcon = DBfactory.CreateConnection
        DBcon.ConnectionString = rstConString

        DBcmd = DBcon.CreateCommand
        DBcmd.CommandType = CommandType.Text
        DBcmd.Connection = DBcon

        sbSql.Append("DELETE FROM [restaurantPos].[dbo].[menuFoodType]  WHERE foodTypeID = ?")

        cmdParameterAdd("@foodTypeID", DbType.String, initID, DBcmd)
        If initStoreID <> "" Then
            sbSql.AppendLine(" and [storeID] = ? ")
            cmdParameterAdd("@storeID", DbType.String, initStoreID, DBcmd)
        End If
        DBcmd.CommandText = sbSql.ToString
        Dim previousConnectionState As ConnectionState = DBcon.State
        Try
            If DBcon.State = ConnectionState.Closed Then Call DBcon.Open()
            qualifyParameterDBCommand(DBcmd)
            If DBcmd.ExecuteNonQuery = 1 Then
                fResult = True
            Else
                fResult = False
            End If
        Catch ex As Exception
            displayError(ex, defineVariable.errorType.sql, True, "", True)
        Finally
            If previousConnectionState = ConnectionState.Closed Then
                DBcon.Close()
            End If
        End Try
        Return fResult
    End Function

    ''' <summary>
    ''' 删除印表机资料
    ''' </summary>
    ''' <param name="initID"></param>
    ''' <returns></returns>
    Public Function deletePrinter(ByVal initID As String) As Boolean
        ' Deletes the printer row with the given ID. Unlike the other deletes, it sets fResult to
        ' False explicitly in the Catch, which gives the same outcome.
        Dim fResult As Boolean
        Dim sbSql As New Text.StringBuilder
        Dim DBcon As DbConnection
        Dim DBcmd As DbCommand

        DBcon = DBfactory.CreateConnection
        DBcon.ConnectionString = rstConString

        DBcmd = DBcon.CreateCommand
        DBcmd.CommandType = CommandType.Text
        DBcmd.Connection = DBcon

        sbSql.Append("DELETE FROM [restaurantPos].[dbo].[printer] WHERE ID= ?")

        cmdParameterAdd("@ID", DbType.String, initID, DBcmd)

        DBcmd.CommandText = sbSql.ToString
        Dim previousConnectionState As ConnectionState = DBcon.State
        Try
            If DBcon.State = ConnectionState.Closed Then Call DBcon.Open()
            qualifyParameterDBCommand(DBcmd)
            If DBcmd.ExecuteNonQuery = 1 Then
                fResult = True
            Else
                fResult = False
            End If
        Catch ex As Exception
            fResult = False
            displayError(ex, defineVariable.errorType.sql, True, "", True)
        Finally
            If previousConnectionState = ConnectionState.Closed Then
                DBcon.Close()
            End If
        End Try
        Return fResult
    End Function

    ''' <summary>
    ''' 读出菜单大分类
    ''' </summary>
    Function getAllFoodType(initType As defineVariable.foodType,
                           Optional initIsAllSubFoodType As Boolean = False,
                           Optional initIsAllFoodType As Boolean = False,
                           Optional initStoreID As String = "",
                           Optional initIsByPosition As Boolean = False,
                           Optional initFoodTypeGroup As String = "",
                           Optional initUseFoodTypeGroup As Boolean = False,
                           Optional initConString As String = "") As List(Of menuFoodType)

        ' Builds the food type list in stages: choose a type filter, append the optional store and
        ' group filters, append a sort, then map each row to a menuFoodType.
        Dim funcResult As New List(Of menuFoodType)
        Dim DBcon As DbConnection
        Dim DBcmd As DbCommand
        Dim DBread As DbDataReader

        ' A non-empty initConString replaces rstConString for this call only, so the same query
        ' can run against a different database.
        Dim theConString As String = rstConString
        If initConString <> "" Then theConString = initConString

        DBcon = DBfactory.CreateConnection
        DBcon.ConnectionString = theConString

        DBcmd = DBcon.CreateCommand
        DBcmd.CommandType = CommandType.Text
        DBcmd.Connection = DBcon

        ' initIsAllSubFoodType takes precedence over initIsAllFoodType, and both ignore initType.
        ' Otherwise the enum value is concatenated into the SQL as its number; for example, a
        ' member with value 2 gives "where type = 2".
        If initIsAllSubFoodType Then
            DBcmd.CommandText _
                = "SELECT * FROM [restaurantPos].[dbo].[menuFoodType] where type > " & 0
        ElseIf initIsAllFoodType Then
            DBcmd.CommandText _
                = "SELECT * FROM [restaurantPos].[dbo].[menuFoodType] where type > -2 "
        Else
            DBcmd.CommandText _
                = "SELECT * FROM [restaurantPos].[dbo].[menuFoodType] where type = " & initType
        End If
        ' Filters are appended in the same order as their parameters are added, storeID before
        ' foodTypeGroup, which keeps the positional markers aligned.
        If initStoreID <> "" Then
            DBcmd.CommandText = DBcmd.CommandText & " and storeID = ? "
            cmdParameterAdd("@storeID", DbType.String, initStoreID, DBcmd)
        End If
        If initFoodTypeGroup <> "" Then
            DBcmd.CommandText = DBcmd.CommandText & " and foodTypeGroup = ? "
            cmdParameterAdd("@foodTypeGroup", DbType.String, initFoodTypeGroup, DBcmd)
        ElseIf initUseFoodTypeGroup = True Then
            DBcmd.CommandText = DBcmd.CommandText & " and foodTypeGroup = ? "
            cmdParameterAdd("@foodTypeGroup1", DbType.String, initFoodTypeGroup, DBcmd)
        End If
        ' The sort is appended after every WHERE condition, so it stays at the end of the
        ' statement.
        If initIsByPosition Then
            DBcmd.CommandText = DBcmd.CommandText & " order by position ASC"
        Else
            DBcmd.CommandText = DBcmd.CommandText & " order by name1 ASC"
        End If
        Dim previousConnectionState As ConnectionState = DBcon.State
        Try
            If DBcon.State = ConnectionState.Closed Then Call DBcon.Open()
            qualifyParameterDBCommand(DBcmd)
            DBread = DBcmd.ExecuteReader(Data.CommandBehavior.Default)
            ' Each row becomes a new menuFoodType. name1 and name2 are appended to vFoodTypeName
            ' in that order, giving indices 0 and 1.
            While DBread.Read
                Dim aFoodType As New menuFoodType
                With aFoodType
                    .vFoodTypeID = DBread.Item("foodTypeID").ToString
                    .vFamilyGroup = DBread.Item("familyGroup").ToString
                    .vImage = DBread.Item("image").ToString
                    .vFoodTypeGroup = DBread.Item("foodTypeGroup").ToString
                    .vFoodType = DBread.Item("foodType").ToString
                    ' position goes through ToString before CInt, so a NULL becomes an empty
                    ' string and CInt throws. The outer Catch then discards the whole list.
                    .vPosition = CInt(DBread.Item("position").ToString)
                    .vFoodTypeName.Add(DBread.Item("name1").ToString)
                    .vFoodTypeName.Add(DBread.Item("name2").ToString)
                    .vColor = DBread.Item("color").ToString
                    .vType = CInt(DBread.Item("type"))
                    .vLinkFoodTypeID = DBread.Item("linkFoodTypeID").ToString
                    ' The flag-style columns go through posCommonApi.valDB with 0 as the second
                    ' argument, while position and type are converted with CInt directly.
                    .vPrintOnTopIndex = posCommonApi.valDB(DBread.Item("printOnTopIndex"), 0)
                    .vIsLiquor = posCommonApi.valDB(DBread.Item("isLiquor"), 0)
                    .vStoreID = DBread.Item("storeID").ToString
                    ' The inner Try stops an unconvertible lastUpdateTime, such as NULL, from
                    ' aborting the read. vLastUpdateTime then keeps whatever value the new object
                    ' started with.
                    Try
                        .vLastUpdateTime = CDate(DBread.Item("lastUpdateTime"))
                    Catch ex As Exception
                    End Try
                    .vIsWebOrder = posCommonApi.valDB(DBread.Item("isWebOrder"), 0)
                    .vTimeSectionXml = DBread.Item("timeSectionXml").ToString
                    .vXmlFoodType = DBread.Item("xmlFoodType").ToString
                    .vSetRequestForFoodType = DBread.Item("setRequestForFoodType").ToString
                    .vMainGroup = DBread.Item("mainGroup").ToString
                    .vPopUpAlphaSelect = posCommonApi.valDB(DBread.Item("popUpAlphaSelect"), 0)
                    .vIsAppetizer = posCommonApi.valDB(DBread.Item("isAppetizer"), 0)
                    ' vInActive is set last, from the object's own getIsActive, after the other
                    ' fields are filled.
                    .vInActive = .getIsActive
                End With
                funcResult.Add(aFoodType)
            End While

            ' On success the reader is closed here; if an exception occurs, the Finally block
            ' still closes the connection.
            DBread.Close()
        Catch ex As Exception
            ' Any failure during the read replaces the list with a new empty one, so callers never
            ' receive a partly filled result.
            funcResult = New List(Of menuFoodType)
            displayError(ex, defineVariable.errorType.sql, True, "", True)
        Finally
            If previousConnectionState = ConnectionState.Closed Then
                DBcon.Close()
            End If
        End Try
        Return funcResult
    End Function
    ''' <summary>
    '''     读取所有的菜單分类名称
    ''' </summary>
    ''' <returns></returns>
    Public Function getAllFoodGroup() As List(Of String)
        ' Returns each distinct familyGroup in menuFoodType across all stores, in the order the
        ' database sorts them. A NULL group becomes an empty string through ToString.
        Dim funcResult As New List(Of String)
        Dim DBcon As DbConnection
        Dim DBcmd As DbCommand
        Dim DBread As DbDataReader

        DBcon = DBfactory.CreateConnection
        DBcon.ConnectionString = rstConString

        DBcmd = DBcon.CreateCommand
        DBcmd.CommandType = CommandType.Text
        DBcmd.Connection = DBcon

        DBcmd.CommandText _
            = "SELECT distinct [familyGroup] FROM [restaurantPos].[dbo].[menuFoodType] order by familyGroup"

        Dim previousConnectionState As ConnectionState = DBcon.State
        Try
            If DBcon.State = ConnectionState.Closed Then Call DBcon.Open()
            qualifyParameterDBCommand(DBcmd)
            DBread = DBcmd.ExecuteReader(Data.CommandBehavior.Default)
            While DBread.Read
                funcResult.Add(DBread.Item("familyGroup").ToString)
            End While
            DBread.Close()
        Catch ex As Exception
            ' As in getAllFoodType, an error yields an empty list rather than partial results.
            funcResult = New List(Of String)
            displayError(ex, defineVariable.errorType.sql, True, "", True)
        Finally
            If previousConnectionState = ConnectionState.Closed Then
                DBcon.Close()
            End If
        End Try
        Return funcResult
    End Function

End Class

' Stores and reads per-form caption translations in the [language] table through
' languageConString, and also looks up and edits menu dish codes through rstConString and checks
' inventory ingredients through invConString. Every method follows the same steps. It creates its
' own connection from DBfactory and builds SQL with positional ? placeholders. It adds parameters
' through cmdParameterAdd in exactly the order the placeholders appear, then passes the command to
' qualifyParameterDBCommand. It opens the connection only when it is closed. Errors go to
' displayError and leave a False or empty result. saveMultiLaunguageNameToFile combines the
' existence check, the add and updateMultiLanguageNameToFile into one upsert per key.
Imports System.Data.Common
Imports velmeTia.defineVariable


Partial Public Class dbService

    ''' <summary>
    ''' Writes one translated caption for a single form/key pair. The language number chooses the
    ''' column: 1 writes name2, and any other value (0, 2, -1) writes name1. Returns True only when
    ''' at least one row matched both formName and nameKey, so a key that was never inserted gives
    ''' False without raising an error.
    ''' </summary>
    Public Function updateMultiLanguageNameToFile(ByVal initFormName As String,
                                                  ByVal initNameKey As String, ByVal initNameValue As String, initlanguage As Integer) As Boolean
        Dim sqlConnection1 As DbConnection
        Dim cmd As DbCommand
        Dim sqlStat As New Text.StringBuilder
        Dim vResultCheck As Boolean



        sqlConnection1 = DBfactory.CreateConnection
        sqlConnection1.ConnectionString = languageConString
        cmd = sqlConnection1.CreateCommand
        cmd.CommandType = CommandType.Text
        cmd.Connection = sqlConnection1

        ' Only the target column name changes between the two statements, so both keep four
        ' placeholders and the same parameter order.
        If initlanguage = 1 Then
            sqlStat.Append("UPDATE [language] SET name2 = ? ,lastUpdateTime = ? where formName = ? and nameKey = ?")
        Else
            sqlStat.Append("UPDATE [language] SET name1 = ? ,lastUpdateTime = ? where formName = ? and nameKey = ?")
        End If

        ' Parameters are bound by position, so this order must follow the placeholders: new text,
        ' timestamp, formName, nameKey. Swapping two of these calls would write the form name into
        ' the caption column.
        cmdParameterAdd("@name", DbType.String, initNameValue, cmd)
        ' The timestamp is local time taken when the command is built, not when it runs.
        cmdParameterAdd("@lastUpdateTime", DbType.DateTime, Date.Now, cmd)
        cmdParameterAdd("@formName", DbType.String, initFormName, cmd)
        cmdParameterAdd("@namekey", DbType.String, initNameKey, cmd)


        cmd.CommandText = sqlStat.ToString

        ' Open connection.
        Dim vCurrentState As ConnectionState = sqlConnection1.State
        Try
            If sqlConnection1.State = ConnectionState.Closed Then
                sqlConnection1.Open()
            End If
            ' Runs after the connection is open and just before execution, so any change it makes
            ' to the parameters applies to the statement actually sent.
            qualifyParameterDBCommand(cmd)
            Dim vRowEffect As Integer = cmd.ExecuteNonQuery()
            ' A zero row count means no row matched formName and nameKey. Callers that need an
            ' upsert must check existence first, as saveMultiLaunguageNameToFile does.
            If vRowEffect = 0 Then
                vResultCheck = False
            Else
                vResultCheck = True
            End If
        Catch ex As Exception
            vResultCheck = False
            displayError(ex, errorType.sql, True, "", True)
        Finally
            If vCurrentState = ConnectionState.Closed Then sqlConnection1.Close()
        End Try
        Return vResultCheck
    End Function

    ''' <summary>
    ''' Reports whether any [language] row exists for the form/key pair. The loop stops at the first
    ''' row, so duplicates do not change the result. If the query fails, isExist is set to False,
    ''' and saveMultiLaunguageNameToFile then treats the key as absent and takes the add path.
    ''' </summary>
    Public Function isMultiLanguageNameExistFile(ByVal initFormName As String, ByVal initNameKey As String) As Boolean
        Dim isExist As Boolean
        Dim vStoreInfo As New storeInfo
        Dim sqlConnection1 As DbConnection
        Dim cmd As DbCommand
        Dim sqlStat As New Text.StringBuilder


        sqlConnection1 = DBfactory.CreateConnection
        sqlConnection1.ConnectionString = languageConString
        cmd = sqlConnection1.CreateCommand
        cmd.CommandType = CommandType.Text
        cmd.Connection = sqlConnection1
        sqlStat.Append("SELECT [ID] FROM [language] Where formName = ? and NameKey = ?")

        cmdParameterAdd("@formName", DbType.String, initFormName, cmd)
        cmdParameterAdd("@nameKey", DbType.String, initNameKey, cmd)

        cmd.CommandText = sqlStat.ToString
        Dim vDr As DbDataReader

        Dim vCurrentState As ConnectionState = sqlConnection1.State
        Try
            If sqlConnection1.State = ConnectionState.Closed Then
                sqlConnection1.Open()
            End If
            qualifyParameterDBCommand(cmd)
            vDr = cmd.ExecuteReader(CommandBehavior.Default)
            While vDr.Read
                isExist = True
                Exit While
            End While
            vDr.Close()
        Catch ex As Exception
            isExist = False
            displayError(ex, errorType.sql, True, "", True)
        Finally
            If vCurrentState = ConnectionState.Closed Then sqlConnection1.Close()
        End Try
        Return isExist
    End Function

    ''' <summary>
    ''' Upserts every key/value pair of the dictionary for one form. A new key is added. An existing
    ''' key is overwritten only when rstTerminalInfo.vIsOnlyAddNewWindowFormName is not True.
    ''' Returns True if at least one add or update succeeded. It returns False for an empty
    ''' dictionary, when every call fails, or when every key already exists and the add-only flag is
    ''' set.
    ''' </summary>
    Public Function saveMultiLaunguageNameToFile(ByVal initFormName As String,
                                                 ByVal initListLanguageDic As Dictionary(Of String, String), ByVal initLanugage As String) As Boolean
        Dim vResultCheck As Boolean
        For Each myItem In initListLanguageDic
            If Not isMultiLanguageNameExistFile(initFormName, myItem.Key) Then
                ' The language argument is a String here. When it is passed to
                ' updateMultiLanguageNameToFile it is converted to that method's Integer
                ' parameter, so "1" targets name2 and "0" targets name1.
                If addMultiLanguageNameToFile(initFormName, myItem.Key, myItem.Value, initLanugage) Then
                    vResultCheck = True
                End If
            Else
                ' With this flag True, existing captions are kept as they are, and only keys that
                ' are missing from the table are written.
                If rstTerminalInfo.vIsOnlyAddNewWindowFormName <> True Then
                    If updateMultiLanguageNameToFile(initFormName, myItem.Key, myItem.Value, initLanugage) Then vResultCheck = True
                End If

            End If
        Next
        Return vResultCheck
    End Function

    ''' <summary>
    ''' Builds a nameKey-to-caption map for one form in the requested language. As in
    ''' updateMultiLanguageNameToFile, 1 reads name2 and any other value reads name1. A form with no
    ''' rows gives an empty dictionary.
    ''' </summary>
    Public Function getListMultiLanguageNameFromFile(ByVal initFormName As String, ByVal initLanguage As Integer) As Dictionary(Of String, String)
        Dim vResultDic As New Dictionary(Of String, String)
        Dim vStoreInfo As New storeInfo
        Dim sqlConnection1 As DbConnection
        Dim cmd As DbCommand
        Dim ssql As New Text.StringBuilder


        sqlConnection1 = DBfactory.CreateConnection
        sqlConnection1.ConnectionString = languageConString
        cmd = sqlConnection1.CreateCommand
        cmd.CommandType = CommandType.Text
        cmd.Connection = sqlConnection1


        ' The selected column must match the column read in the loop below. Each pair of branches
        ' is chosen by the same test on initLanguage.
        If initLanguage = 1 Then
            ssql.Append("SELECT nameKey,name2 FROM [language] Where formName = ?")
        Else
            ssql.Append("SELECT nameKey,name1 FROM [language] Where formName = ?")
        End If
        cmdParameterAdd("@formName", DbType.String, initFormName, cmd)

        cmd.CommandText = ssql.ToString
        Dim vDr As DbDataReader

        Dim vCurrentState As ConnectionState = sqlConnection1.State
        Try
            If sqlConnection1.State = ConnectionState.Closed Then
                sqlConnection1.Open()
            End If
            qualifyParameterDBCommand(cmd)
            vDr = cmd.ExecuteReader(CommandBehavior.Default)
            While vDr.Read
                If initLanguage = 1 Then
                    ' Dictionary.Add throws if the same nameKey appears twice for the form. The
                    ' catch block then replaces the partly filled map with an empty one, so one
                    ' duplicate row makes the whole form come back with no captions.
                    vResultDic.Add(vDr("nameKey").ToString, vDr("name2").ToString)
                Else
                    vResultDic.Add(vDr("nameKey").ToString, vDr("name1").ToString)
                End If

            End While
            ' The reader is closed explicitly here. If an exception is raised before this line,
            ' the reader is not closed in this method, and the Finally block closes only the
            ' connection.
            vDr.Close()
        Catch ex As Exception
            vResultDic = New Dictionary(Of String, String)
            displayError(ex, errorType.sql, True, "", True)
        Finally
            If vCurrentState = ConnectionState.Closed Then sqlConnection1.Close()
        End Try
        Return vResultDic
    End Function

    ''' <summary>
    ''' Returns each distinct formName in the [language] table once, sorted ascending. The list is
    ''' empty when the table has no rows or the query fails.
    ''' </summary>
    Public Function getListMultiLanguageNameFormName() As List(Of String)
        Dim vResultList As New List(Of String)
        Dim vStoreInfo As New storeInfo
        Dim sqlConnection1 As DbConnection
        Dim cmd As DbCommand
        Dim ssql As New Text.StringBuilder


        sqlConnection1 = DBfactory.CreateConnection
        sqlConnection1.ConnectionString = languageConString
        cmd = sqlConnection1.CreateCommand
        cmd.CommandType = CommandType.Text
        cmd.Connection = sqlConnection1


        ssql.Append("SELECT distinct formName FROM [language] order by formName ASC")

        cmd.CommandText = ssql.ToString
        Dim vDr As DbDataReader

        Dim vCurrentState As ConnectionState = sqlConnection1.State
        Try
            If sqlConnection1.State = ConnectionState.Closed Then
                sqlConnection1.Open()
            End If
            ' This statement has no parameters, but it goes through the same
            ' qualifyParameterDBCommand step as every other command in the class.
            qualifyParameterDBCommand(cmd)
            vDr = cmd.ExecuteReader(CommandBehavior.Default)
            While vDr.Read
                vResultList.Add(vDr("formName").ToString)
            End While
            vDr.Close()
        Catch ex As Exception
            vResultList = New List(Of String)
            displayError(ex, errorType.sql, True, "", True)
        Finally
            If vCurrentState = ConnectionState.Closed Then sqlConnection1.Close()
        End Try
        Return vResultList
    End Function

    ''' <summary>
    ''' Lists full caption rows in one of two modes. In search mode, rows whose name1 or name2
    ''' contains the search text are returned, optionally limited to one form. Otherwise only exact
    ''' rows for initFormName are returned. Both modes are sorted by formName and then name1.
    ''' </summary>
    Public Function getListMultiLanguageName(ByVal initFormName As String, Optional ByVal initSeachText As String = "",
                                             Optional ByVal initIsSearch As Boolean = False) As List(Of formLanguage)
        Dim vResultList As New List(Of formLanguage)
        Dim vStoreInfo As New storeInfo
        Dim sqlConnection1 As DbConnection
        Dim cmd As DbCommand
        Dim ssql As New Text.StringBuilder


        sqlConnection1 = DBfactory.CreateConnection
        sqlConnection1.ConnectionString = languageConString
        cmd = sqlConnection1.CreateCommand
        cmd.CommandType = CommandType.Text
        cmd.Connection = sqlConnection1
        Dim vFormLanguage As New formLanguage


        ' For search text "Save", both LIKE parameters become "%Save%". The same value fills two
        ' placeholders because each ? binds one parameter. The formName condition is added only
        ' for a non-empty form name, so passing "" searches every form.
        If initIsSearch = True Then
            ssql.Append("SELECT ID,nameKey,name1,name2,formName FROM [language] Where (name1 like ? or name2 like ?) ")
            cmdParameterAdd("@name1", DbType.String, "%" & initSeachText & "%", cmd)
            cmdParameterAdd("@name2", DbType.String, "%" & initSeachText & "%", cmd)
            If initFormName <> "" Then
                ssql.Append(" and formName = ? ")
                cmdParameterAdd("@formName", DbType.String, initFormName, cmd)
            End If
        Else
            ' In this mode an empty initFormName is still used as the filter value, so only rows
            ' whose formName equals "" are returned.
            ssql.Append("SELECT ID,nameKey,name1,name2,formName FROM [language] Where formName = ?")
            cmdParameterAdd("@formName1", DbType.String, initFormName, cmd)
        End If

        ' The ORDER BY is appended after the optional formName condition, so every WHERE clause
        ' must be complete before this line.
        ssql.Append(" order by formName,name1 ASC")

        cmd.CommandText = ssql.ToString
        Dim vDr As DbDataReader

        Dim vCurrentState As ConnectionState = sqlConnection1.State
        Try
            If sqlConnection1.State = ConnectionState.Closed Then
                sqlConnection1.Open()
            End If
            qualifyParameterDBCommand(cmd)
            vDr = cmd.ExecuteReader(CommandBehavior.Default)
            While vDr.Read
                ' A new instance is created for each row. Reusing one object would fill the list
                ' with references to the same object holding the last row.
                vFormLanguage = New formLanguage
                vFormLanguage.vID = vDr("ID").ToString
                vFormLanguage.vName1 = vDr("name1").ToString
                vFormLanguage.vName2 = vDr("name2").ToString
                vFormLanguage.vNameKey = vDr("nameKey").ToString
                vFormLanguage.vFormName = vDr("formName").ToString

                vResultList.Add(vFormLanguage)
            End While
            vDr.Close()
        Catch ex As Exception
            vResultList = New List(Of formLanguage)
            displayError(ex, errorType.sql, True, "", True)
        Finally
            If vCurrentState = ConnectionState.Closed Then sqlConnection1.Close()
        End Try
        Return vResultList
    End Function

    ''' <summary>
    ''' Loads a single caption row by ID, which is bound as a String parameter. If no row matches,
    ''' or the query fails, a new empty formLanguage is returned. If several rows matched, the last
    ''' one read would win because each row overwrites vFormLanguage.
    ''' </summary>
    Public Function getSingleMultiLanguageName(ByVal initID As String) As formLanguage
        Dim vResultList As New List(Of formLanguage)
        Dim vStoreInfo As New storeInfo
        Dim sqlConnection1 As DbConnection
        Dim cmd As DbCommand
        Dim ssql As New Text.StringBuilder
        Dim vFormLanguage As New formLanguage


        sqlConnection1 = DBfactory.CreateConnection
        sqlConnection1.ConnectionString = languageConString
        cmd = sqlConnection1.CreateCommand
        cmd.CommandType = CommandType.Text
        cmd.Connection = sqlConnection1


        ssql.Append("SELECT ID,nameKey,name1,name2,formName FROM [language] Where ID = ?")
        cmdParameterAdd("@ID", DbType.String, initID, cmd)

        cmd.CommandText = ssql.ToString
        Dim vDr As DbDataReader

        Dim vCurrentState As ConnectionState = sqlConnection1.State
        Try
            If sqlConnection1.State = ConnectionState.Closed Then
                sqlConnection1.Open()
            End If
            qualifyParameterDBCommand(cmd)
            vDr = cmd.ExecuteReader(CommandBehavior.Default)
            While vDr.Read
                vFormLanguage = New formLanguage
                vFormLanguage.vID = vDr("ID").ToString
                vFormLanguage.vName1 = vDr("name1").ToString
                vFormLanguage.vName2 = vDr("name2").ToString
                vFormLanguage.vNameKey = vDr("nameKey").ToString
                vFormLanguage.vFormName = vDr("formName").ToString
            End While
            vDr.Close()
        Catch ex As Exception
            vFormLanguage = New formLanguage
            displayError(ex, errorType.sql, True, "", True)
        Finally
            If vCurrentState = ConnectionState.Closed Then sqlConnection1.Close()
        End Try
        Return vFormLanguage
    End Function


    ''' <summary>
    ''' Saves both name columns of one row, identified by the row's vID, and stamps lastUpdateTime.
    ''' Returns True when at least one row was updated. An unknown ID gives False.
    ''' </summary>
    Public Function updateMultiLanguageName(ByVal initFormLanguage As formLanguage) As Boolean
        Dim sqlConnection1 As DbConnection
        Dim cmd As DbCommand
        Dim sqlStat As New Text.StringBuilder

        Dim vResultCheck As Boolean

        sqlConnection1 = DBfactory.CreateConnection
        sqlConnection1.ConnectionString = languageConString
        cmd = sqlConnection1.CreateCommand
        cmd.CommandType = CommandType.Text
        cmd.Connection = sqlConnection1


        sqlStat.Append("UPDATE [language] SET name1 = ?,name2 = ? ,lastUpdateTime= ? where ID  = ?")

        With initFormLanguage
            ' Bound by position in the order name1, name2, lastUpdateTime, ID, which matches the
            ' placeholders in the statement above.
            cmdParameterAdd("@name1", DbType.String, .vName1, cmd)
            cmdParameterAdd("@name2", DbType.String, .vName2, cmd)
            cmdParameterAdd("@lastUpdateTime", DbType.DateTime, Date.Now, cmd)
            cmdParameterAdd("@ID", DbType.String, .vID, cmd)
        End With

        cmd.CommandText = sqlStat.ToString

        ' Open connection.
        Dim vCurrentState As ConnectionState = sqlConnection1.State
        Try
            If sqlConnection1.State = ConnectionState.Closed Then
                sqlConnection1.Open()
            End If
            qualifyParameterDBCommand(cmd)
            Dim vRowEffect As Integer = cmd.ExecuteNonQuery()
            If vRowEffect = 0 Then
                vResultCheck = False
            Else
                vResultCheck = True
            End If
        Catch ex As Exception
            vResultCheck = False
            displayError(ex, errorType.sql, True, "", True)
        Finally
            If vCurrentState = ConnectionState.Closed Then sqlConnection1.Close()
        End Try
        Return vResultCheck
    End Function

    ''' <summary>
    ''' Checks the inventory database for any invIngredient row whose parentIngredientItemID
    ''' matches. The storeID condition is added only when a store ID is given, so "" searches all
    ''' stores. The loop reads every row, but the result is True as soon as one row exists.
    ''' </summary>
    Public Function isInvIngredientExistForCentralKitchen(ByVal initParentItemID As String, Optional ByVal initStoreID As String = "") As Boolean
        Dim vResult As Boolean
        Dim vStoreInfo As New inventoryItem
        Dim vSqlConnection As DbConnection = DBfactory.CreateConnection
        vSqlConnection.ConnectionString = invConString
        Dim vCmd As DbCommand = vSqlConnection.CreateCommand
        vCmd.CommandType = CommandType.Text
        vCmd.Connection = vSqlConnection

        Dim vDataReader As DbDataReader
        Dim vStringBuilder As New System.Text.StringBuilder
        vStringBuilder.Append("SELECT [ID] FROM [inventoryPos].[dbo].[invIngredient] where parentIngredientItemID = ?")
        cmdParameterAdd("@parentIngredientItemID", DbType.String, initParentItemID, vCmd)

        ' The storeID parameter is added after the parent ID parameter, which matches the order of
        ' the two placeholders.
        If initStoreID <> "" Then
            vStringBuilder.Append(" and storeID = ?")
            cmdParameterAdd("@storeID", DbType.String, initStoreID, vCmd)
        End If

        vCmd.CommandText = vStringBuilder.ToString

        Dim vCurrentState As ConnectionState = vSqlConnection.State
        Try
            If vSqlConnection.State = ConnectionState.Closed Then
                vSqlConnection.Open()
            End If
            qualifyParameterDBCommand(vCmd)
            vDataReader = vCmd.ExecuteReader(CommandBehavior.Default)
            While vDataReader.Read
                vResult = True
            End While
            vDataReader.Close()
        Catch ex As Exception
            Dim vStoreIn As New inventoryItem
            displayError(ex, errorType.sql, True, "", True)
        Finally
            If vCurrentState = ConnectionState.Closed Then vSqlConnection.Close()
        End Try
        Return vResult
    End Function

    ''' <summary>
    ''' Lists every menu dish with its code and food type name, optionally for one store. Results
    ''' are sorted by food type name and then dish name. The left join keeps dishes that have no
    ''' food type. For those, foodType reads DBNull, and ToString turns that into an empty string.
    ''' </summary>
    Public Function getListMenuDishCode(Optional ByVal initStoreID As String = "") As List(Of menuDish)
        Dim vResultList As New List(Of menuDish)
        Dim sqlConnection1 As DbConnection
        Dim cmd As DbCommand
        Dim vItemList As New menuDish


        sqlConnection1 = DBfactory.CreateConnection
        sqlConnection1.ConnectionString = rstConString
        cmd = sqlConnection1.CreateCommand
        cmd.CommandType = CommandType.Text
        cmd.Connection = sqlConnection1


        Dim vStringBuilder As New System.Text.StringBuilder
        vStringBuilder.AppendLine(" SELECT [menuDish].[dishID]     ")
        vStringBuilder.AppendLine("       ,[menuDish].[name1]")
        vStringBuilder.AppendLine("       ,[menuDish].[name2]     ")
        vStringBuilder.AppendLine("       ,[menuDish].[code]")
        ' The alias foodType is needed because menuDish also has a name1 column. The reader below
        ' takes the food type by this alias.
        vStringBuilder.AppendLine(" 	  ,[menuFoodType].[name1] as foodType ")
        vStringBuilder.AppendLine("   FROM  [menuDish]")
        vStringBuilder.AppendLine("   left join menuFoodType on menuFoodType.foodTypeID = menuDish.foodTypeID ")
        If initStoreID <> "" Then
            ' The WHERE clause is inserted between the join and the ORDER BY, so the order of
            ' these AppendLine calls matters.
            vStringBuilder.AppendLine(" where [menuDish].[storeID] = ? ")
            cmdParameterAdd("@storeID", DbType.String, initStoreID, cmd)
        End If

        vStringBuilder.AppendLine(" order by menuFoodType.Name1,menuDish.Name1 ASC ")
        cmd.CommandText = vStringBuilder.ToString


        Dim vDr As DbDataReader

        Dim vCurrentState As ConnectionState = sqlConnection1.State
        Try
            If sqlConnection1.State = ConnectionState.Closed Then
                sqlConnection1.Open()
            End If
            qualifyParameterDBCommand(cmd)
            vDr = cmd.ExecuteReader(CommandBehavior.Default)
            While vDr.Read
                vItemList = New menuDish
                vItemList.vItemID = vDr("dishID").ToString
                ' The two names are added in order, so in vDishName name1 comes before name2.
                vItemList.vDishName.Add(vDr("name1").ToString)
                vItemList.vDishName.Add(vDr("name2").ToString)
                vItemList.vFoodType = vDr("foodType").ToString
                vItemList.vCode = vDr("code").ToString

                vResultList.Add(vItemList)
            End While
            vDr.Close()
        Catch ex As Exception
            vResultList = New List(Of menuDish)
            displayError(ex, errorType.sql, True, "", True)
        Finally
            If vCurrentState = ConnectionState.Closed Then sqlConnection1.Close()
        End Try
        Return vResultList
    End Function

    ''' <summary>
    ''' Sets a dish's code and, optionally, its names. Because no return type is declared, the
    ''' Boolean result is returned as Object. An empty name argument leaves that column unchanged,
    ''' so this method cannot clear a name. The storeID condition is added only when a store ID is
    ''' given.
    ''' </summary>
    Public Function updateMenuDishCode(ByVal initItemID As String, ByVal initCode As String, Optional ByVal initStoreID As String = "",
                                       Optional ByVal initName1 As String = "", Optional ByVal initName2 As String = "")
        Dim sqlConnection1 As DbConnection
        Dim cmd As DbCommand
        Dim sqlStat As New Text.StringBuilder
        Dim vResultCheck As Boolean
        sqlConnection1 = DBfactory.CreateConnection
        sqlConnection1.ConnectionString = rstConString
        cmd = sqlConnection1.CreateCommand
        cmd.CommandType = CommandType.Text
        cmd.Connection = sqlConnection1

        sqlStat.Append("UPDATE [restaurantPos].[dbo].[menuDish]")
        sqlStat.Append(" SET [code] = ? ")
        cmdParameterAdd("@code", DbType.String, initCode, cmd)
        ' Example: with initName1 "Pho" and initName2 "", the SQL becomes SET [code] = ? ,[name1]
        ' = ? WHERE [dishID]= ?, and the parameters are bound as code, name1, dishID. Each
        ' optional clause and its parameter are added together so that positions stay in step.
        If Not initName1 = "" Then
            sqlStat.Append(" ,[name1] = ? ")
            cmdParameterAdd("@name1", DbType.String, initName1, cmd)
        End If
        If Not initName2 = "" Then
            sqlStat.Append(" ,[name2] = ? ")
            cmdParameterAdd("@name2", DbType.String, initName2, cmd)
        End If
        sqlStat.Append(" WHERE [dishID]= ?")
        ' dishID is bound after any name parameters and before storeID, which matches where the
        ' placeholders appear in the text.
        cmdParameterAdd("@dishID", DbType.String, initItemID, cmd)

        If initStoreID <> "" Then
            sqlStat.AppendLine(" and [menuDish].[storeID] = ? ")
            cmdParameterAdd("@storeID", DbType.String, initStoreID, cmd)
        End If

        cmd.CommandText = sqlStat.ToString

        ' Open connection.
        Dim vCurrentState As ConnectionState = sqlConnection1.State
        Try
            If sqlConnection1.State = ConnectionState.Closed Then
                sqlConnection1.Open()
            End If
            qualifyParameterDBCommand(cmd)
            Dim vRowEffect As Integer = cmd.ExecuteNonQuery()
            If vRowEffect = 0 Then
                vResultCheck = False
            Else
                vResultCheck = True
            End If
        Catch ex As Exception
            vResultCheck = False
            ' Unlike the other methods here, this call passes False as the third argument to
            ' displayError.
            displayError(ex, errorType.sql, False, "", True)
        Finally
            If vCurrentState = ConnectionState.Closed Then sqlConnection1.Close()
        End Try
        Return vResultCheck
    End Function

    ''' <summary>
    ''' Reports whether any dish already uses the given code. When initStoreID is "", dishes in all
    ''' stores are checked. A query error returns False, which is the same answer as when the code
    ''' is unused.
    ''' </summary>
    Public Function isMenuDishCodeExist(ByVal initCode As String, ByVal initStoreID As String) As Boolean
        Dim vResult As Boolean
        Dim vStoreInfo As New storeInfo
        Dim sqlConnection1 As DbConnection
        Dim cmd As DbCommand
        Dim ssql As New Text.StringBuilder

        sqlConnection1 = DBfactory.CreateConnection
        sqlConnection1.ConnectionString = rstConString
        cmd = sqlConnection1.CreateCommand
        cmd.CommandType = CommandType.Text
        cmd.Connection = sqlConnection1

        ssql.Append("SELECT [dishID] FROM [restaurantPos].[dbo].[menuDish] where code = ?")
        cmdParameterAdd("@code", DbType.String, initCode, cmd)

        If initStoreID <> "" Then
            ssql.AppendLine(" and [storeID] = ? ")
            cmdParameterAdd("@storeID", DbType.String, initStoreID, cmd)
        End If

        cmd.CommandText = ssql.ToString
        Dim vDr As DbDataReader

        Dim vCurrentState As ConnectionState = sqlConnection1.State
        Try
            If sqlConnection1.State = ConnectionState.Closed Then
                sqlConnection1.Open()
            End If
            qualifyParameterDBCommand(cmd)
            vDr = cmd.ExecuteReader(CommandBehavior.Default)
            While vDr.Read
                vResult = True
            End While
            vDr.Close()
        Catch ex As Exception
            vResult = False
            displayError(ex, errorType.sql, True, "", True)
        Finally
            If vCurrentState = ConnectionState.Closed Then sqlConnection1.Close()
        End Try
        Return vResult
    End Function


End Class

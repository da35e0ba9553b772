' Reads and writes rows in the restaurantPos and employeePos databases (menu auto sub-dish links,
' misc rows, tax IDs, employees) and checks that the configured connection strings can be opened.
' Each parameterized query method builds its own connection from DBfactory with one of the
' connection strings, writes SQL with positional ? markers, adds values through cmdParameterAdd,
' opens the connection and runs qualifyParameterDBCommand before executing. The save methods are
' upserts: they first ask an exists method, then call the matching update or add method. Query
' errors go to displayError and become an empty list, a fresh object or False rather than being
' rethrown.
Imports System.Text

Partial Public Class dbService

    ''' <summary>
    ''' Returns the auto sub-dishes for one type and food type, joined to menuSubDish to pick up the
    ''' two sub-dish names; an empty list means either no match or a failed query.
    ''' </summary>
    Public Function getMenuAutoSubDish(ByVal initType As defineVariable.subDishType, ByVal initFoodTypeID As String) As List(Of dishRelate)
        Dim tmpTableSecList As New List(Of dishRelate)
        ' A new connection starts Closed, so the oldState check in Finally closes it every time
        ' this method ends.
        Dim connRst As Common.DbConnection = DBfactory.CreateConnection
        connRst.ConnectionString = rstConString
        Dim cmdRst As Common.DbCommand = connRst.CreateCommand
        cmdRst.CommandType = CommandType.Text
        cmdRst.Connection = connRst
        Dim readerRst As Common.DbDataReader
        Dim sqlStr As New StringBuilder

        sqlStr.Append("SELECT name1,name2,autoSubDish.[subDishID],autoSubDish.[type],autoSubDish.[ID] ")
        sqlStr.Append(" FROM [restaurantPos].[dbo].[menuAutoSubDish] as autoSubDish ")
        sqlStr.Append(" inner join [restaurantPos].[dbo].[menuSubDish] as menuSubDish ")
        sqlStr.Append(" on  menuSubDish.subDishID =autoSubDish.subDishID")
        ' The ? markers carry no names, so the two parameters below must be added in the same
        ' order as they appear here: type first, then foodTypeID.
        sqlStr.Append(" where  autoSubDish.type = ? and autoSubDish.foodTypeID = ?")

        cmdParameterAdd("@type", DbType.Int32, initType, cmdRst)
        cmdParameterAdd("@foodTypeID", DbType.String, initFoodTypeID, cmdRst)

        cmdRst.CommandText = sqlStr.ToString

        Dim oldState As ConnectionState = connRst.State
        Try
            If connRst.State = ConnectionState.Closed Then
                connRst.Open()
            End If
            ' Runs after the connection is open and the parameters are in place, just before
            ' execution, as in every other query method here.
            qualifyParameterDBCommand(cmdRst)
            readerRst = cmdRst.ExecuteReader(CommandBehavior.Default)
            While readerRst.Read
                Dim tmpTableSection As New dishRelate
                tmpTableSection.vSubDishID = readerRst.Item("subDishID").ToString
                ' Assigned straight from the reader's Object value, so the column value is
                ' converted implicitly to the field's type.
                tmpTableSection.vType = readerRst.Item("type")

                With tmpTableSection
                    ' Appends, so vSubDishName must already be an empty list; name1 lands at index
                    ' 0 and name2 at index 1.
                    .vSubDishName.Add(readerRst.Item("name1"))
                    .vSubDishName.Add(readerRst.Item("name2"))
                    ' vDishID holds the menuAutoSubDish row ID, not the dish's own ID.
                    .vDishID = readerRst.Item("ID").ToString
                End With
                tmpTableSecList.Add(tmpTableSection)
            End While
            readerRst.Close()
        Catch ex As Exception
            ' Replaces any rows read before the failure, so callers get all rows or none.
            tmpTableSecList = New List(Of dishRelate)
            displayError(ex, defineVariable.errorType.sql, True, "", True)

        Finally
            If oldState = ConnectionState.Closed Then
                connRst.Close()
            End If
        End Try

        'list
        Return tmpTableSecList
    End Function

    ''' <summary>
    ''' Upsert for a store: if a row with this store's vID (scoped by initStoreID) exists it is
    ''' updated, otherwise inserted. The result is the outcome of that single write.
    ''' </summary>
    Public Function saveStoreDB(ByVal initStore As storeInfo, Optional ByVal initStoreID As String = "") As Boolean
        If (isStoreExistInDB(initStore.vID, initStoreID) = True) Then
            If (updateStoreInfo(initStore, initStoreID) = True) Then
                Return True
            End If
        Else
            If (addNewStoreInfo(initStore, initStoreID) = True) Then
                Return True
            End If
        End If

        ' Reached when the chosen update or insert reports failure.
        Return False
    End Function
    ''' <summary>
    ''' Deletes one employee by ID from employeePos, using the employee connection string rather
    ''' than rstConString.
    ''' </summary>
    Public Function deleteEmployee(ByVal initID As String) As Boolean
        Dim sqlStr As New StringBuilder
        Dim connRst As Common.DbConnection = DBfactory.CreateConnection
        connRst.ConnectionString = empConString
        Dim cmdRst As Common.DbCommand = connRst.CreateCommand
        cmdRst.CommandType = CommandType.Text
        cmdRst.Connection = connRst


        sqlStr.Append("DELETE FROM [employeePos].[dbo].[employeeInfo] WHERE ID = ?")
        cmdParameterAdd("@ID", DbType.String, initID, cmdRst)

        cmdRst.CommandText = sqlStr.ToString

        Dim oldState As ConnectionState = connRst.State
        Try
            If connRst.State = ConnectionState.Closed Then
                connRst.Open()
            End If

            qualifyParameterDBCommand(cmdRst)
            ' True only when exactly one row is removed; an unknown ID (zero rows) or several
            ' matching rows both give False.
            If (cmdRst.ExecuteNonQuery = 1) Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception

            displayError(ex, defineVariable.errorType.sql, True, "", True)

            Return False
        Finally
            If oldState = ConnectionState.Closed Then
                connRst.Close()
            End If
        End Try
    End Function


    ''' <summary>
    ''' Tests whether a given connection string can be opened. The command is built but never
    ''' executed; only Open is attempted.
    ''' </summary>
    Public Function isConnectDb(ByVal initConString As String, Optional ByRef initErrorMsg As String = "") As Boolean
        Dim sqlStr As New StringBuilder
        Dim tmpStore As New storeInfo

        Dim connRst As Common.DbConnection = DBfactory.CreateConnection
        connRst.ConnectionString = initConString
        Dim cmdRst As Common.DbCommand = connRst.CreateCommand
        cmdRst.CommandType = CommandType.Text
        cmdRst.Connection = connRst
        cmdRst.CommandText = sqlStr.ToString
        ' A timeout of zero or below leaves the provider's default in place.
        If defineVariable.rstTerminalInfo.vSqlCommandTimeOut > 0 Then
            cmdRst.CommandTimeout = defineVariable.rstTerminalInfo.vSqlCommandTimeOut
        End If
        Dim oldState As ConnectionState = connRst.State
        Try
            If connRst.State = ConnectionState.Closed Then
                connRst.Open()
            End If
            ' The Finally block still runs after this Return, so the test connection is closed
            ' again.
            Return True
        Catch ex As Exception
            ' On failure the function falls through to its end without a Return, so it yields
            ' False, the default for Boolean. The message replaces any text the caller passed in.
            initErrorMsg = "Connect Master Database:" & ex.Message

        Finally
            If oldState = ConnectionState.Closed Then
                connRst.Close()
            End If
        End Try

    End Function
    ''' <summary>
    ''' Opens, in order, the restaurant, customer, transaction and employee connection strings and
    ''' reports whether all of them succeeded. Messages are appended to initErrorMsg, each ending
    ''' with a newline, so the caller's existing text is kept.
    ''' </summary>
    Public Function isDBConnect(Optional ByRef initErrorMsg As String = "") As Boolean
        Dim errorMsg As String = ""
        Dim isDwError As Boolean

        Dim sqlStr As New StringBuilder
        Dim tmpStore As New storeInfo

        Dim connRst As Common.DbConnection = DBfactory.CreateConnection
        connRst.ConnectionString = rstConString
        Dim cmdRst As Common.DbCommand = connRst.CreateCommand
        cmdRst.CommandType = CommandType.Text
        cmdRst.Connection = connRst
        cmdRst.CommandText = sqlStr.ToString
        If defineVariable.rstTerminalInfo.vSqlCommandTimeOut > 0 Then
            cmdRst.CommandTimeout = defineVariable.rstTerminalInfo.vSqlCommandTimeOut
        End If
        Dim oldState As ConnectionState = connRst.State
        Try
            If connRst.State = ConnectionState.Closed Then
                connRst.Open()
            End If

        Catch ex As Exception
            ' A failure here returns at once, so the customer, transaction and employee databases
            ' are not tried; for example, if rstConString fails the message holds only the
            ' RestuarantPOS DB line.
            initErrorMsg &= "RestuarantPOS DB:" & ex.Message & vbNewLine
            isDwError = True
            Return False

        Finally
            If oldState = ConnectionState.Closed Then
                connRst.Close()
            End If
        End Try

        ' The same local variables are reused for each database; the previous connection was
        ' already closed in its Finally block.
        connRst = DBfactory.CreateConnection
        connRst.ConnectionString = cusConString
        cmdRst = connRst.CreateCommand
        cmdRst.CommandType = CommandType.Text
        cmdRst.Connection = connRst
        If defineVariable.rstTerminalInfo.vSqlCommandTimeOut > 0 Then
            cmdRst.CommandTimeout = defineVariable.rstTerminalInfo.vSqlCommandTimeOut
        End If
        cmdRst.CommandText = sqlStr.ToString
        oldState = connRst.State
        Try
            If connRst.State = ConnectionState.Closed Then
                connRst.Open()
            End If

        Catch ex As Exception
            isDwError = True
            initErrorMsg &= "CustomerPOS DB:" & ex.Message & vbNewLine
            ' Like the first check, this return skips the remaining databases.
            Return False

        Finally
            If oldState = ConnectionState.Closed Then
                connRst.Close()
            End If
        End Try

        connRst = DBfactory.CreateConnection
        connRst.ConnectionString = trnConString
        cmdRst = connRst.CreateCommand
        cmdRst.CommandType = CommandType.Text
        cmdRst.Connection = connRst
        cmdRst.CommandText = sqlStr.ToString
        If defineVariable.rstTerminalInfo.vSqlCommandTimeOut > 0 Then
            cmdRst.CommandTimeout = defineVariable.rstTerminalInfo.vSqlCommandTimeOut
        End If
        oldState = connRst.State
        Try
            If connRst.State = ConnectionState.Closed Then
                connRst.Open()
            End If

        Catch ex As Exception
            isDwError = True
            initErrorMsg &= "TransactionPOS DB:" & ex.Message & vbNewLine
            Return False

        Finally
            If oldState = ConnectionState.Closed Then
                connRst.Close()
            End If
        End Try

        connRst = DBfactory.CreateConnection
        connRst.ConnectionString = empConString
        cmdRst = connRst.CreateCommand
        cmdRst.CommandType = CommandType.Text
        cmdRst.Connection = connRst
        If defineVariable.rstTerminalInfo.vSqlCommandTimeOut > 0 Then
            cmdRst.CommandTimeout = defineVariable.rstTerminalInfo.vSqlCommandTimeOut
        End If
        cmdRst.CommandText = sqlStr.ToString
        oldState = connRst.State
        Try
            If connRst.State = ConnectionState.Closed Then
                connRst.Open()
            End If

        Catch ex As Exception
            isDwError = True
            ' Unlike the three checks above, this failure does not return here; it only sets
            ' isDwError, which the check below turns into False.
            initErrorMsg &= "EmployeePOS DB:" & ex.Message & vbNewLine

        Finally
            If oldState = ConnectionState.Closed Then
                connRst.Close()
            End If
        End Try

        ' Only the employee check can reach this point with isDwError set, because the earlier
        ' failures have already returned.
        If isDwError Then
            Return False
        End If

        Return True

    End Function

    ''' <summary>
    ''' Upsert for a table section keyed by vSectionID: updates when it exists, otherwise inserts,
    ''' returning the outcome of that write.
    ''' </summary>
    Public Function saveTableSection(ByVal initTableSection As tableSection) As Boolean
        If (isTableSectionExist(initTableSection.vSectionID) = True) Then
            If (updateExistTableSection(initTableSection) = True) Then
                Return True
            End If
        Else
            If (addNewTableSection(initTableSection) = True) Then
                Return True
            End If
        End If

        Return False
    End Function

    ''' <summary>
    ''' Returns every misc row of one type, or an empty list when none match or the query fails.
    ''' </summary>
    Public Function getAllMisc(ByVal initType As Integer) As List(Of misc)
        Dim tmpMiscList As New List(Of misc)
        Dim sqlStr As New StringBuilder
        Dim tmpMisc As New misc
        Dim connRst As Common.DbConnection = DBfactory.CreateConnection
        connRst.ConnectionString = rstConString
        Dim cmdRst As Common.DbCommand = connRst.CreateCommand
        cmdRst.CommandType = CommandType.Text
        cmdRst.Connection = connRst
        Dim readerRst As Common.DbDataReader

        sqlStr.Append("SELECT * FROM [restaurantPos].[dbo].[misc] where type = ?")

        cmdRst.CommandText = sqlStr.ToString
        ' Adding the parameter after setting CommandText is fine; only the order of the adds
        ' relative to the ? markers matters.
        cmdParameterAdd("@type", DbType.Int32, initType, cmdRst)
        Dim oldState As ConnectionState = connRst.State
        Try
            If connRst.State = ConnectionState.Closed Then
                connRst.Open()
            End If
            qualifyParameterDBCommand(cmdRst)

            readerRst = cmdRst.ExecuteReader(CommandBehavior.Default)
            While readerRst.Read
                ' A fresh object for each row; reusing one instance would leave every list entry
                ' pointing at the last row.
                tmpMisc = New misc
                tmpMisc.vID = readerRst.Item("ID").ToString
                With tmpMisc
                    ' Writes by index, so vName must already hold at least two slots.
                    .vName(0) = readerRst.Item("name0").ToString
                    .vName(1) = readerRst.Item("name1").ToString
                    .vAmount = readerRst.Item("amount")
                    .vType = readerRst.Item("type")
                End With
                tmpMiscList.Add(tmpMisc)
            End While
            readerRst.Close()
        Catch ex As Exception
            ' Discards rows read before the error, giving all rows or none.
            tmpMiscList = New List(Of misc)
            displayError(ex, defineVariable.errorType.sql, True, "", True)

        Finally
            If oldState = ConnectionState.Closed Then
                connRst.Close()
            End If
        End Try

        'list
        Return tmpMiscList
    End Function


    ''' <summary>
    ''' Looks up one misc row by type and ID. With no match the default New misc is returned; on
    ''' error a fresh misc is returned as well.
    ''' </summary>
    Public Function getSingleMisc(ByVal initID As String, ByVal initType As Integer) As misc
        Dim sqlStr As New StringBuilder
        Dim tmpMisc As New misc
        Dim connRst As Common.DbConnection = DBfactory.CreateConnection
        connRst.ConnectionString = rstConString
        Dim cmdRst As Common.DbCommand = connRst.CreateCommand
        cmdRst.CommandType = CommandType.Text
        cmdRst.Connection = connRst
        Dim readerRst As Common.DbDataReader

        sqlStr.Append("SELECT * FROM [restaurantPos].[dbo].[misc] where type = ? and ID = ? ")

        cmdRst.CommandText = sqlStr.ToString
        cmdParameterAdd("@type", DbType.Int32, initType, cmdRst)
        cmdParameterAdd("@ID", DbType.String, initID, cmdRst)
        Dim oldState As ConnectionState = connRst.State
        Try
            If connRst.State = ConnectionState.Closed Then
                connRst.Open()
            End If
            qualifyParameterDBCommand(cmdRst)

            readerRst = cmdRst.ExecuteReader(CommandBehavior.Default)
            ' Each row replaces tmpMisc, so if several rows match, the last one read is returned.
            While readerRst.Read
                tmpMisc = New misc
                tmpMisc.vID = readerRst.Item("ID").ToString
                With tmpMisc
                    .vName(0) = readerRst.Item("name0").ToString
                    .vName(1) = readerRst.Item("name1").ToString
                    .vAmount = readerRst.Item("amount")
                    .vType = readerRst.Item("type")
                End With
            End While
            readerRst.Close()
        Catch ex As Exception
            tmpMisc = New misc
            displayError(ex, defineVariable.errorType.sql, True, "", True)

        Finally
            If oldState = ConnectionState.Closed Then
                connRst.Close()
            End If
        End Try

        ' Returns the initial empty misc when no row matched.
        Return tmpMisc
    End Function


    ''' <summary>
    ''' Rewrites the names, amount and type of the misc row with this ID. The WHERE clause matches
    ''' ID alone, while isMiscExist and deleteMisc match ID and type together.
    ''' </summary>
    Public Function updateExistMisc(ByVal initMisc As misc) As Boolean
        Dim sqlStr As New StringBuilder
        Dim connRst As Common.DbConnection = DBfactory.CreateConnection
        connRst.ConnectionString = rstConString
        Dim cmdRst As Common.DbCommand = connRst.CreateCommand
        cmdRst.CommandType = CommandType.Text
        cmdRst.Connection = connRst

        sqlStr.Append("UPDATE [restaurantPos].[dbo].[misc]")
        sqlStr.Append(" SET [name0] = ?,[name1] = ?,[amount] = ?,[type] = ? ")
        sqlStr.Append(" WHERE [ID] = ? ")

        ' Added in the order of the SET list followed by the WHERE key, matching the five ?
        ' markers.
        With initMisc
            cmdParameterAdd("@name0", DbType.String, .vName(0), cmdRst)
            cmdParameterAdd("@name1", DbType.String, .vName(1), cmdRst)
            cmdParameterAdd("@amount", DbType.Double, .vAmount, cmdRst)
            cmdParameterAdd("@type", DbType.Int32, .vType, cmdRst)
            cmdParameterAdd("@ID", DbType.String, .vID, cmdRst)
        End With

        cmdRst.CommandText = sqlStr.ToString

        Dim oldState As ConnectionState = connRst.State
        Try
            If connRst.State = ConnectionState.Closed Then
                connRst.Open()
            End If

            qualifyParameterDBCommand(cmdRst)
            ' True only when exactly one row changed; no row with this ID gives False.
            If (cmdRst.ExecuteNonQuery = 1) Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception

            displayError(ex, defineVariable.errorType.sql, True, "", True)

            Return False
        Finally
            If oldState = ConnectionState.Closed Then
                connRst.Close()
            End If
        End Try
    End Function

    ''' <summary>
    ''' Inserts one misc row; the parameter order matches the column list ID, name0, name1, amount,
    ''' type.
    ''' </summary>
    Public Function addNewMisc(ByVal initMisc As misc) As Boolean

        Dim sqlStr As New StringBuilder
        Dim connRst As Common.DbConnection = DBfactory.CreateConnection
        connRst.ConnectionString = rstConString
        Dim cmdRst As Common.DbCommand = connRst.CreateCommand
        cmdRst.CommandType = CommandType.Text
        cmdRst.Connection = connRst

        sqlStr.Append("INSERT INTO [restaurantPos].[dbo].[misc]")
        sqlStr.Append(" ([ID],[name0],[name1],[amount],[type])")
        sqlStr.Append(" VALUES (?,?,?,?,?)")


        With initMisc
            cmdParameterAdd("@ID", DbType.String, .vID, cmdRst)
            cmdParameterAdd("@name0", DbType.String, .vName(0), cmdRst)
            cmdParameterAdd("@name1", DbType.String, .vName(1), cmdRst)
            cmdParameterAdd("@amount", DbType.Double, .vAmount, cmdRst)
            cmdParameterAdd("@type", DbType.Int32, .vType, cmdRst)
        End With

        cmdRst.CommandText = sqlStr.ToString

        Dim oldState As ConnectionState = connRst.State
        Try
            If connRst.State = ConnectionState.Closed Then
                connRst.Open()
            End If

            qualifyParameterDBCommand(cmdRst)
            ' A single-row insert must report one affected row; any provider error is caught below
            ' and gives False.
            If (cmdRst.ExecuteNonQuery = 1) Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception

            displayError(ex, defineVariable.errorType.sql, True, "", True)

            Return False
        Finally
            If oldState = ConnectionState.Closed Then
                connRst.Close()
            End If
        End Try
    End Function

    ''' <summary>
    ''' Deletes a tax ID row by its taxID value; True only when exactly one row is removed.
    ''' </summary>
    Public Function deleteTaxIDDB(ByVal initID As String) As Boolean
        Dim sqlStr As New StringBuilder
        Dim connRst As Common.DbConnection = DBfactory.CreateConnection
        connRst.ConnectionString = rstConString
        Dim cmdRst As Common.DbCommand = connRst.CreateCommand
        cmdRst.CommandType = CommandType.Text
        cmdRst.Connection = connRst

        sqlStr.Append("DELETE FROM [restaurantPos].[dbo].[taxID] WHERE taxID =? ")
        cmdParameterAdd("@taxID", DbType.String, initID, cmdRst)
        cmdRst.CommandText = sqlStr.ToString

        Dim oldState As ConnectionState = connRst.State
        Try
            If connRst.State = ConnectionState.Closed Then
                connRst.Open()
            End If


            qualifyParameterDBCommand(cmdRst)
            If (cmdRst.ExecuteNonQuery = 1) Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception

            displayError(ex, defineVariable.errorType.sql, True, "", True)

            Return False
        Finally
            If oldState = ConnectionState.Closed Then
                connRst.Close()
            End If
        End Try
    End Function

    ''' <summary>
    ''' Checks for a misc row with both this ID and this type. Only the presence of a row is used;
    ''' the selected columns are ignored.
    ''' </summary>
    Public Function isMiscExist(ByVal initID As String, ByVal initType As Integer) As Boolean
        Dim isExist As Boolean
        Dim sqlStr As New StringBuilder
        Dim tmpMisc As New misc
        Dim connRst As Common.DbConnection = DBfactory.CreateConnection
        connRst.ConnectionString = rstConString
        Dim cmdRst As Common.DbCommand = connRst.CreateCommand
        cmdRst.CommandType = CommandType.Text
        cmdRst.Connection = connRst
        Dim readerRst As Common.DbDataReader
        sqlStr.Append("SELECT * FROM [restaurantPos].[dbo].[misc] where type = ? and ID = ? ")


        cmdRst.CommandText = sqlStr.ToString
        cmdParameterAdd("@type", DbType.Int32, initType, cmdRst)
        cmdParameterAdd("@ID", DbType.String, initID, cmdRst)
        Dim oldState As ConnectionState = connRst.State
        Try
            If connRst.State = ConnectionState.Closed Then
                connRst.Open()
            End If
            qualifyParameterDBCommand(cmdRst)

            readerRst = cmdRst.ExecuteReader(CommandBehavior.Default)
            While readerRst.Read
                ' Any row at all sets the flag; with none it keeps its default False.
                isExist = True
            End While
            readerRst.Close()
        Catch ex As Exception
            isExist = False
            ' A failed query reads as "not found", so a caller such as saveMiscDB would then try
            ' an insert.
            displayError(ex, defineVariable.errorType.sql, True, "", True)

        Finally
            If oldState = ConnectionState.Closed Then
                connRst.Close()
            End If
        End Try

        Return isExist
    End Function

    ''' <summary>
    ''' Upsert for a misc row: existence is tested on ID and type, then updateExistMisc (matching on
    ''' ID only) or addNewMisc runs.
    ''' </summary>
    Public Function saveMiscDB(ByVal initMisc As misc) As Boolean
        If (isMiscExist(initMisc.vID, initMisc.vType) = True) Then
            'update
            If (updateExistMisc(initMisc) = True) Then
                Return True
            End If
        Else
            'add
            If (addNewMisc(initMisc) = True) Then
                Return True
            End If
        End If


        Return False
    End Function

    ''' <summary>
    ''' Upsert for a tax ID keyed by vTaxID: updates an existing row or inserts a new one, returning
    ''' the outcome of that write.
    ''' </summary>
    Public Function saveTaxIDDB(ByVal initTaxID As taxID) As Boolean
        If (isExistTaxID(initTaxID.vTaxID) = True) Then
            'update
            If (updateTaxID(initTaxID) = True) Then
                Return True
            End If
        Else
            'add
            If (addNewTaxID(initTaxID) = True) Then
                Return True
            End If
        End If


        Return False
    End Function

    ''' <summary>
    ''' Deletes the misc row matching both ID and type; True only when exactly one row is removed.
    ''' </summary>
    Public Function deleteMisc(ByVal initMiscID As String, ByVal initType As Integer) As Boolean
        Dim sqlStr As New StringBuilder
        Dim connRst As Common.DbConnection = DBfactory.CreateConnection
        connRst.ConnectionString = rstConString
        Dim cmdRst As Common.DbCommand = connRst.CreateCommand
        cmdRst.CommandType = CommandType.Text
        cmdRst.Connection = connRst


        sqlStr.Append("DELETE FROM [restaurantPos].[dbo].[misc] WHERE ID = ? and type = ?")
        ' ID is added before type to follow the order of the ? markers in the DELETE.
        cmdParameterAdd("@ID", DbType.String, initMiscID, cmdRst)
        cmdParameterAdd("@type", DbType.Int32, initType, cmdRst)

        cmdRst.CommandText = sqlStr.ToString

        Dim oldState As ConnectionState = connRst.State
        Try
            If connRst.State = ConnectionState.Closed Then
                connRst.Open()
            End If
            qualifyParameterDBCommand(cmdRst)
            ' Zero rows, for example a correct ID with a different type, gives False.
            If (cmdRst.ExecuteNonQuery = 1) Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception

            displayError(ex, defineVariable.errorType.sql, True, "", True)

            Return False
        Finally
            If oldState = ConnectionState.Closed Then
                connRst.Close()
            End If
        End Try
    End Function

End Class

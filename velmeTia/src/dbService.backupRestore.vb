' Reads reward records for a date range and runs SQL Server BACKUP and RESTORE statements for one
' named database or for a fixed set of nine databases. Every method creates its own connection
' from DBfactory, opens it only if it is closed, and in Finally closes it only if it was closed
' beforehand. Errors never reach the caller: they become an empty list, False, or a line in a
' returned message string. Backup and restore commands are plain T-SQL text with caller values
' spliced in, so sqlText and sqlName escape every path and name first. The nine-database methods
' run one independent Try block per database in a fixed order and keep going after a failure.
Imports System.Data.Common
Imports System.Text

Partial Public Class dbService

    ''' <summary>
    ''' Doubles each single quote so the value can sit inside an N'...' literal without ending it
    ''' early; for example O'Brien becomes O''Brien.
    ''' </summary>
    Private Shared Function sqlText(value As String) As String
        Return Replace(value, "'", "''")
    End Function

    ''' <summary>
    ''' Doubles each closing bracket so the value can sit inside a [...] identifier; for example a]b
    ''' becomes a]]b, which the server reads back as a]b.
    ''' </summary>
    Private Shared Function sqlName(value As String) As String
        Return Replace(value, "]", "]]")
    End Function

    ''' <summary>
    ''' Returns rewards issued between the two times, optionally for one store; on any failure it
    ''' reports the error through displayError and returns an empty list, never Nothing.
    ''' </summary>
    Public Function getAllReward(initStartTime As Date, initStopTime As Date, Optional initStoreID As String = "") As List(Of reward)
        ' When the reward host service setting is 1, the database is not touched and the web
        ' service gets the times as strings; CStr formats a Date using the current culture, so the
        ' text sent depends on machine settings.
        If restaurant.vTypeRewardPointHostService = 1 Then
            Return globleRewardHostServices.getAllRewardWs(CStr(initStartTime), CStr(initStopTime), initStoreID)
        End If
        ' rwdConString is a separate connection string from the master one used by the backup and
        ' restore methods, and the query names the rewardPos database explicitly.
        Dim conn As DbConnection = DBfactory.CreateConnection
        conn.ConnectionString = rwdConString
        Dim cmd As DbCommand = conn.CreateCommand
        Dim reader As DbDataReader
        Dim item As New reward
        Dim items As New List(Of reward)
        Dim commandString As New StringBuilder

        cmd.Connection = conn
        cmd.CommandType = CommandType.Text

        commandString.Append("SELECT * FROM [rewardPos].[dbo].[reward] ")
        ' BETWEEN includes both ends, so a reward issued exactly at initStopTime is returned;
        ' passing midnight as the stop time excludes the rest of that day.
        commandString.Append(" where [issueTime] BETWEEN ? AND ?")
        ' The ? markers carry no names, so each cmdParameterAdd call must come in the same order
        ' as the marker it fills: start time, stop time, then store.
        cmdParameterAdd("@issueTime", DbType.DateTime, initStartTime, cmd)
        cmdParameterAdd("@issueTime1", DbType.DateTime, initStopTime, cmd)


        ' for export point store by store
        If initStoreID <> "" Then
            ' Appended only after both date markers, so the store parameter is always the third
            ' one added; an empty store ID leaves the query covering every store.
            commandString.Append(" and storeID = ?")
            cmdParameterAdd("@storeID", DbType.String, initStoreID, cmd)
        End If

        cmd.CommandText = commandString.ToString()

        ' Captured before opening so the Finally block closes the connection only if this method
        ' opened it.
        Dim initState As ConnectionState = conn.State
        Try
            If ConnectionState.Closed = conn.State Then
                conn.Open()
            End If

            ' Runs after the command text and every parameter are in place, as the last step
            ' before execution.
            qualifyParameterDBCommand(cmd)
            reader = cmd.ExecuteReader(CommandBehavior.Default)
            Do While reader.Read
                ' A fresh reward is built for each row so each list entry is its own object;
                ' reusing one instance would leave every entry holding the last row's values.
                item = New reward
                item.vID = reader("ID").ToString
                item.vRewardID = reader("rewardID").ToString
                item.vPassword = reader("password").ToString
                ' CDbl and CDate throw on a database null, so one row with an empty point or time
                ' field sends control to the Catch and the whole result is dropped.
                item.vCurrentPoint = CDbl(reader("currentPoint"))
                ' The column is named previewPoint in the table and is copied into vPreviousPoint.
                item.vPreviousPoint = CDbl(reader("previewPoint"))
                item.vIssueTime = CDate(reader("issueTime"))
                item.vIssueBy = reader("issueBy").ToString
                item.vRemark = reader("remark").ToString
                item.vFirstName = reader("firstName").ToString
                item.vLastName = reader("lastName").ToString
                item.vBussinessName = reader("businessName").ToString
                item.vStreetNumber = reader("streetNumber").ToString
                item.vStreetName = reader("streetName").ToString
                item.vAptNo = reader("apartmentNo").ToString
                item.vAddress = reader("address").ToString
                item.vCity = reader("city").ToString
                item.vState = reader("state").ToString
                item.vZip = reader("zip").ToString
                item.vPhoneNo = reader("phoneNo").ToString
                item.vPhoneNoExtension = reader("phoneNoExtension").ToString
                item.vEmail = reader("email").ToString
                items.Add(item)
            Loop
            reader.Close()
        Catch ex As Exception
            ' Rows already read are thrown away, so the caller sees either the complete result or
            ' nothing.
            items = New List(Of reward)
            displayError(ex, errorType.sql, True, "", True)
        Finally
            If ConnectionState.Closed = initState Then
                conn.Close()
            End If
        End Try
        Return items
    End Function

    ''' <summary>
    ''' Backs up one database to initDatabasePath\&lt;name&gt;.bak and returns True unless the
    ''' command reports zero rows or throws. The .bak file name is built from the database name.
    ''' </summary>
    Public Function backupDatabase(initDatabasePath As String, initDBName As String) As Boolean
        Dim commandString As New StringBuilder
        Dim conn As DbConnection = DBfactory.CreateConnection
        conn.ConnectionString = masterConString
        Dim cmd As DbCommand = conn.CreateCommand
        cmd.CommandType = CommandType.Text
        cmd.Connection = conn
        ' A timeout of 0 lets the command run for as long as the backup takes, instead of ending
        ' at the default timeout.
        cmd.CommandTimeout = 0

        Dim initState As ConnectionState = conn.State
        Try
            If ConnectionState.Closed = conn.State Then
                conn.Open()
            End If
            commandString = New StringBuilder
            ' For path C:\bk and name shopDb the command becomes BACKUP DATABASE [shopDb] TO DISK
            ' = N'C:\bk\shopDb.bak' WITH NOFORMAT, INIT, and so on. The name goes through sqlName
            ' for the bracket and through sqlText for the quoted parts.
            commandString.Append("BACKUP DATABASE [" & sqlName(initDBName) & "] TO  DISK = N'")
            commandString.Append(sqlText(initDatabasePath))
            ' INIT overwrites any backup sets already in the file, so the .bak holds only this
            ' backup; the restore methods depend on this when they read FILE = 1.
            commandString.Append("\" & sqlText(initDBName) & ".bak' WITH NOFORMAT, INIT, ")
            commandString.Append(" NAME = N'" & sqlText(initDBName) & "-Full Database Backup', SKIP, NOREWIND, NOUNLOAD, ")
            commandString.Append(" STATS = 10")
            cmd.CommandText = commandString.ToString
            qualifyParameterDBCommand(cmd)

            ' Only a count of exactly 0 counts as failure; any other value, negative included,
            ' returns True. The Return inside Try still runs the Finally block.
            If cmd.ExecuteNonQuery() = 0 Then
                Return False
            Else
                Return True
            End If

        Catch ex As Exception
        Finally
            If ConnectionState.Closed = initState Then
                conn.Close()
            End If
        End Try
        ' Reached only when the Try threw; the exception is discarded and the caller gets no
        ' detail.
        Return False
    End Function

    ''' <summary>
    ''' Backs up nine databases in a fixed order into initDatabasePath, one &lt;name&gt;.bak file
    ''' each, and returns one message line per failed database. An empty string means none failed.
    ''' </summary>
    Public Function backupDatabase(initDatabasePath As String) As String
        Dim commandString As New StringBuilder
        ' Each step appends a line ending in vbCrLf; if giftCardPos and logPos both fail, the
        ' result holds exactly those two lines in that order.
        Dim initError As String = ""
        Dim conn As DbConnection = DBfactory.CreateConnection
        conn.ConnectionString = masterConString
        Dim cmd As DbCommand = conn.CreateCommand
        cmd.CommandType = CommandType.Text
        cmd.Connection = conn
        cmd.CommandTimeout = 0

        ' Read once and reused by every block below, so each Finally closes the shared connection
        ' only if it started closed, and the next block reopens it.
        Dim initState As ConnectionState = conn.State
        Try
            If ConnectionState.Closed = conn.State Then
                conn.Open()
            End If
            commandString = New StringBuilder
            ' The database name and file name are fixed text, so only the path needs escaping.
            commandString.Append("BACKUP DATABASE [customerPos] TO  DISK = N'")
            commandString.Append(sqlText(initDatabasePath))
            commandString.Append("\customerPos.bak' WITH NOFORMAT, INIT, ")
            commandString.Append(" NAME = N'customerPos-Full Database Backup', SKIP, NOREWIND, NOUNLOAD, ")
            commandString.Append(" STATS = 10")
            cmd.CommandText = commandString.ToString
            qualifyParameterDBCommand(cmd)

            If cmd.ExecuteNonQuery() = 0 Then
                initError = initError & "Fail to Backup Database For CustomerPos" & vbCrLf
            End If

        Catch ex As Exception
            ' A zero count and a thrown exception add the same message, so the caller cannot tell
            ' the two apart.
            initError = initError & "Fail to Backup Database For CustomerPos" & vbCrLf
        Finally
            If ConnectionState.Closed = initState Then
                conn.Close()
            End If
        End Try

        Try
            ' The Finally above may have closed the connection, so each block reopens it before
            ' running its own command.
            If ConnectionState.Closed = conn.State Then
                conn.Open()
            End If
            commandString = New StringBuilder
            commandString.Append("BACKUP DATABASE [employeePos] TO  DISK = N'")
            commandString.Append(sqlText(initDatabasePath))
            commandString.Append("\employeePos.bak' WITH NOFORMAT, INIT, ")
            commandString.Append(" NAME = N'employeePos-Full Database Backup', SKIP, NOREWIND, NOUNLOAD, ")
            commandString.Append(" STATS = 10")
            cmd.CommandText = commandString.ToString
            qualifyParameterDBCommand(cmd)

            If cmd.ExecuteNonQuery() = 0 Then
                initError = initError & "Fail to Backup Database For EmployeePos" & vbCrLf
            End If

        Catch ex As Exception
            initError = initError & "Fail to Backup Database For EmployeePos" & vbCrLf
        Finally
            If ConnectionState.Closed = initState Then
                conn.Close()
            End If
        End Try
        Try
            If ConnectionState.Closed = conn.State Then
                conn.Open()
            End If
            commandString = New StringBuilder
            commandString.Append("BACKUP DATABASE [giftCardPos] TO  DISK = N'")
            commandString.Append(sqlText(initDatabasePath))
            commandString.Append("\giftCardPos.bak' WITH NOFORMAT, INIT, ")
            commandString.Append(" NAME = N'giftCardPos-Full Database Backup', SKIP, NOREWIND, NOUNLOAD, ")
            commandString.Append(" STATS = 10")
            cmd.CommandText = commandString.ToString
            qualifyParameterDBCommand(cmd)

            If cmd.ExecuteNonQuery() = 0 Then
                initError = initError & "Fail to Backup Database For GiftCardPos" & vbCrLf
            End If

        Catch ex As Exception
            initError = initError & "Fail to Backup Database For GiftCardPos" & vbCrLf
        Finally
            If ConnectionState.Closed = initState Then
                conn.Close()
            End If
        End Try

        Try
            If ConnectionState.Closed = conn.State Then
                conn.Open()
            End If
            commandString = New StringBuilder
            commandString.Append("BACKUP DATABASE [restaurantPos] TO  DISK = N'")
            commandString.Append(sqlText(initDatabasePath))
            commandString.Append("\restaurantPos.bak' WITH NOFORMAT, INIT, ")
            commandString.Append(" NAME = N'restaurantPos-Full Database Backup', SKIP, NOREWIND, NOUNLOAD, ")
            commandString.Append(" STATS = 10")
            cmd.CommandText = commandString.ToString
            qualifyParameterDBCommand(cmd)

            If cmd.ExecuteNonQuery() = 0 Then
                initError = initError & "Fail to Backup Database For RestaurantPos" & vbCrLf
            End If

        Catch ex As Exception
            initError = initError & "Fail to Backup Database For RestaurantPos" & vbCrLf
        Finally
            If ConnectionState.Closed = initState Then
                conn.Close()
            End If
        End Try


        Try
            If ConnectionState.Closed = conn.State Then
                conn.Open()
            End If
            commandString = New StringBuilder
            commandString.Append("BACKUP DATABASE [rewardPos] TO  DISK = N'")
            commandString.Append(sqlText(initDatabasePath))
            commandString.Append("\rewardPos.bak' WITH NOFORMAT, INIT, ")
            commandString.Append(" NAME = N'rewardPos-Full Database Backup', SKIP, NOREWIND, NOUNLOAD, ")
            commandString.Append(" STATS = 10")
            cmd.CommandText = commandString.ToString
            qualifyParameterDBCommand(cmd)

            If cmd.ExecuteNonQuery() = 0 Then
                initError = initError & "Fail to Backup Database For RewardPos" & vbCrLf
            End If

        Catch ex As Exception
            initError = initError & "Fail to Backup Database For RewardPos" & vbCrLf
        Finally
            If ConnectionState.Closed = initState Then
                conn.Close()
            End If
        End Try


        Try
            If ConnectionState.Closed = conn.State Then
                conn.Open()
            End If
            commandString = New StringBuilder
            commandString.Append("BACKUP DATABASE [transactionPos] TO  DISK = N'")
            commandString.Append(sqlText(initDatabasePath))
            commandString.Append("\transactionPos.bak' WITH NOFORMAT, INIT, ")
            commandString.Append(" NAME = N'transactionPos-Full Database Backup', SKIP, NOREWIND, NOUNLOAD, ")
            commandString.Append(" STATS = 10")
            cmd.CommandText = commandString.ToString
            qualifyParameterDBCommand(cmd)

            If cmd.ExecuteNonQuery() = 0 Then
                initError = initError & "Fail to Backup Database For TransactionPos" & vbCrLf
            End If

        Catch ex As Exception
            initError = initError & "Fail to Backup Database For TransactionPos" & vbCrLf
        Finally
            If ConnectionState.Closed = initState Then
                conn.Close()
            End If
        End Try

        ' A logPos failure does not stop the inventoryPos and webOrderPos backups that follow.
        Try
            If ConnectionState.Closed = conn.State Then
                conn.Open()
            End If
            commandString = New StringBuilder
            commandString.Append("BACKUP DATABASE [logPos] TO  DISK = N'")
            commandString.Append(sqlText(initDatabasePath))
            commandString.Append("\logPos.bak' WITH NOFORMAT, INIT, ")
            commandString.Append(" NAME = N'logPos-Full Database Backup', SKIP, NOREWIND, NOUNLOAD, ")
            commandString.Append(" STATS = 10")
            cmd.CommandText = commandString.ToString
            qualifyParameterDBCommand(cmd)

            If cmd.ExecuteNonQuery() = 0 Then
                initError = initError & "Fail to Backup Database For logPos" & vbCrLf
            End If

        Catch ex As Exception
            initError = initError & "Fail to Backup Database For logPos" & vbCrLf
        Finally
            If ConnectionState.Closed = initState Then
                conn.Close()
            End If
        End Try

        Try
            If ConnectionState.Closed = conn.State Then
                conn.Open()
            End If
            commandString = New StringBuilder
            commandString.Append("BACKUP DATABASE [inventoryPos] TO  DISK = N'")
            commandString.Append(sqlText(initDatabasePath))
            commandString.Append("\inventoryPos.bak' WITH NOFORMAT, INIT, ")
            commandString.Append(" NAME = N'inventoryPos-Full Database Backup', SKIP, NOREWIND, NOUNLOAD, ")
            commandString.Append(" STATS = 10")
            cmd.CommandText = commandString.ToString
            qualifyParameterDBCommand(cmd)

            If cmd.ExecuteNonQuery() = 0 Then
                initError = initError & "Fail to Backup Database For inventoryPos" & vbCrLf
            End If

        Catch ex As Exception
            initError = initError & "Fail to Backup Database For inventoryPos" & vbCrLf
        Finally
            If ConnectionState.Closed = initState Then
                conn.Close()
            End If
        End Try

        ' Last of the nine; its Finally leaves the connection in the state it had before the
        ' method began.
        Try
            If ConnectionState.Closed = conn.State Then
                conn.Open()
            End If
            commandString = New StringBuilder
            commandString.Append("BACKUP DATABASE [webOrderPos] TO  DISK = N'")
            commandString.Append(sqlText(initDatabasePath))
            commandString.Append("\webOrderPos.bak' WITH NOFORMAT, INIT, ")
            commandString.Append(" NAME = N'webOrderPos-Full Database Backup', SKIP, NOREWIND, NOUNLOAD, ")
            commandString.Append(" STATS = 10")
            cmd.CommandText = commandString.ToString
            qualifyParameterDBCommand(cmd)

            If cmd.ExecuteNonQuery() = 0 Then
                initError = initError & "Fail to Backup Database For webOrderPos" & vbCrLf
            End If

        Catch ex As Exception
            initError = initError & "Fail to Backup Database For webOrderPos" & vbCrLf
        Finally
            If ConnectionState.Closed = initState Then
                conn.Close()
            End If
        End Try


        ' The return value carries no success flag; the caller tests for an empty string.
        Return initError
    End Function

    ' move data directory
    Public Function restoreDatabaseMoveNewLocation(initDatabasePath As String, initDBName As String, initDatabaseNewLocation As String) As Boolean
        ' Restores <name>.bak from initDatabasePath and places the data and log files in
        ' initDatabaseNewLocation. It returns True unless the command reports zero rows or throws.
        Dim commandString As New StringBuilder
        Dim resultBoolean As Boolean = False
        Dim conn As DbConnection = DBfactory.CreateConnection
        conn.ConnectionString = masterConString
        Dim cmd As DbCommand = conn.CreateCommand
        cmd.CommandType = CommandType.Text
        cmd.Connection = conn
        cmd.CommandTimeout = 0

        Dim initState As ConnectionState = conn.State
        Try
            If ConnectionState.Closed = conn.State Then
                conn.Open()
            End If
            commandString = New StringBuilder
            ' The target database is the one named in initDBName, and REPLACE below allows an
            ' existing database of that name to be overwritten.
            commandString.Append("RESTORE DATABASE [" & sqlName(initDBName) & "] FROM  DISK = N'")
            commandString.Append(sqlText(initDatabasePath))
            commandString.Append("\" & sqlText(initDBName) & ".bak' WITH ")
            commandString.Append(" FILE = 1,")
            ' The logical data file in the backup must be called exactly initDBName, and the log
            ' file initDBName_log; if the backup uses other logical names, the restore throws and
            ' the method returns False.
            commandString.Append("  MOVE N'" & sqlText(initDBName) & "'")
            commandString.Append(" TO N'" & sqlText(initDatabaseNewLocation) & "\" & sqlText(initDBName) & ".mdf',")
            ' For name shopDb and new location D:\data, the files land at D:\data\shopDb.mdf and
            ' D:\data\shopDb_1.ldf.
            commandString.Append("  MOVE N'" & sqlText(initDBName) & "_log'")
            commandString.Append(" TO N'" & sqlText(initDatabaseNewLocation) & "\" & sqlText(initDBName) & "_1.ldf', ")
            ' REPLACE lets the restore overwrite an existing database of the same name; FILE = 1
            ' reads the first backup set, which is the only one when the backup used INIT.
            commandString.Append("  NOUNLOAD, REPLACE,STATS = 10")
            cmd.CommandText = commandString.ToString
            qualifyParameterDBCommand(cmd)

            ' Same rule as the backups: only a zero count means failure.
            If cmd.ExecuteNonQuery() = 0 Then
                resultBoolean = False
            Else
                resultBoolean = True
            End If
        Catch ex As Exception
            resultBoolean = False
        Finally
            If ConnectionState.Closed = initState Then
                conn.Close()
            End If
        End Try
        ' Set on every path through the Try, so the value returned always reflects this attempt.
        Return resultBoolean
    End Function
    ''' <summary>
    ''' Restores one database in place from initDatabasePath\&lt;name&gt;.bak, with no file
    ''' relocation. It returns True unless the command reports zero rows or throws.
    ''' </summary>
    Public Function restoreDatabase(initDatabasePath As String, initDBName As String) As Boolean
        Dim commandString As New StringBuilder
        Dim resultBoolean As Boolean = False
        Dim conn As DbConnection = DBfactory.CreateConnection
        ' The connection comes from masterConString; a RESTORE cannot go ahead while sessions are
        ' using the target database, so this connection must not be one of them.
        conn.ConnectionString = masterConString
        Dim cmd As DbCommand = conn.CreateCommand
        cmd.CommandType = CommandType.Text
        cmd.Connection = conn
        cmd.CommandTimeout = 0

        Dim initState As ConnectionState = conn.State
        Try
            If ConnectionState.Closed = conn.State Then
                conn.Open()
            End If
            commandString = New StringBuilder
            commandString.Append("RESTORE DATABASE [" & sqlName(initDBName) & "] FROM  DISK = N'")
            commandString.Append(sqlText(initDatabasePath))
            commandString.Append("\" & sqlText(initDBName) & ".bak' WITH ")
            ' REPLACE lets the restore overwrite the existing database even when the server's
            ' usual checks would refuse it.
            commandString.Append(" FILE = 1,  NOUNLOAD, REPLACE, STATS = 10")
            cmd.CommandText = commandString.ToString
            qualifyParameterDBCommand(cmd)

            If cmd.ExecuteNonQuery() = 0 Then
                resultBoolean = False
            Else
                resultBoolean = True
            End If
        Catch ex As Exception
            resultBoolean = False
        Finally
            If ConnectionState.Closed = initState Then
                conn.Close()
            End If
        End Try
        Return resultBoolean
    End Function
    ''' <summary>
    ''' Evaluates 0 = 0 and returns True; none of its arguments are read and initError is left as
    ''' the caller passed it.
    ''' </summary>
    Public Function restoreAllDataBase(initPath As String, Optional ByRef initError As String = "", Optional initDatabaseNewLocation As String = "") As Boolean

        Return 0 = 0

    End Function

    ''' <summary>
    ''' Returns True by the same expression; initPath and initError are not read or changed.
    ''' </summary>
    Public Function backUpAllDataBase(initPath As String, Optional ByRef initError As String = "") As Boolean
        Return 0 = 0
    End Function

    ''' <summary>
    ''' Restores the same nine databases, in the same order as the backup, from &lt;name&gt;.bak
    ''' files in initDatabasePath, and returns one message line per failed database.
    ''' </summary>
    Public Function restoreDatabase(initDatabasePath As String) As String
        Dim commandString As New StringBuilder
        Dim initError As String = ""
        Dim conn As DbConnection = DBfactory.CreateConnection
        conn.ConnectionString = masterConString
        Dim cmd As DbCommand = conn.CreateCommand
        cmd.CommandType = CommandType.Text
        cmd.Connection = conn
        cmd.CommandTimeout = 0

        Dim initState As ConnectionState = conn.State
        Try
            If ConnectionState.Closed = conn.State Then
                conn.Open()
            End If
            commandString = New StringBuilder
            commandString.Append("RESTORE DATABASE [customerPos] FROM  DISK = N'")
            commandString.Append(sqlText(initDatabasePath))
            commandString.Append("\customerPos.bak' WITH ")
            ' Unlike the single-database restore, this text has no REPLACE, so the server applies
            ' its normal safety checks before it overwrites an existing database.
            commandString.Append(" FILE = 1,  NOUNLOAD,  STATS = 10")
            cmd.CommandText = commandString.ToString
            qualifyParameterDBCommand(cmd)

            If cmd.ExecuteNonQuery() = 0 Then
                initError = initError & "Fail to Restore Database For CustomerPos" & vbCrLf
            End If

        Catch ex As Exception
            ' An exception and a zero count produce the same line, and the loop over databases
            ' carries on either way.
            initError = initError & "Fail to Restore Database For CustomerPos" & vbCrLf
        Finally
            If ConnectionState.Closed = initState Then
                conn.Close()
            End If
        End Try

        ' Reopens the shared connection if the previous Finally closed it; initState still holds
        ' the state read before the first block.
        Try
            If ConnectionState.Closed = conn.State Then
                conn.Open()
            End If
            commandString = New StringBuilder
            commandString.Append("RESTORE DATABASE [employeePos] FROM  DISK = N'")
            commandString.Append(sqlText(initDatabasePath))
            commandString.Append("\employeePos.bak' WITH ")
            commandString.Append(" FILE = 1,  NOUNLOAD,  STATS = 10")
            cmd.CommandText = commandString.ToString
            qualifyParameterDBCommand(cmd)

            If cmd.ExecuteNonQuery() = 0 Then
                initError = initError & "Fail to Restore Database For EmployeePos" & vbCrLf
            End If

        Catch ex As Exception
            initError = initError & "Fail to Restore Database For EmployeePos" & vbCrLf
        Finally
            If ConnectionState.Closed = initState Then
                conn.Close()
            End If
        End Try
        Try
            If ConnectionState.Closed = conn.State Then
                conn.Open()
            End If
            commandString = New StringBuilder
            commandString.Append("RESTORE DATABASE [giftCardPos] FROM  DISK = N'")
            commandString.Append(sqlText(initDatabasePath))
            commandString.Append("\giftCardPos.bak' WITH ")
            commandString.Append(" FILE = 1,  NOUNLOAD,  STATS = 10")
            cmd.CommandText = commandString.ToString
            qualifyParameterDBCommand(cmd)

            If cmd.ExecuteNonQuery() = 0 Then
                initError = initError & "Fail to Restore Database For GiftCardPos" & vbCrLf
            End If

        Catch ex As Exception
            initError = initError & "Fail to Restore Database For GiftCardPos" & vbCrLf
        Finally
            If ConnectionState.Closed = initState Then
                conn.Close()
            End If
        End Try

        Try
            If ConnectionState.Closed = conn.State Then
                conn.Open()
            End If
            commandString = New StringBuilder
            commandString.Append("RESTORE DATABASE [restaurantPos] FROM  DISK = N'")
            commandString.Append(sqlText(initDatabasePath))
            commandString.Append("\restaurantPos.bak' WITH ")
            commandString.Append(" FILE = 1,  NOUNLOAD,  STATS = 10")
            cmd.CommandText = commandString.ToString
            qualifyParameterDBCommand(cmd)

            If cmd.ExecuteNonQuery() = 0 Then
                initError = initError & "Fail to Restore Database For RestaurantPos" & vbCrLf
            End If

        Catch ex As Exception
            initError = initError & "Fail to Restore Database For RestaurantPos" & vbCrLf
        Finally
            If ConnectionState.Closed = initState Then
                conn.Close()
            End If
        End Try


        Try
            If ConnectionState.Closed = conn.State Then
                conn.Open()
            End If
            commandString = New StringBuilder
            commandString.Append("RESTORE DATABASE [rewardPos] FROM  DISK = N'")
            commandString.Append(sqlText(initDatabasePath))
            commandString.Append("\rewardPos.bak' WITH ")
            commandString.Append(" FILE = 1,  NOUNLOAD,  STATS = 10")
            cmd.CommandText = commandString.ToString
            qualifyParameterDBCommand(cmd)

            If cmd.ExecuteNonQuery() = 0 Then
                initError = initError & "Fail to Restore Database For RewardPos" & vbCrLf
            End If

        Catch ex As Exception
            initError = initError & "Fail to Restore Database For RewardPos" & vbCrLf
        Finally
            If ConnectionState.Closed = initState Then
                conn.Close()
            End If
        End Try


        Try
            If ConnectionState.Closed = conn.State Then
                conn.Open()
            End If
            commandString = New StringBuilder
            commandString.Append("RESTORE DATABASE [transactionPos] FROM  DISK = N'")
            commandString.Append(sqlText(initDatabasePath))
            commandString.Append("\transactionPos.bak' WITH ")
            commandString.Append(" FILE = 1,  NOUNLOAD,  STATS = 10")
            cmd.CommandText = commandString.ToString
            qualifyParameterDBCommand(cmd)

            If cmd.ExecuteNonQuery() = 0 Then
                initError = initError & "Fail to restore Database For TransactionPos" & vbCrLf
            End If

        Catch ex As Exception
            initError = initError & "Fail to restore Database For TransactionPos" & vbCrLf
        Finally
            If ConnectionState.Closed = initState Then
                conn.Close()
            End If
        End Try


        ' Messages from transactionPos onward start with lower-case restore, so callers that match
        ' on message text must allow for both spellings.
        Try
            If ConnectionState.Closed = conn.State Then
                conn.Open()
            End If
            commandString = New StringBuilder
            commandString.Append("RESTORE DATABASE [logPos] FROM  DISK = N'")
            commandString.Append(sqlText(initDatabasePath))
            commandString.Append("\logPos.bak' WITH ")
            commandString.Append(" FILE = 1,  NOUNLOAD,  STATS = 10")
            cmd.CommandText = commandString.ToString
            qualifyParameterDBCommand(cmd)

            If cmd.ExecuteNonQuery() = 0 Then
                initError = initError & "Fail to restore Database For logPos" & vbCrLf
            End If

        Catch ex As Exception
            initError = initError & "Fail to restore Database For logPos" & vbCrLf
        Finally
            If ConnectionState.Closed = initState Then
                conn.Close()
            End If
        End Try

        Try
            If ConnectionState.Closed = conn.State Then
                conn.Open()
            End If
            commandString = New StringBuilder
            commandString.Append("RESTORE DATABASE [inventoryPos] FROM  DISK = N'")
            commandString.Append(sqlText(initDatabasePath))
            commandString.Append("\inventoryPos.bak' WITH ")
            commandString.Append(" FILE = 1,  NOUNLOAD,  STATS = 10")
            cmd.CommandText = commandString.ToString
            qualifyParameterDBCommand(cmd)

            If cmd.ExecuteNonQuery() = 0 Then
                initError = initError & "Fail to restore Database For inventoryPos" & vbCrLf
            End If

        Catch ex As Exception
            initError = initError & "Fail to restore Database For inventoryPos" & vbCrLf
        Finally
            If ConnectionState.Closed = initState Then
                conn.Close()
            End If
        End Try

        ' Last of the nine restores; any failure here is only the final line of the returned text.
        Try
            If ConnectionState.Closed = conn.State Then
                conn.Open()
            End If
            commandString = New StringBuilder
            commandString.Append("RESTORE DATABASE [webOrderPos] FROM  DISK = N'")
            commandString.Append(sqlText(initDatabasePath))
            commandString.Append("\webOrderPos.bak' WITH ")
            commandString.Append(" FILE = 1,  NOUNLOAD,  STATS = 10")
            cmd.CommandText = commandString.ToString
            qualifyParameterDBCommand(cmd)

            If cmd.ExecuteNonQuery() = 0 Then
                initError = initError & "Fail to restore Database For webOrderPos" & vbCrLf
            End If

        Catch ex As Exception
            initError = initError & "Fail to restore Database For webOrderPos" & vbCrLf
        Finally
            If ConnectionState.Closed = initState Then
                conn.Close()
            End If
        End Try


        ' An empty string means every restore reported a nonzero count without throwing.
        Return initError
    End Function


End Class

Imports System.Data.Common
Imports System.Text

Partial Public Class dbService

    ''' <summary>
    ''' Counts and sums the tip column of extraTip rows whose transactionTime falls between the two
    ''' dates, inclusive at both ends, leaving out rows whose status is "Void". A terminal number of
    ''' -1 and an empty employee, store or clause string each mean that filter is skipped. On a
    ''' database error a fresh extraTip is returned, so the caller sees default values rather than a
    ''' half-filled record.
    ''' </summary>
    Public Function getTotalExtraTip(ByVal initStartTime As Date, ByVal initStopTime As Date, Optional ByVal initTerminalNo As Integer = -1,
Optional ByVal initEmployeeID As String = "",
Optional ByVal initStoreID As String = "",
Optional ByVal initSqlClause As String = "") As extraTip
        ' Reads from the connection string held in trnConString, the same source the credit-card
        ' queries and getLastOrderID use.
        Dim trnConnection As DbConnection = DBfactory.CreateConnection()
        trnConnection.ConnectionString = trnConString
        Dim trnCommand As DbCommand = trnConnection.CreateCommand()
        Dim trnReader As DbDataReader
        Dim sqlStr As New StringBuilder
        Dim vExtraTip As New extraTip

        trnCommand.Connection = trnConnection
        trnCommand.CommandType = CommandType.Text

        ' There is no GROUP BY, so the aggregate always returns exactly one row. When nothing
        ' matches, CountA is 0 and the tip sum is NULL, which is why both reads below go through
        ' valDB with a fallback of 0.
        sqlStr.Append("SELECT count(*) as CountA, sum(tip) as tip FROM [extraTip] ")
        ' The ? markers are filled by position, not by name. The parameter names added below are
        ' only labels, so the order of the cmdParameterAdd calls must match the order of the
        ' markers in the text.
        sqlStr.Append(" where transactionTime BETWEEN ? AND ?")
        sqlStr.Append(" and [status] <> ? ")
        ' The name says checkInTime, but this value fills the first BETWEEN marker on
        ' transactionTime. Renaming it has no effect; moving the call would swap the range ends.
        cmdParameterAdd("@checkInTime", DbType.DateTime, initStartTime, trnCommand)
        cmdParameterAdd("@checkInTime1", DbType.DateTime, initStopTime, trnCommand)
        ' Status is compared as text, so only rows whose status is exactly the string Void are
        ' excluded.
        cmdParameterAdd("@status", DbType.String, "Void", trnCommand)

        ' Each optional filter appends its marker and adds its parameter in the same block. This
        ' keeps the markers and parameters in step whichever filters are present. With terminal 3
        ' and store "S1", the markers hold start, stop, Void, 3 and "S1", in that order.
        If initTerminalNo <> -1 Then
            sqlStr.Append(" and [terminalNo] = ?")
            cmdParameterAdd("@terminalNo", DbType.Int32, initTerminalNo, trnCommand)
        End If
        If initEmployeeID <> "" Then
            sqlStr.Append(" and [tipByEmployeeID] = ?")
            cmdParameterAdd("@tipByEmployeeID", DbType.String, initEmployeeID, trnCommand)
        End If
        If initStoreID <> "" Then
            sqlStr.Append(" and [storeID] = ?")
            cmdParameterAdd("@storeID", DbType.String, initStoreID, trnCommand)
        End If
        ' The raw clause adds text but no parameter. It is appended after every marker-bearing
        ' filter, so the positional list above still lines up with the markers it adds.
        If initSqlClause <> "" Then
            sqlStr.Append(" and " & initSqlClause)
        End If

        ' The text is assigned only after all fragments are in place, because the optional filters
        ' above may each have added one.
        trnCommand.CommandText = sqlStr.ToString()
        ' The state is captured before Open so that Finally closes the connection only if this
        ' method opened it.
        Dim trnConnectionState As ConnectionState = trnConnection.State

        Try
            ' Open sits inside the Try here, so a connection failure is reported through
            ' displayError and the method returns an empty extraTip instead of throwing.
            If trnConnection.State = ConnectionState.Closed Then trnConnection.Open()
            ' Every command in these methods passes through qualifyParameterDBCommand after its
            ' text and parameters are final and before it executes.
            qualifyParameterDBCommand(trnCommand)
            trnReader = trnCommand.ExecuteReader(CommandBehavior.Default)

            ' With the single aggregate row this loop body runs once, so the fields hold the
            ' values from that row.
            While trnReader.Read

                ' The alias is CountA in the SQL and countA here. Both reads rely on the provider
                ' looking up column names without regard to case.
                vExtraTip.vCount = valDB(trnReader("countA"), 0)
                vExtraTip.vTip = valDB(trnReader("tip"), 0)

            End While

            trnReader.Close()

        Catch ex As Exception

            ' A new record replaces the old one, so a failure after a partial read cannot leave a
            ' mix of old and new values.
            vExtraTip = New extraTip
            displayError(ex, errorType.sql, True, "", True)

        Finally
            ' Reopening is not attempted here. A connection that was already open when the method
            ' started stays open for its owner.
            If trnConnectionState = ConnectionState.Closed Then trnConnection.Close()
        End Try

        Return vExtraTip
    End Function

    ''' <summary>
    ''' Builds a FROM-clause fragment that runs a query on another SQL Server through OPENROWSET
    ''' with the SQLNCLI provider, aliased as a. For example, the arguments "cs" and "SELECT * FROM
    ''' t" give " OPENROWSET('SQLNCLI', 'cs','SELECT * FROM t') AS a".
    ''' </summary>
    Public Function OPENROWSETForMSSQL(ByVal initConnectionString As String, ByVal initSqlStatement As String) As String

        ' Assigning to the function name sets the return value. The leading space lets the result
        ' follow "FROM" without extra spacing.
        OPENROWSETForMSSQL = " OPENROWSET('SQLNCLI', '" & initConnectionString & "','" & initSqlStatement & "') AS a"
    End Function
    ''' <summary>
    ''' Returns only the data-source part of a four-part name. Callers append
    ''' ".database.[dbo].[table]", so "cs" yields " opendatasource('SQLNCLI', 'cs')", which the copy
    ''' methods extend with ".db.[dbo].[taxID]".
    ''' </summary>
    Public Function OpenDataSourceForMSSQL(ByVal initConnectionString As String) As String

        OpenDataSourceForMSSQL = " opendatasource('SQLNCLI', '" & initConnectionString & "')"
    End Function

    ''' <summary>
    ''' Unlike the SQL Server helper, no provider name is fixed here. initConnectionString fills the
    ''' first OPENDATASOURCE argument and initCommandText the second.
    ''' </summary>
    Public Function OpenDataSourceForAccess(ByVal initConnectionString As String, ByVal initCommandText As String) As String

        OpenDataSourceForAccess = " opendatasource('" & initConnectionString & "', '" & initCommandText & "')"
    End Function

    ''' <summary>
    ''' Replaces every row of one table on the backup server with the rows of one table on the
    ''' current server, inside a single transaction on the backup connection. The insert uses SELECT
    ''' * with no column list, so both tables need the same columns in the same order. Returns True
    ''' when both statements ran and the transaction committed.
    ''' </summary>
    Public Function copyTwoTableBetweenTwoSqlServer(ByVal initCurrentSqlConStringForOpenRowset As String, ByVal initCurrentDataBaseAnTableName As String,
                                                    ByVal initBackUpSqlConString As String, ByVal initBackupSqlDataBaseAnTableName As String) As Boolean

        ' The backup server runs both statements and pulls the source rows itself through
        ' OPENROWSET, so it is the one that must be able to reach the current server.
        Dim transConnection As DbConnection = DBfactory.CreateConnection()
        transConnection.ConnectionString = initBackUpSqlConString

        Dim transCommand As DbCommand = transConnection.CreateCommand()
        Dim transaction As DbTransaction
        Dim sqlStr As New StringBuilder
        Dim isError As Boolean

        transCommand.Connection = transConnection
        transCommand.CommandType = CommandType.Text

        ' The state is recorded before Open so that Finally closes only a connection this method
        ' opened.
        Dim trnConnectionState As ConnectionState = transConnection.State
        ' Open and BeginTransaction run before the Try, so a failure in either reaches the caller
        ' as an exception instead of a False return.
        If transConnection.State = ConnectionState.Closed Then transConnection.Open()
        transaction = transConnection.BeginTransaction()
        ' The command is enlisted in the transaction before its first execution, so the delete and
        ' the insert commit or roll back together.
        transCommand.Transaction = transaction

        Try

            ' Deleting first, inside the same transaction, lets a failed insert roll back to the
            ' old rows instead of leaving the backup table empty.
            sqlStr.Append("DELETE FROM " & initBackupSqlDataBaseAnTableName)
            transCommand.CommandText = sqlStr.ToString()
            qualifyParameterDBCommand(transCommand)
            transCommand.ExecuteNonQuery()

            ' A fresh builder keeps the DELETE text out of the INSERT statement. Clearing
            ' parameters leaves the command with no leftover values for the next statement.
            sqlStr = New StringBuilder
            transCommand.Parameters.Clear()

            ' The inner query runs on the current server and its result set feeds the insert. With
            ' table names "db.dbo.t" and "bk.dbo.t", the text is "INSERT INTO bk.dbo.t SELECT *
            ' FROM  OPENROWSET('SQLNCLI', '<cs>','SELECT * FROM db.dbo.t') AS a".
            sqlStr.AppendLine("INSERT INTO " & initBackupSqlDataBaseAnTableName & " SELECT * FROM " & OPENROWSETForMSSQL(initCurrentSqlConStringForOpenRowset,
            "SELECT * FROM " & initCurrentDataBaseAnTableName))

            transCommand.CommandText = sqlStr.ToString()
            qualifyParameterDBCommand(transCommand)
            transCommand.ExecuteNonQuery()

            If isError Then
                transaction.Rollback()
            Else
                ' The commit makes the emptied table and its new rows visible at the same moment.
                ' Readers outside the transaction never see the table between the two steps.
                transaction.Commit()
            End If

        Catch ex As Exception
            ' Setting isError is what turns the return value into False.
            isError = True
            ' Rolling back restores the rows the DELETE removed, so a failed copy leaves the
            ' backup table as it was.
            transaction.Rollback()
            displayError(ex, errorType.sql, True, "", True)

        Finally
            ' By this point the transaction has been either committed or rolled back, so closing
            ' the connection cannot discard pending work.
            If trnConnectionState = ConnectionState.Closed Then transConnection.Close()
        End Try

        ' True only when the Catch did not run.
        Return Not (isError)
    End Function

    ''' <summary>
    ''' Replaces nine menu-related tables on the backup database with copies from the current
    ''' database, all in one transaction. The source tables are reached through OPENDATASOURCE
    ''' four-part names. Any error text is appended to initErrorMsg, and the return is False.
    ''' </summary>
    Public Function copyMenuBetweenTwoSqlServer(ByVal initCurrentSqlConStringForOpenDataSource As String, ByVal initCurrentDataBase As String,
                                                    ByVal initBackUpSqlConString As String, ByVal initBackupSqlDataBase As String, Optional ByRef initErrorMsg As String = "") As Boolean

        ' Deletes run against unqualified table names in the connection's default database, while
        ' inserts name initBackupSqlDataBase explicitly. The two must be the same database for the
        ' copy to replace rows rather than add to another database.
        Dim transConnection As DbConnection = DBfactory.CreateConnection()
        transConnection.ConnectionString = initBackUpSqlConString

        Dim transCommand As DbCommand = transConnection.CreateCommand()
        Dim transaction As DbTransaction
        Dim sqlStr As New StringBuilder
        Dim isError As Boolean

        transCommand.Connection = transConnection
        transCommand.CommandType = CommandType.Text
        ' CommandTimeout applies to each statement separately, so every delete and insert gets 120
        ' seconds. That is twice the 60 used by the other copy methods.
        transCommand.CommandTimeout = 120

        ' As above, Open and BeginTransaction sit outside the Try, so a connection failure throws
        ' to the caller.
        Dim trnConnectionState As ConnectionState = transConnection.State
        If transConnection.State = ConnectionState.Closed Then transConnection.Open()
        transaction = transConnection.BeginTransaction()
        transCommand.Transaction = transaction

        Try
            ' The first seven tables are deleted in exactly the reverse of the order in which they
            ' are inserted below. menuAutoSubDish goes first here and is inserted last among them,
            ' so that order must be kept together if tables are added.
            sqlStr.Append("DELETE FROM [menuAutoSubDish]")
            transCommand.CommandText = sqlStr.ToString()
            qualifyParameterDBCommand(transCommand)
            transCommand.ExecuteNonQuery()

            sqlStr = New StringBuilder
            sqlStr.Append("DELETE FROM [menuDishCombo]")
            transCommand.CommandText = sqlStr.ToString()
            qualifyParameterDBCommand(transCommand)
            transCommand.ExecuteNonQuery()

            sqlStr = New StringBuilder
            sqlStr.Append("DELETE FROM [menuDishRelate]")
            transCommand.CommandText = sqlStr.ToString()
            qualifyParameterDBCommand(transCommand)
            transCommand.ExecuteNonQuery()

            sqlStr = New StringBuilder
            sqlStr.Append("DELETE FROM [menuSubDish]")
            transCommand.CommandText = sqlStr.ToString()
            qualifyParameterDBCommand(transCommand)
            transCommand.ExecuteNonQuery()

            sqlStr = New StringBuilder
            sqlStr.Append("DELETE FROM [menuDish]")
            transCommand.CommandText = sqlStr.ToString()
            qualifyParameterDBCommand(transCommand)
            transCommand.ExecuteNonQuery()

            sqlStr = New StringBuilder
            sqlStr.Append("DELETE FROM [menuFoodType]")
            transCommand.CommandText = sqlStr.ToString()
            qualifyParameterDBCommand(transCommand)
            transCommand.ExecuteNonQuery()

            sqlStr = New StringBuilder
            sqlStr.Append("DELETE FROM [taxID]")
            transCommand.CommandText = sqlStr.ToString()
            qualifyParameterDBCommand(transCommand)
            transCommand.ExecuteNonQuery()

            sqlStr = New StringBuilder
            sqlStr.Append("DELETE FROM [printer]")
            transCommand.CommandText = sqlStr.ToString()
            qualifyParameterDBCommand(transCommand)
            transCommand.ExecuteNonQuery()

            sqlStr = New StringBuilder
            sqlStr.Append("DELETE FROM [itemImage]")
            transCommand.CommandText = sqlStr.ToString()
            qualifyParameterDBCommand(transCommand)
            transCommand.ExecuteNonQuery()

            sqlStr = New StringBuilder
            ' Produces a four-part name, for example bk.[dbo].[taxID] filled from
            ' opendatasource('SQLNCLI', '<cs>').db.[dbo].[taxID]. SELECT * requires both copies of
            ' the table to have matching column order.
            sqlStr.AppendLine("INSERT INTO " & initBackupSqlDataBase & ".[dbo].[taxID] SELECT * FROM " & OpenDataSourceForMSSQL(initCurrentSqlConStringForOpenDataSource) & "." & initCurrentDataBase & ".[dbo].[taxID]")
            transCommand.CommandText = sqlStr.ToString()
            qualifyParameterDBCommand(transCommand)
            transCommand.ExecuteNonQuery()

            sqlStr = New StringBuilder
            sqlStr.AppendLine("INSERT INTO " & initBackupSqlDataBase & ".[dbo].[menuFoodType] SELECT * FROM " & OpenDataSourceForMSSQL(initCurrentSqlConStringForOpenDataSource) & "." & initCurrentDataBase & ".[dbo].[menuFoodType]")
            transCommand.CommandText = sqlStr.ToString()
            qualifyParameterDBCommand(transCommand)
            transCommand.ExecuteNonQuery()

            sqlStr = New StringBuilder
            sqlStr.AppendLine("INSERT INTO " & initBackupSqlDataBase & ".[dbo].[menuDish] SELECT * FROM " & OpenDataSourceForMSSQL(initCurrentSqlConStringForOpenDataSource) & "." & initCurrentDataBase & ".[dbo].[menuDish]")
            transCommand.CommandText = sqlStr.ToString()
            qualifyParameterDBCommand(transCommand)
            transCommand.ExecuteNonQuery()

            sqlStr = New StringBuilder
            sqlStr.AppendLine("INSERT INTO " & initBackupSqlDataBase & ".[dbo].[menuSubDish] SELECT * FROM " & OpenDataSourceForMSSQL(initCurrentSqlConStringForOpenDataSource) & "." & initCurrentDataBase & ".[dbo].[menuSubDish]")
            transCommand.CommandText = sqlStr.ToString()
            qualifyParameterDBCommand(transCommand)
            transCommand.ExecuteNonQuery()

            sqlStr = New StringBuilder
            sqlStr.AppendLine("INSERT INTO " & initBackupSqlDataBase & ".[dbo].[menuDishRelate] SELECT * FROM " & OpenDataSourceForMSSQL(initCurrentSqlConStringForOpenDataSource) & "." & initCurrentDataBase & ".[dbo].[menuDishRelate]")
            transCommand.CommandText = sqlStr.ToString()
            qualifyParameterDBCommand(transCommand)
            transCommand.ExecuteNonQuery()

            sqlStr = New StringBuilder
            sqlStr.AppendLine("INSERT INTO " & initBackupSqlDataBase & ".[dbo].[menuDishCombo] SELECT * FROM " & OpenDataSourceForMSSQL(initCurrentSqlConStringForOpenDataSource) & "." & initCurrentDataBase & ".[dbo].[menuDishCombo]")
            transCommand.CommandText = sqlStr.ToString()
            qualifyParameterDBCommand(transCommand)
            transCommand.ExecuteNonQuery()

            sqlStr = New StringBuilder
            ' menuAutoSubDish is inserted after menuDish, menuSubDish, menuDishRelate and
            ' menuDishCombo, mirroring its place as the first table deleted.
            sqlStr.AppendLine("INSERT INTO " & initBackupSqlDataBase & ".[dbo].[menuAutoSubDish] SELECT * FROM " & OpenDataSourceForMSSQL(initCurrentSqlConStringForOpenDataSource) & "." & initCurrentDataBase & ".[dbo].[menuAutoSubDish]")
            transCommand.CommandText = sqlStr.ToString()
            qualifyParameterDBCommand(transCommand)
            transCommand.ExecuteNonQuery()

            sqlStr = New StringBuilder
            ' printer and itemImage are deleted last and inserted last, outside the reversed order
            ' used for the other tables.
            sqlStr.AppendLine("INSERT INTO " & initBackupSqlDataBase & ".[dbo].[printer] SELECT * FROM " & OpenDataSourceForMSSQL(initCurrentSqlConStringForOpenDataSource) & "." & initCurrentDataBase & ".[dbo].[printer]")
            transCommand.CommandText = sqlStr.ToString()
            qualifyParameterDBCommand(transCommand)
            transCommand.ExecuteNonQuery()

            sqlStr = New StringBuilder
            sqlStr.AppendLine("INSERT INTO " & initBackupSqlDataBase & ".[dbo].[itemImage] SELECT * FROM " & OpenDataSourceForMSSQL(initCurrentSqlConStringForOpenDataSource) & "." & initCurrentDataBase & ".[dbo].[itemImage]")
            transCommand.CommandText = sqlStr.ToString()
            qualifyParameterDBCommand(transCommand)
            transCommand.ExecuteNonQuery()

            If isError Then
                transaction.Rollback()
            Else
                transaction.Commit()
            End If

        Catch ex As Exception
            ' The message is appended rather than assigned, so one string passed through several
            ' copy calls collects the failure text from each of them.
            initErrorMsg = initErrorMsg & ex.Message
            isError = True
            transaction.Rollback()
            displayError(ex, errorType.sql, False, "", True)

        Finally
            If trnConnectionState = ConnectionState.Closed Then transConnection.Close()
        End Try

        ' A False return means the rollback has already been attempted and initErrorMsg carries
        ' the exception text.
        Return Not (isError)
    End Function

    ''' <summary>
    ''' Replaces six store-setting tables on the backup database from the current database in one
    ''' transaction, following the same delete-then-insert pattern and error reporting as the menu
    ''' copy. Each statement has a 60-second timeout.
    ''' </summary>
    Public Function copyStoreSettingBetweenTwoSqlServer(ByVal initCurrentSqlConStringForOpenDataSource As String, ByVal initCurrentDataBase As String,
                                                    ByVal initBackUpSqlConString As String, ByVal initBackupSqlDataBase As String, Optional ByRef initErrorMsg As String = "") As Boolean

        Dim transConnection As DbConnection = DBfactory.CreateConnection()
        transConnection.ConnectionString = initBackUpSqlConString

        Dim transCommand As DbCommand = transConnection.CreateCommand()
        Dim transaction As DbTransaction
        Dim sqlStr As New StringBuilder
        Dim isError As Boolean

        transCommand.Connection = transConnection
        transCommand.CommandType = CommandType.Text
        ' 60 seconds per statement, half the timeout used for the menu copy.
        transCommand.CommandTimeout = 60

        Dim trnConnectionState As ConnectionState = transConnection.State
        If transConnection.State = ConnectionState.Closed Then transConnection.Open()
        transaction = transConnection.BeginTransaction()
        transCommand.Transaction = transaction

        Try
            sqlStr = New StringBuilder
            ' tableLayout is deleted before tableSection, and tableSection is inserted before
            ' tableLayout. This order is kept for the section and layout pair.
            sqlStr.Append("DELETE FROM [tableLayout]")
            transCommand.CommandText = sqlStr.ToString()
            qualifyParameterDBCommand(transCommand)
            transCommand.ExecuteNonQuery()

            sqlStr = New StringBuilder
            sqlStr.Append("DELETE FROM [tableSection]")
            transCommand.CommandText = sqlStr.ToString()
            qualifyParameterDBCommand(transCommand)
            transCommand.ExecuteNonQuery()

            sqlStr = New StringBuilder
            sqlStr.Append("DELETE FROM [tableGroup]")
            transCommand.CommandText = sqlStr.ToString()
            qualifyParameterDBCommand(transCommand)
            transCommand.ExecuteNonQuery()

            sqlStr = New StringBuilder
            sqlStr.Append("DELETE FROM [misc]")
            transCommand.CommandText = sqlStr.ToString()
            qualifyParameterDBCommand(transCommand)
            transCommand.ExecuteNonQuery()

            sqlStr = New StringBuilder
            sqlStr.Append("DELETE FROM [storeInfo]")
            transCommand.CommandText = sqlStr.ToString()
            qualifyParameterDBCommand(transCommand)
            transCommand.ExecuteNonQuery()

            sqlStr = New StringBuilder
            sqlStr.Append("DELETE FROM [deviceLicense]")
            transCommand.CommandText = sqlStr.ToString()
            qualifyParameterDBCommand(transCommand)
            transCommand.ExecuteNonQuery()


            sqlStr = New StringBuilder
            transCommand.Parameters.Clear()

            sqlStr = New StringBuilder
            ' Inserts begin only after all six deletes have run, so no source row can be removed
            ' by a later delete in the same transaction.
            sqlStr.AppendLine("INSERT INTO " & initBackupSqlDataBase & ".[dbo].[tableSection] SELECT * FROM " & OpenDataSourceForMSSQL(initCurrentSqlConStringForOpenDataSource) & "." & initCurrentDataBase & ".[dbo].[tableSection]")
            transCommand.CommandText = sqlStr.ToString()
            qualifyParameterDBCommand(transCommand)
            transCommand.ExecuteNonQuery()

            sqlStr = New StringBuilder
            sqlStr.AppendLine("INSERT INTO " & initBackupSqlDataBase & ".[dbo].[tableLayout] SELECT * FROM " & OpenDataSourceForMSSQL(initCurrentSqlConStringForOpenDataSource) & "." & initCurrentDataBase & ".[dbo].[tableLayout]")
            transCommand.CommandText = sqlStr.ToString()
            qualifyParameterDBCommand(transCommand)
            transCommand.ExecuteNonQuery()

            sqlStr = New StringBuilder
            sqlStr.AppendLine("INSERT INTO " & initBackupSqlDataBase & ".[dbo].[tableGroup] SELECT * FROM " & OpenDataSourceForMSSQL(initCurrentSqlConStringForOpenDataSource) & "." & initCurrentDataBase & ".[dbo].[tableGroup]")
            transCommand.CommandText = sqlStr.ToString()
            qualifyParameterDBCommand(transCommand)
            transCommand.ExecuteNonQuery()

            sqlStr = New StringBuilder
            sqlStr.AppendLine("INSERT INTO " & initBackupSqlDataBase & ".[dbo].[misc] SELECT * FROM " & OpenDataSourceForMSSQL(initCurrentSqlConStringForOpenDataSource) & "." & initCurrentDataBase & ".[dbo].[misc]")
            transCommand.CommandText = sqlStr.ToString()
            qualifyParameterDBCommand(transCommand)
            transCommand.ExecuteNonQuery()

            sqlStr = New StringBuilder
            sqlStr.AppendLine("INSERT INTO " & initBackupSqlDataBase & ".[dbo].[storeInfo] SELECT * FROM " & OpenDataSourceForMSSQL(initCurrentSqlConStringForOpenDataSource) & "." & initCurrentDataBase & ".[dbo].[storeInfo]")
            transCommand.CommandText = sqlStr.ToString()
            qualifyParameterDBCommand(transCommand)
            transCommand.ExecuteNonQuery()

            sqlStr = New StringBuilder
            sqlStr.AppendLine("INSERT INTO " & initBackupSqlDataBase & ".[dbo].[deviceLicense] SELECT * FROM " & OpenDataSourceForMSSQL(initCurrentSqlConStringForOpenDataSource) & "." & initCurrentDataBase & ".[dbo].[deviceLicense]")
            transCommand.CommandText = sqlStr.ToString()
            qualifyParameterDBCommand(transCommand)
            transCommand.ExecuteNonQuery()

            If isError Then
                transaction.Rollback()
            Else
                transaction.Commit()
            End If

        Catch ex As Exception
            ' The rollback runs before the message is appended. Here, unlike the menu copy,
            ' initErrorMsg is updated after the rollback.
            isError = True
            transaction.Rollback()
            ' Appending keeps any earlier text the caller passed in.
            initErrorMsg = initErrorMsg & ex.Message
            displayError(ex, errorType.sql, False, "", True)

        Finally
            If trnConnectionState = ConnectionState.Closed Then transConnection.Close()
        End Try

        Return Not (isError)
    End Function

    ''' <summary>
    ''' Replaces the single employeeInfo table on the backup database from the current database
    ''' inside a transaction, using the same timeout, error reporting and return rule as the
    ''' store-setting copy.
    ''' </summary>
    Public Function copyEmployeeSettingBetweenTwoSqlServer(ByVal initCurrentSqlConStringForOpenDataSource As String, ByVal initCurrentDataBase As String,
                                                    ByVal initBackUpSqlConString As String, ByVal initBackupSqlDataBase As String, Optional ByRef initErrorMsg As String = "") As Boolean

        Dim transConnection As DbConnection = DBfactory.CreateConnection()
        transConnection.ConnectionString = initBackUpSqlConString

        Dim transCommand As DbCommand = transConnection.CreateCommand()
        Dim transaction As DbTransaction
        Dim sqlStr As New StringBuilder
        Dim isError As Boolean

        transCommand.Connection = transConnection
        transCommand.CommandType = CommandType.Text
        transCommand.CommandTimeout = 60

        Dim trnConnectionState As ConnectionState = transConnection.State
        If transConnection.State = ConnectionState.Closed Then transConnection.Open()
        transaction = transConnection.BeginTransaction()
        transCommand.Transaction = transaction

        Try
            ' The delete uses the default database of the backup connection, while the insert
            ' below names initBackupSqlDataBase. Both must refer to the same database.
            sqlStr = New StringBuilder
            sqlStr.Append("DELETE FROM [employeeInfo]")
            transCommand.CommandText = sqlStr.ToString()
            qualifyParameterDBCommand(transCommand)
            transCommand.ExecuteNonQuery()

            sqlStr = New StringBuilder
            transCommand.Parameters.Clear()

            sqlStr = New StringBuilder
            ' The whole employeeInfo table is copied with SELECT *, so both copies need the same
            ' column order.
            sqlStr.AppendLine("INSERT INTO " & initBackupSqlDataBase & ".[dbo].[employeeInfo] SELECT * FROM " & OpenDataSourceForMSSQL(initCurrentSqlConStringForOpenDataSource) & "." & initCurrentDataBase & ".[dbo].[employeeInfo]")
            transCommand.CommandText = sqlStr.ToString()
            qualifyParameterDBCommand(transCommand)
            transCommand.ExecuteNonQuery()

            If isError Then
                transaction.Rollback()
            Else
                transaction.Commit()
            End If

        Catch ex As Exception
            isError = True
            transaction.Rollback()
            initErrorMsg = initErrorMsg & ex.Message
            displayError(ex, errorType.sql, False, "", True)

        Finally
            If trnConnectionState = ConnectionState.Closed Then transConnection.Close()
        End Try

        Return Not (isError)
    End Function

    ''' <summary>
    ''' Replaces seven customer-related tables on the backup database from the current database in
    ''' one transaction. All seven deletes run first, then the inserts in the same table order, with
    ''' errors appended to initErrorMsg.
    ''' </summary>
    Public Function copyCustomerInfoSettingBetweenTwoSqlServer(ByVal initCurrentSqlConStringForOpenDataSource As String, ByVal initCurrentDataBase As String,
                                                    ByVal initBackUpSqlConString As String, ByVal initBackupSqlDataBase As String, Optional ByRef initErrorMsg As String = "") As Boolean

        Dim transConnection As DbConnection = DBfactory.CreateConnection()
        transConnection.ConnectionString = initBackUpSqlConString

        Dim transCommand As DbCommand = transConnection.CreateCommand()
        Dim transaction As DbTransaction
        Dim sqlStr As New StringBuilder
        Dim isError As Boolean

        transCommand.Connection = transConnection
        transCommand.CommandType = CommandType.Text
        transCommand.CommandTimeout = 60

        Dim trnConnectionState As ConnectionState = transConnection.State
        If transConnection.State = ConnectionState.Closed Then transConnection.Open()
        transaction = transConnection.BeginTransaction()
        transCommand.Transaction = transaction

        Try
            sqlStr = New StringBuilder
            ' Deletes and inserts follow one order: City, customerInfo, custSendInfo, itemDeduct,
            ' remark, streetName, customerNote. Unlike the menu copy, the inserts do not reverse
            ' the delete order.
            sqlStr.Append("DELETE FROM [City]")
            transCommand.CommandText = sqlStr.ToString()
            qualifyParameterDBCommand(transCommand)
            transCommand.ExecuteNonQuery()

            sqlStr = New StringBuilder
            transCommand.Parameters.Clear()

            sqlStr = New StringBuilder
            sqlStr.Append("DELETE FROM [customerInfo]")
            transCommand.CommandText = sqlStr.ToString()
            qualifyParameterDBCommand(transCommand)
            transCommand.ExecuteNonQuery()

            sqlStr = New StringBuilder
            transCommand.Parameters.Clear()

            sqlStr = New StringBuilder
            sqlStr.Append("DELETE FROM [custSendInfo]")
            transCommand.CommandText = sqlStr.ToString()
            qualifyParameterDBCommand(transCommand)
            transCommand.ExecuteNonQuery()

            sqlStr = New StringBuilder
            transCommand.Parameters.Clear()

            sqlStr = New StringBuilder
            sqlStr.Append("DELETE FROM [itemDeduct]")
            transCommand.CommandText = sqlStr.ToString()
            qualifyParameterDBCommand(transCommand)
            transCommand.ExecuteNonQuery()

            sqlStr = New StringBuilder
            transCommand.Parameters.Clear()

            sqlStr = New StringBuilder
            sqlStr.Append("DELETE FROM [remark]")
            transCommand.CommandText = sqlStr.ToString()
            qualifyParameterDBCommand(transCommand)
            transCommand.ExecuteNonQuery()

            sqlStr = New StringBuilder
            transCommand.Parameters.Clear()

            sqlStr = New StringBuilder
            sqlStr.Append("DELETE FROM [streetName]")
            transCommand.CommandText = sqlStr.ToString()
            qualifyParameterDBCommand(transCommand)
            transCommand.ExecuteNonQuery()

            sqlStr = New StringBuilder
            ' Only this delete is schema-qualified. It still resolves in the connection's default
            ' database, like the others.
            sqlStr.Append("DELETE FROM [dbo].[customerNote]")
            transCommand.CommandText = sqlStr.ToString()
            qualifyParameterDBCommand(transCommand)
            transCommand.ExecuteNonQuery()

            sqlStr = New StringBuilder
            transCommand.Parameters.Clear()

            sqlStr = New StringBuilder
            ' Each insert reads the same table name from initCurrentDataBase on the current server
            ' and writes it into initBackupSqlDataBase.
            sqlStr.AppendLine("INSERT INTO " & initBackupSqlDataBase & ".[dbo].[City] SELECT * FROM " & OpenDataSourceForMSSQL(initCurrentSqlConStringForOpenDataSource) & "." & initCurrentDataBase & ".[dbo].[City]")
            transCommand.CommandText = sqlStr.ToString()
            qualifyParameterDBCommand(transCommand)
            transCommand.ExecuteNonQuery()

            sqlStr = New StringBuilder
            transCommand.Parameters.Clear()

            sqlStr = New StringBuilder
            sqlStr.AppendLine("INSERT INTO " & initBackupSqlDataBase & ".[dbo].[customerInfo] SELECT * FROM " & OpenDataSourceForMSSQL(initCurrentSqlConStringForOpenDataSource) & "." & initCurrentDataBase & ".[dbo].[customerInfo]")
            transCommand.CommandText = sqlStr.ToString()
            qualifyParameterDBCommand(transCommand)
            transCommand.ExecuteNonQuery()

            sqlStr = New StringBuilder
            transCommand.Parameters.Clear()

            sqlStr = New StringBuilder
            sqlStr.AppendLine("INSERT INTO " & initBackupSqlDataBase & ".[dbo].[custSendInfo] SELECT * FROM " & OpenDataSourceForMSSQL(initCurrentSqlConStringForOpenDataSource) & "." & initCurrentDataBase & ".[dbo].[custSendInfo]")
            transCommand.CommandText = sqlStr.ToString()
            qualifyParameterDBCommand(transCommand)
            transCommand.ExecuteNonQuery()

            sqlStr = New StringBuilder
            transCommand.Parameters.Clear()

            sqlStr = New StringBuilder
            sqlStr.AppendLine("INSERT INTO " & initBackupSqlDataBase & ".[dbo].[itemDeduct] SELECT * FROM " & OpenDataSourceForMSSQL(initCurrentSqlConStringForOpenDataSource) & "." & initCurrentDataBase & ".[dbo].[itemDeduct]")
            transCommand.CommandText = sqlStr.ToString()
            qualifyParameterDBCommand(transCommand)
            transCommand.ExecuteNonQuery()

            sqlStr = New StringBuilder
            transCommand.Parameters.Clear()

            sqlStr = New StringBuilder
            sqlStr.AppendLine("INSERT INTO " & initBackupSqlDataBase & ".[dbo].[remark] SELECT * FROM " & OpenDataSourceForMSSQL(initCurrentSqlConStringForOpenDataSource) & "." & initCurrentDataBase & ".[dbo].[remark]")
            transCommand.CommandText = sqlStr.ToString()
            qualifyParameterDBCommand(transCommand)
            transCommand.ExecuteNonQuery()

            sqlStr = New StringBuilder
            transCommand.Parameters.Clear()

            sqlStr = New StringBuilder
            sqlStr.AppendLine("INSERT INTO " & initBackupSqlDataBase & ".[dbo].[streetName] SELECT * FROM " & OpenDataSourceForMSSQL(initCurrentSqlConStringForOpenDataSource) & "." & initCurrentDataBase & ".[dbo].[streetName]")
            transCommand.CommandText = sqlStr.ToString()
            qualifyParameterDBCommand(transCommand)
            transCommand.ExecuteNonQuery()

            ' customerNote is inserted last, just as it was deleted last.
            sqlStr = New StringBuilder
            sqlStr.AppendLine("INSERT INTO " & initBackupSqlDataBase & ".[dbo].[customerNote] SELECT * FROM " & OpenDataSourceForMSSQL(initCurrentSqlConStringForOpenDataSource) & "." & initCurrentDataBase & ".[dbo].[customerNote]")
            transCommand.CommandText = sqlStr.ToString()
            qualifyParameterDBCommand(transCommand)
            transCommand.ExecuteNonQuery()

            If isError Then
                transaction.Rollback()
            Else
                transaction.Commit()
            End If

        Catch ex As Exception
            isError = True
            transaction.Rollback()
            initErrorMsg = initErrorMsg & ex.Message
            displayError(ex, errorType.sql, False, "", True)

        Finally
            If trnConnectionState = ConnectionState.Closed Then transConnection.Close()
        End Try

        Return Not (isError)
    End Function

    ''' <summary>
    ''' Returns the orderID of the order with the latest checkInTime, or an empty string when the
    ''' table has no rows or the query fails.
    ''' </summary>
    Public Function getLastOrderID() As String
        Dim trnConnection As DbConnection = DBfactory.CreateConnection()
        trnConnection.ConnectionString = trnConString
        Dim trnCommand As DbCommand = trnConnection.CreateCommand()
        Dim trnReader As DbDataReader
        Dim result As String = ""

        trnCommand.Connection = trnConnection
        trnCommand.CommandType = CommandType.Text
        trnCommand.CommandTimeout = 60
        ' TOP 1 with ORDER BY DESC picks the newest row. If two orders share the latest
        ' checkInTime, which one is returned is not fixed by the query.
        trnCommand.CommandText = "SELECT Top 1 [orderID] FROM [dbo].[order] order by checkInTime DESC"

        Dim trnConnectionState As ConnectionState = trnConnection.State

        Try
            If trnConnection.State = ConnectionState.Closed Then trnConnection.Open()
            qualifyParameterDBCommand(trnCommand)
            trnReader = trnCommand.ExecuteReader(CommandBehavior.Default)
            ' TOP 1 limits this loop to at most one pass. With no rows it never runs, and result
            ' stays empty.
            While trnReader.Read

                ' A NULL orderID becomes an empty string through DBNull.ToString, the same value
                ' returned for an empty table.
                result = trnReader("orderID").ToString

            End While

            trnReader.Close()

        Catch ex As Exception
            ' Resetting to empty makes a failed query return the same value as an empty table.
            ' Only displayError tells the two apart.
            result = ""
            displayError(ex, errorType.sql, False, "", True)
        Finally
            ' The connection is closed only if this method opened it, as in every method here.
            If trnConnectionState = ConnectionState.Closed Then trnConnection.Close()
        End Try

        ' An empty string can mean no orders or an error, so callers should not treat it as a
        ' valid orderID.
        Return result
    End Function

End Class 'dbService

' Reads and writes employee time-card sessions in the employeePos database, and imports printers,
' food types and table sections from spreadsheet workbooks into the menu data. Each method follows
' the same pattern: it builds a connection from DBfactory and writes SQL with positional ?
' placeholders. It adds parameters through cmdParameterAdd in placeholder order, passes the
' command through qualifyParameterDBCommand, runs it, and in Finally closes the connection if it
' was closed on entry. The time-card readers turn each row into a timeCard and return an empty
' list or zero when anything throws, while addNewUpdateTimeCard writes a whole batch inside one
' transaction. The import routines read a worksheet row by row, hand each built object to the
' matching add method and report failures through displayError.
Imports System.Data.Common
Imports System.Drawing
Imports System.Text

Partial Public Class dbService
#Region "EmployeePos"

    ''' <summary>
    ''' Returns the time-card rows whose signInTime falls inside the inclusive range from
    ''' initStartTime to initStopTime, optionally for one employee, sorted by signInTime. When
    ''' initConString is not empty it replaces empConString, so the same query can run against
    ''' another database. On any error the result is an empty list, so callers cannot tell a failure
    ''' from a range with no sessions.
    ''' </summary>
    Public Function getAllEmployeeTimeSession(ByVal initStartTime As Date, ByVal initStopTime As Date, Optional ByVal initEmployeeID As String = "", Optional ByVal isByASC As Boolean = False, Optional ByVal initConString As String = "") As List(Of timeCard)
        Dim vSQLConnection As String
        vSQLConnection = empConString
        If initConString <> "" Then
            vSQLConnection = initConString
        End If
        Dim objA As New timeCard
        Dim connection As DbConnection
        Dim command As DbCommand
        Dim dbReader As DbDataReader
        Dim sqlstr As New StringBuilder


        Dim vList As New List(Of timeCard)
        connection = DBfactory.CreateConnection
        connection.ConnectionString = vSQLConnection
        command = connection.CreateCommand
        command.CommandType = CommandType.Text
        command.Connection = connection


        ' Both branches build the same filter and differ only in sort direction; the optional
        ' employee clause comes before ORDER BY, so the ? placeholders stay in the order the
        ' parameters are added below.
        If isByASC = True Then
            sqlstr.Append("SELECT * FROM [employeePos].[dbo].[timeCard] where signInTime between ? and ?")
            If initEmployeeID <> "" Then
                sqlstr.Append(" and employeeID = ?")
            End If
            sqlstr.Append(" order by signInTime ASC")
        Else
            sqlstr.Append("SELECT * FROM [employeePos].[dbo].[timeCard] where signInTime between ? and ? ")
            If initEmployeeID <> "" Then
                sqlstr.Append(" and employeeID = ?")
            End If
            sqlstr.Append(" order by signInTime DESC")
        End If
        ' Parameters are appended in placeholder order (start, stop, then employee) because the ?
        ' markers carry no names. BETWEEN includes both ends, so a session signed in exactly at
        ' initStopTime is returned.
        cmdParameterAdd("@signInTime", DbType.DateTime, initStartTime, command)
        cmdParameterAdd("@signInTime1", DbType.DateTime, initStopTime, command)
        If initEmployeeID <> "" Then
            cmdParameterAdd("@employeeID", DbType.String, initEmployeeID, command)
        End If


        command.CommandText = sqlstr.ToString
        ' The connection was created just above, so it is normally closed here, and the Finally
        ' block closes it again after reading.
        Dim previousConnectionState As ConnectionState = connection.State
        Try
            If (connection.State = ConnectionState.Closed) Then
                connection.Open()
            End If
            qualifyParameterDBCommand(command)
            dbReader = command.ExecuteReader(CommandBehavior.Default)
            While dbReader.Read
                objA = New timeCard
                With objA

                    .vID = dbReader("ID").ToString
                    .vEmployeeID = dbReader("employeeID").ToString
                    .vSignInTime = dbReader("signInTime")
                    .vSignOutTime = dbReader("signOutTime")
                    .vHourRate = dbReader("hourRate")
                    .vOverTimeHourRate = dbReader("overTimeHourRate")
                    .vShiftID = dbReader("shiftID")
                    .vComment = dbReader("comment")
                    .vLastActionStatus = dbReader("lastActionStatus")
                    .vReportTip = dbReader("reportTip")
                    .vCreditCardTip = dbReader("creditCardTip")
                    ' lastUpdateTime, startBreakTime and stopBreakTime are each read in their own
                    ' Try, so a missing column or a value that cannot be assigned leaves the
                    ' property at whatever the new timeCard already holds, and the row is still
                    ' kept.
                    Try
                        .vLastUpdateTime = dbReader("lastUpdateTime")
                    Catch ex As Exception

                    End Try
                    Try
                        .vStartBreakTime = dbReader("startBreakTime")
                    Catch ex As Exception

                    End Try
                    Try
                        .vStopBreakTime = dbReader("stopBreakTime")
                    Catch ex As Exception

                    End Try
                    .vIsContainBreakHour = valDB(dbReader("isContainBreakHour"), 0)

                    ' ToString turns a DBNull xmlNote into an empty string.
                    .vXmlNote = dbReader("xmlNote").ToString

                End With

                vList.Add(objA)
            End While
            dbReader.Close()
        Catch ex As Exception
            ' A failure part-way through the read discards the rows already collected and returns
            ' an empty list.
            vList = New List(Of timeCard)
        Finally
            If (previousConnectionState = ConnectionState.Closed) Then
                connection.Close()
            End If
        End Try
        Return vList
    End Function
    ''' <summary>
    ''' Returns one entry per signed-out session in the range, each carrying only the employee ID,
    ''' the two tip amounts and the employee's first and last name. Rows are not totalled here, so
    ''' an employee with three sessions appears three times. The left join keeps sessions whose
    ''' employeeID has no employeeInfo row; their names come back as empty strings through ToString.
    ''' </summary>
    Public Function getAllEmployeeTimeSessionSummary(ByVal initStartTime As Date, ByVal initStopTime As Date, Optional ByVal initEmployeeID As String = "", Optional ByVal isByASC As Boolean = False, Optional ByVal initConString As String = "") As List(Of timeCard)
        Dim vSQLConnection As String
        vSQLConnection = empConString
        If initConString <> "" Then
            vSQLConnection = initConString
        End If
        Dim objA As New timeCard
        Dim connection As DbConnection
        Dim command As DbCommand
        Dim dbReader As DbDataReader
        Dim sqlstr As New StringBuilder


        Dim vList As New List(Of timeCard)
        connection = DBfactory.CreateConnection
        connection.ConnectionString = vSQLConnection
        command = connection.CreateCommand
        command.CommandType = CommandType.Text
        command.Connection = connection

        sqlstr.AppendLine(" SELECT ")
        sqlstr.AppendLine("       [timeCard].[employeeID]")
        sqlstr.AppendLine("       ,[timeCard].[reportTip]")
        sqlstr.AppendLine("       ,[timeCard].[creditCardTip]")
        sqlstr.AppendLine(" ,[employeeInfo].[firstName] ,[employeeInfo].[lastName] ")
        sqlstr.AppendLine("   FROM [employeePos].[dbo].[timeCard]")
        sqlstr.AppendLine("   left join  [employeePos].[dbo].[employeeInfo]")
        sqlstr.AppendLine("   on employeeInfo.ID  = timeCard.employeeID ")
        sqlstr.AppendLine(" ")
        ' Only sessions whose lastActionStatus equals SignOut are included; the three parameters
        ' below are added in the order of these three placeholders.
        sqlstr.Append(" where signInTime between ? and ? and lastActionStatus = ? ")
        cmdParameterAdd("@signInTime", DbType.DateTime, initStartTime, command)
        cmdParameterAdd("@signInTime1", DbType.DateTime, initStopTime, command)
        cmdParameterAdd("@lastActionStatus", DbType.String, "SignOut", command)
        ' The employee clause and its parameter are added together, so the placeholder count and
        ' the parameter count stay equal.
        If initEmployeeID <> "" Then
            sqlstr.Append(" and employeeID = ?")
            cmdParameterAdd("@employeeID", DbType.String, initEmployeeID, command)
        End If

        ' This method sorts by firstName, unlike getAllEmployeeTimeSession, which sorts by
        ' signInTime.
        If isByASC = True Then
            sqlstr.Append(" order by firstName ASC")
        Else
            sqlstr.Append(" order by firstName DESC")
        End If
        command.CommandText = sqlstr.ToString
        Dim previousConnectionState As ConnectionState = connection.State
        Try
            If (connection.State = ConnectionState.Closed) Then
                connection.Open()
            End If
            qualifyParameterDBCommand(command)
            dbReader = command.ExecuteReader(CommandBehavior.Default)
            While dbReader.Read
                objA = New timeCard
                With objA
                    .vEmployeeID = dbReader("employeeID").ToString
                    .vReportTip = dbReader("reportTip")
                    .vCreditCardTip = dbReader("creditCardTip")
                    .vFirstName = dbReader("firstName").ToString
                    .vLastName = dbReader("lastName").ToString

                End With

                vList.Add(objA)
            End While
            dbReader.Close()
        Catch ex As Exception
            vList = New List(Of timeCard)
        Finally
            If (previousConnectionState = ConnectionState.Closed) Then
                connection.Close()
            End If
        End Try
        Return vList
    End Function
    ''' <summary>
    ''' Counts time-card rows in the inclusive signInTime range, optionally for one employee, always
    ''' against empConString. The Integer count is widened to the Double return value, and any error
    ''' yields 0.
    ''' </summary>
    Public Function getEmployeeTimeSessionCount(ByVal initStartTime As Date, ByVal initStopTime As Date, Optional ByVal initEmployeeID As String = "", Optional ByVal isByASC As Boolean = False) As Double
        Dim objA As New timeCard
        Dim connection As DbConnection
        Dim command As DbCommand
        Dim dbReader As DbDataReader
        Dim sqlstr As New StringBuilder
        Dim vList As New List(Of String)
        Dim vCount As Integer = 0
        connection = DBfactory.CreateConnection
        connection.ConnectionString = empConString
        command = connection.CreateCommand
        command.CommandType = CommandType.Text
        command.Connection = connection
        sqlstr.Append("SELECT count(*) as countA FROM [employeePos].[dbo].[timeCard] where signInTime between ? and ?")
        If initEmployeeID <> "" Then
            sqlstr.Append(" and employeeID = ?")
        End If

        cmdParameterAdd("@signInTime", DbType.DateTime, initStartTime, command)
        cmdParameterAdd("@signInTime1", DbType.DateTime, initStopTime, command)
        If initEmployeeID <> "" Then
            cmdParameterAdd("@employeeID", DbType.String, initEmployeeID, command)
        End If


        command.CommandText = sqlstr.ToString
        Dim previousConnectionState As ConnectionState = connection.State
        Try
            If (connection.State = ConnectionState.Closed) Then
                connection.Open()
            End If
            qualifyParameterDBCommand(command)
            dbReader = command.ExecuteReader(CommandBehavior.Default)
            ' COUNT(*) returns a single row, so the loop assigns vCount once; when no rows match,
            ' the count read is 0.
            While dbReader.Read
                vCount = valDB(dbReader("countA"), 0)

            End While
            dbReader.Close()
        Catch ex As Exception
            vList = New List(Of String)
            vCount = 0
        Finally
            If (previousConnectionState = ConnectionState.Closed) Then
                connection.Close()
            End If
        End Try
        Return vCount
    End Function
    ''' <summary>
    ''' Deletes the time card whose ID equals initID and returns True when at least one row was
    ''' removed. A missing ID gives False from the zero row count, and any exception also gives
    ''' False without being reported, so callers see both cases the same way.
    ''' </summary>
    Public Function deleteTimeCardSession(ByVal initID As String) As Boolean
        Dim connection As DbConnection
        Dim command As DbCommand
        Dim sqlstr As New StringBuilder
        connection = DBfactory.CreateConnection
        connection.ConnectionString = empConString
        command = connection.CreateCommand
        command.CommandType = CommandType.Text
        command.Connection = connection

        sqlstr.Append("DELETE FROM [employeePos].[dbo].[timeCard] where ID = ?")
        cmdParameterAdd("@ID", DbType.String, initID, command)

        command.CommandText = sqlstr.ToString
        Dim previousConnectionState As ConnectionState = connection.State
        Try
            If (connection.State = ConnectionState.Closed) Then
                connection.Open()
            End If
            qualifyParameterDBCommand(command)
            Dim vResult As Integer = command.ExecuteNonQuery()
            If vResult = 0 Then
                Return False
            Else
                Return True
            End If
        Catch ex As Exception
            Return False
        Finally
            If (previousConnectionState = ConnectionState.Closed) Then
                connection.Close()
            End If
        End Try


    End Function

    ''' <summary>
    ''' Saves a batch of timeCard objects in one transaction: each item is updated when
    ''' isTimeSessionExist finds its vID and inserted otherwise. Returns True only when every
    ''' statement affected at least one row and the commit ran. The first statement that affects
    ''' zero rows, or any exception, rolls back the whole batch and returns False. An empty list
    ''' commits an empty transaction and returns True.
    ''' </summary>
    Public Function addNewUpdateTimeCard(ByVal initListTimeCard As ArrayList) As Boolean
        Dim connection As DbConnection = DBfactory.CreateConnection
        connection.ConnectionString = empConString
        Dim command As DbCommand = connection.CreateCommand
        Dim dbTrans As DbTransaction
        Dim vResult As Integer
        Dim vIsError As Boolean
        Dim sqlstr As New StringBuilder
        command.Connection = connection
        command.CommandType = CommandType.Text
        ' The connection is opened before the Try, so a failure to open propagates to the caller
        ' instead of being turned into False.
        Dim previousConnectionState As ConnectionState = connection.State
        If (connection.State = ConnectionState.Closed) Then
            connection.Open()
        End If
        dbTrans = connection.BeginTransaction
        command.Transaction = dbTrans
        Try
            ' For Each casts each element to timeCard; any other element type throws into the
            ' Catch, which rolls back the batch.
            For Each n As timeCard In initListTimeCard
                ' One command is reused for every item, so its SQL and parameter list are reset on
                ' each pass; without Clear, the previous item's parameters would stay bound ahead
                ' of the new ones.
                sqlstr = New StringBuilder
                command.Parameters.Clear()
                With n
                    If isTimeSessionExist(n.vID) Then

                        sqlstr.Append("UPDATE [employeePos].[dbo].[timeCard]")
                        sqlstr.Append(" SET [employeeID] = ?,[signInTime] = ?")
                        sqlstr.Append(" ,[signOutTime] = ?,[hourRate] = ?,[overTimeHourRate] = ?")
                        sqlstr.Append(" ,[shiftID] = ? ,[comment] = ? ,[lastActionStatus] = ?")
                        sqlstr.Append(" ,[reportTip] = ? ,[creditCardTip] = ?,[lastUpdateTime] = ? ")
                        sqlstr.Append(" ,[startBreakTime] = ?")
                        sqlstr.Append(" ,[stopBreakTime] = ?")
                        sqlstr.Append(" ,[isContainBreakHour] = ?")
                        sqlstr.Append(" ,[xmlNote] = ?")
                        ' ID is the last placeholder, in the WHERE clause, so @ID is added after
                        ' the fifteen SET parameters.
                        sqlstr.Append(" WHERE [ID] = ?")

                        cmdParameterAdd("@employeeID", DbType.String, .vEmployeeID, command)
                        cmdParameterAdd("@signInTime", DbType.DateTime, .vSignInTime, command)
                        cmdParameterAdd("@signOutTime", DbType.DateTime, .vSignOutTime, command)
                        cmdParameterAdd("@hourRate", DbType.Double, .vHourRate, command)
                        cmdParameterAdd("@overTimeHourRate", DbType.Double, .vOverTimeHourRate, command)
                        cmdParameterAdd("@shiftID", DbType.String, .vShiftID, command)
                        cmdParameterAdd("@comment", DbType.String, .vComment, command)
                        cmdParameterAdd("@lastActionStatus", DbType.String, .vLastActionStatus, command)
                        cmdParameterAdd("@reportTip", DbType.Double, .vReportTip, command)
                        cmdParameterAdd("@creditCardTip", DbType.Double, .vCreditCardTip, command)
                        ' lastUpdateTime is stamped with the current local time rather than taken
                        ' from the timeCard, in both the update and the insert branch.
                        cmdParameterAdd("@lastUpdateTime", DbType.DateTime, Date.Now, command)
                        cmdParameterAdd("@startBreakTime", DbType.DateTime, .vStartBreakTime, command)
                        cmdParameterAdd("@stopBreakTime", DbType.DateTime, .vStopBreakTime, command)
                        cmdParameterAdd("@isContainBreakHour", DbType.Boolean, .vIsContainBreakHour, command)
                        cmdParameterAdd("@xmlNote", DbType.String, .vXmlNote, command)

                        cmdParameterAdd("@ID", DbType.String, .vID, command)

                    Else

                        sqlstr.Append("INSERT INTO [employeePos].[dbo].[timeCard]")
                        sqlstr.Append(" ([ID],[employeeID],[signInTime],[signOutTime],[hourRate]")
                        sqlstr.Append(" ,[overTimeHourRate],[shiftID],[comment],[lastActionStatus],[reportTip],[creditCardTip],[lastUpdateTime],[startBreakTime],[stopBreakTime],[isContainBreakHour],[xmlNote])")
                        ' The sixteen placeholders match the sixteen parameters below, which are
                        ' listed in the same order as the column list; the names carry numeric
                        ' suffixes, but the order they are added in is what lines them up.
                        sqlstr.Append("  VALUES (?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?)")

                        cmdParameterAdd("@ID1", DbType.String, .vID, command)
                        cmdParameterAdd("@employeeID2", DbType.String, .vEmployeeID, command)
                        cmdParameterAdd("@signInTime3", DbType.DateTime, .vSignInTime, command)
                        cmdParameterAdd("@signOutTime4", DbType.DateTime, .vSignOutTime, command)
                        cmdParameterAdd("@hourRate5", DbType.Double, .vHourRate, command)
                        cmdParameterAdd("@overTimeHourRate6", DbType.Double, .vOverTimeHourRate, command)
                        cmdParameterAdd("@shiftID7", DbType.String, .vShiftID, command)
                        cmdParameterAdd("@comment8", DbType.String, .vComment, command)
                        cmdParameterAdd("@lastActionStatus9", DbType.String, .vLastActionStatus, command)
                        cmdParameterAdd("@reportTip10", DbType.Double, .vReportTip, command)
                        cmdParameterAdd("@creditCardTip11", DbType.Double, .vCreditCardTip, command)
                        cmdParameterAdd("@lastUpdateTime12", DbType.DateTime, Date.Now, command)
                        cmdParameterAdd("@startBreakTime13", DbType.DateTime, .vStartBreakTime, command)
                        cmdParameterAdd("@stopBreakTime14", DbType.DateTime, .vStopBreakTime, command)
                        cmdParameterAdd("@isContainBreakHour15", DbType.Boolean, .vIsContainBreakHour, command)
                        cmdParameterAdd("@xmlNote16", DbType.String, .vXmlNote, command)
                    End If
                    command.CommandText = sqlstr.ToString
                End With
                qualifyParameterDBCommand(command)
                ' ExecuteNonQuery returns the rows affected. Zero means an UPDATE that matched no
                ' row or an INSERT that wrote nothing, and either one ends the loop with vIsError
                ' set so the batch is rolled back.
                vResult = command.ExecuteNonQuery()
                If vResult = 0 Then

                    vIsError = True
                    Exit For
                End If
            Next
            If vIsError Then
                dbTrans.Rollback()
            Else
                dbTrans.Commit()
            End If
        Catch ex As Exception
            ' The exception is shown through displayError and the transaction is rolled back, so
            ' no statement from this batch stays committed.
            vIsError = True
            dbTrans.Rollback()
            displayError(ex, defineVariable.errorType.sql, True, "", True)
        Finally
            If (previousConnectionState = ConnectionState.Closed) Then
                connection.Close()
            End If
        End Try
        If vIsError Then
            Return False
        Else
            Return True
        End If
    End Function
#End Region 'EmployeePos

    ''' <summary>
    ''' Creates one printer record for each distinct printToWhere value in the menuDish worksheet of
    ''' the workbook at initfileName. The connection string opens the file through an OLE DB
    ''' spreadsheet provider, so DBfactory must produce a connection that accepts that form; the $
    ''' suffix in [menuDish$] addresses a worksheet by name.
    ''' </summary>
    Public Sub importPrinterToMenuPrinter(ByVal initfileName As String)
        Dim vOleDbConnectionString As String
        vOleDbConnectionString = "Provider=Microsoft.Jet.Db.4.0;data source=" & initfileName & ";Extended Properties=Excel 8.0;"


        Dim connection As DbConnection
        Dim command As DbCommand
        Dim dbReader As DbDataReader
        connection = DBfactory.CreateConnection
        connection.ConnectionString = vOleDbConnectionString
        command = connection.CreateCommand
        command.CommandType = CommandType.Text
        command.Connection = connection

        Dim importedPrinter As New printerInfo
        Dim count As Integer = 0
        ' DISTINCT returns each printToWhere value once, so many dishes sharing a value still
        ' produce only one printer.
        command.CommandText = "SELECT distinct printToWhere FROM [menuDish$]"
        Dim previousConnectionState As ConnectionState = connection.State
        Try
            If (connection.State = ConnectionState.Closed) Then
                connection.Open()
            End If
            qualifyParameterDBCommand(command)
            dbReader = command.ExecuteReader(CommandBehavior.Default)
            While dbReader.Read
                importedPrinter = New printerInfo
                With importedPrinter
                    ' count rises by one per row, so each printer passes a different counter to
                    ' buildNewID.
                    .vID = buildNewID(count, "")
                    ' The printer index is the printToWhere value read through valDB; for a value
                    ' of 3, the description becomes Printer No3 and the device name PrinterNo3.
                    .vIndex = valDB(dbReader("printToWhere"), 0)
                    .vDescription = "Printer No" & .vIndex
                    .vDeviceName = "PrinterNo" & .vIndex
                    .vLanguage = 0
                End With
                count += 1
                ' Each printer goes to addNewSinglePrinter as soon as it is built, so if a later
                ' row throws, the earlier printers have already been passed on before displayError
                ' reports the failure.
                addNewSinglePrinter(importedPrinter, False)
            End While
            dbReader.Close()
        Catch ex As Exception
            displayError(ex, defineVariable.errorType.sql, True, "", True)
        Finally
            If (previousConnectionState = ConnectionState.Closed) Then
                connection.Close()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Builds one food type per row of the menuDish worksheet and adds those whose formatted ID
    ''' isFoodTypeExist does not already know. The sheet is read row by row without DISTINCT, so
    ''' repeated foodTypeID values rely on that existence check to avoid repeated adds.
    ''' </summary>
    Public Sub importFoodTypeToMenuDish(ByVal initfileName As String)

        Dim vOleDbConnectionString As String
        vOleDbConnectionString = "Provider=Microsoft.Jet.Db.4.0;data source=" & initfileName & ";Extended Properties=Excel 8.0;"


        Dim connection As DbConnection
        Dim command As DbCommand
        Dim dbReader As DbDataReader
        connection = DBfactory.CreateConnection
        connection.ConnectionString = vOleDbConnectionString
        command = connection.CreateCommand
        command.CommandType = CommandType.Text
        command.Connection = connection
        Dim importedFoodType As New menuFoodType
        command.CommandText = "SELECT * FROM [menuDish$]"
        Dim previousConnectionState As ConnectionState = connection.State
        Try
            If (connection.State = ConnectionState.Closed) Then
                connection.Open()
            End If
            qualifyParameterDBCommand(command)
            dbReader = command.ExecuteReader(CommandBehavior.Default)
            While dbReader.Read
                importedFoodType = New menuFoodType
                With importedFoodType
                    .vFoodTypeID = dbReader("foodTypeID").ToString
                    ' Two name entries are seeded with the raw foodTypeID, so indexes 0 and 1
                    ' exist before the optional name columns overwrite them.
                    .vFoodTypeName.Add(dbReader("foodTypeID").ToString)
                    .vFoodTypeName.Add(dbReader("foodTypeID").ToString)
                    .vType = 0
                    .vColor = convertColorToString(Color.LightBlue)
                    ' getFormatID runs after the names were seeded, so the names keep the raw
                    ' spelling while the ID takes the formatted one.
                    .vFoodTypeID = getFormatID(.vFoodTypeID)
                    ' Each optional column is read in its own Try, so a workbook without that
                    ' column keeps the earlier value and the import goes on.
                    Try
                        .vFoodTypeGroup = dbReader("foodTypeGroup").ToString
                    Catch ex As Exception

                    End Try
                    Try
                        .vFoodTypeName(0) = dbReader("name1").ToString
                    Catch ex As Exception

                    End Try
                    Try
                        .vFoodTypeName(1) = dbReader("name2").ToString
                    Catch ex As Exception

                    End Try
                    ' foodTypeName1 and foodTypeName2 are read after name1 and name2, so when a
                    ' sheet has both pairs, these later columns win.
                    Try
                        .vFoodTypeName(0) = dbReader("foodTypeName1").ToString
                    Catch ex As Exception

                    End Try
                    Try
                        .vFoodTypeName(1) = dbReader("foodTypeName2").ToString
                    Catch ex As Exception

                    End Try
                    Try
                        .vPosition = valDB(dbReader("position"), 0)
                    Catch ex As Exception

                    End Try

                    ' When the name columns are present but both blank, both names fall back to
                    ' the formatted ID; a row with foodTypeID soup and empty name1 and name2 gets
                    ' getFormatID of soup as both names.
                    If .vFoodTypeName(0) = "" And .vFoodTypeName(1) = "" Then
                        .vFoodTypeName(0) = .vFoodTypeID
                        .vFoodTypeName(1) = .vFoodTypeID
                    End If
                End With

                ' Rows whose formatted ID is empty are skipped.
                If importedFoodType.vFoodTypeID <> "" Then
                    If isFoodTypeExist(importedFoodType.vFoodTypeID, False) = False Then
                        addNewFoodType(importedFoodType, False)
                    End If
                End If

            End While
            dbReader.Close()
        Catch ex As Exception
            displayError(ex, defineVariable.errorType.sql, True, "", True)
        Finally
            If (previousConnectionState = ConnectionState.Closed) Then
                connection.Close()
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Creates food types from the distinct combinations of foodTypeID, type and foodTypeIndex in
    ''' the menuSubDish worksheet. With initIsKeepSameFoodTypeID set, the raw foodTypeID is the ID,
    ''' so combinations sharing a foodTypeID map to the same ID. Otherwise the index is appended,
    ''' giving each combination its own ID.
    ''' </summary>
    Public Sub importFoodTypeToMenuSubDish(ByVal initfileName As String, ByVal initIsKeepSameFoodTypeID As Boolean)

        Dim vOleDbConnectionString As String
        vOleDbConnectionString = "Provider=Microsoft.Jet.Db.4.0;data source=" & initfileName & ";Extended Properties=Excel 8.0;"


        Dim connection As DbConnection
        Dim command As DbCommand
        Dim dbReader As DbDataReader
        connection = DBfactory.CreateConnection
        connection.ConnectionString = vOleDbConnectionString
        command = connection.CreateCommand
        command.CommandType = CommandType.Text
        command.Connection = connection
        Dim importedFoodType As New menuFoodType
        command.CommandText = "SELECT distinct foodTypeID,type,foodTypeIndex FROM [menuSubDish$]"
        Dim previousConnectionState As ConnectionState = connection.State
        Try
            If (connection.State = ConnectionState.Closed) Then
                connection.Open()
            End If
            qualifyParameterDBCommand(command)
            dbReader = command.ExecuteReader(CommandBehavior.Default)
            While dbReader.Read
                importedFoodType = New menuFoodType
                With importedFoodType
                    If initIsKeepSameFoodTypeID = True Then
                        .vFoodTypeID = dbReader("foodTypeID").ToString
                    Else
                        ' For foodTypeID Soup with foodTypeIndex 2, this gives Soup-2, which
                        ' getFormatID then formats.
                        .vFoodTypeID = dbReader("foodTypeID").ToString & "-" & dbReader("foodTypeIndex").ToString
                    End If
                    .vFoodTypeName.Add(dbReader("foodTypeID").ToString)
                    .vFoodTypeName.Add(dbReader("foodTypeID").ToString)
                    ' vType takes the foodTypeIndex value, not the type column.
                    .vType = valDB(dbReader("foodTypeIndex"), 0)
                    .vFoodTypeID = getFormatID(.vFoodTypeID)
                    ' These optional reads each sit in a Try; a column absent from the result
                    ' leaves the position default and the names seeded from foodTypeID.
                    Try
                        .vPosition = valDB(dbReader("position"), 0)
                    Catch ex As Exception

                    End Try
                    Try
                        .vFoodTypeName(0) = dbReader("name1").ToString
                    Catch ex As Exception

                    End Try
                    Try
                        .vFoodTypeName(1) = dbReader("name2").ToString
                    Catch ex As Exception

                    End Try

                End With

                ' No isFoodTypeExist check is made here, unlike importFoodTypeToMenuDish; every
                ' row with a non-empty formatted ID goes to addNewFoodType.
                If importedFoodType.vFoodTypeID <> "" Then
                    addNewFoodType(importedFoodType, False)
                End If

            End While
            dbReader.Close()
        Catch ex As Exception
            displayError(ex, defineVariable.errorType.sql, True, "", True)
        Finally
            If (previousConnectionState = ConnectionState.Closed) Then
                connection.Close()
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Creates table sections from the section and orderType columns of the table worksheet. A
    ''' section is added only when its ID is non-empty and isTableSectionExist does not find it.
    ''' When the ID is already found, the row is ignored, so its orderType does not replace the
    ''' stored one.
    ''' </summary>
    Public Sub importTableSectionFromTableTemplate(ByVal initfileName As String)

        Dim vOleDbConnectionString As String
        vOleDbConnectionString = "Provider=Microsoft.Jet.Db.4.0;data source=" & initfileName & ";Extended Properties=Excel 8.0;"


        Dim connection As DbConnection
        Dim command As DbCommand
        Dim dbReader As DbDataReader
        connection = DBfactory.CreateConnection
        connection.ConnectionString = vOleDbConnectionString
        command = connection.CreateCommand
        command.CommandType = CommandType.Text
        command.Connection = connection

        Dim vList As tableSection
        Dim count As Integer = 0
        command.CommandText = "SELECT * FROM [table$]"
        Dim previousConnectionState As ConnectionState = connection.State
        Try
            If (connection.State = ConnectionState.Closed) Then
                connection.Open()
            End If
            qualifyParameterDBCommand(command)
            dbReader = command.ExecuteReader(CommandBehavior.Default)
            While dbReader.Read
                vList = New tableSection
                With vList
                    .vSectionID = dbReader("section").ToString
                    ' Both display names start as the section ID, and the colour is a fixed
                    ' comma-separated value instead of one read from the sheet.
                    .vName1 = .vSectionID
                    .vName2 = .vSectionID
                    .vOrderType = dbReader("orderType").ToString
                    .vColor = "64, 128, 128"
                End With
                If vList.vSectionID <> "" Then
                    count += 1
                    If isTableSectionExist(vList.vSectionID) = False Then
                        addNewTableSection(vList)
                    End If

                End If


            End While
            dbReader.Close()
        Catch ex As Exception
            ' Any error, including a missing section or orderType column, stops the import at that
            ' row and is reported through displayError; sections already passed to
            ' addNewTableSection are not undone here.
            displayError(ex, defineVariable.errorType.sql, True, "", True)
        Finally
            If (previousConnectionState = ConnectionState.Closed) Then
                connection.Close()
            End If
        End Try
    End Sub
End Class

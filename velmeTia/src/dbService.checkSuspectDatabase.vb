' Finds SQL Server databases whose state is SUSPECT by querying sys.databases over the master
' connection, then runs a fixed sequence of repair statements against each one. All names are read
' and the reader is closed before any repair starts, and each repair statement goes through its
' own exeSQLStatement call. Each name handled is added to a message that is reported through
' displayError and appended to the caller's initErrorMsg. The function returns True only when at
' least one suspect database was found.
Imports System.Data.Common
Imports System.Text
Imports System.Linq
Imports Newtonsoft.Json

Partial Public Class dbService

#Region "Check Suspect"
    ''' <summary>
    ''' This sub check if have suspect database
    ''' it will raise an error to the system
    ''' </summary>
    ''' <param name="initErrorMsg">current system message</param>
    ''' <remarks>
    ''' will check in the master table 
    ''' when method will find the suspect db it will try to fix the problem
    ''' You can try to fix the suspect db
    ''' </remarks>
    Public Function checkSuspectDatabase(Optional ByRef initErrorMsg As String = "") As Boolean
        Dim sqlConnection As DbConnection = DBfactory.CreateConnection
        sqlConnection.ConnectionString = masterConString
        Dim sqlCommand As DbCommand = sqlConnection.CreateCommand()
        Dim sqlReader As DbDataReader
        Dim sqlStatement As New StringBuilder
        Dim DBList As New ArrayList
        sqlCommand.Connection = sqlConnection

        sqlCommand.CommandType = CommandType.Text
        sqlStatement.Append("SELECT NAME,STATE_DESC FROM SYS.DATABASES WHERE STATE_DESC='SUSPECT' ")
        sqlCommand.CommandText = sqlStatement.ToString
        ' The state is remembered so the Finally block closes the connection only if this method
        ' opened it.
        Dim previousConnectionState As ConnectionState = sqlConnection.State

        Try
            If sqlConnection.State = ConnectionState.Closed Then sqlConnection.Open()
            qualifyParameterDBCommand(sqlCommand)
            sqlReader = sqlCommand.ExecuteReader(CommandBehavior.Default)
            While sqlReader.Read
                DBList.Add(sqlReader("NAME").ToString)
            End While
            sqlReader.Close()
        Catch ex As Exception
            ' On any query failure the list is emptied, so no repair runs and the function returns
            ' False.
            DBList = New ArrayList
            displayError(ex, defineVariable.errorType.sql, True, "", True)
        Finally
            If previousConnectionState = ConnectionState.Closed Then sqlConnection.Close()
        End Try

        Dim displayMessage As String = ""
        For Each tempString As String In DBList
            ' Brackets are doubled for the identifier and single quotes are doubled for string
            ' literals. For example, a]b'c becomes [a]]b'c] and a]b''c.
            Dim quotedName As String = "[" & tempString.Replace("]", "]]") & "]"
            Dim literalName As String = tempString.Replace("'", "''")

            sqlStatement = New StringBuilder
            ' sp_resetstatus clears the suspect flag before the database is put in EMERGENCY mode,
            ' so the first DBCC CHECKDB can read it.
            sqlStatement.AppendLine(" EXEC sp_resetstatus '" & literalName & "'")
            exeSQLStatement(masterConString, sqlStatement.ToString, True, 0)

            sqlStatement = New StringBuilder
            sqlStatement.AppendLine(" ALTER DATABASE " & quotedName & " SET EMERGENCY")
            exeSQLStatement(masterConString, sqlStatement.ToString, True, -1)

            sqlStatement = New StringBuilder
            sqlStatement.AppendLine(" DBCC checkdb( '" & literalName & "')")
            exeSQLStatement(masterConString, sqlStatement.ToString, True, 0)

            sqlStatement = New StringBuilder
            ' Single-user mode, with other sessions rolled back at once, is required before DBCC
            ' CHECKDB can run with a repair option.
            sqlStatement.AppendLine(" ALTER DATABASE " & quotedName & " SET SINGLE_USER WITH ROLLBACK IMMEDIATE")
            exeSQLStatement(masterConString, sqlStatement.ToString, True, 0)

            sqlStatement = New StringBuilder
            ' REPAIR_ALLOW_DATA_LOSS may discard damaged data to make the database consistent.
            ' MULTI_USER afterwards reopens the database to other sessions.
            sqlStatement.AppendLine(" DBCC CheckDB ('" & literalName & "', REPAIR_ALLOW_DATA_LOSS)")
            exeSQLStatement(masterConString, sqlStatement.ToString, True, 0)

            sqlStatement = New StringBuilder
            sqlStatement.AppendLine(" ALTER DATABASE " & quotedName & " SET MULTI_USER")
            exeSQLStatement(masterConString, sqlStatement.ToString, True, 0)

            ' The name is added whatever the statements above did, since their results are not
            ' read here.
            displayMessage &= tempString & " was suspet and The system was try to Fix it" & vbCrLf
        Next
        If displayMessage <> "" Then
            displayError(New Exception, defineVariable.errorType.application, True, displayMessage, True)
            initErrorMsg &= "Check Suspect Database:" & displayMessage
        End If
        Return displayMessage <> ""

    End Function
#End Region

End Class

' Stores and reads rows of the timeCard table, where each row is one employee session with
' sign-in, sign-out and break times, rates, tips and an XML note. Every method builds its own
' connection from DBfactory and empConString and fills a text command whose ? placeholders are
' bound by cmdParameterAdd. It then hands the command to qualifyParameterDBCommand before
' executing it. The lookups filter on lastActionStatus = "SignIn" and a signInTime window, either
' to fetch the newest matching session, to list sessions signed in before a date, or to answer
' yes/no questions. No method throws on a database failure: errors become False, an empty timeCard
' or an empty list, and the connection is closed in Finally if the method found it closed.
Imports System.Data.Common
Imports System.Text
Imports velmeTia.posCommonApi
Imports Newtonsoft.Json

Partial Public Class dbService

    ''' <summary>
    ''' Inserts one new session row from initTimeCard. It returns True only when the database
    ''' reports exactly one affected row, and False on any other count or on any exception.
    ''' </summary>
    Public Function addNewTimeSession(initTimeCard As timeCard) As Boolean

        Dim sqlCommand As New Text.StringBuilder
        Dim DBConnection As DbConnection
        Dim cmdDB As DbCommand

        DBConnection = DBfactory.CreateConnection
        DBConnection.ConnectionString = empConString
        cmdDB = DBConnection.CreateCommand
        cmdDB.CommandType = CommandType.Text
        cmdDB.Connection = DBConnection

        ' The column list order here must stay in step with the order of the cmdParameterAdd calls
        ' below, because the ? placeholders carry no names.
        sqlCommand.Append("INSERT INTO [employeePos].[dbo].[timeCard]")
        sqlCommand.Append(" ([ID],[employeeID],[signInTime],[signOutTime],[hourRate]")
        sqlCommand.Append(" ,[overTimeHourRate],[shiftID],[comment],[lastActionStatus],[reportTip],[creditCardTip],[lastUpdateTime] ,[startBreakTime],[stopBreakTime],[isContainBreakHour],[xmlNote])")
        sqlCommand.Append("  VALUES (?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?)")
        With initTimeCard
            ' Each value binds to the ? at the same position, so inserting or moving a call here
            ' without moving its column shifts every later value into the wrong column.
            cmdParameterAdd("@ID", DbType.String, .vID, cmdDB)
            cmdParameterAdd("@employeeID", DbType.String, .vEmployeeID, cmdDB)
            cmdParameterAdd("@signInTime", DbType.DateTime, .vSignInTime, cmdDB)
            cmdParameterAdd("@signOutTime", DbType.DateTime, .vSignOutTime, cmdDB)
            cmdParameterAdd("@hourRate", DbType.Double, .vHourRate, cmdDB)
            cmdParameterAdd("@overTimeHourRate", DbType.Double, .vOverTimeHourRate, cmdDB)
            cmdParameterAdd("@shiftID", DbType.String, .vShiftID, cmdDB)
            cmdParameterAdd("@comment", DbType.String, .vComment, cmdDB)
            cmdParameterAdd("@lastActionStatus", DbType.String, .vLastActionStatus, cmdDB)
            cmdParameterAdd("@reportTip", DbType.Double, .vReportTip, cmdDB)
            cmdParameterAdd("@creditCardTip", DbType.Double, .vCreditCardTip, cmdDB)
            ' lastUpdateTime is stamped with the local clock at insert time, and any
            ' vLastUpdateTime already on the card is ignored.
            cmdParameterAdd("@lastUpdateTime", DbType.DateTime, Now, cmdDB)
            cmdParameterAdd("@startBreakTime", DbType.DateTime, .vStartBreakTime, cmdDB)
            cmdParameterAdd("@stopBreakTime", DbType.DateTime, .vStopBreakTime, cmdDB)
            cmdParameterAdd("@isContainBreakHour", DbType.Boolean, .vIsContainBreakHour, cmdDB)
            cmdParameterAdd("@xmlNote", DbType.String, .vXmlNote, cmdDB)
        End With

        cmdDB.CommandText = sqlCommand.ToString

        Dim tmpConnectionState As ConnectionState
        ' The state is captured before Open so that Finally closes only a connection this method
        ' opened. A newly created connection starts Closed, so here the connection is closed every
        ' time.
        tmpConnectionState = DBConnection.State
        Try
            If DBConnection.State = ConnectionState.Closed Then DBConnection.Open()
            ' This runs after the connection is open and the command text and parameters are
            ' complete, so it sees the finished command.
            Call qualifyParameterDBCommand(cmdDB)
            Dim i = cmdDB.ExecuteNonQuery
            ' ExecuteNonQuery returns the affected row count. A single-row insert gives 1 and
            ' True, and anything else gives False.
            If i = 1 Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            ' The exception is dropped. A caller sees False for a rejected row exactly as for a
            ' connection failure and cannot tell the two apart.
            Return False
        Finally
            ' Closing here rather than after ExecuteNonQuery means the connection is also released
            ' when the insert throws.
            If tmpConnectionState = ConnectionState.Closed Then

                DBConnection.Close()
            End If
        End Try

    End Function

    ''' <summary>
    ''' Overwrites every column of the row whose ID equals initTimeCard.vID with the card's values,
    ''' and stamps lastUpdateTime with the current time. It returns True only if exactly one row
    ''' changed.
    ''' </summary>
    Public Function updateSingleTimeSession(initTimeCard As timeCard) As Boolean

        Dim sqlCommand As New Text.StringBuilder
        Dim DBConnection As DbConnection
        Dim cmdDB As DbCommand

        DBConnection = DBfactory.CreateConnection
        DBConnection.ConnectionString = empConString
        cmdDB = DBConnection.CreateCommand
        cmdDB.CommandType = CommandType.Text
        cmdDB.Connection = DBConnection

        sqlCommand.Append("UPDATE [employeePos].[dbo].[timeCard]")
        sqlCommand.Append(" SET [employeeID] = ?,[signInTime] = ?")
        sqlCommand.Append(" ,[signOutTime] = ?,[hourRate] = ?,[overTimeHourRate] = ?")
        sqlCommand.Append(" ,[shiftID] = ? ,[comment] = ? ,[lastActionStatus] = ?")
        sqlCommand.Append(" ,[reportTip] = ? ,[creditCardTip] = ?,[lastUpdateTime] = ? ")
        sqlCommand.Append(" ,[startBreakTime] = ?")
        sqlCommand.Append(" ,[stopBreakTime] = ?")
        sqlCommand.Append(" ,[isContainBreakHour] = ?")
        sqlCommand.Append(" ,[xmlNote] = ?")
        ' The WHERE placeholder comes last in the text, which is why @ID is the last parameter
        ' added below.
        sqlCommand.Append(" WHERE [ID] = ?")
        With initTimeCard
            cmdParameterAdd("@employeeID", DbType.String, .vEmployeeID, cmdDB)
            cmdParameterAdd("@signInTime", DbType.DateTime, .vSignInTime, cmdDB)
            cmdParameterAdd("@signOutTime", DbType.DateTime, .vSignOutTime, cmdDB)
            cmdParameterAdd("@hourRate", DbType.Double, .vHourRate, cmdDB)
            cmdParameterAdd("@overTimeHourRate", DbType.Double, .vOverTimeHourRate, cmdDB)
            cmdParameterAdd("@shiftID", DbType.String, .vShiftID, cmdDB)
            cmdParameterAdd("@comment", DbType.String, .vComment, cmdDB)
            cmdParameterAdd("@lastActionStatus", DbType.String, .vLastActionStatus, cmdDB)
            cmdParameterAdd("@reportTip", DbType.Double, .vReportTip, cmdDB)
            cmdParameterAdd("@creditCardTip", DbType.Double, .vCreditCardTip, cmdDB)
            cmdParameterAdd("@lastUpdateTime", DbType.DateTime, Now, cmdDB)
            cmdParameterAdd("@startBreakTime", DbType.DateTime, .vStartBreakTime, cmdDB)
            cmdParameterAdd("@stopBreakTime", DbType.DateTime, .vStopBreakTime, cmdDB)
            cmdParameterAdd("@isContainBreakHour", DbType.Boolean, .vIsContainBreakHour, cmdDB)
            cmdParameterAdd("@xmlNote", DbType.String, .vXmlNote, cmdDB)
            ' Must remain the final parameter. Placing it first, as in the insert, would bind the
            ' ID to employeeID and shift every SET value by one.
            cmdParameterAdd("@ID", DbType.String, .vID, cmdDB)
        End With

        cmdDB.CommandText = sqlCommand.ToString

        Dim tmpConnectionState As ConnectionState
        tmpConnectionState = DBConnection.State
        Try
            If DBConnection.State = ConnectionState.Closed Then DBConnection.Open()
            Call qualifyParameterDBCommand(cmdDB)
            Dim i = cmdDB.ExecuteNonQuery
            ' An ID that matches no row updates 0 rows and returns False, with no exception
            ' raised.
            If i = 1 Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            Return False
        Finally
            If tmpConnectionState = ConnectionState.Closed Then

                DBConnection.Close()
            End If
        End Try

    End Function

    ''' <summary>
    ''' Returns the most recent session for initEmployeeID whose status is "SignIn" and whose
    ''' signInTime falls in the given window. If nothing matches or the read fails, it returns a
    ''' new, unfilled timeCard.
    ''' </summary>
    Public Function getCheckOutSessionTime(initEmployeeID As String, initStartTime As Date, initStopTime As Date) As timeCard

        Dim rtnObj As New timeCard
        Dim sqlCommand As New Text.StringBuilder
        Dim DBConnection As DbConnection
        Dim cmdDB As DbCommand
        Dim drDB As DbDataReader

        DBConnection = DBfactory.CreateConnection
        DBConnection.ConnectionString = empConString
        cmdDB = DBConnection.CreateCommand
        cmdDB.CommandType = CommandType.Text
        cmdDB.Connection = DBConnection

        sqlCommand.Append("SELECT Top 1 * FROM [employeePos].[dbo].[timeCard]")
        sqlCommand.Append(" where employeeID = ?")
        sqlCommand.Append(" and lastActionStatus = ?")
        ' BETWEEN includes both ends. For example, with a window of 08:00 to 17:00, a session
        ' signed in at exactly 17:00 is still found.
        sqlCommand.Append(" and signInTime between ? and ?")
        ' The descending sort makes Top 1 pick the latest match. With open sessions at 09:00 and
        ' 13:00, the 13:00 one is returned.
        sqlCommand.Append(" order by signInTime DESC ")

        cmdParameterAdd("@employeeID", DbType.String, initEmployeeID, cmdDB)
        cmdParameterAdd("@lastActionStatus", DbType.String, "SignIn", cmdDB)
        cmdParameterAdd("@signInTime", DbType.DateTime, initStartTime, cmdDB)
        ' The second bound gets its own name, but binding is still by position, so the start time
        ' must be added before the stop time.
        cmdParameterAdd("@signInTime1", DbType.DateTime, initStopTime, cmdDB)
        cmdDB.CommandText = sqlCommand.ToString

        Dim tmpConnectionState As ConnectionState
        tmpConnectionState = DBConnection.State
        Try
            If DBConnection.State = ConnectionState.Closed Then DBConnection.Open()
            Call qualifyParameterDBCommand(cmdDB)
            drDB = cmdDB.ExecuteReader(CommandBehavior.Default)
            ' Because of Top 1 this loop runs at most once. With no rows, rtnObj keeps the
            ' defaults of a new timeCard.
            While drDB.Read
                With rtnObj
                    .vID = drDB.Item("ID").ToString
                    .vEmployeeID = drDB.Item("employeeID").ToString
                    .vSignInTime = drDB.Item("signInTime")
                    .vSignOutTime = drDB.Item("signOutTime")
                    .vHourRate = drDB.Item("hourRate")
                    .vOverTimeHourRate = drDB.Item("overTimeHourRate")
                    .vShiftID = drDB.Item("shiftID")
                    .vComment = drDB.Item("comment")
                    .vLastActionStatus = drDB.Item("lastActionStatus")
                    .vReportTip = drDB.Item("reportTip")
                    .vCreditCardTip = drDB.Item("creditCardTip")
                    ' These three columns are read under their own Try. A failure on any one of
                    ' them leaves that field at its prior value and the rest of the row still
                    ' loads. A failure on an unguarded column falls to the outer Catch instead.
                    Try
                        .vLastUpdateTime = drDB.Item("lastUpdateTime")
                    Catch ex As Exception

                    End Try
                    Try
                        .vStartBreakTime = drDB.Item("startBreakTime")
                    Catch ex As Exception

                    End Try
                    Try
                        .vStopBreakTime = drDB.Item("stopBreakTime")
                    Catch ex As Exception

                    End Try
                    .vIsContainBreakHour = valDB(drDB.Item("isContainBreakHour"), 0)
                    .vXmlNote = drDB.Item("xmlNote").ToString
                End With
            End While
            drDB.Close()
        Catch
            ' Replacing the object discards any fields already copied, so a partly read row never
            ' reaches the caller.
            rtnObj = New timeCard
        Finally
            If tmpConnectionState = ConnectionState.Closed Then
                DBConnection.Close()
            End If
        End Try
        Return rtnObj
    End Function

    ''' <summary>
    ''' Lists every session in the table, for any employee, that is still at status "SignIn" and
    ''' whose signInTime is strictly before initBeforeDate. It returns an empty list on failure.
    ''' </summary>
    Public Function getListCheckOutSessionTime(initBeforeDate As Date) As List(Of timeCard)

        Dim rtnObj As New timeCard
        Dim sqlCommand As New Text.StringBuilder
        Dim DBConnection As DbConnection
        Dim cmdDB As DbCommand
        Dim drDB As DbDataReader
        Dim rtnList As New List(Of timeCard)

        DBConnection = DBfactory.CreateConnection
        DBConnection.ConnectionString = empConString
        cmdDB = DBConnection.CreateCommand
        cmdDB.CommandType = CommandType.Text
        cmdDB.Connection = DBConnection

        sqlCommand.Append("SELECT * FROM [employeePos].[dbo].[timeCard]")
        sqlCommand.Append(" where  lastActionStatus = ?")
        ' The comparison is strict. With initBeforeDate at midnight today, a session signed in at
        ' 23:00 yesterday is listed, but one signed in at exactly midnight is not.
        sqlCommand.Append(" and signInTime < ? ")
        cmdParameterAdd("@lastActionStatus", DbType.String, "SignIn", cmdDB)
        cmdParameterAdd("@signInTime", DbType.DateTime, initBeforeDate, cmdDB)
        cmdDB.CommandText = sqlCommand.ToString

        Dim tmpConnectionState As ConnectionState
        tmpConnectionState = DBConnection.State
        Try
            If DBConnection.State = ConnectionState.Closed Then DBConnection.Open()
            Call qualifyParameterDBCommand(cmdDB)
            drDB = cmdDB.ExecuteReader(CommandBehavior.Default)
            While drDB.Read
                ' A fresh timeCard for each row is required, because reusing one instance would
                ' make every list entry the same object holding the last row.
                rtnObj = New timeCard
                With rtnObj
                    .vID = drDB.Item("ID").ToString
                    .vEmployeeID = drDB.Item("employeeID").ToString
                    .vSignInTime = drDB.Item("signInTime")
                    .vSignOutTime = drDB.Item("signOutTime")
                    .vHourRate = drDB.Item("hourRate")
                    .vOverTimeHourRate = drDB.Item("overTimeHourRate")
                    .vShiftID = drDB.Item("shiftID")
                    .vComment = drDB.Item("comment")
                    .vLastActionStatus = drDB.Item("lastActionStatus")
                    .vReportTip = drDB.Item("reportTip")
                    .vCreditCardTip = drDB.Item("creditCardTip")
                    Try
                        .vLastUpdateTime = drDB.Item("lastUpdateTime")
                    Catch ex As Exception

                    End Try
                    Try
                        .vStartBreakTime = drDB.Item("startBreakTime")
                    Catch ex As Exception

                    End Try
                    Try
                        .vStopBreakTime = drDB.Item("stopBreakTime")
                    Catch ex As Exception

                    End Try
                    .vIsContainBreakHour = valDB(drDB.Item("isContainBreakHour"), 0)
                    .vXmlNote = drDB.Item("xmlNote").ToString
                End With
                ' No ORDER BY is given, so the list follows whatever order the database returns.
                rtnList.Add(rtnObj)
            End While
            drDB.Close()
        Catch
            ' Rows read before the failure are thrown away, so the caller gets either the full
            ' result or an empty list, never part of one.
            rtnList = New List(Of timeCard)
        Finally
            If tmpConnectionState = ConnectionState.Closed Then
                DBConnection.Close()
            End If
        End Try
        Return rtnList
    End Function

    ''' <summary>
    ''' Reports whether initEmployeeID has any session whose signInTime lies in the window, whatever
    ''' its lastActionStatus. A session that was already signed out still counts.
    ''' </summary>
    Public Function isSignIn(initEmployeeID As String, initStartTime As Date, initStopTime As Date) As Boolean

        ' A Boolean starts as False, so no matching row and any error both give False.
        Dim rtnBool As Boolean
        Dim rtnObj As New timeCard
        Dim sqlCommand As New Text.StringBuilder
        Dim DBConnection As DbConnection
        Dim cmdDB As DbCommand
        Dim drDB As DbDataReader

        DBConnection = DBfactory.CreateConnection
        DBConnection.ConnectionString = empConString
        cmdDB = DBConnection.CreateCommand
        cmdDB.CommandType = CommandType.Text
        cmdDB.Connection = DBConnection

        sqlCommand.Append("SELECT Top 1 * FROM [employeePos].[dbo].[timeCard]")
        sqlCommand.Append(" where employeeID = ? ")
        sqlCommand.Append(" and signInTime between ? and ?")
        sqlCommand.Append(" order by signInTime DESC")

        cmdParameterAdd("@employeeID", DbType.String, initEmployeeID, cmdDB)
        cmdParameterAdd("@signInTime", DbType.DateTime, initStartTime, cmdDB)
        cmdParameterAdd("@signInTime1", DbType.DateTime, initStopTime, cmdDB)
        cmdDB.CommandText = sqlCommand.ToString

        Dim tmpConnectionState As ConnectionState
        tmpConnectionState = DBConnection.State
        Try
            If DBConnection.State = ConnectionState.Closed Then DBConnection.Open()
            Call qualifyParameterDBCommand(cmdDB)
            drDB = cmdDB.ExecuteReader(CommandBehavior.Default)
            ' Finding a row is enough. Its columns are never read, and Top 1 keeps the loop to a
            ' single pass.
            While drDB.Read
                rtnBool = True
            End While
            drDB.Close()
        Catch
            rtnBool = False
        Finally
            If tmpConnectionState = ConnectionState.Closed Then
                DBConnection.Close()
            End If
        End Try
        Return rtnBool
    End Function
    ''' <summary>
    ''' Like isSignIn, but it only counts a session in the window whose status is still "SignIn". It
    ''' answers True when the employee has such a session, and False when there is none or the query
    ''' fails.
    ''' </summary>
    Public Function isNeedSignOut(initEmployeeID As String, initStartTime As Date, initStopTime As Date) As Boolean

        Dim rtnBool As Boolean
        Dim rtnObj As New timeCard
        Dim sqlCommand As New Text.StringBuilder
        Dim DBConnection As DbConnection
        Dim cmdDB As DbCommand
        Dim drDB As DbDataReader

        DBConnection = DBfactory.CreateConnection
        DBConnection.ConnectionString = empConString
        cmdDB = DBConnection.CreateCommand
        cmdDB.CommandType = CommandType.Text
        cmdDB.Connection = DBConnection

        sqlCommand.Append("SELECT Top 1 * FROM [employeePos].[dbo].[timeCard]")
        sqlCommand.Append(" where employeeID = ? and ")
        sqlCommand.Append(" lastActionStatus = ?")
        sqlCommand.Append(" and signInTime between ? and ?")
        sqlCommand.Append(" order by signInTime DESC")

        cmdParameterAdd("@employeeID", DbType.String, initEmployeeID, cmdDB)
        cmdParameterAdd("@lastActionStatus", DbType.String, "SignIn", cmdDB)
        cmdParameterAdd("@signInTime", DbType.DateTime, initStartTime, cmdDB)
        ' As elsewhere, the window bounds are inclusive and must be added start first, then stop.
        cmdParameterAdd("@signInTime1", DbType.DateTime, initStopTime, cmdDB)
        cmdDB.CommandText = sqlCommand.ToString

        Dim tmpConnectionState As ConnectionState
        tmpConnectionState = DBConnection.State
        Try
            If DBConnection.State = ConnectionState.Closed Then DBConnection.Open()
            Call qualifyParameterDBCommand(cmdDB)
            drDB = cmdDB.ExecuteReader(CommandBehavior.Default)
            While drDB.Read
                rtnBool = True
            End While
            drDB.Close()
        Catch
            rtnBool = False
        Finally
            If tmpConnectionState = ConnectionState.Closed Then
                DBConnection.Close()
            End If
        End Try
        Return rtnBool
    End Function

    ''' <summary>
    ''' Runs the same query, with the same parameters and result rules, as isNeedSignOut. Both
    ''' return True for the same inputs.
    ''' </summary>
    Public Function isNeedSignOutAllBefore(initEmployeeID As String, initStartTime As Date, initStopTime As Date) As Boolean

        Dim rtnBool As Boolean
        Dim rtnObj As New timeCard
        Dim sqlCommand As New Text.StringBuilder
        Dim DBConnection As DbConnection
        Dim cmdDB As DbCommand
        Dim drDB As DbDataReader

        DBConnection = DBfactory.CreateConnection
        DBConnection.ConnectionString = empConString
        cmdDB = DBConnection.CreateCommand
        cmdDB.CommandType = CommandType.Text
        cmdDB.Connection = DBConnection

        sqlCommand.Append("SELECT Top 1 * FROM [employeePos].[dbo].[timeCard]")
        sqlCommand.Append(" where employeeID = ? and ")
        sqlCommand.Append(" lastActionStatus = ?")
        sqlCommand.Append(" and signInTime between ? and ?")
        sqlCommand.Append(" order by signInTime DESC")

        cmdParameterAdd("@employeeID", DbType.String, initEmployeeID, cmdDB)
        cmdParameterAdd("@lastActionStatus", DbType.String, "SignIn", cmdDB)
        cmdParameterAdd("@signInTime", DbType.DateTime, initStartTime, cmdDB)
        cmdParameterAdd("@signInTime1", DbType.DateTime, initStopTime, cmdDB)
        cmdDB.CommandText = sqlCommand.ToString

        Dim tmpConnectionState As ConnectionState
        tmpConnectionState = DBConnection.State
        Try
            If DBConnection.State = ConnectionState.Closed Then DBConnection.Open()
            Call qualifyParameterDBCommand(cmdDB)
            drDB = cmdDB.ExecuteReader(CommandBehavior.Default)
            While drDB.Read
                rtnBool = True
            End While
            drDB.Close()
        Catch
            ' Errors are folded into False, the same answer as "no open session found".
            rtnBool = False
        Finally
            If tmpConnectionState = ConnectionState.Closed Then
                DBConnection.Close()
            End If
        End Try
        Return rtnBool
    End Function

    ''' <summary>
    ''' Returns the employee's session with the latest signInTime across the whole table, with no
    ''' time window and no status filter. If the employee has no rows or the read fails, it returns
    ''' a new, unfilled timeCard.
    ''' </summary>
    Public Function getLastSessionTime(initEmployeeID As String) As timeCard

        Dim rtnObj As New timeCard
        Dim sqlCommand As New Text.StringBuilder
        Dim DBConnection As DbConnection
        Dim cmdDB As DbCommand
        Dim drDB As DbDataReader

        DBConnection = DBfactory.CreateConnection
        DBConnection.ConnectionString = empConString
        cmdDB = DBConnection.CreateCommand
        cmdDB.CommandType = CommandType.Text
        cmdDB.Connection = DBConnection

        sqlCommand.Append("SELECT Top 1 * FROM [employeePos].[dbo].[timeCard]")
        sqlCommand.Append(" where employeeID = ?")
        sqlCommand.Append(" order by signInTime DESC")

        cmdParameterAdd("@employeeID", DbType.String, initEmployeeID, cmdDB)
        cmdDB.CommandText = sqlCommand.ToString

        Dim tmpConnectionState As ConnectionState
        tmpConnectionState = DBConnection.State
        Try
            If DBConnection.State = ConnectionState.Closed Then DBConnection.Open()
            Call qualifyParameterDBCommand(cmdDB)
            drDB = cmdDB.ExecuteReader(CommandBehavior.Default)
            While drDB.Read
                With rtnObj
                    .vID = drDB.Item("ID").ToString
                    .vEmployeeID = drDB.Item("employeeID").ToString
                    .vSignInTime = drDB.Item("signInTime")
                    .vSignOutTime = drDB.Item("signOutTime")
                    .vHourRate = drDB.Item("hourRate")
                    .vOverTimeHourRate = drDB.Item("overTimeHourRate")
                    .vShiftID = drDB.Item("shiftID")
                    .vComment = drDB.Item("comment")
                    .vLastActionStatus = drDB.Item("lastActionStatus")
                    .vReportTip = drDB.Item("reportTip")
                    .vCreditCardTip = drDB.Item("creditCardTip")
                    ' Guarded the same way as in getCheckOutSessionTime. A failure on this column
                    ' keeps the default value instead of discarding the row.
                    Try
                        .vLastUpdateTime = drDB.Item("lastUpdateTime")
                    Catch ex As Exception

                    End Try
                    Try
                        .vStartBreakTime = drDB.Item("startBreakTime")
                    Catch ex As Exception

                    End Try
                    Try
                        .vStopBreakTime = drDB.Item("stopBreakTime")
                    Catch ex As Exception

                    End Try
                    .vIsContainBreakHour = valDB(drDB.Item("isContainBreakHour"), 0)
                    .vXmlNote = drDB.Item("xmlNote").ToString
                End With
            End While
            drDB.Close()
        Catch
            ' On failure, fields already copied from the row are dropped by replacing the whole
            ' object.
            rtnObj = New timeCard
        Finally
            If tmpConnectionState = ConnectionState.Closed Then
                DBConnection.Close()
            End If
        End Try
        Return rtnObj
    End Function


    ''' <summary>
    ''' Lists the sessions of all employees that are at status "SignIn" with signInTime inside the
    ''' inclusive window, newest first.
    ''' </summary>
    Public Function allNeedSignOut(initStartTime As Date, initStopTime As Date) As List(Of timeCard)

        Dim rtnObj As New timeCard
        Dim sqlCommand As New Text.StringBuilder
        Dim DBConnection As DbConnection
        Dim cmdDB As DbCommand
        Dim drDB As DbDataReader
        Dim rtnList As New List(Of timeCard)

        DBConnection = DBfactory.CreateConnection
        DBConnection.ConnectionString = empConString
        cmdDB = DBConnection.CreateCommand
        cmdDB.CommandType = CommandType.Text
        cmdDB.Connection = DBConnection

        ' Only these two columns are selected, so each returned timeCard has just vEmployeeID and
        ' vLastActionStatus set. Reading any other column here would fail because it is not in the
        ' result.
        sqlCommand.Append("SELECT  employeeID, lastActionStatus ")
        sqlCommand.Append(" FROM [employeePos].[dbo].[timeCard]")
        sqlCommand.Append(" where  lastActionStatus = ?")
        ' One entry is returned per matching session, not per employee. An employee with two open
        ' sessions in the window appears twice.
        sqlCommand.Append(" and signInTime between ? and ?")
        sqlCommand.Append(" order by signInTime DESC")

        cmdParameterAdd("@lastActionStatus", DbType.String, "SignIn", cmdDB)
        cmdParameterAdd("@signInTime", DbType.DateTime, initStartTime, cmdDB)
        cmdParameterAdd("@signInTime1", DbType.DateTime, initStopTime, cmdDB)
        cmdDB.CommandText = sqlCommand.ToString

        Dim tmpConnectionState As ConnectionState
        tmpConnectionState = DBConnection.State
        Try
            If DBConnection.State = ConnectionState.Closed Then DBConnection.Open()
            Call qualifyParameterDBCommand(cmdDB)
            drDB = cmdDB.ExecuteReader(CommandBehavior.Default)
            While drDB.Read
                ' A new object per row keeps the list entries distinct.
                rtnObj = New timeCard
                With rtnObj
                    .vEmployeeID = drDB.Item("employeeID").ToString
                    .vLastActionStatus = drDB.Item("lastActionStatus")
                End With
                rtnList.Add(rtnObj)
            End While
            drDB.Close()
        Catch
            ' Any failure yields an empty list, which looks the same to the caller as a window
            ' with no open sessions.
            rtnList = New List(Of timeCard)
        Finally
            If tmpConnectionState = ConnectionState.Closed Then
                DBConnection.Close()
            End If
        End Try
        Return rtnList
    End Function
End Class

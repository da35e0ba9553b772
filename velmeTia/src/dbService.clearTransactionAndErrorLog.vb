' Clears, reads and inserts rows in the point-of-sale databases through DBfactory connections,
' each method opening its own connection from one of the class's connection strings. Every command
' uses positional "?" placeholders, so cmdParameterAdd calls must run in placeholder order, and
' qualifyParameterDBCommand is called on each command just before it executes. The connection is
' closed in Finally only when it was closed at the start. Failures are caught and turned into
' False, an empty string, an empty list or a blank object rather than thrown, often after
' displayError. The system-message routines work as a set: one reads an unseen type-2 errorLog row
' for a terminal, one marks it seen by appending the terminal number to action, and one deletes
' all type-2 and type-3 rows.
Imports System.Data.Common
Imports System.Text
Partial Public Class dbService
#Region "DB change time stop"

    ''' <summary>
    ''' Deletes every order-related, log, payment and message row stamped strictly after
    ''' initAfterStopTime, all in one transaction, and returns True only when every delete succeeded
    ''' and the commit ran; a row stamped exactly at the cutoff is kept because each filter uses
    ''' "&gt;".
    ''' </summary>
    Public Function clearTransactionDBAfterStopTime(initAfterStopTime As DateTime) As Boolean
        Dim vReturn As Boolean

        ' The connection uses trnConString, yet later statements name [logPos] and [webOrderPos]
        ' explicitly, so all deletes share this one connection and transaction; the unqualified
        ' [extraTip] and [accountReceived] resolve in the connection's default database.
        Dim cnTran As DbConnection = DBfactory.CreateConnection
        cnTran.ConnectionString = trnConString
        Dim cmdTran As DbCommand = cnTran.CreateCommand
        Dim transTran As DbTransaction
        Dim vSb As New StringBuilder
        cmdTran.Connection = cnTran
        cmdTran.CommandType = CommandType.Text
        ' A CommandTimeout of 0 removes the time limit, so a large purge is not cut off partway
        ' and rolled back for taking too long.
        cmdTran.CommandTimeout = 0
        ' The starting state is saved so Finally closes only a connection this method opened.
        Dim inst As ConnectionState = cnTran.State
        If cnTran.State = ConnectionState.Closed Then cnTran.Open()
        ' Open and BeginTransaction run before the Try, so an exception here reaches the caller
        ' directly instead of going through Rollback and displayError.
        transTran = cnTran.BeginTransaction
        cmdTran.Transaction = transTran

        Try


            ' The same command object is reused for every delete, so its parameters are cleared
            ' before each statement; otherwise the earlier "?" values would stay ahead of the new
            ' one and bind in the wrong position.
            cmdTran.Parameters.Clear()
            vSb = New StringBuilder
            ' Child tables are emptied first because their subqueries find orderIDs in [order]; if
            ' [order] were deleted first those subqueries would match nothing and the child rows
            ' would remain.
            vSb.Append("DELETE FROM [transactionPos].[dbo].[tableStatus] where orderID in")
            vSb.Append(" (SELECT [orderID] FROM [transactionPos].[dbo].[order] Where [checkInTime] >  ? )")
            cmdParameterAdd("@checkInTime", DbType.DateTime, initAfterStopTime, cmdTran)
            cmdTran.CommandText = vSb.ToString
            qualifyParameterDBCommand(cmdTran)
            cmdTran.ExecuteNonQuery()


            cmdTran.Parameters.Clear()
            vSb = New StringBuilder
            vSb.Append("DELETE FROM [transactionPos].[dbo].[orderLock] ")
            vSb.Append(" where orderID in (SELECT [orderID] FROM [transactionPos].[dbo].[order] Where [checkInTime] > ? )")
            cmdParameterAdd("@checkInTime1", DbType.DateTime, initAfterStopTime, cmdTran)
            cmdTran.CommandText = vSb.ToString
            qualifyParameterDBCommand(cmdTran)
            cmdTran.ExecuteNonQuery()
            cmdTran.Parameters.Clear()
            vSb = New StringBuilder
            ' orderSubDish must go before orderDish, because this subquery finds its orderDishIDs
            ' by reading orderDish.
            vSb.Append("DELETE FROM [transactionPos].[dbo].[orderSubDish] WHERE orderDishID in ( ")
            vSb.Append(" SELECT [orderDishID] FROM [transactionPos].[dbo].[orderDish]")
            vSb.Append(" where orderID in (SELECT [orderID] FROM [transactionPos].[dbo].[order] Where [checkInTime]  > ? )")
            vSb.Append(" )")
            cmdParameterAdd("@checkInTime2", DbType.DateTime, initAfterStopTime, cmdTran)
            cmdTran.CommandText = vSb.ToString
            qualifyParameterDBCommand(cmdTran)
            cmdTran.ExecuteNonQuery()

            cmdTran.Parameters.Clear()
            vSb = New StringBuilder
            vSb.Append("DELETE FROM [transactionPos].[dbo].[orderDish] where orderID in ")
            vSb.Append(" (SELECT [orderID] FROM [transactionPos].[dbo].[order] Where [checkInTime] > ? )")
            cmdParameterAdd("@checkInTime3", DbType.DateTime, initAfterStopTime, cmdTran)
            cmdTran.CommandText = vSb.ToString
            qualifyParameterDBCommand(cmdTran)
            cmdTran.ExecuteNonQuery()

            cmdTran.Parameters.Clear()
            vSb = New StringBuilder
            vSb.Append("DELETE FROM [transactionPos].[dbo].[orderCustomerInfo]")
            vSb.Append(" where orderID in (SELECT [orderID] FROM [transactionPos].[dbo].[order] Where [checkInTime] > ? )")
            cmdParameterAdd("@checkInTime4", DbType.DateTime, initAfterStopTime, cmdTran)
            cmdTran.CommandText = vSb.ToString
            qualifyParameterDBCommand(cmdTran)
            cmdTran.ExecuteNonQuery()

            ' [order] itself is deleted only after tableStatus, orderLock, orderSubDish, orderDish
            ' and orderCustomerInfo, which all located their rows through it.
            cmdTran.Parameters.Clear()
            vSb = New StringBuilder
            vSb.Append("DELETE FROM [transactionPos].[dbo].[order] Where [checkInTime] > ?")
            cmdParameterAdd("@checkInTime5", DbType.DateTime, initAfterStopTime, cmdTran)
            cmdTran.CommandText = vSb.ToString
            qualifyParameterDBCommand(cmdTran)
            cmdTran.ExecuteNonQuery()

            ' From here on, each table is filtered by its own time column instead of by order
            ' membership.
            cmdTran.Parameters.Clear()
            vSb = New StringBuilder
            vSb.Append("DELETE FROM [transactionPos].[dbo].[payOut] WHERE payOutTime > ?")
            cmdParameterAdd("@payOutTime", DbType.DateTime, initAfterStopTime, cmdTran)
            cmdTran.CommandText = vSb.ToString
            qualifyParameterDBCommand(cmdTran)
            cmdTran.ExecuteNonQuery()

            cmdTran.Parameters.Clear()
            vSb = New StringBuilder
            vSb.Append("DELETE FROM [transactionPos].[dbo].[reservation] WHERE arriveTime > ?")
            cmdParameterAdd("@arriveTime", DbType.DateTime, initAfterStopTime, cmdTran)
            cmdTran.CommandText = vSb.ToString
            qualifyParameterDBCommand(cmdTran)
            cmdTran.ExecuteNonQuery()

            cmdTran.Parameters.Clear()
            vSb = New StringBuilder
            vSb.Append("DELETE FROM [transactionPos].[dbo].[closedOut] WHERE startTime > ?")
            cmdParameterAdd("@startTime", DbType.DateTime, initAfterStopTime, cmdTran)
            cmdTran.CommandText = vSb.ToString
            qualifyParameterDBCommand(cmdTran)
            cmdTran.ExecuteNonQuery()
            cmdTran.Parameters.Clear()
            vSb = New StringBuilder
            vSb.Append("DELETE FROM [transactionPos].[dbo].[callerIDLog] WHERE PhoneTime > ?")
            cmdParameterAdd("@PhoneTime", DbType.DateTime, initAfterStopTime, cmdTran)
            cmdTran.CommandText = vSb.ToString
            qualifyParameterDBCommand(cmdTran)
            cmdTran.ExecuteNonQuery()
            cmdTran.Parameters.Clear()
            vSb = New StringBuilder
            ' The three logPos deletes use the same cutoff against actionTime, removing error,
            ' employee and order log entries written after the stop time.
            vSb.Append("DELETE FROM [logPos].[dbo].[errorLog] WHERE actionTime > ?")
            cmdParameterAdd("@actionTime", DbType.DateTime, initAfterStopTime, cmdTran)
            cmdTran.CommandText = vSb.ToString
            qualifyParameterDBCommand(cmdTran)
            cmdTran.ExecuteNonQuery()

            cmdTran.Parameters.Clear()
            vSb = New StringBuilder
            vSb.Append("DELETE FROM [logPos].[dbo].[employeeLog] WHERE actionTime > ?")
            cmdParameterAdd("@actionTime6", DbType.DateTime, initAfterStopTime, cmdTran)
            cmdTran.CommandText = vSb.ToString
            qualifyParameterDBCommand(cmdTran)
            cmdTran.ExecuteNonQuery()
            cmdTran.Parameters.Clear()
            vSb = New StringBuilder
            vSb.Append("DELETE FROM [logPos].[dbo].[orderLog] WHERE actionTime > ?")
            cmdParameterAdd("@actionTime7", DbType.DateTime, initAfterStopTime, cmdTran)
            cmdTran.CommandText = vSb.ToString
            qualifyParameterDBCommand(cmdTran)
            cmdTran.ExecuteNonQuery()

            cmdTran.Parameters.Clear()
            vSb = New StringBuilder
            vSb.Append("DELETE FROM [transactionPos].[dbo].[refund] WHERE refundTime > ?")
            cmdParameterAdd("@refundTime", DbType.DateTime, initAfterStopTime, cmdTran)
            cmdTran.CommandText = vSb.ToString
            qualifyParameterDBCommand(cmdTran)
            cmdTran.ExecuteNonQuery()
            cmdTran.Parameters.Clear()
            vSb = New StringBuilder
            ' This table and accountReceived have no database prefix, so they are taken from
            ' whichever database trnConString opens by default.
            vSb.Append("DELETE FROM [extraTip] WHERE transactionTime > ?")
            cmdParameterAdd("@transactionTime", DbType.DateTime, initAfterStopTime, cmdTran)
            cmdTran.CommandText = vSb.ToString
            qualifyParameterDBCommand(cmdTran)
            cmdTran.ExecuteNonQuery()
            cmdTran.Parameters.Clear()
            vSb = New StringBuilder
            vSb.Append("DELETE FROM [accountReceived] WHERE receivedTime > ?")
            cmdParameterAdd("@transactionTime8", DbType.DateTime, initAfterStopTime, cmdTran)
            cmdTran.CommandText = vSb.ToString
            qualifyParameterDBCommand(cmdTran)
            cmdTran.ExecuteNonQuery()

            cmdTran.Parameters.Clear()
            vSb = New StringBuilder
            ' The last delete reaches into webOrderPos, which still falls under the same
            ' transaction as the deletes above.
            vSb.Append("DELETE FROM [webOrderPos].[dbo].[clientMessage] WHERE [createdTime] > ?")

            cmdParameterAdd("@createdTime", DbType.DateTime, initAfterStopTime, cmdTran)
            cmdTran.CommandText = vSb.ToString
            qualifyParameterDBCommand(cmdTran)
            cmdTran.ExecuteNonQuery()
            ' Commit runs only after all sixteen deletes have finished, so the tables are either
            ' all purged or all left as they were.
            transTran.Commit()
            vReturn = True
        Catch ex As Exception
            ' Any failing delete undoes every earlier delete in the run before the error is shown,
            ' and the method returns False.
            transTran.Rollback()
            vReturn = False
            displayError(ex, defineVariable.errorType.sql, True, "", True)
        Finally
            If inst = ConnectionState.Closed Then cnTran.Close()
        End Try
        Return vReturn

    End Function
#End Region
#Region "TimeCard"
    ''' <summary>
    ''' Deletes time-card rows signed in strictly before initBeforeStopTime on the employee
    ''' connection and returns True after the commit; a row at exactly the cutoff survives because
    ''' the filter uses "&lt;".
    ''' </summary>
    Public Function clearTimeCardDB(initBeforeStopTime As DateTime) As Boolean
        Dim vReturn As Boolean
        Dim cnTran As DbConnection = DBfactory.CreateConnection
        cnTran.ConnectionString = empConString
        Dim cmdTran As DbCommand = cnTran.CreateCommand
        Dim transTran As DbTransaction
        Dim vSb As New StringBuilder
        Dim inst As ConnectionState
        cmdTran.Connection = cnTran
        cmdTran.CommandType = CommandType.Text
        cmdTran.CommandTimeout = 0
        inst = cnTran.State
        If cnTran.State = ConnectionState.Closed Then cnTran.Open()
        transTran = cnTran.BeginTransaction
        cmdTran.Transaction = transTran

        Try
            cmdTran.Parameters.Clear()
            vSb = New StringBuilder
            ' This is the opposite direction to clearTransactionDBAfterStopTime, which removes
            ' rows newer than its cutoff.
            vSb.Append("DELETE FROM [employeePos].[dbo].[timeCard] WHERE signInTime < ?")
            cmdParameterAdd("@signInTime", DbType.DateTime, initBeforeStopTime, cmdTran)
            cmdTran.CommandText = vSb.ToString
            qualifyParameterDBCommand(cmdTran)
            cmdTran.ExecuteNonQuery()
            transTran.Commit()
            vReturn = True
        Catch ex As Exception
            transTran.Rollback()
            vReturn = False
            displayError(ex, defineVariable.errorType.sql, True, "", True)
        Finally
            If inst = ConnectionState.Closed Then cnTran.Close()
        End Try
        Return vReturn
    End Function

    ''' <summary>
    ''' Returns the database server's current date and time as text, so callers read the server
    ''' clock rather than the local one; on any failure it returns "" without reporting the error.
    ''' </summary>
    Public Function getSqlDateAndTime() As String
        Dim cn As DbConnection = DBfactory.CreateConnection
        cn.ConnectionString = trnConString
        Dim cmd As DbCommand = cn.CreateCommand
        Dim dr As DbDataReader
        Dim vSb As New StringBuilder
        Dim vReturn As String = ""
        cmd.Connection = cn
        cmd.CommandType = CommandType.Text
        ' getDate() is evaluated on the server; the result is turned into text by
        ' DateTime.ToString, so the format follows the client's current culture.
        vSb.Append("SELECT getDate() as sqlDateTime")
        cmd.CommandText = vSb.ToString
        Dim initState As ConnectionState = cn.State
        Try
            If cn.State = ConnectionState.Closed Then cn.Open()
            qualifyParameterDBCommand(cmd)
            dr = cmd.ExecuteReader(CommandBehavior.Default)
            While dr.Read
                ' The query yields a single row, so the loop assigns vReturn once.
                vReturn = dr("sqldateTime").ToString
            End While
            dr.Close()
        Catch ex As Exception
            vReturn = ""
        Finally
            If initState = ConnectionState.Closed Then cn.Close()
        End Try
        Return vReturn
    End Function
#End Region
#Region "log"
    ''' <summary>
    ''' Reads every orderLog row for one order in time order, mapping ID, employeeID, actionTime,
    ''' remark and action into returnData fields.
    ''' </summary>
    Public Function getAllLogForAOrder(initOrderID As String) As List(Of returnData)
        Dim cn As DbConnection = DBfactory.CreateConnection
        cn.ConnectionString = logConString
        Dim cmd As DbCommand = cn.CreateCommand
        Dim dr As DbDataReader
        Dim vSb As New StringBuilder
        Dim vReturn As New returnData
        Dim vListReturn As New List(Of returnData)
        cmd.Connection = cn
        cmd.CommandType = CommandType.Text
        ' Ascending actionTime puts the earliest action first in the returned list.
        vSb.Append("SELECT * FROM [logPos].[dbo].[orderLog] where orderID = ? order by actionTime ASC")
        cmd.CommandText = vSb.ToString
        cmdParameterAdd("@orderID", DbType.String, initOrderID, cmd)
        Dim initState As ConnectionState = cn.State
        Try
            If cn.State = ConnectionState.Closed Then cn.Open()
            qualifyParameterDBCommand(cmd)
            dr = cmd.ExecuteReader(CommandBehavior.Default)
            While dr.Read
                ' A new returnData is created for every row; reusing one object would fill the
                ' list with references to the last row.
                vReturn = New returnData
                vReturn.vItemID = dr("ID").ToString
                vReturn.vNameByID = dr("employeeID").ToString
                vReturn.vTime = dr("actionTime").ToString
                vReturn.vComment = dr("remark").ToString
                vReturn.vDescription = dr("action").ToString
                vListReturn.Add(vReturn)
            End While
            dr.Close()
        Catch ex As Exception
            ' On an error the partly filled list is discarded, so the caller gets either all
            ' matching rows or none.
            vListReturn = New List(Of returnData)
            displayError(ex, defineVariable.errorType.sql, True, "", True)
        Finally
            If initState = ConnectionState.Closed Then cn.Close()
        End Try
        Return vListReturn
    End Function


    ''' <summary>
    ''' Returns errorLog rows whose actionTime falls inside the inclusive range from initStartTime
    ''' to initStopTime, optionally only those whose remark contains initSearchText, oldest first.
    ''' </summary>
    Public Function getAllErrorLogForSystem(initStartTime As DateTime, initStopTime As DateTime, Optional initSearchText As String = "") As List(Of returnData)
        Dim cn As DbConnection = DBfactory.CreateConnection
        cn.ConnectionString = logConString
        Dim cmd As DbCommand = cn.CreateCommand
        Dim dr As DbDataReader
        Dim vSb As New StringBuilder
        Dim vReturn As New returnData
        Dim vListReturn As New List(Of returnData)
        cmd.Connection = cn
        cmd.CommandType = CommandType.Text
        vSb.Append("SELECT * FROM [logPos].[dbo].[errorLog] where actionTime between ? and ? ")
        cmdParameterAdd("@actionTime", DbType.DateTime, initStartTime, cmd)
        ' The two range parameters must be added before the optional remark parameter because the
        ' placeholders appear in that order in the SQL.
        cmdParameterAdd("@actionTime1", DbType.DateTime, initStopTime, cmd)

        If initSearchText <> "" Then
            vSb.Append(" and remark like ? ")
            ' Wrapping the text in "%" makes this a contains match; for example "timeout" becomes
            ' "%timeout%". A "%" or "_" typed by the user also acts as a wildcard.
            cmdParameterAdd("@remark", DbType.String, "%" + initSearchText + "%", cmd)
        End If
        vSb.Append(" order by actionTime ASC")
        cmd.CommandText = vSb.ToString
        Dim initState As ConnectionState = cn.State
        Try
            If cn.State = ConnectionState.Closed Then cn.Open()
            qualifyParameterDBCommand(cmd)
            dr = cmd.ExecuteReader(CommandBehavior.Default)
            While dr.Read
                vReturn = New returnData
                With vReturn
                    .vOrderID = dr("orderID").ToString
                    .vItemID = dr("ID").ToString
                    .vNameByID = dr("employeeID").ToString
                    .vTime = dr("actionTime").ToString
                    .vComment = dr("remark").ToString
                    .vDescription = dr("action").ToString
                    .vStoreID = dr("storeID").ToString
                    .vTerminalNo = posCommonApi.valDB(dr("terminalNo"), 0)
                    Try
                        ' A lastUpdateTime that cannot be cast to DateTime, such as a DBNull,
                        ' leaves the field at its default while the row is still returned.
                        .vLastUpdateTime = CType(dr("lastUpdateTime"), DateTime)
                    Catch ex As Exception
                    End Try
                End With
                vListReturn.Add(vReturn)
            End While
            dr.Close()
        Catch ex As Exception
            ' The error is reported and an empty list is returned, so partial results are never
            ' handed back.
            vListReturn = New List(Of returnData)
            displayError(ex, defineVariable.errorType.sql, True, "", True)
        Finally
            If initState = ConnectionState.Closed Then cn.Close()
        End Try
        Return vListReturn
    End Function

    ''' <summary>
    ''' Returns every type-3 errorLog row in the inclusive time range, newest first, for all
    ''' terminals; unlike getAllErrorLogForSystem it reports no error and just returns an empty
    ''' list.
    ''' </summary>
    Public Function getListErrorLogForSystemMessage(initStartTime As DateTime, initStopTime As DateTime) As List(Of posLog)
        Dim cn As DbConnection = DBfactory.CreateConnection
        cn.ConnectionString = logConString
        Dim cmd As DbCommand = cn.CreateCommand
        Dim dr As DbDataReader
        Dim vSb As New StringBuilder
        Dim vReturn As New posLog
        Dim vListReturn As New List(Of posLog)
        cmd.Connection = cn
        cmd.CommandType = CommandType.Text

        vSb.Append("SELECT * FROM [errorLog]")
        vSb.Append(" where actionTime between ? and ? and type = ? order by actionTime DESC")
        cmd.CommandText = vSb.ToString
        cmdParameterAdd("@actionTime", DbType.DateTime, initStartTime, cmd)
        cmdParameterAdd("@actionTime1", DbType.DateTime, initStopTime, cmd)
        ' The type filter is fixed at 3; type 2 rows belong to the per-terminal message queue read
        ' by getErrorLogForSystemMessage.
        cmdParameterAdd("@type", DbType.Int32, 3, cmd)

        Dim initState As ConnectionState = cn.State
        Try
            If cn.State = ConnectionState.Closed Then cn.Open()
            qualifyParameterDBCommand(cmd)
            dr = cmd.ExecuteReader(CommandBehavior.Default)
            While dr.Read
                vReturn = New posLog
                With vReturn
                    .vID = dr("ID").ToString
                    .vOrderID = dr("orderID").ToString
                    .vEmployeeID = dr("employeeID").ToString
                    .vType = dr("type").ToString
                    .vAction = dr("action").ToString
                    .vRemark = dr("remark").ToString
                    Try
                        .vActionTime = CType(dr("actionTime"), DateTime)
                    Catch ex As Exception
                    End Try
                    .vStoreID = dr("storeID").ToString
                    .vTerminalNo = dr("terminalNo").ToString
                    Try
                        .vLastUpdateTime = CType(dr("lastUpdateTime"), DateTime)
                    Catch ex As Exception
                    End Try
                End With
                vListReturn.Add(vReturn)
            End While
            dr.Close()
        Catch ex As Exception
            ' The failure is swallowed, so an empty list can mean either no rows or a failed
            ' query.
            vListReturn = New List(Of posLog)
        Finally
            If initState = ConnectionState.Closed Then cn.Close()
        End Try
        Return vListReturn
    End Function

    ''' <summary>
    ''' Returns one type-2 errorLog row in the time range that is addressed to initTerminalNo or to
    ''' terminal -1 and has not yet been marked as seen by that terminal; when there is none, or the
    ''' query fails, a blank posLog is returned.
    ''' </summary>
    Public Function getErrorLogForSystemMessage(initStartTime As DateTime, initStopTime As DateTime, initTerminalNo As Integer) As posLog
        Dim cn As DbConnection = DBfactory.CreateConnection
        cn.ConnectionString = logConString
        Dim cmd As DbCommand = cn.CreateCommand
        Dim dr As DbDataReader
        Dim vSb As New StringBuilder
        Dim vReturn As New posLog
        cmd.Connection = cn
        cmd.CommandType = CommandType.Text

        ' Top 1 limits the result to one row, so each call yields at most one message and the
        ' caller marks it before asking again.
        vSb.Append("SELECT Top 1 * FROM [errorLog] ")
        vSb.Append(" where actionTime between ? and ? and type = ? and  ( terminalNo = ? or terminalNo = ? ) ")
        ' updateErrorLogSystemMessage appends "N," to action once terminal N has seen a row. For
        ' terminal 7 the patterns are "%[^0-9]7,%" and "7,%", so a row whose action contains "7,"
        ' not preceded by a digit is skipped for terminal 7.
        vSb.Append(" and action not like ? and action not like ? ")
        cmd.CommandText = vSb.ToString
        cmdParameterAdd("@actionTime", DbType.DateTime, initStartTime, cmd)
        cmdParameterAdd("@actionTime1", DbType.DateTime, initStopTime, cmd)
        cmdParameterAdd("@type", DbType.Int32, 2, cmd)
        cmdParameterAdd("@terminalNo", DbType.Int32, initTerminalNo, cmd)
        ' Rows stored with terminalNo -1 match every terminal, so each terminal gets them until it
        ' adds its own mark.
        cmdParameterAdd("@terminalNo2", DbType.Int32, -1, cmd)
        ' The "[^0-9]" guard keeps terminal numbers from colliding; for terminal 2 and action
        ' "12,", the character before "2," is the digit 1, so neither pattern matches and terminal
        ' 2 still receives the row.
        cmdParameterAdd("@action", DbType.String, "%[^0-9]" & initTerminalNo & ",%", cmd)
        ' This second pattern handles a mark at the very start of action, where no character
        ' precedes it for the first pattern to test.
        cmdParameterAdd("@action2", DbType.String, initTerminalNo & ",%", cmd)
        Dim initState As ConnectionState = cn.State
        Try
            If cn.State = ConnectionState.Closed Then cn.Open()
            qualifyParameterDBCommand(cmd)
            dr = cmd.ExecuteReader(CommandBehavior.Default)
            ' With Top 1 the loop runs at most once; with no rows vReturn stays the blank posLog
            ' created above.
            While dr.Read
                vReturn = New posLog
                With vReturn
                    .vID = dr("ID").ToString
                    .vOrderID = dr("orderID").ToString
                    .vEmployeeID = dr("employeeID").ToString
                    .vType = dr("type").ToString
                    .vAction = dr("action").ToString
                    .vRemark = dr("remark").ToString
                    Try
                        .vActionTime = CType(dr("actionTime"), DateTime)
                    Catch ex As Exception
                    End Try
                    .vStoreID = dr("storeID").ToString
                    .vTerminalNo = dr("terminalNo").ToString
                    Try
                        .vLastUpdateTime = CType(dr("lastUpdateTime"), DateTime)
                    Catch ex As Exception
                    End Try
                End With
            End While
            dr.Close()
        Catch ex As Exception
        Finally
            If initState = ConnectionState.Closed Then cn.Close()
        End Try
        ' Errors are swallowed, so a caller cannot tell a failed query apart from an empty queue.
        Return vReturn
    End Function

    ''' <summary>
    ''' Appends "N," to the action text of the errorLog row with ID initID, which makes
    ''' getErrorLogForSystemMessage skip that row for terminal N from then on.
    ''' </summary>
    Public Function updateErrorLogSystemMessage(initID As String, initTerminalNo As Integer) As Boolean
        Dim cn As DbConnection = DBfactory.CreateConnection
        cn.ConnectionString = logConString
        Dim cmd As DbCommand = cn.CreateCommand
        cmd.Connection = cn
        cmd.CommandType = CommandType.Text
        ' The mark is added to the existing text, not written over it, so several terminals can
        ' each leave their own mark; for example "" becomes "3," and then "3,7,".
        cmd.CommandText = "UPDATE [errorLog] SET [action] = [action] + ? WHERE [ID] = ?"
        cmdParameterAdd("@action", DbType.String, initTerminalNo & ",", cmd)
        cmdParameterAdd("@ID", DbType.String, initID, cmd)
        Dim initState As ConnectionState = cn.State
        Try
            If cn.State = ConnectionState.Closed Then cn.Open()
            qualifyParameterDBCommand(cmd)
            cmd.ExecuteNonQuery()
            ' True means the statement ran, even if no row had the given ID; Finally still closes
            ' the connection after this Return.
            Return True
        Catch ex As Exception
        Finally
            If initState = ConnectionState.Closed Then cn.Close()
        End Try
        ' Reached only when the update failed.
        Return False
    End Function

    ''' <summary>
    ''' Deletes every type-2 and type-3 errorLog row for all terminals and times, which clears both
    ''' message sets; it returns False without reporting anything if the delete fails.
    ''' </summary>
    Public Function deleteErrorLogSystemMessage() As Boolean
        Dim cn As DbConnection = DBfactory.CreateConnection
        cn.ConnectionString = logConString
        Dim cmd As DbCommand = cn.CreateCommand
        Dim vReturn As Boolean = False
        cmd.Connection = cn
        cmd.CommandType = CommandType.Text
        cmd.CommandText = "DELETE FROM [errorLog] WHERE  type = 2 or type = 3"
        Dim initState As ConnectionState = cn.State
        Try
            If cn.State = ConnectionState.Closed Then cn.Open()
            qualifyParameterDBCommand(cmd)
            cmd.ExecuteNonQuery()
            vReturn = True
        Catch ex As Exception
        Finally
            If initState = ConnectionState.Closed Then cn.Close()
        End Try
        Return vReturn
    End Function
#End Region


#Region "city"

    ''' <summary>
    ''' Inserts one City row built from initCity and returns True only when exactly one row was
    ''' written.
    ''' </summary>
    Public Function addCityDb(initCity As city) As Boolean
        Dim vReturn As Boolean
        Dim cn As DbConnection = DBfactory.CreateConnection
        cn.ConnectionString = cusConString
        Dim cmd As DbCommand = cn.CreateCommand
        cmd.Connection = cn
        cmd.CommandType = CommandType.Text
        Dim vSb As New StringBuilder
        vSb.AppendLine(" INSERT INTO [City]")
        vSb.AppendLine(" ([ID]")
        vSb.AppendLine(" ,[city]")
        vSb.AppendLine(" ,[state]")
        vSb.AppendLine(" ,[zip]")
        vSb.AppendLine(" ,[strMisCharge]")
        vSb.AppendLine(" ,[strTip]")
        vSb.AppendLine(" ,[strSurCharge]")
        vSb.AppendLine(" ,[strDeliveryFee]")
        vSb.AppendLine(" ,[message]")
        vSb.AppendLine(" ,[xmlSetting]")
        vSb.AppendLine(" ,[storeID]")
        vSb.AppendLine(" ,[miniOrder])")
        ' The twelve placeholders match the twelve listed columns by position, so the parameters
        ' below must be added in the same column order.
        vSb.AppendLine(" VALUES (?,?,?,?,?,?,?,?,?,?,?,?)")
        cmd.CommandText = vSb.ToString
        With initCity
            ' Every field except miniOrder is sent as a string; miniOrder goes as a Double.
            cmdParameterAdd("@ID", DbType.String, .vID, cmd)
            cmdParameterAdd("@city", DbType.String, .vCity, cmd)
            cmdParameterAdd("@state", DbType.String, .vState, cmd)
            cmdParameterAdd("@zip", DbType.String, .vZip, cmd)
            cmdParameterAdd("@strMisCharge", DbType.String, .vStrMisCharge, cmd)
            cmdParameterAdd("@strTip", DbType.String, .vStrTip, cmd)
            cmdParameterAdd("@strSurCharge", DbType.String, .vStrSurCharge, cmd)
            cmdParameterAdd("@strDeliveryFee", DbType.String, .vStrDeliveryFee, cmd)
            cmdParameterAdd("@message", DbType.String, .vMessage, cmd)
            cmdParameterAdd("@xmlSetting", DbType.String, .vXmlSetting, cmd)
            cmdParameterAdd("@storeID", DbType.String, .vStoreID, cmd)
            cmdParameterAdd("@miniOrder", DbType.Double, .vMiniOrder, cmd)
        End With
        Dim inst As ConnectionState = cn.State
        Try
            If cn.State = ConnectionState.Closed Then cn.Open()
            qualifyParameterDBCommand(cmd)
            ' Any affected count other than 1 gives False; if an exception is thrown, vReturn
            ' keeps its default of False after displayError.
            If cmd.ExecuteNonQuery = 1 Then vReturn = True Else vReturn = False
        Catch ex As Exception
            displayError(ex, defineVariable.errorType.sql, True, "", True)
        Finally
            If inst = ConnectionState.Closed Then cn.Close()
        End Try
        ' The connection has already been closed in Finally when it was opened here.
        Return vReturn
    End Function

#End Region
End Class

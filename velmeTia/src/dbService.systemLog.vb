' Reads log records from the logPos database into posLog objects, checks whether a system-log
' action was recorded in a time window, deletes already-synchronized transaction, log and
' inventory rows older than a cutoff, and counts orders in the current business day. Every method
' builds its own connection from DBfactory and fills positional ? placeholders with
' cmdParameterAdd in the same order they appear in the SQL. Each one runs
' qualifyParameterDBCommand just before executing and closes the connection in Finally. Failures
' are passed to displayError, and the method returns an empty object, an empty list or a flag
' value.
Imports System.Data.SqlClient
Imports Newtonsoft.Json
Imports System.Text
Imports System.Xml.XPath

Partial Public Class dbService

#Region "SystemLog"

    ''' <summary>
    ''' Returns system-log rows whose actionTime lies in the inclusive BETWEEN range. Each optional
    ''' filter is added only when it differs from its default (-1 for terminal, empty string for the
    ''' rest), so a call with only the two times returns every row in the range. Clauses and their
    ''' parameters are appended together so the parameter order stays in step with the ?
    ''' placeholders.
    ''' </summary>
    Public Function getAllSystemLogSummary(initStartTime As DateTime, initStopTime As DateTime, Optional initTerminalNo As Integer = -1, Optional initEmployeeID As String = "", Optional initStoreID As String = "", Optional initAction As String = "",
                                           Optional initSearchText As String = "") As List(Of posLog)

        Dim DBcon As Common.DbConnection = DBfactory.CreateConnection()
        DBcon.ConnectionString = logConString
        Dim cmd As Common.DbCommand = DBcon.CreateCommand
        Dim DBReader As Common.DbDataReader
        Dim posLogObj As New posLog
        Dim objPosLog As New List(Of posLog)
        Dim sql As New StringBuilder

        cmd.Connection = DBcon
        cmd.CommandType = CommandType.Text

        ' The two time parameters must be added first because their placeholders come first in the
        ' text.
        sql.Append("SELECT * FROM [logPos].[dbo].[systemLog] where actionTime between ? and ?")
        cmdParameterAdd("@actionTime", DbType.DateTime, initStartTime, cmd)
        cmdParameterAdd("@actionTime1", DbType.DateTime, initStopTime, cmd)


        If initTerminalNo <> -1 Then
            sql.Append(" and [terminalNo] = ?")
            cmdParameterAdd("@terminalNo", DbType.Int32, initTerminalNo, cmd)
        End If
        If initEmployeeID <> "" Then
            sql.Append(" and [employeeID] = ?")
            cmdParameterAdd("@employeeID", DbType.String, initEmployeeID, cmd)
        End If
        If initStoreID <> "" Then
            sql.Append(" and [storeID] = ?")
            cmdParameterAdd("@storeID", DbType.String, initStoreID, cmd)
        End If

        ' Remark and action use a contains-match: the text is wrapped in %, so "void" becomes
        ' "%void%" and also matches a remark such as "item voided".
        If initSearchText <> "" Then
            sql.Append(" and remark like ? ")
            cmdParameterAdd("@remark", DbType.String, "%" & initSearchText & "%", cmd)
        End If

        If initAction <> "" Then
            sql.Append(" and [action] like ? ")
            cmdParameterAdd("@action", DbType.String, "%" & initAction & "%", cmd)
        End If

        ' With an action filter the rows come newest first; without one they are grouped by
        ' terminal and ascend in time within each terminal, e.g. terminal 1 at 09:00, terminal 1
        ' at 10:00, then terminal 2 at 08:00.
        If initAction <> "" Then
            sql.Append(" order by actionTime DESC")
        Else
            sql.Append(" order by terminalNo,actionTime ASC")
        End If

        cmd.CommandText = sql.ToString()
        ' A connection fresh from CreateConnection starts Closed, so the Finally block closes what
        ' this method opened.
        Dim DBconState As ConnectionState = DBcon.State
        Try
            If DBcon.State = ConnectionState.Closed Then
                DBcon.Open()
            End If

            qualifyParameterDBCommand(cmd)

            DBReader = cmd.ExecuteReader(CommandBehavior.Default)
            While DBReader.Read()
                ' A new posLog is created for every row; reusing the previous one would make each
                ' list entry point to the same object.
                posLogObj = New posLog
                With posLogObj
                    .vID = DBReader.Item("ID").ToString
                    .vOrderID = DBReader.Item("orderID").ToString
                    .vEmployeeID = DBReader.Item("employeeID").ToString
                    .vType = DBReader.Item("type").ToString
                    .vAction = DBReader.Item("action").ToString
                    .vRemark = DBReader.Item("remark").ToString
                    .vActionTime = DBReader.Item("actionTime").ToString
                    .vStoreID = DBReader.Item("storeID").ToString
                    ' terminalNo goes through posCommonApi.valDB with 0 as its second argument,
                    ' while the single-record getters below store the column's text directly.
                    .vTerminalNo = posCommonApi.valDB(DBReader.Item("terminalNo"), 0)
                    ' lastUpdateTime has its own Try, so a failure reading it leaves that field
                    ' unset but the row is still added to the list.
                    Try
                        .vLastUpdateTime = DBReader.Item("lastUpdateTime")
                    Catch ex As Exception

                    End Try

                End With
                objPosLog.Add(posLogObj)
            End While
            DBReader.Close()

        Catch ex As Exception
            ' Any failure discards the rows read so far, so the caller gets either a full list or
            ' an empty one. The error is always shown, since no message flag is taken.
            objPosLog = New List(Of posLog)
            Call displayError(ex, defineVariable.errorType.sql, True, "", True)
        Finally
            If DBconState = ConnectionState.Closed Then DBcon.Close()
        End Try
        Return objPosLog
    End Function

    ''' <summary>
    ''' Loads one cashier-log row by ID. If no row matches, the initial empty posLog is returned; if
    ''' several match, each replaces the last, so the final row read wins.
    ''' </summary>
    Public Function getCashierLog(initID As String, Optional initShowMsg As Boolean = True) As posLog

        Dim DBcon As Common.DbConnection = DBfactory.CreateConnection()
        DBcon.ConnectionString = logConString
        Dim cmd As Common.DbCommand = DBcon.CreateCommand
        Dim DBReader As Common.DbDataReader
        Dim posLogObj As New posLog
        Dim sql As New StringBuilder

        cmd.Connection = DBcon
        cmd.CommandType = CommandType.Text

        sql.Append("SELECT * FROM [logPos].[dbo].[cashierLog] where ID = ?")
        cmdParameterAdd("@ID", DbType.String, initID, cmd)
        cmd.CommandText = sql.ToString()
        Dim DBconState As ConnectionState = DBcon.State
        Try
            If DBcon.State = ConnectionState.Closed Then
                DBcon.Open()
            End If

            qualifyParameterDBCommand(cmd)

            DBReader = cmd.ExecuteReader(CommandBehavior.Default)
            While DBReader.Read()
                posLogObj = New posLog
                With posLogObj
                    .vID = DBReader.Item("ID").ToString
                    .vOrderID = DBReader.Item("orderID").ToString
                    .vEmployeeID = DBReader.Item("employeeID").ToString
                    .vType = DBReader.Item("type").ToString
                    .vAction = DBReader.Item("action").ToString
                    .vRemark = DBReader.Item("remark").ToString
                    .vActionTime = DBReader.Item("actionTime").ToString
                    .vStoreID = DBReader.Item("storeID").ToString
                    .vTerminalNo = DBReader.Item("terminalNo").ToString
                    ' Unlike the summary query, lastUpdateTime has no inner guard here, so a
                    ' failure reading it sends control to the Catch and the caller gets an empty
                    ' posLog.
                    .vLastUpdateTime = DBReader.Item("lastUpdateTime")

                End With
            End While
            DBReader.Close()

        Catch ex As Exception
            posLogObj = New posLog
            ' initShowMsg controls both message arguments, so a caller can suppress the error
            ' display and rely on the empty result.
            Call displayError(ex, defineVariable.errorType.sql, initShowMsg, "", initShowMsg)
        Finally
            If DBconState = ConnectionState.Closed Then DBcon.Close()
        End Try
        Return posLogObj
    End Function

    ''' <summary>
    ''' Same lookup as getCashierLog but against systemLog. No match gives an empty posLog, and with
    ''' several matches the last one read wins.
    ''' </summary>
    Public Function getSystemLog(initID As String, Optional initShowMsg As Boolean = True) As posLog

        Dim DBcon As Common.DbConnection = DBfactory.CreateConnection()
        DBcon.ConnectionString = logConString
        Dim cmd As Common.DbCommand = DBcon.CreateCommand
        Dim DBReader As Common.DbDataReader
        Dim posLogObj As New posLog
        Dim sql As New StringBuilder

        cmd.Connection = DBcon
        cmd.CommandType = CommandType.Text

        sql.Append("SELECT * FROM  [logPos].[dbo].[systemLog] where ID = ?")
        cmdParameterAdd("@ID", DbType.String, initID, cmd)
        cmd.CommandText = sql.ToString()
        Dim DBconState As ConnectionState = DBcon.State
        Try
            If DBcon.State = ConnectionState.Closed Then
                DBcon.Open()
            End If

            qualifyParameterDBCommand(cmd)

            DBReader = cmd.ExecuteReader(CommandBehavior.Default)
            While DBReader.Read()
                posLogObj = New posLog
                With posLogObj
                    .vID = DBReader.Item("ID").ToString
                    .vOrderID = DBReader.Item("orderID").ToString
                    .vEmployeeID = DBReader.Item("employeeID").ToString
                    .vType = DBReader.Item("type").ToString
                    .vAction = DBReader.Item("action").ToString
                    .vRemark = DBReader.Item("remark").ToString
                    .vActionTime = DBReader.Item("actionTime").ToString
                    .vStoreID = DBReader.Item("storeID").ToString
                    .vTerminalNo = DBReader.Item("terminalNo").ToString
                    .vLastUpdateTime = DBReader.Item("lastUpdateTime")

                End With
            End While
            DBReader.Close()

        Catch ex As Exception
            posLogObj = New posLog
            ' On failure an empty posLog replaces any partly filled one before the error is
            ' reported.
            Call displayError(ex, defineVariable.errorType.sql, initShowMsg, "", initShowMsg)
        Finally
            If DBconState = ConnectionState.Closed Then DBcon.Close()
        End Try
        Return posLogObj
    End Function

    ''' <summary>
    ''' Same lookup as getCashierLog but against employeeLog, with the same last-row-wins and
    ''' empty-on-failure behaviour.
    ''' </summary>
    Public Function getEmployeeLog(initID As String, Optional initShowMsg As Boolean = True) As posLog

        Dim DBcon As Common.DbConnection = DBfactory.CreateConnection()
        DBcon.ConnectionString = logConString
        Dim cmd As Common.DbCommand = DBcon.CreateCommand
        Dim DBReader As Common.DbDataReader
        Dim posLogObj As New posLog
        Dim sql As New StringBuilder

        cmd.Connection = DBcon
        cmd.CommandType = CommandType.Text

        sql.Append("SELECT * FROM [logPos].[dbo].[employeeLog] where ID = ?")
        cmdParameterAdd("@ID", DbType.String, initID, cmd)
        cmd.CommandText = sql.ToString()
        Dim DBconState As ConnectionState = DBcon.State
        Try
            If DBcon.State = ConnectionState.Closed Then
                DBcon.Open()
            End If

            qualifyParameterDBCommand(cmd)

            DBReader = cmd.ExecuteReader(CommandBehavior.Default)
            While DBReader.Read()
                posLogObj = New posLog
                With posLogObj
                    .vID = DBReader.Item("ID").ToString
                    .vOrderID = DBReader.Item("orderID").ToString
                    .vEmployeeID = DBReader.Item("employeeID").ToString
                    .vType = DBReader.Item("type").ToString
                    .vAction = DBReader.Item("action").ToString
                    .vRemark = DBReader.Item("remark").ToString
                    .vActionTime = DBReader.Item("actionTime").ToString
                    .vStoreID = DBReader.Item("storeID").ToString
                    .vTerminalNo = DBReader.Item("terminalNo").ToString
                    .vLastUpdateTime = DBReader.Item("lastUpdateTime")

                End With
            End While
            DBReader.Close()

        Catch ex As Exception
            posLogObj = New posLog
            Call displayError(ex, defineVariable.errorType.sql, initShowMsg, "", initShowMsg)
        Finally
            If DBconState = ConnectionState.Closed Then DBcon.Close()
        End Try
        Return posLogObj
    End Function

    ''' <summary>
    ''' Reports whether any system-log row has exactly this action (equality, not the LIKE match
    ''' used by the summary) within the inclusive time range.
    ''' </summary>
    Public Function isExistSystemLog(initAction As String, initStartTime As DateTime, initStopTime As DateTime) As Boolean

        Dim DBcon As Common.DbConnection = DBfactory.CreateConnection()
        DBcon.ConnectionString = logConString
        Dim cmd As Common.DbCommand = DBcon.CreateCommand
        Dim DBReader As Common.DbDataReader
        Dim posLogObj As New posLog
        Dim sql As New StringBuilder

        cmd.Connection = DBcon
        cmd.CommandType = CommandType.Text

        ' The parameters follow the placeholder order: action first, then start and stop time.
        sql.Append("SELECT ID FROM  [logPos].[dbo].[systemLog] where action = ? and actionTime Between ? and ?")
        cmdParameterAdd("@action", DbType.String, initAction, cmd)
        cmdParameterAdd("@actionTime", DbType.DateTime, initStartTime, cmd)
        cmdParameterAdd("@actionTime1", DbType.DateTime, initStopTime, cmd)
        cmd.CommandText = sql.ToString()
        Dim DBconState As ConnectionState = DBcon.State
        Try
            If DBcon.State = ConnectionState.Closed Then
                DBcon.Open()
            End If

            qualifyParameterDBCommand(cmd)

            DBReader = cmd.ExecuteReader(CommandBehavior.Default)
            ' The function's return variable starts as False and becomes True on the first row
            ' read, so no match returns False.
            While DBReader.Read()
                isExistSystemLog = True
            End While
            DBReader.Close()
        Catch ex As Exception
            ' An error also returns True, and no message is shown.
            isExistSystemLog = True
        Finally
            If DBconState = ConnectionState.Closed Then DBcon.Close()
        End Try
    End Function
#End Region

    ''' <summary>
    ''' Deletes every row older than initBeforeStopTime whose sychroTime is later than its
    ''' lastUpdateTime, across transactionPos, logPos and inventoryPos, using three-part names over
    ''' the single trnConString connection. A row last changed after its sync time is kept. All
    ''' deletes share one transaction, so they either all commit or all roll back.
    ''' </summary>
    Public Function clearTransactionDBAfterSynchro(initBeforeStopTime As DateTime, Optional initShowMsg As Boolean = True) As Boolean

        Dim DBcon As Common.DbConnection = DBfactory.CreateConnection()
        DBcon.ConnectionString = trnConString
        Dim cmd As Common.DbCommand = DBcon.CreateCommand
        Dim DBTrans As Common.DbTransaction
        Dim sql As New StringBuilder

        cmd.Connection = DBcon
        cmd.CommandType = CommandType.Text
        ' A CommandTimeout of 0 removes the time limit, since these bulk deletes can run long.
        cmd.CommandTimeout = 0


        ' The connection is opened before the Try, so a failure to open propagates to the caller
        ' instead of reaching displayError.
        Dim DBconState As ConnectionState = DBcon.State
        If DBcon.State = ConnectionState.Closed Then
            DBcon.Open()
        End If

        DBTrans = DBcon.BeginTransaction()
        cmd.Transaction = DBTrans

        Try


            ' The command object is reused for every delete, so its parameters are cleared each
            ' time; otherwise old parameters would fill the new placeholders.
            cmd.Parameters.Clear()
            sql = New StringBuilder
            ' Child rows are removed before the order rows because each child delete finds its
            ' rows through a subquery on the order table. Deleting orders first would leave those
            ' children unmatched and never removed.
            sql.Append("DELETE FROM [transactionPos].[dbo].[orderLock] ")
            sql.Append(" where orderID in (SELECT [orderID] FROM [transactionPos].[dbo].[order] Where [checkInTime] < ? and sychroTime > lastUpdateTime )")
            cmdParameterAdd("@checkInTime", DbType.DateTime, initBeforeStopTime, cmd)
            cmd.CommandText = sql.ToString
            qualifyParameterDBCommand(cmd)
            cmd.ExecuteNonQuery()

            cmd.Parameters.Clear()
            sql = New StringBuilder
            ' Sub-dishes are reached through orderDish, so they must go before orderDish itself is
            ' deleted below.
            sql.Append("DELETE FROM [transactionPos].[dbo].[orderSubDish] WHERE orderDishID in ( ")
            sql.Append(" SELECT [orderDishID] FROM [transactionPos].[dbo].[orderDish]")
            sql.Append(" where orderID in (SELECT [orderID] FROM [transactionPos].[dbo].[order] Where [checkInTime]  < ? and sychroTime > lastUpdateTime )")
            sql.Append(" )")
            cmdParameterAdd("@checkInTime1", DbType.DateTime, initBeforeStopTime, cmd)
            cmd.CommandText = sql.ToString
            qualifyParameterDBCommand(cmd)
            cmd.ExecuteNonQuery()

            cmd.Parameters.Clear()
            sql = New StringBuilder
            sql.Append("DELETE FROM [transactionPos].[dbo].[orderDish] where orderID in ")
            sql.Append(" (SELECT [orderID] FROM [transactionPos].[dbo].[order] Where [checkInTime] < ? and sychroTime > lastUpdateTime)")
            cmdParameterAdd("@checkInTime2", DbType.DateTime, initBeforeStopTime, cmd)
            cmd.CommandText = sql.ToString
            qualifyParameterDBCommand(cmd)
            cmd.ExecuteNonQuery()

            cmd.Parameters.Clear()
            sql = New StringBuilder
            sql.Append("DELETE FROM [transactionPos].[dbo].[orderCustomerInfo]")
            sql.Append(" where orderID in (SELECT [orderID] FROM [transactionPos].[dbo].[order] Where [checkInTime] < ? and sychroTime > lastUpdateTime)")
            cmdParameterAdd("@checkInTime3", DbType.DateTime, initBeforeStopTime, cmd)
            cmd.CommandText = sql.ToString
            qualifyParameterDBCommand(cmd)
            cmd.ExecuteNonQuery()


            cmd.Parameters.Clear()
            sql = New StringBuilder
            ' Orders go only after all four dependent tables have been cleared by the same date
            ' and sync condition.
            sql.Append("DELETE FROM [transactionPos].[dbo].[order] Where [checkInTime] < ? and sychroTime > lastUpdateTime")
            cmdParameterAdd("@checkInTime4", DbType.DateTime, initBeforeStopTime, cmd)
            cmd.CommandText = sql.ToString
            qualifyParameterDBCommand(cmd)
            cmd.ExecuteNonQuery()

            cmd.Parameters.Clear()
            sql = New StringBuilder
            ' The log, payout, card and inventory deletes each filter on their own time column and
            ' need no parent lookup.
            sql.Append("DELETE FROM [transactionPos].[dbo].[payOut] WHERE payOutTime < ? and sychroTime > lastUpdateTime")
            cmdParameterAdd("@payOutTime", DbType.DateTime, initBeforeStopTime, cmd)
            cmd.CommandText = sql.ToString
            qualifyParameterDBCommand(cmd)
            cmd.ExecuteNonQuery()

            cmd.Parameters.Clear()
            sql = New StringBuilder
            sql.Append("DELETE FROM [logPos].[dbo].[cashierLog] WHERE actionTime < ? and sychroTime > lastUpdateTime")
            cmdParameterAdd("@actionTime", DbType.DateTime, initBeforeStopTime, cmd)
            cmd.CommandText = sql.ToString
            qualifyParameterDBCommand(cmd)
            cmd.ExecuteNonQuery()

            cmd.Parameters.Clear()
            sql = New StringBuilder
            sql.Append("DELETE FROM [logPos].[dbo].[systemLog] WHERE actionTime < ? and sychroTime > lastUpdateTime")
            cmdParameterAdd("@actionTime5", DbType.DateTime, initBeforeStopTime, cmd)
            cmd.CommandText = sql.ToString
            qualifyParameterDBCommand(cmd)
            cmd.ExecuteNonQuery()

            cmd.Parameters.Clear()
            sql = New StringBuilder
            sql.Append("DELETE FROM [logPos].[dbo].[employeeLog] WHERE actionTime < ? and sychroTime > lastUpdateTime")
            cmdParameterAdd("@actionTime6", DbType.DateTime, initBeforeStopTime, cmd)
            cmd.CommandText = sql.ToString
            qualifyParameterDBCommand(cmd)
            cmd.ExecuteNonQuery()

            ' Remove credit card detail of closed batch
            qualifyParameterDBCommand(cmd)
            cmd.Parameters.Clear()
            sql = New StringBuilder
            sql.AppendLine("DELETE FROM [transactionPos].[dbo].[creditCardTran]")
            sql.AppendLine(" WHERE isBatchClose = ? and transactionTime < ? and sychroTime > lastUpdateTime")
            ' Only card transactions from a closed batch are removed. The true flag is added
            ' before the time because its placeholder comes first.
            cmdParameterAdd("@isBatchClose", DbType.Boolean, True, cmd)
            cmdParameterAdd("@transactionTime", DbType.DateTime, initBeforeStopTime, cmd)
            cmd.CommandText = sql.ToString
            qualifyParameterDBCommand(cmd)
            cmd.ExecuteNonQuery()

            ' Remove inventory log
            cmd.Parameters.Clear()
            sql = New StringBuilder
            sql.Append("DELETE FROM [inventoryPos].[dbo].[ItemStatus] WHERE transactionTime < ? and sychroTime > lastUpdateTime")
            cmdParameterAdd("@actionTime7", DbType.DateTime, initBeforeStopTime, cmd)
            cmd.CommandText = sql.ToString
            qualifyParameterDBCommand(cmd)
            cmd.ExecuteNonQuery()

            ' The commit makes all eleven deletes visible at once; until then none of them is.
            DBTrans.Commit()

            clearTransactionDBAfterSynchro = True
        Catch ex As Exception

            ' Rollback undoes any deletes that already ran, so a failure part-way through leaves
            ' the databases unchanged.
            DBTrans.Rollback()

            clearTransactionDBAfterSynchro = False
            Call displayError(ex, defineVariable.errorType.sql, initShowMsg, "", initShowMsg)
        Finally
            If DBconState = ConnectionState.Closed Then DBcon.Close()
        End Try
    End Function

    ''' <summary>
    ''' Returns True when at least one order's checkInTime falls between the bounds
    ''' takeOrderFunction gives for the current time.
    ''' </summary>
    Function isTodayOrderExist() As Boolean
        ' CountA is -1 after a failure and 0 when nothing is found. Both give False, so an error
        ' reads the same as no orders.
        Dim CountA As Double

        Dim DBcon As Common.DbConnection = DBfactory.CreateConnection()
        DBcon.ConnectionString = trnConString
        Dim cmd As Common.DbCommand = DBcon.CreateCommand

        cmd.Connection = DBcon
        cmd.CommandType = CommandType.Text

        cmd.CommandText = "SELECT count(*) as CountA FROM [transactionPos].[dbo].[order] where checkInTime between ? and ? "
        cmdParameterAdd("@checkInTime", DbType.DateTime, takeOrderFunction.getRstStartTime(DateTime.Now), cmd)
        cmdParameterAdd("@checkInTime1", DbType.DateTime, takeOrderFunction.getRstEndTime(DateTime.Now), cmd)

        Dim DBReader As Common.DbDataReader
        Dim DBconState As ConnectionState = DBcon.State
        Try
            If DBcon.State = ConnectionState.Closed Then
                DBcon.Open()
            End If

            qualifyParameterDBCommand(cmd)

            DBReader = cmd.ExecuteReader(CommandBehavior.Default)
            While DBReader.Read()
                ' The DBNull check makes a null count read as 0.
                If Convert.IsDBNull(DBReader.Item("CountA")) Then
                    CountA = 0
                Else
                    CountA = DBReader.Item("CountA")
                End If
            End While
            DBReader.Close()
        Catch ex As Exception
            CountA = -1
            Call displayError(ex, defineVariable.errorType.sql, True, "", True)
        Finally
            If DBconState = ConnectionState.Closed Then DBcon.Close()
        End Try

        ' Only a positive count gives True; for example, a count of 3 returns True, while 0 or the
        ' -1 error marker returns False.
        If CountA > 0 Then
            isTodayOrderExist = True
        Else
            isTodayOrderExist = False

        End If

    End Function


End Class

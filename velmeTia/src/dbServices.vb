' Reports on and maintains rows of the creditCardTran table in the transactionPos database. Each
' method builds a fresh connection and command from DBfactory, composes SQL with unnamed ?
' placeholders, adds its parameters in the matching order, opens the connection, calls
' qualifyParameterDBCommand and then executes. The readers total count, amount and tip for one of
' three sets: voids, returns and refunds, or per-server sales with those reversals left out. Each
' set can be taken over a time window or over rows whose batch is still open (isBatchClose false).
' The writers close batches, blank card details on old closed rows or delete them; failures go to
' displayError and yield an empty result or False, except runSqlScript, which returns -1 silently.
Imports System.Text
Imports posDataObject
Imports posSharedAPI
Imports System.Data.SqlTypes

Partial Public Class dbService
    ''' <summary>
    ''' Counts void transactions inside the time window and totals their amount and tip into a
    ''' single returnData; any failure shows the error and returns a fresh returnData instead.
    ''' </summary>
    Public Function getBatchCreditCardSummaryVoid(initStartTime As Date, initStopTime As Date) As returnData
        '-- declare db object
        Dim DBCon As Common.DbConnection = DBfactory.CreateConnection()
        ' trnConString points every method here at the transaction database; only runSqlScript
        ' uses a different string.
        DBCon.ConnectionString = trnConString
        Dim DBCmd As Common.DbCommand = DBCon.CreateCommand()

        '-- return value
        Dim itemQty As New List(Of returnData)
        Dim DBReader As Common.DbDataReader

        '-- read data by DB reader object, then assign to Properties object
        Dim itemQtyList As New returnData()

        '-- prepare cmd object
        DBCmd.Connection = DBCon
        DBCmd.CommandType = CommandType.Text

        Dim SQL As New StringBuilder

        ' count(*) with SUMs and no GROUP BY always yields exactly one row; when nothing matches,
        ' count is 0 and both SUMs are NULL, and that NULL reaches valDB together with its 0
        ' argument.
        SQL.Append("SELECT count(*) as countA,sum([amountTotal]) as amountTotal,sum([amountTip]) as amountTip")
        SQL.Append(" FROM [transactionPos].[dbo].[creditCardTran]")
        ' BETWEEN includes both ends, so a transaction stamped exactly at initStopTime is counted.
        SQL.Append(" where transactionTime between ? and  ? and transactionType = ?")

        ' The placeholders carry no names, so these calls must stay in the same order as the ?
        ' marks: start, stop, then type.
        cmdParameterAdd("@transactionTime", DbType.DateTime, initStartTime, DBCmd)
        cmdParameterAdd("@transactionTime1", DbType.DateTime, initStopTime, DBCmd)
        cmdParameterAdd("@transactionType", DbType.String, defineVariable.tranTypeCreditVoid, DBCmd)


        DBCmd.CommandText = SQL.ToString

        ' A connection just created by the factory is Closed, so CurrentState is Closed and the
        ' Finally block closes the connection on every path, including after an exception.
        Dim CurrentState As ConnectionState = DBCon.State

        Try
            If DBCon.State = ConnectionState.Closed Then
                DBCon.Open()
            End If
            qualifyParameterDBCommand(DBCmd)


            DBReader = DBCmd.ExecuteReader(CommandBehavior.Default)

            ' Each row replaces itemQtyList with a new object; with the single aggregate row the
            ' loop body runs once.
            While DBReader.Read()
                itemQtyList = New returnData
                itemQtyList.vTip = valDB(DBReader("amountTip"), 0)
                itemQtyList.vTotal = valDB(DBReader("amountTotal"), 0)
                itemQtyList.vCount = CInt(valDB(DBReader("countA"), 0))
            End While

            DBReader.Close()

        Catch ex As Exception
            '-- System exception
            itemQtyList = New returnData
            ' itemQtyList has just been replaced, so nothing read before the failure reaches the
            ' caller.
            displayError(ex, errorType.sql, True, "", True)
        Finally
            If CurrentState = ConnectionState.Closed Then DBCon.Close()
        End Try

        Return itemQtyList
    End Function
    ''' <summary>
    ''' Same single-row void summary as above, but selected by isBatchClose = False instead of a
    ''' time window, so it covers every void not yet marked closed by one of the closeBatch methods.
    ''' </summary>
    Public Function getAllOpenBatchCreditCardSummaryVoid() As returnData
        '-- declare db object
        Dim DBCon As Common.DbConnection = DBfactory.CreateConnection()
        DBCon.ConnectionString = trnConString
        Dim DBCmd As Common.DbCommand = DBCon.CreateCommand()

        '-- return value
        Dim itemQty As New List(Of returnData)
        Dim DBReader As Common.DbDataReader

        '-- read data by DB reader object, then assign to Properties object
        Dim itemQtyList As New returnData()

        '-- prepare cmd object
        DBCmd.Connection = DBCon
        DBCmd.CommandType = CommandType.Text

        Dim SQL As New StringBuilder

        SQL.Append("SELECT count(*) as countA,sum([amountTotal]) as amountTotal,sum([amountTip]) as amountTip")
        SQL.Append(" FROM [transactionPos].[dbo].[creditCardTran]")
        SQL.Append(" where isBatchClose= ? and transactionType = ?")

        ' The False flag binds to the first ? and the void type to the second.
        cmdParameterAdd("@isBatchClose", DbType.Boolean, False, DBCmd)
        cmdParameterAdd("@transactionType", DbType.String, defineVariable.tranTypeCreditVoid, DBCmd)


        DBCmd.CommandText = SQL.ToString

        Dim CurrentState As ConnectionState = DBCon.State

        Try
            If DBCon.State = ConnectionState.Closed Then
                DBCon.Open()
            End If
            qualifyParameterDBCommand(DBCmd)


            DBReader = DBCmd.ExecuteReader(CommandBehavior.Default)

            While DBReader.Read()
                itemQtyList = New returnData
                itemQtyList.vTip = valDB(DBReader("amountTip"), 0)
                itemQtyList.vTotal = valDB(DBReader("amountTotal"), 0)
                itemQtyList.vCount = CInt(valDB(DBReader("countA"), 0))
            End While

            DBReader.Close()

        Catch ex As Exception

            '-- System exception
            itemQtyList = New returnData
            displayError(ex, errorType.sql, True, "", True)
        Finally
            If CurrentState = ConnectionState.Closed Then DBCon.Close()
        End Try

        Return itemQtyList
    End Function
    ''' <summary>
    ''' Totals credit returns plus WeChat and AliPay refunds in the window into one returnData. A
    ''' non-empty initSqlClause is appended as-is after " and ", so it must be a complete SQL
    ''' condition and brings no parameters of its own.
    ''' </summary>
    Public Function getAllCreditCardSummaryReturn(initStartTime As Date, initStopTime As Date, Optional initSqlClause As String = "") As returnData
        '-- declare db object
        Dim DBCon As Common.DbConnection = DBfactory.CreateConnection()
        DBCon.ConnectionString = trnConString
        Dim DBCmd As Common.DbCommand = DBCon.CreateCommand()

        '-- return value
        Dim itemQty As New List(Of returnData)
        Dim DBReader As Common.DbDataReader

        '-- read data by DB reader object, then assign to Properties object
        Dim itemQtyList As New returnData()

        '-- prepare cmd object
        DBCmd.Connection = DBCon
        DBCmd.CommandType = CommandType.Text

        Dim SQL As New StringBuilder

        SQL.Append("SELECT count(*) as countA,sum([amountTotal]) as amountTotal,sum([amountTip]) as amountTip")
        SQL.Append(" FROM [transactionPos].[dbo].[creditCardTran]")
        ' The OR group sits in parentheses so that it binds as one condition alongside the time
        ' range and any appended clause; without them AND binds tighter, and rows of the other
        ' types could match outside the window.
        SQL.Append(" where  transactionTime between ? and  ? and ( transactionType = ? or  transactionType = ? or  transactionType = ?  ) ")

        ' Five parameters for five placeholders, in text order: start, stop and the three return
        ' or refund types.
        cmdParameterAdd("@transactionTime", DbType.DateTime, initStartTime, DBCmd)
        cmdParameterAdd("@transactionTime1", DbType.DateTime, initStopTime, DBCmd)
        cmdParameterAdd("@transactionType", DbType.String, defineVariable.tranTypeCreditReturn, DBCmd)
        cmdParameterAdd("@transactionType2", DbType.String, defineVariable.tranTypeWeChatRefund, DBCmd)
        cmdParameterAdd("@transactionType3", DbType.String, defineVariable.trantypeAliPayRefund, DBCmd)

        ' The clause lands after every placeholder, so appending it leaves the positional binding
        ' of the five parameters unchanged.
        If initSqlClause <> "" Then
            SQL.Append(" and " & initSqlClause)
        End If


        DBCmd.CommandText = SQL.ToString

        Dim CurrentState As ConnectionState = DBCon.State

        Try
            If DBCon.State = ConnectionState.Closed Then
                DBCon.Open()
            End If
            qualifyParameterDBCommand(DBCmd)


            DBReader = DBCmd.ExecuteReader(CommandBehavior.Default)

            While DBReader.Read()
                itemQtyList = New returnData
                itemQtyList.vTip = valDB(DBReader("amountTip"), 0)
                itemQtyList.vTotal = valDB(DBReader("amountTotal"), 0)
                itemQtyList.vCount = CInt(valDB(DBReader("countA"), 0))
            End While

            DBReader.Close()

        Catch ex As Exception

            '-- System exception
            itemQtyList = New returnData
            displayError(ex, errorType.sql, True, "", True)
        Finally
            If CurrentState = ConnectionState.Closed Then DBCon.Close()
        End Try

        Return itemQtyList
    End Function
    ''' <summary>
    ''' Same return and refund summary as above, limited to rows whose batch is still open instead
    ''' of a time window.
    ''' </summary>
    Public Function getAllOpenBatchCreditCardSummaryReturn() As returnData
        '-- declare db object
        Dim DBCon As Common.DbConnection = DBfactory.CreateConnection()
        DBCon.ConnectionString = trnConString
        Dim DBCmd As Common.DbCommand = DBCon.CreateCommand()

        '-- return value
        Dim itemQty As New List(Of returnData)
        Dim DBReader As Common.DbDataReader

        '-- read data by DB reader object, then assign to Properties object
        Dim itemQtyList As New returnData()

        '-- prepare cmd object
        DBCmd.Connection = DBCon
        DBCmd.CommandType = CommandType.Text

        Dim SQL As New StringBuilder

        SQL.Append("SELECT count(*) as countA,sum([amountTotal]) as amountTotal,sum([amountTip]) as amountTip")
        SQL.Append(" FROM [transactionPos].[dbo].[creditCardTran]")
        ' Parentheses keep the three type tests together so that isBatchClose applies to all of
        ' them.
        SQL.Append(" where isBatchClose= ? and ( transactionType = ? or  transactionType = ? or  transactionType = ? ) ")

        cmdParameterAdd("@isBatchClose", DbType.Boolean, False, DBCmd)
        ' Order follows the ? marks: the False flag first, then the three types.
        cmdParameterAdd("@transactionType", DbType.String, defineVariable.tranTypeCreditReturn, DBCmd)
        cmdParameterAdd("@transactionType1", DbType.String, defineVariable.tranTypeWeChatRefund, DBCmd)
        cmdParameterAdd("@transactionType2", DbType.String, defineVariable.trantypeAliPayRefund, DBCmd)


        DBCmd.CommandText = SQL.ToString

        Dim CurrentState As ConnectionState = DBCon.State

        Try
            If DBCon.State = ConnectionState.Closed Then
                DBCon.Open()
            End If
            qualifyParameterDBCommand(DBCmd)


            DBReader = DBCmd.ExecuteReader(CommandBehavior.Default)

            While DBReader.Read()
                itemQtyList = New returnData
                itemQtyList.vTip = valDB(DBReader("amountTip"), 0)
                itemQtyList.vTotal = valDB(DBReader("amountTotal"), 0)
                itemQtyList.vCount = CInt(valDB(DBReader("countA"), 0))
            End While

            DBReader.Close()

        Catch ex As Exception

            '-- System exception
            itemQtyList = New returnData
            displayError(ex, errorType.sql, True, "", True)
        Finally
            If CurrentState = ConnectionState.Closed Then DBCon.Close()
        End Try

        Return itemQtyList
    End Function
    ''' <summary>
    ''' Groups every transaction in the window by serverID, leaving out voids, returns and both
    ''' refund kinds, and returns one creditCardTran per server with its total and tip; no row count
    ''' is read here.
    ''' </summary>
    Public Function getAllCreditCardSummaryForAllServer(initStartTime As Date, initStopTime As Date) As List(Of creditCardTran)
        '-- declare db object
        Dim DBCon As Common.DbConnection = DBfactory.CreateConnection()
        DBCon.ConnectionString = trnConString
        Dim DBCmd As Common.DbCommand = DBCon.CreateCommand()

        '-- return value
        Dim DBReader As Common.DbDataReader
        Dim itemList As New List(Of creditCardTran)
        Dim itemQtyList As New creditCardTran()

        '-- prepare cmd object
        DBCmd.Connection = DBCon
        DBCmd.CommandType = CommandType.Text

        Dim SQL As New StringBuilder
        '2019-03-30
        SQL.Append("SELECT serverID,sum([amountTotal]) as amountTotal,sum([amountTip]) as amountTip")
        SQL.Append(" FROM [transactionPos].[dbo].[creditCardTran]")
        ' Four <> tests drop the four reversal types; a row whose transactionType is NULL fails
        ' every <> and is left out as well.
        SQL.Append(" where  transactionTime between ? and  ?  and transactionType <> ? and transactionType <> ? and transactionType <> ? and transactionType <> ?")


        cmdParameterAdd("@transactionTime", DbType.DateTime, initStartTime, DBCmd)
        cmdParameterAdd("@transactionTime1", DbType.DateTime, initStopTime, DBCmd)
        cmdParameterAdd("@transactionType", DbType.String, defineVariable.tranTypeCreditVoid, DBCmd)
        cmdParameterAdd("@transactionType2", DbType.String, defineVariable.tranTypeCreditReturn, DBCmd)
        cmdParameterAdd("@transactionType3", DbType.String, defineVariable.tranTypeWeChatRefund, DBCmd)
        cmdParameterAdd("@transactionType4", DbType.String, defineVariable.trantypeAliPayRefund, DBCmd)

        ' GROUP BY and ORDER BY come after all WHERE placeholders, so they need no parameters and
        ' the binding order is unchanged.
        SQL.Append(" group by serverID")
        ' Casting to int sorts servers numerically, e.g. '2' before '10', where text order would
        ' put '10' first; a serverID that is not numeric makes the query fail, which ends in the
        ' Catch with an empty list.
        SQL.Append(" order by Cast(serverID as int) ASC")

        DBCmd.CommandText = SQL.ToString

        Dim CurrentState As ConnectionState = DBCon.State

        Try
            If DBCon.State = ConnectionState.Closed Then
                DBCon.Open()
            End If
            qualifyParameterDBCommand(DBCmd)

            DBReader = DBCmd.ExecuteReader(CommandBehavior.Default)

            While DBReader.Read()
                ' A new object per row is required because each one is stored in the list; reusing
                ' one object would leave every entry showing the last row.
                itemQtyList = New creditCardTran
                itemQtyList.vAmountTip = valDB(DBReader("amountTip"), 0)
                itemQtyList.vAmountTotal = valDB(DBReader("amountTotal"), 0)
                ' serverID is read back as text, so the cast in ORDER BY affects only the sort,
                ' not the stored value.
                itemQtyList.vServerID = DBReader("serverID").ToString
                itemList.Add(itemQtyList)
            End While

            DBReader.Close()

        Catch ex As Exception

            '-- System exception
            itemList = New List(Of creditCardTran)
            ' The list has just been replaced with an empty one, so servers read before the
            ' failure are not returned.
            displayError(ex, errorType.sql, True, "", True)
        Finally
            If CurrentState = ConnectionState.Closed Then DBCon.Close()
        End Try

        Return itemList
    End Function
    ''' <summary>
    ''' Per-server sales totals as above, but over rows whose batch is still open instead of a time
    ''' window.
    ''' </summary>
    Public Function getAllOpenBatchCreditCardSummaryForAllServer() As List(Of creditCardTran)
        '-- declare db object
        Dim DBCon As Common.DbConnection = DBfactory.CreateConnection()
        DBCon.ConnectionString = trnConString
        Dim DBCmd As Common.DbCommand = DBCon.CreateCommand()

        '-- return value
        Dim DBReader As Common.DbDataReader
        Dim itemList As New List(Of creditCardTran)
        Dim itemQtyList As New creditCardTran()

        '-- prepare cmd object
        DBCmd.Connection = DBCon
        DBCmd.CommandType = CommandType.Text

        Dim SQL As New StringBuilder
        '2019-03-30
        SQL.Append("SELECT serverID,sum([amountTotal]) as amountTotal,sum([amountTip]) as amountTip")
        SQL.Append(" FROM [transactionPos].[dbo].[creditCardTran]")
        ' isBatchClose binds first, then the four excluded types in the order of the parameter
        ' calls below.
        SQL.Append(" where isBatchClose= ? and transactionType <> ? and transactionType <> ? and transactionType <> ? and transactionType <> ? ")

        cmdParameterAdd("@isBatchClose", DbType.Boolean, False, DBCmd)
        cmdParameterAdd("@transactionType", DbType.String, defineVariable.tranTypeCreditVoid, DBCmd)
        cmdParameterAdd("@transactionType1", DbType.String, defineVariable.tranTypeCreditReturn, DBCmd)
        cmdParameterAdd("@transactionType2", DbType.String, defineVariable.tranTypeWeChatRefund, DBCmd)
        cmdParameterAdd("@transactionType3", DbType.String, defineVariable.trantypeAliPayRefund, DBCmd)

        SQL.Append(" group by serverID")
        SQL.Append(" order by Cast(serverID as int) ASC")

        DBCmd.CommandText = SQL.ToString

        Dim CurrentState As ConnectionState = DBCon.State

        Try
            If DBCon.State = ConnectionState.Closed Then
                DBCon.Open()
            End If
            qualifyParameterDBCommand(DBCmd)

            DBReader = DBCmd.ExecuteReader(CommandBehavior.Default)

            While DBReader.Read()
                itemQtyList = New creditCardTran
                itemQtyList.vAmountTip = valDB(DBReader("amountTip"), 0)
                itemQtyList.vAmountTotal = valDB(DBReader("amountTotal"), 0)
                itemQtyList.vServerID = DBReader("serverID").ToString
                itemList.Add(itemQtyList)
            End While

            DBReader.Close()

        Catch ex As Exception

            '-- System exception
            itemList = New List(Of creditCardTran)
            displayError(ex, errorType.sql, True, "", True)
        Finally
            If CurrentState = ConnectionState.Closed Then DBCon.Close()
        End Try

        Return itemList
    End Function
    ''' <summary>
    ''' Blanks account and expDate on rows whose batch is closed and whose time is more than seven
    ''' days before initTime, optionally for one terminal; True means the UPDATE ran, whatever the
    ''' number of rows changed.
    ''' </summary>
    Public Function trashCreditCardTranSensityData(initTime As Date, Optional initTerminalNo As Integer = -1) As Boolean
        Dim DBcon As Common.DbConnection = DBfactory.CreateConnection
        DBcon.ConnectionString = trnConString
        Dim DBcmd As Common.DbCommand = DBcon.CreateCommand
        Dim SQL As New Text.StringBuilder
        Dim status As Boolean = False

        DBcmd.Connection = DBcon
        '-- prepare insert SQL
        DBcmd.CommandType = CommandType.Text

        ' Rows in open batches are not matched, so their card details stay until the batch is
        ' closed and the week has passed.
        SQL.AppendLine("UPDATE [transactionPos].[dbo].[creditCardTran] SET [account] = ? ,[expDate] = ?")      '-- 2019-12-20
        SQL.AppendLine(" WHERE isBatchClose = ? and transactionTime < ?")

        cmdParameterAdd("@account", DbType.String, "", DBcmd)
        cmdParameterAdd("@expDate", DbType.String, "", DBcmd)
        cmdParameterAdd("@isBatchClose", DbType.Boolean, True, DBcmd)
        ' Example: initTime at noon gives a cutoff at noon seven days earlier; a closed row
        ' stamped one minute before the cutoff is blanked, and one stamped exactly at the cutoff
        ' is not, because the test is a strict <.
        cmdParameterAdd("@transactionTime", DbType.DateTime, posCommonApi.DateAdd(posCommonApi.DateInterval.Day, -7, initTime), DBcmd)     '-- 2018-06-06

        ' -1 means all terminals. The terminal test comes after the time placeholder and its
        ' parameter is added last, so both orders stay aligned; the earlier AppendLine calls put
        ' it on a new line, which SQL reads as whitespace.
        If initTerminalNo <> -1 Then
            SQL.Append(" and terminalNo = ? ")
            cmdParameterAdd("@terminalNo", DbType.Int32, initTerminalNo, DBcmd)
        End If


        '-- Open connection and prepare sql statement to execute

        DBcmd.CommandText = SQL.ToString

        Dim CurrentState As ConnectionState = DBcon.State

        Try
            If DBcon.State = ConnectionState.Closed Then
                DBcon.Open()
            End If
            qualifyParameterDBCommand(DBcmd)

            DBcmd.ExecuteNonQuery()
            status = True
        Catch ex As Exception
            status = False
            displayError(ex, errorType.sql, True, "", True)
        Finally
            If CurrentState = ConnectionState.Closed Then DBcon.Close()
        End Try
        Return status


    End Function
    ''' <summary>
    ''' Deletes every closed-batch row stamped strictly before initTime, with no seven-day offset
    ''' applied here. initIsShowMsg feeds both display flags of displayError, so a caller can
    ''' suppress the message; True means the DELETE ran.
    ''' </summary>
    Public Function trashCreditCardTran(initTime As Date, Optional initIsShowMsg As Boolean = True) As Boolean
        Dim DBcon As Common.DbConnection = DBfactory.CreateConnection
        DBcon.ConnectionString = trnConString
        Dim DBcmd As Common.DbCommand = DBcon.CreateCommand
        Dim SQL As New Text.StringBuilder
        Dim status As Boolean = False

        DBcmd.Connection = DBcon
        '-- prepare insert SQL
        DBcmd.CommandType = CommandType.Text
        ' A CommandTimeout of 0 means no time limit, so a long delete is not cut off by the
        ' provider's default timeout.
        DBcmd.CommandTimeout = 0    '-- always
        SQL.AppendLine("DELETE FROM [transactionPos].[dbo].[creditCardTran]")
        SQL.AppendLine(" WHERE isBatchClose = ? and transactionTime < ?")

        cmdParameterAdd("@isBatchClose", DbType.Boolean, True, DBcmd)
        cmdParameterAdd("@transactionTime", DbType.DateTime, initTime, DBcmd)


        '-- Open connection and prepare sql statement to execute

        DBcmd.CommandText = SQL.ToString

        Dim CurrentState As ConnectionState = DBcon.State

        Try
            If DBcon.State = ConnectionState.Closed Then
                DBcon.Open()
            End If
            qualifyParameterDBCommand(DBcmd)

            DBcmd.ExecuteNonQuery()
            status = True
        Catch ex As Exception
            status = False
            displayError(ex, errorType.sql, initIsShowMsg, "", initIsShowMsg)
        Finally
            If CurrentState = ConnectionState.Closed Then DBcon.Close()
        End Try
        Return status


    End Function
    ''' <summary>
    ''' Marks as closed every row in the inclusive window that is not closed already; True means the
    ''' UPDATE ran, not that any row changed.
    ''' </summary>
    Public Function closeBatchAllOpenBatchCreditCardTran(initStartTime As Date, initStopTime As Date) As Boolean
        Dim DBcon As Common.DbConnection = DBfactory.CreateConnection
        DBcon.ConnectionString = trnConString
        Dim DBcmd As Common.DbCommand = DBcon.CreateCommand
        Dim SQL As New Text.StringBuilder
        Dim status As Boolean = False

        DBcmd.Connection = DBcon
        '-- prepare insert SQL
        DBcmd.CommandType = CommandType.Text

        SQL.AppendLine(" UPDATE [transactionPos].[dbo].[creditCardTran]")
        ' The same True value is bound twice, once for SET and once for the <> test, because each
        ' ? needs its own parameter; rows whose isBatchClose is NULL do not satisfy <> and stay as
        ' they are.
        SQL.AppendLine(" SET isBatchClose = ? WHERE isBatchClose <> ? and transactionTime between ? and ? ")

        cmdParameterAdd("@isBatchClose", DbType.Boolean, True, DBcmd)
        cmdParameterAdd("@isBatchClose1", DbType.Boolean, True, DBcmd)
        cmdParameterAdd("@transactionTime", DbType.DateTime, initStartTime, DBcmd)
        cmdParameterAdd("@transactionTime2", DbType.DateTime, initStopTime, DBcmd)

        '-- Open connection and prepare sql statement to execute

        DBcmd.CommandText = SQL.ToString

        Dim CurrentState As ConnectionState = DBcon.State

        Try
            If DBcon.State = ConnectionState.Closed Then
                DBcon.Open()
            End If
            qualifyParameterDBCommand(DBcmd)

            DBcmd.ExecuteNonQuery()
            status = True
        Catch ex As Exception
            status = False
            displayError(ex, errorType.sql, True, "", True)
        Finally
            If CurrentState = ConnectionState.Closed Then DBcon.Close()
        End Try
        Return status


    End Function
    '2021-02-01
    Public Function closeBatchAllOpenBatchCreditCardTran(Optional initTerminalNo As Integer = -1) As Boolean
        ' Overload that closes every open row regardless of time, across all terminals when
        ' initTerminalNo is -1 and only for that terminal otherwise.
        Dim DBcon As Common.DbConnection = DBfactory.CreateConnection
        DBcon.ConnectionString = trnConString
        Dim DBcmd As Common.DbCommand = DBcon.CreateCommand
        Dim SQL As New Text.StringBuilder
        Dim status As Boolean = False

        DBcmd.Connection = DBcon
        '-- prepare insert SQL
        DBcmd.CommandType = CommandType.Text
        ' Allows 90 seconds instead of the provider default before the update is aborted.
        DBcmd.CommandTimeout = 90
        SQL.AppendLine(" UPDATE [transactionPos].[dbo].[creditCardTran]")
        SQL.AppendLine(" SET isBatchClose = ? WHERE isBatchClose <> ?")

        cmdParameterAdd("@isBatchClose", DbType.Boolean, True, DBcmd)
        cmdParameterAdd("@isBatchClose1", DbType.Boolean, True, DBcmd)

        ' The terminal test follows both flag placeholders, so its parameter must be added after
        ' them.
        If initTerminalNo <> -1 Then
            SQL.Append(" and terminalNo = ? ")
            cmdParameterAdd("@terminalNo", DbType.Int32, initTerminalNo, DBcmd)
        End If
        '-- Open connection and prepare sql statement to execute

        DBcmd.CommandText = SQL.ToString

        Dim CurrentState As ConnectionState = DBcon.State

        Try
            If DBcon.State = ConnectionState.Closed Then
                DBcon.Open()
            End If
            qualifyParameterDBCommand(DBcmd)

            DBcmd.ExecuteNonQuery()
            status = True
        Catch ex As Exception
            status = False
            displayError(ex, errorType.sql, True, "", True)
        Finally
            If CurrentState = ConnectionState.Closed Then DBcon.Close()
        End Try
        Return status


    End Function
    '2020-03-13
    Public Function closeBatchSingleCreditCardTran(initID As String) As Boolean
        ' Closes the batch for one transaction chosen by ID, bound as a string; an ID that matches
        ' nothing, or a row already closed, changes no rows and still returns True.
        Dim DBcon As Common.DbConnection = DBfactory.CreateConnection
        DBcon.ConnectionString = trnConString
        Dim DBcmd As Common.DbCommand = DBcon.CreateCommand
        Dim SQL As New Text.StringBuilder
        Dim status As Boolean = False

        DBcmd.Connection = DBcon
        '-- prepare insert SQL
        DBcmd.CommandType = CommandType.Text

        SQL.AppendLine(" UPDATE [transactionPos].[dbo].[creditCardTran]")
        SQL.AppendLine(" SET isBatchClose = ? WHERE isBatchClose <> ? and ID = ?")

        ' Order follows the ? marks: the value to SET, the value for the <> test, then the ID.
        cmdParameterAdd("@isBatchClose", DbType.Boolean, True, DBcmd)
        cmdParameterAdd("@isBatchClose1", DbType.Boolean, True, DBcmd)
        cmdParameterAdd("@ID", DbType.String, initID, DBcmd)
        '-- Open connection and prepare sql statement to execute

        DBcmd.CommandText = SQL.ToString

        Dim CurrentState As ConnectionState = DBcon.State

        Try
            If DBcon.State = ConnectionState.Closed Then
                DBcon.Open()
            End If
            qualifyParameterDBCommand(DBcmd)

            DBcmd.ExecuteNonQuery()
            status = True
        Catch ex As Exception
            status = False
            displayError(ex, errorType.sql, True, "", True)
        Finally
            If CurrentState = ConnectionState.Closed Then DBcon.Close()
        End Try
        Return status


    End Function
    '2020-02-11
    Public Function runSqlScript(initSqlScript As String, Optional initConString As String = "") As Integer
        ' Runs arbitrary SQL text against masterConString, or against initConString when it is not
        ' empty, and returns the count reported by ExecuteNonQuery.
        Dim vSQLConString As String = masterConString
        If initConString <> "" Then
            vSQLConString = initConString
        End If

        Dim DBcon As Common.DbConnection = DBfactory.CreateConnection
        DBcon.ConnectionString = vSQLConString
        Dim DBcmd As Common.DbCommand = DBcon.CreateCommand
        Dim SQL As New Text.StringBuilder

        DBcmd.Connection = DBcon

        '-- prepare insert SQL
        DBcmd.CommandType = CommandType.Text

        ' No parameters are added, so the script must be complete SQL text on its own.
        DBcmd.CommandText = initSqlScript
        '-- Open connection and prepare sql statement to execute
        Dim status As Integer
        Dim CurrentState As ConnectionState = DBcon.State

        Try
            If DBcon.State = ConnectionState.Closed Then
                DBcon.Open()
            End If
            qualifyParameterDBCommand(DBcmd)

            ' ADO.NET reports the rows affected by INSERT, UPDATE and DELETE and -1 for other
            ' statements such as DDL, so a -1 result does not by itself mean the Catch ran.
            status = DBcmd.ExecuteNonQuery()

        Catch ex As Exception
            ' Failures return -1 without calling displayError, so no message appears and only the
            ' return value signals the error.
            status = -1
        Finally
            If CurrentState = ConnectionState.Closed Then DBcon.Close()
        End Try
        Return status


    End Function

End Class

' Reads terminal numbers and closed-out shift records from the transaction database, writes order,
' employee and error log rows to the log database, and purges transaction and log rows older than
' a cutoff. Every method builds its own connection from DBfactory with one of three connection
' strings, fills a text command whose values are supplied through cmdParameterAdd in the order of
' its ? markers, and passes the command through qualifyParameterDBCommand before executing it. The
' connection is closed afterwards only if the method opened it. The read methods return an empty
' list after calling displayError, and the write methods return False instead of throwing.
Imports System.Text

Partial Public Class dbService

    ''' <summary>
    ''' Returns one entry per distinct terminal number that has orders in the window. When
    ''' isInvoiceTime is True the window is tested against invoiceOrderTime, otherwise against
    ''' checkInTime. BETWEEN includes both ends, so a window from 00:00 to 23:59:59 also matches an
    ''' order at exactly 00:00. This query uses rstConString, while the closed-out queries below use
    ''' trnConString.
    ''' </summary>
    Public Function getAllTerminalNo(ByVal initStartTime As Date, ByVal initStopTime As Date, Optional isInvoiceTime As Boolean = False) As List(Of misc)
        Dim dbCon As Data.Common.DbConnection = DBfactory.CreateConnection()
        dbCon.ConnectionString = rstConString

        Dim dbCmd As Data.Common.DbCommand
        Dim oldState As ConnectionState
        Dim dReader As Data.Common.DbDataReader
        dbCmd = dbCon.CreateCommand()
        dbCmd.CommandType = CommandType.Text
        dbCmd.Connection = dbCon

        Dim dimData As New misc
        Dim dimDatas As New List(Of misc)
        ' The two branches differ only in the column being compared. The start and stop values
        ' line up with the two ? markers in the order they are added, so they must stay in that
        ' order.
        If isInvoiceTime Then
            dbCmd.CommandText = "SELECT distinct [terminalNo] FROM [transactionPos].[dbo].[order]  where [invoiceOrderTime] BETWEEN ? AND ?"
            cmdParameterAdd("invoiceOrderTime", DbType.DateTime, initStartTime, dbCmd)
            cmdParameterAdd("invoiceOrderTime1", DbType.DateTime, initStopTime, dbCmd)
        Else
            dbCmd.CommandText = "SELECT distinct [terminalNo] FROM [transactionPos].[dbo].[order]  where [checkInTime] BETWEEN ? AND ?"
            cmdParameterAdd("checkInTime", DbType.DateTime, initStartTime, dbCmd)
            cmdParameterAdd("checkInTime2", DbType.DateTime, initStopTime, dbCmd)

        End If
        ' A freshly created connection starts Closed, so this records that the method itself opens
        ' it and must also close it in Finally.
        oldState = dbCon.State
        Try
            If dbCon.State = ConnectionState.Closed Then dbCon.Open()
            qualifyParameterDBCommand(dbCmd)
            dReader = dbCmd.ExecuteReader(CommandBehavior.Default)
            Do While dReader.Read
                ' A new misc is made for every row; reusing one instance would make every list
                ' entry refer to the same object.
                dimData = New misc
                ' vID holds the terminal number as text, while both language slots of vName
                ' receive the raw column value, so the display text is identical in either
                ' language.
                dimData.vID = dReader("terminalNo").ToString
                dimData.vName(defaultLang) = dReader("terminalNo")
                dimData.vName(Language.name1) = dReader("terminalNo")
                dimDatas.Add(dimData)
            Loop
            dReader.Close()
        Catch ex As Exception
            ' Any rows read before the failure are discarded, so callers see either the complete
            ' result or an empty list, never a partial one.
            dimDatas = New List(Of misc)
            displayError(ex, errorType.sql, True, "", True)
        Finally
            ' Finally also runs after an exception, so the connection this method opened is always
            ' released.
            If oldState = ConnectionState.Closed Then dbCon.Close()
        End Try
        Return dimDatas
    End Function
    ''' <summary>
    ''' Builds display entries for closed-out records whose startTime falls inclusively inside the
    ''' window, sorted by startTime in ascending order. The default initTerminalNo of -1 means every
    ''' terminal. Any other value adds a terminalNo filter, bound as a third positional value after
    ''' the two times.
    ''' </summary>
    Public Function getAllClosedOut(ByVal initStartTime As Date, ByVal initStopTime As Date, Optional initTerminalNo As Integer = -1) As List(Of misc)
        Dim dbCon As Data.Common.DbConnection = DBfactory.CreateConnection()
        dbCon.ConnectionString = trnConString

        Dim dbCmd As Data.Common.DbCommand = dbCon.CreateCommand
        Dim oldState As ConnectionState
        Dim dReader As Data.Common.DbDataReader
        Dim dimData As New misc()
        Dim dimDatas As New List(Of misc)
        dbCmd.Connection = dbCon
        dbCmd.CommandType = CommandType.Text

        ' Because -1 acts as the "all terminals" sentinel, a real terminal numbered -1 could never
        ' be filtered on by itself.
        If initTerminalNo = -1 Then
            dbCmd.CommandText = "SELECT  *  FROM [transactionPos].[dbo].[closedOut] where startTime between ? and ? order By startTime ASC "
            cmdParameterAdd("startTime", DbType.DateTime, initStartTime, dbCmd)
            cmdParameterAdd("startTime1", DbType.DateTime, initStopTime, dbCmd)
        Else
            dbCmd.CommandText = "SELECT  *  FROM [transactionPos].[dbo].[closedOut] where startTime between ? and ? and  terminalNo = ? order By startTime ASC "
            cmdParameterAdd("startTime2", DbType.DateTime, initStartTime, dbCmd)
            cmdParameterAdd("startTime3", DbType.DateTime, initStopTime, dbCmd)
            cmdParameterAdd("terminalNo", DbType.Int32, initTerminalNo, dbCmd)
        End If
        oldState = dbCon.State
        Try
            If dbCon.State = ConnectionState.Closed Then dbCon.Open()
            qualifyParameterDBCommand(dbCmd)
            dReader = dbCmd.ExecuteReader(CommandBehavior.Default)

            Do While dReader.Read
                dimData = New misc
                With dimData
                    .vID = dReader("ID").ToString
                    ' For example, terminal 3 becomes the two-line label "Terminal: 3" followed by
                    ' "<startTime> To <stopTime>". The times use the default ToString format of
                    ' whatever the reader returns. The same text goes into both language slots.
                    .vName(Language.name1) = "Terminal: " & valDB(dReader("terminalNo"), 0) & vbNewLine &
                        dReader("startTime").ToString & " To " & dReader("stopTime").ToString
                    .vName(defaultLang) = "Terminal: " & valDB(dReader("terminalNo"), 0) & vbNewLine &
                        dReader("startTime").ToString & " To " & dReader("stopTime").ToString
                End With
                dimDatas.Add(dimData)
            Loop
            dReader.Close()
        Catch ex As Exception
            ' As in the other readers, a failure part way through returns an empty list rather
            ' than the rows read so far.
            dimDatas = New List(Of misc)
            displayError(ex, errorType.sql, True, "", True)
        Finally
            If oldState = ConnectionState.Closed Then dbCon.Close()
        End Try
        Return dimDatas
    End Function
    ''' <summary>
    ''' Loads complete closedOut objects with the same filtering and ordering rules as
    ''' getAllClosedOut. An empty initConString falls back to trnConString, and any other value
    ''' points the query at a different database.
    ''' </summary>
    Public Function getListAllClosedOut(ByVal initStartTime As Date, ByVal initStopTime As Date, Optional initTerminalNo As Integer = -1, Optional initConString As String = "") As List(Of closedOut)
        Dim tmpTrnConString As String = trnConString
        If initConString <> "" Then tmpTrnConString = initConString

        Dim dbCon As Data.Common.DbConnection = DBfactory.CreateConnection()
        dbCon.ConnectionString = tmpTrnConString

        Dim dbCmd As Data.Common.DbCommand = dbCon.CreateCommand
        Dim oldState As ConnectionState
        Dim dReader As Data.Common.DbDataReader
        Dim dimData As New closedOut()
        Dim dimDatas As New List(Of closedOut)
        dbCmd.Connection = dbCon
        dbCmd.CommandType = CommandType.Text

        If initTerminalNo = -1 Then
            dbCmd.CommandText = "SELECT  *  FROM [transactionPos].[dbo].[closedOut] where startTime between ? and ? order By startTime ASC "
            cmdParameterAdd("startTime", DbType.DateTime, initStartTime, dbCmd)
            cmdParameterAdd("startTime1", DbType.DateTime, initStopTime, dbCmd)
        Else
            dbCmd.CommandText = "SELECT  *  FROM [transactionPos].[dbo].[closedOut] where startTime between ? and ? and  terminalNo = ? order By startTime ASC "
            cmdParameterAdd("startTime2", DbType.DateTime, initStartTime, dbCmd)
            cmdParameterAdd("startTime3", DbType.DateTime, initStopTime, dbCmd)
            cmdParameterAdd("terminalNo", DbType.Int32, initTerminalNo, dbCmd)
        End If
        oldState = dbCon.State
        Try
            If dbCon.State = ConnectionState.Closed Then dbCon.Open()
            qualifyParameterDBCommand(dbCmd)
            dReader = dbCmd.ExecuteReader(CommandBehavior.Default)

            ' Every column is read by name, so a result set that lacks any of these columns raises
            ' an exception on the first row, and the method then returns an empty list.
            Do While dReader.Read
                dimData = New closedOut
                With dimData
                    .vID = dReader("ID").ToString
                    .vTerminalNo = dReader("terminalNo").ToString
                    ' startTime and stopTime are assigned with no guard. A value here that cannot
                    ' be assigned aborts the whole read, unlike cashInTime and cashOutTime below.
                    .vStartTime = dReader("startTime")
                    .vStopTime = dReader("stopTime")
                    .vCloseByID = dReader("closeByID").ToString
                    ' Flag columns become Boolean by comparing the valDB result with zero. For
                    ' example, 1 gives True and 0 gives False.
                    .vIsClosed = (valDB(dReader("isClosed"), 0) <> 0)
                    .vCashInAmount = valDB(dReader("cashInAmount"), 0)
                    .vCashOutAmount = valDB(dReader("cashOutAmount"), 0)
                    .vCashNetAmount = valDB(dReader("cashNetAmount"), 0)
                    .vCashInXml = dReader("cashInXml").ToString
                    .vCashOutXml = dReader("cashOutXml").ToString
                    .vCloseOutReportXml = dReader("closeOutReportXml").ToString
                    .vCashInByWho = dReader("cashInByWho").ToString
                    .vCashOutByWho = dReader("cashOutByWho").ToString
                    .vRemark = dReader("remark").ToString
                    .vCashierID = dReader("cashierID").ToString
                    .vIsCashIn = (valDB(dReader("isCashIn"), 0) <> 0)
                    .vIsCashOut = (valDB(dReader("isCashOut"), 0) <> 0)
                    ' An exception while reading or assigning cashInTime is swallowed, so the row
                    ' still loads and the field keeps whatever value the new closedOut already
                    ' had.
                    Try
                        .vCashInTime = dReader("cashInTime")
                    Catch ex As Exception

                    End Try
                    ' cashOutTime is protected the same way, independently, so a failure on one
                    ' time column does not affect the other.
                    Try
                        .vCashOutTime = dReader("cashOutTime")
                    Catch ex As Exception

                    End Try
                    .vCashierClosingReportXml = dReader("cashierClosingReportXml").ToString
                    .vBankNo = valDB(dReader("bankNo"), 0)
                    .vCashInTotalCash = valDB(dReader("cashInTotalCash"), 0)
                    .vCashInTotalCheck = valDB(dReader("cashInTotalCheck"), 0)
                    .vCashInTotalCreditCard = valDB(dReader("cashInTotalCreditCard"), 0)
                    .vCashOutTotalCash = valDB(dReader("cashOutTotalCash"), 0)
                    .vCashOutTotalCheck = valDB(dReader("cashOutTotalCheck"), 0)
                    .vCashOutTotalCreditCard = valDB(dReader("cashOutTotalCreditCard"), 0)
                    .vCashierLiabilityReportXml = dReader("cashierLiabilityReportXml").ToString
                End With
                ' Each row is appended in reader order, which preserves the ascending startTime
                ' sort from the query.
                dimDatas.Add(dimData)
            Loop
            dReader.Close()
        Catch ex As Exception
            dimDatas = New List(Of closedOut)
            displayError(ex, errorType.sql, True, "", True)
        Finally
            If oldState = ConnectionState.Closed Then dbCon.Close()
        End Try
        Return dimDatas
    End Function
    ''' <summary>
    ''' Inserts one row into the orderLog table through logConString and returns True only when
    ''' exactly one row is affected. The seven values are added in the same order as the seven
    ''' columns and markers.
    ''' </summary>
    Public Function addOrderLogDB(ByVal initOrderLog As posLog) As Boolean
        Dim dbCon As Data.Common.DbConnection = DBfactory.CreateConnection()
        dbCon.ConnectionString = logConString

        Dim dbCmd As Data.Common.DbCommand = dbCon.CreateCommand
        Dim sqlStr As New StringBuilder()
        Dim oldState As ConnectionState
        dbCmd.Connection = dbCon
        dbCmd.CommandType = CommandType.Text

        sqlStr.Append("INSERT INTO [logPos].[dbo].[orderLog]")
        sqlStr.Append(" ([ID],[orderID],[employeeID],[type],[action],[remark],[actionTime])")
        sqlStr.Append(" VALUES (?,?,?,?,?,?,?)")

        dbCmd.CommandText = sqlStr.ToString
        With initOrderLog
            cmdParameterAdd("@ID", DbType.String, .vID, dbCmd)
            cmdParameterAdd("@orderID", DbType.String, .vOrderID, dbCmd)
            cmdParameterAdd("@employeeID", DbType.String, .vEmployeeID, dbCmd)
            cmdParameterAdd("@type", DbType.String, .vType, dbCmd)
            cmdParameterAdd("@action", DbType.String, .vAction, dbCmd)
            cmdParameterAdd("@remark", DbType.String, .vRemark, dbCmd)
            cmdParameterAdd("@actionTime", DbType.DateTime, .vActionTime, dbCmd)
        End With
        oldState = dbCon.State
        Try
            If dbCon.State = ConnectionState.Closed Then dbCon.Open()
            qualifyParameterDBCommand(dbCmd)
            ' Any affected-row count other than 1 is reported as False, even though nothing was
            ' thrown.
            If dbCmd.ExecuteNonQuery = 1 Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            Return False
        Finally
            ' The Return inside Try still passes through this Finally, so the connection is closed
            ' on both the success path and the failure path.
            If oldState = ConnectionState.Closed Then dbCon.Close()
        End Try

    End Function
    ''' <summary>
    ''' Inserts one employeeLog row with ten columns: the seven shared with orderLog plus storeID,
    ''' terminalNo and lastUpdateTime. It returns True only when exactly one row is inserted, and
    ''' returns False without reporting the error on any exception.
    ''' </summary>
    Public Function addEmployeeLogDB(ByVal initEmployeeLog As posLog) As Boolean
        Dim dbCon As Data.Common.DbConnection = DBfactory.CreateConnection()
        dbCon.ConnectionString = logConString

        Dim dbCmd As Data.Common.DbCommand = dbCon.CreateCommand
        Dim sqlStr As New StringBuilder()
        Dim oldState As ConnectionState
        dbCmd.Connection = dbCon
        dbCmd.CommandType = CommandType.Text

        sqlStr.Append("INSERT INTO [logPos].[dbo].[employeeLog]")
        sqlStr.Append(" ([ID],[orderID],[employeeID],[type],[action],[remark],[actionTime]")
        ' AppendLine only inserts line breaks into the SQL text, and they do not change the
        ' statement. The column list still has to match the ten markers and the ten
        ' cmdParameterAdd calls one for one.
        sqlStr.AppendLine(" ,[storeID]")
        sqlStr.AppendLine(" ,[terminalNo]")
        sqlStr.AppendLine(" ,[lastUpdateTime]")
        sqlStr.AppendLine(" )")
        sqlStr.Append(" VALUES (?,?,?,?,?,?,?,?,?,?)")

        dbCmd.CommandText = sqlStr.ToString
        With initEmployeeLog
            cmdParameterAdd("@ID", DbType.String, .vID, dbCmd)
            cmdParameterAdd("@orderID", DbType.String, .vOrderID, dbCmd)
            cmdParameterAdd("@employeeID", DbType.String, .vEmployeeID, dbCmd)
            cmdParameterAdd("@type", DbType.String, .vType, dbCmd)
            cmdParameterAdd("@action", DbType.String, .vAction, dbCmd)
            cmdParameterAdd("@remark", DbType.String, .vRemark, dbCmd)
            cmdParameterAdd("@actionTime", DbType.DateTime, .vActionTime, dbCmd)
            cmdParameterAdd("@storeID", DbType.String, .vStoreID, dbCmd)
            ' terminalNo is bound as Int32, unlike the string-typed identifiers, so vTerminalNo
            ' must hold a value convertible to an integer or the insert fails and returns False.
            cmdParameterAdd("@terminalNo", DbType.Int32, .vTerminalNo, dbCmd)
            cmdParameterAdd("@lastUpdateTime", DbType.DateTime, .vLastUpdateTime, dbCmd)
        End With
        oldState = dbCon.State
        Try
            If dbCon.State = ConnectionState.Closed Then dbCon.Open()
            qualifyParameterDBCommand(dbCmd)
            If dbCmd.ExecuteNonQuery = 1 Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            Return False
        Finally
            If oldState = ConnectionState.Closed Then dbCon.Close()
        End Try

    End Function
    ''' <summary>
    ''' Inserts one errorLog row using the same ten columns and value order as addEmployeeLogDB. It
    ''' returns True only when exactly one row is affected.
    ''' </summary>
    Public Function addErrorLogDB(ByVal initErrorLog As posLog) As Boolean
        Dim dbCon As Data.Common.DbConnection = DBfactory.CreateConnection()
        dbCon.ConnectionString = logConString

        Dim dbCmd As Data.Common.DbCommand = dbCon.CreateCommand
        Dim sqlStr As New StringBuilder()
        Dim oldState As ConnectionState
        dbCmd.Connection = dbCon
        dbCmd.CommandType = CommandType.Text

        sqlStr.Append("INSERT INTO [logPos].[dbo].[errorLog]")
        sqlStr.Append(" ([ID],[orderID],[employeeID],[type],[action],[remark],[actionTime],[storeID],[terminalNo],[lastUpdateTime])")
        sqlStr.Append(" VALUES (?,?,?,?,?,?,?,?,?,?)")

        dbCmd.CommandText = sqlStr.ToString
        With initErrorLog
            cmdParameterAdd("@ID", DbType.String, .vID, dbCmd)
            cmdParameterAdd("@orderID", DbType.String, .vOrderID, dbCmd)
            cmdParameterAdd("@employeeID", DbType.String, .vEmployeeID, dbCmd)
            cmdParameterAdd("@type", DbType.String, .vType, dbCmd)
            cmdParameterAdd("@action", DbType.String, .vAction, dbCmd)
            cmdParameterAdd("@remark", DbType.String, .vRemark, dbCmd)
            cmdParameterAdd("@actionTime", DbType.DateTime, .vActionTime, dbCmd)
            cmdParameterAdd("@storeID", DbType.String, .vStoreID, dbCmd)
            cmdParameterAdd("@terminalNo", DbType.Int32, .vTerminalNo, dbCmd)
            cmdParameterAdd("@lastUpdateTime", DbType.DateTime, .vLastUpdateTime, dbCmd)
        End With
        oldState = dbCon.State
        Try
            If dbCon.State = ConnectionState.Closed Then dbCon.Open()
            qualifyParameterDBCommand(dbCmd)
            If dbCmd.ExecuteNonQuery = 1 Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            ' Unlike the other two log writers, this one passes the exception to displayError
            ' before returning False, with different flag arguments from those used by the read
            ' methods.
            displayError(ex, errorType.sql, False, "", False)
            Return False
        Finally
            If oldState = ConnectionState.Closed Then dbCon.Close()
        End Try

    End Function
    ''' <summary>
    ''' Deletes every transaction, log and message row dated strictly before initBeforeStopTime as a
    ''' single transaction. For a cutoff of 00:00 on some day, a row at 23:59 the previous day is
    ''' removed, while a row at exactly 00:00 is kept. The method returns True only when every
    ''' delete succeeds and the commit completes.
    ''' </summary>
    Public Function clearTransactionDB(ByVal initBeforeStopTime As Date) As Boolean
        Dim dbCon As Data.Common.DbConnection = DBfactory.CreateConnection()
        dbCon.ConnectionString = trnConString

        Dim dbCmd As Data.Common.DbCommand = dbCon.CreateCommand
        Dim trn As Data.Common.DbTransaction
        Dim sqlStr As New StringBuilder()
        Dim oldState As ConnectionState
        dbCmd.Connection = dbCon
        dbCmd.CommandType = CommandType.Text
        ' A CommandTimeout of 0 lets each delete run without a time limit, because purging a long
        ' history can take a long time.
        dbCmd.CommandTimeout = 0
        oldState = dbCon.State
        ' Opening the connection and beginning the transaction happen outside the Try, so a
        ' failure at either step propagates to the caller instead of returning False.
        If dbCon.State = ConnectionState.Closed Then dbCon.Open()
        trn = dbCon.BeginTransaction()
        ' One command is reused for every statement, and it is enlisted in the transaction once
        ' here. Each statement below therefore clears the previous parameters before adding its
        ' own single cutoff value.
        dbCmd.Transaction = trn
        Try

            dbCmd.Parameters.Clear()
            sqlStr = New StringBuilder
            ' Child rows are deleted first, while their parent orders still exist, because each
            ' child delete finds its rows through a subquery on order.checkInTime. If order were
            ' deleted first, those subqueries would match nothing and the child rows would remain.
            sqlStr.Append("DELETE FROM [transactionPos].[dbo].[tableStatus] where orderID in")
            sqlStr.Append(" (SELECT [orderID] FROM [transactionPos].[dbo].[order] Where [checkInTime] <  ? )")
            cmdParameterAdd("@checkInTime", DbType.DateTime, initBeforeStopTime, dbCmd)
            dbCmd.CommandText = sqlStr.ToString
            qualifyParameterDBCommand(dbCmd)
            dbCmd.ExecuteNonQuery()

            dbCmd.Parameters.Clear()
            sqlStr = New StringBuilder
            sqlStr.Append("DELETE FROM [transactionPos].[dbo].[orderLock] ")
            sqlStr.Append(" where orderID in (SELECT [orderID] FROM [transactionPos].[dbo].[order] Where [checkInTime] < ? )")
            cmdParameterAdd("@checkInTime1", DbType.DateTime, initBeforeStopTime, dbCmd)
            dbCmd.CommandText = sqlStr.ToString
            qualifyParameterDBCommand(dbCmd)
            dbCmd.ExecuteNonQuery()

            dbCmd.Parameters.Clear()
            sqlStr = New StringBuilder
            ' orderSubDish must go before orderDish, because its subquery reaches the order
            ' through orderDish. Deleting orderDish first would leave these sub-dish rows
            ' unmatched.
            sqlStr.Append("DELETE FROM [transactionPos].[dbo].[orderSubDish] WHERE orderDishID in ( ")
            sqlStr.Append(" SELECT [orderDishID] FROM [transactionPos].[dbo].[orderDish]")
            sqlStr.Append(" where orderID in (SELECT [orderID] FROM [transactionPos].[dbo].[order] Where [checkInTime]  < ? )")
            sqlStr.Append(" )")
            cmdParameterAdd("@checkInTime2", DbType.DateTime, initBeforeStopTime, dbCmd)
            dbCmd.CommandText = sqlStr.ToString
            qualifyParameterDBCommand(dbCmd)
            dbCmd.ExecuteNonQuery()

            dbCmd.Parameters.Clear()
            sqlStr = New StringBuilder
            sqlStr.Append("DELETE FROM [transactionPos].[dbo].[orderDish] where orderID in ")
            sqlStr.Append(" (SELECT [orderID] FROM [transactionPos].[dbo].[order] Where [checkInTime] < ? )")
            cmdParameterAdd("@checkInTime3", DbType.DateTime, initBeforeStopTime, dbCmd)
            dbCmd.CommandText = sqlStr.ToString
            qualifyParameterDBCommand(dbCmd)
            dbCmd.ExecuteNonQuery()

            dbCmd.Parameters.Clear()
            sqlStr = New StringBuilder
            sqlStr.Append("DELETE FROM [transactionPos].[dbo].[orderCustomerInfo]")
            sqlStr.Append(" where orderID in (SELECT [orderID] FROM [transactionPos].[dbo].[order] Where [checkInTime] < ? )")
            cmdParameterAdd("@checkInTime4", DbType.DateTime, initBeforeStopTime, dbCmd)
            dbCmd.CommandText = sqlStr.ToString
            qualifyParameterDBCommand(dbCmd)
            dbCmd.ExecuteNonQuery()


            dbCmd.Parameters.Clear()
            sqlStr = New StringBuilder
            ' The parent order rows are removed only after all five dependent tables have been
            ' cleared using the same cutoff.
            sqlStr.Append("DELETE FROM [transactionPos].[dbo].[order] Where [checkInTime] < ?")
            cmdParameterAdd("@checkInTime5", DbType.DateTime, initBeforeStopTime, dbCmd)
            dbCmd.CommandText = sqlStr.ToString
            qualifyParameterDBCommand(dbCmd)
            dbCmd.ExecuteNonQuery()

            dbCmd.Parameters.Clear()
            sqlStr = New StringBuilder
            ' The remaining tables are each filtered on their own time column rather than on the
            ' order check-in time.
            sqlStr.Append("DELETE FROM [transactionPos].[dbo].[payOut] WHERE payOutTime < ?")
            cmdParameterAdd("@payOutTime", DbType.DateTime, initBeforeStopTime, dbCmd)
            dbCmd.CommandText = sqlStr.ToString
            qualifyParameterDBCommand(dbCmd)
            dbCmd.ExecuteNonQuery()

            dbCmd.Parameters.Clear()
            sqlStr = New StringBuilder
            sqlStr.Append("DELETE FROM [transactionPos].[dbo].[reservation] WHERE arriveTime < ?")
            cmdParameterAdd("@arriveTime", DbType.DateTime, initBeforeStopTime, dbCmd)
            dbCmd.CommandText = sqlStr.ToString
            qualifyParameterDBCommand(dbCmd)
            dbCmd.ExecuteNonQuery()

            dbCmd.Parameters.Clear()
            sqlStr = New StringBuilder
            sqlStr.Append("DELETE FROM [transactionPos].[dbo].[closedOut] WHERE startTime < ?")
            cmdParameterAdd("@startTime", DbType.DateTime, initBeforeStopTime, dbCmd)
            dbCmd.CommandText = sqlStr.ToString
            qualifyParameterDBCommand(dbCmd)
            dbCmd.ExecuteNonQuery()

            dbCmd.Parameters.Clear()
            sqlStr = New StringBuilder
            sqlStr.Append("DELETE FROM [transactionPos].[dbo].[callerIDLog] WHERE PhoneTime < ?")
            cmdParameterAdd("@PhoneTime", DbType.DateTime, initBeforeStopTime, dbCmd)
            dbCmd.CommandText = sqlStr.ToString
            qualifyParameterDBCommand(dbCmd)
            dbCmd.ExecuteNonQuery()


            dbCmd.Parameters.Clear()
            sqlStr = New StringBuilder
            ' The log tables are named with the logPos database prefix and are deleted inside the
            ' same transaction on the transaction connection, so they roll back together with the
            ' transaction tables.
            sqlStr.Append("DELETE FROM [logPos].[dbo].[errorLog] WHERE actionTime < ?")
            cmdParameterAdd("@actionTime", DbType.DateTime, initBeforeStopTime, dbCmd)
            dbCmd.CommandText = sqlStr.ToString
            qualifyParameterDBCommand(dbCmd)
            dbCmd.ExecuteNonQuery()


            dbCmd.Parameters.Clear()
            sqlStr = New StringBuilder
            sqlStr.Append("DELETE FROM [logPos].[dbo].[employeeLog] WHERE actionTime < ?")
            cmdParameterAdd("@actionTime6", DbType.DateTime, initBeforeStopTime, dbCmd)
            dbCmd.CommandText = sqlStr.ToString
            qualifyParameterDBCommand(dbCmd)
            dbCmd.ExecuteNonQuery()

            dbCmd.Parameters.Clear()
            sqlStr = New StringBuilder
            sqlStr.Append("DELETE FROM [logPos].[dbo].[orderLog] WHERE actionTime < ?")
            cmdParameterAdd("@actionTime7", DbType.DateTime, initBeforeStopTime, dbCmd)
            dbCmd.CommandText = sqlStr.ToString
            qualifyParameterDBCommand(dbCmd)
            dbCmd.ExecuteNonQuery()

            dbCmd.Parameters.Clear()
            sqlStr = New StringBuilder
            sqlStr.Append("DELETE FROM [transactionPos].[dbo].[refund] WHERE refundTime < ?")
            cmdParameterAdd("@refundTime", DbType.DateTime, initBeforeStopTime, dbCmd)
            dbCmd.CommandText = sqlStr.ToString
            qualifyParameterDBCommand(dbCmd)
            dbCmd.ExecuteNonQuery()

            dbCmd.Parameters.Clear()
            sqlStr = New StringBuilder
            ' extraTip and accountReceived have no database prefix, so they resolve in the
            ' database that the connection opens by default.
            sqlStr.Append("DELETE FROM [extraTip] WHERE transactionTime < ?")
            cmdParameterAdd("@transactionTime", DbType.DateTime, initBeforeStopTime, dbCmd)
            dbCmd.CommandText = sqlStr.ToString
            qualifyParameterDBCommand(dbCmd)
            dbCmd.ExecuteNonQuery()

            dbCmd.Parameters.Clear()
            sqlStr = New StringBuilder
            sqlStr.Append("DELETE FROM [accountReceived] WHERE receivedTime < ?")
            cmdParameterAdd("@transactionTime8", DbType.DateTime, initBeforeStopTime, dbCmd)
            dbCmd.CommandText = sqlStr.ToString
            qualifyParameterDBCommand(dbCmd)
            dbCmd.ExecuteNonQuery()

            dbCmd.Parameters.Clear()
            sqlStr = New StringBuilder
            ' clientMessage in the webOrderPos database is purged on its createdTime column as
            ' part of the same transaction.
            sqlStr.Append("DELETE FROM [webOrderPos].[dbo].[clientMessage] WHERE [createdTime] < ?")
            cmdParameterAdd("@createdTime", DbType.DateTime, initBeforeStopTime, dbCmd)
            dbCmd.CommandText = sqlStr.ToString
            qualifyParameterDBCommand(dbCmd)
            dbCmd.ExecuteNonQuery()

            ' Nothing becomes permanent until this commit, after all the deletes have succeeded.
            trn.Commit()
            Return True
        Catch ex As Exception
            ' Any failure undoes every delete already run in this call, so the database is never
            ' left partially purged.
            trn.Rollback()
            displayError(ex, errorType.sql, True, "", True)
            Return False
        Finally
            ' The connection is closed here because this method opened it. This Finally covers
            ' only the failures that occur inside the Try.
            If oldState = ConnectionState.Closed Then dbCon.Close()
        End Try

    End Function

End Class

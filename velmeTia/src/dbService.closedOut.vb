' Reads and writes rows of the closedOut table in the transactionPos database. Each row holds a
' terminal's shift times, cash-in and cash-out amounts, totals by tender, status flags and several
' XML report texts. Every method creates its own connection from DBfactory with trnConString and
' builds SQL with unnamed ? markers. It binds values through cmdParameterAdd in marker order and
' calls qualifyParameterDBCommand after opening, just before executing. The two writers map a
' closedOut object's v-prefixed properties onto 29 columns and return a Boolean, while the three
' readers copy at most one row into a new closedOut. Errors go to displayError and are not
' rethrown, so callers see failure only as False or as a returned object whose vID is "Error".
Imports System.Text
Imports System.Data.Common
Imports Newtonsoft.Json
Imports velmeTia.defineVariable

Partial Public Class dbService

    ''' <summary>
    ''' Overwrites every column except ID in the row whose ID equals initClosedOut.vID, so whatever
    ''' each property currently holds, set or not, replaces the stored value. Returns True only when
    ''' exactly one row changed.
    ''' </summary>
    Public Function updateClosedOut(initClosedOut As closedOut) As Boolean
        Dim sql As New StringBuilder
        ' A new connection is made on each call, so this method shares nothing with the others
        ' except trnConString and DBfactory.
        Dim cnCNVB As DbConnection = DBfactory.CreateConnection
        cnCNVB.ConnectionString = trnConString
        Dim cmdCNVB As DbCommand = cnCNVB.CreateCommand
        cmdCNVB.CommandType = CommandType.Text
        cmdCNVB.Connection = cnCNVB
        ' The SET list names 28 columns, and the WHERE clause adds a 29th marker. The parameters
        ' below must be added in exactly this column order because the markers carry no names.
        sql.AppendLine(" UPDATE [transactionPos].[dbo].[closedOut]")
        sql.AppendLine(" SET [terminalNo] = ?")
        sql.AppendLine(" ,[startTime] = ?")
        sql.AppendLine(" ,[stopTime] = ?")
        sql.AppendLine(" ,[closeByID] = ?")
        sql.AppendLine(" ,[isClosed] = ?")
        sql.AppendLine(" ,[cashInAmount] = ?")
        sql.AppendLine(" ,[cashOutAmount] = ?")
        sql.AppendLine(" ,[cashNetAmount] = ?")
        sql.AppendLine(" ,[cashInXml] = ?")
        sql.AppendLine(" ,[cashOutXml] = ?")
        sql.AppendLine(" ,[closeOutReportXml] = ?")
        sql.AppendLine(" ,[cashInByWho] = ?")
        sql.AppendLine(" ,[cashOutByWho] = ?")
        sql.AppendLine(" ,[remark] = ?")
        sql.AppendLine(" ,[cashierID] = ?")
        sql.AppendLine(" ,[cashInTime] = ?")
        sql.AppendLine(" ,[cashOutTime] = ?")
        sql.AppendLine(" ,[isCashIn] = ?")
        sql.AppendLine(" ,[isCashOut] = ?")
        sql.AppendLine(" ,[cashierClosingReportXml] = ?")
        sql.AppendLine(" ,[bankNo] = ?")
        sql.AppendLine(" ,[cashInTotalCash] = ?")
        sql.AppendLine(" ,[cashInTotalCheck] = ?")
        sql.AppendLine(" ,[cashInTotalCreditCard] = ?")
        sql.AppendLine(" ,[cashOutTotalCash] = ?")
        sql.AppendLine(" ,[cashOutTotalCheck] = ?")
        sql.AppendLine(" ,[cashOutTotalCreditCard] = ?")
        sql.AppendLine(" ,[cashierLiabilityReportXml] = ?")
        sql.AppendLine(" WHERE  ID = ?")
        With initClosedOut
            ' The @ names are labels only; position ties each value to its column. Reordering
            ' these calls without reordering the SQL would write values into the wrong columns.
            cmdParameterAdd("@terminalNo", DbType.Int32, .vTerminalNo, cmdCNVB)
            cmdParameterAdd("@startTime", DbType.DateTime, .vStartTime, cmdCNVB)
            cmdParameterAdd("@stopTime", DbType.DateTime, .vStopTime, cmdCNVB)
            cmdParameterAdd("@closeByID", DbType.String, .vCloseByID, cmdCNVB)
            cmdParameterAdd("@isClosed", DbType.Boolean, .vIsClosed, cmdCNVB)
            cmdParameterAdd("@cashInAmount", DbType.Double, .vCashInAmount, cmdCNVB)
            cmdParameterAdd("@cashOutAmount", DbType.Double, .vCashOutAmount, cmdCNVB)
            cmdParameterAdd("@cashNetAmount", DbType.Double, .vCashNetAmount, cmdCNVB)
            cmdParameterAdd("@cashInXml", DbType.String, .vCashInXml, cmdCNVB)
            cmdParameterAdd("@cashOutXml", DbType.String, .vCashOutXml, cmdCNVB)
            cmdParameterAdd("@closeOutReportXml", DbType.String, .vCloseOutReportXml, cmdCNVB)
            cmdParameterAdd("@cashInByWho", DbType.String, .vCashInByWho, cmdCNVB)
            cmdParameterAdd("@cashOutByWho", DbType.String, .vCashOutByWho, cmdCNVB)
            cmdParameterAdd("@remark", DbType.String, .vRemark, cmdCNVB)
            cmdParameterAdd("@cashierID", DbType.String, .vCashierID, cmdCNVB)
            cmdParameterAdd("@cashInTime", DbType.DateTime, .vCashInTime, cmdCNVB)
            cmdParameterAdd("@cashOutTime", DbType.DateTime, .vCashOutTime, cmdCNVB)
            cmdParameterAdd("@isCashIn", DbType.Boolean, .vIsCashIn, cmdCNVB)
            cmdParameterAdd("@isCashOut", DbType.Boolean, .vIsCashOut, cmdCNVB)
            cmdParameterAdd("@cashierClosingReportXml", DbType.String, .vCashierClosingReportXml, cmdCNVB)
            ' bankNo is bound as a Double like the money totals, not as Int32 like terminalNo, so
            ' any change to its column type has to be matched in all five methods.
            cmdParameterAdd("@bankNo", DbType.Double, .vBankNo, cmdCNVB)
            cmdParameterAdd("@cashInTotalCash", DbType.Double, .vCashInTotalCash, cmdCNVB)
            cmdParameterAdd("@cashInTotalCheck", DbType.Double, .vCashInTotalCheck, cmdCNVB)
            cmdParameterAdd("@cashInTotalCreditCard", DbType.Double, .vCashInTotalCreditCard, cmdCNVB)
            cmdParameterAdd("@cashOutTotalCash", DbType.Double, .vCashOutTotalCash, cmdCNVB)
            cmdParameterAdd("@cashOutTotalCheck", DbType.Double, .vCashOutTotalCheck, cmdCNVB)
            cmdParameterAdd("@cashOutTotalCreditCard", DbType.Double, .vCashOutTotalCreditCard, cmdCNVB)
            cmdParameterAdd("@cashierLiabilityReportXml", DbType.String, .vCashierLiabilityReportXml, cmdCNVB)
            ' ID is added last because its marker sits in the WHERE clause, after all 28 SET
            ' markers.
            cmdParameterAdd("@ID", DbType.String, .vID, cmdCNVB)
        End With
        cmdCNVB.CommandText = sql.ToString
        ' The state is recorded before opening so that Finally closes the connection only if this
        ' method opened it. A connection fresh from CreateConnection starts Closed, so here it is
        ' always closed at the end.
        Dim StateCNVB As ConnectionState = cnCNVB.State
        Try
            If cnCNVB.State = ConnectionState.Closed Then cnCNVB.Open()
            qualifyParameterDBCommand(cmdCNVB)
            ' ExecuteNonQuery returns the number of affected rows. Any count other than 1,
            ' including 0 when no row has this ID, becomes False.
            If cmdCNVB.ExecuteNonQuery = 1 Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            ' The exception is shown through displayError and then swallowed. The caller gets the
            ' same False as for a missing row and cannot tell the two apart.
            displayError(ex, errorType.sql, True, "", True)
            Return False
        Finally
            If StateCNVB = ConnectionState.Closed Then cnCNVB.Close()
        End Try
    End Function
    ''' <summary>
    ''' Inserts one row with all 29 columns, taking the ID from the caller's vID, so vID must be set
    ''' before calling. Returns True when the insert reports one row, and False for any other count
    ''' or when an exception has been passed to displayError.
    ''' </summary>
    Public Function addNewClosedOut(initClosedOut As closedOut) As Boolean
        Dim sql As New StringBuilder
        Dim cnCNVB As DbConnection = DBfactory.CreateConnection
        cnCNVB.ConnectionString = trnConString
        Dim cmdCNVB As DbCommand = cnCNVB.CreateCommand
        cmdCNVB.CommandType = CommandType.Text
        cmdCNVB.Connection = cnCNVB
        ' The column order differs from updateClosedOut: here ID comes first rather than last, and
        ' the parameter calls below follow this order.
        sql.AppendLine(" INSERT INTO [transactionPos].[dbo].[closedOut]")
        sql.AppendLine(" ([ID]")
        sql.AppendLine(" ,[terminalNo]")
        sql.AppendLine(" ,[startTime]")
        sql.AppendLine(" ,[stopTime]")
        sql.AppendLine(" ,[closeByID]")
        sql.AppendLine(" ,[isClosed]")
        sql.AppendLine(" ,[cashInAmount]")
        sql.AppendLine(" ,[cashOutAmount]")
        sql.AppendLine(" ,[cashNetAmount]")
        sql.AppendLine(" ,[cashInXml]")
        sql.AppendLine(" ,[cashOutXml]")
        sql.AppendLine(" ,[closeOutReportXml]")
        sql.AppendLine(" ,[cashInByWho]")
        sql.AppendLine(" ,[cashOutByWho]")
        sql.AppendLine(" ,[remark]")
        sql.AppendLine(" ,[cashierID]")
        sql.AppendLine(" ,[cashInTime]")
        sql.AppendLine(" ,[cashOutTime]")
        sql.AppendLine(" ,[isCashIn]")
        sql.AppendLine(" ,[isCashOut]")
        sql.AppendLine(" ,[cashierClosingReportXml]")
        sql.AppendLine(" ,[bankNo]")
        sql.AppendLine(" ,[cashInTotalCash]")
        sql.AppendLine(" ,[cashInTotalCheck]")
        sql.AppendLine(" ,[cashInTotalCreditCard]")
        sql.AppendLine(" ,[cashOutTotalCash]")
        sql.AppendLine(" ,[cashOutTotalCheck]")
        sql.AppendLine(" ,[cashOutTotalCreditCard]")
        sql.AppendLine(" ,[cashierLiabilityReportXml])")
        ' There are 29 markers, written as 20 then 9, one per listed column. Adding a column means
        ' adding a marker here and a cmdParameterAdd call at the same position.
        sql.AppendLine(" VALUES (?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,? ,?,?,?,?,?,?,?,?,?)")
        With initClosedOut
            ' ID is bound first to match its place at the head of the column list.
            cmdParameterAdd("@ID", DbType.String, .vID, cmdCNVB)
            cmdParameterAdd("@terminalNo", DbType.Int32, .vTerminalNo, cmdCNVB)
            cmdParameterAdd("@startTime", DbType.DateTime, .vStartTime, cmdCNVB)
            cmdParameterAdd("@stopTime", DbType.DateTime, .vStopTime, cmdCNVB)
            cmdParameterAdd("@closeByID", DbType.String, .vCloseByID, cmdCNVB)
            cmdParameterAdd("@isClosed", DbType.Boolean, .vIsClosed, cmdCNVB)
            cmdParameterAdd("@cashInAmount", DbType.Double, .vCashInAmount, cmdCNVB)
            cmdParameterAdd("@cashOutAmount", DbType.Double, .vCashOutAmount, cmdCNVB)
            cmdParameterAdd("@cashNetAmount", DbType.Double, .vCashNetAmount, cmdCNVB)
            cmdParameterAdd("@cashInXml", DbType.String, .vCashInXml, cmdCNVB)
            cmdParameterAdd("@cashOutXml", DbType.String, .vCashOutXml, cmdCNVB)
            cmdParameterAdd("@closeOutReportXml", DbType.String, .vCloseOutReportXml, cmdCNVB)
            cmdParameterAdd("@cashInByWho", DbType.String, .vCashInByWho, cmdCNVB)
            cmdParameterAdd("@cashOutByWho", DbType.String, .vCashOutByWho, cmdCNVB)
            cmdParameterAdd("@remark", DbType.String, .vRemark, cmdCNVB)
            cmdParameterAdd("@cashierID", DbType.String, .vCashierID, cmdCNVB)
            cmdParameterAdd("@cashInTime", DbType.DateTime, .vCashInTime, cmdCNVB)
            cmdParameterAdd("@cashOutTime", DbType.DateTime, .vCashOutTime, cmdCNVB)
            cmdParameterAdd("@isCashIn", DbType.Boolean, .vIsCashIn, cmdCNVB)
            cmdParameterAdd("@isCashOut", DbType.Boolean, .vIsCashOut, cmdCNVB)
            cmdParameterAdd("@cashierClosingReportXml", DbType.String, .vCashierClosingReportXml, cmdCNVB)
            cmdParameterAdd("@bankNo", DbType.Double, .vBankNo, cmdCNVB)
            cmdParameterAdd("@cashInTotalCash", DbType.Double, .vCashInTotalCash, cmdCNVB)
            cmdParameterAdd("@cashInTotalCheck", DbType.Double, .vCashInTotalCheck, cmdCNVB)
            cmdParameterAdd("@cashInTotalCreditCard", DbType.Double, .vCashInTotalCreditCard, cmdCNVB)
            cmdParameterAdd("@cashOutTotalCash", DbType.Double, .vCashOutTotalCash, cmdCNVB)
            cmdParameterAdd("@cashOutTotalCheck", DbType.Double, .vCashOutTotalCheck, cmdCNVB)
            cmdParameterAdd("@cashOutTotalCreditCard", DbType.Double, .vCashOutTotalCreditCard, cmdCNVB)
            cmdParameterAdd("@cashierLiabilityReportXml", DbType.String, .vCashierLiabilityReportXml, cmdCNVB)

        End With
        cmdCNVB.CommandText = sql.ToString
        ' This uses the same open-and-restore pattern as updateClosedOut, so the Finally block
        ' closes the connection this call opened.
        Dim StateCNVB As ConnectionState = cnCNVB.State
        Try
            If cnCNVB.State = ConnectionState.Closed Then cnCNVB.Open()
            qualifyParameterDBCommand(cmdCNVB)
            If cmdCNVB.ExecuteNonQuery = 1 Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            displayError(ex, errorType.sql, True, "", True)
            Return False
        Finally
            If StateCNVB = ConnectionState.Closed Then cnCNVB.Close()
        End Try
    End Function
    ''' <summary>
    ''' Returns the row for initTerminalNo with the latest startTime. When the terminal has no rows,
    ''' the result is a new closedOut with nothing read into it. On any exception, the result is a
    ''' new closedOut whose vID is "Error".
    ''' </summary>
    Public Function getLastClosedOut(initTerminalNo As Integer) As closedOut

        Dim cnCNVB As DbConnection = DBfactory.CreateConnection
        cnCNVB.ConnectionString = trnConString

        Dim cmdCNVB As DbCommand = cnCNVB.CreateCommand
        Dim rdCNVB As DbDataReader
        Dim initClosedOut As New closedOut
        cmdCNVB.Connection = cnCNVB

        cmdCNVB.CommandType = CommandType.Text
        ' TOP 1 with ORDER BY startTime DESC picks the newest start. If two rows share the same
        ' startTime, the database decides which one comes back.
        cmdCNVB.CommandText = "SELECT Top 1 *  FROM [transactionPos].[dbo].[closedOut] " &
                                "where terminalNo = ? " &
                                "order By startTime DESC "

        ' The parameter name plays no part in matching; this single value fills the single ?
        ' marker.
        cmdParameterAdd("terminalNo", DbType.Int32, initTerminalNo, cmdCNVB)
        Dim StateCNVB As ConnectionState = cnCNVB.State
        Try
            If cnCNVB.State = ConnectionState.Closed Then cnCNVB.Open()
            qualifyParameterDBCommand(cmdCNVB)
            rdCNVB = cmdCNVB.ExecuteReader(CommandBehavior.Default)
            ' Because of TOP 1, this loop body runs once or not at all.
            While rdCNVB.Read
                With initClosedOut

                    .vID = rdCNVB("ID").ToString
                    .vTerminalNo = rdCNVB("terminalNo").ToString
                    ' startTime and stopTime are assigned without a guard. Any failure converting
                    ' them ends the read in the outer Catch, unlike cashInTime and cashOutTime
                    ' below.
                    .vStartTime = rdCNVB("startTime")
                    .vStopTime = rdCNVB("stopTime")
                    .vCloseByID = rdCNVB("closeByID").ToString
                    ' valDB is called with 0 as its second argument, and the <> 0 test turns its
                    ' result into a Boolean, so any nonzero stored value reads as True.
                    .vIsClosed = valDB(rdCNVB("isClosed"), 0) <> 0
                    .vCashInAmount = valDB(rdCNVB("cashInAmount"), 0)
                    .vCashOutAmount = valDB(rdCNVB("cashOutAmount"), 0)
                    .vCashNetAmount = valDB(rdCNVB("cashNetAmount"), 0)
                    .vCashInXml = rdCNVB("cashInXml").ToString
                    .vCashOutXml = rdCNVB("cashOutXml").ToString
                    .vCloseOutReportXml = rdCNVB("closeOutReportXml").ToString
                    .vCashInByWho = rdCNVB("cashInByWho").ToString
                    .vCashOutByWho = rdCNVB("cashOutByWho").ToString
                    .vRemark = rdCNVB("remark").ToString
                    .vCashierID = rdCNVB("cashierID").ToString
                    .vIsCashIn = valDB(rdCNVB("isCashIn"), 0) <> 0
                    .vIsCashOut = valDB(rdCNVB("isCashOut"), 0) <> 0

                    ' Each of these two reads has its own empty Catch. A value that cannot be
                    ' assigned leaves the property as the new closedOut had it, and the rest of
                    ' the row is still read.
                    Try
                        .vCashInTime = rdCNVB("cashInTime")
                    Catch ex As Exception

                    End Try
                    Try
                        .vCashOutTime = rdCNVB("cashOutTime")
                    Catch ex As Exception

                    End Try

                    .vCashierClosingReportXml = rdCNVB("cashierClosingReportXml").ToString
                    ' The amounts and bankNo go through valDB with 0 as the second argument, while
                    ' the text columns go through ToString instead.
                    .vBankNo = valDB(rdCNVB("bankNo"), 0)
                    .vCashInTotalCash = valDB(rdCNVB("cashInTotalCash"), 0)
                    .vCashInTotalCheck = valDB(rdCNVB("cashInTotalCheck"), 0)
                    .vCashInTotalCreditCard = valDB(rdCNVB("cashInTotalCreditCard"), 0)
                    .vCashOutTotalCash = valDB(rdCNVB("cashOutTotalCash"), 0)
                    .vCashOutTotalCheck = valDB(rdCNVB("cashOutTotalCheck"), 0)
                    .vCashOutTotalCreditCard = valDB(rdCNVB("cashOutTotalCreditCard"), 0)
                    .vCashierLiabilityReportXml = rdCNVB("cashierLiabilityReportXml").ToString
                End With
            End While
            rdCNVB.Close()
        Catch ex As Exception
            ' The partly filled object is discarded and replaced, so callers never receive a mix
            ' of read and unread fields after an error. vID = "Error" is the only sign of failure.
            initClosedOut = New closedOut
            initClosedOut.vID = "Error"
            displayError(ex, errorType.sql, True, "", True)
        Finally
            If StateCNVB = ConnectionState.Closed Then cnCNVB.Close()
        End Try
        Return initClosedOut
    End Function
    ''' <summary>
    ''' Works like the terminal-only overload but keeps only rows whose startTime lies between
    ''' initStartTime and initStopTime, with both ends included as SQL BETWEEN does. For example, a
    ''' window from 08:00 to 17:00 on one day returns the latest shift on that terminal that started
    ''' inside it. A window given with its ends reversed matches nothing and yields an unread
    ''' closedOut.
    ''' </summary>
    Public Function getLastClosedOut(initStartTime As DateTime, initStopTime As DateTime, initTerminalNo As Integer) As closedOut

        Dim cnCNVB As DbConnection = DBfactory.CreateConnection
        cnCNVB.ConnectionString = trnConString

        Dim cmdCNVB As DbCommand = cnCNVB.CreateCommand
        Dim rdCNVB As DbDataReader
        Dim initClosedOut As New closedOut
        cmdCNVB.Connection = cnCNVB

        cmdCNVB.CommandType = CommandType.Text
        cmdCNVB.CommandText = "SELECT Top 1 *  FROM [transactionPos].[dbo].[closedOut] " &
                                "where startTime between ? and ? and terminalNo = ? " &
                                "order By startTime DESC "

        ' The two times fill the two BETWEEN markers in order, and the names startTime and
        ' startTime1 do not matter. The upper bound is also compared with startTime, so a shift
        ' that started inside the window but stopped after it still qualifies.
        cmdParameterAdd("startTime", DbType.DateTime, initStartTime, cmdCNVB)
        cmdParameterAdd("startTime1", DbType.DateTime, initStopTime, cmdCNVB)

        ' terminalNo fills the third marker, so it must stay after both time parameters.
        cmdParameterAdd("terminalNo", DbType.Int32, initTerminalNo, cmdCNVB)
        Dim StateCNVB As ConnectionState = cnCNVB.State
        Try
            If cnCNVB.State = ConnectionState.Closed Then cnCNVB.Open()
            qualifyParameterDBCommand(cmdCNVB)
            rdCNVB = cmdCNVB.ExecuteReader(CommandBehavior.Default)
            ' The row mapping matches the other two readers line for line, so a column change has
            ' to be made in all three.
            While rdCNVB.Read
                With initClosedOut

                    .vID = rdCNVB("ID").ToString
                    .vTerminalNo = rdCNVB("terminalNo").ToString
                    .vStartTime = rdCNVB("startTime")
                    .vStopTime = rdCNVB("stopTime")
                    .vCloseByID = rdCNVB("closeByID").ToString
                    .vIsClosed = valDB(rdCNVB("isClosed"), 0) <> 0
                    .vCashInAmount = valDB(rdCNVB("cashInAmount"), 0)
                    .vCashOutAmount = valDB(rdCNVB("cashOutAmount"), 0)
                    .vCashNetAmount = valDB(rdCNVB("cashNetAmount"), 0)
                    .vCashInXml = rdCNVB("cashInXml").ToString
                    .vCashOutXml = rdCNVB("cashOutXml").ToString
                    .vCloseOutReportXml = rdCNVB("closeOutReportXml").ToString
                    .vCashInByWho = rdCNVB("cashInByWho").ToString
                    .vCashOutByWho = rdCNVB("cashOutByWho").ToString
                    .vRemark = rdCNVB("remark").ToString
                    .vCashierID = rdCNVB("cashierID").ToString
                    .vIsCashIn = valDB(rdCNVB("isCashIn"), 0) <> 0
                    .vIsCashOut = valDB(rdCNVB("isCashOut"), 0) <> 0

                    ' As in the first overload, a cash-in or cash-out time that cannot be assigned
                    ' is skipped without failing the read.
                    Try
                        .vCashInTime = rdCNVB("cashInTime")
                    Catch ex As Exception

                    End Try
                    Try
                        .vCashOutTime = rdCNVB("cashOutTime")
                    Catch ex As Exception

                    End Try

                    .vCashierClosingReportXml = rdCNVB("cashierClosingReportXml").ToString
                    .vBankNo = valDB(rdCNVB("bankNo"), 0)
                    .vCashInTotalCash = valDB(rdCNVB("cashInTotalCash"), 0)
                    .vCashInTotalCheck = valDB(rdCNVB("cashInTotalCheck"), 0)
                    .vCashInTotalCreditCard = valDB(rdCNVB("cashInTotalCreditCard"), 0)
                    .vCashOutTotalCash = valDB(rdCNVB("cashOutTotalCash"), 0)
                    .vCashOutTotalCheck = valDB(rdCNVB("cashOutTotalCheck"), 0)
                    .vCashOutTotalCreditCard = valDB(rdCNVB("cashOutTotalCreditCard"), 0)
                    .vCashierLiabilityReportXml = rdCNVB("cashierLiabilityReportXml").ToString
                End With
            End While
            rdCNVB.Close()
        Catch ex As Exception
            ' On error the result is replaced by a new closedOut marked with vID "Error", as in
            ' the other readers.
            initClosedOut = New closedOut
            initClosedOut.vID = "Error"
            displayError(ex, errorType.sql, True, "", True)
        Finally
            If StateCNVB = ConnectionState.Closed Then cnCNVB.Close()
        End Try
        Return initClosedOut
    End Function
    ''' <summary>
    ''' Finds a row for initTerminalNo whose isCashIn is true and isCashOut is false, that is, one
    ''' with cash taken in but not yet taken out. There is no ORDER BY, so if several such rows
    ''' exist, the one returned is whatever the database yields first, not necessarily the newest.
    ''' </summary>
    Public Function getLastCashIn(initTerminalNo As Integer) As closedOut

        Dim cnCNVB As DbConnection = DBfactory.CreateConnection
        cnCNVB.ConnectionString = trnConString

        Dim cmdCNVB As DbCommand = cnCNVB.CreateCommand
        Dim rdCNVB As DbDataReader
        Dim initClosedOut As New closedOut
        cmdCNVB.Connection = cnCNVB

        cmdCNVB.CommandType = CommandType.Text
        cmdCNVB.CommandText = "SELECT Top 1 *  FROM [transactionPos].[dbo].[closedOut] " &
                                "where isCashIn = ? and isCashOut = ? and terminalNo = ?"
        ' The flag values are fixed here rather than passed in. They fill the markers in the order
        ' isCashIn, isCashOut, terminalNo.
        cmdParameterAdd("isCashIn", DbType.Boolean, True, cmdCNVB)
        cmdParameterAdd("isCashOut", DbType.Boolean, False, cmdCNVB)
        cmdParameterAdd("terminalNo", DbType.Int32, initTerminalNo, cmdCNVB)

        Dim StateCNVB As ConnectionState = cnCNVB.State
        Try
            If cnCNVB.State = ConnectionState.Closed Then cnCNVB.Open()
            qualifyParameterDBCommand(cmdCNVB)
            rdCNVB = cmdCNVB.ExecuteReader(CommandBehavior.Default)
            ' When no row matches, the loop does not run and an unread new closedOut is returned.
            ' Callers can tell that case from an error only because an error sets vID to "Error".
            While rdCNVB.Read
                With initClosedOut

                    .vID = rdCNVB("ID").ToString
                    .vTerminalNo = rdCNVB("terminalNo").ToString
                    .vStartTime = rdCNVB("startTime")
                    .vStopTime = rdCNVB("stopTime")
                    .vCloseByID = rdCNVB("closeByID").ToString
                    .vIsClosed = valDB(rdCNVB("isClosed"), 0) <> 0
                    .vCashInAmount = valDB(rdCNVB("cashInAmount"), 0)
                    .vCashOutAmount = valDB(rdCNVB("cashOutAmount"), 0)
                    .vCashNetAmount = valDB(rdCNVB("cashNetAmount"), 0)
                    .vCashInXml = rdCNVB("cashInXml").ToString
                    .vCashOutXml = rdCNVB("cashOutXml").ToString
                    .vCloseOutReportXml = rdCNVB("closeOutReportXml").ToString
                    .vCashInByWho = rdCNVB("cashInByWho").ToString
                    .vCashOutByWho = rdCNVB("cashOutByWho").ToString
                    .vRemark = rdCNVB("remark").ToString
                    .vCashierID = rdCNVB("cashierID").ToString
                    .vIsCashIn = valDB(rdCNVB("isCashIn"), 0) <> 0
                    .vIsCashOut = valDB(rdCNVB("isCashOut"), 0) <> 0

                    ' A cash-in or cash-out time that cannot be assigned is skipped here too,
                    ' leaving that property as the new closedOut had it.
                    Try
                        .vCashInTime = rdCNVB("cashInTime")
                    Catch ex As Exception

                    End Try
                    Try
                        .vCashOutTime = rdCNVB("cashOutTime")
                    Catch ex As Exception

                    End Try

                    .vCashierClosingReportXml = rdCNVB("cashierClosingReportXml").ToString
                    .vBankNo = valDB(rdCNVB("bankNo"), 0)
                    .vCashInTotalCash = valDB(rdCNVB("cashInTotalCash"), 0)
                    .vCashInTotalCheck = valDB(rdCNVB("cashInTotalCheck"), 0)
                    .vCashInTotalCreditCard = valDB(rdCNVB("cashInTotalCreditCard"), 0)
                    .vCashOutTotalCash = valDB(rdCNVB("cashOutTotalCash"), 0)
                    .vCashOutTotalCheck = valDB(rdCNVB("cashOutTotalCheck"), 0)
                    .vCashOutTotalCreditCard = valDB(rdCNVB("cashOutTotalCreditCard"), 0)
                    .vCashierLiabilityReportXml = rdCNVB("cashierLiabilityReportXml").ToString
                End With
            End While
            rdCNVB.Close()
        Catch ex As Exception
            ' The partly read object is dropped, and a new one with vID "Error" is returned after
            ' displayError runs.
            initClosedOut = New closedOut
            initClosedOut.vID = "Error"
            displayError(ex, errorType.sql, True, "", True)
        Finally
            ' The connection is closed here only if it was Closed on entry, and for a newly
            ' created connection that is always the case.
            If StateCNVB = ConnectionState.Closed Then cnCNVB.Close()
        End Try
        Return initClosedOut
    End Function


End Class

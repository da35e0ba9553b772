' Reads and writes rows of the reservation table for the dbService class through the
' provider-neutral DbConnection and DbCommand types built by DBfactory. Every method follows the
' same sequence: create a fresh connection on trnConString (getAllReservation can take another
' string), build SQL with unnamed ? placeholders, add parameters with cmdParameterAdd in
' placeholder order, pass the command to qualifyParameterDBCommand, then open, execute and close.
' Exceptions are caught and handed to displayError, so callers get False, zero or an empty list
' rather than an exception. The insert, update and both row readers each list the same twenty
' columns, and all four must stay in step with the reservation fields.
Imports System.Text
Imports velmeTia.defineVariable
Imports System.Data.Common

Partial Public Class dbService

    ''' <summary>
    ''' Returns True when at least one row has the given ID, and False when none does or when the
    ''' query throws, so a database failure looks the same to the caller as a missing ID.
    ''' initIsShowErroMsg is forwarded to displayError in both of its flag positions.
    ''' </summary>
    Public Function isReservationExist(initID As String, Optional initIsShowErroMsg As Boolean = True) As Boolean
        Dim vR As Boolean
        Dim vConn As DbConnection = DBfactory.CreateConnection
        vConn.ConnectionString = trnConString
        Dim vComm As DbCommand = vConn.CreateCommand
        Dim vDbDataReader As DbDataReader
        Dim vSQL As New StringBuilder
        Dim vRst As New reservation
        vComm.Connection = vConn
        vComm.CommandType = CommandType.Text
        vSQL.Append("SELECT ID  FROM [reservation] where [ID] = ?")

        vComm.CommandText = vSQL.ToString
        cmdParameterAdd("@ID", DbType.String, initID, vComm)

        ' The state is captured before Open. A connection just created by DBfactory is Closed at
        ' this point, so the Finally block closes it on every path, including after an exception.
        Dim vConnState As ConnectionState = vConn.State
        Try
            If vConn.State = ConnectionState.Closed Then
                vConn.Open()
            End If
            qualifyParameterDBCommand(vComm)
            vDbDataReader = vComm.ExecuteReader(CommandBehavior.Default)
            ' Any single row is enough to set the flag; the loop only drains the reader before it
            ' is closed.
            While vDbDataReader.Read
                vR = True
            End While
            vDbDataReader.Close()


        Catch ex As Exception
            vR = False
            displayError(ex, errorType.sql, initIsShowErroMsg, "", initIsShowErroMsg)
        Finally
            If vConnState = ConnectionState.Closed Then
                vConn.Close()
            End If
        End Try
        Return vR
    End Function
    ''' <summary>
    ''' Inserts one row with all twenty columns taken from the reservation object, including the
    ''' caller-supplied ID and seq (getReservationSeq can supply the next seq for a period). Returns
    ''' True only when exactly one row is reported inserted; any exception from the insert is caught
    ''' and gives False.
    ''' </summary>
    Public Function addNewReservation(initReservation As reservation, Optional initIsShowErroMsg As Boolean = True) As Boolean
        Dim vR As Boolean
        Dim vSQL As New StringBuilder
        Dim vConn As DbConnection = DBfactory.CreateConnection
        vConn.ConnectionString = trnConString

        Dim vComm As DbCommand = vConn.CreateCommand
        vComm.CommandType = CommandType.Text
        vComm.Connection = vConn
        vSQL.AppendLine(" INSERT INTO [reservation]")
        vSQL.AppendLine(" ([ID]")
        vSQL.AppendLine(" ,[firstName]")
        vSQL.AppendLine(" ,[lastName]")
        vSQL.AppendLine(" ,[type]")
        vSQL.AppendLine(" ,[tableID]")
        vSQL.AppendLine(" ,[phoneNo]")
        vSQL.AppendLine(" ,[remark]")
        vSQL.AppendLine(" ,[createdBy]")
        vSQL.AppendLine(" ,[status]")
        vSQL.AppendLine(" ,[seq]")
        vSQL.AppendLine(" ,[guestNo]")
        vSQL.AppendLine(" ,[checkInTime]")
        vSQL.AppendLine(" ,[AssignTime]")
        vSQL.AppendLine(" ,[arriveTime]")
        vSQL.AppendLine(" ,[webOrderStatus]")
        vSQL.AppendLine(" ,[reservationFee]")
        vSQL.AppendLine(" ,[paymentType]")
        vSQL.AppendLine(" ,[xmlSetting]")
        vSQL.AppendLine(" ,[tranID]")
        vSQL.AppendLine(" ,[transactionTime])")
        ' Twenty placeholders, one per column listed above. The parameters below are added in the
        ' same column order because the ? markers carry no names.
        vSQL.AppendLine(" VALUES (?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?)")
        With initReservation
            cmdParameterAdd("@ID", DbType.String, .vID, vComm)
            cmdParameterAdd("@firstName", DbType.String, .vFirstName, vComm)
            cmdParameterAdd("@lastName", DbType.String, .vLastName, vComm)
            cmdParameterAdd("@type", DbType.String, .vType, vComm)
            cmdParameterAdd("@tableID", DbType.String, .vTableID, vComm)
            cmdParameterAdd("@phoneNo", DbType.String, .vPhoneNo, vComm)
            cmdParameterAdd("@remark", DbType.String, .vRemark, vComm)
            cmdParameterAdd("@createdBy", DbType.String, .vCreatedBy, vComm)
            cmdParameterAdd("@status", DbType.String, .vStatus, vComm)
            ' seq and webOrderStatus are bound as Int32, guestNo and reservationFee as Double, and
            ' the times as DateTime, so the object's values must convert to those types.
            cmdParameterAdd("@seq", DbType.Int32, .vSeq, vComm)
            cmdParameterAdd("@guestNo", DbType.Double, .vGuestNo, vComm)
            cmdParameterAdd("@checkInTime", DbType.DateTime, .vCheckInTime, vComm)
            cmdParameterAdd("@AssignTime", DbType.DateTime, .vAssignTime, vComm)
            cmdParameterAdd("@arriveTime", DbType.DateTime, .vArriveTime, vComm)
            cmdParameterAdd("@webOrderStatus", DbType.Int32, .vWebOrderStatus, vComm)
            cmdParameterAdd("@reservationFee", DbType.Double, .vReservationFee, vComm)
            cmdParameterAdd("@paymentType", DbType.String, .vPaymentType, vComm)
            cmdParameterAdd("@xmlSetting", DbType.String, .vXmlSetting, vComm)
            cmdParameterAdd("@tranID", DbType.String, .vTranID, vComm)
            cmdParameterAdd("@transactionTime", DbType.DateTime, .vTransactionTime, vComm)

        End With

        vComm.CommandText = vSQL.ToString
        Dim vConnState As ConnectionState = vConn.State
        Try
            If vConn.State = ConnectionState.Closed Then
                vConn.Open()
            End If
            qualifyParameterDBCommand(vComm)
            ' ExecuteNonQuery returns the number of affected rows, and only a count of exactly 1
            ' counts as success.
            Dim vInt As Integer = vComm.ExecuteNonQuery
            If vInt = 1 Then
                vR = True
            Else
                vR = False
            End If

        Catch ex As Exception
            vR = False
            displayError(ex, errorType.sql, initIsShowErroMsg, "", initIsShowErroMsg)
        Finally
            If vConnState = ConnectionState.Closed Then
                vConn.Close()
            End If
        End Try
        Return vR

    End Function
    ''' <summary>
    ''' Overwrites every column except ID on the row whose ID equals the object's vID, so any field
    ''' the caller left at its default is written as that default. Returns True only when exactly
    ''' one row changes; an ID that matches nothing gives 0 rows and False.
    ''' </summary>
    Public Function updateReservation(initReservation As reservation, Optional initIsShowErroMsg As Boolean = True) As Boolean
        Dim vR As Boolean
        Dim vSQL As New StringBuilder
        Dim vConn As DbConnection = DBfactory.CreateConnection
        vConn.ConnectionString = trnConString

        Dim vComm As DbCommand = vConn.CreateCommand
        vComm.CommandType = CommandType.Text

        vComm.Connection = vConn
        vSQL.Append("UPDATE [reservation]")
        vSQL.Append("SET [firstName] = ? ,[lastName] =?")
        vSQL.Append(",[type] =?,[tableID] =? ,[phoneNo] = ?")
        vSQL.Append(",[remark] = ? ,[createdBy] = ?  ,[status] = ?")
        vSQL.Append(",[seq] = ? ,[guestNo] =? ,[checkInTime] = ?")
        vSQL.Append(",[AssignTime] =?  ,[arriveTime] = ?")
        vSQL.AppendLine(" ,[webOrderStatus] = ?")
        vSQL.AppendLine(" ,[reservationFee] = ?")
        vSQL.AppendLine(" ,[paymentType] = ?")
        vSQL.AppendLine(" ,[xmlSetting] = ?")
        vSQL.AppendLine(" ,[tranID] = ?")
        vSQL.AppendLine(" ,[transactionTime] = ?")

        vSQL.Append(" WHERE [ID] =?")
        With initReservation

            cmdParameterAdd("@firstName", DbType.String, .vFirstName, vComm)
            cmdParameterAdd("@lastName", DbType.String, .vLastName, vComm)
            cmdParameterAdd("@type", DbType.String, .vType, vComm)
            cmdParameterAdd("@tableID", DbType.String, .vTableID, vComm)
            cmdParameterAdd("@phoneNo", DbType.String, .vPhoneNo, vComm)
            cmdParameterAdd("@remark", DbType.String, .vRemark, vComm)
            cmdParameterAdd("@createBy", DbType.String, .vCreatedBy, vComm)
            cmdParameterAdd("@status", DbType.String, .vStatus, vComm)
            cmdParameterAdd("@seq", DbType.Int32, .vSeq, vComm)
            cmdParameterAdd("@guestNo", DbType.Double, .vGuestNo, vComm)
            cmdParameterAdd("@checkInTime", DbType.DateTime, .vCheckInTime, vComm)
            cmdParameterAdd("@assignTime", DbType.DateTime, .vAssignTime, vComm)
            cmdParameterAdd("@arriveTime", DbType.DateTime, .vArriveTime, vComm)
            cmdParameterAdd("@webOrderStatus", DbType.Int32, .vWebOrderStatus, vComm)
            cmdParameterAdd("@reservationFee", DbType.Double, .vReservationFee, vComm)
            cmdParameterAdd("@paymentType", DbType.String, .vPaymentType, vComm)
            cmdParameterAdd("@xmlSetting", DbType.String, .vXmlSetting, vComm)
            cmdParameterAdd("@tranID", DbType.String, .vTranID, vComm)
            cmdParameterAdd("@transactionTime", DbType.DateTime, .vTransactionTime, vComm)
            ' ID is added last because its placeholder sits in the WHERE clause, after the
            ' nineteen SET placeholders.
            cmdParameterAdd("@ID", DbType.String, .vID, vComm)

        End With

        vComm.CommandText = vSQL.ToString
        Dim vConnState As ConnectionState = vConn.State
        Try
            If vConn.State = ConnectionState.Closed Then
                vConn.Open()
            End If
            qualifyParameterDBCommand(vComm)
            Dim vInt As Integer = vComm.ExecuteNonQuery
            If vInt = 1 Then
                vR = True
            Else
                vR = False
            End If

        Catch ex As Exception
            vR = False
            displayError(ex, errorType.sql, initIsShowErroMsg, "", initIsShowErroMsg)
        Finally
            If vConnState = ConnectionState.Closed Then
                vConn.Close()
            End If
        End Try
        Return vR

    End Function
    ''' <summary>
    ''' Lists reservations whose arriveTime lies in the inclusive range, oldest first. An empty
    ''' initStatus or a value of -1 for initNTopSelect or initWebOrderStatus leaves out that filter
    ''' or limit. A non-empty initConString replaces trnConString for this call only.
    ''' </summary>
    Public Function getAllReservation(initStartTime As Date, initStopTime As Date, Optional initStatus As String = "", Optional initConString As String = "", Optional initNTopSelect As Integer = -1, Optional initWebOrderStatus As Integer = -1) As List(Of reservation)
        Dim vConStr As String = trnConString
        If initConString <> "" Then
            vConStr = initConString
        End If
        Dim vConn As DbConnection = DBfactory.CreateConnection
        vConn.ConnectionString = vConStr
        Dim vComm As DbCommand = vConn.CreateCommand
        Dim vDbDataReader As DbDataReader
        Dim vSQL As New StringBuilder
        Dim vRst As New reservation
        Dim vRstList As New List(Of reservation)
        vComm.Connection = vConn
        vComm.CommandType = CommandType.Text
        vSQL.Append("SELECT ")
        If initNTopSelect <> -1 Then
            ' The row limit is concatenated into the SQL text rather than bound as a parameter;
            ' for example initNTopSelect = 20 produces "SELECT  Top 20 *  FROM ...".
            vSQL.Append(" Top " & initNTopSelect)
        End If
        vSQL.Append(" *  FROM [reservation] where [arriveTime] between ? and ? ")
        ' The status condition comes before the webOrderStatus condition, and the parameters are
        ' added in that same order: start time, stop time, status, then web order status.
        If initStatus <> "" Then

            vSQL.Append(" and status = ?")
        End If

        cmdParameterAdd("@arriveTime", DbType.DateTime, initStartTime, vComm)
        cmdParameterAdd("@arriveTime1", DbType.DateTime, initStopTime, vComm)
        If initStatus <> "" Then
            cmdParameterAdd("@initStatus", DbType.String, initStatus, vComm)
        End If

        If initWebOrderStatus <> -1 Then
            vSQL.Append(" and webOrderStatus = ?")
            cmdParameterAdd("@initWebOrderStatus", DbType.Int32, initWebOrderStatus, vComm)
        End If

        vSQL.Append(" order by arriveTime ASC")
        vComm.CommandText = vSQL.ToString
        Dim vConnState As ConnectionState = vConn.State
        Try
            If vConn.State = ConnectionState.Closed Then
                vConn.Open()
            End If
            qualifyParameterDBCommand(vComm)
            vDbDataReader = vComm.ExecuteReader(CommandBehavior.Default)
            While vDbDataReader.Read
                ' A new object is created for each row; reusing one instance would leave every
                ' list entry pointing at the last row read.
                vRst = New reservation
                With vRst
                    .vID = vDbDataReader("ID").ToString
                    ' The time, guestNo and seq columns are assigned directly, so they must hold
                    ' values. A NULL in any of them ends the whole read through the outer Catch,
                    ' whereas ToString on the text columns turns DBNull into an empty string.
                    .vAssignTime = vDbDataReader("assignTime")
                    .vCheckInTime = vDbDataReader("checkInTime")
                    .vCreatedBy = vDbDataReader("createdBy").ToString
                    .vFirstName = vDbDataReader("firstName").ToString
                    .vLastName = vDbDataReader("lastName").ToString
                    .vGuestNo = vDbDataReader("guestNo")
                    .vPhoneNo = vDbDataReader("phoneNo").ToString
                    .vRemark = vDbDataReader("remark").ToString
                    .vSeq = vDbDataReader("seq")
                    .vStatus = vDbDataReader("status").ToString
                    .vTableID = vDbDataReader("tableID").ToString
                    .vType = vDbDataReader("type").ToString
                    .vArriveTime = vDbDataReader("arriveTime")
                    .vWebOrderStatus = valDB(vDbDataReader("webOrderStatus"), 0)
                    .vReservationFee = valDB(vDbDataReader("reservationFee"), 0)
                    .vPaymentType = vDbDataReader("paymentType").ToString
                    .vXmlSetting = vDbDataReader("xmlSetting").ToString
                    .vTranID = vDbDataReader("tranID").ToString
                    ' transactionTime is read inside its own Try, so a value that cannot be
                    ' assigned leaves the field at its default and the row is still added to the
                    ' list.
                    Try
                        .vTransactionTime = vDbDataReader("transactionTime")
                    Catch ex As Exception

                    End Try

                End With
                vRstList.Add(vRst)
            End While
            vDbDataReader.Close()


        Catch ex As Exception
            ' On any failure the partly filled list is replaced by an empty one, so the caller
            ' never gets a truncated result. This reader always asks displayError to show the
            ' error, because it has no flag parameter.
            vRstList = New List(Of reservation)
            displayError(ex, errorType.sql, True, "", True)
        Finally
            If vConnState = ConnectionState.Closed Then
                vConn.Close()
            End If
        End Try
        Return vRstList
    End Function

    ''' <summary>
    ''' Counts the rows getAllReservation would return for the same range, status and web order
    ''' status, ignoring any row limit. Returns 0 when the query fails, because vR is set only
    ''' inside the read loop.
    ''' </summary>
    Public Function getTotalReservation(initStartTime As Date, initStopTime As Date, Optional initStatus As String = "", Optional initWebOrderStatus As Integer = -1) As Integer
        Dim vR As Integer
        Dim vConn As DbConnection = DBfactory.CreateConnection
        vConn.ConnectionString = trnConString
        Dim vComm As DbCommand = vConn.CreateCommand
        Dim vDbDataReader As DbDataReader
        Dim vSQL As New StringBuilder
        Dim vRst As New reservation
        Dim vRstList As New ArrayList
        vComm.Connection = vConn
        vComm.CommandType = CommandType.Text
        ' This statement, like the delete, sequence and check-in statements, names the table with
        ' its database and schema, so it addresses transactionPos whatever default catalog
        ' trnConString selects. The other statements use the bare table name.
        vSQL.Append("SELECT count(*) as CountA  FROM [transactionPos].[dbo].[reservation] where [arriveTime] between ? and ? ")
        If initStatus <> "" Then

            vSQL.Append(" and status = ?")
        End If

        cmdParameterAdd("@arriveTime", DbType.DateTime, initStartTime, vComm)
        cmdParameterAdd("@arriveTime1", DbType.DateTime, initStopTime, vComm)
        If initStatus <> "" Then
            cmdParameterAdd("@initStatus", DbType.String, initStatus, vComm)
        End If

        If initWebOrderStatus <> -1 Then
            vSQL.Append(" and webOrderStatus = ?")
            cmdParameterAdd("@initWebOrderStatus", DbType.Int32, initWebOrderStatus, vComm)
        End If

        vComm.CommandText = vSQL.ToString
        Dim vConnState As ConnectionState = vConn.State
        Try
            If vConn.State = ConnectionState.Closed Then
                vConn.Open()
            End If
            qualifyParameterDBCommand(vComm)
            vDbDataReader = vComm.ExecuteReader(CommandBehavior.Default)
            While vDbDataReader.Read
                ' COUNT always returns exactly one row, so this loop runs once.
                vR = valDB(vDbDataReader("countA"), 0)

            End While
            vDbDataReader.Close()


        Catch ex As Exception

            displayError(ex, errorType.sql, True, "", True)
        Finally
            If vConnState = ConnectionState.Closed Then
                vConn.Close()
            End If
        End Try
        Return vR
    End Function
    ''' <summary>
    ''' Finds up to 100 reservations arriving at or after initStartTime whose first name, last name,
    ''' phone number and remark each contain the matching text from the search object, newest first.
    ''' On failure it returns an empty list, as getAllReservation does.
    ''' </summary>
    Public Function getSearchReservation(initStartTime As Date, initReservation As reservation) As List(Of reservation)

        Dim vConn As DbConnection = DBfactory.CreateConnection
        vConn.ConnectionString = trnConString
        Dim vComm As DbCommand = vConn.CreateCommand
        Dim vDbDataReader As DbDataReader
        Dim vSQL As New StringBuilder
        Dim vRst As New reservation
        Dim vRstList As New List(Of reservation)
        vComm.Connection = vConn
        vComm.CommandType = CommandType.Text
        vSQL.Append("SELECT Top 100 *  FROM [reservation] where [arriveTime] >= ? and ")
        vSQL.Append(" [firstName] like ? and [lastName] like ?  and [phoneNo] like ? and [remark] like ? order by arriveTime DESC")
        vComm.CommandText = vSQL.ToString
        With initReservation

            cmdParameterAdd("@arriveTime", DbType.DateTime, initStartTime, vComm)
            ' Each value is wrapped in % for a substring match; for example vFirstName "an"
            ' becomes "%an%". An empty field becomes "%%", which matches any non-NULL value but
            ' not NULL, so a row with NULL in any of the four columns never appears.
            cmdParameterAdd("@firstName", DbType.String, "%" & .vFirstName & "%", vComm)
            cmdParameterAdd("@lastName", DbType.String, "%" & .vLastName & "%", vComm)
            cmdParameterAdd("@phoneNo", DbType.String, "%" & .vPhoneNo & "%", vComm)
            cmdParameterAdd("@remark", DbType.String, "%" & .vRemark & "%", vComm)

        End With


        Dim vConnState As ConnectionState = vConn.State
        Try
            If vConn.State = ConnectionState.Closed Then
                vConn.Open()
            End If
            qualifyParameterDBCommand(vComm)
            vDbDataReader = vComm.ExecuteReader(CommandBehavior.Default)
            While vDbDataReader.Read
                vRst = New reservation
                With vRst
                    .vID = vDbDataReader("ID").ToString
                    .vAssignTime = vDbDataReader("assignTime")
                    .vCheckInTime = vDbDataReader("checkInTime")
                    .vCreatedBy = vDbDataReader("createdBy").ToString
                    .vFirstName = vDbDataReader("firstName").ToString
                    .vLastName = vDbDataReader("lastName").ToString
                    .vGuestNo = vDbDataReader("guestNo")
                    .vPhoneNo = vDbDataReader("phoneNo").ToString
                    .vRemark = vDbDataReader("remark").ToString
                    .vSeq = vDbDataReader("seq")
                    .vStatus = vDbDataReader("status").ToString
                    .vTableID = vDbDataReader("tableID").ToString
                    .vType = vDbDataReader("type").ToString
                    .vArriveTime = vDbDataReader("arriveTime")
                    .vWebOrderStatus = valDB(vDbDataReader("webOrderStatus"), 0)
                    .vReservationFee = valDB(vDbDataReader("reservationFee"), 0)
                    .vPaymentType = vDbDataReader("paymentType").ToString
                    .vXmlSetting = vDbDataReader("xmlSetting").ToString
                    .vTranID = vDbDataReader("tranID").ToString
                    Try
                        .vTransactionTime = vDbDataReader("transactionTime")
                    Catch ex As Exception

                    End Try

                End With
                vRstList.Add(vRst)
            End While
            vDbDataReader.Close()


        Catch ex As Exception
            vRstList = New List(Of reservation)
            displayError(ex, errorType.sql, True, "", True)
        Finally
            If vConnState = ConnectionState.Closed Then
                vConn.Close()
            End If
        End Try
        Return vRstList

    End Function
    ''' <summary>
    ''' Deletes by ID and returns True when at least one row was removed, and False when none
    ''' matched or the statement failed. Unlike the insert and the update, more than one affected
    ''' row still counts as success.
    ''' </summary>
    Public Function deleteReserveration(initID As String) As Boolean
        Dim vR As Boolean
        Dim vSQL As New StringBuilder
        Dim vConn As DbConnection = DBfactory.CreateConnection
        vConn.ConnectionString = trnConString
        Dim vComm As DbCommand = vConn.CreateCommand
        vComm.CommandType = CommandType.Text
        vComm.Connection = vConn
        vSQL.Append("DELETE FROM [transactionPos].[dbo].[reservation] WHERE ID = ?")

        cmdParameterAdd("@ID", DbType.String, initID, vComm)

        vComm.CommandText = vSQL.ToString
        Dim vConnState As ConnectionState = vConn.State
        Try
            If vConn.State = ConnectionState.Closed Then
                vConn.Open()
            End If
            qualifyParameterDBCommand(vComm)
            Dim vInt As Integer = vComm.ExecuteNonQuery
            If vInt > 0 Then
                vR = True
            Else
                vR = False
            End If

        Catch ex As Exception
            vR = False
            displayError(ex, errorType.sql, True, "", True)
        Finally
            If vConnState = ConnectionState.Closed Then
                vConn.Close()
            End If
        End Try
        Return vR
    End Function

    ''' <summary>
    ''' Returns one more than the largest seq among reservations arriving in the inclusive range,
    ''' which gives the next sequence number for that period. Example: existing seqs 3, 7 and 5 give
    ''' 8; a range with no reservations gives 1.
    ''' </summary>
    Public Function getReservationSeq(initStartTime As Date, initStopTime As Date) As Integer
        Dim vR As Integer
        Dim vConn As DbConnection = DBfactory.CreateConnection
        vConn.ConnectionString = trnConString
        Dim vComm As DbCommand = vConn.CreateCommand
        Dim vDbDataReader As DbDataReader
        Dim vSQL As New StringBuilder
        Dim vRst As New reservation
        vComm.Connection = vConn
        vComm.CommandType = CommandType.Text
        vSQL.Append("SELECT max(seq) as seq FROM [transactionPos].[dbo].[reservation] where [arriveTime] between ? and ? ")


        cmdParameterAdd("@arriveTime", DbType.DateTime, initStartTime, vComm)
        cmdParameterAdd("@arriveTime1", DbType.DateTime, initStopTime, vComm)


        vComm.CommandText = vSQL.ToString
        Dim vConnState As ConnectionState = vConn.State
        Try
            If vConn.State = ConnectionState.Closed Then
                vConn.Open()
            End If
            qualifyParameterDBCommand(vComm)
            vDbDataReader = vComm.ExecuteReader(CommandBehavior.Default)
            While vDbDataReader.Read
                ' MAX over no matching rows still returns one row, holding NULL, and that NULL
                ' becomes 0 here.
                If Convert.IsDBNull(vDbDataReader("seq")) Then
                    vR = 0
                Else
                    vR = vDbDataReader("seq")
                End If

            End While
            vDbDataReader.Close()


        Catch ex As Exception
            vRst = New reservation
            displayError(ex, errorType.sql, True, "", True)
        Finally
            If vConnState = ConnectionState.Closed Then
                vConn.Close()
            End If
        End Try
        ' The increment runs after the Try, so a failed query also yields 1.
        vR = vR + 1
        Return vR
    End Function
    ''' <summary>
    ''' Moves every reservation in the inclusive arriveTime range from status "Waiting" to "CheckIn"
    ''' in one statement, leaving rows in any other status alone. Returns True when at least one row
    ''' changed, so False means either nothing in the range was waiting or the update failed.
    ''' </summary>
    Public Function checkInAllReservation(initStartTime As Date, initStopTime As Date) As Boolean
        Dim vR As Boolean
        Dim vSQL As New StringBuilder
        Dim vConn As DbConnection = DBfactory.CreateConnection
        vConn.ConnectionString = trnConString
        Dim vComm As DbCommand = vConn.CreateCommand
        vComm.CommandType = CommandType.Text
        vComm.Connection = vConn
        vSQL.Append("UPDATE [transactionPos].[dbo].[reservation]")
        vSQL.Append("SET [status] = ?")
        vSQL.Append(" WHERE [arriveTime] between ? and ? and status = ?")


        ' The four parameters follow placeholder order: the new status in SET, the two range
        ' bounds, then the status being matched.
        cmdParameterAdd("@status", DbType.String, "CheckIn", vComm)
        cmdParameterAdd("@arriveTime", DbType.DateTime, initStartTime, vComm)
        cmdParameterAdd("@arriveTime1", DbType.DateTime, initStopTime, vComm)
        cmdParameterAdd("@status2", DbType.String, "Waiting", vComm)
        vComm.CommandText = vSQL.ToString
        Dim vConnState As ConnectionState = vConn.State
        Try
            If vConn.State = ConnectionState.Closed Then
                vConn.Open()
            End If
            qualifyParameterDBCommand(vComm)
            Dim vInt As Integer = vComm.ExecuteNonQuery
            If vInt > 0 Then
                vR = True
            Else
                vR = False
            End If

        Catch ex As Exception
            vR = False
            displayError(ex, errorType.sql, True, "", True)
        Finally
            If vConnState = ConnectionState.Closed Then
                vConn.Close()
            End If
        End Try
        Return vR
    End Function
End Class

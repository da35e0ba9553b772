' Reads and writes delivery trips and customer notes, and updates the kitchen display status of
' orders. Each method creates its own connection through DBfactory, using trnConString for trips,
' cusConString for notes and logConString for orders. Each one builds SQL with positional ?
' placeholders and adds parameters with cmdParameterAdd in placeholder order. It remembers whether
' the connection started closed, opens it, runs qualifyParameterDBCommand and executes, then
' closes in Finally only if it started closed. Errors raised inside the Try go to displayError and
' become False, an empty list or a blank record instead of being rethrown.
Imports System.Data.Common
Imports System.Text

Partial Public Class dbService

    ''' <summary>
    ''' Inserts one deliveryTrip row. It returns True only when the insert reports exactly one
    ''' affected row, and False for any other count or any exception.
    ''' </summary>
    Public Function addNewDeliveryTrip(ByVal initDeliveryTrip As deliveryTrip) As Boolean
        Dim o_Dbcon As DbConnection
        Dim o_DBCommand As DbCommand
        Dim o_StringBD As New Text.StringBuilder
        Dim conState As ConnectionState
        Dim iRecAff As Integer


        ' A freshly created connection starts Closed, so the state captured further down is Closed
        ' and the Finally block always closes this connection.
        o_Dbcon = DBfactory.CreateConnection
        o_Dbcon.ConnectionString = trnConString
        o_DBCommand = o_Dbcon.CreateCommand
        o_DBCommand.CommandType = CommandType.Text
        o_DBCommand.Connection = o_Dbcon

        ' The column order here must match the thirteen ? placeholders below and the order of the
        ' cmdParameterAdd calls. The placeholders carry no names, so values are matched to columns
        ' by position only.
        o_StringBD.AppendLine(" INSERT INTO [deliveryTrip]")
        o_StringBD.AppendLine(" ([ID]")
        o_StringBD.AppendLine(" ,[terminalNo]")
        o_StringBD.AppendLine(" ,[assignDriverID]")
        o_StringBD.AppendLine(" ,[deliveryDepartTime]")
        o_StringBD.AppendLine(" ,[deliveryArrivedTime]")
        o_StringBD.AppendLine(" ,[orderCount]")
        o_StringBD.AppendLine(" ,[NMinutesTrip]")
        o_StringBD.AppendLine(" ,[remark]")
        o_StringBD.AppendLine(" ,[xmlSetting]")
        o_StringBD.AppendLine(" ,[status]")
        o_StringBD.AppendLine(" ,[storeID]")
        o_StringBD.AppendLine(" ,[lastUpdateTime]")
        o_StringBD.AppendLine(" ,[sychroTime])")
        o_StringBD.AppendLine(" VALUES (?,?,?,?,?,?,?,?,?,?,?,?,?)")

        ' Parameters are added in the same order as the column list: ID first, sychroTime last.
        ' Moving a call shifts every later value into the wrong column.
        Dim iObj As deliveryTrip = initDeliveryTrip
        Me.cmdParameterAdd("@ID", DbType.String, iObj.vID, o_DBCommand)
        Me.cmdParameterAdd("@terminalNo", DbType.Int32, iObj.vTerminalNo, o_DBCommand)
        Me.cmdParameterAdd("@assignDriverID", DbType.String, iObj.vAssignDriverID, o_DBCommand)
        Me.cmdParameterAdd("@deliveryDepartTime", DbType.DateTime, iObj.vDeliveryDepartTime, o_DBCommand)
        Me.cmdParameterAdd("@deliveryArrivedTime", DbType.DateTime, iObj.vDeliveryArrivedTime, o_DBCommand)
        Me.cmdParameterAdd("@orderCount", DbType.Int32, iObj.vOrderCount, o_DBCommand)
        Me.cmdParameterAdd("@NMinutesTrip", DbType.Double, iObj.vNMinutesTrip, o_DBCommand)
        Me.cmdParameterAdd("@remark", DbType.String, iObj.vRemark, o_DBCommand)
        Me.cmdParameterAdd("@xmlSetting", DbType.String, iObj.vXmlSetting, o_DBCommand)
        Me.cmdParameterAdd("@status", DbType.String, iObj.vStatus, o_DBCommand)
        Me.cmdParameterAdd("@storeID", DbType.String, iObj.vStoreID, o_DBCommand)
        ' lastUpdateTime is stamped with the current local time, so any value already in the
        ' object's vLastUpdateTime is not stored.
        Me.cmdParameterAdd("@lastUpdateTime", DbType.DateTime, Date.Now, o_DBCommand)
        Me.cmdParameterAdd("@sychroTime", DbType.DateTime, iObj.vSychroTime, o_DBCommand)
        ' Clears only this local reference. The caller's deliveryTrip object is not touched.
        iObj = Nothing


        o_DBCommand.CommandText = o_StringBD.ToString

        ' The state is recorded before opening so that Finally closes the connection only if this
        ' method was the one that opened it.
        conState = o_Dbcon.State
        Try
            If o_Dbcon.State = ConnectionState.Closed Then
                o_Dbcon.Open()
            End If
            ' Runs on the finished command after the connection is open and the CommandText is
            ' set, just before execution.
            Me.qualifyParameterDBCommand(o_DBCommand)
            iRecAff = o_DBCommand.ExecuteNonQuery

            ' A count other than one, for example zero when the insert affects nothing, is
            ' reported as False, the same as a failure.
            If iRecAff = 1 Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            ' The exception is passed to displayError and not rethrown, so the caller only sees
            ' False.
            Me.displayError(ex, defineVariable.errorType.sql, True, "", True)
            Return False
        Finally
            If conState = ConnectionState.Closed Then
                o_Dbcon.Close()
            End If
        End Try
    End Function

    ''' <summary>
    ''' Overwrites every column of the deliveryTrip row whose ID matches, except ID and sychroTime.
    ''' It returns True only if exactly one row was changed.
    ''' </summary>
    Public Function updateDeliveryTrip(ByVal initDeliveryTrip As deliveryTrip) As Boolean
        Dim o_Dbcon As DbConnection
        Dim o_DBCommand As DbCommand
        Dim o_StringBD As New Text.StringBuilder
        Dim conState As ConnectionState
        Dim iRecAff As Integer


        o_Dbcon = DBfactory.CreateConnection
        o_Dbcon.ConnectionString = trnConString
        o_DBCommand = o_Dbcon.CreateCommand
        o_DBCommand.CommandType = CommandType.Text
        o_DBCommand.Connection = o_Dbcon

        ' There are eleven SET placeholders followed by the WHERE placeholder, twelve in all.
        ' sychroTime is not in the SET list, so an update leaves it as stored.
        o_StringBD.AppendLine(" UPDATE [deliveryTrip]")
        o_StringBD.AppendLine(" SET [terminalNo] = ?")
        o_StringBD.AppendLine(" ,[assignDriverID] = ?")
        o_StringBD.AppendLine(" ,[deliveryDepartTime] = ?")
        o_StringBD.AppendLine(" ,[deliveryArrivedTime] = ?")
        o_StringBD.AppendLine(" ,[orderCount] = ?")
        o_StringBD.AppendLine(" ,[NMinutesTrip] = ?")
        o_StringBD.AppendLine(" ,[remark] = ?")
        o_StringBD.AppendLine(" ,[xmlSetting] = ?")
        o_StringBD.AppendLine(" ,[status] = ?")
        o_StringBD.AppendLine(" ,[storeID] = ?")
        o_StringBD.AppendLine(" ,[lastUpdateTime] = ?")
        o_StringBD.AppendLine(" WHERE ID = ?")

        Dim iObj As deliveryTrip = initDeliveryTrip

        ' The parameters follow the SET order. ID is added last because its placeholder is the
        ' last one, in the WHERE clause.
        Me.cmdParameterAdd("@terminalNo", DbType.Int32, iObj.vTerminalNo, o_DBCommand)
        Me.cmdParameterAdd("@assignDriverID", DbType.String, iObj.vAssignDriverID, o_DBCommand)
        Me.cmdParameterAdd("@deliveryDepartTime", DbType.DateTime, iObj.vDeliveryDepartTime, o_DBCommand)
        Me.cmdParameterAdd("@deliveryArrivedTime", DbType.DateTime, iObj.vDeliveryArrivedTime, o_DBCommand)
        Me.cmdParameterAdd("@orderCount", DbType.Int32, iObj.vOrderCount, o_DBCommand)
        Me.cmdParameterAdd("@NMinutesTrip", DbType.Double, iObj.vNMinutesTrip, o_DBCommand)
        Me.cmdParameterAdd("@remark", DbType.String, iObj.vRemark, o_DBCommand)
        Me.cmdParameterAdd("@xmlSetting", DbType.String, iObj.vXmlSetting, o_DBCommand)
        Me.cmdParameterAdd("@status", DbType.String, iObj.vStatus, o_DBCommand)
        Me.cmdParameterAdd("@storeID", DbType.String, iObj.vStoreID, o_DBCommand)
        ' As in the insert, lastUpdateTime is taken from the clock, not from the object.
        Me.cmdParameterAdd("@lastUpdateTime", DbType.DateTime, Date.Now, o_DBCommand)

        Me.cmdParameterAdd("@ID", DbType.String, iObj.vID, o_DBCommand)
        iObj = Nothing

        o_DBCommand.CommandText = o_StringBD.ToString

        conState = o_Dbcon.State
        Try
            If o_Dbcon.State = ConnectionState.Closed Then
                o_Dbcon.Open()
            End If
            Me.qualifyParameterDBCommand(o_DBCommand)
            iRecAff = o_DBCommand.ExecuteNonQuery

            ' If no row has this ID, ExecuteNonQuery returns 0 and the method returns False
            ' without raising an error.
            If iRecAff = 1 Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            Me.displayError(ex, defineVariable.errorType.sql, True, "", True)
            Return False
        Finally
            If conState = ConnectionState.Closed Then
                o_Dbcon.Close()
            End If
        End Try
    End Function

    ''' <summary>
    ''' Returns the trips whose deliveryDepartTime lies in the given range, oldest departure first.
    ''' Both bounds are included. Passing an empty driver ID or a terminal number of -1 leaves that
    ''' filter out.
    ''' </summary>
    Public Function getListDeliveryTrip(ByVal initStartTime As Date, ByVal initStopTime As Date, Optional ByVal initConString As String = "", Optional ByVal initAssignDriverID As String = "",
                           Optional ByVal initTerminalNo As Integer = -1) As List(Of deliveryTrip)
        ' An empty initConString falls back to trnConString, so callers can point the query at
        ' another database by passing a connection string.
        Dim iCon As String = trnConString
        If initConString <> "" Then iCon = initConString

        Dim o_Dbcon As DbConnection = DBfactory.CreateConnection
        o_Dbcon.ConnectionString = iCon
        Dim o_DBCommand As DbCommand = o_Dbcon.CreateCommand
        Dim o_DataReader As DbDataReader
        Dim o_StringBD As New Text.StringBuilder
        Dim iRecord As New deliveryTrip
        Dim iRecords As New List(Of deliveryTrip)
        Dim conState As ConnectionState


        o_DBCommand.Connection = o_Dbcon
        o_DBCommand.CommandType = CommandType.Text

        ' SQL BETWEEN includes both ends. A trip departing exactly at initStopTime is returned.
        o_StringBD.Append("SELECT  * FROM [deliveryTrip] where deliveryDepartTime between ? and ? ")
        Me.cmdParameterAdd("@deliveryDepartTime", DbType.DateTime, initStartTime, o_DBCommand)
        Me.cmdParameterAdd("@deliveryDepartTime1", DbType.DateTime, initStopTime, o_DBCommand)
        ' Each optional filter adds its SQL fragment and its parameter together, so placeholders
        ' and parameters stay in step. With driver D1 and terminal 3, the query has four
        ' placeholders, in this order: start, stop, driver, terminal.
        If initAssignDriverID <> "" Then
            o_StringBD.Append(" and assignDriverID =  ? ")
            Me.cmdParameterAdd("@assignDriverID", DbType.String, initAssignDriverID, o_DBCommand)
        End If
        ' -1 is the value that means no terminal filter, so terminal number -1 itself cannot be
        ' searched for.
        If initTerminalNo <> -1 Then
            o_StringBD.Append(" and terminalNo = ?")
            Me.cmdParameterAdd("@terminalNo", DbType.String, initTerminalNo, o_DBCommand)
        End If
        ' The ORDER BY is appended after all optional filters, so it always ends the statement.
        o_StringBD.Append(" order by deliveryDepartTime ASC")

        o_DBCommand.CommandText = o_StringBD.ToString

        conState = o_Dbcon.State
        Try
            If o_Dbcon.State = ConnectionState.Closed Then
                o_Dbcon.Open()
            End If
            Me.qualifyParameterDBCommand(o_DBCommand)
            o_DataReader = o_DBCommand.ExecuteReader(CommandBehavior.Default)

            ' A new deliveryTrip is created for every row, so each list entry is a separate
            ' object.
            Do While o_DataReader.Read
                iRecord = New deliveryTrip

                With iRecord
                    .vID = o_DataReader.Item("ID").ToString
                    ' terminalNo is converted outside any inner Try. A value that cannot become an
                    ' Integer throws to the outer Catch, and the whole result becomes an empty
                    ' list.
                    .vTerminalNo = CType(o_DataReader.Item("terminalNo"), Integer)
                    .vAssignDriverID = o_DataReader.Item("assignDriverID").ToString
                    ' Each date column has its own empty Try. A DBNull or unconvertible value
                    ' leaves that property as a new deliveryTrip holds it, and reading continues.
                    Try
                        .vDeliveryDepartTime = CType(o_DataReader.Item("deliveryDepartTime"), Date)
                    Catch ex As Exception

                    End Try

                    Try
                        .vDeliveryArrivedTime = CType(o_DataReader.Item("deliveryArrivedTime"), Date)
                    Catch ex As Exception

                    End Try

                    ' orderCount and NMinutesTrip are read through posCommonApi.valDB, with 0 as
                    ' the second argument.
                    .vOrderCount = posCommonApi.valDB(o_DataReader.Item("orderCount"), 0)
                    .vNMinutesTrip = posCommonApi.valDB(o_DataReader.Item("NMinutesTrip"), 0)
                    .vRemark = o_DataReader.Item("remark").ToString
                    .vXmlSetting = o_DataReader.Item("xmlSetting").ToString
                    .vStatus = o_DataReader.Item("status").ToString
                    .vStoreID = o_DataReader.Item("storeID").ToString
                    Try
                        .vLastUpdateTime = CType(o_DataReader.Item("lastUpdateTime"), Date)
                    Catch ex As Exception

                    End Try
                    Try
                        .vSychroTime = CType(o_DataReader.Item("sychroTime"), Date)
                    Catch ex As Exception

                    End Try


                End With
                iRecords.Add(iRecord)
            Loop
            ' The reader is closed only after the last row has been read.
            o_DataReader.Close()

        Catch ex As Exception
            ' Any rows read before the failure are dropped, so an error returns an empty list,
            ' which looks the same as a range with no trips.
            iRecords = New List(Of deliveryTrip)
            Me.displayError(ex, defineVariable.errorType.sql, True, "", True)
        Finally
            If conState = ConnectionState.Closed Then
                o_Dbcon.Close()
            End If
        End Try
        Return iRecords
    End Function

    ''' <summary>
    ''' Inserts one customerNote into the customer database. Unlike the trip insert, it returns True
    ''' for any nonzero affected count, not only for exactly one.
    ''' </summary>
    Public Function addNewCustomerNote(ByVal initCustomerNote As customerNote) As Boolean
        Dim o_Dbcon As DbConnection
        Dim o_DBCommand As DbCommand
        Dim o_StringBD As New Text.StringBuilder
        Dim iRecAff As Integer = 0
        Dim iReturn As Boolean = False

        o_Dbcon = DBfactory.CreateConnection
        ' Notes use cusConString, not the trip connection string.
        o_Dbcon.ConnectionString = cusConString
        o_DBCommand = o_Dbcon.CreateCommand
        o_DBCommand.CommandType = CommandType.Text
        o_DBCommand.Connection = o_Dbcon

        o_StringBD.AppendLine(" INSERT INTO [customerNote]")
        o_StringBD.AppendLine(" ([ID]")
        o_StringBD.AppendLine(" ,[CustomerID]")
        o_StringBD.AppendLine(" ,[Note]")
        o_StringBD.AppendLine(" ,[remark]")
        o_StringBD.AppendLine(" ,[status]")
        o_StringBD.AppendLine(" ,[type]")
        o_StringBD.AppendLine(" ,[createdDate]")
        o_StringBD.AppendLine(" ,[createdByID]")
        o_StringBD.AppendLine(" ,[createdByName]")
        o_StringBD.AppendLine(" ,[storeID]")
        o_StringBD.AppendLine(" ,[lastUpdateTime]")
        o_StringBD.AppendLine(" ) ")
        ' There are eleven placeholders for eleven columns. sychroTime is not inserted, so it
        ' keeps whatever default the table has.
        o_StringBD.AppendLine(" VALUES (?,?,?,?,?,?,?,?,?,?,?)")

        Dim iObj As customerNote = initCustomerNote
        ' status and type are sent as Int32 here, while the deliveryTrip status is sent as a
        ' string.
        Me.cmdParameterAdd("@ID", DbType.String, iObj.vID, o_DBCommand)
        Me.cmdParameterAdd("@CustomerID", DbType.String, iObj.vCustomerID, o_DBCommand)
        Me.cmdParameterAdd("@Note", DbType.String, iObj.vNote, o_DBCommand)
        Me.cmdParameterAdd("@remark", DbType.String, iObj.vRemark, o_DBCommand)
        Me.cmdParameterAdd("@status", DbType.Int32, iObj.vStatus, o_DBCommand)
        Me.cmdParameterAdd("@type", DbType.Int32, iObj.vType, o_DBCommand)
        Me.cmdParameterAdd("@createdDate", DbType.DateTime, iObj.vCreatedDate, o_DBCommand)
        Me.cmdParameterAdd("@createdByID", DbType.String, iObj.vCreatedByID, o_DBCommand)
        Me.cmdParameterAdd("@createdByName", DbType.String, iObj.vCreatedByName, o_DBCommand)
        Me.cmdParameterAdd("@storeID", DbType.String, iObj.vStoreID, o_DBCommand)
        ' Unlike the trip insert, lastUpdateTime comes from the object, so the caller must set it.
        Me.cmdParameterAdd("@lastUpdateTime", DbType.DateTime, iObj.vLastUpdateTime, o_DBCommand)
        iObj = Nothing

        o_DBCommand.CommandText = o_StringBD.ToString

        Dim conState = o_Dbcon.State
        Try
            If o_Dbcon.State = ConnectionState.Closed Then o_Dbcon.Open()
            Me.qualifyParameterDBCommand(o_DBCommand)
            iRecAff = o_DBCommand.ExecuteNonQuery

            ' Zero affected rows gives False. Any other count gives True.
            If iRecAff = 0 Then
                iReturn = False
            Else
                iReturn = True
            End If
        Catch ex As Exception
            iReturn = False
            Me.displayError(ex, defineVariable.errorType.sql, True, "", True)
        Finally
            If conState = ConnectionState.Closed Then
                o_Dbcon.Close()
            End If
        End Try
        Return iReturn
    End Function

    ''' <summary>
    ''' Rewrites every column of the note with the given ID, except ID and sychroTime. It returns
    ''' True when at least one row changed.
    ''' </summary>
    Public Function updateCustomerNote(ByVal initCustomerNote As customerNote) As Boolean
        Dim o_Dbcon As DbConnection
        Dim o_DBCommand As DbCommand
        Dim o_StringBD As New Text.StringBuilder
        Dim iRecAff As Integer = 0
        Dim iReturn As Boolean = False

        o_Dbcon = DBfactory.CreateConnection
        o_Dbcon.ConnectionString = cusConString
        o_DBCommand = o_Dbcon.CreateCommand
        o_DBCommand.CommandType = CommandType.Text
        o_DBCommand.Connection = o_Dbcon

        o_StringBD.AppendLine(" UPDATE [customerNote]")
        o_StringBD.AppendLine(" SET [CustomerID] = ?")
        o_StringBD.AppendLine(" ,[Note] = ?")
        o_StringBD.AppendLine(" ,[remark] = ?")
        o_StringBD.AppendLine(" ,[status] = ?")
        o_StringBD.AppendLine(" ,[type] = ?")
        o_StringBD.AppendLine(" ,[createdDate] = ?")
        o_StringBD.AppendLine(" ,[createdByID] = ?")
        o_StringBD.AppendLine(" ,[createdByName] = ?")
        o_StringBD.AppendLine(" ,[storeID] = ?")
        o_StringBD.AppendLine(" ,[lastUpdateTime] = ?")
        ' ID is matched in the WHERE clause, so its parameter must be added after the ten SET
        ' parameters.
        o_StringBD.AppendLine(" WHERE ID = ?")

        Dim iObj As customerNote = initCustomerNote
        Me.cmdParameterAdd("@CustomerID", DbType.String, iObj.vCustomerID, o_DBCommand)
        Me.cmdParameterAdd("@Note", DbType.String, iObj.vNote, o_DBCommand)
        Me.cmdParameterAdd("@remark", DbType.String, iObj.vRemark, o_DBCommand)
        Me.cmdParameterAdd("@status", DbType.Int32, iObj.vStatus, o_DBCommand)
        Me.cmdParameterAdd("@type", DbType.Int32, iObj.vType, o_DBCommand)
        Me.cmdParameterAdd("@createdDate", DbType.DateTime, iObj.vCreatedDate, o_DBCommand)
        Me.cmdParameterAdd("@createdByID", DbType.String, iObj.vCreatedByID, o_DBCommand)
        Me.cmdParameterAdd("@createdByName", DbType.String, iObj.vCreatedByName, o_DBCommand)
        Me.cmdParameterAdd("@storeID", DbType.String, iObj.vStoreID, o_DBCommand)
        ' createdDate and lastUpdateTime are both written from the object, so an update can change
        ' the creation date if the caller alters it.
        Me.cmdParameterAdd("@lastUpdateTime", DbType.DateTime, iObj.vLastUpdateTime, o_DBCommand)
        Me.cmdParameterAdd("@ID", DbType.String, iObj.vID, o_DBCommand)
        iObj = Nothing


        o_DBCommand.CommandText = o_StringBD.ToString

        Dim conState = o_Dbcon.State
        Try
            If o_Dbcon.State = ConnectionState.Closed Then o_Dbcon.Open()
            Me.qualifyParameterDBCommand(o_DBCommand)
            iRecAff = o_DBCommand.ExecuteNonQuery

            ' A missing ID affects zero rows, which gives False without an error.
            If iRecAff = 0 Then
                iReturn = False
            Else
                iReturn = True
            End If
        Catch ex As Exception
            iReturn = False
            Me.displayError(ex, defineVariable.errorType.sql, True, "", True)
        Finally
            If conState = ConnectionState.Closed Then
                o_Dbcon.Close()
            End If
        End Try
        Return iReturn
    End Function

    ''' <summary>
    ''' Looks up one note by ID and returns it. If no row matches, or the read fails, it returns a
    ''' new customerNote as constructed.
    ''' </summary>
    Public Function getCustomerNote(ByVal initID As String) As customerNote
        Dim o_Dbcon As DbConnection
        Dim o_DBCommand As DbCommand
        Dim o_DataReader As DbDataReader
        Dim o_StringBD As New Text.StringBuilder
        ' This initial object is what comes back when the query returns no rows.
        Dim iRecord As New customerNote
        Dim iRecords As List(Of customerNote)

        o_Dbcon = DBfactory.CreateConnection
        o_Dbcon.ConnectionString = cusConString

        o_DBCommand = o_Dbcon.CreateCommand
        o_DBCommand.CommandType = CommandType.Text
        o_DBCommand.Connection = o_Dbcon

        iRecords = New List(Of customerNote)
        o_StringBD.Append("SELECT * FROM [customerNote] ")
        o_StringBD.Append(" where ID = ?")


        Me.cmdParameterAdd("@ID", DbType.String, initID, o_DBCommand)
        o_DBCommand.CommandText = o_StringBD.ToString

        Dim conState As ConnectionState = o_Dbcon.State

        Try
            If o_Dbcon.State = ConnectionState.Closed Then o_Dbcon.Open()
            Me.qualifyParameterDBCommand(o_DBCommand)
            o_DataReader = o_DBCommand.ExecuteReader(CommandBehavior.Default)

            ' Each row replaces iRecord. If several rows share the ID, the last one read is
            ' returned.
            Do While o_DataReader.Read
                iRecord = New customerNote
                With iRecord
                    .vID = o_DataReader.Item("ID").ToString
                    .vCustomerID = o_DataReader.Item("CustomerID").ToString
                    .vNote = o_DataReader.Item("Note").ToString
                    .vRemark = o_DataReader.Item("remark").ToString
                    ' status and type are read through posCommonApi.valDB with 0 as the second
                    ' argument, matching the Int32 used when writing them.
                    .vStatus = posCommonApi.valDB(o_DataReader.Item("status"), 0)
                    .vType = posCommonApi.valDB(o_DataReader.Item("type"), 0)
                    ' The date columns are read inside empty Try blocks, so a null or
                    ' unconvertible date leaves the property as constructed and the rest of the
                    ' row is still read.
                    Try
                        .vCreatedDate = CType(o_DataReader.Item("createdDate"), Date)
                    Catch ex As Exception

                    End Try
                    .vCreatedByID = o_DataReader.Item("createdByID").ToString
                    .vCreatedByName = o_DataReader.Item("createdByName").ToString
                    .vStoreID = o_DataReader.Item("storeID").ToString
                    Try
                        .vLastUpdateTime = CType(o_DataReader.Item("lastUpdateTime"), Date)
                    Catch ex As Exception

                    End Try

                    Try
                        .vSychroTime = CType(o_DataReader.Item("sychroTime"), Date)
                    Catch ex As Exception

                    End Try

                End With
            Loop
            o_DataReader.Close()

        Catch ex As Exception
            ' On error a new customerNote is returned, so callers cannot tell a failed read from a
            ' missing ID by the result alone.
            iRecord = New customerNote
            Me.displayError(ex, defineVariable.errorType.sql, True, "", True)
        Finally
            If conState = ConnectionState.Closed Then o_Dbcon.Close()
        End Try
        Return iRecord
    End Function

    ''' <summary>
    ''' Returns a customer's notes, newest first, in one of two modes. A non-negative initNumTop
    ''' takes the latest N notes with no date filter. Otherwise only notes whose createdDate falls
    ''' between the two dates are returned.
    ''' </summary>
    Public Function getListCustomerNote(ByVal initCustomerID As String, Optional ByVal initNumTop As Integer = -1,
                                        Optional ByVal initStartTime As Date = Nothing, Optional ByVal initStopTime As Date = Nothing) As List(Of customerNote)
        Dim o_Dbcon As DbConnection

        Dim o_DBCommand As DbCommand
        Dim o_DataReader As DbDataReader
        Dim o_StringBD As New Text.StringBuilder

        Dim iRecord As New customerNote


        o_Dbcon = DBfactory.CreateConnection
        o_Dbcon.ConnectionString = cusConString

        o_DBCommand = o_Dbcon.CreateCommand
        o_DBCommand.CommandType = CommandType.Text
        o_DBCommand.Connection = o_Dbcon

        Dim iRecords As New List(Of customerNote)
        ' initNumTop is an Integer, so only a number is concatenated into the SQL. For example, 5
        ' gives "SELECT  Top 5 * FROM [customerNote]  where customerID = ?". 0 is accepted and
        ' returns no rows.
        If initNumTop > -1 Then
            o_StringBD.Append("SELECT  Top " & initNumTop & " * FROM [customerNote] ")
            o_StringBD.Append(" where customerID = ?")

            Me.cmdParameterAdd("@customerID", DbType.String, initCustomerID, o_DBCommand)
        Else
            o_StringBD.Append("SELECT * FROM [customerNote] ")
            o_StringBD.Append(" where customerID = ? and createdDate between ? and ? ")

            Me.cmdParameterAdd("@customerID1", DbType.String, initCustomerID, o_DBCommand)
            Me.cmdParameterAdd("@createdDate", DbType.DateTime, initStartTime, o_DBCommand)
            Me.cmdParameterAdd("@createdDate2", DbType.DateTime, initStopTime, o_DBCommand)
        End If
        ' The DESC order applies in both modes. With TOP this keeps the N most recent notes by
        ' createdDate.
        o_StringBD.Append(" order by createdDate DESC ")

        o_DBCommand.CommandText = o_StringBD.ToString

        Dim conState As ConnectionState = o_Dbcon.State
        Try
            If o_Dbcon.State = ConnectionState.Closed Then o_Dbcon.Open()
            Me.qualifyParameterDBCommand(o_DBCommand)
            o_DataReader = o_DBCommand.ExecuteReader(CommandBehavior.Default)

            ' Each row becomes its own customerNote, using the same column mapping as
            ' getCustomerNote.
            Do While o_DataReader.Read
                iRecord = New customerNote
                With iRecord
                    .vID = o_DataReader.Item("ID").ToString
                    .vCustomerID = o_DataReader.Item("CustomerID").ToString
                    .vNote = o_DataReader.Item("Note").ToString
                    .vRemark = o_DataReader.Item("remark").ToString
                    .vStatus = posCommonApi.valDB(o_DataReader.Item("status"), 0)
                    .vType = posCommonApi.valDB(o_DataReader.Item("type"), 0)
                    Try
                        .vCreatedDate = CType(o_DataReader.Item("createdDate"), Date)
                    Catch ex As Exception

                    End Try
                    .vCreatedByID = o_DataReader.Item("createdByID").ToString
                    .vCreatedByName = o_DataReader.Item("createdByName").ToString
                    .vStoreID = o_DataReader.Item("storeID").ToString
                    Try
                        .vLastUpdateTime = CType(o_DataReader.Item("lastUpdateTime"), Date)
                    Catch ex As Exception

                    End Try

                    Try
                        .vSychroTime = CType(o_DataReader.Item("sychroTime"), Date)
                    Catch ex As Exception

                    End Try

                End With
                iRecords.Add(iRecord)
            Loop
            o_DataReader.Close()

        Catch ex As Exception
            ' Rows already read are discarded, so an error returns an empty list, the same as a
            ' customer with no notes.
            iRecords = New List(Of customerNote)
            Me.displayError(ex, defineVariable.errorType.sql, True, "", True)
        Finally
            If conState = ConnectionState.Closed Then o_Dbcon.Close()
        End Try
        Return iRecords
    End Function

    ''' <summary>
    ''' Deletes the note with the given ID. It returns True if at least one row was removed, and
    ''' False if none matched or an error occurred.
    ''' </summary>
    Public Function deleteCustomerNote(ByVal initID As String) As Boolean
        Dim o_Dbcon As DbConnection
        Dim o_DBCommand As DbCommand
        Dim o_StringBD As New Text.StringBuilder
        Dim iRecAff As Integer = 0
        Dim iReturn As Boolean = False


        o_Dbcon = DBfactory.CreateConnection
        o_Dbcon.ConnectionString = cusConString
        o_DBCommand = o_Dbcon.CreateCommand
        o_DBCommand.CommandType = CommandType.Text
        o_DBCommand.Connection = o_Dbcon

        o_StringBD.AppendLine(" DELETE FROM [customerNote] WHERE ID = ?")

        Me.cmdParameterAdd("@ID", DbType.String, initID, o_DBCommand)
        o_DBCommand.CommandText = o_StringBD.ToString

        ' As elsewhere, the connection is closed afterwards only if it was closed when captured
        ' here, which holds for this fresh connection.
        Dim conState As ConnectionState = o_Dbcon.State
        Try
            If o_Dbcon.State = ConnectionState.Closed Then o_Dbcon.Open()
            Me.qualifyParameterDBCommand(o_DBCommand)
            iRecAff = o_DBCommand.ExecuteNonQuery

            If iRecAff = 0 Then
                iReturn = False
            Else
                iReturn = True
            End If
        Catch ex As Exception
            iReturn = False
            Me.displayError(ex, defineVariable.errorType.sql, True, "", True)
        Finally
            If conState = ConnectionState.Closed Then o_Dbcon.Close()
        End Try

        Return iReturn
    End Function

    ''' <summary>
    ''' Sets kitchenDisplayStatus on every order row that shares the given originalOrderID in the
    ''' logConString database. When a printer name is given, only that printer's rows are changed.
    ''' Rows whose status is already 1 are never changed.
    ''' </summary>
    Public Function updateOrderKitchenScreenStatusForBackKitchenDisplayByOriginalOrderID(ByVal initOriginalOrderID As String, ByVal initKitchenStatus As Integer,
                                                                                         ByVal initPrinterName As String) As Boolean
        Dim o_Dbcon As DbConnection = DBfactory.CreateConnection
        o_Dbcon.ConnectionString = logConString
        Dim o_DBCommand As DbCommand = o_Dbcon.CreateCommand
        Dim iReturn As Boolean = False
        Dim o_StringBD As New Text.StringBuilder
        ' The state is read before Open, so the Finally block closes the connection this method
        ' opened.
        Dim conState As ConnectionState = o_Dbcon.State
        o_DBCommand.Connection = o_Dbcon
        ' Open is called before the Try, so a failure to open reaches the caller instead of
        ' displayError.
        If o_Dbcon.State = ConnectionState.Closed Then
            o_Dbcon.Open()
        End If

        Try
            ' The condition "<> 1" leaves rows already at status 1 as they are, whatever status is
            ' passed in.
            o_StringBD.Append("UPDATE [order] SET [kitchenDisplayStatus] = ? WHERE [originalOrderID]= ? and [kitchenDisplayStatus] <> 1")
            ' The status parameter comes first and originalOrderID second, matching the order of
            ' the two placeholders. The optional printerName placeholder and its parameter are
            ' appended together so they stay last.
            Me.cmdParameterAdd("@kitchenDisplayStatus", DbType.Int32, initKitchenStatus, o_DBCommand)
            Me.cmdParameterAdd("@originalOrderID", DbType.String, initOriginalOrderID, o_DBCommand)
            If initPrinterName <> "" Then
                o_StringBD.Append(" and printerName = ?")
                Me.cmdParameterAdd("@printerName", DbType.String, initPrinterName, o_DBCommand)
            End If
            o_DBCommand.CommandText = o_StringBD.ToString

            Me.qualifyParameterDBCommand(o_DBCommand)
            o_DBCommand.ExecuteNonQuery()
            ' True means only that the statement ran without error. It is still True when no row
            ' matched, because the affected count is not checked.
            iReturn = True
        Catch ex As Exception
            iReturn = False
            Me.displayError(ex, defineVariable.errorType.sql, True, "", True)
        Finally
            If conState = ConnectionState.Closed Then o_Dbcon.Close()
        End Try
        Return iReturn
    End Function

End Class

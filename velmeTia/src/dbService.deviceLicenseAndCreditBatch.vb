' Stores and reads device license rows and credit batch rows, and purges old rows from a report
' queue table. Each method builds its own connection from DBfactory with one of three connection
' strings: rstConString for licenses, invConString for the report queue and trnConString for
' batches. It then fills a command whose SQL uses positional ? marks, opens the connection, calls
' qualifyParameterDBCommand just before executing, and closes the connection in Finally. Because
' the marks are positional, the order of the cmdParameterAdd calls has to follow the order of the
' ? marks in the SQL. Errors raised while opening, executing or reading are caught and handed to
' displayError rather than rethrown, and the method returns False, a default or empty result, or
' whatever it had read so far.
Imports System.Text
Imports System.Xml.Serialization
Imports System.Data.SqlClient
Imports System.Security.Cryptography
Imports Newtonsoft.Json

Partial Public Class dbService

#Region "Device License"
    ''' <summary>
    ''' update device license
    ''' </summary>
    ''' <param name="initDeviceLicense">device</param>
    ''' <returns>true/false</returns>
    Public Function updateDeviceLicense(ByVal initDeviceLicense As deviceLicense) As Boolean
        ' Overwrites every column of the license row whose ID matches, including addTime, so the
        ' caller must pass a fully loaded deviceLicense; any field left unset on the object is
        ' written as whatever value it currently holds.
        Dim rstDBConnect = DBfactory.CreateConnection()
        rstDBConnect.ConnectionString = rstConString
        Dim rstDBCommand As Common.DbCommand = rstDBConnect.CreateCommand()
        Dim sql As New StringBuilder
        ' Stays False unless the statement reports exactly one affected row.
        Dim isSuccess As Boolean = False
        With rstDBCommand
            .Connection = rstDBConnect
            .CommandType = CommandType.Text

            sql.AppendLine(" UPDATE [deviceLicense] ")
            sql.AppendLine(" SET [deviceID] = ?")
            sql.AppendLine(" ,[hashKey] = ?")
            sql.AppendLine(" ,[key1] = ?")
            sql.AppendLine(" ,[key2] = ?")
            sql.AppendLine(" ,[key3] = ?")
            sql.AppendLine(" ,[deviceKey1] = ?")
            sql.AppendLine(" ,[deviceKey2] = ?")
            sql.AppendLine(" ,[devicekey3] = ?")
            sql.AppendLine(" ,[isRegistered] = ?")
            sql.AppendLine(" ,[tryNCount] = ?")
            sql.AppendLine(" ,[lastUpdateTime] = ?")
            sql.AppendLine(" ,[addTime] = ? ,[terminalNo]=?,[terminalSettingXml]=?")
            ' Fourteen SET marks plus the WHERE mark make fifteen ? marks, matched one to one and
            ' in the same order by the fifteen parameters below.
            sql.AppendLine(" WHERE ID = ? ")

            .CommandText = sql.ToString
            With initDeviceLicense
                cmdParameterAdd("@deviceID", DbType.String, .vDeviceID, rstDBCommand)
                cmdParameterAdd("@hashKey", DbType.String, .vHashKey, rstDBCommand)
                cmdParameterAdd("@key1", DbType.String, .vKey1, rstDBCommand)
                cmdParameterAdd("@key2", DbType.String, .vKey2, rstDBCommand)
                cmdParameterAdd("@key3", DbType.String, .vKey3, rstDBCommand)
                cmdParameterAdd("@deviceKey1", DbType.String, .vDeviceKey1, rstDBCommand)
                cmdParameterAdd("@deviceKey2", DbType.String, .vDevicekey2, rstDBCommand)
                cmdParameterAdd("@devicekey3", DbType.String, .vDevicekey3, rstDBCommand)
                cmdParameterAdd("@isRegistered", DbType.Boolean, .vIsRegistered, rstDBCommand)
                cmdParameterAdd("@tryNCount", DbType.Int32, .vTryNCount, rstDBCommand)
                cmdParameterAdd("@lastUpdateTime", DbType.DateTime, .vLastUpdateTime, rstDBCommand)
                cmdParameterAdd("@addTime", DbType.DateTime, .vAddTime, rstDBCommand)
                cmdParameterAdd("@terminalNo", DbType.Int32, .vTerminalNo, rstDBCommand)
                cmdParameterAdd("@terminalSettingXml", DbType.String, .vTerminalSettingXml, rstDBCommand)
                ' ID is bound last because its ? sits in the WHERE clause after all the SET
                ' values.
                cmdParameterAdd("@ID", DbType.String, .vID, rstDBCommand)
            End With

            ' The state is saved before opening so Finally closes only a connection this method
            ' opened; a connection fresh from CreateConnection starts Closed, so here that is
            ' every call.
            Dim cnnStatus As ConnectionState = rstDBConnect.State
            Try
                If rstDBConnect.State = ConnectionState.Closed Then
                    rstDBConnect.Open()
                End If
                ' Runs on the open connection after all parameters are in place and before
                ' execution, the same order every method in this class keeps.
                qualifyParameterDBCommand(rstDBCommand)
                Dim isQuerySuccess As Integer = .ExecuteNonQuery
                ' An ID that matches no row gives 0 and so False; if more than one row carried the
                ' ID, rows would change yet the result would still be False.
                If isQuerySuccess = 1 Then
                    isSuccess = True
                Else
                    isSuccess = False
                End If
            Catch ex As Exception
                isSuccess = False
                ' The exception is reported, not rethrown, so callers only see the False result.
                displayError(ex, errorType.sql, False, "", False)
            Finally
                If cnnStatus = ConnectionState.Closed Then
                    rstDBConnect.Close()
                End If
            End Try
        End With
        Return isSuccess
    End Function
    ''' <summary>
    ''' check isExist Id  dabase
    ''' </summary>
    ''' <param name="initID">input id</param>
    ''' <returns>true if exist else false</returns>
    Public Function isExistDeviceLicense(ByVal initID As String) As Boolean
        ' Defaults to False and becomes True only when the query returns a row, so a missing ID
        ' and a failed query both give False.
        Dim result As Boolean
        Dim rstDBConnect = DBfactory.CreateConnection()
        rstDBConnect.ConnectionString = rstConString
        Dim rstDBCommand As Common.DbCommand = rstDBConnect.CreateCommand()
        Dim rstDBReader As Common.DbDataReader
        Dim sql As New StringBuilder

        With rstDBCommand
            .Connection = rstDBConnect
            .CommandType = CommandType.Text

            ' TOP 1 caps the read at one row; only whether a row exists matters, and the deviceID
            ' value itself is never read.
            sql.AppendLine("SELECT Top 1 [deviceID] FROM [deviceLicense] where ID = ? ")
            cmdParameterAdd("@ID", DbType.String, initID, rstDBCommand)

            .CommandText = sql.ToString
            Dim cnnStatus As ConnectionState = rstDBConnect.State
            Try
                If rstDBConnect.State = ConnectionState.Closed Then
                    rstDBConnect.Open()
                End If
                qualifyParameterDBCommand(rstDBCommand)
                rstDBReader = .ExecuteReader(CommandBehavior.Default)
                While rstDBReader.Read
                    result = True
                End While

                rstDBReader.Close()

            Catch ex As Exception
                displayError(ex, errorType.sql, True, "", True)
            Finally
                If cnnStatus = ConnectionState.Closed Then
                    rstDBConnect.Close()
                End If
            End Try
        End With
        Return result
    End Function

    ''' <summary>
    ''' get deviceLicense by deviceId
    ''' </summary>
    ''' <param name="initDeviceID">input deviceId</param>
    ''' <param name="initID">ID </param>
    ''' <param name="initTerminalNo">terminalNo </param>
    ''' <returns>device</returns>
    Public Function getDeviceLicense(ByVal initDeviceID As String, Optional ByVal initID As String = "", Optional ByVal initTerminalNo As Integer = -1) As deviceLicense
        ' Returned as it is when no row matches, so callers get a deviceLicense with default
        ' fields rather than Nothing.
        Dim result As New deviceLicense
        Dim rstDBConnect = DBfactory.CreateConnection()
        rstDBConnect.ConnectionString = rstConString
        Dim rstDBCommand As Common.DbCommand = rstDBConnect.CreateCommand()
        Dim rstDBReader As Common.DbDataReader
        Dim sql As New StringBuilder

        With rstDBCommand
            .Connection = rstDBConnect
            .CommandType = CommandType.Text

            ' Lookup key precedence: a non-empty initID wins, then a terminal number other than
            ' -1, and initDeviceID is used only when both are left at their defaults. For example,
            ' getDeviceLicense("X", "", 3) queries terminalNo = 3 and ignores "X".
            If initID <> "" Then
                sql.AppendLine("SELECT *  FROM [deviceLicense] where ID = ?")
                cmdParameterAdd("@deviceID", DbType.String, initID, rstDBCommand)
            Else
                If initTerminalNo <> -1 Then
                    sql.AppendLine("SELECT *  FROM [deviceLicense] where terminalNo = ?")
                    cmdParameterAdd("@terminalNo", DbType.Int32, initTerminalNo, rstDBCommand)
                Else
                    sql.AppendLine("SELECT *  FROM [deviceLicense] where deviceID = ?")
                    cmdParameterAdd("@deviceID1", DbType.String, initDeviceID, rstDBCommand)
                End If
            End If

            .CommandText = sql.ToString
            Dim cnnStatus As ConnectionState = rstDBConnect.State
            Try
                If rstDBConnect.State = ConnectionState.Closed Then
                    rstDBConnect.Open()
                End If
                qualifyParameterDBCommand(rstDBCommand)
                rstDBReader = .ExecuteReader(CommandBehavior.Default)
                ' Each row replaces result with a new object, so if several rows match the
                ' terminal number or device ID, the last row read is the one returned.
                While rstDBReader.Read
                    result = New deviceLicense
                    With result
                        ' ToString turns NULL columns into empty strings, so the text fields are
                        ' never Nothing after a read.
                        .vID = rstDBReader("ID").ToString
                        .vDeviceID = rstDBReader("deviceID").ToString
                        .vHashKey = rstDBReader("hashKey").ToString
                        .vKey1 = rstDBReader("key1").ToString
                        .vKey2 = rstDBReader("key2").ToString
                        .vKey3 = rstDBReader("key3").ToString
                        .vDeviceKey1 = rstDBReader("deviceKey1").ToString
                        .vDevicekey2 = rstDBReader("deviceKey2").ToString
                        .vDevicekey3 = rstDBReader("devicekey3").ToString
                        ' The bit column's text form, such as "True" or "False", is parsed with
                        ' CBool; getListDeviceLicense reads the same column through valDB instead.
                        .vIsRegistered = CBool(rstDBReader("isRegistered").ToString)
                        .vTryNCount = valDB(rstDBReader("tryNCount"), 0)
                        Try
                            ' The column text is assigned without CDate, so Visual Basic's
                            ' implicit conversion for the property's type applies, and any
                            ' conversion failure is swallowed, leaving the field at its default.
                            .vLastUpdateTime = (rstDBReader("lastUpdateTime").ToString)
                        Catch ex As Exception
                        End Try

                        Try
                            ' A NULL addTime becomes an empty string, which CDate rejects; the
                            ' inner Catch then leaves the field at its default instead of aborting
                            ' the whole read.
                            .vAddTime = CDate(rstDBReader("addTime").ToString)
                        Catch ex As Exception
                        End Try

                        .vTerminalNo = valDB(rstDBReader("terminalNo"), 0)
                        .vTerminalSettingXml = rstDBReader("terminalSettingXml").ToString
                    End With
                End While

                rstDBReader.Close()

            Catch ex As Exception
                ' A failure partway through a row still returns result, which may then hold a
                ' partly filled record.
                displayError(ex, errorType.sql, True, "", True)

            Finally
                If cnnStatus = ConnectionState.Closed Then
                    rstDBConnect.Close()
                End If
            End Try
        End With
        Return result
    End Function


    ''' <summary>
    ''' get ListDeviceLicense 
    ''' </summary>
    ''' <param name="initIsRegister">is registered</param>
    ''' <returns>list</returns>
    Public Function getListDeviceLicense(Optional ByVal initIsRegister As Boolean = True) As List(Of deviceLicense)
        ' Lists every license whose isRegistered equals initIsRegister; the default True lists
        ' registered devices, and passing False lists the unregistered ones.
        Dim rstDBConnect = DBfactory.CreateConnection()
        rstDBConnect.ConnectionString = rstConString
        Dim rstDBCommand As Common.DbCommand = rstDBConnect.CreateCommand()
        Dim rstDBReader As Common.DbDataReader
        Dim sql As New StringBuilder

        ' Reassigned for each row below, so every list entry is a distinct object; the instance
        ' created here is never added.
        Dim listDeviceLicense As New deviceLicense
        Dim result1 As New List(Of deviceLicense)
        With rstDBCommand
            .Connection = rstDBConnect
            .CommandType = CommandType.Text

            sql.AppendLine("SELECT * FROM [deviceLicense] where isRegistered = ?")
            cmdParameterAdd("@isRegistered", DbType.Boolean, initIsRegister, rstDBCommand)

            .CommandText = sql.ToString
            Dim cnnStatus As ConnectionState = rstDBConnect.State
            Try
                If rstDBConnect.State = ConnectionState.Closed Then
                    rstDBConnect.Open()
                End If
                qualifyParameterDBCommand(rstDBCommand)
                rstDBReader = .ExecuteReader(CommandBehavior.Default)
                While rstDBReader.Read
                    listDeviceLicense = New deviceLicense
                    With listDeviceLicense
                        .vID = rstDBReader("ID").ToString
                        .vDeviceID = rstDBReader("deviceID").ToString
                        .vHashKey = rstDBReader("hashKey").ToString
                        .vKey1 = rstDBReader("key1").ToString
                        .vKey2 = rstDBReader("key2").ToString
                        .vKey3 = rstDBReader("key3").ToString
                        .vDeviceKey1 = rstDBReader("deviceKey1").ToString
                        .vDevicekey2 = rstDBReader("deviceKey2").ToString
                        .vDevicekey3 = rstDBReader("devicekey3").ToString
                        ' Here the column goes through valDB and is compared with 0, so any
                        ' nonzero result counts as registered, unlike the CBool text parse in
                        ' getDeviceLicense.
                        .vIsRegistered = valDB(rstDBReader("isRegistered"), 0) <> 0
                        .vTryNCount = valDB(rstDBReader("tryNCount"), 0)
                        Try
                            .vLastUpdateTime = (rstDBReader("lastUpdateTime").ToString)
                        Catch ex As Exception
                        End Try

                        Try
                            .vAddTime = CDate(rstDBReader("addTime").ToString)
                        Catch ex As Exception
                        End Try

                        .vTerminalNo = valDB(rstDBReader("terminalNo"), 0)
                        .vTerminalSettingXml = rstDBReader("terminalSettingXml").ToString
                    End With
                    result1.Add(listDeviceLicense)
                End While

                rstDBReader.Close()

            Catch ex As Exception
                ' On any error the partly built list is replaced by an empty one, so this method
                ' never returns a truncated list; an empty list can mean either no matching rows
                ' or a failure.
                result1 = New List(Of deviceLicense)
                displayError(ex, errorType.sql, True, "", True)

            Finally
                If cnnStatus = ConnectionState.Closed Then
                    rstDBConnect.Close()
                End If
            End Try
        End With
        Return result1
    End Function
    ''' <summary>
    ''' delete device
    ''' </summary>
    ''' <param name="initID">input Id</param>
    ''' <returns>true if success else false</returns>
    Public Function deleteDeviceLicense(ByVal initID As String) As Boolean
        Dim rstDBConnect = DBfactory.CreateConnection()
        rstDBConnect.ConnectionString = rstConString
        Dim rstDBCommand As Common.DbCommand = rstDBConnect.CreateCommand()
        Dim sql As New StringBuilder
        ' True only when exactly one row is deleted; an unknown ID deletes nothing and returns
        ' False.
        Dim isSuccess As Boolean = False

        With rstDBCommand
            .Connection = rstDBConnect
            .CommandType = CommandType.Text
            sql.AppendLine("DELETE FROM [deviceLicense] WHERE ID = ? ")
            cmdParameterAdd("@ID", DbType.String, initID, rstDBCommand)

            .CommandText = sql.ToString
            Dim cnnStatus As ConnectionState = rstDBConnect.State
            Try
                If rstDBConnect.State = ConnectionState.Closed Then
                    rstDBConnect.Open()
                End If
                qualifyParameterDBCommand(rstDBCommand)
                Dim isQuerySuccess As Integer = .ExecuteNonQuery
                If isQuerySuccess = 1 Then
                    isSuccess = True
                Else
                    isSuccess = False
                End If
            Catch ex As Exception
                isSuccess = False
                displayError(ex, errorType.sql, False, "", False)

            Finally
                If cnnStatus = ConnectionState.Closed Then
                    rstDBConnect.Close()
                End If
            End Try
        End With
        Return isSuccess
    End Function
#End Region

#Region "queue Report"


    ''' <summary>
    ''' Removes rows from autoGenerateIngredientReport on the invConString database whose
    ''' lastUpdateTime is strictly earlier than initBeforeTime, so a row stamped exactly at that
    ''' time is kept.
    ''' </summary>
    Public Function deletedAllEmailReport(ByVal initBeforeTime As Date) As Boolean
        Dim success As Boolean
        Dim invDBConnect = DBfactory.CreateConnection()
        invDBConnect.ConnectionString = invConString
        Dim invDBCommand As Common.DbCommand = invDBConnect.CreateCommand()


        With invDBCommand
            .Connection = invDBConnect
            .CommandType = CommandType.Text

            .CommandText = "DELETE FROM [autoGenerateIngredientReport] WHERE [lastUpdateTime] < ? "
            cmdParameterAdd("@lastUpdateTime", DbType.DateTime, initBeforeTime, invDBCommand)

            Dim cnnStatus As ConnectionState = invDBConnect.State
            Try
                If invDBConnect.State = ConnectionState.Closed Then
                    invDBConnect.Open()
                End If

                qualifyParameterDBCommand(invDBCommand)
                .ExecuteNonQuery()
                ' The affected-row count is ignored, so deleting nothing still returns True; only
                ' an exception gives False.
                success = True

            Catch ex As Exception
                success = False
                displayError(ex, errorType.sql, False, "", True)

            Finally
                If cnnStatus = ConnectionState.Closed Then
                    invDBConnect.Close()
                End If
            End Try

        End With

        Return success
    End Function


#End Region

#Region "CreditBatch"

    ''' <summary>
    ''' Inserts one creditBatch row on the trnConString database and writes all thirteen columns
    ''' including ID, so the caller supplies the key; initIsShowMsg is passed through to
    ''' displayError if the insert fails.
    ''' </summary>
    Public Function addNewCreditBatch(ByVal initBatchCredit As creditBatch, Optional ByVal initIsShowMsg As Boolean = True) As Boolean
        Dim trnDBConnection = DBfactory.CreateConnection
        trnDBConnection.ConnectionString = trnConString
        Dim trnDBCommand As Common.DbCommand = trnDBConnection.CreateCommand
        Dim sql As New StringBuilder
        Dim isSuccess As Boolean = False
        With trnDBCommand
            .Connection = trnDBConnection
            .CommandType = CommandType.Text

            sql.AppendLine(" INSERT INTO [creditBatch]")
            sql.AppendLine(" ([ID]")
            sql.AppendLine(" ,[batchTime]")
            sql.AppendLine(" ,[totalBatchAmount]")
            sql.AppendLine(" ,[xmlSerialization]")
            sql.AppendLine(" ,[serverListTransactionDetail]")
            sql.AppendLine(" ,[message]")
            sql.AppendLine(" ,[operatorID]")
            sql.AppendLine(" ,[operatorName]")
            sql.AppendLine(" ,[storeID]")
            sql.AppendLine(" ,[lastUpdateTime]")
            sql.AppendLine(" ,[sychroTime]")
            sql.AppendLine(" ,[xmlSetting],[terminalNo])")
            ' Thirteen ? marks, one per listed column, bound by the thirteen parameters below in
            ' the same column order.
            sql.AppendLine(" VALUES (?,?,?,?,?,?,?,?,?,?,?,?,?)")


            With initBatchCredit
                cmdParameterAdd("@ID", DbType.String, .vID, trnDBCommand)
                cmdParameterAdd("@batchTime", DbType.DateTime, .vBatchTime, trnDBCommand)
                cmdParameterAdd("@totalBatchAmount", DbType.Double, .vTotalBatchAmount, trnDBCommand)
                cmdParameterAdd("@xmlSerialization", DbType.String, .vXmlSerialization, trnDBCommand)
                cmdParameterAdd("@serverListTransactionDetail", DbType.String, .vServerListTransactionDetail, trnDBCommand)
                cmdParameterAdd("@message", DbType.String, .vMessage, trnDBCommand)
                cmdParameterAdd("@operatorID", DbType.String, .vOperatorID, trnDBCommand)
                cmdParameterAdd("@operatorName", DbType.String, .vOperatorName, trnDBCommand)
                cmdParameterAdd("@storeID", DbType.String, .vStoreID, trnDBCommand)
                cmdParameterAdd("@lastUpdateTime", DbType.DateTime, .vLastUpdateTime, trnDBCommand)
                cmdParameterAdd("@sychroTime", DbType.DateTime, .vSychroTime, trnDBCommand)
                cmdParameterAdd("@xmlSetting", DbType.String, .vXmlSetting, trnDBCommand)
                cmdParameterAdd("@terminalNo", DbType.Int32, .vTerminalNo, trnDBCommand)
            End With

            .CommandText = sql.ToString
            Dim cnnStatus As ConnectionState = trnDBConnection.State
            Try
                If trnDBConnection.State = ConnectionState.Closed Then
                    trnDBConnection.Open()
                End If
                qualifyParameterDBCommand(trnDBCommand)
                Dim rowsAffected As Integer = .ExecuteNonQuery
                ' Success requires exactly one inserted row; any other count, or an exception,
                ' returns False.
                If rowsAffected = 1 Then
                    isSuccess = True
                Else
                    isSuccess = False
                End If
            Catch ex As Exception
                isSuccess = False
                displayError(ex, errorType.sql, initIsShowMsg, "", True)
            Finally
                If cnnStatus = ConnectionState.Closed Then
                    trnDBConnection.Close()
                End If
            End Try
        End With
        Return isSuccess

    End Function
    ''' <summary>
    ''' Rewrites a batch row by ID. sychroTime is not in the SET list, so an update keeps the stored
    ''' sychroTime value and ignores vSychroTime on the object.
    ''' </summary>
    Public Function updateCreditBatch(ByVal initBatchCredit As creditBatch, Optional ByVal initIsShowMsg As Boolean = True) As Boolean
        Dim trnDBConnection = DBfactory.CreateConnection
        trnDBConnection.ConnectionString = trnConString
        Dim trnDBCommand As Common.DbCommand = trnDBConnection.CreateCommand
        Dim sql As New StringBuilder
        Dim isSuccess As Boolean = False
        With trnDBCommand
            .Connection = trnDBConnection
            .CommandType = CommandType.Text

            sql.AppendLine(" UPDATE [creditBatch]")
            sql.AppendLine(" SET [batchTime] = ?")
            sql.AppendLine(" ,[totalBatchAmount] = ?")
            sql.AppendLine(" ,[xmlSerialization] = ?")
            sql.AppendLine(" ,[serverListTransactionDetail] = ?")
            sql.AppendLine(" ,[message] = ?")
            sql.AppendLine(" ,[operatorID] = ?")
            sql.AppendLine(" ,[operatorName] = ?")
            sql.AppendLine(" ,[storeID] = ?")
            sql.AppendLine(" ,[lastUpdateTime] = ?")
            sql.AppendLine(" ,[xmlSetting] = ?")
            sql.AppendLine(" ,[terminalNo] = ?")
            sql.AppendLine(" WHERE ID = ?")

            With initBatchCredit
                cmdParameterAdd("@batchTime", DbType.DateTime, .vBatchTime, trnDBCommand)
                cmdParameterAdd("@totalBatchAmount", DbType.Double, .vTotalBatchAmount, trnDBCommand)
                cmdParameterAdd("@xmlSerialization", DbType.String, .vXmlSerialization, trnDBCommand)
                cmdParameterAdd("@serverListTransactionDetail", DbType.String, .vServerListTransactionDetail, trnDBCommand)
                cmdParameterAdd("@message", DbType.String, .vMessage, trnDBCommand)
                cmdParameterAdd("@operatorID", DbType.String, .vOperatorID, trnDBCommand)
                cmdParameterAdd("@operatorName", DbType.String, .vOperatorName, trnDBCommand)
                cmdParameterAdd("@storeID", DbType.String, .vStoreID, trnDBCommand)
                cmdParameterAdd("@lastUpdateTime", DbType.DateTime, .vLastUpdateTime, trnDBCommand)
                cmdParameterAdd("@xmlSetting", DbType.String, .vXmlSetting, trnDBCommand)
                cmdParameterAdd("@terminalNo", DbType.Int32, .vTerminalNo, trnDBCommand)
                ' ID comes last to match the WHERE mark that follows the eleven SET values.
                cmdParameterAdd("@ID", DbType.String, .vID, trnDBCommand)
            End With

            .CommandText = sql.ToString
            Dim cnnStatus As ConnectionState = trnDBConnection.State
            Try
                If trnDBConnection.State = ConnectionState.Closed Then
                    trnDBConnection.Open()
                End If
                qualifyParameterDBCommand(trnDBCommand)
                Dim rowsAffected As Integer = .ExecuteNonQuery
                ' Zero rows, meaning no batch has that ID, returns False.
                If rowsAffected = 1 Then
                    isSuccess = True
                Else
                    isSuccess = False
                End If
            Catch ex As Exception
                isSuccess = False
                displayError(ex, errorType.sql, initIsShowMsg, "", True)
            Finally
                If cnnStatus = ConnectionState.Closed Then
                    trnDBConnection.Close()
                End If
            End Try
        End With
        Return isSuccess

    End Function

    Public Function getCreditBatch(ByVal initID As String, Optional ByVal initIsShowMsg As Boolean = True) As creditBatch
        Dim trnDBConnection = DBfactory.CreateConnection
        trnDBConnection.ConnectionString = trnConString
        Dim trnDBcommand As Common.DbCommand = trnDBConnection.CreateCommand
        Dim trnDBReader As Common.DbDataReader
        ' Returned unchanged when no row matches, so a missing ID gives a default creditBatch
        ' rather than Nothing.
        Dim result As New creditBatch

        With trnDBcommand
            .Connection = trnDBConnection
            .CommandType = CommandType.Text

            .CommandText = "SELECT *  FROM [creditBatch] where ID = ?"
            cmdParameterAdd("@ID", DbType.String, initID, trnDBcommand)
            Dim cnnStatus As ConnectionState = trnDBConnection.State
            Try
                If trnDBConnection.State = ConnectionState.Closed Then
                    trnDBConnection.Open()
                End If

                qualifyParameterDBCommand(trnDBcommand)
                trnDBReader = .ExecuteReader(CommandBehavior.Default)
                While trnDBReader.Read
                    ' The same result object is filled for every row read, unlike
                    ' getListCreditBatch, which creates one per row; if several rows matched,
                    ' later rows would overwrite the earlier fields.
                    With result
                        .vID = trnDBReader("ID").ToString
                        Try
                            ' CDate is applied to the raw value, not its text, so a NULL batchTime
                            ' throws and the inner Catch leaves the field at its default.
                            .vBatchTime = CDate(trnDBReader("batchTime"))
                        Catch ex As Exception

                        End Try

                        ' Numeric columns go through valDB with 0 as its second argument, while
                        ' text columns use ToString and so become empty strings when NULL.
                        .vTotalBatchAmount = valDB(trnDBReader("totalBatchAmount"), 0)
                        .vXmlSerialization = trnDBReader("xmlSerialization").ToString
                        .vServerListTransactionDetail = trnDBReader("serverListTransactionDetail").ToString
                        .vMessage = trnDBReader("message").ToString
                        .vOperatorID = trnDBReader("operatorID").ToString
                        .vOperatorName = trnDBReader("operatorName").ToString
                        .vStoreID = trnDBReader("storeID").ToString
                        Try
                            .vLastUpdateTime = CDate(trnDBReader("lastUpdateTime"))
                        Catch ex As Exception
                        End Try

                        Try
                            .vSychroTime = CDate((trnDBReader("sychroTime")))
                        Catch ex As Exception
                        End Try

                        .vXmlSetting = trnDBReader("xmlSetting").ToString
                        .vTerminalNo = valDB(trnDBReader("terminalNo"), 0)
                    End With
                End While
                trnDBReader.Close()

            Catch ex As Exception
                ' After a failure the partly filled result is still returned, and initIsShowMsg is
                ' passed to displayError in two argument positions.
                displayError(ex, errorType.sql, initIsShowMsg, "", initIsShowMsg)
            Finally
                If cnnStatus = ConnectionState.Closed Then
                    trnDBConnection.Close()
                End If
            End Try
        End With
        Return result
    End Function
    ''' <summary>
    ''' get list CreditBatch by date
    ''' </summary>
    ''' <param name="initStartTime">start time</param>
    ''' <param name="initStopTime">end time</param>
    Public Function getListCreditBatch(ByVal initStartTime As Date, ByVal initStopTime As Date, Optional ByVal initTerminalNo As Integer = -1) As List(Of creditBatch)
        ' An initTerminalNo of -1 means no terminal filter is applied.
        Dim trnDBConnection = DBfactory.CreateConnection
        trnDBConnection.ConnectionString = trnConString
        Dim trnDBcommand As Common.DbCommand = trnDBConnection.CreateCommand
        Dim trnDBReader As Common.DbDataReader
        Dim result As New creditBatch
        Dim result1 As New List(Of creditBatch)
        With trnDBcommand
            .Connection = trnDBConnection
            .CommandType = CommandType.Text
            ' BETWEEN includes both ends; for example, a start of 08:00 and a stop of 17:00 on the
            ' same day return batches stamped exactly 08:00 and 17:00 as well as those in between.
            .CommandText = "SELECT *  FROM [creditBatch] where batchTime between ? and  ? "
            cmdParameterAdd("@batchTime", DbType.DateTime, initStartTime, trnDBcommand)
            cmdParameterAdd("@batchTime1", DbType.DateTime, initStopTime, trnDBcommand)
            ' The terminal condition is appended after the time range, and its parameter is added
            ' after the two time parameters, keeping the ? order and the parameter order aligned.
            If initTerminalNo <> -1 Then
                .CommandText &= " and terminalNo = ?"
                cmdParameterAdd("@terminalNo", DbType.Int32, initTerminalNo, trnDBcommand)
            End If

            Dim cnnStatus As ConnectionState = trnDBConnection.State
            Try
                If trnDBConnection.State = ConnectionState.Closed Then
                    trnDBConnection.Open()
                End If
                qualifyParameterDBCommand(trnDBcommand)
                trnDBReader = .ExecuteReader(CommandBehavior.Default)
                While trnDBReader.Read
                    ' A new creditBatch per row keeps the list entries independent; the instance
                    ' created at the declaration is discarded.
                    result = New creditBatch
                    With result
                        .vID = trnDBReader("ID").ToString
                        Try
                            .vBatchTime = CDate(trnDBReader("batchTime"))
                        Catch ex As Exception

                        End Try

                        .vTotalBatchAmount = valDB(trnDBReader("totalBatchAmount"), 0)
                        .vXmlSerialization = trnDBReader("xmlSerialization").ToString
                        .vServerListTransactionDetail = trnDBReader("serverListTransactionDetail").ToString
                        .vMessage = trnDBReader("message").ToString
                        .vOperatorID = trnDBReader("operatorID").ToString
                        .vOperatorName = trnDBReader("operatorName").ToString
                        .vStoreID = trnDBReader("storeID").ToString
                        Try
                            .vLastUpdateTime = CDate(trnDBReader("lastUpdateTime"))
                        Catch ex As Exception
                        End Try

                        Try
                            .vSychroTime = CDate(trnDBReader("sychroTime"))
                        Catch ex As Exception
                        End Try

                        .vXmlSetting = trnDBReader("xmlSetting").ToString
                        .vTerminalNo = valDB(trnDBReader("terminalNo"), 0)
                    End With
                    result1.Add(result)
                End While
                trnDBReader.Close()

            Catch ex As Exception
                ' Unlike getListDeviceLicense, the list is not reset on error, so rows read before
                ' a failure are still returned.
                displayError(ex, errorType.sql, True, "", True)
            Finally
                If cnnStatus = ConnectionState.Closed Then
                    trnDBConnection.Close()
                End If
            End Try
        End With
        Return result1
    End Function

    ''' <summary>
    ''' Deletes batches whose batchTime is strictly before initBeforeTime; a batch stamped exactly
    ''' at that time is kept.
    ''' </summary>
    Public Function deleteAllCreditBatch(ByVal initBeforeTime As Date, Optional ByVal initIsShowMsg As Boolean = True) As Boolean
        Dim trnDBConnection = DBfactory.CreateConnection
        trnDBConnection.ConnectionString = trnConString
        Dim trnDBCommand As Common.DbCommand = trnDBConnection.CreateCommand
        Dim sql As New StringBuilder
        Dim isSuccess As Boolean = False
        With trnDBCommand
            .Connection = trnDBConnection
            .CommandType = CommandType.Text
            ' Written as database.schema.table, so on SQL Server it names transactionPos
            ' explicitly instead of relying on the database trnConString opens; the other
            ' creditBatch queries use the bare table name.
            sql.AppendLine("DELETE FROM [transactionPos].[dbo].[creditBatch] WHERE  [batchTime] < ? ")
            cmdParameterAdd("@batchTime", DbType.DateTime, initBeforeTime, trnDBCommand)
            .CommandText = sql.ToString
            Dim cnnStatus As ConnectionState = trnDBConnection.State
            Try
                If trnDBConnection.State = ConnectionState.Closed Then
                    trnDBConnection.Open()
                End If
                qualifyParameterDBCommand(trnDBCommand)
                .ExecuteNonQuery()
                ' As in deletedAllEmailReport, the number of removed rows is ignored, so the
                ' method returns True whenever the statement runs without an exception.
                isSuccess = True
            Catch ex As Exception
                isSuccess = False
                displayError(ex, errorType.sql, initIsShowMsg, "", True)
            Finally
                If cnnStatus = ConnectionState.Closed Then
                    trnDBConnection.Close()
                End If
            End Try
        End With
        Return isSuccess
    End Function

#End Region


End Class

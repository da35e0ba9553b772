Imports System.Data.Common
Imports System.Text

Partial Public Class dbService
#Region "Database"

    ''' <summary>
    ''' Builds and runs one UPDATE on a table of the transactionPos database from a mySqlCommandText
    ''' description. Its field lists (vFieldName, vFieldType, vFieldValue) and its ID lists
    ''' (vIDName, vIDType, vIDValue) must be index-aligned. Returns True only when exactly one row
    ''' is changed; zero rows, several rows or an exception give False.
    ''' </summary>
    Public Function updateTransactionDB(ByVal initCommandText As mySqlCommandText) As Boolean
        Dim connection As DbConnection = DBfactory.CreateConnection()
        connection.ConnectionString = trnConString
        Dim command As DbCommand = connection.CreateCommand()
        Dim sql As String = ""
        Dim sql1 As String = ""
        Dim sql2 As String = ""
        Dim result As Boolean
        With initCommandText
            ' Names are wrapped in brackets and any ] inside them is doubled, so a name like a]b
            ' becomes [a]]b] and cannot close the identifier early.
            sql = "UPDATE [transactionPos].[dbo].[" + .vTableName.Replace("]", "]]") + "] SET "
            ' Example: fields Price and Qty with ID OrderID give SET [Price] = ? ,[Qty] = ?
            ' followed by where [OrderID] = ? ; only the last field gets no trailing comma.
            For i = 0 To .vFieldName.Count - 1
                If .vFieldName.Count - 1 = 0 Or i = .vFieldName.Count - 1 Then
                    sql1 = sql1 + "[" + .vFieldName(i).Replace("]", "]]") + "] = ?"
                Else
                    sql1 = sql1 + "[" + .vFieldName(i).Replace("]", "]]") + "] = ? ,"
                End If
                ' Each parameter is added in the same loop step that writes its placeholder, so
                ' field values bind first and ID values after them, in the order the ? marks
                ' appear.
                Me.cmdParameterAdd("@" + .vFieldName(i), .vFieldType(i), .vFieldValue(i), command)
            Next
            ' With an empty ID list no WHERE clause is written and the statement targets every row
            ' of the table.
            For i = 0 To .vIDName.Count - 1
                If i = 0 Then
                    sql2 = sql2 + " where [" + .vIDName(i).Replace("]", "]]") + "] = ? "
                Else
                    sql2 = sql2 + "and [" + .vIDName(i).Replace("]", "]]") + "] = ? "
                End If
                Me.cmdParameterAdd("@" + .vIDName(i), .vIDType(i), .vIDValue(i), command)
            Next
        End With
        command.Connection = connection
        command.CommandType = System.Data.CommandType.Text
        command.CommandText = sql + sql1 + sql2
        Dim previousConnectionState As ConnectionState = connection.State
        Try

            If connection.State = ConnectionState.Closed Then
                connection.Open()
            End If

            Me.qualifyParameterDBCommand(command)

            If command.ExecuteNonQuery = 1 Then
                result = True
            Else
                result = False
            End If
        Catch ex As Exception
            ' On an exception result keeps its default value False.
            Me.displayError(ex, defineVariable.errorType.sql, True, "", True)
        Finally
            If previousConnectionState = ConnectionState.Closed Then
                connection.Close()
            End If
        End Try
        Return result
    End Function

    ''' <summary>
    ''' Writes the language, shrink, colour, font size and note settings onto every printer row
    ''' whose deviceName matches, stamping lastUpdateTime with the server time from posCommonApi.
    ''' Returns True whenever the statement runs, even if no row matched, and False after an
    ''' exception.
    ''' </summary>
    Public Function updateMultiPrinterByDeviceName(ByVal initPrinterInfo As printerInfo) As Boolean
        Dim command As System.Data.Common.DbCommand
        Dim connection As System.Data.Common.DbConnection
        Dim myQuery As New System.Text.StringBuilder
        connection = DBfactory.CreateConnection

        connection.ConnectionString = rstConString
        command = connection.CreateCommand

        command.CommandType = CommandType.Text
        command.Connection = connection

        myQuery.Append("UPDATE printer")
        myQuery.Append(" SET language = ?, shrinkX = ?,isColor = ?,intFontSize = ?,lastUpdateTime = ? ,xmlNote = ? ")
        myQuery.Append(" WHERE deviceName = ?")
        ' The seven parameters follow the seven ? marks: the six SET values in column order, then
        ' deviceName for the WHERE clause.
        Me.cmdParameterAdd("@language", DbType.Int32, initPrinterInfo.vLanguage, command)
        Me.cmdParameterAdd("@shrinkX", DbType.Int32, initPrinterInfo.vShrinkX, command)
        Me.cmdParameterAdd("@isColor", DbType.Boolean, initPrinterInfo.vIsColor, command)
        Me.cmdParameterAdd("@intFontSize", DbType.Int32, initPrinterInfo.vIntFontSize, command)
        Me.cmdParameterAdd("@lastUpdateTime", DbType.DateTime, posCommonApi.getServerTime(), command)
        Me.cmdParameterAdd("@xmlNote", DbType.String, initPrinterInfo.vXmlNote, command)
        Me.cmdParameterAdd("@deviceName", DbType.String, initPrinterInfo.vDeviceName, command)
        command.CommandText = myQuery.ToString
        Dim previousConnectionState As ConnectionState = connection.State
        Try
            If connection.State = ConnectionState.Closed Then
                connection.Open()
            End If
            Me.qualifyParameterDBCommand(command)

            command.ExecuteNonQuery()
            updateMultiPrinterByDeviceName = True
        Catch ex As Exception

            updateMultiPrinterByDeviceName = False
            displayError(ex, defineVariable.errorType.sql, True, "", True)
        Finally
            If previousConnectionState = ConnectionState.Closed Then
                connection.Close()
            End If
        End Try
    End Function

    ''' <summary>
    ''' Marks orders as closed out with the given ID and date. A terminal number of -1 closes out
    ''' across all terminals through the isClosedOutAll, closedOutIDAll and closedOutDateAll
    ''' columns. Any other number uses the isClosedOut, closedOutID and closedOutDate columns and
    ''' touches only rows of that terminal.
    ''' </summary>
    Public Function setOrderCloseOut(initCloseOutID As String, initTerminalNo As Integer, initClosedOutDate As Date) As Boolean
        Dim command As System.Data.Common.DbCommand
        Dim connection As System.Data.Common.DbConnection
        Dim myQuery As New System.Text.StringBuilder
        connection = DBfactory.CreateConnection

        connection.ConnectionString = trnConString
        command = connection.CreateCommand

        command.CommandType = CommandType.Text
        command.Connection = connection
        If initTerminalNo = -1 Then
            myQuery.AppendLine(" UPDATE [order]")
            myQuery.AppendLine("    SET isClosedOutAll = ?")
            myQuery.AppendLine("       ,closedOutIDAll = ?")
            myQuery.AppendLine(" " & vbTab & "  ,closedOutDateAll = ?")
            ' The flag comparison skips orders already closed out, so their earlier close-out ID
            ' and date are kept; a NULL flag also fails the <> test in SQL, so such rows stay
            ' unchanged.
            myQuery.AppendLine("  WHERE isClosedOutAll <> ? ")
            Me.cmdParameterAdd("@isCloseOutAll", DbType.Boolean, True, command)
            Me.cmdParameterAdd("@closedOutIDAll", DbType.String, initCloseOutID, command)
            Me.cmdParameterAdd("@closedOutDateAll", DbType.DateTime, initClosedOutDate, command)
            ' The same True value is bound twice, once for the SET and once for the WHERE test,
            ' because each ? takes its own parameter.
            Me.cmdParameterAdd("@isCloseOutAll1", DbType.Boolean, True, command)
        Else
            myQuery.AppendLine(" UPDATE [order]")
            myQuery.AppendLine("    SET isClosedOut = ?")
            myQuery.AppendLine("       ,closedOutID = ?")
            myQuery.AppendLine(" " & vbTab & "  ,closedOutDate = ?")
            myQuery.AppendLine("  WHERE terminalNo = ? and isClosedOut <> ? ")
            Me.cmdParameterAdd("@isCloseOut", DbType.Boolean, True, command)
            Me.cmdParameterAdd("@closedOutID", DbType.String, initCloseOutID, command)
            Me.cmdParameterAdd("@closedOutDate", DbType.DateTime, initClosedOutDate, command)
            ' terminalNo is added before the second flag to match the WHERE order terminalNo = ?
            ' and isClosedOut <> ?.
            Me.cmdParameterAdd("@terminalNo", DbType.Int32, initTerminalNo, command)
            Me.cmdParameterAdd("@isCloseOut2", DbType.Boolean, True, command)
        End If
        command.CommandText = myQuery.ToString
        Dim previousConnectionState As ConnectionState = connection.State
        Try
            If connection.State = ConnectionState.Closed Then
                connection.Open()
            End If
            Me.qualifyParameterDBCommand(command)

            ' The number of affected orders is not checked; a run that finds nothing left to close
            ' still returns True.
            command.ExecuteNonQuery()
            setOrderCloseOut = True
        Catch ex As Exception

            setOrderCloseOut = False
            displayError(ex, defineVariable.errorType.sql, True, "", True)
        Finally
            If previousConnectionState = ConnectionState.Closed Then
                connection.Close()
            End If
        End Try
    End Function

    ''' <summary>
    ''' Checks the customer database for a block-listed customer at the same address. Returns 1 when
    ''' at least one matching row exists and 0 when none does, the Integer default since nothing is
    ''' assigned. Returns -2 after an exception.
    ''' </summary>
    Public Function isCustomerAddressBlock(ByVal initCustomerInfo As customerInfo) As Integer
        Dim command As DbCommand
        Dim connection As DbConnection
        Dim cusInfo As New customerInfo
        connection = DBfactory.CreateConnection
        connection.ConnectionString = cusConString
        command = connection.CreateCommand
        command.Connection = connection
        command.CommandType = CommandType.Text
        ' Street number and street name are joined with one space in SQL and compared with the
        ' same join built in code, so 12 and Main St match the text 12 Main St; the apartment
        ' number must also be equal.
        command.CommandText = "SELECT customerID FROM customerInfo where isBlockList= ?  and streetNumber + ' ' + streetName = ? and  apartmentNo = ?"
        Me.cmdParameterAdd("@isBlockList", DbType.Boolean, True, command)
        Me.cmdParameterAdd("@streetNumberAndStreetName", DbType.String, initCustomerInfo.vStreetNumber & " " & initCustomerInfo.vStreetName, command)
        Me.cmdParameterAdd("@apartmentNo", DbType.String, initCustomerInfo.vAptNo, command)
        Dim mPhoneReader As DbDataReader
        Dim previousConnectionState As ConnectionState = connection.State
        Try
            If connection.State = ConnectionState.Closed Then
                connection.Open()
            End If
            Me.qualifyParameterDBCommand(command)
            mPhoneReader = command.ExecuteReader(CommandBehavior.Default)
            ' Only the existence of a row matters; every row read sets the same value 1.
            While mPhoneReader.Read
                isCustomerAddressBlock = 1
            End While
            mPhoneReader.Close()
        Catch ex As Exception

            isCustomerAddressBlock = -2
            displayError(ex, defineVariable.errorType.sql, False, "", True)
        Finally
            If previousConnectionState = ConnectionState.Closed Then
                connection.Close()
            End If

        End Try
    End Function

    ''' <summary>
    ''' Sets or clears the block-list flag of one customer by ID. Returns True when at least one row
    ''' was updated, and False when no customer has that ID or the statement fails.
    ''' </summary>
    Public Function updateCustomerBlockList(ByVal initCustomerID As String,
                                            ByVal initIsBlockList As Boolean) As Boolean
        updateCustomerBlockList = False
        Dim command As System.Data.Common.DbCommand
        Dim connection As System.Data.Common.DbConnection
        connection = DBfactory.CreateConnection

        connection.ConnectionString = cusConString
        command = connection.CreateCommand

        command.Connection = connection
        command.CommandType = CommandType.Text
        command.CommandText = "UPDATE customerInfo SET isBlockList = ? " &
                              " WHERE customerID = ? "
        Me.cmdParameterAdd("@isBlockList", DbType.Boolean, initIsBlockList, command)
        Me.cmdParameterAdd("@customerID", DbType.String, initCustomerID, command)
        Dim previousConnectionState As ConnectionState = connection.State
        Try
            If connection.State = ConnectionState.Closed Then
                connection.Open()
            End If
            Me.qualifyParameterDBCommand(command)
            If command.ExecuteNonQuery = 0 Then
                updateCustomerBlockList = False
            Else
                updateCustomerBlockList = True
            End If

        Catch ex As Exception

            displayError(ex, defineVariable.errorType.sql, True, "", True)
        Finally
            If previousConnectionState = ConnectionState.Closed Then
                connection.Close()
            End If
        End Try
    End Function

    ''' <summary>
    ''' Totals order sales over a date range as a lunch sum and a dinner sum, using two single-row
    ''' subqueries over [order] placed side by side. The list therefore normally holds one
    ''' returnData with vLunchTotal and vDinnerTotal. Void orders are always excluded. Terminal,
    ''' employee, store, order status and an extra raw SQL condition are optional filters, each
    ''' applied to both subqueries.
    ''' </summary>
    Public Function getTotalOrderSaleReportByTimeSession(ByVal initStartTime As Date,
                                           ByVal initStopTime As Date,
                                           Optional ByVal initTerminalNo As Integer = -1,
                                           Optional ByVal initEmployeeID As String = "",
                                           Optional ByVal initStoreID As String = "",
                                           Optional ByVal initOrdersStatus As String = "",
                                           Optional ByVal initIsShowMsg As Boolean = True,
                                           Optional ByVal initClause As String = "") As List(Of returnData)
        Dim connection As DbConnection = DBfactory.CreateConnection()
        connection.ConnectionString = trnConString
        Dim command As DbCommand = connection.CreateCommand()
        Dim reader As DbDataReader
        Dim sql As New StringBuilder()
        Dim result As New List(Of returnData)
        Dim bData As New returnData
        command.Connection = connection
        command.CommandType = System.Data.CommandType.Text
        ' globleReportSQLTimeOut sets how long this report query may run before the provider gives
        ' up on it.
        command.CommandTimeout = globleReportSQLTimeOut

        sql.Append(" select * from ( select Lunch.totalAmount as Lunch, Dinner.totalAmount as Dinner from ")
        sql.Append(" ( ")
        sql.Append("SELECT sum(total) as totalAmount ")
        sql.Append(" FROM [order]")
        ' Convert with style 112 turns checkInTime into its yyyymmdd date, and appending a time
        ' string builds a date-time on the order's own day. The lunch window runs from the opening
        ' time to the lunch time of that day, and the second BETWEEN keeps orders inside the
        ' requested range.
        sql.Append(" where checkInTime BETWEEN CONVERT(datetime, Convert(VARCHAR(8),checkInTime,112) + ' ' + ?) AND  CONVERT(datetime, Convert(VARCHAR(8),checkInTime,112) + ' ' + ?) and checkInTime BETWEEN ? AND ? ")
        sql.Append(" and orderStatus <> ? ")
        ' The ? marks are filled by position, so these optional conditions and the cmdParameterAdd
        ' blocks below must stay in the same order.
        If initTerminalNo <> -1 Then
            sql.Append(" and terminalNo = ?")
        End If
        If initEmployeeID <> "" Then
            sql.Append(" and initialOrderBy = ?")
        End If
        If initStoreID <> "" Then
            sql.Append(" and storeID = ?")
        End If
        ' Values for the lunch subquery are added in this order: opening time, lunch time, range
        ' start, range stop, the excluded status Void, then the optional terminal, employee and
        ' store values.
        Me.cmdParameterAdd("@checkInTime", DbType.String, posCommonApi.FormatDateTime(defineVariable.restaurant.vOpentTime, posCommonApi.DateFormat.ShortTime), command)
        Me.cmdParameterAdd("@checkInTime1", DbType.String, posCommonApi.FormatDateTime(defineVariable.restaurant.vLunchTime, posCommonApi.DateFormat.ShortTime), command)
        Me.cmdParameterAdd("@checkInTimeStart", DbType.DateTime, initStartTime, command)
        Me.cmdParameterAdd("@checkInTimeStop", DbType.DateTime, initStopTime, command)
        Me.cmdParameterAdd("@orderStatus", DbType.String, "Void", command)
        If initTerminalNo <> -1 Then
            Me.cmdParameterAdd("@terminalNo", DbType.Int32, initTerminalNo, command)
        End If
        If initEmployeeID <> "" Then
            Me.cmdParameterAdd("@initialOrderBy", DbType.String, initEmployeeID, command)
        End If
        If initStoreID <> "" Then
            Me.cmdParameterAdd("@storeID", DbType.String, initStoreID, command)
        End If
        ' The status condition is appended after the store condition, and its parameter likewise
        ' comes after the store parameter.
        If initOrdersStatus <> "" AndAlso initOrdersStatus <> "" Then
            sql.Append(" and orderStatus = ?")
            Me.cmdParameterAdd("@orderStatus2", DbType.String, initOrdersStatus, command)
        End If
        ' initClause is inserted as plain SQL with no parameters of its own, so any ? inside it
        ' would take a parameter meant for a later placeholder.
        If initClause <> "" Then
            sql.Append(" and " + initClause)
        End If
        sql.Append(" ) as Lunch ")
        sql.Append(" , ")
        sql.Append(" ( ")
        sql.Append("SELECT sum(total) as totalAmount ")
        sql.Append(" FROM [order]")
        ' The dinner window ends at the opening time on the following day through DATEADD.
        ' Example: opening 10:00 and lunch 15:00 count lunch from 10:00 to 15:00 and dinner from
        ' one second after 15:00 until 10:00 next morning.
        sql.Append(" where checkInTime BETWEEN CONVERT(datetime, Convert(VARCHAR(8),checkInTime,112) + ' ' + ?) AND  CONVERT(datetime, Convert(VARCHAR(8), DATEADD(day, 1 ,checkInTime),112) + ' ' + ?) and checkInTime BETWEEN ? AND ? ")
        sql.Append(" and orderStatus <> ? ")
        If initTerminalNo <> -1 Then
            sql.Append(" and terminalNo = ?")
        End If
        If initEmployeeID <> "" Then
            sql.Append(" and initialOrderBy = ?")
        End If
        If initStoreID <> "" Then
            sql.Append(" and storeID = ?")
        End If
        ' One second is added to the lunch time before formatting to start the dinner window, and
        ' the opening time now marks its end; the remaining values repeat the lunch order.
        Me.cmdParameterAdd("@checkInTime3", DbType.String, posCommonApi.FormatDateTime(posCommonApi.DateAdd(posCommonApi.DateInterval.Second, 1, defineVariable.restaurant.vLunchTime), posCommonApi.DateFormat.ShortTime), command)
        Me.cmdParameterAdd("@checkInTime4", DbType.String, posCommonApi.FormatDateTime(defineVariable.restaurant.vOpentTime, posCommonApi.DateFormat.ShortTime), command)
        Me.cmdParameterAdd("@checkInTimeStart2", DbType.DateTime, initStartTime, command)
        Me.cmdParameterAdd("@checkInTimeStop2", DbType.DateTime, initStopTime, command)
        Me.cmdParameterAdd("@orderStatus5", DbType.String, "Void", command)
        If initTerminalNo <> -1 Then
            Me.cmdParameterAdd("@terminalNo6", DbType.Int32, initTerminalNo, command)
        End If
        If initEmployeeID <> "" Then
            Me.cmdParameterAdd("@initialOrderBy7", DbType.String, initEmployeeID, command)
        End If
        If initStoreID <> "" Then
            Me.cmdParameterAdd("@storeID8", DbType.String, initStoreID, command)
        End If
        If initOrdersStatus <> "" AndAlso initOrdersStatus <> "" Then
            sql.Append(" and orderStatus = ?")
            Me.cmdParameterAdd("@orderStatus9", DbType.String, initOrdersStatus, command)
        End If
        If initClause <> "" Then
            sql.Append(" and " + initClause)
        End If
        sql.Append(" ) as Dinner ")
        ' The two derived tables are listed with a comma and no join condition, giving one row
        ' that carries both sums.
        sql.Append(" ) as x ")

        command.CommandText = sql.ToString
        Dim previousConnectionState As ConnectionState = connection.State
        Try
            If connection.State = ConnectionState.Closed Then
                connection.Open()
            End If
            Me.qualifyParameterDBCommand(command)
            reader = command.ExecuteReader(CommandBehavior.Default)
            While reader.Read
                bData = New returnData
                ' SUM over no matching orders yields NULL; both columns pass through valDB with 0
                ' as its second argument.
                bData.vLunchTotal = posCommonApi.valDB(reader("Lunch"), 0)
                bData.vDinnerTotal = posCommonApi.valDB(reader("Dinner"), 0)

                result.Add(bData)
            End While
            reader.Close()
        Catch ex As Exception
            ' After an error the list holds whatever rows were added before it, usually none.
            bData = New returnData
            displayError(ex, defineVariable.errorType.sql, initIsShowMsg, "", initIsShowMsg)
        Finally
            If previousConnectionState = ConnectionState.Closed Then
                connection.Close()
            End If
        End Try
        Return result
    End Function

    ''' <summary>
    ''' Deletes every gift card transaction whose invoiceTime is strictly earlier than the given
    ''' time, inside a database transaction that is committed on success and rolled back on any
    ''' error. Returns True after commit; otherwise it returns False, the default of the Boolean
    ''' result.
    ''' </summary>
    Public Function clearAllGiftCardTransaction(initBeforeStopTime As Date) As Boolean
        Dim connection As DbConnection = DBfactory.CreateConnection()
        connection.ConnectionString = gftConString

        Dim command As DbCommand = connection.CreateCommand()
        Dim trans As DbTransaction

        Dim sql As New StringBuilder()
        command.Connection = connection
        command.CommandType = System.Data.CommandType.Text
        ' A CommandTimeout of 0 lets the delete run without a time limit.
        command.CommandTimeout = 0
        Dim previousConnectionState As ConnectionState = connection.State
        ' The connection is opened and the transaction begun before the Try block, so a failure at
        ' either step is not handled here and reaches the caller.
        If connection.State = ConnectionState.Closed Then
            connection.Open()
        End If
        trans = connection.BeginTransaction()
        ' The command is tied to the transaction so the delete is committed or rolled back
        ' together with it.
        command.Transaction = trans
        Try
            command.Parameters.Clear()
            'Remove Transaction
            sql = New StringBuilder()
            sql.Append("DELETE FROM giftCardTranPos WHERE invoiceTime < ?")
            Me.cmdParameterAdd("@invoiceTime", DbType.DateTime, initBeforeStopTime, command)
            command.CommandText = sql.ToString
            Me.qualifyParameterDBCommand(command)
            command.ExecuteNonQuery()
            trans.Commit()
            clearAllGiftCardTransaction = True
        Catch ex As Exception
            trans.Rollback()
            displayError(ex, defineVariable.errorType.sql, True, "", True)
        Finally
            If previousConnectionState = ConnectionState.Closed Then
                connection.Close()
            End If
        End Try
    End Function

    ''' <summary>
    ''' Backs up one named database to initPath through backupDatabase. On failure it appends a line
    ''' naming the database to the ByRef initError text and returns False. Text already in initError
    ''' is kept, so a caller can collect messages over several calls.
    ''' </summary>
    Public Function backUpStoreInfomationDataBaseOnly(initPath As String, initDatabaseName As String, Optional ByRef initError As String = "") As Boolean
        Dim isError As Boolean = False
        Dim databaseName As String = initDatabaseName
        If Not backupDatabase(initPath, databaseName) Then
            initError = initError + "Fail to backup database: " + databaseName + vbNewLine
            isError = True
        End If
        Return Not isError
    End Function

    ''' <summary>
    ''' Reads system log entries whose actionTime lies in the given range, narrowed by the optional
    ''' terminal, employee, store, action and free-text filters; -1 and empty strings mean no
    ''' filter. Each row becomes one returnData, and an error returns an empty list.
    ''' </summary>
    Public Function getAllSystemLog(initStartTime As Date,
                                    initStopTime As Date,
                                    Optional ByVal initTerminalNo As Integer = -1,
                                    Optional ByVal initEmployeeID As String = "",
                                    Optional ByVal initStoreID As String = "",
                                    Optional ByVal initAction As String = "",
                                    Optional ByVal initSearchText As String = "") As List(Of returnData)
        Dim connection As DbConnection = DBfactory.CreateConnection()
        connection.ConnectionString = logConString

        Dim command As DbCommand = connection.CreateCommand()
        Dim reader As DbDataReader
        Dim iReturnData As New returnData
        Dim returnDataList As New List(Of returnData)
        Dim sql As New StringBuilder()
        command.Connection = connection
        command.CommandType = System.Data.CommandType.Text
        ' Each filter appends its condition and adds its parameter together, which keeps the ?
        ' marks and parameters in the same order.
        sql.Append("SELECT * FROM systemLog where actionTime between ? and ?")
        Me.cmdParameterAdd("@actionTime", DbType.DateTime, initStartTime, command)
        Me.cmdParameterAdd("@actionTime1", DbType.DateTime, initStopTime, command)
        If initTerminalNo <> -1 Then
            sql.Append(" and terminalNo = ?")
            Me.cmdParameterAdd("@terminalNo", DbType.Int32, initTerminalNo, command)
        End If
        If initEmployeeID <> "" Then
            sql.Append(" and employeeID = ?")
            Me.cmdParameterAdd("@employeeID", DbType.String, initEmployeeID, command)
        End If
        If initStoreID <> "" Then
            sql.Append(" and storeID = ?")
            Me.cmdParameterAdd("@storeID", DbType.String, initStoreID, command)
        End If
        If initSearchText <> "" Then
            ' Free text is wrapped in % on both sides and matched against both remark and action,
            ' so searching void finds it anywhere in either column; a % or _ in the text acts as a
            ' LIKE wildcard.
            sql.Append(" and (remark like ? or action like ?) ")
            Me.cmdParameterAdd("@remark", DbType.String, "%" + initSearchText + "%", command)
            Me.cmdParameterAdd("@action", DbType.String, "%" + initSearchText + "%", command)
        End If
        If initAction <> "" Then
            sql.Append(" and action like ? ")
            Me.cmdParameterAdd("@action2", DbType.String, "%" + initAction + "%", command)
        End If

        ' With an action filter the newest entries come first; otherwise entries are grouped by
        ' terminal and listed oldest first within each terminal.
        If initAction <> "" Then
            sql.Append(" order by actionTime DESC")
        Else
            sql.Append(" order by terminalNo,actionTime ASC")
        End If
        command.CommandText = sql.ToString
        Dim previousConnectionState As ConnectionState = connection.State
        Try
            If connection.State = ConnectionState.Closed Then
                connection.Open()
            End If
            Me.qualifyParameterDBCommand(command)
            reader = command.ExecuteReader(CommandBehavior.Default)
            While reader.Read
                iReturnData = New returnData
                With iReturnData
                    .vItemID = reader("ID").ToString
                    .vOrderID = reader("orderID").ToString
                    .vNameByID = reader("employeeID").ToString
                    ' type and actionTime are converted from their text form; a value that does
                    ' not convert raises an error that empties the whole result.
                    .vType = CInt(reader("type").ToString)
                    .vDescription = reader("action").ToString
                    .vComment = reader("remark").ToString
                    .vTime = CDate(reader("actionTime").ToString)
                    .vStoreID = reader("storeID").ToString
                    .vTerminalNo = CInt(posCommonApi.valDB(reader("terminalNo"), 0))
                    ' A missing or unconvertible lastUpdateTime is ignored and leaves the field at
                    ' its default, so this one column cannot abort the read.
                    Try
                        .vLastUpdateTime = CDate(reader("lastUpdateTime"))
                    Catch ex As Exception
                    End Try
                End With
                returnDataList.Add(iReturnData)
            End While
            reader.Close()
        Catch ex As Exception
            returnDataList = New List(Of returnData)
            displayError(ex, defineVariable.errorType.sql, True, "", True)
        Finally
            If previousConnectionState = ConnectionState.Closed Then
                connection.Close()
            End If
        End Try
        Return returnDataList
    End Function
    ''' <summary>
    ''' Reads order log entries in the given range, optionally filtered by text found in remark or
    ''' action, oldest first. Only ID, employee, time, remark and action are copied into each
    ''' returnData, and an error returns an empty list.
    ''' </summary>
    Public Function getAllOrderLog(initStartTime As Date,
                                    initStopTime As Date,
                                    Optional ByVal initSearchText As String = "") As List(Of returnData)
        Dim connection As DbConnection = DBfactory.CreateConnection()
        connection.ConnectionString = logConString

        Dim command As DbCommand = connection.CreateCommand()
        Dim reader As DbDataReader
        Dim sql As New StringBuilder()
        Dim vReturnData As New returnData
        Dim returnDataList As New List(Of returnData)
        command.Connection = connection
        command.CommandType = System.Data.CommandType.Text
        sql.Append("SELECT * FROM orderLog where actionTime between ? and ? ")
        Me.cmdParameterAdd("@actionTime", DbType.DateTime, initStartTime, command)
        Me.cmdParameterAdd("@actionTime1", DbType.DateTime, initStopTime, command)
        If initSearchText <> "" Then
            sql.Append(" and (remark like ? or action like ?) ")
            Me.cmdParameterAdd("@remark", DbType.String, "%" + initSearchText + "%", command)
            Me.cmdParameterAdd("@action", DbType.String, "%" + initSearchText + "%", command)
        End If
        sql.Append(" order by actionTime ASC ")
        command.CommandText = sql.ToString
        Dim previousConnectionState As ConnectionState = connection.State
        Try
            If connection.State = ConnectionState.Closed Then
                connection.Open()
            End If
            Me.qualifyParameterDBCommand(command)
            reader = command.ExecuteReader(CommandBehavior.Default)
            While reader.Read
                vReturnData = New returnData
                vReturnData.vItemID = reader("ID").ToString
                vReturnData.vNameByID = reader("employeeID").ToString
                vReturnData.vTime = CDate(reader("actionTime").ToString)
                vReturnData.vComment = reader("remark").ToString
                vReturnData.vDescription = reader("action").ToString
                returnDataList.Add(vReturnData)
            End While
            reader.Close()
        Catch ex As Exception
            returnDataList = New List(Of returnData)
            displayError(ex, defineVariable.errorType.sql, True, "", True)
        Finally
            If previousConnectionState = ConnectionState.Closed Then
                connection.Close()
            End If
        End Try
        Return returnDataList
    End Function

    ''' <summary>
    ''' Deletes customer records. Without a date, every row of customerInfo is removed. With a date,
    ''' only customers first seen on that date whose numOfComing is 0 are removed. Returns True when
    ''' the statement runs, and False after an error.
    ''' </summary>
    Public Function deleteAllCustomerInfo(Optional ByVal initFirstComingDate As Date = Nothing) As Boolean

        Dim command As DbCommand
        Dim connection As DbConnection

        Dim sql As New StringBuilder()
        connection = DBfactory.CreateConnection()

        connection.ConnectionString = cusConString
        command = connection.CreateCommand()

        command.CommandType = CommandType.Text
        command.Connection = connection

        sql.Append("DELETE FROM customerInfo ")
        ' Comparing a Date with Nothing compares it with the Date default value, so passing that
        ' value explicitly also takes the delete-all path.
        If initFirstComingDate <> Nothing Then
            sql.Append(" where firstComingDate = ? and numOfComing = 0 ")
            Me.cmdParameterAdd("@firstComingDate", DbType.String, initFirstComingDate, command)
        End If

        command.CommandText = sql.ToString
        Dim previousConnectionState As ConnectionState = connection.State
        Try

            If connection.State = ConnectionState.Closed Then
                connection.Open()
            End If

            Me.qualifyParameterDBCommand(command)

            command.ExecuteNonQuery()
            deleteAllCustomerInfo = True
        Catch ex As Exception
            displayError(ex, defineVariable.errorType.sql, True, "", True)
        Finally
            If previousConnectionState = ConnectionState.Closed Then
                connection.Close()
            End If
        End Try
    End Function
#End Region
End Class

Imports System.Text

Partial Public Class dbService


    ''' <summary>
    ''' Reads employeeLog rows whose actionTime lies in the inclusive range from initStartTime to
    ''' initStopTime, and returns them oldest first as posLog objects. Each optional filter applies
    ''' only when it differs from its sentinel: -1 for terminal and type, "" for employee and store.
    ''' On any failure it reports through displayError and returns an empty list, so an empty result
    ''' can mean either no matching rows or a failed query.
    ''' </summary>
    Public Function getAllEmployeeLogSummary(ByVal initStartTime As Date, ByVal initStopTime As Date, Optional ByVal initTerminalNo As Integer = -1, Optional ByVal initEmployeeID As String = "",
                                Optional ByVal initStoreID As String = "", Optional ByVal initType As Integer = -1) As List(Of posLog)

        ' A connection made fresh from the factory starts closed, so tmpConState below is Closed
        ' and the Finally block closes what this call opened.
        Dim DBCon As Common.DbConnection = DBfactory.CreateConnection
        DBCon.ConnectionString = logConString
        Dim DBCmd As Common.DbCommand = DBCon.CreateCommand
        Dim DBReader As Common.DbDataReader
        ' Placeholder only; the loop replaces it with a new posLog for each row, so every list
        ' entry is a distinct object.
        Dim objList As New posLog
        Dim returnData As New List(Of posLog)
        Dim strSQL As New System.Text.StringBuilder

        DBCmd.Connection = DBCon
        DBCmd.CommandType = CommandType.Text

        ' The ? markers are filled in the order parameters are added, so each optional filter
        ' appends its SQL text and its parameter together; moving one without the other would bind
        ' values to the wrong columns.
        strSQL.Append("SELECT  * FROM [employeeLog] where actionTime between ? and ?")
        cmdParameterAdd("@actionTime", DbType.DateTime, initStartTime, DBCmd)
        cmdParameterAdd("@actionTime1", DbType.DateTime, initStopTime, DBCmd)
        ' Example: passing only initTerminalNo = 3 yields "... between ? and ? and [terminalNo] =
        ' ? order by actionTime ASC" with three parameters: start, stop and 3.
        If initTerminalNo <> -1 Then
            strSQL.Append(" and [terminalNo] = ?")
            cmdParameterAdd("@terminalNo", DbType.Int32, initTerminalNo, DBCmd)
        End If
        If initEmployeeID <> "" Then
            strSQL.Append(" and [employeeID] = ?")
            cmdParameterAdd("@employeeID", DbType.String, initEmployeeID, DBCmd)
        End If
        If initStoreID <> "" Then
            strSQL.Append(" and [storeID] = ?")
            cmdParameterAdd("@storeID", DbType.String, initStoreID, DBCmd)
        End If
        If initType <> -1 Then
            strSQL.Append(" and [type] = ?")
            cmdParameterAdd("@type", DbType.Int32, initType, DBCmd)
        End If

        ' Must stay after every optional "and" clause, since the filters are appended to the end
        ' of the WHERE text.
        strSQL.Append(" order by actionTime ASC")

        DBCmd.CommandText = strSQL.ToString()
        ' Remembers whether the connection was already open, so the Finally block only closes a
        ' connection this method opened.
        Dim tmpConState As ConnectionState = DBCon.State
        Try
            If DBCon.State = ConnectionState.Closed Then
                DBCon.Open()
            End If
            ' Called after every parameter is added and just before execution, the same order
            ' every method here uses.
            qualifyParameterDBCommand(DBCmd)
            DBReader = DBCmd.ExecuteReader(CommandBehavior.Default)
            Do While DBReader.Read()
                objList = New posLog
                With objList
                    .vID = DBReader.Item("ID").ToString
                    .vOrderID = DBReader.Item("orderID").ToString
                    .vEmployeeID = DBReader.Item("employeeID").ToString
                    .vType = DBReader.Item("type").ToString
                    .vAction = DBReader.Item("action").ToString
                    .vRemark = DBReader.Item("remark").ToString
                    ' The value is turned into text and parsed back with CDate. A null actionTime
                    ' gives an empty string that CDate cannot parse. Because this line is outside
                    ' the inner Try, that ends the whole read and the method returns an empty
                    ' list.
                    .vActionTime = CDate(DBReader.Item("actionTime").ToString)
                    .vStoreID = DBReader.Item("storeID").ToString
                    .vTerminalNo = posCommonApi.valDB(DBReader.Item("terminalNo"), 0)
                    ' lastUpdateTime may be null. CDate on DBNull throws, and the empty Catch then
                    ' leaves vLastUpdateTime at whatever a new posLog holds, instead of dropping
                    ' the row.
                    Try
                        .vLastUpdateTime = CDate(DBReader.Item("lastUpdateTime"))
                    Catch ex As Exception

                    End Try

                End With
                returnData.Add(objList)
            Loop

            ' Reached only when every row has been read without error; the connection itself is
            ' handled in Finally.
            DBReader.Close()
        Catch ex As Exception
            ' Discards rows already read, so a partial result is never returned.
            returnData = New List(Of posLog)
            displayError(ex, defineVariable.errorType.sql, True, "", True)
        Finally
            If tmpConState = ConnectionState.Closed Then
                DBCon.Close()
            End If
        End Try

        Return returnData
    End Function

    ''' <summary>
    ''' Runs the same filtered, time-ordered employeeLog query as getAllEmployeeLogSummary but maps
    ''' each row into a returnData object under different names: ID to vItemID, employeeID to
    ''' vNameByID, remark to vComment and action to vDescription. orderID and type are not copied.
    ''' The sentinel rules, the parameter order and the empty list on error are the same.
    ''' </summary>
    Public Function getAllLogForEmployee(ByVal initStartTime As Date, ByVal initStopTime As Date, Optional ByVal initTerminalNo As Integer = -1, Optional ByVal initEmployeeID As String = "",
                                Optional ByVal initStoreID As String = "", Optional ByVal initType As Integer = -1) As List(Of returnData)

        Dim DBCon As Common.DbConnection = DBfactory.CreateConnection
        DBCon.ConnectionString = logConString
        Dim DBCmd As Common.DbCommand = DBCon.CreateCommand
        Dim DBReader As Common.DbDataReader
        Dim strSQL As New System.Text.StringBuilder
        Dim objList As New returnData
        Dim returnData As New List(Of returnData)
        DBCmd.Connection = DBCon
        DBCmd.CommandType = CommandType.Text

        ' Both log methods build identical SQL from identical arguments, so for the same inputs
        ' they cover the same rows.
        strSQL.Append("SELECT  * FROM [employeeLog] where actionTime between ? and ?")
        cmdParameterAdd("@actionTime", DbType.DateTime, initStartTime, DBCmd)
        cmdParameterAdd("@actionTime1", DbType.DateTime, initStopTime, DBCmd)
        If initTerminalNo <> -1 Then
            strSQL.Append(" and [terminalNo] = ?")
            cmdParameterAdd("@terminalNo", DbType.Int32, initTerminalNo, DBCmd)
        End If
        If initEmployeeID <> "" Then
            strSQL.Append(" and [employeeID] = ?")
            cmdParameterAdd("@employeeID", DbType.String, initEmployeeID, DBCmd)
        End If
        If initStoreID <> "" Then
            strSQL.Append(" and [storeID] = ?")
            cmdParameterAdd("@storeID", DbType.String, initStoreID, DBCmd)
        End If
        If initType <> -1 Then
            strSQL.Append(" and [type] = ?")
            cmdParameterAdd("@type", DbType.Int32, initType, DBCmd)
        End If

        strSQL.Append(" order by actionTime ASC")

        DBCmd.CommandText = strSQL.ToString()
        Dim tmpConState As ConnectionState = DBCon.State
        Try
            If DBCon.State = ConnectionState.Closed Then
                DBCon.Open()
            End If
            qualifyParameterDBCommand(DBCmd)
            DBReader = DBCmd.ExecuteReader(CommandBehavior.Default)
            Do While DBReader.Read()
                objList = New returnData
                With objList
                    .vItemID = DBReader.Item("ID").ToString
                    .vNameByID = DBReader.Item("employeeID").ToString
                    ' As in getAllEmployeeLogSummary, a null actionTime fails here outside the
                    ' inner Try and empties the whole result.
                    .vTime = CDate(DBReader.Item("actionTime").ToString)
                    .vComment = DBReader.Item("remark").ToString
                    .vDescription = DBReader.Item("action").ToString
                    .vStoreID = DBReader.Item("storeID").ToString
                    .vTerminalNo = posCommonApi.valDB(DBReader.Item("terminalNo"), 0)
                    Try
                        ' A null lastUpdateTime is absorbed by the empty Catch, leaving the field
                        ' at its initial value while the row is still added.
                        .vLastUpdateTime = CDate(DBReader.Item("lastUpdateTime"))
                    Catch ex As Exception

                    End Try

                End With
                returnData.Add(objList)
            Loop

            DBReader.Close()
        Catch ex As Exception
            returnData = New List(Of returnData)
            displayError(ex, defineVariable.errorType.sql, True, "", True)
        Finally
            If tmpConState = ConnectionState.Closed Then
                DBCon.Close()
            End If
        End Try

        Return returnData
    End Function

#Region "ItemStatus"
    ''' <summary>
    ''' Inserts one itemStatus record into the ItemStatus table on the inventory connection, copying
    ''' every field of initItemStatus, including its own vLastUpdateTime and vSychroTime. Returns
    ''' True when the insert reports any affected row. Returns False after reporting through
    ''' displayError if the command throws.
    ''' </summary>
    Public Function addNewItemStatus(initItemStatus As itemStatus) As Boolean
        Dim result As Boolean = False
        Dim DBCon As Common.DbConnection = DBfactory.CreateConnection
        DBCon.ConnectionString = invConString
        Dim DBCmd As Common.DbCommand = DBCon.CreateCommand
        Dim strSQL As New System.Text.StringBuilder
        DBCmd.CommandType = CommandType.Text
        DBCmd.Connection = DBCon

        strSQL.AppendLine(" INSERT INTO [ItemStatus]")
        strSQL.AppendLine(" ([ID]")
        strSQL.AppendLine(" ,[ItemID]")
        strSQL.AppendLine(" ,[ItemName1]")
        strSQL.AppendLine(" ,[ItemName2]")
        strSQL.AppendLine(" ,[instock]")
        strSQL.AppendLine(" ,[type]")
        strSQL.AppendLine(" ,[operatorID]")
        strSQL.AppendLine(" ,[operatorName]")
        strSQL.AppendLine(" ,[transactionTime]")
        strSQL.AppendLine(" ,[remark]")
        strSQL.AppendLine(" ,[xmlSetting]")
        strSQL.AppendLine(" ,[storeID]")
        strSQL.AppendLine(" ,[lastUpdateTime]")
        strSQL.AppendLine(" ,[sychroTime])")
        ' Fourteen columns and fourteen markers; the parameters below are added in exactly this
        ' column order.
        strSQL.AppendLine(" VALUES (?,?,?,?,?,?,?,?,?,?,?,?,?,?)")

        With initItemStatus
            cmdParameterAdd("@ID", DbType.String, .vID, DBCmd)
            cmdParameterAdd("@ItemID", DbType.String, .vItemID, DBCmd)
            ' vItemName is read at index 0 and 1 into ItemName1 and ItemName2, so it must hold at
            ' least two elements.
            cmdParameterAdd("@ItemName1", DbType.String, .vItemName(0), DBCmd)
            cmdParameterAdd("@ItemName2", DbType.String, .vItemName(1), DBCmd)
            cmdParameterAdd("@instock", DbType.Double, .vInStock, DBCmd)
            cmdParameterAdd("@type", DbType.Int32, .vType, DBCmd)
            cmdParameterAdd("@operatorID", DbType.String, .vOperatorID, DBCmd)
            cmdParameterAdd("@operatorName", DbType.String, .vOperatorName, DBCmd)
            cmdParameterAdd("@transactionTime", DbType.DateTime, .vTransactionTime, DBCmd)
            cmdParameterAdd("@remark", DbType.String, .vRemark, DBCmd)
            cmdParameterAdd("@xmlSetting", DbType.String, .vXmlSetting, DBCmd)
            cmdParameterAdd("@storeID", DbType.String, .vStoreID, DBCmd)
            cmdParameterAdd("@lastUpdateTime", DbType.DateTime, .vLastUpdateTime, DBCmd)
            cmdParameterAdd("@sychroTime", DbType.DateTime, .vSychroTime, DBCmd)
        End With


        DBCmd.CommandText = strSQL.ToString()
        Dim tmpConState As ConnectionState = DBCon.State
        Try
            If DBCon.State = Data.ConnectionState.Closed Then DBCon.Open()
            qualifyParameterDBCommand(DBCmd)
            ' Any nonzero count counts as success; unlike the credit-card, printer and license
            ' methods, this does not require exactly one row.
            If DBCmd.ExecuteNonQuery = 0 Then
                result = False
            Else
                result = True
            End If

        Catch ex As Exception
            result = False
            displayError(ex, defineVariable.errorType.sql, True, "", True)
        Finally
            If tmpConState = Data.ConnectionState.Closed Then DBCon.Close()
        End Try
        Return result
    End Function

    ''' <summary>
    ''' Rewrites every ItemStatus column except sychroTime for the row whose ID equals
    ''' initItemStatus.vID. lastUpdateTime is always set to the current local time, whatever the
    ''' object holds. Returns False both when no row has that ID (zero rows affected) and when the
    ''' command throws; only the second case calls displayError.
    ''' </summary>
    Public Function updateItemStatus(initItemStatus As itemStatus) As Boolean
        Dim result As Boolean = False
        Dim DBCon As Common.DbConnection = DBfactory.CreateConnection
        DBCon.ConnectionString = invConString
        Dim DBCmd As Common.DbCommand = DBCon.CreateCommand
        Dim strSQL As New System.Text.StringBuilder
        DBCmd.CommandType = CommandType.Text
        DBCmd.Connection = DBCon

        strSQL.AppendLine(" UPDATE [ItemStatus]")
        strSQL.AppendLine(" SET [ItemID] = ?")
        strSQL.AppendLine(" ,[ItemName1] = ?")
        strSQL.AppendLine(" ,[ItemName2] = ?")
        strSQL.AppendLine(" ,[instock] = ?")
        strSQL.AppendLine(" ,[type] = ?")
        strSQL.AppendLine(" ,[operatorID] = ?")
        strSQL.AppendLine(" ,[operatorName] = ?")
        strSQL.AppendLine(" ,[transactionTime] = ?")
        strSQL.AppendLine(" ,[remark] = ?")
        strSQL.AppendLine(" ,[xmlSetting] = ?")
        strSQL.AppendLine(" ,[storeID] = ?")
        strSQL.AppendLine(" ,[lastUpdateTime] = ?")
        ' The ID marker comes last in the text, which is why @ID is the last parameter added
        ' below; the twelve SET parameters precede it in column order.
        strSQL.AppendLine(" WHERE ID = ?")

        With initItemStatus
            cmdParameterAdd("@ItemID", DbType.String, .vItemID, DBCmd)
            cmdParameterAdd("@ItemName1", DbType.String, .vItemName(0), DBCmd)
            cmdParameterAdd("@ItemName2", DbType.String, .vItemName(1), DBCmd)
            cmdParameterAdd("@instock", DbType.Double, .vInStock, DBCmd)
            cmdParameterAdd("@type", DbType.Int32, .vType, DBCmd)
            cmdParameterAdd("@operatorID", DbType.String, .vOperatorID, DBCmd)
            cmdParameterAdd("@operatorName", DbType.String, .vOperatorName, DBCmd)
            cmdParameterAdd("@transactionTime", DbType.DateTime, .vTransactionTime, DBCmd)
            cmdParameterAdd("@remark", DbType.String, .vRemark, DBCmd)
            cmdParameterAdd("@xmlSetting", DbType.String, .vXmlSetting, DBCmd)
            cmdParameterAdd("@storeID", DbType.String, .vStoreID, DBCmd)
            ' Date.Now is used rather than .vLastUpdateTime, so the stored time records when this
            ' update ran.
            cmdParameterAdd("@lastUpdateTime", DbType.DateTime, Date.Now, DBCmd)
            cmdParameterAdd("@ID", DbType.String, .vID, DBCmd)
        End With


        DBCmd.CommandText = strSQL.ToString()
        Dim tmpConState As ConnectionState = DBCon.State
        Try
            If DBCon.State = Data.ConnectionState.Closed Then DBCon.Open()
            qualifyParameterDBCommand(DBCmd)
            If DBCmd.ExecuteNonQuery = 0 Then
                result = False
            Else
                result = True
            End If

        Catch ex As Exception
            result = False
            displayError(ex, defineVariable.errorType.sql, True, "", True)
        Finally
            If tmpConState = Data.ConnectionState.Closed Then DBCon.Close()
        End Try
        Return result
    End Function

    ''' <summary>
    ''' Returns ItemStatus rows of one type whose transactionTime falls in the inclusive range,
    ''' optionally narrowed to a store and by caller-supplied SQL, oldest first. Unlike the log
    ''' queries, the type filter is always applied and has no -1 sentinel. Errors produce an empty
    ''' list plus a displayError call.
    ''' </summary>
    Public Function getListItemStatus(ByVal initStartTime As Date, ByVal initStopTime As Date, ByVal initType As defineVariable.typeItemStatus, Optional ByVal initStoreID As String = "", Optional ByVal initSqlClause As String = "") As List(Of itemStatus)
        Dim DBCon As Common.DbConnection = DBfactory.CreateConnection
        DBCon.ConnectionString = invConString
        Dim DBCmd As Common.DbCommand = DBCon.CreateCommand
        Dim DBReader As Common.DbDataReader
        Dim strSQL As New StringBuilder
        Dim objList As New itemStatus
        Dim returnData As New List(Of itemStatus)
        DBCmd.Connection = DBCon
        DBCmd.CommandType = CommandType.Text

        strSQL.Append("SELECT *  FROM [ItemStatus] where transactionTime between ? and ? and [type] = ?")
        cmdParameterAdd("@transactionTime", DbType.DateTime, initStartTime, DBCmd)
        cmdParameterAdd("@transactionTime1", DbType.DateTime, initStopTime, DBCmd)
        ' The enum initType is bound as Int32 to match the integer [type] column.
        cmdParameterAdd("@type", DbType.Int32, initType, DBCmd)

        ' initSqlClause is appended verbatim after the type filter and before the store filter. It
        ' must therefore start with its own connector and contain no ? markers, since no parameter
        ' is added for it. For example, " and instock > 0" gives "... [type] = ? and instock > 0
        ' and storeID = ? order by transactionTime ASC".
        If initSqlClause <> "" Then
            strSQL.Append(" " + initSqlClause)
        End If

        If initStoreID <> "" Then
            strSQL.Append(" and storeID = ? ")
            cmdParameterAdd("@storeID", DbType.String, initStoreID, DBCmd)
        End If
        strSQL.Append(" order by transactionTime ASC")

        DBCmd.CommandText = strSQL.ToString()
        Dim tmpConState As ConnectionState = DBCon.State
        Try
            If DBCon.State = ConnectionState.Closed Then
                DBCon.Open()
            End If
            qualifyParameterDBCommand(DBCmd)
            DBReader = DBCmd.ExecuteReader(CommandBehavior.Default)
            Do While DBReader.Read()
                objList = New itemStatus
                With objList
                    .vID = DBReader.Item("ID").ToString
                    .vItemID = DBReader.Item("ItemID").ToString
                    .vItemName(0) = DBReader.Item("ItemName1").ToString
                    .vItemName(1) = DBReader.Item("ItemName2").ToString
                    .vInStock = posCommonApi.valDB(DBReader.Item("instock"), 0)
                    .vType = posCommonApi.valDB(DBReader.Item("type"), 0)
                    .vOperatorID = DBReader.Item("operatorID").ToString
                    .vOperatorName = DBReader.Item("operatorName").ToString
                    ' Each date column sits in its own Try, so a null or unconvertible
                    ' transactionTime, lastUpdateTime or sychroTime leaves only that field at its
                    ' initial value while the row is still returned.
                    Try
                        .vTransactionTime = CDate(DBReader.Item("transactionTime"))
                    Catch ex As Exception

                    End Try

                    .vRemark = DBReader.Item("remark").ToString
                    .vXmlSetting = DBReader.Item("xmlSetting").ToString
                    .vStoreID = DBReader.Item("storeID").ToString
                    Try
                        ' Assigned without CDate, relying on implicit conversion from the reader's
                        ' object; DBNull makes it throw into the empty Catch.
                        .vLastUpdateTime = DBReader.Item("lastUpdateTime")
                    Catch ex As Exception

                    End Try
                    Try
                        .vSychroTime = DBReader.Item("sychroTime")
                    Catch ex As Exception

                    End Try

                End With
                returnData.Add(objList)
            Loop

            DBReader.Close()
        Catch ex As Exception
            ' Any failure, including one partway through reading, drops all rows gathered so far.
            returnData = New List(Of itemStatus)
            displayError(ex, defineVariable.errorType.sql, True, "", True)
        Finally
            If tmpConState = ConnectionState.Closed Then
                DBCon.Close()
            End If
        End Try
        Return returnData
    End Function
    ''' <summary>
    ''' Loads the ItemStatus row whose ID equals initID. If no row matches, or the query fails, the
    ''' result is a fresh itemStatus, so callers must check a field such as vID to tell a found
    ''' record from a default one. initIsShowMsg fills both displayError flag positions that the
    ''' other item-status methods set to True.
    ''' </summary>
    Public Function getItemStatus(initID As String, Optional initIsShowMsg As Boolean = True) As itemStatus
        Dim DBCon As Common.DbConnection = DBfactory.CreateConnection
        DBCon.ConnectionString = invConString
        Dim DBCmd As Common.DbCommand = DBCon.CreateCommand
        Dim DBReader As Common.DbDataReader
        Dim strSQL As New StringBuilder
        Dim returnData As New itemStatus
        DBCmd.Connection = DBCon
        DBCmd.CommandType = CommandType.Text

        strSQL.Append("SELECT *  FROM [ItemStatus] where ID = ? ")
        cmdParameterAdd("@ID", DbType.String, initID, DBCmd)

        DBCmd.CommandText = strSQL.ToString()
        Dim tmpConState As ConnectionState = DBCon.State
        Try
            If DBCon.State = ConnectionState.Closed Then
                DBCon.Open()
            End If
            qualifyParameterDBCommand(DBCmd)
            DBReader = DBCmd.ExecuteReader(CommandBehavior.Default)
            ' If more than one row shared the ID, each one replaces returnData and the last row
            ' read is returned.
            Do While DBReader.Read()
                returnData = New itemStatus
                With returnData
                    .vID = DBReader.Item("ID").ToString
                    .vItemID = DBReader.Item("ItemID").ToString
                    .vItemName(0) = DBReader.Item("ItemName1").ToString
                    .vItemName(1) = DBReader.Item("ItemName2").ToString
                    .vInStock = posCommonApi.valDB(DBReader.Item("instock"), 0)
                    .vType = posCommonApi.valDB(DBReader.Item("type"), 0)
                    .vOperatorID = DBReader.Item("operatorID").ToString
                    .vOperatorName = DBReader.Item("operatorName").ToString
                    Try
                        .vTransactionTime = CDate(DBReader.Item("transactionTime"))
                    Catch ex As Exception

                    End Try

                    .vRemark = DBReader.Item("remark").ToString
                    .vXmlSetting = DBReader.Item("xmlSetting").ToString
                    .vStoreID = DBReader.Item("storeID").ToString
                    Try
                        .vLastUpdateTime = DBReader.Item("lastUpdateTime")
                    Catch ex As Exception

                    End Try
                    Try
                        .vSychroTime = DBReader.Item("sychroTime")
                    Catch ex As Exception

                    End Try

                End With
            Loop

            DBReader.Close()
        Catch ex As Exception
            returnData = New itemStatus
            displayError(ex, defineVariable.errorType.sql, initIsShowMsg, "", initIsShowMsg)
        Finally
            If tmpConState = ConnectionState.Closed Then
                DBCon.Close()
            End If
        End Try
        Return returnData
    End Function
    ''' <summary>
    ''' Sets uniqueTranSID on the creditCardTran row with the given ID, using the transaction
    ''' connection and a three-part table name that names the transactionPos database explicitly.
    ''' Returns True only when exactly one row was updated; zero rows, two or more rows, or an
    ''' exception all return False.
    ''' </summary>
    Public Function updateCreditCardTranUniqueTranSID(ByVal initID As String, ByVal initUniqueTranSID As String) As Boolean
        Dim DBCon As Common.DbConnection = DBfactory.CreateConnection
        DBCon.ConnectionString = trnConString
        Dim DBCmd As Common.DbCommand = DBCon.CreateCommand
        Dim strSQL As New StringBuilder
        Dim returnData As Boolean = False
        DBCmd.Connection = DBCon ' Assign Connection
        DBCmd.CommandType = CommandType.Text

        strSQL.AppendLine(" UPDATE [transactionPos].[dbo].[creditCardTran]")
        strSQL.AppendLine(" SET [uniqueTranSID] = ?")
        strSQL.AppendLine(" WHERE [ID] = ?")

        ' The value is added first and the ID second, matching the SET marker and then the WHERE
        ' marker.
        cmdParameterAdd("@uniqueTranSID", DbType.String, initUniqueTranSID, DBCmd)
        cmdParameterAdd("@ID", DbType.String, initID, DBCmd)


        DBCmd.CommandText = strSQL.ToString()
        Dim tmpConState As ConnectionState = DBCon.State
        Try
            If DBCon.State = ConnectionState.Closed Then
                DBCon.Open()
            End If
            qualifyParameterDBCommand(DBCmd)
            If DBCmd.ExecuteNonQuery <> 1 Then
                returnData = False
            Else
                returnData = True
            End If
        Catch ex As Exception
            returnData = False
            displayError(ex, defineVariable.errorType.sql, True, "", True)
        Finally
            If tmpConState = ConnectionState.Closed Then
                DBCon.Close()
            End If
        End Try
        Return returnData


    End Function


    ''' <summary>
    ''' Inserts a print job row into printOrder on the transaction connection, storing the printer
    ''' name, the order as XML, the printed flag and layout options. Returns True only when exactly
    ''' one row is inserted. Failures go to displayError with False in the two flag positions that
    ''' the item-status methods set to True.
    ''' </summary>
    Public Function addPrinterOrdeDB(initPrinterOrderDB As printOrderDB) As Boolean
        Dim DBCon As Common.DbConnection = DBfactory.CreateConnection
        DBCon.ConnectionString = trnConString
        Dim DBCmd As Common.DbCommand = DBCon.CreateCommand
        Dim strSQL As New StringBuilder
        Dim returnData As Boolean = False
        DBCmd.Connection = DBCon
        DBCmd.CommandType = CommandType.Text

        strSQL.AppendLine(" INSERT INTO [transactionPos].[dbo].[printOrder]")
        strSQL.AppendLine(" ([ID]")
        strSQL.AppendLine(" ,[printerName]")
        strSQL.AppendLine(" ,[orderXml]")
        strSQL.AppendLine(" ,[isPrinted]")
        strSQL.AppendLine(" ,[orderID],[shrinkX],[isColorReceipt],[isPrintLogo])")
        strSQL.AppendLine(" VALUES (?,?,?,?,?,?,?,?)")
        ' Here CommandText is set before the parameters are added. The order does not matter,
        ' because parameters sit in their own collection on the command and are used only at
        ' ExecuteNonQuery.
        DBCmd.CommandText = strSQL.ToString()


        With initPrinterOrderDB
            cmdParameterAdd("@ID", DbType.String, .vID, DBCmd)
            cmdParameterAdd("@printerName", DbType.String, .vPrinterName, DBCmd)
            cmdParameterAdd("@orderXml", DbType.String, .vOrderXml, DBCmd)
            cmdParameterAdd("@isPrinted", DbType.Boolean, .vIsPrinted, DBCmd)
            cmdParameterAdd("@orderID", DbType.String, .vOrderID, DBCmd)
            ' shrinkX is bound as Double while the other three options are Booleans; the eight
            ' parameters follow the eight column names in order.
            cmdParameterAdd("@shrinkX", DbType.Double, .vShrinkX, DBCmd)
            cmdParameterAdd("@isColorReceipt", DbType.Boolean, .vIsColorReceipt, DBCmd)
            cmdParameterAdd("@isPrintLogo", DbType.Boolean, .vIsPrintLogo, DBCmd)
        End With


        Dim tmpConState As ConnectionState = DBCon.State
        Try
            If DBCon.State = ConnectionState.Closed Then
                DBCon.Open()
            End If
            qualifyParameterDBCommand(DBCmd)
            If DBCmd.ExecuteNonQuery <> 1 Then
                returnData = False
            Else
                returnData = True
            End If
        Catch ex As Exception
            returnData = False
            displayError(ex, defineVariable.errorType.sql, False, "", False)
        Finally
            If tmpConState = ConnectionState.Closed Then
                DBCon.Close()
            End If
        End Try

        Return returnData
    End Function

#End Region

    ''' <summary>
    ''' Inserts a deviceLicense row on the rstConString connection, writing all fifteen fields of
    ''' initDeviceLicense as given, including its own lastUpdateTime and addTime. Returns True only
    ''' when exactly one row is inserted. Otherwise it returns False, and errors go to displayError
    ''' with False flags, as in addPrinterOrdeDB.
    ''' </summary>
    Public Function addNewDeviceLicense(initDeviceLicense As deviceLicense) As Boolean


        Dim DBCon As Common.DbConnection = DBfactory.CreateConnection
        DBCon.ConnectionString = rstConString
        Dim DBCmd As Common.DbCommand = DBCon.CreateCommand
        Dim strSQL As New StringBuilder
        Dim returnData As Boolean = False
        DBCmd.Connection = DBCon
        DBCmd.CommandType = CommandType.Text

        strSQL.AppendLine(" INSERT INTO [deviceLicense]")
        strSQL.AppendLine(" ([ID]")
        strSQL.AppendLine(" ,[deviceID]")
        strSQL.AppendLine(" ,[hashKey]")
        strSQL.AppendLine(" ,[key1]")
        strSQL.AppendLine(" ,[key2]")
        strSQL.AppendLine(" ,[key3]")
        strSQL.AppendLine(" ,[deviceKey1]")
        strSQL.AppendLine(" ,[deviceKey2]")
        strSQL.AppendLine(" ,[devicekey3]")
        strSQL.AppendLine(" ,[isRegistered]")
        strSQL.AppendLine(" ,[tryNCount]")
        strSQL.AppendLine(" ,[lastUpdateTime]")
        strSQL.AppendLine(" ,[addTime],[terminalNo],[terminalSettingXml])")
        ' Fifteen columns, fifteen markers and fifteen parameters below, all in the same order, so
        ' adding a column means changing all three together.
        strSQL.AppendLine(" VALUES (?,?,?,?,?,?,?,?,?,?,?,?,?,?,?)")
        DBCmd.CommandText = strSQL.ToString()

        With initDeviceLicense
            cmdParameterAdd("@ID", DbType.String, .vID, DBCmd)
            cmdParameterAdd("@deviceID", DbType.String, .vDeviceID, DBCmd)
            cmdParameterAdd("@hashKey", DbType.String, .vHashKey, DBCmd)
            cmdParameterAdd("@key1", DbType.String, .vKey1, DBCmd)
            cmdParameterAdd("@key2", DbType.String, .vKey2, DBCmd)
            cmdParameterAdd("@key3", DbType.String, .vKey3, DBCmd)
            cmdParameterAdd("@deviceKey1", DbType.String, .vDeviceKey1, DBCmd)
            ' Visual Basic names are not case sensitive, so .vDevicekey2 and .vDevicekey3 resolve
            ' to their members regardless of the casing they were declared with.
            cmdParameterAdd("@deviceKey2", DbType.String, .vDevicekey2, DBCmd)
            cmdParameterAdd("@devicekey3", DbType.String, .vDevicekey3, DBCmd)
            cmdParameterAdd("@isRegistered", DbType.Boolean, .vIsRegistered, DBCmd)
            cmdParameterAdd("@tryNCount", DbType.Int32, .vTryNCount, DBCmd)
            cmdParameterAdd("@lastUpdateTime", DbType.DateTime, .vLastUpdateTime, DBCmd)
            cmdParameterAdd("@addTime", DbType.DateTime, .vAddTime, DBCmd)
            cmdParameterAdd("@terminalNo", DbType.Int32, .vTerminalNo, DBCmd)
            cmdParameterAdd("@terminalSettingXml", DbType.String, .vTerminalSettingXml, DBCmd)
        End With

        Dim tmpConState As ConnectionState = DBCon.State
        Try
            If DBCon.State = ConnectionState.Closed Then
                DBCon.Open()
            End If
            qualifyParameterDBCommand(DBCmd)
            ' Success means exactly one row, the same test as the "<> 1" check in
            ' updateCreditCardTranUniqueTranSID, written the other way round.
            If DBCmd.ExecuteNonQuery = 1 Then
                returnData = True
            Else
                returnData = False
            End If
        Catch ex As Exception
            returnData = False
            displayError(ex, defineVariable.errorType.sql, False, "", False)
        Finally
            ' Same close-only-if-opened-here rule as the methods above; since the connection was
            ' created closed in this call, it is closed here.
            If tmpConState = ConnectionState.Closed Then
                DBCon.Close()
            End If
        End Try

        Return returnData
    End Function


End Class

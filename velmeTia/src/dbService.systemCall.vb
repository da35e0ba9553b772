' Counts, lists, reads and writes point-of-sale order and systemCall records through
' provider-neutral ADO.NET commands created from DBfactory. Each public method follows the same
' path: create a connection from a stored connection string, build SQL text in a StringBuilder
' with positional ? placeholders, add any parameters through cmdParameterAdd in placeholder order,
' let qualifyParameterDBCommand prepare the command, then execute it and map the result. The
' connection is opened only if it is closed, and Finally closes it under the same condition.
' Failures are reported through displayError and turned into a fallback return value instead of
' being thrown.
Imports velmeTia.defineVariable
Imports System.Data.Common
Imports System.Text


Partial Public Class dbService

    ''' <summary>
    ''' Function get number of reprint bill
    ''' </summary>
    Public Function getTotalNumberOfReprint(ByVal initStartTime As Date, ByVal initStopTime As Date, Optional initTerminalNo As Integer = -1, Optional initEmployeeID As String = "", Optional initStoreID As String = "", Optional initOrdersStatus As String = "", Optional initIsShowMsg As Boolean = True) As Double
        ' Counts non-void orders whose printNumReceipt is above 1, meaning receipts printed more
        ' than once, with check-in time inside the inclusive BETWEEN range. For the optional
        ' filters, -1 and "" mean "no filter". -1 is also the result on error, so a caller can
        ' tell a failure from a real count of 0.
        Dim con As DbConnection = DBfactory.CreateConnection
        con.ConnectionString = trnConString
        Dim cmd As DbCommand = con.CreateCommand
        Dim dr As DbDataReader
        Dim sql As New StringBuilder
        Dim results As New List(Of returnData)
        Dim result As New returnData
        Dim nNumOfRePrint As Double = 0
        cmd.Connection = con
        cmd.CommandType = CommandType.Text
        sql.Append("SELECT count(*) as CountA ")
        ' The table name is qualified with its database, so the query does not depend on the
        ' connection's default database. It is bracketed because ORDER is a reserved word.
        sql.Append(" FROM [transactionPos].[dbo].[order]")
        sql.Append(" where [checkInTime] BETWEEN ? AND ?")
        sql.Append(" and [orderStatus] <> ? ")
        If (initTerminalNo <> -1) Then
            sql.Append(" and [terminalNo] = ?")
        End If
        If (initEmployeeID <> "") Then
            sql.Append(" and [initialOrderBy] = ?")
        End If
        If (initStoreID <> "") Then
            sql.Append(" and [storeID] = ?")
        End If
        ' This clause has no placeholder, so the optional orderStatus clause appended after it
        ' still lines up with its parameter, which is added last.
        sql.Append(" and [printNumReceipt] > 1")

        ' Parameters bind to the ? marks by position, not by name. They are added in the same
        ' order and under the same conditions as the clauses above. Adding one without its clause,
        ' or in another order, shifts every later value.
        cmdParameterAdd("@checkInTime", DbType.DateTime, initStartTime, cmd)
        cmdParameterAdd("@checkInTime1", DbType.DateTime, initStopTime, cmd)
        cmdParameterAdd("@orderStatus", DbType.String, "Void", cmd)
        If (initTerminalNo <> -1) Then
            cmdParameterAdd("@terminalNo", DbType.Int32, initTerminalNo, cmd)
        End If
        If (initEmployeeID <> "") Then
            cmdParameterAdd("@initialOrderBy", DbType.String, initEmployeeID, cmd)
        End If
        If (initStoreID <> "") Then
            cmdParameterAdd("@storeID", DbType.String, initStoreID, cmd)
        End If
        ' Because the query already excludes 'Void', passing "Void" here always yields 0. Any
        ' other status narrows the count to that status only.
        If (initOrdersStatus <> "" AndAlso initOrdersStatus <> "") Then
            sql.Append(" and [orderStatus] = ?")
            cmdParameterAdd("@orderStatus2", DbType.String, initOrdersStatus, cmd)
        End If
        cmd.CommandText = sql.ToString
        ' The state is captured before opening, so Finally closes the connection only if it was
        ' closed on entry.
        Dim mState = con.State
        Try
            If (con.State = ConnectionState.Closed) Then
                con.Open()
            End If
            qualifyParameterDBCommand(cmd)
            dr = cmd.ExecuteReader(CommandBehavior.Default)
            ' count(*) returns a single row, so the loop body runs once.
            Do While dr.Read()
                nNumOfRePrint = posCommonApi.valDB(dr.Item("countA"), 0)
            Loop
            dr.Close()
        Catch ex As Exception
            Dim result1 As New returnData
            nNumOfRePrint = -1
            ' The caller's initIsShowMsg is forwarded for both boolean arguments of displayError,
            ' where the other methods pass fixed values.
            displayError(ex, errorType.sql, initIsShowMsg, "", initIsShowMsg)
        Finally
            If (mState = ConnectionState.Closed) Then
                con.Close()
            End If
        End Try
        Return nNumOfRePrint
    End Function

    ''' <summary>
    ''' Function get total number of order with return Item
    ''' </summary>
    Public Function getTotalContainReturnItemOrder(ByVal initStartTime As Date, ByVal initStopTime As Date, Optional initTerminalNo As Integer = -1, Optional initEmployeeID As String = "", Optional initStoreID As String = "", Optional isInvoiceTime As Boolean = False) As Double
        ' Counts non-void orders flagged as containing a returned item. The flag is found by a
        ' LIKE substring match on the XML text in xmlNote rather than by parsing it, so only that
        ' exact element text matches. Returns -1 on failure.
        Dim con As DbConnection = DBfactory.CreateConnection
        con.ConnectionString = trnConString
        Dim cmd As DbCommand = con.CreateCommand
        Dim dr As DbDataReader
        Dim sql As New StringBuilder
        Dim result1 As Double = 0

        cmd.Connection = con
        cmd.CommandType = CommandType.Text
        sql.Append("SELECT count(*) as CountA ")
        sql.Append(" FROM [transactionPos].[dbo].[order]")
        ' isInvoiceTime switches the date filter between invoiceOrderTime and checkInTime. The
        ' same choice is repeated when parameters are added, so the two halves stay in step.
        If (isInvoiceTime) Then
            sql.Append(" where [invoiceOrderTime] BETWEEN ? AND ?")
        Else
            sql.Append(" where [checkInTime] BETWEEN ? AND ?")
        End If
        sql.Append(" and [orderStatus] <> ? ")
        If (initTerminalNo <> -1) Then
            sql.Append(" and [terminalNo] = ?")
        End If
        If (initEmployeeID <> "") Then
            sql.Append(" and [initialOrderBy] = ?")
        End If
        If (initStoreID <> "") Then
            sql.Append(" and [storeID] = ?")
        End If
        sql.Append(" and xmlNote like '%<isContainReturnItem>True</isContainReturnItem>%'")
        ' CommandText is set before the parameters here, which does not matter because parameters
        ' are bound only when the command executes.
        cmd.CommandText = sql.ToString
        ' Only the placeholder position matters, so the differing parameter names in the two
        ' branches do not change binding.
        If (isInvoiceTime) Then
            cmdParameterAdd("@invoiceOrderTime", DbType.DateTime, initStartTime, cmd)
            cmdParameterAdd("@invoiceOrderTime1", DbType.DateTime, initStopTime, cmd)
        Else
            cmdParameterAdd("@checkInTime", DbType.DateTime, initStartTime, cmd)
            cmdParameterAdd("@checkInTime2", DbType.DateTime, initStopTime, cmd)
        End If
        cmdParameterAdd("@orderStatus", DbType.String, "Void", cmd)
        If (initTerminalNo <> -1) Then
            cmdParameterAdd("@terminalNo", DbType.Int32, initTerminalNo, cmd)
        End If
        If (initEmployeeID <> "") Then
            cmdParameterAdd("@initialOrderBy", DbType.String, initEmployeeID, cmd)
        End If
        If (initStoreID <> "") Then
            cmdParameterAdd("@storeID", DbType.String, initStoreID, cmd)
        End If

        Dim mState = con.State
        Try
            If (con.State = ConnectionState.Closed) Then
                con.Open()
            End If
            qualifyParameterDBCommand(cmd)
            dr = cmd.ExecuteReader(CommandBehavior.Default)
            Do While dr.Read()
                result1 = posCommonApi.valDB(dr.Item("countA"), 0)
            Loop
            dr.Close()
        Catch ex As Exception
            result1 = -1
            displayError(ex, errorType.sql, True, "", True)
        Finally
            If (mState = ConnectionState.Closed) Then
                con.Close()
            End If
        End Try
        Return result1
    End Function

    ''' <summary>
    ''' Returns the IDs of orders with check-in time in the inclusive range, oldest first,
    ''' optionally narrowed by table section, order type and status, where "" skips a filter. On
    ''' error it returns an empty list, which looks the same as no matches. The unqualified [order]
    ''' name resolves against the connection's default database.
    ''' </summary>
    Public Function getListOrderIDBy(ByVal initStartTime As Date, ByVal initStopTime As Date, Optional initOrderType As String = "", Optional initOrderStatus As String = "", Optional initTableSection As String = "") As List(Of String)
        Dim lstOrderID As New List(Of String)
        Dim masterConnectionString = trnConString
        Dim con As DbConnection = DBfactory.CreateConnection
        con.ConnectionString = masterConnectionString
        Dim cmd As DbCommand = con.CreateCommand
        Dim dr As DbDataReader
        Dim sql As New StringBuilder
        cmd.Connection = con
        cmd.CommandType = CommandType.Text
        sql.Append("SELECT orderID FROM [order] ")
        sql.Append(" where checkInTime Between ? and ?  ")
        cmdParameterAdd("@checkInTime", DbType.DateTime, initStartTime, cmd)
        cmdParameterAdd("@checkInTime1", DbType.DateTime, initStopTime, cmd)
        If (initTableSection <> "") Then
            sql.Append(" and [tables] like ? ")
            ' The section is wrapped in % wildcards for a substring match: "A" becomes "%A%" and
            ' also matches a tables value such as "BA1". Any % or _ in the argument also acts as a
            ' wildcard.
            cmdParameterAdd("@tables", DbType.String, "%" & initTableSection & "%", cmd)
        End If
        If (initOrderType <> "") Then
            sql.Append(" and [orderType] = ? ")
            cmdParameterAdd("@orderType", DbType.String, initOrderType, cmd)
        End If
        If (initOrderStatus <> "") Then
            sql.Append(" and [orderStatus] = ? ")
            cmdParameterAdd("@orderStatus", DbType.String, initOrderStatus, cmd)
        End If

        ' The ascending sort makes the list order follow check-in time.
        sql.Append(" order by checkInTime ASC")
        cmd.CommandText = sql.ToString
        Dim mState = con.State
        Try
            If (con.State = ConnectionState.Closed) Then
                con.Open()
            End If
            qualifyParameterDBCommand(cmd)
            dr = cmd.ExecuteReader(CommandBehavior.Default)
            Do While dr.Read()
                lstOrderID.Add(dr.Item("orderID").ToString)
            Loop
            dr.Close()
        Catch ex As Exception
            lstOrderID = New List(Of String)
            displayError(ex, errorType.sql, True, "", True)
        Finally
            If (mState = ConnectionState.Closed) Then
                con.Close()
            End If
        End Try
        Return lstOrderID
    End Function

    ''' <summary>
    ''' Returns the folder holding the master database's files. It reads physical_name from
    ''' sys.database_files through masterConString and cuts the path just before the last occurrence
    ''' of the logical file name.
    ''' </summary>
    Public Function getCurrentMSSQLDataFolder() As String
        Dim con As DbConnection = DBfactory.CreateConnection
        con.ConnectionString = masterConString
        Dim cmd As DbCommand = con.CreateCommand
        cmd.Connection = con
        cmd.CommandType = CommandType.Text
        cmd.CommandText = "SELECT physical_name ,name  FROM sys.database_files where name='master'"
        Dim dta As New customerInfo
        Dim lst As New List(Of String)
        Dim dr As DbDataReader
        Dim mState = con.State
        Dim physicalName As String = ""
        Try
            If (con.State = ConnectionState.Closed) Then
                con.Open()
            End If
            qualifyParameterDBCommand(cmd)
            dr = cmd.ExecuteReader(CommandBehavior.Default)
            Do While dr.Read()
                physicalName = dr.Item("physical_name").ToString
                ' Example: physical_name "D:\SQL\DATA\master.mdf" with name "master" gives
                ' LastIndexOf 12, so Substring(0, 11) returns "D:\SQL\DATA" without the trailing
                ' separator. If the name does not occur in the path, the length becomes -2 and
                ' Substring throws. physicalName then still holds the full path, and that path is
                ' returned after the error is shown.
                physicalName = physicalName.Substring(0, physicalName.LastIndexOf(dr.Item("name").ToString) - 1)
            Loop
            dr.Close()
        Catch ex As Exception
            lst = New List(Of String)
            displayError(ex, errorType.sql, True, "", True)
        Finally
            If (mState = ConnectionState.Closed) Then
                con.Close()
            End If
        End Try
        Return physicalName
    End Function

#Region "SystemCall"

    ''' <summary>
    ''' Inserts one systemCall row from the object's properties. Returns True when the insert
    ''' reports at least one affected row. Any exception is shown and the method returns False.
    ''' </summary>
    Public Function addNewSystemCall(ByVal initSystemCall As systemCall) As Boolean
        Dim con As DbConnection
        Dim cmd As DbCommand
        Dim sql As New StringBuilder
        con = DBfactory.CreateConnection
        con.ConnectionString = trnConString
        cmd = con.CreateCommand
        cmd.CommandType = CommandType.Text
        cmd.Connection = con
        sql.AppendLine(" INSERT INTO [systemCall]")
        sql.AppendLine(" ([ID]")
        sql.AppendLine(" ,[remark]")
        sql.AppendLine(" ,[tableNo]")
        sql.AppendLine(" ,[orderType]")
        sql.AppendLine(" ,[operatorID]")
        sql.AppendLine(" ,[operatorName]")
        sql.AppendLine(" ,[transactionTime]")
        sql.AppendLine(" ,[doneTransactionTime]")
        sql.AppendLine(" ,[invoiceNo]")
        sql.AppendLine(" ,[status]")
        sql.AppendLine(" ,[terminalNo]")
        sql.AppendLine(" ,[nTimeCall]")
        sql.AppendLine(" ,[typeCall])")
        ' There are 13 columns and 13 placeholders, and the parameters below follow the column
        ' order one for one. A new column therefore needs a name, a ? and a parameter, each at the
        ' matching position.
        sql.AppendLine(" VALUES (?,?,?,?,?,?,?,?,?,?,?,?,?)")
        Dim result As Boolean
        Dim mState As ConnectionState
        With initSystemCall
            cmdParameterAdd("@ID", DbType.String, .vID, cmd)
            cmdParameterAdd("@remark", DbType.String, .vRemark, cmd)
            cmdParameterAdd("@tableNo", DbType.String, .vTableNo, cmd)
            cmdParameterAdd("@orderType", DbType.String, .vOrderType, cmd)
            cmdParameterAdd("@operatorID", DbType.String, .vOperatorID, cmd)
            cmdParameterAdd("@operatorName", DbType.String, .vOperatorName, cmd)
            cmdParameterAdd("@transactionTime", DbType.DateTime, .vTransactionTime, cmd)
            cmdParameterAdd("@doneTransactionTime", DbType.DateTime, .vDoneTransactionTime, cmd)
            cmdParameterAdd("@invoiceNo", DbType.Double, .vInvoiceNo, cmd)
            cmdParameterAdd("@status", DbType.Int32, .vStatus, cmd)
            cmdParameterAdd("@terminalNo", DbType.Int32, .vTerminalNo, cmd)
            cmdParameterAdd("@nTimeCall", DbType.Int32, .vNTimeCall, cmd)
            cmdParameterAdd("@typeCall", DbType.Int32, .vTypeCall, cmd)
        End With
        cmd.CommandText = sql.ToString
        mState = con.State
        Try
            If (con.State = ConnectionState.Closed) Then
                con.Open()
            End If
            qualifyParameterDBCommand(cmd)
            ' ExecuteNonQuery returns the affected-row count, and 0 maps to False.
            If (cmd.ExecuteNonQuery() = 0) Then
                result = False
            Else
                result = True
            End If
        Catch ex As Exception
            result = False
            displayError(ex, errorType.sql, True, "", True)
        Finally
            If (mState = ConnectionState.Closed) Then
                con.Close()
            End If
        End Try
        Return result
    End Function

    ''' <summary>
    ''' Overwrites every column except ID in the row with the matching ID. Returns False both when
    ''' no row matches and on error, so callers cannot tell the two cases apart.
    ''' </summary>
    Public Function updateSystemCall(ByVal initSystemCall As systemCall) As Boolean
        Dim con As DbConnection
        Dim cmd As DbCommand
        Dim sql As New StringBuilder
        con = DBfactory.CreateConnection
        con.ConnectionString = trnConString
        cmd = con.CreateCommand
        cmd.CommandType = CommandType.Text
        cmd.Connection = con
        sql.AppendLine(" UPDATE [systemCall]")
        sql.AppendLine(" SET [remark] = ?")
        sql.AppendLine(" ,[tableNo] = ?")
        sql.AppendLine(" ,[orderType] = ?")
        sql.AppendLine(" ,[operatorID] = ?")
        sql.AppendLine(" ,[operatorName] = ?")
        sql.AppendLine(" ,[transactionTime] = ?")
        sql.AppendLine(" ,[doneTransactionTime] = ?")
        sql.AppendLine(" ,[invoiceNo] = ?")
        sql.AppendLine(" ,[status] = ?")
        sql.AppendLine(" ,[terminalNo] = ?")
        sql.AppendLine(" ,[nTimeCall] = ?")
        sql.AppendLine(" ,[typeCall] = ?")
        sql.AppendLine(" WHERE ID = ?")
        Dim result As Boolean
        Dim mState As ConnectionState
        With initSystemCall
            cmdParameterAdd("@remark", DbType.String, .vRemark, cmd)
            cmdParameterAdd("@tableNo", DbType.String, .vTableNo, cmd)
            cmdParameterAdd("@orderType", DbType.String, .vOrderType, cmd)
            cmdParameterAdd("@operatorID", DbType.String, .vOperatorID, cmd)
            cmdParameterAdd("@operatorName", DbType.String, .vOperatorName, cmd)
            cmdParameterAdd("@transactionTime", DbType.DateTime, .vTransactionTime, cmd)
            cmdParameterAdd("@doneTransactionTime", DbType.DateTime, .vDoneTransactionTime, cmd)
            cmdParameterAdd("@invoiceNo", DbType.Double, .vInvoiceNo, cmd)
            cmdParameterAdd("@status", DbType.Int32, .vStatus, cmd)
            cmdParameterAdd("@terminalNo", DbType.Int32, .vTerminalNo, cmd)
            cmdParameterAdd("@nTimeCall", DbType.Int32, .vNTimeCall, cmd)
            cmdParameterAdd("@typeCall", DbType.Int32, .vTypeCall, cmd)
            ' ID is added last because WHERE ID = ? is the last placeholder in the text.
            cmdParameterAdd("@ID", DbType.String, .vID, cmd)
        End With
        cmd.CommandText = sql.ToString
        mState = con.State
        Try
            If (con.State = ConnectionState.Closed) Then
                con.Open()
            End If
            qualifyParameterDBCommand(cmd)
            If (cmd.ExecuteNonQuery() = 0) Then
                result = False
            Else
                result = True
            End If
        Catch ex As Exception
            result = False
            displayError(ex, errorType.sql, True, "", True)
        Finally
            If (mState = ConnectionState.Closed) Then
                con.Close()
            End If
        End Try
        Return result
    End Function

    ''' <summary>
    ''' Loads the systemCall with the given ID. When no row matches, or on error, a new default
    ''' systemCall is returned, so a missing record appears as a default object rather than Nothing.
    ''' If several rows share the ID, the fields of the last row read win.
    ''' </summary>
    Public Function getSystemCall(ByVal initID As String) As systemCall
        Dim sql As New StringBuilder
        Dim con As DbConnection = DBfactory.CreateConnection
        con.ConnectionString = trnConString
        Dim cmd As DbCommand = con.CreateCommand
        Dim dr As DbDataReader
        Dim result As New systemCall
        cmd.Connection = con
        cmd.CommandType = CommandType.Text
        sql.Append("SELECT *  FROM [systemCall] where ID = ?")
        cmdParameterAdd("@ID", DbType.String, initID, cmd)
        cmd.CommandText = sql.ToString
        Dim mState = con.State
        Try
            If (con.State = ConnectionState.Closed) Then
                con.Open()
            End If
            qualifyParameterDBCommand(cmd)
            dr = cmd.ExecuteReader(CommandBehavior.Default)
            Do While dr.Read()
                With result
                    .vID = dr.Item("ID").ToString
                    .vRemark = dr.Item("remark").ToString
                    .vTableNo = dr.Item("tableNo").ToString
                    .vOrderType = dr.Item("orderType").ToString
                    .vOperatorID = dr.Item("operatorID").ToString
                    .vOperatorName = dr.Item("operatorName").ToString
                    ' If transactionTime cannot be converted, for example a DBNull value, both
                    ' dates keep their defaults because the second assignment is skipped. If only
                    ' doneTransactionTime fails, transactionTime keeps the loaded value. The rest
                    ' of the row still loads either way.
                    Try
                        .vTransactionTime = CDate(dr.Item("transactionTime"))
                        .vDoneTransactionTime = CDate(dr.Item("doneTransactionTime"))
                    Catch ex1 As Exception
                    End Try
                    ' The numeric columns are read through posCommonApi.valDB with 0 as the second
                    ' argument, and the four integer fields are narrowed with CInt.
                    .vInvoiceNo = posCommonApi.valDB(dr.Item("invoiceNo"), 0)
                    .vStatus = CInt(posCommonApi.valDB(dr.Item("status"), 0))
                    .vTerminalNo = CInt(posCommonApi.valDB(dr.Item("terminalNo"), 0))
                    .vNTimeCall = CInt(posCommonApi.valDB(dr.Item("nTimeCall"), 0))
                    .vTypeCall = CInt(posCommonApi.valDB(dr.Item("typeCall"), 0))
                End With
            Loop
            dr.Close()
        Catch ex As Exception
            result = New systemCall
            displayError(ex, errorType.sql, True, "", True)
        Finally
            If (mState = ConnectionState.Closed) Then
                con.Close()
            End If
        End Try
        Return result
    End Function

    ''' <summary>
    ''' Lists systemCall rows of one typeCall whose transactionTime lies in the inclusive range.
    ''' Results can be filtered by status (-1 means any) and limited to the first initNNumOfTop rows
    ''' (-1 means no limit). Without the DESC flag there is no ORDER BY, so both the row order and
    ''' which rows TOP keeps are left to the database.
    ''' </summary>
    Public Function getListSystemCall(ByVal initStartTime As Date, ByVal initStopTime As Date, ByVal initTypeCall As Integer, Optional initStatus As Integer = -1, Optional initNNumOfTop As Integer = -1, Optional initIsSortByTransactionDESC As Boolean = False) As List(Of systemCall)
        Dim sql As New StringBuilder
        Dim con As DbConnection = DBfactory.CreateConnection
        con.ConnectionString = trnConString
        Dim cmd As DbCommand = con.CreateCommand
        Dim dr As DbDataReader
        Dim results As New List(Of systemCall)
        Dim result As New systemCall
        cmd.Connection = con
        cmd.CommandType = CommandType.Text
        If (initNNumOfTop <> -1) Then
            ' The row limit is concatenated into the SQL text rather than bound. Since it is an
            ' Integer, its text is digits with an optional sign. Values other than -1 are used as
            ' given, so 0 gives TOP 0 and an empty list.
            sql.Append("Select Top " & initNNumOfTop & " * ")
        Else
            sql.Append("SELECT * ")
        End If
        sql.Append("  FROM [systemCall] where transactionTime between ? and ? ")
        cmdParameterAdd("@transactionTime", DbType.DateTime, initStartTime, cmd)
        cmdParameterAdd("@transactionTime1", DbType.DateTime, initStopTime, cmd)
        ' typeCall is always required, unlike the status filter.
        sql.Append(" and typeCall = ? ")
        cmdParameterAdd("@typeCall", DbType.Int32, initTypeCall, cmd)
        If (initStatus <> -1) Then
            sql.Append(" and status = ? ")
            cmdParameterAdd("@status", DbType.Int32, initStatus, cmd)
        End If
        If (initIsSortByTransactionDESC) Then
            sql.Append(" order by transactionTime DESC ")
        End If
        cmd.CommandText = sql.ToString
        Dim mState = con.State
        Try
            If (con.State = ConnectionState.Closed) Then
                con.Open()
            End If
            qualifyParameterDBCommand(cmd)
            dr = cmd.ExecuteReader(CommandBehavior.Default)
            Do While dr.Read()
                ' A new object is needed for each row. Reusing one instance would make every list
                ' entry the same object holding the last row.
                result = New systemCall
                With result
                    .vID = dr.Item("ID").ToString
                    .vRemark = dr.Item("remark").ToString
                    .vTableNo = dr.Item("tableNo").ToString
                    .vOrderType = dr.Item("orderType").ToString
                    .vOperatorID = dr.Item("operatorID").ToString
                    .vOperatorName = dr.Item("operatorName").ToString
                    Try
                        .vTransactionTime = CDate(dr.Item("transactionTime"))
                        .vDoneTransactionTime = CDate(dr.Item("doneTransactionTime"))
                    Catch ex1 As Exception
                    End Try
                    .vInvoiceNo = posCommonApi.valDB(dr.Item("invoiceNo"), 0)
                    .vStatus = CInt(posCommonApi.valDB(dr.Item("status"), 0))
                    .vTerminalNo = CInt(posCommonApi.valDB(dr.Item("terminalNo"), 0))
                    .vNTimeCall = CInt(posCommonApi.valDB(dr.Item("nTimeCall"), 0))
                    .vTypeCall = CInt(posCommonApi.valDB(dr.Item("typeCall"), 0))
                End With
                results.Add(result)
            Loop
            dr.Close()
        Catch ex As Exception
            results = New List(Of systemCall)
            ' Unlike most methods here, this passes False for both displayError flags. On failure
            ' an empty list is returned.
            displayError(ex, errorType.sql, False, "", False)
        Finally
            If (mState = ConnectionState.Closed) Then
                con.Close()
            End If
        End Try
        Return results
    End Function

    ''' <summary>
    ''' Updates only the operator, completion time and status of one ID and leaves the other columns
    ''' untouched. Returns False when no row matched or on error.
    ''' </summary>
    Public Function updateSystemCallStatus(ByVal initID As String, ByVal initStatus As Integer, ByVal initDoneTransactionTime As Date, ByVal initOperatorID As String, ByVal initOperatorName As String) As Boolean
        Dim con As DbConnection
        Dim cmd As DbCommand
        Dim sql As New StringBuilder
        con = DBfactory.CreateConnection
        con.ConnectionString = trnConString
        cmd = con.CreateCommand
        cmd.CommandType = CommandType.Text
        cmd.Connection = con
        sql.AppendLine(" UPDATE [systemCall]")
        sql.AppendLine(" SET [operatorID] = ?")
        sql.AppendLine(" ,[operatorName] = ?")
        sql.AppendLine(" ,[doneTransactionTime] = ?")
        sql.AppendLine(" ,[status] = ?")
        sql.AppendLine(" WHERE ID = ?")
        cmdParameterAdd("@operatorID", DbType.String, initOperatorID, cmd)
        cmdParameterAdd("@operatorName", DbType.String, initOperatorName, cmd)
        cmdParameterAdd("@doneTransactionTime", DbType.DateTime, initDoneTransactionTime, cmd)
        cmdParameterAdd("@status", DbType.Int32, initStatus, cmd)
        cmdParameterAdd("@ID", DbType.String, initID, cmd)
        cmd.CommandText = sql.ToString
        Dim result As Boolean
        Dim mState = con.State
        Try
            If (con.State = ConnectionState.Closed) Then
                con.Open()
            End If
            qualifyParameterDBCommand(cmd)
            If (cmd.ExecuteNonQuery() = 0) Then
                result = False
            Else
                result = True
            End If
        Catch ex As Exception
            result = False
            displayError(ex, errorType.sql, True, "", True)
        Finally
            If (mState = ConnectionState.Closed) Then
                con.Close()
            End If
        End Try
        Return result
    End Function

    ''' <summary>
    ''' Moves screenCallingNo calls from status 0 to status 1 once more than the given number of
    ''' minutes have passed since transactionTime. The time is measured with the server clock
    ''' through GETDATE, not the client's. Returns True only if at least one row changed, so False
    ''' also means nothing was due.
    ''' </summary>
    Public Function clearSystemCallStatusForScreenCallingNoByAfterNMinute(ByVal initAfterNMinuteClearScreenCallingNo As Double) As Boolean
        Dim con As DbConnection
        Dim cmd As DbCommand
        Dim sql As New StringBuilder
        con = DBfactory.CreateConnection
        con.ConnectionString = trnConString
        cmd = con.CreateCommand
        cmd.CommandType = CommandType.Text
        cmd.Connection = con
        sql.AppendLine(" UPDATE [systemCall]")
        sql.AppendLine(" SET [status] = ?")
        ' DATEDIFF(minute, ...) counts minute boundaries crossed, not elapsed time. With 5
        ' minutes, a call at 10:00:50 qualifies at 10:06:00 (6 > 5) but not at 10:05:59 (5).
        sql.AppendLine(" WHERE  DATEDIFF(minute, transactionTime, GETDATE() ) > ? and typeCall  = ? and status  = ? ")
        ' The two status parameters differ only by position: the first is the value written by
        ' SET, the last is the value required by WHERE.
        cmdParameterAdd("@status", DbType.Int32, 1, cmd)
        cmdParameterAdd("@nMinutes", DbType.Double, initAfterNMinuteClearScreenCallingNo, cmd)
        cmdParameterAdd("@typeCall", DbType.Int32, typeSystemCall.screenCallingNo, cmd)
        cmdParameterAdd("@status1", DbType.Int32, 0, cmd)
        cmd.CommandText = sql.ToString
        Dim result As Boolean
        Dim mState = con.State
        Try
            If (con.State = ConnectionState.Closed) Then
                con.Open()
            End If
            qualifyParameterDBCommand(cmd)
            If (cmd.ExecuteNonQuery() = 0) Then
                result = False
            Else
                result = True
            End If
        Catch ex As Exception
            result = False
            ' Failures are reported with False flags, as in getListSystemCall.
            displayError(ex, errorType.sql, False, "", False)
        Finally
            If (mState = ConnectionState.Closed) Then
                con.Close()
            End If
        End Try
        Return result
    End Function

#End Region

End Class

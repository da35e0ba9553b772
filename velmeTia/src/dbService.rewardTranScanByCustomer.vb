' Data access for the rewardTranScanByCustomer table, plus a count and total of voided orders and
' an insert into the clientMessage table. Each method follows the same sequence: build SQL with
' positional ? placeholders, add parameters in the same order through cmdParameterAdd, open the
' connection if it is closed, call qualifyParameterDBCommand, execute, and close the connection in
' Finally only when this method opened it. The reward methods use rwdConString, the voided-order
' total uses trnConString and the client message insert uses webOrderConString. Failures go to
' displayError and come back as False or an empty result rather than as exceptions.
Imports System.Data.Common
Imports System.Text
Partial Public Class dbService
    ''' <summary>
    ''' Inserts one rewardTran row and returns True only when exactly one row is affected. On any
    ''' exception it returns False, reports the error through displayError and writes an error log
    ''' entry holding the serialized rewardTran and its order ID. initIsShowMsg is passed to
    ''' displayError in two argument positions.
    ''' </summary>
    Public Function addNewRewardTranScanByCustomer(ByVal initRewardTran As rewardTran, Optional ByVal initIsShowMsg As Boolean = True) As Boolean
        Dim cmdSqlStatement As New System.Text.StringBuilder
        Dim cnnDatabase As DbConnection = DBfactory.CreateConnection
        cnnDatabase.ConnectionString = rwdConString
        Dim cmdDatabase As DbCommand = cnnDatabase.CreateCommand

        cmdDatabase.CommandType = Data.CommandType.Text
        cmdDatabase.Connection = cnnDatabase
        ' The 15 column names here, the 15 ? marks and the 15 cmdParameterAdd calls below must
        ' stay in the same order. The ? marks are bound by position, so reordering one list
        ' without the others writes values into the wrong columns.
        cmdSqlStatement.AppendLine(" INSERT INTO [rewardTranScanByCustomer]")
        cmdSqlStatement.AppendLine(" ([ID]")
        cmdSqlStatement.AppendLine(" ,[rewardID]")
        cmdSqlStatement.AppendLine(" ,[orderID]")
        cmdSqlStatement.AppendLine(" ,[remark]")
        cmdSqlStatement.AppendLine(" ,[tranAction]")
        cmdSqlStatement.AppendLine(" ,[operatorByName]")
        cmdSqlStatement.AppendLine(" ,[storeID]")
        cmdSqlStatement.AppendLine(" ,[point]")
        cmdSqlStatement.AppendLine(" ,[terminal]")
        cmdSqlStatement.AppendLine(" ,[invoiceTime]")
        cmdSqlStatement.AppendLine(" ,[operatorByID]")
        cmdSqlStatement.AppendLine(" ,[lastUpdateTime]")
        cmdSqlStatement.AppendLine(" ,[sychroTime]")
        cmdSqlStatement.AppendLine(" ,[intStatus]")
        cmdSqlStatement.AppendLine(" ,[expireDate])")
        cmdSqlStatement.AppendLine(" VALUES (?,?,?,?,?,?,?,?,?,?,?,?,?,?,?)")
        With initRewardTran
            Call cmdParameterAdd("@ID", DbType.String, .vID, cmdDatabase)
            Call cmdParameterAdd("@rewardID", DbType.String, .vRewardID, cmdDatabase)
            Call cmdParameterAdd("@orderID", DbType.String, .vOrderID, cmdDatabase)
            Call cmdParameterAdd("@remark", DbType.String, .vRemark, cmdDatabase)
            Call cmdParameterAdd("@tranAction", DbType.String, .vTranAction, cmdDatabase)
            Call cmdParameterAdd("@operatorByName", DbType.String, .vOperatorByName, cmdDatabase)
            Call cmdParameterAdd("@storeID", DbType.String, .vStoreID, cmdDatabase)
            ' point is sent as Double and terminal as Int32. Every other field here is sent as
            ' String or DateTime.
            Call cmdParameterAdd("@point", DbType.Double, .vPoint, cmdDatabase)
            Call cmdParameterAdd("@terminal", DbType.Int32, .vTerminal, cmdDatabase)
            Call cmdParameterAdd("@invoiceTime", DbType.DateTime, .vInvoiceTime, cmdDatabase)
            Call cmdParameterAdd("@operatorByID", DbType.String, .vOperatorByID, cmdDatabase)
            Call cmdParameterAdd("@lastUpdateTime", DbType.DateTime, .vLastUpdateTime, cmdDatabase)
            Call cmdParameterAdd("@sychroTime", DbType.DateTime, .vSychroTime, cmdDatabase)
            Call cmdParameterAdd("@intStatus", Data.DbType.Int32, .vIntStatus, cmdDatabase)
            Call cmdParameterAdd("@expireDate", DbType.DateTime, .vExpireDate, cmdDatabase)

        End With

        cmdDatabase.CommandText = cmdSqlStatement.ToString

        ' Remembers whether the connection was already open, so the Finally block closes it only
        ' if this method opened it.
        Dim statusTable As Data.ConnectionState = cnnDatabase.State
        Try
            If cnnDatabase.State = Data.ConnectionState.Closed Then cnnDatabase.Open()
            ' Runs after the connection is opened and after every parameter has been added, just
            ' before execution.
            Call qualifyParameterDBCommand(cmdDatabase)
            ' Any count other than 1 is treated as failure. This includes 0 when nothing was
            ' inserted.
            If cmdDatabase.ExecuteNonQuery = 1 Then
                addNewRewardTranScanByCustomer = True
            Else
                addNewRewardTranScanByCustomer = False
            End If
        Catch objException As Exception
            addNewRewardTranScanByCustomer = False
            ' The rewardTran is serialized and logged with its order ID, so a failed insert can be
            ' traced after the message is gone.
            displayError(objException, defineVariable.errorType.sql, initIsShowMsg, , initIsShowMsg)
            addErrorLogDB(takeOrderFunction.buildErrorLog(posCommonApi.SerializeAnObject(initRewardTran), initRewardTran.vOrderID))
        Finally
            If statusTable = Data.ConnectionState.Closed Then cnnDatabase.Close()
        End Try
    End Function
    ''' <summary>
    ''' Overwrites every column except ID and sychroTime for the row whose ID matches
    ''' initRewardTran.vID. It returns True when at least one row changed and False when no row
    ''' matched or an error occurred. Errors are always shown, since this method has no flag to
    ''' silence them.
    ''' </summary>
    Public Function updateRewardTranScanByCustomer(ByVal initRewardTran As rewardTran) As Boolean
        Dim myCmdStringSQL As New System.Text.StringBuilder
        Dim cnnDatabase As DbConnection = DBfactory.CreateConnection
        cnnDatabase.ConnectionString = rwdConString
        Dim cmdDatabase As DbCommand = cnnDatabase.CreateCommand
        cmdDatabase.CommandType = Data.CommandType.Text
        cmdDatabase.Connection = cnnDatabase
        myCmdStringSQL.AppendLine(" UPDATE [rewardTranScanByCustomer]")
        myCmdStringSQL.AppendLine(" SET [rewardID] = ?")
        myCmdStringSQL.AppendLine(" ,[orderID] = ?")
        myCmdStringSQL.AppendLine(" ,[remark] = ?")
        myCmdStringSQL.AppendLine(" ,[tranAction] = ?")
        myCmdStringSQL.AppendLine(" ,[operatorByName] = ?")
        myCmdStringSQL.AppendLine(" ,[storeID] = ?")
        myCmdStringSQL.AppendLine(" ,[point] = ?")
        myCmdStringSQL.AppendLine(" ,[terminal] = ?")
        myCmdStringSQL.AppendLine(" ,[invoiceTime] = ?")
        myCmdStringSQL.AppendLine(" ,[operatorByID] = ?")
        myCmdStringSQL.AppendLine(" ,[lastUpdateTime] = ?")
        myCmdStringSQL.AppendLine(" ,[intStatus] = ?")
        myCmdStringSQL.AppendLine(" ,[expireDate] = ?")
        ' The WHERE placeholder comes last in the SQL, so the @ID parameter must also be added
        ' last. sychroTime is not in the SET list, so an update never changes it.
        myCmdStringSQL.AppendLine(" WHERE ID = ?")
        With initRewardTran
            Call cmdParameterAdd("@rewardID", DbType.String, .vRewardID, cmdDatabase)
            Call cmdParameterAdd("@orderID", DbType.String, .vOrderID, cmdDatabase)
            Call cmdParameterAdd("@remark", DbType.String, .vRemark, cmdDatabase)
            Call cmdParameterAdd("@tranAction", DbType.String, .vTranAction, cmdDatabase)
            Call cmdParameterAdd("@operatorByName", DbType.String, .vOperatorByName, cmdDatabase)
            Call cmdParameterAdd("@storeID", DbType.String, .vStoreID, cmdDatabase)
            Call cmdParameterAdd("@point", DbType.Double, .vPoint, cmdDatabase)
            Call cmdParameterAdd("@terminal", DbType.Int32, .vTerminal, cmdDatabase)
            Call cmdParameterAdd("@invoiceTime", DbType.DateTime, .vInvoiceTime, cmdDatabase)
            Call cmdParameterAdd("@operatorByID", DbType.String, .vOperatorByID, cmdDatabase)
            Call cmdParameterAdd("@lastUpdateTime", DbType.DateTime, .vLastUpdateTime, cmdDatabase)
            Call cmdParameterAdd("@intStatus", DbType.Int32, .vIntStatus, cmdDatabase)
            Call cmdParameterAdd("@expireDate", DbType.DateTime, .vExpireDate, cmdDatabase)
            Call cmdParameterAdd("@ID", DbType.String, .vID, cmdDatabase)
        End With

        cmdDatabase.CommandText = myCmdStringSQL.ToString

        Dim statusTable As Data.ConnectionState = cnnDatabase.State
        Try
            If cnnDatabase.State = Data.ConnectionState.Closed Then cnnDatabase.Open()
            Call qualifyParameterDBCommand(cmdDatabase)
            ' A zero count means no row had that ID. Returning False lets callers tell "not found"
            ' apart from an update that succeeded.
            If cmdDatabase.ExecuteNonQuery = 0 Then
                updateRewardTranScanByCustomer = False
            Else
                updateRewardTranScanByCustomer = True
            End If
        Catch objException As Exception
            updateRewardTranScanByCustomer = False
            displayError(objException, defineVariable.errorType.sql, True, , True)
        Finally
            If statusTable = Data.ConnectionState.Closed Then cnnDatabase.Close()
        End Try
    End Function
    ''' <summary>
    ''' Deletes by ID, by order ID, or by both combined with AND. For example, ID "A" with order ""
    ''' produces "WHERE ID = ?", and ID "" with order "B" produces "where orderID = ?". It returns
    ''' True when at least one row was removed.
    ''' </summary>
    Public Function deletedRewardTranScanByCustomer(ByVal initRewardTranScanByCustomerID As String, Optional ByVal initOrderID As String = "", Optional ByVal initIsShowMsg As Boolean = True) As Boolean
        Dim myCmdStringSQL As New System.Text.StringBuilder
        Dim cnnDatabase As DbConnection = DBfactory.CreateConnection
        cnnDatabase.ConnectionString = rwdConString
        Dim cmdDatabase As DbCommand = cnnDatabase.CreateCommand
        cmdDatabase.CommandType = Data.CommandType.Text
        cmdDatabase.Connection = cnnDatabase
        ' When both filters are empty the method returns False without running any SQL. This guard
        ' stops an unfiltered DELETE from clearing the whole table.
        If initRewardTranScanByCustomerID = "" And initOrderID = "" Then Return False
        myCmdStringSQL.AppendLine(" DELETE FROM [rewardTranScanByCustomer] ")
        If initRewardTranScanByCustomerID <> "" Then
            myCmdStringSQL.AppendLine(" WHERE ID = ?")
            Call cmdParameterAdd("@ID", DbType.String, initRewardTranScanByCustomerID, cmdDatabase)
        End If
        If initOrderID <> "" Then
            ' The order filter uses AND when an ID clause already exists and WHERE otherwise. The
            ' parameters are added in the same order as their clauses, which keeps the positional
            ' binding right.
            If initRewardTranScanByCustomerID <> "" Then
                myCmdStringSQL.AppendLine(" and orderID = ? ")
            Else
                myCmdStringSQL.AppendLine(" where orderID = ? ")
            End If
            Call cmdParameterAdd("@OrderID", DbType.String, initOrderID, cmdDatabase)
        End If
        cmdDatabase.CommandText = myCmdStringSQL.ToString

        Dim statusTable As Data.ConnectionState = cnnDatabase.State
        Try
            If cnnDatabase.State = Data.ConnectionState.Closed Then cnnDatabase.Open()
            Call qualifyParameterDBCommand(cmdDatabase)
            ' A zero count, meaning no matching row, is reported as False, the same as a failure.
            If cmdDatabase.ExecuteNonQuery = 0 Then
                deletedRewardTranScanByCustomer = False
            Else
                deletedRewardTranScanByCustomer = True
            End If
        Catch objException As Exception
            deletedRewardTranScanByCustomer = False
            displayError(objException, defineVariable.errorType.sql, initIsShowMsg, , initIsShowMsg)
        Finally
            If statusTable = Data.ConnectionState.Closed Then cnnDatabase.Close()
        End Try
    End Function
    ''' <summary>
    ''' Reads one rewardTran by ID, by order ID, or by both. If neither is given, or nothing
    ''' matches, it returns a new rewardTran with default values and never Nothing. Errors are
    ''' passed to displayError with False as the third argument, unlike the other methods here.
    ''' </summary>
    Public Function getRewardTranScanByCustomer(ByVal initRewardTranScanByCustomerID As String, Optional ByVal initOrderID As String = "") As rewardTran
        Dim myCmdStringSQL As New System.Text.StringBuilder
        Dim cnnDatabase As DbConnection = DBfactory.CreateConnection
        cnnDatabase.ConnectionString = rwdConString
        Dim cmdDatabase As DbCommand = cnnDatabase.CreateCommand
        Dim dtrData As DbDataReader
        Dim result As New rewardTran
        cmdDatabase.Connection = cnnDatabase
        cmdDatabase.CommandType = Data.CommandType.Text

        ' When both filters are empty, the default object is returned without a query.
        If initRewardTranScanByCustomerID = "" And initOrderID = "" Then Return result
        myCmdStringSQL.AppendLine("SELECT * FROM [rewardTranScanByCustomer] ")
        ' The filter is built exactly as in deletedRewardTranScanByCustomer: a WHERE on ID, then
        ' AND or WHERE on orderID depending on whether an ID was given.
        If initRewardTranScanByCustomerID <> "" Then
            myCmdStringSQL.AppendLine(" where ID = ? ")
            Call cmdParameterAdd("@ID", DbType.String, initRewardTranScanByCustomerID, cmdDatabase)
        End If
        If initOrderID <> "" Then
            If initRewardTranScanByCustomerID <> "" Then
                myCmdStringSQL.AppendLine(" and orderID = ? ")
            Else
                myCmdStringSQL.AppendLine(" where orderID = ? ")
            End If
            Call cmdParameterAdd("@OrderID", DbType.String, initOrderID, cmdDatabase)
        End If
        cmdDatabase.CommandText = myCmdStringSQL.ToString
        Dim statusTable As Data.ConnectionState = cnnDatabase.State
        Try
            If cnnDatabase.State = Data.ConnectionState.Closed Then cnnDatabase.Open()
            Call qualifyParameterDBCommand(cmdDatabase)
            dtrData = cmdDatabase.ExecuteReader(CommandBehavior.Default)
            ' The same result object is filled again for each row read. If several rows match, for
            ' example a search by order ID alone, the last row read is the one returned.
            While dtrData.Read
                With result
                    .vID = dtrData.Item("ID").ToString
                    .vRewardID = dtrData.Item("rewardID").ToString
                    .vOrderID = dtrData.Item("orderID").ToString
                    .vRemark = dtrData.Item("remark").ToString
                    .vTranAction = dtrData.Item("tranAction").ToString
                    .vOperatorByName = dtrData.Item("operatorByName").ToString
                    .vStoreID = dtrData.Item("storeID").ToString
                    ' point, terminal and intStatus go through valDB rather than ToString, because
                    ' they are stored as numbers on rewardTran.
                    .vPoint = valDB(dtrData.Item("point"))
                    .vTerminal = valDB(dtrData.Item("terminal"))
                    ' Each date column is assigned in its own empty Try. If the assignment fails,
                    ' for example on a NULL value, that field keeps its default and the rest of
                    ' the row is still read.
                    Try
                        .vInvoiceTime = dtrData.Item("invoiceTime")
                    Catch ex As Exception
                    End Try
                    .vOperatorByID = dtrData.Item("operatorByID").ToString
                    Try
                        .vLastUpdateTime = dtrData.Item("lastUpdateTime")
                    Catch ex As Exception
                    End Try
                    Try
                        .vSychroTime = dtrData.Item("sychroTime")
                    Catch ex As Exception
                    End Try
                    .vIntStatus = valDB(dtrData.Item("intStatus"))
                    Try
                        .vExpireDate = dtrData.Item("expireDate")
                    Catch ex As Exception
                    End Try
                End With
            End While
            dtrData.Close()
        Catch objException As Exception
            ' On a failure partway through reading, the method still returns result, holding
            ' whatever fields had been filled so far.
            displayError(objException, defineVariable.errorType.sql, False, , True)
        Finally
            If statusTable = Data.ConnectionState.Closed Then cnnDatabase.Close()
        End Try
        Return result
    End Function
    ''' <summary>
    ''' Returns every rewardTran whose invoiceTime falls between initStartTime and initStopTime,
    ''' with both ends included because the SQL uses BETWEEN. It can be limited to one terminal.
    ''' When there are no matches or an error occurs, the list is empty or holds only the rows read
    ''' before the error.
    ''' </summary>
    Public Function getListRewardTranScanByCustomer(ByVal initStartTime As Date, ByVal initStopTime As Date, Optional ByVal initIsShowMsg As Boolean = True, Optional ByVal initTerminal As Integer = -1) As List(Of rewardTran)
        Dim cnnDatabase As DbConnection = DBfactory.CreateConnection
        cnnDatabase.ConnectionString = rwdConString
        Dim cmdDatabase As DbCommand = cnnDatabase.CreateCommand
        Dim dtrData As DbDataReader
        Dim result As New rewardTran
        Dim myList As New List(Of rewardTran)
        cmdDatabase.Connection = cnnDatabase
        cmdDatabase.CommandType = Data.CommandType.Text
        cmdDatabase.CommandText = "SELECT * FROM [rewardTranScanByCustomer] where [invoiceTime] between ? and  ? "
        Call cmdParameterAdd("@invoiceTime", Data.DbType.DateTime, initStartTime, cmdDatabase)
        Call cmdParameterAdd("@invoiceTime1", Data.DbType.DateTime, initStopTime, cmdDatabase)
        ' -1 is the value meaning "all terminals". Any other value, including 0, adds a terminal
        ' filter. The AND clause is appended after the two time placeholders, so its parameter is
        ' added third.
        If initTerminal <> -1 Then
            cmdDatabase.CommandText += " and terminal = ? "
            Call cmdParameterAdd("@terminal", Data.DbType.Int32, initTerminal, cmdDatabase)
        End If
        Dim statusTable As Data.ConnectionState = cnnDatabase.State
        Try
            If cnnDatabase.State = Data.ConnectionState.Closed Then cnnDatabase.Open()
            Call qualifyParameterDBCommand(cmdDatabase)
            dtrData = cmdDatabase.ExecuteReader(CommandBehavior.Default)
            While dtrData.Read
                ' A new object is created for each row before it is added. Without this, every
                ' list entry would point to the same object and show only the last row.
                result = New rewardTran
                With result
                    .vID = dtrData.Item("ID").ToString
                    .vRewardID = dtrData.Item("rewardID").ToString
                    .vOrderID = dtrData.Item("orderID").ToString
                    .vRemark = dtrData.Item("remark").ToString
                    .vTranAction = dtrData.Item("tranAction").ToString
                    .vOperatorByName = dtrData.Item("operatorByName").ToString
                    .vStoreID = dtrData.Item("storeID").ToString
                    .vPoint = valDB(dtrData.Item("point"))
                    .vTerminal = valDB(dtrData.Item("terminal"))
                    ' The date columns use empty Try blocks, as in getRewardTranScanByCustomer, so
                    ' a failed date assignment leaves that field at its default.
                    Try
                        .vInvoiceTime = dtrData.Item("invoiceTime")
                    Catch ex As Exception
                    End Try
                    .vOperatorByID = dtrData.Item("operatorByID").ToString
                    Try
                        .vLastUpdateTime = dtrData.Item("lastUpdateTime")
                    Catch ex As Exception
                    End Try
                    Try
                        .vSychroTime = dtrData.Item("sychroTime")
                    Catch ex As Exception
                    End Try
                    .vIntStatus = valDB(dtrData.Item("intStatus"))
                    Try
                        .vExpireDate = dtrData.Item("expireDate")
                    Catch ex As Exception
                    End Try
                End With
                myList.Add(result)
            End While
            dtrData.Close()
        Catch objException As Exception
            displayError(objException, defineVariable.errorType.sql, initIsShowMsg, , initIsShowMsg)
        Finally
            If statusTable = Data.ConnectionState.Closed Then cnnDatabase.Close()
        End Try
        Return myList
    End Function
    ''' <summary>
    ''' Counts and sums the total of orders in the transaction database whose orderStatus is "Void"
    ''' and whose splitStatus is none. The time window uses invoiceOrderTime when isInvoiceTime is
    ''' True and checkInTime otherwise. Optional filters apply to terminal, initial employee, store,
    ''' order type and a raw SQL clause, where -1 and "" mean "no filter". It returns a returnData
    ''' holding Name, Counts and total.
    ''' </summary>
    Public Function getTotalVoidForOrder(ByVal initStartTime As Date _
                                         , ByVal initStopTime As Date _
                                            , Optional ByVal initTerminalNo As Integer = -1 _
                                            , Optional ByVal initEmployeeID As String = "" _
                                            , Optional ByVal isInvoiceTime As Boolean = False _
                                            , Optional ByVal initStoreID As String = "" _
                                            , Optional ByVal initSQlClause As String = "" _
                                            , Optional ByVal initTypeOrder As Integer = -1) As returnData
        Dim cnnDatabase As DbConnection = DBfactory.CreateConnection
        cnnDatabase.ConnectionString = trnConString
        Dim cmdDatabase As DbCommand = cnnDatabase.CreateCommand
        Dim dtrData As DbDataReader
        Dim result As returnData
        Dim cmdSql As New System.Text.StringBuilder
        ' The command timeout is set to 90 seconds for this aggregate over the order table.
        cmdDatabase.CommandTimeout = 90
        cmdDatabase.Connection = cnnDatabase
        cmdDatabase.CommandType = Data.CommandType.Text
        ' An aggregate with no GROUP BY returns exactly one row even when nothing matches. In that
        ' case Counts is 0 and sum(total) is NULL, which the read loop below handles.
        cmdSql.Append("SELECT 'Check Voided' as Name ,count(*) as Counts,sum([total]) as total FROM [transactionPos].[dbo].[order]")
        If isInvoiceTime Then
            cmdSql.Append(" where [invoiceOrderTime] BETWEEN ? AND ?")
        Else
            cmdSql.Append(" where [checkInTime] BETWEEN ? AND ?")
        End If
        cmdSql.Append(" and [orderStatus] = ? ")
        cmdSql.Append(" and [splitStatus] = ? ")

        ' The optional clauses are appended in the order terminal, employee, store, raw clause,
        ' type. The parameter block below must add the placeholder parameters in that same order,
        ' because ? marks bind by position.
        If initTerminalNo <> -1 Then
            cmdSql.Append(" and [terminalNo] = ?")
        End If
        If initEmployeeID <> "" Then
            cmdSql.Append(" and [initialOrderBy] = ?")
        End If
        If initStoreID <> "" Then
            cmdSql.Append(" and [storeID] = ?")
        End If
        ' initSQlClause is appended as given, joined with AND, and no parameter is added for it.
        ' It must therefore contain no ? mark, or every later parameter, such as typeOrder, would
        ' bind to the wrong placeholder.
        If initSQlClause <> "" Then
            cmdSql.Append(" and " & initSQlClause)
        End If
        If initTypeOrder <> -1 Then
            cmdSql.Append(" and [typeOrder] = ?")
        End If
        ' The two time parameters are added first, matching the BETWEEN placeholders that come
        ' first in the SQL.
        If isInvoiceTime Then
            Call cmdParameterAdd("@invoiceOrderTime", Data.DbType.DateTime, initStartTime, cmdDatabase)
            Call cmdParameterAdd("@invoiceOrderTime1", Data.DbType.DateTime, initStopTime, cmdDatabase)
        Else
            Call cmdParameterAdd("@checkInTime", Data.DbType.DateTime, initStartTime, cmdDatabase)
            Call cmdParameterAdd("@checkInTime2", Data.DbType.DateTime, initStopTime, cmdDatabase)
        End If

        ' The status filter values are fixed here rather than passed in: "Void" for orderStatus,
        ' and splitStatus.none sent as Int32.
        Call cmdParameterAdd("@orderStatus", Data.DbType.String, "Void", cmdDatabase)
        Call cmdParameterAdd("@splitStatus", Data.DbType.Int32, defineVariable.splitStatus.none, cmdDatabase)
        If initTerminalNo <> -1 Then
            Call cmdParameterAdd("@terminalNo", Data.DbType.Int32, initTerminalNo, cmdDatabase)
        End If
        If initEmployeeID <> "" Then
            Call cmdParameterAdd("@initialOrderBy", Data.DbType.String, initEmployeeID, cmdDatabase)
        End If
        If initStoreID <> "" Then
            Call cmdParameterAdd("@storeID", Data.DbType.String, initStoreID, cmdDatabase)
        End If

        If initTypeOrder <> -1 Then
            Call cmdParameterAdd("@typeOrder", Data.DbType.Int32, initTypeOrder, cmdDatabase)
        End If

        cmdDatabase.CommandText = cmdSql.ToString
        Dim statusTable As Data.ConnectionState = cnnDatabase.State
        Try
            If cnnDatabase.State = Data.ConnectionState.Closed Then cnnDatabase.Open()
            Call qualifyParameterDBCommand(cmdDatabase)
            dtrData = cmdDatabase.ExecuteReader(CommandBehavior.Default)
            While dtrData.Read
                result = New returnData
                With result
                    .vCount = dtrData.Item("Counts")
                    ' A NULL total, meaning no voided orders matched, is stored as 0. For example,
                    ' an empty window gives vCount 0 and vTotal 0.
                    If Convert.IsDBNull(dtrData.Item("total")) Then
                        .vTotal = 0
                    Else
                        .vTotal = dtrData.Item("total")
                    End If
                    .vNameID = dtrData.Item("Name")
                End With
            End While
            dtrData.Close()
        Catch objException As Exception
            ' On error, a new returnData is returned instead of Nothing, so callers can still read
            ' its fields.
            result = New returnData
            displayError(objException, defineVariable.errorType.sql, True, , True)
        Finally
            If statusTable = Data.ConnectionState.Closed Then cnnDatabase.Close()
        End Try
        Return result
    End Function
    ''' <summary>
    ''' Inserts one clientMessage row through webOrderConString and returns True when the insert
    ''' affects any row. Errors return False and are shown through displayError only when
    ''' initIsShowErroMsg is True.
    ''' </summary>
    Public Function addNewClientMessage(ByVal initClientMessage As clientMessage, Optional ByVal initIsShowErroMsg As Boolean = True) As Boolean
        Dim cmdSqlStatement As New System.Text.StringBuilder
        Dim cnnDatabase As DbConnection = DBfactory.CreateConnection
        cnnDatabase.ConnectionString = webOrderConString
        Dim cmdDatabase As DbCommand = cnnDatabase.CreateCommand

        cmdDatabase.CommandType = Data.CommandType.Text
        cmdDatabase.Connection = cnnDatabase
        ' The column list, the 21 ? marks and the 21 cmdParameterAdd calls must stay in matching
        ' order.
        cmdSqlStatement.AppendLine(" INSERT INTO [clientMessage]")
        cmdSqlStatement.AppendLine(" ([ID]")
        cmdSqlStatement.AppendLine(" ,[orderID]")
        cmdSqlStatement.AppendLine(" ,[customerID]")
        cmdSqlStatement.AppendLine(" ,[loginID]")
        cmdSqlStatement.AppendLine(" ,[clientIp]")
        cmdSqlStatement.AppendLine(" ,[requestNTime]")
        cmdSqlStatement.AppendLine(" ,[requestMessage]")
        cmdSqlStatement.AppendLine(" ,[responseMessage]")
        cmdSqlStatement.AppendLine(" ,[phoneNo]")
        cmdSqlStatement.AppendLine(" ,[firstName]")
        cmdSqlStatement.AppendLine(" ,[lastName]")
        cmdSqlStatement.AppendLine(" ,[title]")
        cmdSqlStatement.AppendLine(" ,[orderInvoiceNo]")
        cmdSqlStatement.AppendLine(" ,[webOrderInvoiceNo]")
        cmdSqlStatement.AppendLine(" ,[webOrderStatus]")
        cmdSqlStatement.AppendLine(" ,[clientStatus]")
        cmdSqlStatement.AppendLine(" ,[reviewRate]")
        cmdSqlStatement.AppendLine(" ,[xmlSetting]")
        cmdSqlStatement.AppendLine(" ,[createdTime]")
        cmdSqlStatement.AppendLine(" ,[lastUpdateTime]")
        cmdSqlStatement.AppendLine(" ,[storeID])")
        cmdSqlStatement.AppendLine(" VALUES (?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?)")
        With initClientMessage
            Call cmdParameterAdd("@ID", DbType.String, .vID, cmdDatabase)
            Call cmdParameterAdd("@orderID", DbType.String, .vOrderID, cmdDatabase)
            Call cmdParameterAdd("@customerID", DbType.String, .vCustomerID, cmdDatabase)
            Call cmdParameterAdd("@loginID", DbType.String, .vLoginID, cmdDatabase)
            Call cmdParameterAdd("@clientIp", DbType.String, .vClientIp, cmdDatabase)
            Call cmdParameterAdd("@requestNTime", DbType.Int32, .vRequestNTime, cmdDatabase)
            Call cmdParameterAdd("@requestMessage", DbType.String, .vRequestMessage, cmdDatabase)
            Call cmdParameterAdd("@responseMessage", DbType.String, .vResponseMessage, cmdDatabase)
            Call cmdParameterAdd("@phoneNo", DbType.String, .vPhoneNo, cmdDatabase)
            Call cmdParameterAdd("@firstName", DbType.String, .vFirstName, cmdDatabase)
            Call cmdParameterAdd("@lastName", DbType.String, .vLastName, cmdDatabase)
            Call cmdParameterAdd("@title", DbType.String, .vTitle, cmdDatabase)
            ' Both invoice numbers are sent as Double. requestNTime, webOrderStatus, clientStatus
            ' and reviewRate are sent as Int32.
            Call cmdParameterAdd("@orderInvoiceNo", DbType.Double, .vOrderInvoiceNo, cmdDatabase)
            Call cmdParameterAdd("@webOrderInvoiceNo", DbType.Double, .vWebOrderInvoiceNo, cmdDatabase)
            Call cmdParameterAdd("@webOrderStatus", DbType.Int32, .vWebOrderStatus, cmdDatabase)
            Call cmdParameterAdd("@clientStatus", DbType.Int32, .vClientStatus, cmdDatabase)
            Call cmdParameterAdd("@reviewRate", DbType.Int32, .vReviewRate, cmdDatabase)
            Call cmdParameterAdd("@xmlSetting", DbType.String, .vXmlSetting, cmdDatabase)
            Call cmdParameterAdd("@createdTime", DbType.DateTime, .vCreatedTime, cmdDatabase)
            Call cmdParameterAdd("@lastUpdateTime", DbType.DateTime, .vLastUpdateTime, cmdDatabase)
            Call cmdParameterAdd("@storeID", DbType.String, .vStoreID, cmdDatabase)
        End With

        cmdDatabase.CommandText = cmdSqlStatement.ToString

        Dim statusTable As Data.ConnectionState = cnnDatabase.State
        Try
            If cnnDatabase.State = Data.ConnectionState.Closed Then cnnDatabase.Open()
            Call qualifyParameterDBCommand(cmdDatabase)
            ' Unlike addNewRewardTranScanByCustomer, this treats any nonzero row count as success,
            ' not only exactly one.
            If cmdDatabase.ExecuteNonQuery = 0 Then
                addNewClientMessage = False
            Else
                addNewClientMessage = True
            End If
        Catch objException As Exception
            addNewClientMessage = False
            displayError(objException, defineVariable.errorType.sql, initIsShowErroMsg, , initIsShowErroMsg)
        Finally
            If statusTable = Data.ConnectionState.Closed Then cnnDatabase.Close()
        End Try
    End Function
End Class

Imports System.Runtime.InteropServices
Imports System.Text
Partial Public Class dbService

    ''' <summary>
    ''' Reads reward cards, reward-card transactions, voided orders and gift cards, and returns them
    ''' as lists or single objects. The reward and gift-card readers first check a host-service
    ''' setting: when it is 1 they return whatever the matching method of globleRewardHostServices
    ''' returns, and otherwise they query the local database themselves. Every database path follows
    ''' the same order: build the command text and add its positional ? parameters in the order they
    ''' appear, note the connection state, open the connection if it is closed, call
    ''' qualifyParameterDBCommand, read the rows, and in Finally close the connection only if this
    ''' call opened it. On any exception the result is replaced by an empty list or a new object and
    ''' displayError is called, so callers see a failure the same way as finding no rows.
    ''' </summary>
    Function getAllReward(Optional iniSqlClause As String = "") As List(Of reward)
        ' A setting of 1 sends the whole request, including the raw clause, to the host service.
        ' Any other value reads the rewardPos database directly.
        If defineVariable.restaurant.vTypeRewardPointHostService = 1 Then
            Return defineVariable.globleRewardHostServices.getAllRewardWs(iniSqlClause)
        Else
            Dim dbcon As System.Data.Common.DbConnection = DBfactory.CreateConnection
            dbcon.ConnectionString = rwdConString
            Dim dbcmd As System.Data.Common.DbCommand = dbcon.CreateCommand
            Dim oData As System.Data.Common.DbDataReader
            Dim tblData As New reward
            Dim tblDatas As New List(Of reward)
            dbcmd.Connection = dbcon
            dbcmd.CommandType = Data.CommandType.Text
            dbcmd.CommandText = "SELECT * FROM [rewardPos].[dbo].[reward]"
            ' iniSqlClause is appended as literal text after " Where " and is not bound as a
            ' parameter. The caller must pass a complete condition in the database's own syntax.
            ' An empty string returns every reward row.
            If iniSqlClause <> "" Then
                dbcmd.CommandText = dbcmd.CommandText & " Where " & iniSqlClause
            End If
            ' The state is captured before the open, so the Finally block closes the connection
            ' only when this call opened it.
            Dim dbTempState As ConnectionState = dbcon.State
            Try
                If dbcon.State = ConnectionState.Closed Then dbcon.Open()
                qualifyParameterDBCommand(dbcmd)
                ' The 0 is CommandBehavior.Default, the same behavior used by the retail-store
                ' lookup.
                oData = dbcmd.ExecuteReader(0)
                While oData.Read
                    ' A new reward is made for every row. Reusing one object would make every list
                    ' entry point to the last row read.
                    tblData = New reward
                    With tblData
                        ' ToString on a DBNull gives an empty string, so null text columns arrive
                        ' as "" rather than failing.
                        .vID = oData.Item("ID").ToString
                        .vRewardID = oData.Item("rewardID").ToString
                        .vPassword = oData.Item("password").ToString
                        ' The point and time columns are assigned as read, with no ToString or
                        ' per-field guard. Any exception here goes to the outer Catch, which
                        ' throws away every row already collected.
                        .vCurrentPoint = oData.Item("currentPoint")
                        .vPreviousPoint = oData.Item("previewPoint")
                        .vIssueTime = oData.Item("issueTime")
                        .vIssueBy = oData.Item("issueBy").ToString
                        .vRemark = oData.Item("remark").ToString
                        .vFirstName = oData.Item("firstName").ToString
                        .vLastName = oData.Item("lastName").ToString
                        .vBussinessName = oData.Item("businessName").ToString
                        .vStreetNumber = oData.Item("streetNumber").ToString
                        .vStreetName = oData.Item("streetName").ToString
                        .vAptNo = oData.Item("apartmentNo").ToString
                        .vAddress = oData.Item("address").ToString
                        .vCity = oData.Item("city").ToString
                        .vState = oData.Item("state").ToString
                        .vZip = oData.Item("zip").ToString
                        .vPhoneNo = oData.Item("phoneNo").ToString
                        .vPhoneNoExtension = oData.Item("phoneNoExtension").ToString
                        .vEmail = oData.Item("email").ToString
                        .vStoreID = oData.Item("storeID").ToString
                        .vXmlSetting = oData.Item("xmlSetting").ToString
                        .vStrDiscount = oData.Item("strDiscount").ToString
                        ' Each of these small Try blocks keeps the row when one optional column
                        ' cannot be read or assigned. The field simply keeps its default, while an
                        ' error in an unguarded field drops the whole result.
                        Try
                            .vLastUpdateTime = oData.Item("lastUpdateTime")
                        Catch ex As Exception

                        End Try
                        Try
                            .vExpireTime = oData.Item("expireTime").ToString
                        Catch ex As Exception

                        End Try
                        ' unActive and level pass through valDB with 0 as the fallback argument.
                        ' CBool then turns any nonzero value into True and 0 into False.
                        .vUnActive = CBool(valDB(oData.Item("unActive"), 0))
                        .vLevel = CInt(valDB(oData.Item("level"), 0))
                        Try
                            .vBirthday = oData.Item("birthday")
                        Catch ex As Exception

                        End Try
                        Try
                            .vSychroTime = oData.Item("sychroTime").ToString
                        Catch ex As Exception

                        End Try
                    End With

                    tblDatas.Add(tblData)
                End While
                ' The reader is closed inside the Try so it is released before the Finally block
                ' may close the connection.
                oData.Close()
            Catch ex As Exception
                ' A fresh empty list replaces any partial rows, so the result holds either every
                ' matching row or none.
                tblDatas = New List(Of reward)
                displayError(ex, errorType.sql, True, "", True)
            Finally
                If dbTempState = ConnectionState.Closed Then dbcon.Close()
            End Try
            Return tblDatas
        End If
    End Function
    ''' <summary>
    ''' Returns whether at least one reward row has the given rewardID. The function-name variable
    ''' starts at False and becomes True once a row is read.
    ''' </summary>
    Function isRewardExist(initRewardID As String) As Boolean
        If defineVariable.restaurant.vTypeRewardPointHostService = 1 Then
            Return defineVariable.globleRewardHostServices.isRewardExistWs(initRewardID)
        Else
            Dim dbcon As System.Data.Common.DbConnection = DBfactory.CreateConnection
            dbcon.ConnectionString = rwdConString
            Dim dbcmd As System.Data.Common.DbCommand = dbcon.CreateCommand
            dbcmd.Connection = dbcon
            dbcmd.CommandType = Data.CommandType.Text
            ' The ID is bound through the single ? placeholder. An empty ID is still queried and
            ' simply matches rows whose rewardID is empty.
            dbcmd.CommandText = "SELECT * FROM [rewardPos].[dbo].[reward] where rewardID = ? "
            cmdParameterAdd("@rewardID", DbType.String, initRewardID, dbcmd)
            Dim oData As System.Data.Common.DbDataReader
            Dim dbTempState As ConnectionState = dbcon.State
            Try
                If dbcon.State = ConnectionState.Closed Then dbcon.Open()
                qualifyParameterDBCommand(dbcmd)
                oData = dbcmd.ExecuteReader(0)
                ' Every row found sets the same True, so a duplicated rewardID gives the same
                ' answer as a single match.
                While oData.Read
                    isRewardExist = True
                End While
                oData.Close()
            Catch ex As Exception
                ' A database failure also returns False, so callers cannot tell "not found" from
                ' "could not check."
                isRewardExist = False
                displayError(ex, errorType.sql, True, "", True)
            Finally
                If dbTempState = ConnectionState.Closed Then dbcon.Close()
            End Try
        End If

    End Function

    ''' <summary>
    ''' Lists reward transactions whose invoiceTime falls in the range. A terminal of -1 and empty
    ''' employee or store IDs mean "no filter." The same arguments go unchanged to the host service
    ''' when it is enabled.
    ''' </summary>
    Function getRewardCardTranSummary(initStartTime As Date, initStopTime As Date, Optional initTerminalNo As Integer = -1, Optional initEmployeeID As String = "", Optional initStoreID As String = "") As List(Of rewardTran)
        If defineVariable.restaurant.vTypeRewardPointHostService = 1 Then
            Return defineVariable.globleRewardHostServices.getRewardCardTranSummaryWs(initStartTime, initStopTime, initTerminalNo, initEmployeeID, initStoreID)
        Else
            Dim dbcon As System.Data.Common.DbConnection = DBfactory.CreateConnection
            dbcon.ConnectionString = rwdConString
            Dim dbcmd As System.Data.Common.DbCommand = dbcon.CreateCommand
            Dim oData As System.Data.Common.DbDataReader
            Dim tblData As New rewardTran
            Dim tblDatas As New List(Of rewardTran)
            Dim sql As New StringBuilder
            dbcmd.Connection = dbcon
            dbcmd.CommandType = Data.CommandType.Text
            ' BETWEEN includes both ends, so rows stamped exactly at the start or stop time are
            ' returned. The two time parameters must be added first because their placeholders
            ' come first.
            sql.Append("SELECT *  FROM [rewardPos].[dbo].[rewardTran] where invoiceTime between ? and ? ")
            cmdParameterAdd("@invoiceTime", DbType.DateTime, initStartTime, dbcmd)
            cmdParameterAdd("@invoiceTime1", DbType.DateTime, initStopTime, dbcmd)

            ' Each filter appends its clause and adds its parameter together, which keeps the
            ' parameter order matched to the ? order. For example, terminal 3 and store "S1" give
            ' "... and [terminal] = ? and [storeID] = ?" with parameters start, stop, 3, "S1".
            If initTerminalNo <> -1 Then
                sql.Append(" and [terminal] = ?")
                cmdParameterAdd("@terminal", DbType.Int32, initTerminalNo, dbcmd)
            End If

            If initEmployeeID <> "" Then
                sql.Append(" and [operatorByID] = ?")
                cmdParameterAdd("@operatorByID", DbType.String, initEmployeeID, dbcmd)
            End If
            If initStoreID <> "" Then
                sql.Append(" and [storeID] = ?")
                cmdParameterAdd("@storeID", DbType.String, initStoreID, dbcmd)
            End If
            ' The command text is assigned only after every optional clause has been appended.
            ' Setting it earlier would leave placeholders with no matching text.
            dbcmd.CommandText = sql.ToString

            Dim dbTempState As ConnectionState = dbcon.State
            Try
                If dbcon.State = ConnectionState.Closed Then dbcon.Open()
                qualifyParameterDBCommand(dbcmd)
                oData = dbcmd.ExecuteReader(0)
                While oData.Read
                    tblData = New rewardTran
                    With tblData
                        .vID = oData.Item("ID").ToString
                        .vRewardID = oData.Item("rewardID").ToString
                        .vOrderID = oData.Item("orderID").ToString
                        .vRemark = oData.Item("remark").ToString
                        .vTranAction = oData.Item("tranAction").ToString
                        .vOperatorByName = oData.Item("operatorByName").ToString
                        .vStoreID = oData.Item("storeID").ToString
                        .vPoint = oData.Item("point")
                        .vTerminal = oData.Item("terminal")
                        .vInvoiceTime = oData.Item("invoiceTime")
                        .vOperatorByID = oData.Item("operatorByID").ToString
                        ' lastUpdateTime is the only transaction field read under its own guard. A
                        ' failure here keeps the row and leaves the field at its default.
                        Try
                            .vLastUpdateTime = oData.Item("lastUpdateTime")
                        Catch ex As Exception

                        End Try

                    End With

                    tblDatas.Add(tblData)
                End While
                oData.Close()
            Catch ex As Exception
                ' On failure the partial list is discarded and an empty one is returned.
                tblDatas = New List(Of rewardTran)
                displayError(ex, errorType.sql, True, "", True)
            Finally
                If dbTempState = ConnectionState.Closed Then dbcon.Close()
            End Try
            Return tblDatas
        End If

    End Function
    ''' <summary>
    ''' Returns one entry per tranAction value, holding the summed points and the row count, using
    ''' the same range and filters as the detail summary. For example, rows ("A", 10), ("A", 5) and
    ''' ("B", 20) give A with point 15 and count 2, and B with point 20 and count 1.
    ''' </summary>
    Function getRewardCardTranSummaryTotal(initStartTime As Date, initStopTime As Date, Optional initTerminalNo As Integer = -1, Optional initEmployeeID As String = "", Optional initStoreID As String = "") As List(Of rewardTran)
        If defineVariable.restaurant.vTypeRewardPointHostService = 1 Then
            Return defineVariable.globleRewardHostServices.getRewardCardTranSummaryTotalWs(initStartTime, initStopTime, initTerminalNo, initEmployeeID, initStoreID)
        Else
            Dim dbcon As System.Data.Common.DbConnection = DBfactory.CreateConnection
            dbcon.ConnectionString = rwdConString
            Dim dbcmd As System.Data.Common.DbCommand = dbcon.CreateCommand
            Dim oData As System.Data.Common.DbDataReader
            Dim tblData As New rewardTran
            Dim tblDatas As New List(Of rewardTran)
            Dim sql As New StringBuilder
            dbcmd.Connection = dbcon
            dbcmd.CommandType = Data.CommandType.Text
            ' countA is an alias used only for reading the count back into vCount below.
            sql.Append("SELECT tranAction, sum(point) as point, count(*) as countA  FROM [rewardPos].[dbo].[rewardTran] where invoiceTime between ? and ? ")
            cmdParameterAdd("@invoiceTime", DbType.DateTime, initStartTime, dbcmd)
            cmdParameterAdd("@invoiceTime1", DbType.DateTime, initStopTime, dbcmd)

            If initTerminalNo <> -1 Then
                sql.Append(" and [terminal] = ?")
                cmdParameterAdd("@terminal", DbType.Int32, initTerminalNo, dbcmd)
            End If

            If initEmployeeID <> "" Then
                sql.Append(" and [operatorByID] = ?")
                cmdParameterAdd("@operatorByID", DbType.String, initEmployeeID, dbcmd)
            End If
            If initStoreID <> "" Then
                sql.Append(" and [storeID] = ?")
                cmdParameterAdd("@storeID", DbType.String, initStoreID, dbcmd)
            End If
            ' GROUP BY has to follow the WHERE conditions, so it is appended after every optional
            ' filter.
            sql.Append(" group by tranAction ")
            dbcmd.CommandText = sql.ToString

            Dim dbTempState As ConnectionState = dbcon.State
            Try
                If dbcon.State = ConnectionState.Closed Then dbcon.Open()
                qualifyParameterDBCommand(dbcmd)
                oData = dbcmd.ExecuteReader(0)
                While oData.Read
                    tblData = New rewardTran
                    tblData.vTranAction = oData.Item("tranAction").ToString

                    ' SUM gives NULL for a group whose points are all null. For that reason point
                    ' and count go through valDB with 0 as the fallback rather than being assigned
                    ' directly.
                    tblData.vPoint = valDB(oData.Item("point"), 0)
                    tblData.vCount = valDB(oData.Item("countA"), 0)
                    tblDatas.Add(tblData)
                End While
                oData.Close()
            Catch ex As Exception
                tblDatas = New List(Of rewardTran)
                displayError(ex, errorType.sql, True, "", True)
            Finally
                If dbTempState = ConnectionState.Closed Then dbcon.Close()
            End Try
            Return tblDatas
        End If

    End Function
    ''' <summary>
    ''' Returns at most the 20 most recent transactions for one card, newest first. The limit and
    ''' order come from the query's Top 20 and invoiceTime DESC.
    ''' </summary>
    Function getRewardCardHistory(initRewardID As String) As List(Of rewardTran)
        If defineVariable.restaurant.vTypeRewardPointHostService = 1 Then
            Return defineVariable.globleRewardHostServices.getRewardCardHistoryWs(initRewardID)
        Else
            Dim dbcon As System.Data.Common.DbConnection = DBfactory.CreateConnection
            dbcon.ConnectionString = rwdConString
            Dim dbcmd As System.Data.Common.DbCommand = dbcon.CreateCommand
            Dim oData As System.Data.Common.DbDataReader
            Dim tblData As New rewardTran
            Dim tblDatas As New List(Of rewardTran)
            Dim sql As New StringBuilder
            dbcmd.Connection = dbcon
            dbcmd.CommandType = Data.CommandType.Text
            sql.Append("SELECT Top 20 *  FROM [rewardPos].[dbo].[rewardTran] where rewardID = ? order by invoiceTime DESC")
            ' This is the query's only parameter and it matches the single ? placeholder.
            cmdParameterAdd("@rewardID", DbType.String, initRewardID, dbcmd)

            dbcmd.CommandText = sql.ToString
            Dim dbTempState As ConnectionState = dbcon.State
            Try
                If dbcon.State = ConnectionState.Closed Then dbcon.Open()
                qualifyParameterDBCommand(dbcmd)
                oData = dbcmd.ExecuteReader(0)
                While oData.Read
                    tblData = New rewardTran
                    With tblData
                        .vID = oData.Item("ID").ToString
                        .vRewardID = oData.Item("rewardID").ToString
                        .vOrderID = oData.Item("orderID").ToString
                        .vRemark = oData.Item("remark").ToString
                        .vTranAction = oData.Item("tranAction").ToString
                        .vOperatorByName = oData.Item("operatorByName").ToString
                        .vStoreID = oData.Item("storeID").ToString
                        .vPoint = oData.Item("point")
                        .vTerminal = oData.Item("terminal")
                        .vInvoiceTime = oData.Item("invoiceTime")
                        .vOperatorByID = oData.Item("operatorByID").ToString
                        Try
                            .vLastUpdateTime = oData.Item("lastUpdateTime")
                        Catch ex As Exception

                        End Try

                    End With

                    tblDatas.Add(tblData)
                End While
                oData.Close()
            Catch ex As Exception
                tblDatas = New List(Of rewardTran)
                displayError(ex, errorType.sql, True, "", True)
            Finally
                If dbTempState = ConnectionState.Closed Then dbcon.Close()
            End Try
            Return tblDatas
        End If

    End Function

    ''' <summary>
    ''' Reads one transaction by its ID and always queries the local database, with no host-service
    ''' check. If no row matches, or the query fails, the result is a freshly constructed
    ''' rewardTran.
    ''' </summary>
    Function getRewardTran(initRewardTranID As String) As rewardTran
        Dim dbcon As System.Data.Common.DbConnection = DBfactory.CreateConnection
        dbcon.ConnectionString = rwdConString
        Dim dbcmd As System.Data.Common.DbCommand = dbcon.CreateCommand
        Dim oData As System.Data.Common.DbDataReader
        Dim tblData As New rewardTran
        Dim sql As New StringBuilder
        dbcmd.Connection = dbcon
        dbcmd.CommandType = Data.CommandType.Text
        sql.Append("SELECT  *  FROM [rewardPos].[dbo].[rewardTran] where ID = ? ")
        cmdParameterAdd("@ID", DbType.String, initRewardTranID, dbcmd)
        dbcmd.CommandText = sql.ToString
        Dim dbTempState As ConnectionState = dbcon.State
        Try
            If dbcon.State = ConnectionState.Closed Then dbcon.Open()
            qualifyParameterDBCommand(dbcmd)
            oData = dbcmd.ExecuteReader(0)
            While oData.Read
                ' Each row read replaces tblData, so if several rows share the ID, the last one
                ' returned is kept.
                tblData = New rewardTran
                With tblData
                    .vID = oData.Item("ID").ToString
                    .vRewardID = oData.Item("rewardID").ToString
                    .vOrderID = oData.Item("orderID").ToString
                    .vRemark = oData.Item("remark").ToString
                    .vTranAction = oData.Item("tranAction").ToString
                    .vOperatorByName = oData.Item("operatorByName").ToString
                    .vStoreID = oData.Item("storeID").ToString
                    .vPoint = oData.Item("point")
                    .vTerminal = oData.Item("terminal")
                    .vInvoiceTime = oData.Item("invoiceTime")
                    .vOperatorByID = oData.Item("operatorByID").ToString
                    Try
                        .vLastUpdateTime = oData.Item("lastUpdateTime")
                    Catch ex As Exception

                    End Try

                End With

            End While
            oData.Close()
        Catch ex As Exception
            ' The error path returns a new, unfilled object, the same as when nothing is found.
            tblData = New rewardTran
            displayError(ex, errorType.sql, True, "", True)
        Finally
            If dbTempState = ConnectionState.Closed Then dbcon.Close()
        End Try
        Return tblData
    End Function

    ''' <summary>
    ''' Lists voided orders from the transaction database, always locally. The time window applies
    ''' to invoiceOrderTime when isInvoiceTime is True and to checkInTime otherwise. The two split
    ''' flags narrow the results further.
    ''' </summary>
    Function getVoidOrderSummary(initStartTime As Date, initStopTime As Date, Optional initTerminalNo As Integer = -1, Optional initEmployeeID As String = "",
                            Optional isInvoiceTime As Boolean = False, Optional initStoreID As String = "", Optional initIsOnlyVoidOrderNotIncludeSplitAndCombinedOrder As Boolean = False, Optional initIsOnlySplitAndCombinedOrder As Boolean = False) As List(Of returnData)
        Dim dbcon As System.Data.Common.DbConnection = DBfactory.CreateConnection
        dbcon.ConnectionString = trnConString
        Dim dbcmd As System.Data.Common.DbCommand = dbcon.CreateCommand
        Dim oData As System.Data.Common.DbDataReader
        Dim sql As New StringBuilder
        Dim tblDatas As New List(Of returnData)
        dbcmd.Connection = dbcon
        dbcmd.CommandType = Data.CommandType.Text
        sql.Append("SELECT [orderID],[invoiceNo],[orderStatus],[splitStatus],[remark],[deleteOrderBy],[deleteOrderTime],[tables],[total],[initialOrderBy],checkInTime FROM [transactionPos].[dbo].[order]")
        ' The same flag picks both the time column here and the parameter pair below, so the text
        ' and the parameters stay in step.
        If isInvoiceTime Then
            sql.Append(" where [invoiceOrderTime] BETWEEN ? AND ?")
        Else
            sql.Append(" where [checkInTime] BETWEEN ? AND ?")
        End If


        ' This status placeholder sits after the two time placeholders. The "Void" value is
        ' therefore added only after both time parameters.
        sql.Append(" and [orderStatus] = ? ")
        If isInvoiceTime Then
            cmdParameterAdd("@invoiceOrderTime", DbType.DateTime, initStartTime, dbcmd)
            cmdParameterAdd("@invoiceOrderTime1", DbType.DateTime, initStopTime, dbcmd)
        Else
            cmdParameterAdd("@checkInTime", DbType.DateTime, initStartTime, dbcmd)
            cmdParameterAdd("@checkInTime2", DbType.DateTime, initStopTime, dbcmd)
        End If

        cmdParameterAdd("@orderStatus", DbType.String, "Void", dbcmd)


        If initTerminalNo <> -1 Then
            sql.Append(" and [terminalNo] = ?")
            cmdParameterAdd("@terminalNo", DbType.Int32, initTerminalNo, dbcmd)
        End If

        If initEmployeeID <> "" Then
            sql.Append(" and [initialOrderBy] = ?")
            cmdParameterAdd("@initialOrderBy", DbType.String, initEmployeeID, dbcmd)
        End If
        If initStoreID <> "" Then
            sql.Append(" and [storeID] = ?")
            cmdParameterAdd("@storeID", DbType.String, initStoreID, dbcmd)
        End If


        ' The three ANDed groups each require Void and a splitStatus different from one value, so
        ' together they drop moneySplit, multiPay and combine orders. For example, a Void order
        ' with splitStatus combine fails the third group and is left out.
        If initIsOnlyVoidOrderNotIncludeSplitAndCombinedOrder = True Then
            sql.Append(" and ( ([orderStatus] = ? and [splitStatus] <> ?)  " &
                       "and ([orderStatus] = ? and [splitStatus] <> ?) " &
                       "and ([orderStatus] = ? and [splitStatus] <> ?) ) ")
            cmdParameterAdd("@orderStatus3", DbType.String, "Void", dbcmd)
            cmdParameterAdd("@splitStatus", DbType.Int32, defineVariable.splitStatus.moneySplit, dbcmd)
            cmdParameterAdd("@orderStatus4", DbType.String, "Void", dbcmd)
            cmdParameterAdd("@splitStatus5", DbType.Int32, defineVariable.splitStatus.multiPay, dbcmd)
            cmdParameterAdd("@orderStatus6", DbType.String, "Void", dbcmd)
            cmdParameterAdd("@splitStatus7", DbType.Int32, defineVariable.splitStatus.combine, dbcmd)
        End If

        ' The ORed groups keep only Void orders whose splitStatus is moneySplit, multiPay or
        ' combine. If both flags are True the two conditions exclude each other and no rows come
        ' back.
        If initIsOnlySplitAndCombinedOrder = True Then
            sql.Append(" and ( ([orderStatus] = ? and [splitStatus] = ?)  " &
                       "or ([orderStatus] = ? and [splitStatus] = ?) " &
                       "or ([orderStatus] = ? and [splitStatus] = ?) ) ")
            cmdParameterAdd("@orderStatus8", DbType.String, "Void", dbcmd)
            cmdParameterAdd("@splitStatus9", DbType.Int32, defineVariable.splitStatus.moneySplit, dbcmd)
            cmdParameterAdd("@orderStatus10", DbType.String, "Void", dbcmd)
            cmdParameterAdd("@splitStatus11", DbType.Int32, defineVariable.splitStatus.multiPay, dbcmd)
            cmdParameterAdd("@orderStatus12", DbType.String, "Void", dbcmd)
            cmdParameterAdd("@splitStatus13", DbType.Int32, defineVariable.splitStatus.combine, dbcmd)
        End If
        ' Rows are sorted by check-in time, and orders sharing a check-in time are sorted by
        ' invoice number.
        sql.Append(" order by checkInTime, invoiceNo asc")
        dbcmd.CommandText = sql.ToString
        Dim dbTempState As ConnectionState = dbcon.State
        Try
            If dbcon.State = ConnectionState.Closed Then dbcon.Open()
            Dim tblData As returnData
            qualifyParameterDBCommand(dbcmd)
            oData = dbcmd.ExecuteReader(0)
            While oData.Read
                tblData = New returnData
                tblData.vOrderID = oData.Item("orderID").ToString
                tblData.vOrderstatus = oData.Item("orderStatus")
                tblData.vTable = oData.Item("tables").ToString
                tblData.vOrderstatus = oData.Item("orderStatus").ToString
                tblData.vInvoiceNo = oData.Item("invoiceNo")
                tblData.vTotal = oData.Item("total")
                ' vTime carries the deletion time and vNameByID carries deleteOrderBy, so both
                ' describe the void rather than the original order.
                tblData.vTime = oData.Item("deleteOrderTime")
                tblData.vComment = oData.Item("remark").ToString
                tblData.vNameByID = oData.Item("deleteOrderBy").ToString
                ' splitStatus passes through valDB with 0 before CInt, so this field uses a
                ' fallback while total and invoiceNo are assigned as read.
                tblData.vSplitStatus = CInt(valDB(oData.Item("splitStatus"), 0))
                tblData.vInitialOrderBy = oData.Item("initialOrderBy").ToString
                tblData.vCheckInTime = oData.Item("checkInTime")
                tblDatas.Add(tblData)
            End While
            oData.Close()
        Catch ex As Exception
            ' Any failure, including an unexpected value in an unguarded column, returns an empty
            ' list.
            tblDatas = New List(Of returnData)
            displayError(ex, errorType.sql, True, "", True)
        Finally
            If dbTempState = ConnectionState.Closed Then dbcon.Close()
        End Try
        Return tblDatas
    End Function
    ''' <summary>
    ''' Lists gift cards issued in the range, optionally for one store. This method is gated by the
    ''' gift-card host setting rather than the reward one, yet it still delegates to
    ''' globleRewardHostServices, and it reads through gftConString.
    ''' </summary>
    Function getAllGiftcard(initStartTime As Date, initStopTime As Date, Optional initStoreID As String = "") As List(Of giftCard)
        If defineVariable.restaurant.vTypeGiftCardHostService = 1 Then
            Return defineVariable.globleRewardHostServices.getAllGiftcardWs(initStartTime, initStopTime, initStoreID)
        Else
            Dim dbcon As System.Data.Common.DbConnection = DBfactory.CreateConnection
            dbcon.ConnectionString = gftConString
            Dim dbcmd As System.Data.Common.DbCommand = dbcon.CreateCommand
            Dim oData As System.Data.Common.DbDataReader
            Dim sql As New StringBuilder
            Dim tblData As New giftCard
            Dim tblDatas As New List(Of giftCard)
            dbcmd.Connection = dbcon
            dbcmd.CommandType = Data.CommandType.Text
            sql.Append("SELECT *  FROM [giftCardPos].[dbo].[giftCard]")
            ' BETWEEN is inclusive on issueTime. The store condition, when present, adds its
            ' parameter after the two time parameters to match the placeholder order.
            sql.Append(" where [issueTime] BETWEEN ? AND ?")
            cmdParameterAdd("@issueTime", DbType.DateTime, initStartTime, dbcmd)
            cmdParameterAdd("@issueTime1", DbType.DateTime, initStopTime, dbcmd)

            If initStoreID <> "" Then
                sql.Append(" and storeID = ?")
                cmdParameterAdd("@storeID", DbType.String, initStoreID, dbcmd)
            End If

            dbcmd.CommandText = sql.ToString
            Dim dbTempState As ConnectionState = dbcon.State
            Try
                If dbcon.State = ConnectionState.Closed Then dbcon.Open()
                qualifyParameterDBCommand(dbcmd)
                oData = dbcmd.ExecuteReader(0)
                While oData.Read
                    ' A new giftCard for each row keeps the list entries separate. None of these
                    ' fields has its own guard, so one unreadable column drops the whole result.
                    tblData = New giftCard
                    tblData.vID = oData.Item("ID").ToString
                    tblData.vPurchaseAmount = oData.Item("purchaseAmount")
                    tblData.vBalance = oData.Item("balance")
                    tblData.vIssueTime = oData.Item("issueTime")
                    tblData.vIssueByID = oData.Item("issueByID").ToString
                    tblData.vExpireTime = oData.Item("expireTime")
                    tblData.vStoreID = oData.Item("storeID").ToString
                    tblData.vRemark = oData.Item("remark").ToString
                    tblData.vTerminal = oData.Item("terminal")
                    tblData.vIp = oData.Item("ip").ToString
                    tblData.vStatus = oData.Item("status").ToString
                    tblData.vLastBalance = oData.Item("lastBalance")

                    tblDatas.Add(tblData)
                End While
                oData.Close()
            Catch ex As Exception
                ' On failure the rows read so far are replaced by an empty list before the error
                ' is shown.
                tblDatas = New List(Of giftCard)
                displayError(ex, errorType.sql, True, "", True)
            Finally
                If dbTempState = ConnectionState.Closed Then dbcon.Close()
            End Try
            Return tblDatas
        End If

    End Function

End Class

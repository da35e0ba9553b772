' Data-access routines on the shared dbService class for appointments, order cleanup, per-printer
' sales totals and extra-tip records. Each method builds its own connection from the factory,
' writes SQL with positional "?" placeholders, adds parameters through cmdParameterAdd in
' placeholder order, runs qualifyParameterDBCommand, then executes. The connection is opened only
' if it was closed and is closed again in Finally, so no connection is left open between calls.
' The multi-statement writes run inside one transaction that is rolled back on any error.
' saveExtraTip ties the tip methods together: it calls isExistExtraTip and then routes to
' updateExtraTip or addNewExtraTip.
Imports System.Data.Common
Imports System.Text

Partial Public Class dbService

    ''' <summary>
    ''' Deletes one appointment by ID. Returns True only when at least one row was removed, for
    ''' example an unknown ID deletes 0 rows and gives False. SQL errors are reported with the
    ''' message flag off and also give False.
    ''' </summary>
    Public Function deleteAppointment(ByVal initID As String) As Boolean
        Dim vDBConnection As DbConnection = DBfactory.CreateConnection
        vDBConnection.ConnectionString = trnConString
        Dim vDBCommand As DbCommand = vDBConnection.CreateCommand
        Dim vSQLstr As New StringBuilder
        Dim vReturn As Boolean = False
        vDBCommand.Connection = vDBConnection
        vDBCommand.CommandType = CommandType.Text

        ' The single "?" is bound by position, so the one parameter added next supplies the ID no
        ' matter what it is named.
        vSQLstr.AppendLine("DELETE FROM [transactionPos].[dbo].[appointment] " &
                           " WHERE ID = ?")
        cmdParameterAdd("@ID", DbType.String, initID, vDBCommand)
        vDBCommand.CommandText = vSQLstr.ToString
        ' The state is captured before opening so Finally closes only a connection this method
        ' opened itself.
        Dim vOrigState As ConnectionState = vDBConnection.State
        Try
            If vDBConnection.State = ConnectionState.Closed Then
                vDBConnection.Open()
            End If
            qualifyParameterDBCommand(vDBCommand)
            Dim vRowCount As Integer = vDBCommand.ExecuteNonQuery
            ' Exit Try jumps straight to Finally, so the connection is still closed before the
            ' False result is returned.
            If vRowCount = 0 Then
                vReturn = False
                Exit Try
            Else
                vReturn = True
            End If
        Catch ex As Exception
            ' The third argument is False, unlike the tip methods, which pass True.
            displayError(ex, errorType.sql, False)
            Return False
        Finally
            If vOrigState = ConnectionState.Closed Then
                vDBConnection.Close()
            End If
        End Try

        Return vReturn
    End Function
    ''' <summary>
    ''' Clears serializeOrder on every order checked in before the given time whose value is not
    ''' already empty. Returns True once the update commits, even if no rows matched.
    ''' initShowErrorMsg is forwarded to displayError so callers can suppress the message.
    ''' </summary>
    Public Function clearSerialOrderDB(ByVal initBeforeStopTime As Date,
                                        Optional ByVal initShowErrorMsg As Boolean = True) As Boolean
        Dim vDBConnection As DbConnection = DBfactory.CreateConnection
        vDBConnection.ConnectionString = trnConString
        Dim vDBCommand As DbCommand = vDBConnection.CreateCommand
        Dim vDBTrans As DbTransaction
        Dim sb As New StringBuilder
        vDBCommand.Connection = vDBConnection
        vDBCommand.CommandType = CommandType.Text
        ' A CommandTimeout of 0 lets the update run with no time limit, which can matter on large
        ' order tables.
        vDBCommand.CommandTimeout = 0
        Dim vOrigState As ConnectionState = vDBConnection.State
        ' Open and BeginTransaction run before the Try, so an exception from either reaches the
        ' caller directly instead of going through displayError.
        If vDBConnection.State = ConnectionState.Closed Then
            vDBConnection.Open()
        End If
        vDBTrans = vDBConnection.BeginTransaction
        vDBCommand.Transaction = vDBTrans
        Try
            vDBCommand.Parameters.Clear()
            sb = New StringBuilder
            sb.Append("UPDATE [transactionPos].[dbo].[order]")
            sb.Append(" SET [serializeOrder] =''")
            ' The "<> ''" test skips rows that are already empty. The single parameter fills the
            ' strict "<" bound, so an order checked in exactly at initBeforeStopTime is kept.
            sb.Append(" WHERE checkInTime < ? and [serializeOrder] <> '' ")
            cmdParameterAdd("@checkInTime", DbType.DateTime, initBeforeStopTime, vDBCommand)

            vDBCommand.CommandText = sb.ToString
            qualifyParameterDBCommand(vDBCommand)
            vDBCommand.ExecuteNonQuery()

            ' Commit is reached only after the update succeeds. Any exception rolls the
            ' transaction back in the Catch below.
            vDBTrans.Commit()
            Return True

        Catch ex As Exception
            vDBTrans.Rollback()
            displayError(ex, errorType.sql, initShowErrorMsg)
            Return False
        Finally
            If vOrigState = ConnectionState.Closed Then
                vDBConnection.Close()
            End If
        End Try

    End Function

    ''' <summary>
    ''' Removes one order and everything hanging off it from the inventory database (invConString,
    ''' not trnConString). Four deletes run inside one transaction, so either all of the order's
    ''' rows go or, on any error, none do. Returns True after commit.
    ''' </summary>
    Public Function deleteOrderDBInventory(ByVal initOrderID As String) As Boolean
        Dim vDBConnection As DbConnection = DBfactory.CreateConnection
        vDBConnection.ConnectionString = invConString
        Dim vDBCommand As DbCommand = vDBConnection.CreateCommand
        Dim vDBTrans As DbTransaction
        Dim sb As New StringBuilder
        vDBCommand.Connection = vDBConnection
        vDBCommand.CommandType = CommandType.Text
        vDBCommand.CommandTimeout = 0
        Dim vOrigState As ConnectionState = vDBConnection.State
        If vDBConnection.State = ConnectionState.Closed Then
            vDBConnection.Open()
        End If
        vDBTrans = vDBConnection.BeginTransaction
        vDBCommand.Transaction = vDBTrans
        Try

            ' Each statement clears the parameter list first, so every command carries exactly one
            ' parameter for its single "?".
            vDBCommand.Parameters.Clear()
            sb = New StringBuilder
            ' Sub-dishes are deleted first because they are found through the order's orderDish
            ' rows. If orderDish were deleted first, the subquery would match nothing and the
            ' sub-dish rows would be left behind.
            sb.Append("DELETE FROM [orderSubDish] WHERE orderDishID in ( ")
            sb.Append(" SELECT [orderDishID] FROM [orderDish]")
            sb.Append(" where orderID = ? ")
            sb.Append(" )")
            cmdParameterAdd("@orderID", DbType.String, initOrderID, vDBCommand)
            vDBCommand.CommandText = sb.ToString
            qualifyParameterDBCommand(vDBCommand)
            vDBCommand.ExecuteNonQuery()

            vDBCommand.Parameters.Clear()
            sb = New StringBuilder
            ' Dish rows go next, once nothing references them through the sub-dish subquery any
            ' more.
            sb.Append("DELETE FROM [orderDish] where orderID = ? ")
            ' The numeric suffixes keep every parameter name distinct, although only the position
            ' matters for "?" placeholders.
            cmdParameterAdd("@orderID1", DbType.String, initOrderID, vDBCommand)
            vDBCommand.CommandText = sb.ToString
            qualifyParameterDBCommand(vDBCommand)
            vDBCommand.ExecuteNonQuery()

            vDBCommand.Parameters.Clear()
            sb = New StringBuilder
            sb.Append("DELETE FROM [orderCustomerInfo]")
            sb.Append(" where orderID = ? ")
            cmdParameterAdd("@orderID2", DbType.String, initOrderID, vDBCommand)
            vDBCommand.CommandText = sb.ToString
            qualifyParameterDBCommand(vDBCommand)
            vDBCommand.ExecuteNonQuery()

            vDBCommand.Parameters.Clear()
            sb = New StringBuilder
            ' The order row itself is deleted last, after its dishes and customer info.
            sb.Append("DELETE FROM [order] Where orderID = ?")
            cmdParameterAdd("@orderID3", DbType.String, initOrderID, vDBCommand)
            vDBCommand.CommandText = sb.ToString
            qualifyParameterDBCommand(vDBCommand)
            vDBCommand.ExecuteNonQuery()


            vDBTrans.Commit()
            Return True

        Catch ex As Exception
            vDBTrans.Rollback()
            displayError(ex, errorType.sql, True)
            Return False
        Finally
            If vOrigState = ConnectionState.Closed Then
                vDBConnection.Close()
            End If
        End Try

    End Function
    ''' <summary>
    ''' Totals sales per print destination (printToWhere) for orders checked in between the two
    ''' times; BETWEEN includes both ends. Dishes and sub-dishes are summed separately and combined
    ''' by an outer query into one row per destination, ordered by price from high to low. On any
    ''' error the list is empty.
    ''' </summary>
    Public Function getDishSaleByPrinter(ByVal initStartTime As Date,
                                          ByVal initStopTime As Date) As List(Of returnData)
        Dim vDBConnection As DbConnection = DBfactory.CreateConnection
        vDBConnection.ConnectionString = trnConString
        Dim vDBCommand As DbCommand = vDBConnection.CreateCommand
        Dim vDBReader As DbDataReader
        Dim vSQLstr As New StringBuilder

        Dim vReturnList As New List(Of returnData)
        ' This initial instance is replaced for every row read, so each list entry is a separate
        ' object.
        Dim vData As New returnData

        vDBCommand.Connection = vDBConnection
        vDBCommand.CommandType = CommandType.Text
        ' The outer select re-sums the two UNION ALL branches per printToWhere. For example, if
        ' destination 2 has dishes with price 30 and quantity 3 and sub-dishes with price 5, the
        ' result is one row with price 35 and quantity 3.
        vSQLstr.Append("select sum(price)as price ,[printToWhere],sum(quantity) as quantity from (")
        vSQLstr.Append(" (SELECT sum(tranOrderDish.price) as Price , tranOrderDish.[printToWhere],sum(tranOrderDish.quantity) as quantity")
        vSQLstr.Append(" FROM  [transactionPos].[dbo].[order] as fullOrder")
        vSQLstr.Append(" left join [transactionPos].[dbo].[orderDish] as tranOrderDish on fullOrder.orderID = tranOrderDish.orderID ")
        vSQLstr.Append(" left join [restaurantPos].[dbo].[menuDish] as menuDish on tranOrderDish.itemID = menuDish.dishID")
        vSQLstr.Append(" left join [restaurantPos].[dbo].[menuFoodType] as foodType on foodType.foodTypeID = menuDish.foodTypeID")
        ' The WHERE tests on tranOrderDish columns drop the rows where the left join found no
        ' dish, so orders without dishes add nothing.
        vSQLstr.Append(" where [checkInTime] BETWEEN ? AND ?")
        vSQLstr.Append(" and tranOrderDish.status <> ?")
        ' Bound to "S-%", this excludes every dish whose orderDishID starts with "S-".
        vSQLstr.Append(" and tranOrderDish.orderDishID  not like ? ")
        ' The order-status filter accepts Append, Sent, Check and Paid. Void orders count only
        ' when splitStatus equals moneySplit or multiPay. The same filter is repeated in the
        ' sub-dish branch.
        vSQLstr.Append("  and ( orderStatus = ? or orderStatus = ? or orderStatus = ? or orderStatus = ? or (orderStatus = ? and splitStatus = ?) or (orderStatus = ? and splitStatus = ?) ) ")
        vSQLstr.Append(" group by  tranOrderDish.[printToWhere])")
        vSQLstr.Append(" union all")
        ' Sub-dishes contribute price but sum(0) as quantity, so modifiers raise a destination's
        ' total without raising its item count.
        vSQLstr.Append("(SELECT sum(tranOrderSubDish.price) as Price ,tranOrderDish.[printToWhere], sum(0) as quantity ")
        vSQLstr.Append(" From [transactionPos].[dbo].[order] as fullOrder")
        vSQLstr.Append(" left join [transactionPos].[dbo].[orderDish] as tranOrderDish on tranOrderDish.orderID = fullOrder.OrderID")
        ' Sub-dishes are grouped under the print destination of their parent dish, not one of
        ' their own.
        vSQLstr.Append(" left join [transactionPos].[dbo].[orderSubDish] as tranOrderSubDish on tranOrderSubDish.orderDishID = tranOrderDish.OrderDishID")
        vSQLstr.Append(" left join [restaurantPos].[dbo].[menuSubDish] as menuSubDish on  menuSubDish.subDishID =tranOrderSubDish.itemID")
        vSQLstr.Append(" left join [restaurantPos].[dbo].[menuFoodType] as foodType on foodType.foodTypeID = menuSubDish.foodTypeID")
        vSQLstr.Append(" where [checkInTime] BETWEEN ? AND ?")
        vSQLstr.Append(" and tranOrderDish.status <> ? and tranOrderSubDish.status <> ?")
        ' Zero-price sub-dishes and sub-dishes whose itemID contains "<Disc>Disc</Disc>" are left
        ' out of the sub-dish totals.
        vSQLstr.Append(" and tranOrderSubDish.price <> 0")
        vSQLstr.Append(" and tranOrderDish.orderDishID  not like ? ")
        vSQLstr.Append(" and tranOrderSubDish.itemID  not like ? ")
        vSQLstr.Append("  and ( orderStatus = ? or orderStatus = ? or orderStatus = ? or orderStatus = ? or (orderStatus = ? and splitStatus = ?) or (orderStatus = ? and splitStatus = ?) ) ")
        vSQLstr.Append(" group by tranOrderDish.[printToWhere])")
        vSQLstr.Append(" ) as x ")

        ' These twenty parameters must stay in exactly the order of the "?" marks above: eight for
        ' the dish branch, then twelve for the sub-dish branch. Inserting or reordering one shifts
        ' every value after it.
        cmdParameterAdd("@checkInTime", DbType.DateTime, initStartTime, vDBCommand)
        cmdParameterAdd("@checkInTime1", DbType.DateTime, initStopTime, vDBCommand)
        cmdParameterAdd("@tranOrderDish.status", DbType.String, "Deleted", vDBCommand)
        cmdParameterAdd("@tranOrderDish.orderDishID", DbType.String, "S-%", vDBCommand)
        cmdParameterAdd("@orderStatus", DbType.String,
                            "Append", vDBCommand)
        cmdParameterAdd("@orderStatus2", DbType.String,
                              "Sent", vDBCommand)
        cmdParameterAdd("@orderStatus3", DbType.String,
                              "Check", vDBCommand)
        cmdParameterAdd("@orderStatus4", DbType.String,
                              "Paid", vDBCommand)
        cmdParameterAdd("@orderStatus5", DbType.String,
                              "Void", vDBCommand)
        ' The split status is passed as the Int32 value of the defineVariable.splitStatus member.
        cmdParameterAdd("@splitStatus", DbType.Int32,
                         defineVariable.splitStatus.moneySplit, vDBCommand)
        cmdParameterAdd("@orderStatus6", DbType.String,
                      "Void", vDBCommand)
        cmdParameterAdd("@splitStatus7", DbType.Int32,
                 defineVariable.splitStatus.multiPay, vDBCommand)
        cmdParameterAdd("@checkInTime8", DbType.DateTime, initStartTime, vDBCommand)
        cmdParameterAdd("@checkInTime9", DbType.DateTime, initStopTime, vDBCommand)
        cmdParameterAdd("@tranOrderDish.status10", DbType.String, "Deleted", vDBCommand)
        cmdParameterAdd("@tranOrderSubDish.status", DbType.String, "Deleted", vDBCommand)
        cmdParameterAdd("@tranOrderDish.orderDishID11", DbType.String, "S-%", vDBCommand)
        cmdParameterAdd("@tranOrderSubDish.itemID", DbType.String, "%<Disc>Disc</Disc>%", vDBCommand)
        cmdParameterAdd("@orderStatus12", DbType.String,
                            "Append", vDBCommand)
        cmdParameterAdd("@orderStatus13", DbType.String,
                              "Sent", vDBCommand)
        cmdParameterAdd("@orderStatus14", DbType.String,
                              "Check", vDBCommand)
        cmdParameterAdd("@orderStatus15", DbType.String,
                              "Paid", vDBCommand)
        cmdParameterAdd("@orderStatus16", DbType.String,
                              "Void", vDBCommand)
        cmdParameterAdd("@splitStatus17", DbType.Int32,
                         defineVariable.splitStatus.moneySplit, vDBCommand)
        cmdParameterAdd("@orderStatus18", DbType.String,
                      "Void", vDBCommand)
        cmdParameterAdd("@splitStatus19", DbType.Int32,
                 defineVariable.splitStatus.multiPay, vDBCommand)


        ' These clauses are appended after the parameters are added. That is harmless, because the
        ' command text is assigned only afterwards and they contain no placeholders.
        vSQLstr.Append(" group by x.[printToWhere]")
        vSQLstr.Append(" order by price DESC")

        vDBCommand.CommandText = vSQLstr.ToString

        Dim vOrigState As ConnectionState = vDBConnection.State
        Try
            If vDBConnection.State = ConnectionState.Closed Then
                vDBConnection.Open()
            End If

            qualifyParameterDBCommand(vDBCommand)
            vDBReader = vDBCommand.ExecuteReader(CommandBehavior.Default)
            While vDBReader.Read()
                vData = New returnData
                ' Each column is read through valDB with 0 as its second argument. printToWhere is
                ' then converted with CInt.
                vData.vTotal = valDB(vDBReader("price"), 0)
                vData.vQuantity = valDB(vDBReader("quantity"), 0)
                vData.vPrintToWhere = CInt(valDB(vDBReader("printToWhere"), 0))
                vReturnList.Add(vData)
            End While
            vDBReader.Close()

        Catch ex As Exception
            ' The partially filled list is discarded, so callers get either every row or none.
            vReturnList = New List(Of returnData)
            displayError(ex, errorType.sql)
        Finally
            If vOrigState = ConnectionState.Closed Then
                vDBConnection.Close()
            End If
        End Try

        Return vReturnList
    End Function

    ''' <summary>
    ''' Inserts one extra-tip row built from the given object and returns True only when exactly one
    ''' row was inserted. SQL errors are shown and give False.
    ''' </summary>
    Public Function addNewExtraTip(ByVal initExtraTip As extraTip) As Boolean
        Dim vSQLstr As New StringBuilder

        Dim vDBConnection As DbConnection = DBfactory.CreateConnection
        vDBConnection.ConnectionString = trnConString
        Dim vDBCommand As DbCommand = vDBConnection.CreateCommand
        vDBCommand.CommandType = CommandType.Text
        vDBCommand.Connection = vDBConnection

        vSQLstr.AppendLine(" INSERT INTO [extraTip]")
        vSQLstr.AppendLine(" ([ID]")
        vSQLstr.AppendLine(" ,[paymentType]")
        vSQLstr.AppendLine(" ,[tip]")
        vSQLstr.AppendLine(" ,[orderID]")
        vSQLstr.AppendLine(" ,[tipByEmployeeID]")
        vSQLstr.AppendLine(" ,[storeID]")
        vSQLstr.AppendLine(" ,[orderInvoiceNo]")
        vSQLstr.AppendLine(" ,[transactionTime]")
        vSQLstr.AppendLine(" ,[lastUpdateTime]")
        vSQLstr.AppendLine(" ,[terminalNo]")
        vSQLstr.AppendLine(" ,[addByEmpID]")
        vSQLstr.AppendLine(" ,[remark]")
        vSQLstr.AppendLine(" ,[xmlSetting]")
        vSQLstr.AppendLine(" ,[status])")

        ' There are fourteen placeholders for the fourteen listed columns. The parameters below
        ' follow the column order exactly.
        vSQLstr.AppendLine(" VALUES (?,?,?,?,?,?,?,?,?,?,?,?,?,?)")

        With initExtraTip
            cmdParameterAdd("@ID", DbType.String, .vID, vDBCommand)
            cmdParameterAdd("@paymentType", DbType.String, .vPaymentType, vDBCommand)
            cmdParameterAdd("@tip", DbType.Double, .vTip, vDBCommand)
            cmdParameterAdd("@orderID", DbType.String, .vOrderID, vDBCommand)
            cmdParameterAdd("@tipByEmployeeID", DbType.String, .vTipByEmployeeID, vDBCommand)
            cmdParameterAdd("@storeID", DbType.String, .vStoreID, vDBCommand)
            cmdParameterAdd("@orderInvoiceNo", DbType.Double, .vOrderInvoiceNo, vDBCommand)
            cmdParameterAdd("@transactionTime", DbType.DateTime, .vTransactionTime, vDBCommand)
            ' lastUpdateTime is always stamped with getServerTime, not taken from the object, so
            ' the stored value reflects when the write happened.
            cmdParameterAdd("@lastUpdateTime", DbType.DateTime, getServerTime, vDBCommand)
            cmdParameterAdd("@terminalNo", DbType.Int32, .vTerminalNo, vDBCommand)
            cmdParameterAdd("@addByEmpID", DbType.String, .vAddByEmpID, vDBCommand)
            cmdParameterAdd("@remark", DbType.String, .vRemark, vDBCommand)
            cmdParameterAdd("@xmlSetting", DbType.String, .vXmlSetting, vDBCommand)
            cmdParameterAdd("@status", DbType.String, .vStatus, vDBCommand)

        End With
        vDBCommand.CommandText = vSQLstr.ToString
        Dim vOrigState As ConnectionState = vDBConnection.State
        Try
            If vDBConnection.State = ConnectionState.Closed Then
                vDBConnection.Open()
            End If
            qualifyParameterDBCommand(vDBCommand)
            Dim vRowCount As Integer = vDBCommand.ExecuteNonQuery
            If vRowCount = 1 Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            displayError(ex, errorType.sql, True)
            Return False
        Finally
            If vOrigState = ConnectionState.Closed Then
                vDBConnection.Close()
            End If
        End Try

        Return False
    End Function

    ''' <summary>
    ''' Overwrites every column of the extra-tip row whose ID matches and stamps lastUpdateTime from
    ''' getServerTime. Returns True only when exactly one row changed, so an ID that does not exist
    ''' gives False.
    ''' </summary>
    Public Function updateExtraTip(ByVal initExtraTip As extraTip) As Boolean
        Dim vSQLstr As New StringBuilder

        Dim vDBConnection As DbConnection = DBfactory.CreateConnection
        vDBConnection.ConnectionString = trnConString
        Dim vDBCommand As DbCommand = vDBConnection.CreateCommand
        vDBCommand.CommandType = CommandType.Text
        vDBCommand.Connection = vDBConnection

        vSQLstr.AppendLine(" UPDATE [extraTip]")
        vSQLstr.AppendLine(" SET [paymentType] = ?")
        vSQLstr.AppendLine(" ,[tip] = ?")
        vSQLstr.AppendLine(" ,[orderID] = ?")
        vSQLstr.AppendLine(" ,[tipByEmployeeID] = ?")
        vSQLstr.AppendLine(" ,[storeID] = ?")
        vSQLstr.AppendLine(" ,[orderInvoiceNo] = ?")
        vSQLstr.AppendLine(" ,[transactionTime] = ?")
        vSQLstr.AppendLine(" ,[lastUpdateTime] = ?")
        vSQLstr.AppendLine(" ,[terminalNo] = ?")
        vSQLstr.AppendLine(" ,[addByEmpID] = ?")
        vSQLstr.AppendLine(" ,[remark] = ?")
        vSQLstr.AppendLine(" ,[xmlSetting] = ?")
        vSQLstr.AppendLine(" ,[status] = ?")
        vSQLstr.AppendLine(" WHERE ID = ?")

        With initExtraTip
            cmdParameterAdd("@paymentType", DbType.String, .vPaymentType, vDBCommand)
            cmdParameterAdd("@tip", DbType.Double, .vTip, vDBCommand)
            cmdParameterAdd("@orderID", DbType.String, .vOrderID, vDBCommand)
            cmdParameterAdd("@tipByEmployeeID", DbType.String, .vTipByEmployeeID, vDBCommand)
            cmdParameterAdd("@storeID", DbType.String, .vStoreID, vDBCommand)
            cmdParameterAdd("@orderInvoiceNo", DbType.Double, .vOrderInvoiceNo, vDBCommand)
            cmdParameterAdd("@transactionTime", DbType.DateTime, .vTransactionTime, vDBCommand)
            cmdParameterAdd("@lastUpdateTime", DbType.DateTime, getServerTime, vDBCommand)
            cmdParameterAdd("@terminalNo", DbType.Int32, .vTerminalNo, vDBCommand)
            cmdParameterAdd("@addByEmpID", DbType.String, .vAddByEmpID, vDBCommand)
            cmdParameterAdd("@remark", DbType.String, .vRemark, vDBCommand)
            cmdParameterAdd("@xmlSetting", DbType.String, .vXmlSetting, vDBCommand)
            cmdParameterAdd("@status", DbType.String, .vStatus, vDBCommand)
            ' ID is added last because "WHERE ID = ?" is the final placeholder. With positional
            ' binding, moving it earlier would shift every SET value by one.
            cmdParameterAdd("@ID", DbType.String, .vID, vDBCommand)
        End With
        vDBCommand.CommandText = vSQLstr.ToString
        Dim vOrigState As ConnectionState = vDBConnection.State
        Try
            If vDBConnection.State = ConnectionState.Closed Then
                vDBConnection.Open()
            End If
            qualifyParameterDBCommand(vDBCommand)
            Dim vRowCount As Integer = vDBCommand.ExecuteNonQuery
            If vRowCount = 1 Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            displayError(ex, errorType.sql, True)
            Return False
        Finally
            If vOrigState = ConnectionState.Closed Then
                vDBConnection.Close()
            End If
        End Try

        Return False
    End Function

    ''' <summary>
    ''' Loads one extra-tip record by ID. If no row matches, the freshly constructed extraTip comes
    ''' back with whatever defaults that type gives. If several rows matched, each would overwrite
    ''' the same object, so the last one read wins.
    ''' </summary>
    Public Function getExtraTip(ByVal initID As String, Optional ByVal initIsShowMsg As Boolean = True) As extraTip
        Dim vDBConnection As DbConnection = DBfactory.CreateConnection
        vDBConnection.ConnectionString = trnConString
        Dim vDBCommand As DbCommand = vDBConnection.CreateCommand
        Dim vDBReader As DbDataReader
        Dim vSQLstr As New StringBuilder
        Dim vData As New extraTip

        vDBCommand.Connection = vDBConnection
        vDBCommand.CommandType = CommandType.Text
        vSQLstr.Append("SELECT * FROM [extraTip] where ID = ?")
        vDBCommand.CommandText = vSQLstr.ToString
        cmdParameterAdd("@ID", DbType.String, initID, vDBCommand)

        Dim vOrigState As ConnectionState = vDBConnection.State
        Try
            If vDBConnection.State = ConnectionState.Closed Then
                vDBConnection.Open()
            End If
            qualifyParameterDBCommand(vDBCommand)
            vDBReader = vDBCommand.ExecuteReader(CommandBehavior.Default)
            While vDBReader.Read()
                With vData
                    .vID = vDBReader("ID").ToString
                    .vPaymentType = vDBReader("paymentType").ToString
                    ' tip and transactionTime are converted from their string forms without a
                    ' fallback. A value that cannot convert throws and ends the read through the
                    ' outer Catch.
                    .vTip = CDbl(vDBReader("tip").ToString)
                    .vOrderID = vDBReader("orderID").ToString
                    .vTipByEmployeeID = vDBReader("tipByEmployeeID").ToString
                    .vStoreID = vDBReader("storeID").ToString
                    .vOrderInvoiceNo = valDB(vDBReader("orderInvoiceNo"), 0)
                    .vTransactionTime = CDate(vDBReader("transactionTime").ToString)
                    ' A missing terminal number is read with -1 as the valDB fallback, matching
                    ' the "no terminal" value that getListExtraTip uses for its filter.
                    .vTerminalNo = CInt(valDB(vDBReader("terminalNo"), -1))
                    .vAddByEmpID = vDBReader("addByEmpID").ToString
                    .vRemark = vDBReader("remark").ToString
                    .vXmlSetting = vDBReader("xmlSetting").ToString
                    .vStatus = vDBReader("status").ToString
                    ' sychroTime and lastUpdateTime are each converted inside their own empty Try.
                    ' A null, unparseable or missing column just leaves that field at its default
                    ' instead of failing the whole read.
                    Try
                        .vSychroTime = CDate(vDBReader("sychroTime").ToString)
                    Catch ex As Exception
                    End Try
                    Try
                        .vLastUpdateTime = CDate(vDBReader("lastUpdateTime").ToString)
                    Catch ex As Exception
                    End Try
                End With
            End While
            vDBReader.Close()

        Catch ex As Exception
            ' initIsShowMsg is passed in two argument positions of displayError. On error the
            ' caller still receives vData, which may be partly filled.
            displayError(ex, errorType.sql, initIsShowMsg, , initIsShowMsg)
        Finally
            If vOrigState = ConnectionState.Closed Then
                vDBConnection.Close()
            End If
        End Try

        Return vData
    End Function

    ''' <summary>
    ''' Lists extra tips whose transactionTime is between the two times, both ends included.
    ''' initConString, when not empty, replaces trnConString so another database can be queried.
    ''' Passing -1 for initTerminalNo skips the terminal filter.
    ''' </summary>
    Public Function getListExtraTip(ByVal initStartTime As Date,
                                      ByVal initStopTime As Date,
                                      Optional initConString As String = "",
                                      Optional ByVal initTerminalNo As Integer = -1) As List(Of extraTip)
        Dim vConString As String = trnConString
        If initConString <> "" Then
            vConString = initConString
        End If
        Dim vDBConnection As DbConnection = DBfactory.CreateConnection
        vDBConnection.ConnectionString = vConString
        Dim vDBCommand As DbCommand = vDBConnection.CreateCommand
        Dim vDBReader As DbDataReader
        Dim vSQLstr As New StringBuilder
        Dim vData As New extraTip
        Dim vDataList As New List(Of extraTip)

        vDBCommand.Connection = vDBConnection
        vDBCommand.CommandType = CommandType.Text
        vSQLstr.Append("SELECT * FROM [extraTip] where transactionTime between  ? and  ? ")
        cmdParameterAdd("@transactionTime", DbType.DateTime, initStartTime, vDBCommand)
        cmdParameterAdd("@transactionTime1", DbType.DateTime, initStopTime, vDBCommand)
        ' The terminal condition and its parameter are added only together and after the two time
        ' parameters, keeping the positional order in step with the SQL.
        If initTerminalNo <> -1 Then
            vSQLstr.Append(" and terminalNo = ?")
            cmdParameterAdd("@terminalNo", DbType.String, initTerminalNo, vDBCommand)
        End If
        vDBCommand.CommandText = vSQLstr.ToString

        Dim vOrigState As ConnectionState = vDBConnection.State
        Try
            If vDBConnection.State = ConnectionState.Closed Then
                vDBConnection.Open()
            End If
            qualifyParameterDBCommand(vDBCommand)
            vDBReader = vDBCommand.ExecuteReader(CommandBehavior.Default)
            While vDBReader.Read()
                ' A new extraTip is created for each row; reusing one object would make every list
                ' entry point to the last row.
                vData = New extraTip
                With vData
                    .vID = vDBReader("ID").ToString
                    .vPaymentType = vDBReader("paymentType").ToString
                    .vTip = CDbl(vDBReader("tip").ToString)
                    .vOrderID = vDBReader("orderID").ToString
                    .vTipByEmployeeID = vDBReader("tipByEmployeeID").ToString
                    .vStoreID = vDBReader("storeID").ToString
                    .vOrderInvoiceNo = valDB(vDBReader("orderInvoiceNo"), 0)
                    .vTransactionTime = CDate(vDBReader("transactionTime").ToString)
                    .vTerminalNo = CInt(valDB(vDBReader("terminalNo"), -1))
                    .vAddByEmpID = vDBReader("addByEmpID").ToString
                    .vRemark = vDBReader("remark").ToString
                    .vXmlSetting = vDBReader("xmlSetting").ToString
                    .vStatus = vDBReader("status").ToString
                    Try
                        .vSychroTime = CDate(vDBReader("sychroTime").ToString)
                    Catch ex As Exception
                    End Try
                    Try
                        .vLastUpdateTime = CDate(vDBReader("lastUpdateTime").ToString)
                    Catch ex As Exception
                    End Try
                End With
                vDataList.Add(vData)
            End While
            vDBReader.Close()

        Catch ex As Exception
            ' On error, any rows already collected are dropped and an empty list is returned.
            vDataList = New List(Of extraTip)
            displayError(ex, errorType.sql)
        Finally
            If vOrigState = ConnectionState.Closed Then
                vDBConnection.Close()
            End If
        End Try

        Return vDataList
    End Function

    ''' <summary>
    ''' Returns True when at least one extraTip row has this ID. On a SQL error the message is shown
    ''' and the result stays False.
    ''' </summary>
    Public Function isExistExtraTip(ByVal initID As String) As Boolean
        Dim vReturn As Boolean = False
        Dim vDBConnection As DbConnection = DBfactory.CreateConnection
        vDBConnection.ConnectionString = trnConString
        Dim vDBCommand As DbCommand = vDBConnection.CreateCommand
        Dim vDBReader As DbDataReader
        Dim vSQLstr As New StringBuilder
        Dim vData As New extraTip

        vDBCommand.Connection = vDBConnection
        vDBCommand.CommandType = CommandType.Text
        ' Only ID is selected because the method needs only to know whether a row exists.
        vSQLstr.Append("SELECT ID FROM [extraTip] where ID = ?")
        vDBCommand.CommandText = vSQLstr.ToString
        cmdParameterAdd("@ID", DbType.String, initID, vDBCommand)

        Dim vOrigState As ConnectionState = vDBConnection.State
        Try
            If vDBConnection.State = ConnectionState.Closed Then
                vDBConnection.Open()
            End If
            qualifyParameterDBCommand(vDBCommand)
            vDBReader = vDBCommand.ExecuteReader(CommandBehavior.Default)
            While vDBReader.Read()
                vReturn = True
            End While
            vDBReader.Close()

        Catch ex As Exception
            displayError(ex, errorType.sql)
        Finally
            If vOrigState = ConnectionState.Closed Then
                vDBConnection.Close()
            End If
        End Try

        Return vReturn
    End Function

    ''' <summary>
    ''' Saves a tip as an upsert: an existing ID is updated, otherwise a new row is inserted.
    ''' Returns True only when the chosen write reports exactly one row affected.
    ''' </summary>
    Public Function saveExtraTip(ByVal initExtraTip As extraTip) As Boolean
        ' The check and the write use separate connections and are not in one transaction. If the
        ' existence check hits an error it returns False, so the insert path is taken.
        If isExistExtraTip(initExtraTip.vID) = True Then
            If updateExtraTip(initExtraTip) = True Then
                Return True
            End If
        Else
            If addNewExtraTip(initExtraTip) = True Then
                Return True
            End If
        End If
        Return False
    End Function

End Class

' Runs reporting and maintenance queries against a point-of-sale database: counting checks,
' listing terminals with open card batches, reading payment rows and sales of items missing from
' the menu tables, reading and inserting table-status rows, updating kitchen dish status and
' purging old log rows. Each method builds a connection from DBfactory with one of the shared
' connection strings. It appends SQL with positional ? markers to a StringBuilder and adds
' parameters through cmdParameterAdd in the same order. It calls qualifyParameterDBCommand just
' before executing, and closes the connection in Finally only if the connection was closed when
' its state was captured. Errors raised inside each Try go to displayError, and the method returns
' an empty list, the value built so far, or False.
Imports velmeTia.posCommonApi
Imports System.Data.Common
Imports System.Text
Imports velmeTia.defineVariable
Imports Newtonsoft.Json

Partial Public Class dbService
    ''' <summary>
    ''' Counts checks so that orders sharing one invoice number, as split orders do, count once. The
    ''' inner query gives one row per distinct invoice number and order type. The outer query counts
    ''' those rows per order type, and the loop sums the per-type counts. Example: invoices 101 (two
    ''' split orders, both type A), 102 (type A) and 103 (type B) give inner rows (101,A), (102,A),
    ''' (103,B), outer counts 2 and 1, and a result of 3. An invoice whose orders carry two
    ''' different types counts once per type.
    ''' </summary>
    Public Function getTotalCheckCountAsOneCheckForSplitOrder(ByVal initStartTime As Date, ByVal initStopTime As Date, Optional ByVal initTerminalNo As Integer = -1, Optional ByVal initEmployeeID As String = "", Optional ByVal initStoreID As String = "", Optional ByVal initClause As String = "", Optional ByVal initOrderType As String = "") As Double
        Dim dbCon As DbConnection
        dbCon = DBfactory.CreateConnection()
        dbCon.ConnectionString = trnConString

        Dim dbCmd As DbCommand
        dbCmd = dbCon.CreateCommand()

        Dim dbRd As DbDataReader
        Dim sql As New StringBuilder
        Dim listOfEmployee As New List(Of String)
        dbCmd.Connection = dbCon
        dbCmd.CommandType = CommandType.Text
        Dim returnValue As Double = 0
        sql.Append("select count(*) as CountA  from ( ")
        sql.Append("SELECT  CAST([invoiceNo] as integer) as countA ,orderType  ")
        sql.Append(" FROM [transactionPos].[dbo].[order]")
        ' The ? markers are positional, so the parameters added below must follow the exact order
        ' in which these conditions are appended. The value -1 and the empty string are the
        ' sentinels meaning no filter.
        sql.Append(" where [checkInTime] BETWEEN ? AND ?")
        sql.Append(" and [orderStatus] <> ? ")
        If initTerminalNo <> -1 Then
            sql.Append(" and [terminalNo] = ?")
        End If
        If initEmployeeID <> "" Then
            sql.Append(" and [initialOrderBy] = ?")
        End If
        If initStoreID <> "" Then
            sql.Append(" and [storeID] = ?")
        End If
        ' initClause is raw SQL appended with no parameter of its own, so it must contain no ?
        ' marker, or every later parameter would bind one position off.
        If initClause <> "" Then
            sql.Append(" and " & initClause)
        End If
        If initOrderType <> "" Then
            sql.Append(" and [orderType] = ? ")
        End If
        ' Grouping on the integer value of invoiceNo merges invoice numbers that differ only in
        ' form, for example 0101 and 101 if the column holds text.
        sql.Append(" group by CAST([invoiceNo] as integer) ,orderType ")
        sql.Append(" ) as x group by x.orderType ")
        dbCmd.CommandText = sql.ToString
        ' BETWEEN is inclusive at both ends, so an order checked in at exactly initStopTime is
        ' counted.
        cmdParameterAdd("@checkInTime", DbType.DateTime, initStartTime, dbCmd)
        cmdParameterAdd("@checkInTime1", DbType.DateTime, initStopTime, dbCmd)
        cmdParameterAdd("@orderStatus", DbType.String, "Void", dbCmd)
        If initTerminalNo <> -1 Then
            cmdParameterAdd("@terminalNo", DbType.Int32, initTerminalNo, dbCmd)
        End If
        If initEmployeeID <> "" Then
            cmdParameterAdd("@initialOrderBy", DbType.String, initEmployeeID, dbCmd)
        End If
        If initStoreID <> "" Then
            cmdParameterAdd("@storeID", DbType.String, initStoreID, dbCmd)
        End If
        If initOrderType <> "" Then
            cmdParameterAdd("@orderType", DbType.String, initOrderType, dbCmd)
        End If
        ' The state is captured before opening so the Finally block closes only a connection this
        ' method opened itself.
        Dim iniCurrentState As ConnectionState = dbCon.State
        Try
            If dbCon.State = ConnectionState.Closed Then
                dbCon.Open()
            End If

            qualifyParameterDBCommand(dbCmd)

            dbRd = dbCmd.ExecuteReader(CommandBehavior.Default)
            ' One row arrives per order type, so adding each row's count gives the total over all
            ' types; valDB is given 0 as its fallback.
            While dbRd.Read
                returnValue += valDB(dbRd("countA"), 0)
            End While
            dbRd.Close()
        Catch ex As Exception
            ' returnValue is not reset here, so after a failure mid-read the sum of the rows
            ' already read is returned.
            listOfEmployee = New List(Of String)
            displayError(ex, errorType.sql, True, "", True)
        Finally
            If iniCurrentState = ConnectionState.Closed Then
                dbCon.Close()
            End If
        End Try
        Return returnValue
    End Function
    ''' <summary>
    ''' Lists each terminal that has at least one credit-card transaction in a batch not yet closed,
    ''' one misc per distinct terminalNo. The terminal number is copied as text into vID and both
    ''' vName slots.
    ''' </summary>
    Public Function getAllTerminalNoForOpenBatchCreditCardTransaction() As List(Of misc)
        Dim dbCon As DbConnection
        dbCon = DBfactory.CreateConnection()
        dbCon.ConnectionString = rstConString
        Dim dbCmd As DbCommand
        dbCmd = dbCon.CreateCommand()
        dbCmd.CommandType = CommandType.Text
        dbCmd.Connection = dbCon

        Dim dbRd As DbDataReader
        Dim sql As New StringBuilder
        Dim returnRecord As New misc
        Dim returnValue As New List(Of misc)
        sql.Append("SELECT distinct [terminalNo]  FROM [transactionPos].[dbo].[creditCardTran] where isBatchClose = ? ")
        ' isBatchClose is bound to False, so only transactions from open batches are selected.
        cmdParameterAdd("@isBatchClose", DbType.Boolean, False, dbCmd)
        dbCmd.CommandText = sql.ToString
        Dim iniCurrentState As ConnectionState = dbCon.State
        Try
            If dbCon.State = ConnectionState.Closed Then
                dbCon.Open()
            End If

            qualifyParameterDBCommand(dbCmd)

            dbRd = dbCmd.ExecuteReader(CommandBehavior.Default)
            While dbRd.Read
                returnRecord = New misc
                returnRecord.vID = dbRd("terminalNo").ToString
                ' vID uses ToString, which gives an empty string for a database NULL, whereas CStr
                ' raises an error on NULL and sends control to the Catch.
                returnRecord.vName(1) = CStr(dbRd("terminalNo"))
                returnRecord.vName(0) = CStr(dbRd("terminalNo"))
                returnValue.Add(returnRecord)
            End While
            dbRd.Close()
        Catch ex As Exception
            ' A failure discards any terminals already read and returns an empty list.
            returnValue = New List(Of misc)
            displayError(ex, errorType.sql, True, "", True)
        Finally
            If iniCurrentState = ConnectionState.Closed Then
                dbCon.Close()
            End If
        End Try
        Return returnValue
    End Function
    ''' <summary>
    ''' Updates the kitchen status of one dish line for one printer in the log database, matching
    ''' rows by originalOrderDishID and printerName. changeStatus and lastQuantity are set only when
    ''' the caller passes something other than the sentinels empty string and -1. The method returns
    ''' True whenever the statement runs without error, even if no row matched, because the
    ''' affected-row count is not checked.
    ''' </summary>
    Public Function updateOrderDishStatusBackKitchen(ByVal initOriginalOrderDishID As String, ByVal initPrinterName As String, ByVal initStatus As String, Optional ByVal initChangeStatus As String = "", Optional ByVal initLastQuantity As Integer = -1) As Boolean

        Dim dbCon As DbConnection
        dbCon = DBfactory.CreateConnection()
        dbCon.ConnectionString = logConString

        Dim dbCmd As DbCommand
        dbCmd = dbCon.CreateCommand()

        updateOrderDishStatusBackKitchen = False

        Dim sql As New StringBuilder
        Dim iniCurrentState As ConnectionState = dbCon.State
        dbCmd.Connection = dbCon
        dbCmd.CommandType = CommandType.Text
        ' The connection is opened before the Try, so a failure to open propagates to the caller
        ' instead of reaching displayError.
        If dbCon.State = ConnectionState.Closed Then
            dbCon.Open()
        End If


        Try

            ' Each optional SET clause is appended together with its parameter, which keeps
            ' markers and parameters in the same order; the WHERE parameters are added last
            ' because their markers come last.
            sql = New StringBuilder
            sql.Append("UPDATE [logPos].[dbo].[orderDish] SET  status = ? ")
            cmdParameterAdd("@status", DbType.String, initStatus, dbCmd)
            If initChangeStatus <> "" Then
                sql.Append(" , changeStatus = ?")
                cmdParameterAdd("@changeStatus", DbType.String, initChangeStatus, dbCmd)
            End If
            If initLastQuantity <> -1 Then
                sql.Append(" , lastQuantity = ?")
                cmdParameterAdd("@lastQuantity", DbType.Int32, initLastQuantity, dbCmd)
            End If
            sql.Append(" WHERE  originalOrderDishID = ? and printerName = ?")
            cmdParameterAdd("@originalOrderDishID", DbType.String, initOriginalOrderDishID, dbCmd)
            cmdParameterAdd("@printerName", DbType.String, initPrinterName, dbCmd)
            dbCmd.CommandText = sql.ToString

            qualifyParameterDBCommand(dbCmd)
            dbCmd.ExecuteNonQuery()
            updateOrderDishStatusBackKitchen = True
        Catch ex As Exception
            updateOrderDishStatusBackKitchen = False
            displayError(ex, errorType.sql, True, "", True)
        Finally
            If iniCurrentState = ConnectionState.Closed Then
                dbCon.Close()
            End If
        End Try
    End Function
    ''' <summary>
    ''' Returns one returnData per order in the window that is neither Void nor Unpaid, carrying
    ''' total, tip, payment type and the charge breakdown, ordered by invoice number. isInvoiceTime
    ''' switches the window from checkInTime to invoiceOrderTime, and the start and stop values are
    ''' bound in the matching branch, so both paths keep the same positional order.
    ''' </summary>
    Public Function receviedPaymentTypeDetail(ByVal initStartTime As Date, ByVal initStopTime As Date, Optional ByVal initTerminalNo As Integer = -1, Optional ByVal initEmployeeID As String = "", Optional ByVal isInvoiceTime As Boolean = False, Optional ByVal initStoreID As String = "", Optional ByVal initOrderType As String = "", Optional ByVal initSqlClause As String = "") As List(Of returnData)
        Dim dbCon As DbConnection
        dbCon = DBfactory.CreateConnection()
        dbCon.ConnectionString = trnConString

        Dim dbCmd As DbCommand
        dbCmd = dbCon.CreateCommand()

        Dim dbRd As DbDataReader
        Dim sql As New StringBuilder
        Dim listOfEmployee As New List(Of returnData)

        dbCmd.Connection = dbCon
        dbCmd.CommandType = CommandType.Text
        sql.Append("SELECT invoiceNo, [total] as totalAmount ,tip as tip ,paymentType,miscCharge as miscCharge,tax as tax,deliveryFee,surcharge")
        sql.Append(" FROM [transactionPos].[dbo].[order]")
        If isInvoiceTime Then
            sql.Append(" where [invoiceOrderTime] BETWEEN ? AND ?")
        Else
            sql.Append(" where [checkInTime] BETWEEN ? AND ?")
        End If
        sql.Append(" and [orderStatus] <> ? ")
        ' Orders whose paymentType is Unpaid are excluded along with Void ones, so only orders
        ' carrying a payment are listed.
        sql.Append(" and [paymentType] <> ? ")
        If initTerminalNo <> -1 Then
            sql.Append(" and [terminalNo] = ?")
        End If
        If initEmployeeID <> "" Then
            sql.Append(" and [initialOrderBy] = ?")
        End If
        If initStoreID <> "" Then
            sql.Append(" and [storeID] = ?")
        End If
        If initOrderType <> "" Then
            sql.Append(" and [orderType] = ?")
        End If
        ' initSqlClause is appended after every parameterised filter and adds no parameter, so it
        ' must contain no ? marker.
        If initSqlClause <> "" Then
            sql.Append(" and " & initSqlClause)
        End If
        sql.Append(" order by [invoiceNo] ASC")
        If isInvoiceTime Then
            cmdParameterAdd("@invoiceOrderTime", DbType.DateTime, initStartTime, dbCmd)
            cmdParameterAdd("@invoiceOrderTime1", DbType.DateTime, initStopTime, dbCmd)
        Else
            cmdParameterAdd("@checkInTime", DbType.DateTime, initStartTime, dbCmd)
            cmdParameterAdd("@checkInTime2", DbType.DateTime, initStopTime, dbCmd)
        End If
        cmdParameterAdd("@orderStatus", DbType.String, "Void", dbCmd)
        cmdParameterAdd("@paymentType", DbType.String, "Unpaid", dbCmd)
        If initTerminalNo <> -1 Then
            cmdParameterAdd("@terminalNo", DbType.Int32, initTerminalNo, dbCmd)
        End If
        If initEmployeeID <> "" Then
            cmdParameterAdd("@initialOrderBy", DbType.String, initEmployeeID, dbCmd)
        End If
        If initStoreID <> "" Then
            cmdParameterAdd("@storeID", DbType.String, initStoreID, dbCmd)
        End If
        If initOrderType <> "" Then
            cmdParameterAdd("orderType", DbType.String, initOrderType, dbCmd)
        End If
        dbCmd.CommandText = sql.ToString
        Dim rd As returnData
        Dim iniCurrentState As ConnectionState = dbCon.State
        Try
            If dbCon.State = ConnectionState.Closed Then
                dbCon.Open()
            End If

            qualifyParameterDBCommand(dbCmd)

            dbRd = dbCmd.ExecuteReader(CommandBehavior.Default)
            While dbRd.Read
                rd = New returnData
                ' total and tip are converted with CDbl, so a NULL in either raises an error and
                ' the Catch replaces everything read so far with an empty list; the other amounts
                ' go through valDB with 0 as the fallback.
                rd.vTotal = CDbl(dbRd("totalAmount"))
                rd.vTip = CDbl(dbRd("tip"))
                ' vNameID and vPaymentType both receive the payment type.
                rd.vNameID = CStr(dbRd("paymentType"))
                rd.vPaymentType = CStr(dbRd("paymentType"))
                rd.vMiscCharge = valDB(dbRd("miscCharge"), 0)
                rd.vTax = valDB(dbRd("tax"), 0)
                rd.vDeliveryFee = valDB(dbRd("deliveryFee"), 0)
                rd.vSurcharge = valDB(dbRd("surcharge"), 0)
                rd.vInvoiceNo = valDB(dbRd("invoiceNo"), 0)
                listOfEmployee.Add(rd)
            End While
            dbRd.Close()
        Catch ex As Exception
            listOfEmployee = New List(Of returnData)
            displayError(ex, errorType.sql, True, "", True)
        Finally
            If iniCurrentState = ConnectionState.Closed Then
                dbCon.Close()
            End If
        End Try
        Return listOfEmployee
    End Function

    ''' <summary>
    ''' Totals sales of items whose itemID is not found in menuDish or menuSubDish. The first branch
    ''' sums price and quantity of such order dishes per itemID, and the second does the same for
    ''' such sub dishes. UNION ALL stacks both branches and the outer query sums again per itemID,
    ''' so an ID found in both branches yields one row. Each returned row carries the itemID in both
    ''' dish-name fields.
    ''' </summary>
    Public Function getSelfInputItemSale(ByVal initStartTime As Date, ByVal initStopTime As Date, Optional ByVal initTerminalNo As Integer = -1, Optional ByVal initEmployeeID As String = "", Optional ByVal initStoreID As String = "", Optional ByVal initActionSort As Integer = -1) As List(Of returnData)

        Dim dbCon As DbConnection
        dbCon = DBfactory.CreateConnection()
        dbCon.ConnectionString = trnConString

        Dim dbCmd As DbCommand
        dbCmd = dbCon.CreateCommand()

        Dim dbRd As DbDataReader
        Dim sql As New StringBuilder
        Dim listOfEmployee As New List(Of returnData)
        Dim singleRecord As New returnData
        Dim quantityValid As Double = 0
        dbCmd.Connection = dbCon
        dbCmd.CommandType = CommandType.Text
        ' The outer SELECT exposes itemID as name1, the column that both the reader and the ORDER
        ' BY use.
        sql.Append("select sum(price)as price ,itemID as [name1],sum(quantity) as quantity from (")
        sql.Append(" (SELECT tranOrderDish.itemID, sum(tranOrderDish.price) as Price ,sum(tranOrderDish.quantity) as quantity")
        sql.Append(" FROM  [transactionPos].[dbo].[order] as fullOrder")
        sql.Append(" left join [transactionPos].[dbo].[orderDish] as tranOrderDish on fullOrder.orderID = tranOrderDish.orderID ")
        sql.Append(" left join [restaurantPos].[dbo].[menuDish] as menuDish on tranOrderDish.itemID = menuDish.dishID")
        sql.Append(" where [checkInTime] BETWEEN ? AND ?")
        sql.Append(" and tranOrderDish.status <> ?")
        ' Zero-priced lines are skipped, and orderDishID values starting with S- are excluded
        ' through the LIKE pattern bound below.
        sql.Append(" and tranOrderDish.price <> 0")
        sql.Append(" and tranOrderDish.orderDishID  not like ? ")
        ' Append, Sent, Check and Paid orders count, and Void orders count only when splitStatus
        ' is moneySplit or multiPay; these conditions hold eight markers, bound in this order
        ' below.
        sql.Append("  and ( orderStatus = ? or orderStatus = ? or orderStatus = ? or orderStatus = ? or (orderStatus = ? and splitStatus = ?) or (orderStatus = ? and splitStatus = ?) ) ")
        If initTerminalNo <> -1 Then
            sql.Append(" and [terminalNo] = ?")
        End If
        If initEmployeeID <> "" Then
            sql.Append(" and [initialOrderBy] = ?")
        End If
        If initStoreID <> "" Then
            sql.Append(" and fullOrder.[storeID] = ?")
        End If
        ' This NOT IN is what limits the first branch to items absent from menuDish.
        sql.Append(" and tranOrderDish.itemID  not in (select  menuDish.dishID from [restaurantPos].[dbo].[menuDish] ) ")
        sql.Append(" group by [itemID])")
        sql.Append(" union all")
        sql.Append("(SELECT tranOrderSubDish.itemID, sum(tranOrderSubDish.price) as Price ,sum(tranOrderSubDish.quantity) as quantity")
        sql.Append(" From [transactionPos].[dbo].[order] as fullOrder")
        sql.Append(" left join [transactionPos].[dbo].[orderDish] as tranOrderDish on tranOrderDish.orderID = fullOrder.OrderID")
        sql.Append(" left join [transactionPos].[dbo].[orderSubDish] as tranOrderSubDish on tranOrderSubDish.orderDishID = tranOrderDish.OrderDishID")
        sql.Append(" left join [restaurantPos].[dbo].[menuSubDish] as menuSubDish on  menuSubDish.subDishID = tranOrderSubDish.itemID")
        sql.Append(" where [checkInTime] BETWEEN ? AND ?")
        sql.Append(" and tranOrderDish.status <> ? and tranOrderSubDish.status <> ?")
        sql.Append(" and tranOrderSubDish.price <> 0")
        sql.Append(" and tranOrderDish.orderDishID not like ? ")
        ' Sub-dish itemIDs matching the Disc tag pattern bound below are left out of the totals.
        sql.Append(" and tranOrderSubDish.itemID not like ? ")
        sql.Append("  and ( orderStatus = ? or orderStatus = ? or orderStatus = ? or orderStatus = ? or (orderStatus = ? and splitStatus = ?) or (orderStatus = ? and splitStatus = ?) ) ")
        If initTerminalNo <> -1 Then
            sql.Append(" and [terminalNo] = ?")
        End If
        If initEmployeeID <> "" Then
            sql.Append(" and [initialOrderBy] = ?")
        End If
        If initStoreID <> "" Then
            sql.Append(" and fullOrder.[storeID] = ?")
        End If
        sql.Append(" and tranOrderSubDish.itemID  not in (select subDishID from [restaurantPos].[dbo].[menuSubDish] ) ")
        sql.Append(" group by tranOrderSubDish.itemID )")
        sql.Append(") as x group by x.[itemID]")

        ' initActionSort 2 sorts by total quantity, highest first; 1 and any other value sort by
        ' item ID ascending.
        If initActionSort = 1 Then
            sql.Append(" order by name1 asc")
        ElseIf initActionSort = 2 Then
            sql.Append(" order by quantity desc")
        Else
            sql.Append(" order by name1 asc")
        End If
        ' The markers are positional, so this first block must match the first branch marker by
        ' marker, including the optional terminal, employee and store filters, before the second
        ' block starts.
        cmdParameterAdd("@checkInTime", DbType.DateTime, initStartTime, dbCmd)
        cmdParameterAdd("@checkInTime1", DbType.DateTime, initStopTime, dbCmd)
        cmdParameterAdd("@tranOrderDish.status", DbType.String, "Deleted", dbCmd)
        cmdParameterAdd("@tranOrderDish.orderDishID", DbType.String, "S-%", dbCmd)
        cmdParameterAdd("@orderStatus", DbType.String, "Append", dbCmd)
        cmdParameterAdd("@orderStatus2", DbType.String, "Sent", dbCmd)
        cmdParameterAdd("@orderStatus3", DbType.String, "Check", dbCmd)
        cmdParameterAdd("@orderStatus4", DbType.String, "Paid", dbCmd)
        cmdParameterAdd("@orderStatus5", DbType.String, "Void", dbCmd)
        cmdParameterAdd("@splitStatus", DbType.Int32, splitStatus.moneySplit, dbCmd)
        cmdParameterAdd("@orderStatus6", DbType.String, "Void", dbCmd)
        cmdParameterAdd("@splitStatus7", DbType.Int32, splitStatus.multiPay, dbCmd)
        If initTerminalNo <> -1 Then
            cmdParameterAdd("@terminalNo", DbType.Int32, initTerminalNo, dbCmd)
        End If
        If initEmployeeID <> "" Then
            cmdParameterAdd("@initialOrderBy", DbType.String, initEmployeeID, dbCmd)
        End If
        If initStoreID <> "" Then
            cmdParameterAdd("@storeID", DbType.String, initStoreID, dbCmd)
        End If
        cmdParameterAdd("@checkInTime8", DbType.DateTime, initStartTime, dbCmd)
        cmdParameterAdd("@checkInTime9", DbType.DateTime, initStopTime, dbCmd)
        ' The second branch tests two statuses, dish then sub dish, both Deleted, then the two
        ' LIKE patterns: S-% for orderDishID and the tag pattern for the sub-dish itemID, in their
        ' marker order.
        cmdParameterAdd("@tranOrderDish.status10", DbType.String, "Deleted", dbCmd)
        cmdParameterAdd("@tranOrderSubDish.status", DbType.String, "Deleted", dbCmd)
        cmdParameterAdd("@tranOrderDish.ItemID", DbType.String, "S-%", dbCmd)
        cmdParameterAdd("@tranOrderSubDish.itemID", DbType.String, "%<Disc>Disc</Disc>%", dbCmd)
        cmdParameterAdd("@orderStatus11", DbType.String, "Append", dbCmd)
        cmdParameterAdd("@orderStatus12", DbType.String, "Sent", dbCmd)
        cmdParameterAdd("@orderStatus13", DbType.String, "Check", dbCmd)
        cmdParameterAdd("@orderStatus14", DbType.String, "Paid", dbCmd)
        cmdParameterAdd("@orderStatus15", DbType.String, "Void", dbCmd)
        cmdParameterAdd("@splitStatus16", DbType.Int32, splitStatus.moneySplit, dbCmd)
        cmdParameterAdd("@orderStatus17", DbType.String, "Void", dbCmd)
        cmdParameterAdd("@splitStatus18", DbType.Int32, splitStatus.multiPay, dbCmd)
        If initTerminalNo <> -1 Then
            cmdParameterAdd("@terminalNo19", DbType.Int32, initTerminalNo, dbCmd)
        End If
        If initEmployeeID <> "" Then
            cmdParameterAdd("@initialOrderBy20", DbType.String, initEmployeeID, dbCmd)
        End If
        If initStoreID <> "" Then
            cmdParameterAdd("@storeID21", DbType.String, initStoreID, dbCmd)
        End If
        dbCmd.CommandText = sql.ToString
        Dim iniCurrentState As ConnectionState = dbCon.State
        Try
            If dbCon.State = ConnectionState.Closed Then
                dbCon.Open()
            End If

            qualifyParameterDBCommand(dbCmd)

            dbRd = dbCmd.ExecuteReader(CommandBehavior.Default)
            While dbRd.Read
                singleRecord = New returnData
                With singleRecord
                    .vDishName1 = dbRd("name1").ToString
                    .vDishName2 = dbRd("name1").ToString
                    ' A NULL summed quantity leaves quantityValid at 0, so the row is dropped; a
                    ' NULL price alone is kept as 0.
                    If Convert.IsDBNull(dbRd("quantity")) Then
                        .vQuantity = 0
                    Else
                        .vQuantity = CDbl(dbRd("quantity"))
                        quantityValid = 1
                    End If
                    If Convert.IsDBNull(dbRd("price")) Then
                        .vPrice = 0
                    Else
                        .vPrice = CDbl(dbRd("price"))
                    End If
                End With
                If quantityValid = 1 Then
                    listOfEmployee.Add(singleRecord)
                End If
                ' quantityValid is reset after every row, so a valid row cannot let the next
                ' NULL-quantity row through.
                quantityValid = 0
            End While
            dbRd.Close()
        Catch ex As Exception
            listOfEmployee = New List(Of returnData)
            displayError(ex, errorType.sql, True, "", True)
        Finally
            If iniCurrentState = ConnectionState.Closed Then
                dbCon.Close()
            End If
        End Try
        Return listOfEmployee
    End Function
    ''' <summary>
    ''' Reads every tableStatus row whose createDate falls inside the inclusive window, building one
    ''' tableStatus object per row.
    ''' </summary>
    Public Function getListTableStatus(ByVal initStartTime As Date, ByVal initStopTime As Date, ByVal initConString As String) As List(Of tableStatus)
        Dim dbCon As DbConnection
        dbCon = DBfactory.CreateConnection()
        dbCon.ConnectionString = trnConString

        Dim dbCmd As DbCommand
        dbCmd = dbCon.CreateCommand()

        Dim dbRd As DbDataReader
        Dim listOfData As New List(Of tableStatus)
        Dim record As New tableStatus
        Dim sql As New StringBuilder
        dbCmd.Connection = dbCon
        dbCmd.CommandType = CommandType.Text
        ' The table name is not qualified with a database, so it resolves against the default
        ' database of the connection string.
        sql.Append("SELECT *  FROM [tableStatus] ")
        sql.Append(" where createDate between ? and  ? ")
        cmdParameterAdd("@createDate", DbType.DateTime, initStartTime, dbCmd)
        cmdParameterAdd("@createDate1", DbType.DateTime, initStopTime, dbCmd)
        dbCmd.CommandText = sql.ToString
        Dim iniCurrentState As ConnectionState = dbCon.State
        Try
            If dbCon.State = ConnectionState.Closed Then
                dbCon.Open()
            End If

            qualifyParameterDBCommand(dbCmd)


            dbRd = dbCmd.ExecuteReader(CommandBehavior.Default)

            While dbRd.Read
                record = New tableStatus
                With record
                    .vTableID = dbRd("tableID").ToString
                    .vOrderID = dbRd("orderID").ToString
                    .vSectionID = dbRd("sectionID").ToString
                    ' A createDate that cannot be converted, such as NULL, is ignored and leaves
                    ' vCreateDate at its default, so one bad date does not empty the whole list.
                    Try
                        .vCreateDate = CDate(dbRd("createDate"))
                    Catch ex As Exception
                    End Try
                End With
                listOfData.Add(record)
            End While
            dbRd.Close()
        Catch ex As Exception
            listOfData = New List(Of tableStatus)
            ' Here displayError receives False for both flags where the other methods pass True.
            displayError(ex, errorType.sql, False, "", False)
        Finally
            If iniCurrentState = ConnectionState.Closed Then
                dbCon.Close()
            End If
        End Try
        Return listOfData
    End Function
    ''' <summary>
    ''' Inserts one tableStatus row and returns True only when exactly one row was affected; any
    ''' error goes to displayError and yields False. Parameters are added in column order to match
    ''' the four markers.
    ''' </summary>
    Public Function addTableStatus(ByVal initTableStatus As tableStatus) As Boolean
        Dim sql As New StringBuilder
        Dim dbCon As DbConnection = DBfactory.CreateConnection()
        dbCon.ConnectionString = trnConString
        Dim dbCmd As DbCommand = dbCon.CreateCommand()
        dbCmd.CommandType = CommandType.Text
        dbCmd.Connection = dbCon
        sql.Append("INSERT INTO [transactionPos].[dbo].[tableStatus]")
        sql.Append(" ([tableID],[orderID],[sectionID],[createDate]) VALUES (?,?,?,?)")
        With initTableStatus
            cmdParameterAdd("@tableID", DbType.String, .vTableID, dbCmd)
            cmdParameterAdd("@orderID", DbType.String, .vOrderID, dbCmd)
            cmdParameterAdd("@sectionID", DbType.String, .vSectionID, dbCmd)
            cmdParameterAdd("@creatDate", DbType.DateTime, .vCreateDate, dbCmd)
        End With
        dbCmd.CommandText = sql.ToString

        Dim iniCurrentState As ConnectionState = dbCon.State
        Try
            If dbCon.State = ConnectionState.Closed Then
                dbCon.Open()
            End If

            qualifyParameterDBCommand(dbCmd)

            ' Returning from inside the Try still runs the Finally block, so the connection is
            ' closed on both outcomes.
            If dbCmd.ExecuteNonQuery = 1 Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            displayError(ex, errorType.sql, True, "", True)
            Return False
        Finally
            If iniCurrentState = ConnectionState.Closed Then
                dbCon.Close()
            End If
        End Try
    End Function
    ''' <summary>
    ''' Deletes orderLog rows in the log database whose action is ad and whose actionTime is
    ''' strictly before the cutoff, so rows stamped exactly at the cutoff stay. Returns True only
    ''' when the delete runs; after an error the implicit return value stays False. initShowErrorMsg
    ''' is passed through to displayError.
    ''' </summary>
    Public Function clearOrderAdLogDB(ByVal initBeforeStopTime As Date, Optional ByVal initErrorLog As Boolean = True, Optional ByVal initShowErrorMsg As Boolean = True, Optional ByVal initActionName As String = "") As Boolean
        Dim dbCon As DbConnection
        dbCon = DBfactory.CreateConnection()
        dbCon.ConnectionString = logConString
        Dim dbCmd As DbCommand
        dbCmd = dbCon.CreateCommand()

        Dim sql As New StringBuilder
        dbCmd.Connection = dbCon
        dbCmd.CommandType = CommandType.Text
        ' A CommandTimeout of 0 sets no time limit, so a long delete over many rows is not cut
        ' off.
        dbCmd.CommandTimeout = 0
        Dim iniCurrentState As ConnectionState = dbCon.State
        ' Opening happens before the Try, so a failure to open propagates to the caller rather
        ' than reaching displayError.
        If dbCon.State = ConnectionState.Closed Then
            dbCon.Open()
        End If
        Try
            dbCmd.Parameters.Clear()
            sql = New StringBuilder
            sql.Append("DELETE FROM [logPos].[dbo].[orderLog] WHERE actionTime < ?")
            cmdParameterAdd("@actionTime", DbType.DateTime, initBeforeStopTime, dbCmd)
            sql.Append(" and action = ? ")
            cmdParameterAdd("@action", DbType.String, "ad", dbCmd)
            dbCmd.CommandText = sql.ToString
            qualifyParameterDBCommand(dbCmd)
            dbCmd.ExecuteNonQuery()
            clearOrderAdLogDB = True
        Catch ex As Exception
            displayError(ex, errorType.sql, initShowErrorMsg, "", True)
        Finally
            If iniCurrentState = ConnectionState.Closed Then
                dbCon.Close()
            End If
        End Try
    End Function
End Class

' Builds report figures for sub-dish sales, pay-outs, guest counts and check totals by running
' aggregate SQL over the order and pay-out tables. Every method follows one pattern. It appends
' optional WHERE clauses to a StringBuilder and adds a matching parameter for each ? under the
' same test. It opens the connection from trnConString only if it is closed, maps reader rows into
' returnData or payOut objects, and closes the connection again in Finally. On any exception the
' methods report through displayError and return an empty list or a new returnData, so no
' exception reaches the caller.
Imports System.Text
Imports System.Data.Common
Imports System.Drawing.Printing
Partial Public Class dbService
#Region "Report"

    ''' <summary>
    ''' Returns one entry per sub-dish sold in the check-in window, with summed quantity and price.
    ''' subDishType.all drops the type filter, and an empty initStoreID drops the store filter. Each
    ''' of those parameters is added only under the same test as its clause, which keeps the
    ''' parameter order aligned with the ? markers.
    ''' </summary>
    Public Function getSubDishSale(initStartTime As Date, initStopTime As Date, initSubDishType As subDishType, Optional initStoreID As String = "") As List(Of returnData)
        Dim theDbConnection As DbConnection = DBfactory.CreateConnection()
        theDbConnection.ConnectionString = trnConString
        Dim dbcmd As DbCommand = theDbConnection.CreateCommand
        Dim reader As DbDataReader
        Dim sql As New StringBuilder
        Dim aryReport As New List(Of returnData)
        Dim count As Integer = 0
        Dim theReturnData As New returnData
        dbcmd.Connection = theDbConnection
        dbcmd.CommandType = CommandType.Text
        sql.Append("SELECT  menuSubDish.subdishID, [name1],[name2],sum(tranSubDish.quantity) as qty,sum(tranSubDish.price) as price")
        sql.Append(" FROM [restaurantPos].[dbo].[menuSubDish] as menuSubDish")
        ' The joins start from the menu table, but the WHERE conditions on checkInTime and the two
        ' status columns reject rows with no matching order. So menu items that never sold drop
        ' out of the result rather than appearing with zero quantity.
        sql.Append(" left join [transactionPos].[dbo].[orderSubDish] as tranSubDish")
        sql.Append(" on menuSubDish.subdishID = tranSubDish.itemID ")
        sql.Append(" left join [transactionPos].[dbo].[orderDish] as tranDish ")
        sql.Append(" on tranDish.orderDishID = tranSubDish.orderDishID")
        sql.Append(" left join [transactionPos].[dbo].[order] as fullOrder on fullOrder.orderID = tranDish.orderID ")
        ' Sub-dish lines and their parent dish lines marked Deleted are both excluded, whatever
        ' the order's own status.
        sql.Append(" where checkInTime BETWEEN ? AND ? and tranDish.status <> ? and tranSubDish.status <> ?")
        If initSubDishType <> subDishType.all Then sql.Append(" and subDishtype = ? ")
        If initStoreID <> "" Then sql.Append(" and fullOrder.StoreID = ? ")
        ' Counts orders whose status is statusAppending, statusSendToKitchen, statusCheck or
        ' statusPaid. Voided orders count only when their split status is moneySplit or multiPay.
        ' The eight ? here are filled in that order by the parameters added further down.
        sql.Append("  and ( orderStatus = ? or orderStatus = ? or orderStatus = ? or orderStatus = ? or (orderStatus = ? and splitStatus = ?) or (orderStatus = ? and splitStatus = ?) ) ")
        sql.Append(" group by menuSubDish.subdishID, [name1],[name2]")
        sql.Append(" order by name1 ASC")
        dbcmd.CommandText = sql.ToString
        ' Parameters are added in the same sequence as the ? markers in the SQL. The @ names never
        ' appear in the SQL text, so values line up with markers by position, and a clause added
        ' without its parameter at the same point shifts every later value.
        cmdParameterAdd("@checkInTime", DbType.DateTime, initStartTime, dbcmd)
        cmdParameterAdd("@checkInTime1", DbType.DateTime, initStopTime, dbcmd)
        cmdParameterAdd("@tranDish.status", DbType.String, "Deleted", dbcmd)
        cmdParameterAdd("@tranSubDish.status", DbType.String, "Deleted", dbcmd)
        If initSubDishType <> subDishType.all Then cmdParameterAdd("@subDishtype", DbType.Int32, initSubDishType, dbcmd)
        If initStoreID <> "" Then cmdParameterAdd("@storeID", DbType.String, initStoreID, dbcmd)
        cmdParameterAdd("@orderStatus", DbType.String, statusAppending, dbcmd)
        cmdParameterAdd("@orderStatus2", DbType.String, statusSendToKitchen, dbcmd)
        cmdParameterAdd("@orderStatus3", DbType.String, statusCheck, dbcmd)
        cmdParameterAdd("@orderStatus4", DbType.String, statusPaid, dbcmd)
        cmdParameterAdd("@orderStatus5", DbType.String, statusVoid, dbcmd)
        cmdParameterAdd("@splitStatus", DbType.Int32, splitStatus.moneySplit, dbcmd)
        cmdParameterAdd("@orderStatus6", DbType.String, statusVoid, dbcmd)
        cmdParameterAdd("@splitStatus7", DbType.Int32, splitStatus.multiPay, dbcmd)
        ' The connection was just created, so it is closed here. Recording the state lets Finally
        ' close the connection only if this method opened it.
        Dim previousConnectionState As ConnectionState = theDbConnection.State
        Try
            If theDbConnection.State = ConnectionState.Closed Then
                theDbConnection.Open()
            End If
            qualifyParameterDBCommand(dbcmd)
            reader = dbcmd.ExecuteReader(CommandBehavior.Default)
            Do While reader.Read
                theReturnData = New returnData
                With theReturnData
                    .vDishName1 = reader("name1").ToString
                    .vDishName2 = reader("name2").ToString
                    ' A NULL summed quantity sets the quantity to 0 and leaves the flag at 0, so
                    ' the row is not added below. The flag is the only gate on adding a row.
                    If Convert.IsDBNull(reader("qty")) Then
                        .vQuantity = 0
                    Else
                        .vQuantity = CDbl(reader("qty"))
                        count = 1
                    End If
                    If Convert.IsDBNull(reader("price")) Then
                        .vPrice = 0
                    Else
                        .vPrice = CDbl(reader("price"))
                    End If
                End With
                If count = 1 Then
                    aryReport.Add(theReturnData)
                End If
                ' Reset for each row so that a quantity seen on one row cannot let the next row
                ' through.
                count = 0
            Loop
            reader.Close()
        Catch ex As Exception
            ' Any partly filled list is discarded, so after an error the caller gets an empty
            ' list, the same as for a window with no sales.
            aryReport = New List(Of returnData)
            displayError(ex, errorType.sql)
        Finally
            If previousConnectionState = ConnectionState.Closed Then
                theDbConnection.Close()
            End If
        End Try

        Return aryReport
    End Function

    ''' <summary>
    ''' Lists every pay-out record whose payOutTime falls in the window, oldest first. BETWEEN
    ''' includes both ends. An initTerminalNo of -1 or an empty employee or store ID means no filter
    ''' on that column.
    ''' </summary>
    Public Function payOutSummary(initStartTime As Date, initStopTime As Date, Optional initTerminalNo As Integer = -1, Optional initEmployeeID As String = "", Optional initStoreID As String = "") As List(Of payOut)
        Dim theDbConnection As DbConnection = DBfactory.CreateConnection()
        theDbConnection.ConnectionString = trnConString
        Dim dbcmd As DbCommand = theDbConnection.CreateCommand
        Dim reader As DbDataReader
        Dim sql As New StringBuilder
        Dim aryPayOut As New List(Of payOut)
        dbcmd.Connection = theDbConnection
        dbcmd.CommandType = CommandType.Text

        sql.Append("SELECT *")
        sql.Append("  FROM [transactionPos].[dbo].[payOut] where  [payOutTime] between ? and ?")
        ' Each optional clause is appended in the same order as its parameter below: terminal,
        ' then payBy, then storeID.
        If initTerminalNo <> -1 Then sql.Append(" and [terminal] = ?")
        If initEmployeeID <> "" Then sql.Append(" and [payBy] = ?")
        If initStoreID <> "" Then sql.Append(" and [storeID] = ?")
        sql.Append(" order by payOutTime ASC")

        dbcmd.CommandText = sql.ToString
        cmdParameterAdd("@payOutTime", DbType.DateTime, initStartTime, dbcmd)
        cmdParameterAdd("@payOutTime1", DbType.DateTime, initStopTime, dbcmd)
        If initTerminalNo <> -1 Then cmdParameterAdd("@terminal", DbType.Int32, initTerminalNo, dbcmd)
        If initEmployeeID <> "" Then cmdParameterAdd("@payBy", DbType.String, initEmployeeID, dbcmd)
        If initStoreID <> "" Then cmdParameterAdd("@storeID", DbType.String, initStoreID, dbcmd)
        Dim theReturnData As payOut
        Dim previousConnectionState As ConnectionState = theDbConnection.State
        Try
            If theDbConnection.State = ConnectionState.Closed Then
                theDbConnection.Open()
            End If
            qualifyParameterDBCommand(dbcmd)
            reader = dbcmd.ExecuteReader(CommandBehavior.Default)
            Do While reader.Read
                theReturnData = New payOut
                theReturnData.vCategory = reader("category").ToString
                theReturnData.vID = reader("ID").ToString
                theReturnData.vItemDescription = reader("itemDescription").ToString
                ' CDbl, CDate and CInt throw on a NULL column. That jumps to the Catch and empties
                ' the whole list, not just this row.
                theReturnData.vPayAmount = CDbl(reader("payAmount"))
                theReturnData.vPayBy = reader("payBy").ToString
                theReturnData.vPayOutTime = CDate(reader("payOutTime"))
                theReturnData.vPayTo = reader("payTo").ToString
                theReturnData.vTerminal = CInt(reader("terminal"))
                theReturnData.vPaymentType = reader("paymentType").ToString
                aryPayOut.Add(theReturnData)
            Loop
            reader.Close()

        Catch ex As Exception
            ' Records read before the failure are dropped along with the rest.
            aryPayOut = New List(Of payOut)
            displayError(ex, errorType.sql)
        Finally
            If previousConnectionState = ConnectionState.Closed Then
                theDbConnection.Close()
            End If
        End Try
        Return aryPayOut
    End Function

    ''' <summary>
    ''' Takes the same filters as payOutSummary but returns one payOut per category, holding only
    ''' the category, the summed amount and the number of pay-outs. For example, pay-outs of 5, 7.5
    ''' and 10 in one category give vPayAmount 22.5 and vCount 3.
    ''' </summary>
    Public Function payOutSummaryByCategory(initStartTime As Date, initStopTime As Date, Optional initTerminalNo As Integer = -1, Optional initEmployeeID As String = "", Optional initStoreID As String = "") As List(Of payOut)
        Dim theDbConnection As DbConnection = DBfactory.CreateConnection()
        theDbConnection.ConnectionString = trnConString
        Dim dbcmd As DbCommand = theDbConnection.CreateCommand
        Dim reader As DbDataReader
        Dim sql As New StringBuilder
        Dim aryPayOut As New List(Of payOut)
        dbcmd.Connection = theDbConnection
        dbcmd.CommandType = CommandType.Text

        ' Grouping by category with ORDER BY category returns the categories sorted; categories
        ' with no pay-outs in the window do not appear.
        sql.Append("SELECT category ,sum(payAmount) as payAmount, count(*) as CountA ")
        sql.Append("  FROM [transactionPos].[dbo].[payOut] where  [payOutTime] between ? and ?")
        If initTerminalNo <> -1 Then sql.Append(" and [terminal] = ?")
        If initEmployeeID <> "" Then sql.Append(" and [payBy] = ?")
        If initStoreID <> "" Then sql.Append(" and [storeID] = ?")
        sql.Append(" group by category ")
        sql.Append(" order by category ASC")

        dbcmd.CommandText = sql.ToString
        cmdParameterAdd("@payOutTime", DbType.DateTime, initStartTime, dbcmd)
        cmdParameterAdd("@payOutTime1", DbType.DateTime, initStopTime, dbcmd)
        If initTerminalNo <> -1 Then cmdParameterAdd("@terminal", DbType.Int32, initTerminalNo, dbcmd)
        If initEmployeeID <> "" Then cmdParameterAdd("@payBy", DbType.String, initEmployeeID, dbcmd)
        If initStoreID <> "" Then cmdParameterAdd("@storeID", DbType.String, initStoreID, dbcmd)
        Dim theReturnData As payOut
        Dim previousConnectionState As ConnectionState = theDbConnection.State
        Try
            If theDbConnection.State = ConnectionState.Closed Then
                theDbConnection.Open()
            End If
            qualifyParameterDBCommand(dbcmd)
            reader = dbcmd.ExecuteReader(CommandBehavior.Default)
            Do While reader.Read
                theReturnData = New payOut
                theReturnData.vCategory = reader("category").ToString
                theReturnData.vPayAmount = CDbl(reader("payAmount"))
                theReturnData.vCount = valDB(reader("countA"), 0)
                aryPayOut.Add(theReturnData)
            Loop
            reader.Close()

        Catch ex As Exception
            aryPayOut = New List(Of payOut)
            displayError(ex, errorType.sql)
        Finally
            If previousConnectionState = ConnectionState.Closed Then
                theDbConnection.Close()
            End If
        End Try

        Return aryPayOut
    End Function

    ''' <summary>
    ''' Returns one returnData with total guests, total sales and total children for non-void orders
    ''' in the window. isInvoiceTime makes invoiceOrderTime the date column instead of checkInTime.
    ''' initIsNet nets the charge columns out of each total, and initIsShowMsg is passed on to
    ''' displayError.
    ''' </summary>
    Public Function getGuestForSummary(initStartTime As Date, initStopTime As Date, Optional initTerminalNo As Integer = -1, Optional initEmployeeID As String = "", Optional isInvoiceTime As Boolean = False, Optional initStoreID As String = "", Optional initOrderStatusExclude As String = "", Optional initIsShowMsg As Boolean = True, Optional initTableGroup As String = "", Optional initDoNotIncludeHostGuest As Boolean = False, Optional initOrderType As String = "", Optional initClause As String = "", Optional initIsNet As Boolean = False) As returnData
        Dim theDbConnection As DbConnection = DBfactory.CreateConnection()
        theDbConnection.ConnectionString = trnConString
        Dim dbcmd As DbCommand = theDbConnection.CreateCommand
        Dim reader As DbDataReader
        Dim sql As New StringBuilder
        Dim theReturnData As New returnData
        dbcmd.Connection = theDbConnection
        dbcmd.CommandType = CommandType.Text
        ' The outer query adds up the per-invoice figures that the inner query (aliased x)
        ' produces.
        sql.Append("Select sum(guestNo) as guestNo,sum(total) as total,sum(childrenGuestNo) as childrenGuestNo from ")
        sql.Append("(")
        ' Orders are grouped by invoice number and check-in time. The guest count of each group is
        ' divided by its row count, so a group of several rows counts its guests once: three rows
        ' of 4 guests give 12 / 3 = 4. Totals are summed without dividing, so every row's amount
        ' is kept.
        sql.Append("SELECT (sum([guestNo]) / count(*)) as guestNo ")
        ' The net total subtracts tip, miscCharge, tax, deliveryFee and surcharge row by row
        ' before summing. A NULL in any of them makes that row's net NULL, and SUM skips the row.
        If initIsNet Then
            sql.Append(",sum([total] -tip - miscCharge - tax - deliveryFee - surcharge) as total ")
        Else
            sql.Append(",sum([total]) as total ")
        End If
        ' isnull turns a missing children count into 0 before the per-invoice division, so a group
        ' whose children counts are all NULL yields 0 rather than NULL.
        sql.Append(" ,(sum(isnull([childrenGuestNo],0))/count(*)) as childrenGuestNo  FROM [transactionPos].[dbo].[order] ")
        If isInvoiceTime Then
            sql.Append(" where [invoiceOrderTime] BETWEEN ? AND ?")
        Else
            sql.Append(" where [checkInTime] BETWEEN ? AND ?")
        End If
        ' The void status is always excluded here, bound to statusVoid below.
        sql.Append(" and [orderStatus] <> ?")
        If initOrderType <> "" Then sql.Append(" and orderType = ?")
        If initTerminalNo <> -1 Then sql.Append(" and [terminalNo] = ?")
        If initEmployeeID <> "" Then sql.Append(" and [initialOrderBy] = ?")
        If initStoreID <> "" Then sql.Append(" and [storeID] = ?")
        ' Adds a second excluded status on top of the void status.
        If initOrderStatusExclude <> "" Then sql.Append(" and [orderStatus] <> ?")
        If initTableGroup <> "" Then sql.Append(" and [tableGroup] = ? ")
        ' Excludes rows whose hostStatus equals hostStatus.yes.
        If initDoNotIncludeHostGuest Then sql.Append(" and hostStatus <> ? ")
        ' initClause is inserted as raw SQL text with no parameter added for it. It must be a
        ' complete condition with no ? markers, since no value is supplied for them.
        If initClause <> "" Then sql.Append(" and " + initClause)
        ' CAST requires every invoiceNo in the filtered rows to convert to an integer. A value
        ' that does not makes the query fail, and the method returns an empty returnData.
        sql.Append(" group by CAST([invoiceNo] as integer),checkInTime")
        sql.Append(") as x")
        ' Parameters can be added before CommandText is set; what matters is their order relative
        ' to the markers.
        If isInvoiceTime Then
            cmdParameterAdd("@invoiceOrderTime", DbType.DateTime, initStartTime, dbcmd)
            cmdParameterAdd("@invoiceOrderTime1", DbType.DateTime, initStopTime, dbcmd)
        Else
            cmdParameterAdd("@checkInTime", DbType.DateTime, initStartTime, dbcmd)
            cmdParameterAdd("@checkInTime2", DbType.DateTime, initStopTime, dbcmd)
        End If
        cmdParameterAdd("@orderStatus", DbType.String, statusVoid, dbcmd)
        If initOrderType <> "" Then cmdParameterAdd("@orderType", DbType.String, initOrderType, dbcmd)
        If initTerminalNo <> -1 Then cmdParameterAdd("@terminalNo", DbType.Int32, initTerminalNo, dbcmd)
        If initEmployeeID <> "" Then cmdParameterAdd("@initialOrderBy", DbType.String, initEmployeeID, dbcmd)
        If initStoreID <> "" Then cmdParameterAdd("@storeID", DbType.String, initStoreID, dbcmd)
        If initOrderStatusExclude <> "" Then cmdParameterAdd("@orderStatus3", DbType.String, initOrderStatusExclude, dbcmd)
        If initTableGroup <> "" Then cmdParameterAdd("@tableGroup", DbType.String, initTableGroup, dbcmd)
        If initDoNotIncludeHostGuest Then cmdParameterAdd("@hostStatus", DbType.Int32, hostStatus.yes, dbcmd)
        dbcmd.CommandText = sql.ToString
        Dim previousConnectionState As ConnectionState = theDbConnection.State
        Try
            If theDbConnection.State = ConnectionState.Closed Then
                theDbConnection.Open()
            End If
            qualifyParameterDBCommand(dbcmd)
            reader = dbcmd.ExecuteReader(CommandBehavior.Default)
            ' The outer query aggregates without GROUP BY, so it yields exactly one row even when
            ' nothing matches. Its sums are then NULL, which the checks below turn into 0.
            Do While reader.Read
                theReturnData = New returnData

                With theReturnData
                    If Convert.IsDBNull(reader("guestNo")) Then
                        .vGuestNo = 0
                    Else
                        .vGuestNo = CInt(reader("guestNo"))
                    End If
                    If Convert.IsDBNull(reader("total")) Then
                        .vTotal = 0
                    Else
                        .vTotal = CDbl(reader("total"))
                    End If
                    .vChildrenGuestNo = valDB(reader("childrenGuestNo"), 0)
                End With
            Loop
            reader.Close()
        Catch ex As Exception
            ' On error the caller gets a new returnData rather than partly read figures.
            theReturnData = New returnData
            displayError(ex, errorType.sql, initIsShowMsg, , initIsShowMsg)
        Finally
            If previousConnectionState = ConnectionState.Closed Then
                theDbConnection.Close()
            End If
        End Try
        Return theReturnData
    End Function

    ''' <summary>
    ''' Per-server variant of getGuestForSummary for dine-in orders only. The inner query also
    ''' groups by initialOrderBy, and the outer query sums the per-invoice guest counts for each
    ''' server. The result is one returnData per initialOrderBy, with no total and no set order.
    ''' </summary>
    Public Function getGuestForDineSummaryByServer(initStartTime As Date, initStopTime As Date, Optional initTerminalNo As Integer = -1, Optional initEmployeeID As String = "", Optional isInvoiceTime As Boolean = False, Optional initStoreID As String = "", Optional initOrderStatusExclude As String = "", Optional initIsShowMsg As Boolean = True, Optional initDoNotIncludeHostGuest As Boolean = False) As List(Of returnData)
        Dim theDbConnection As DbConnection = DBfactory.CreateConnection()
        theDbConnection.ConnectionString = trnConString
        Dim dbcmd As DbCommand = theDbConnection.CreateCommand
        Dim reader As DbDataReader
        Dim sql As New StringBuilder
        Dim theReturnData As New returnData
        Dim aryForReturnData As New List(Of returnData)
        dbcmd.Connection = theDbConnection
        dbcmd.CommandType = CommandType.Text
        sql.Append("Select sum(guestNo) as guestNo,initialOrderBy,sum(childrenGuestNo) as childrenGuestNo  from ")
        sql.Append(" (")
        sql.Append("SELECT (sum([guestNo]) / count(*)) as guestNo,initialOrderBy, (sum(isnull([childrenGuestNo],0))/count(*)) as childrenGuestNo FROM [transactionPos].[dbo].[order] ")
        If isInvoiceTime Then
            sql.Append(" where [invoiceOrderTime] BETWEEN ? AND ?")
        Else
            sql.Append(" where [checkInTime] BETWEEN ? AND ?")
        End If
        sql.Append(" and [orderStatus] <> ?")
        ' The order type is always filtered here, bound to orderTypeDineIn below.
        sql.Append(" and orderType = ?")
        If initTerminalNo <> -1 Then sql.Append(" and [terminalNo] = ?")
        If initEmployeeID <> "" Then sql.Append(" and [initialOrderBy] = ?")
        If initStoreID <> "" Then sql.Append(" and [storeID] = ?")
        If initOrderStatusExclude <> "" Then sql.Append(" and [orderStatus] <> ?")
        If initDoNotIncludeHostGuest Then sql.Append(" and hostStatus <> ? ")
        sql.Append(" group by CAST([invoiceNo] as integer),checkInTime,initialOrderBy")
        sql.Append(") as x")
        ' The outer GROUP BY collapses the per-invoice rows into one row per server. A server's
        ' guests are the sum of the averaged counts of that server's invoices.
        sql.Append(" group by initialOrderBy")
        If isInvoiceTime Then
            cmdParameterAdd("@invoiceOrderTime", DbType.DateTime, initStartTime, dbcmd)
            cmdParameterAdd("@invoiceOrderTime1", DbType.DateTime, initStopTime, dbcmd)
        Else
            cmdParameterAdd("@checkInTime", DbType.DateTime, initStartTime, dbcmd)
            cmdParameterAdd("@checkInTime2", DbType.DateTime, initStopTime, dbcmd)
        End If

        cmdParameterAdd("@orderStatus", DbType.String, statusVoid, dbcmd)
        cmdParameterAdd("@orderType", DbType.String, orderTypeDineIn, dbcmd)
        If initTerminalNo <> -1 Then cmdParameterAdd("@terminalNo", DbType.Int32, initTerminalNo, dbcmd)
        If initEmployeeID <> "" Then cmdParameterAdd("@initialOrderBy", DbType.String, initEmployeeID, dbcmd)
        If initStoreID <> "" Then cmdParameterAdd("@storeID", DbType.String, initStoreID, dbcmd)
        If initOrderStatusExclude <> "" Then cmdParameterAdd("@orderStatus3", DbType.String, initOrderStatusExclude, dbcmd)
        If initDoNotIncludeHostGuest Then cmdParameterAdd("@hostStatus", DbType.Int32, hostStatus.yes, dbcmd)
        dbcmd.CommandText = sql.ToString
        Dim previousConnectionState As ConnectionState = theDbConnection.State
        Try
            If theDbConnection.State = ConnectionState.Closed Then
                theDbConnection.Open()
            End If
            qualifyParameterDBCommand(dbcmd)
            reader = dbcmd.ExecuteReader(CommandBehavior.Default)
            Do While reader.Read
                theReturnData = New returnData
                With theReturnData
                    If Convert.IsDBNull(reader("guestNo")) Then
                        .vGuestNo = 0
                    Else
                        .vGuestNo = CInt(reader("guestNo"))
                    End If
                    ' CStr throws if initialOrderBy is NULL, which empties the whole list through
                    ' the Catch.
                    .vInitialOrderBy = CStr(reader("initialOrderBy"))
                    .vChildrenGuestNo = valDB(reader("childrenGuestNo"), 0)
                    aryForReturnData.Add(theReturnData)
                End With
            Loop
            reader.Close()
        Catch ex As Exception
            aryForReturnData = New List(Of returnData)
            displayError(ex, errorType.sql, initIsShowMsg, , initIsShowMsg)
        Finally
            If previousConnectionState = ConnectionState.Closed Then
                theDbConnection.Close()
            End If
        End Try
        Return aryForReturnData
    End Function

    ''' <summary>
    ''' Returns one returnData with the number of non-void order rows in the window, their summed
    ''' guests and their summed total. There is no per-invoice grouping, unlike getGuestForSummary.
    ''' So an invoice held in three rows adds 3 to vCount and counts its guest number three times.
    ''' </summary>
    Public Function getCheckSummary(initStartTime As Date, initStopTime As Date, Optional initTerminalNo As Integer = -1, Optional initEmployeeID As String = "", Optional isInvoiceTime As Boolean = False, Optional initStoreID As String = "", Optional initTableGroup As String = "", Optional initOrderType As String = "", Optional initClause As String = "", Optional initIsNet As Boolean = False) As returnData
        Dim theDbConnection As DbConnection = DBfactory.CreateConnection()
        theDbConnection.ConnectionString = trnConString
        Dim dbcmd As DbCommand = theDbConnection.CreateCommand
        Dim reader As DbDataReader
        Dim sql As New StringBuilder
        Dim theReturnData As New returnData

        dbcmd.Connection = theDbConnection
        dbcmd.CommandType = CommandType.Text
        sql.Append("SELECT count(*) as countA,sum([guestNo]) as guestNo ")
        ' Uses the same net formula as getGuestForSummary; rows with a NULL charge column drop out
        ' of the net sum.
        If initIsNet Then
            sql.Append(",sum([total] -tip - miscCharge - tax - deliveryFee - surcharge) as total ")
        Else
            sql.Append(",sum([total]) as total ")
        End If

        sql.Append(" FROM [transactionPos].[dbo].[order]")
        If isInvoiceTime Then
            sql.Append(" where [invoiceOrderTime] BETWEEN ? AND ?")
        Else
            sql.Append(" where [checkInTime] BETWEEN ? AND ?")
        End If
        sql.Append(" and [orderStatus] <> ?")
        If initTerminalNo <> -1 Then sql.Append(" and [terminalNo] = ?")
        If initEmployeeID <> "" Then sql.Append(" and [initialOrderBy] = ?")
        If initStoreID <> "" Then sql.Append(" and [storeID] = ?")
        If initTableGroup <> "" Then sql.Append(" and [tableGroup] = ? ")
        If initOrderType <> "" Then sql.Append(" and [orderType] = ? ")
        ' A raw SQL condition appended as in getGuestForSummary; it gets no parameter.
        If initClause <> "" Then sql.Append(" and " + initClause)
        dbcmd.CommandText = sql.ToString

        If isInvoiceTime Then
            cmdParameterAdd("@invoiceOrderTime", DbType.DateTime, initStartTime, dbcmd)
            cmdParameterAdd("@invoiceOrderTime1", DbType.DateTime, initStopTime, dbcmd)
        Else
            cmdParameterAdd("@checkInTime", DbType.DateTime, initStartTime, dbcmd)
            cmdParameterAdd("@checkInTime2", DbType.DateTime, initStopTime, dbcmd)
        End If

        cmdParameterAdd("@orderStatus", DbType.String, statusVoid, dbcmd)
        If initTerminalNo <> -1 Then cmdParameterAdd("@terminalNo", DbType.Int32, initTerminalNo, dbcmd)
        If initEmployeeID <> "" Then cmdParameterAdd("@initialOrderBy", DbType.String, initEmployeeID, dbcmd)
        If initStoreID <> "" Then cmdParameterAdd("@storeID", DbType.String, initStoreID, dbcmd)
        If initTableGroup <> "" Then cmdParameterAdd("@tableGroup", DbType.String, initTableGroup, dbcmd)
        If initOrderType <> "" Then cmdParameterAdd("@orderType", DbType.String, initOrderType, dbcmd)
        Dim previousConnectionState As ConnectionState = theDbConnection.State
        Try
            If theDbConnection.State = ConnectionState.Closed Then
                theDbConnection.Open()
            End If
            qualifyParameterDBCommand(dbcmd)
            reader = dbcmd.ExecuteReader(CommandBehavior.Default)
            ' With no GROUP BY the query returns a single row. With no matching orders, count(*)
            ' is 0 and both sums are NULL, which become 0 below.
            Do While reader.Read
                theReturnData = New returnData
                With theReturnData
                    If Convert.IsDBNull(reader("countA")) Then
                        .vCount = 0
                    Else
                        .vCount = CInt(reader("countA"))
                    End If
                    If Convert.IsDBNull(reader("guestNo")) Then
                        .vGuestNo = 0
                    Else
                        .vGuestNo = CInt(reader("guestNo"))
                    End If
                    If Convert.IsDBNull(reader("total")) Then
                        .vTotal = 0
                    Else
                        .vTotal = CDbl(reader("total"))
                    End If
                End With
            Loop
            reader.Close()

        Catch ex As Exception
            ' On error the caller gets a new returnData instead of partial counts.
            theReturnData = New returnData
            displayError(ex, errorType.sql)
        Finally
            If previousConnectionState = ConnectionState.Closed Then
                theDbConnection.Close()
            End If
        End Try


        Return theReturnData
    End Function

#End Region

End Class

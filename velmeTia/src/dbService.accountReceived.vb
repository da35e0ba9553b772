' Reads received-account payments and discount totals from the transaction database for reports
' over a time window. Every function follows the same path: it creates its own connection from
' DBfactory, builds SQL text with ? markers, adds one parameter per marker through
' cmdParameterAdd, calls qualifyParameterDBCommand, and then executes the command and reads the
' rows. The shared trnConString and DBfactory are the only state the functions use, and no
' function depends on another having been called first. Errors are reported through displayError
' and are not rethrown, so callers get an empty list, 0, False or a count of -1 instead.
Imports System.Data.Common
Imports System.Text
Partial Public Class dbService

#Region "account Received"
    ''' <summary>
    ''' Returns one accountReceived per row whose receivedTime falls in the window, with optional
    ''' employee, terminal and raw-clause filters, sorted oldest first. On any database error it
    ''' returns an empty list, so an empty result can mean either no rows or a reported failure.
    ''' </summary>
    Public Function getAllAccountReceived(ByVal initStartTime As DateTime, ByVal initStopTime As DateTime, Optional ByVal initEmpID As String = "", Optional ByVal initTerminalNo As Integer = -1, Optional ByVal initSqlClause As String = "", Optional initConString As String = "") As List(Of accountReceived)
        ' A non-empty initConString replaces trnConString for this call only. The table name below
        ' is not qualified with a database, so rows come from whatever database that connection
        ' string opens by default.
        Dim dbConString = trnConString
        If (initConString <> "") Then
            dbConString = initConString
        End If
        Dim DBConnection As System.Data.Common.DbConnection = DBfactory.CreateConnection
        DBConnection.ConnectionString = dbConString
        Dim DBCommand As System.Data.Common.DbCommand = DBConnection.CreateCommand()
        Dim DBReader As DbDataReader
        Dim sql As StringBuilder = New StringBuilder
        Dim returnValue As New accountReceived
        Dim returnData As New List(Of accountReceived)
        DBCommand.Connection = DBConnection
        DBCommand.CommandType = CommandType.Text
        sql.Append("SELECT  * FROM [accountReceived] WHERE ")
        ' BETWEEN includes both ends, so a row stamped exactly at initStopTime is returned.
        sql.Append(" receivedTime between ? and ?")
        ' The ? markers are bound in the order the parameters are added, so each optional filter
        ' appends its text and its parameter together to keep the two in step.
        Call cmdParameterAdd("@receivedTime", DbType.DateTime, initStartTime, DBCommand)
        Call cmdParameterAdd("@receivedTime1", DbType.DateTime, initStopTime, DBCommand)
        If initEmpID <> "" Then
            sql.Append(" and receivedBy = ? ")
            Call cmdParameterAdd("@receivedBy", DbType.String, initEmpID, DBCommand)
        End If
        ' Any terminal number from 0 upward adds the filter, and the default -1 means all
        ' terminals.
        If initTerminalNo > -1 Then
            sql.Append(" and terminal = ? ")
            Call cmdParameterAdd("@terminal", DbType.Int32, initTerminalNo, DBCommand)
        End If
        ' The clause is appended as-is after " and ". It must be a complete condition with no ?
        ' markers, because no parameter is added for it.
        If initSqlClause <> "" Then
            sql.Append(" and " & initSqlClause)
        End If
        sql.Append("  order by receivedTime ASC")
        DBCommand.CommandText = sql.ToString
        ' A connection just created by the factory is Closed, so this captured state makes the
        ' Finally block close it every time.
        Dim tmpState As ConnectionState = DBConnection.State
        Try
            If DBConnection.State = ConnectionState.Closed Then DBConnection.Open()
            Call qualifyParameterDBCommand(DBCommand)
            DBReader = DBCommand.ExecuteReader(CommandBehavior.Default)
            Do While (DBReader.Read())
                ' A fresh object is needed for each row because the list holds references; reusing
                ' one instance would leave every entry pointing at the last row read.
                returnValue = New accountReceived
                With returnValue
                    .vID = DBReader("ID").ToString
                    .vCategory = DBReader("category").ToString
                    .vItemDescription = DBReader("ItemDescription").ToString
                    .vReceivedFrom = DBReader("receivedFrom").ToString
                    ' The amount goes through valDB with 0 as its second argument, not through a
                    ' direct cast.
                    .vReceivedAmount = posCommonApi.valDB(DBReader("receivedAmount"), 0)
                    Try
                        ' vReceivedTime is kept as text. A NULL receivedTime makes CStr throw, and
                        ' the empty Catch then leaves the field at its default while the rest of
                        ' the row is still read.
                        .vReceivedTime = CStr(DBReader("receivedTime"))
                    Catch ex As Exception

                    End Try
                    .vReceivedBy = DBReader("receivedBy").ToString
                    .vTerminal = DBReader("terminal").ToString
                    .vPaymentType = DBReader("paymentType").ToString
                    .vStoreID = DBReader("storeID").ToString
                    Try
                        ' CDate also throws on NULL, so rows that have never been updated or
                        ' synchronised keep the default dates instead of aborting the whole read.
                        .vLastUpdateTime = CDate(DBReader("lastUpdateTime"))
                    Catch ex As Exception

                    End Try
                    Try
                        .vSychroTime = CDate(DBReader("sychroTime"))
                    Catch ex As Exception

                    End Try
                End With
                returnData.Add(returnValue)
            Loop
            DBReader.Close()

        Catch ex As Exception
            ' Any rows collected before the failure are dropped, so callers never see a partial
            ' list.
            returnData = New List(Of accountReceived)
            Call displayError(ex, defineVariable.errorType.application, True, "", True)
        Finally
            If tmpState = ConnectionState.Closed Then DBConnection.Close()
        End Try
        Return returnData
    End Function
    ''' <summary>
    ''' Reports whether a row with the given ID exists in accountReceived, using trnConString. It
    ''' returns False when nothing matches and also when the query fails.
    ''' </summary>
    Public Function isExistAccountReceived(ByVal initID As String, Optional ByVal initShowMsg As Boolean = True) As Boolean
        Dim DBConnection As System.Data.Common.DbConnection = DBfactory.CreateConnection
        DBConnection.ConnectionString = trnConString
        Dim DBCommand As System.Data.Common.DbCommand = DBConnection.CreateCommand()
        Dim DBReader As DbDataReader
        Dim sql As StringBuilder = New StringBuilder
        Dim returnValue As New accountReceived
        Dim returnResult As Boolean
        DBCommand.Connection = DBConnection
        DBCommand.CommandType = CommandType.Text
        sql.Append("SELECT ID FROM [accountReceived] WHERE ")
        sql.Append("ID = ?")
        Call cmdParameterAdd("@ID", DbType.String, initID, DBCommand)
        DBCommand.CommandText = sql.ToString
        Dim tmpState As ConnectionState = DBConnection.State
        Try
            If DBConnection.State = ConnectionState.Closed Then DBConnection.Open()
            Call qualifyParameterDBCommand(DBCommand)
            DBReader = DBCommand.ExecuteReader(CommandBehavior.Default)
            ' Finding any row sets True; duplicate IDs give the same answer as a single match.
            Do While (DBReader.Read())
                returnResult = True
            Loop
            DBReader.Close()

        Catch ex As Exception
            returnValue = New accountReceived
            Call displayError(ex, defineVariable.errorType.application, True, "", True)
        Finally
            If tmpState = ConnectionState.Closed Then DBConnection.Close()
        End Try
        ' returnResult is only ever set to True inside the read loop, so a failed query leaves it
        ' at the Boolean default of False.
        isExistAccountReceived = returnResult
    End Function
    ''' <summary>
    ''' Sums and counts received amounts with the same filters as getAllAccountReceived, returning
    ''' the sum in vTotal and the row count in vCount.
    ''' </summary>
    Public Function getTotalAccountReceived(ByVal initStartTime As DateTime, ByVal initStopTime As DateTime, Optional ByVal initEmpID As String = "", Optional ByVal initTerminalNo As Integer = -1, Optional ByVal initSqlClause As String = "") As returnData
        Dim DBConnection As System.Data.Common.DbConnection = DBfactory.CreateConnection
        DBConnection.ConnectionString = trnConString
        Dim DBCommand As System.Data.Common.DbCommand = DBConnection.CreateCommand()
        Dim DBReader As DbDataReader
        Dim sql As StringBuilder = New StringBuilder
        Dim returnData As New refund
        Dim returnList As List(Of returnData) = New List(Of returnData)
        Dim returnValue As New returnData
        DBCommand.Connection = DBConnection
        DBCommand.CommandType = CommandType.Text
        ' Unlike the list query, this one names the table with its database and schema. An
        ' aggregate with no GROUP BY always returns exactly one row, even when no rows match.
        sql.Append("SELECT count(*) as CountA, sum(receivedAmount) as receivedAmount FROM [transactionPos].[dbo].[accountReceived] WHERE ")
        sql.Append("receivedTime between ? and ?")
        Call cmdParameterAdd("@receivedTime", DbType.DateTime, initStartTime, DBCommand)
        Call cmdParameterAdd("@receivedTime1", DbType.DateTime, initStopTime, DBCommand)
        If initEmpID <> "" Then
            sql.Append(" and receivedBy = ? ")
            Call cmdParameterAdd("@receivedBy", DbType.String, initEmpID, DBCommand)
        End If
        If initTerminalNo > -1 Then
            sql.Append(" and terminal = ? ")
            Call cmdParameterAdd("@terminal", DbType.Int32, initTerminalNo, DBCommand)
        End If
        If initSqlClause <> "" Then
            sql.Append(" and " & initSqlClause)
        End If
        DBCommand.CommandText = sql.ToString
        Dim tmpState As ConnectionState = DBConnection.State
        Try
            If DBConnection.State = ConnectionState.Closed Then DBConnection.Open()
            Call qualifyParameterDBCommand(DBCommand)
            DBReader = DBCommand.ExecuteReader(CommandBehavior.Default)
            ' The loop body runs once because of the single aggregate row. SUM is NULL when
            ' nothing matches, and valDB with 0 covers that case, so an empty window gives vTotal
            ' 0 and vCount 0.
            Do While (DBReader.Read())
                returnValue = New returnData
                returnValue.vTotal = posCommonApi.valDB(DBReader("receivedAmount"), 0)
                returnValue.vCount = CInt(posCommonApi.valDB(DBReader("CountA"), 0))
            Loop
            DBReader.Close()

        Catch ex As Exception
            returnValue = New returnData
            ' A vCount of -1 marks a failed query, which keeps it apart from a real count of 0.
            returnValue.vCount = -1
            Call displayError(ex, defineVariable.errorType.application, True, "", True)
        Finally
            If tmpState = ConnectionState.Closed Then DBConnection.Close()
        End Try
        Return returnValue
    End Function
#End Region

#Region "discount"
    ''' <summary>
    ''' Groups item-level discount lines by discount type and returns one returnData per type, with
    ''' vTotal as the summed line price, vCount as the number of lines and vType as the numeric
    ''' type. The time window applies to invoiceOrderTime when isInvoiceTime is True and to
    ''' checkInTime otherwise.
    ''' </summary>
    Public Function getGroupDiscountTypeOrderItemDiscountTotal(ByVal initStartTime As DateTime, ByVal initStopTime As DateTime, Optional ByVal initTerminalNo As Integer = -1, Optional ByVal initEmployeeID As String = "", Optional ByVal isInvoiceTime As Boolean = False, Optional ByVal initStoreID As String = "", Optional ByVal initSqlClause As String = "") As List(Of returnData)
        Dim DBConnection As System.Data.Common.DbConnection = DBfactory.CreateConnection
        DBConnection.ConnectionString = trnConString
        Dim DBCommand As System.Data.Common.DbCommand = DBConnection.CreateCommand()
        Dim DBReader As DbDataReader
        Dim sql As StringBuilder = New StringBuilder
        Dim returnData As List(Of returnData) = New List(Of returnData)
        Dim returnValue As New returnData
        DBCommand.Connection = DBConnection
        DBCommand.CommandType = CommandType.Text
        Dim tmpState As ConnectionState = DBConnection.State
        Try
            DBCommand.Parameters.Clear()
            sql = New StringBuilder
            sql.Append("select sum(itemDiscount) as itemDiscount ,count(*) as countA,discountType")
            sql.Append(" from (")
            sql.Append("SELECT invoiceNo,tranOrderSubDish.price as itemDiscount ,tranOrderSubDish.comment as comment, menuDish.name1 as name1 ")
            ' The type is the text between the tags in the sub-dish comment. '<DiscType>' is 10
            ' characters long, so +10 skips it. For '<DiscType>3</DiscType>' the start is 1+10=11
            ' and the length is 12-1-10=1, which gives '3'.
            sql.Append(",substring( tranOrderSubDish.comment,CHARINDEX('<DiscType>', tranOrderSubDish.comment)+10, CHARINDEX('</DiscType>', tranOrderSubDish.comment) - CHARINDEX('<DiscType>', tranOrderSubDish.comment)-10) as discountType")
            sql.Append(" From [transactionPos].[dbo].[order] as fullOrder")
            ' The WHERE conditions on orderDish and orderSubDish columns drop rows where those
            ' joins found nothing, so only orders that have matching discount sub-dishes are
            ' counted.
            sql.Append(" left join [transactionPos].[dbo].[orderDish] as tranOrderDish on tranOrderDish.orderID = fullOrder.OrderID")
            sql.Append(" left join [transactionPos].[dbo].[orderSubDish] as tranOrderSubDish on tranOrderSubDish.orderDishID = tranOrderDish.OrderDishID")
            ' Dish names come from the menu table in the restaurantPos database, matched on the
            ' order dish's itemID.
            sql.Append(" left join [restaurantPos].[dbo].[menuDish] as menuDish on menuDish.dishID = tranOrderDish.itemID")
            If isInvoiceTime = True Then
                sql.Append(" where [invoiceOrderTime] BETWEEN ? AND ?")
            Else
                sql.Append(" where [checkInTime] BETWEEN ? AND ?")
            End If
            ' Only sub-dishes whose itemID contains the Disc marker count as discount lines, and
            ' lines with a zero price are skipped.
            sql.Append(" and tranOrderSubDish.itemID like '%<Disc>Disc</Disc>%' ")
            sql.Append(" and tranOrderDish.status <> ?")
            sql.Append(" and tranOrderSubDish.price <> 0")
            sql.Append(" and tranOrderSubDish.status <> ?")
            ' An order counts when it is Append, Sent, Check or Paid, or when it is Void with a
            ' split status of moneySplit or multiPay. Other Void orders are left out.
            sql.Append("  and ( orderStatus = ? or orderStatus = ? or orderStatus = ? or orderStatus = ? or (orderStatus = ? and splitStatus = ?) or (orderStatus = ? and splitStatus = ?) ) ")
            ' Here any value other than -1, including other negative numbers, adds the terminal
            ' filter.
            If initTerminalNo <> -1 Then
                sql.Append(" and [terminalNo] = ?")
            End If
            If initEmployeeID <> "" Then
                sql.Append(" and [initialOrderBy] = ?")
            End If
            If initStoreID <> "" Then
                sql.Append(" and fullOrder.[storeID] = ?")
            End If

            sql.Append("  and tranOrderSubDish.comment like '%<DiscType>%'")
            If initSqlClause <> "" Then
                sql.Append(" and " & initSqlClause)
            End If
            ' SQL Server requires an alias on a derived table, so the inner select is named x
            ' before the outer query groups it.
            sql.Append(") as x")
            ' discountType is text at this point, so the groups sort as strings; for example '10'
            ' comes before '2'.
            sql.Append(" group by discountType order by discountType ASC")

            DBCommand.CommandText = sql.ToString
            ' The parameters are added after the text is complete, but in the same order as the ?
            ' markers: the two times, the two Deleted statuses, then the eight status values from
            ' the order clause, and last the optional terminal, employee and store values.
            If isInvoiceTime = True Then
                Call cmdParameterAdd("@invoiceOrderTime", DbType.DateTime, initStartTime, DBCommand)
                Call cmdParameterAdd("@invoiceOrderTime1", DbType.DateTime, initStopTime, DBCommand)
            Else
                Call cmdParameterAdd("@checkInTime", DbType.DateTime, initStartTime, DBCommand)
                Call cmdParameterAdd("@checkInTime2", DbType.DateTime, initStopTime, DBCommand)
            End If
            Call cmdParameterAdd("@tranOrderDish.status", DbType.String, "Deleted", DBCommand)
            Call cmdParameterAdd("@tranOrderSubDish.status", DbType.String, "Deleted", DBCommand)
            Call cmdParameterAdd("@orderStatus", DbType.String, "Append", DBCommand)
            Call cmdParameterAdd("@orderStatus3", DbType.String, "Sent", DBCommand)
            Call cmdParameterAdd("@orderStatus4", DbType.String, "Check", DBCommand)
            Call cmdParameterAdd("@orderStatus5", DbType.String, "Paid", DBCommand)
            Call cmdParameterAdd("@orderStatus6", DbType.String, "Void", DBCommand)
            ' The split status enum values are bound as integers, paired with the Void status
            ' markers next to them.
            Call cmdParameterAdd("@splitStatus", DbType.Int32, defineVariable.splitStatus.moneySplit, DBCommand)
            Call cmdParameterAdd("@orderStatus7", DbType.String, "Void", DBCommand)
            Call cmdParameterAdd("@splitStatus8", DbType.Int32, defineVariable.splitStatus.multiPay, DBCommand)

            If initTerminalNo <> -1 Then
                Call cmdParameterAdd("@terminalNo", DbType.Int32, initTerminalNo, DBCommand)
            End If
            If initEmployeeID <> "" Then
                Call cmdParameterAdd("@initialOrderBy", DbType.String, initEmployeeID, DBCommand)
            End If
            If initStoreID <> "" Then
                Call cmdParameterAdd("@storeID", DbType.String, initStoreID, DBCommand)
            End If

            DBCommand.CommandText = sql.ToString
            If DBConnection.State = ConnectionState.Closed Then DBConnection.Open()
            Call qualifyParameterDBCommand(DBCommand)
            DBReader = DBCommand.ExecuteReader(CommandBehavior.Default)
            Do While (DBReader.Read())
                returnValue = New returnData
                returnValue.vTotal = posCommonApi.valDB(DBReader("itemDiscount"), 0)
                returnValue.vCount = CInt(posCommonApi.valDB(DBReader("countA"), 0))
                ' The extracted text is turned into a number through Val, so '3' becomes vType 3.
                returnValue.vType = CInt(posCommonApi.Val(DBReader("discountType").ToString))
                returnData.Add(returnValue)
            Loop
            DBReader.Close()

        Catch ex As Exception
            ' Any partial results are discarded, and the caller gets an empty list after the error
            ' is shown.
            returnData = New List(Of returnData)
            Call displayError(ex, defineVariable.errorType.sql, True, "", True)
        Finally
            If tmpState = ConnectionState.Closed Then DBConnection.Close()
        End Try
        Return returnData
    End Function
    ''' <summary>
    ''' Groups order-level discounts by the type found in the order's xmlNote and returns one
    ''' returnData per type, with the summed discount and the number of orders. It takes the same
    ''' filters and time-column choice as the item-level query.
    ''' </summary>
    Public Function getGroupDiscountTypeOrderDiscount(ByVal initStartTime As DateTime, ByVal initStopTime As DateTime, Optional ByVal initTerminalNo As Integer = -1, Optional ByVal initEmployeeID As String = "", Optional ByVal isInvoiceTime As Boolean = False, Optional ByVal initStoreID As String = "", Optional ByVal initSqlClause As String = "") As List(Of returnData)
        Dim DBConnection As System.Data.Common.DbConnection = DBfactory.CreateConnection
        DBConnection.ConnectionString = trnConString
        Dim DBCommand As System.Data.Common.DbCommand = DBConnection.CreateCommand()
        Dim DBReader As DbDataReader
        Dim sql As StringBuilder = New StringBuilder
        Dim returnData As List(Of returnData) = New List(Of returnData)
        Dim returnValue As New returnData
        DBCommand.Connection = DBConnection
        DBCommand.CommandType = CommandType.Text

        sql.Append("select sum(discount) as discount ,count(*) as countA,discountType")
        sql.Append(" from (")
        sql.Append("SELECT [discount]")
        ' The same tag extraction used for item lines, applied here to the order's xmlNote.
        sql.Append(",substring( xmlNote,CHARINDEX('<DiscType>',xmlNote)+10, CHARINDEX('</DiscType>', xmlNote) - CHARINDEX('<DiscType>', xmlNote)-10) as discountType")
        sql.Append(" FROM [transactionPos].[dbo].[order]")

        If isInvoiceTime = True Then
            sql.Append(" where [invoiceOrderTime] BETWEEN ? AND ?")
        Else
            sql.Append(" where [checkInTime] BETWEEN ? AND ?")
        End If
        ' Only Void orders are excluded here, which is a broader status rule than the item-level
        ' query uses.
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
        ' Any nonzero discount is included, so negative discounts are added into the group sums.
        sql.Append(" and [discount] <>  0")
        sql.Append("  and xmlNote like '%<DiscType>%' ")

        If initSqlClause <> "" Then
            sql.Append(" and " & initSqlClause)
        End If
        sql.Append(") as x")
        sql.Append(" group by discountType order by discountType ASC")

        ' The parameters are added in marker order: the two times, Void, then the optional
        ' terminal, employee and store values.
        If isInvoiceTime = True Then
            Call cmdParameterAdd("@invoiceOrderTime", DbType.DateTime, initStartTime, DBCommand)
            Call cmdParameterAdd("@invoiceOrderTime1", DbType.DateTime, initStopTime, DBCommand)
        Else
            Call cmdParameterAdd("@checkInTime", DbType.DateTime, initStartTime, DBCommand)
            Call cmdParameterAdd("@checkInTime2", DbType.DateTime, initStopTime, DBCommand)
        End If
        Call cmdParameterAdd("@orderStatus", DbType.String, "Void", DBCommand)
        If initTerminalNo <> -1 Then
            Call cmdParameterAdd("@terminalNo", DbType.Int32, initTerminalNo, DBCommand)
        End If
        If initEmployeeID <> "" Then
            Call cmdParameterAdd("@initialOrderBy", DbType.String, initEmployeeID, DBCommand)
        End If
        If initStoreID <> "" Then
            Call cmdParameterAdd("@storeID", DbType.String, initStoreID, DBCommand)
        End If
        DBCommand.CommandText = sql.ToString
        Dim tmpState As ConnectionState = DBConnection.State
        Try
            If DBConnection.State = ConnectionState.Closed Then DBConnection.Open()
            Call qualifyParameterDBCommand(DBCommand)
            DBReader = DBCommand.ExecuteReader(CommandBehavior.Default)
            Do While (DBReader.Read())
                returnValue = New returnData
                returnValue.vTotal = posCommonApi.valDB(DBReader("discount"), 0)
                returnValue.vCount = CInt(posCommonApi.valDB(DBReader("countA"), 0))
                returnValue.vType = CInt(posCommonApi.Val(DBReader("discountType").ToString))
                returnData.Add(returnValue)
            Loop
            DBReader.Close()

        Catch ex As Exception
            returnData = New List(Of returnData)
            Call displayError(ex, defineVariable.errorType.sql, True, "", True)
        Finally
            If tmpState = ConnectionState.Closed Then DBConnection.Close()
        End Try
        Return returnData
    End Function
    ''' <summary>
    ''' Counts non-Void orders in the window whose discount is greater than zero, with the same
    ''' optional filters. The count is returned as a Double.
    ''' </summary>
    Public Function getTotalCountDiscount(ByVal initStartTime As DateTime, ByVal initStopTime As DateTime, Optional ByVal initTerminalNo As Integer = -1, Optional ByVal initEmployeeID As String = "", Optional ByVal isInvoiceTime As Boolean = False, Optional ByVal initStoreID As String = "", Optional ByVal initSqlClause As String = "") As Double
        Dim DBConnection As System.Data.Common.DbConnection = DBfactory.CreateConnection
        DBConnection.ConnectionString = trnConString
        Dim DBCommand As System.Data.Common.DbCommand = DBConnection.CreateCommand()
        Dim DBReader As DbDataReader
        Dim sql As StringBuilder = New StringBuilder
        Dim returnData As ArrayList = New ArrayList
        Dim returnValue As New returnData
        Dim totalCount As Double
        DBCommand.Connection = DBConnection
        DBCommand.CommandType = CommandType.Text
        sql.Append("SELECT count(*) as countA")
        sql.Append(" FROM [transactionPos].[dbo].[order]")

        If isInvoiceTime = True Then
            sql.Append(" where [invoiceOrderTime] BETWEEN ? AND ?")
        Else
            sql.Append(" where [checkInTime] BETWEEN ? AND ?")
        End If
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
        ' This test is strictly positive and does not require a DiscType tag. For that reason the
        ' count can be higher than the summed vCount from getGroupDiscountTypeOrderDiscount.
        sql.Append(" and discount > 0")
        If isInvoiceTime = True Then
            Call cmdParameterAdd("@invoiceOrderTime", DbType.DateTime, initStartTime, DBCommand)
            Call cmdParameterAdd("@invoiceOrderTime1", DbType.DateTime, initStopTime, DBCommand)
        Else
            Call cmdParameterAdd("@checkInTime", DbType.DateTime, initStartTime, DBCommand)
            Call cmdParameterAdd("@checkInTime2", DbType.DateTime, initStopTime, DBCommand)
        End If
        Call cmdParameterAdd("@orderStatus", DbType.String, "Void", DBCommand)
        If initTerminalNo <> -1 Then
            Call cmdParameterAdd("@terminalNo", DbType.Int32, initTerminalNo, DBCommand)
        End If
        If initEmployeeID <> "" Then
            Call cmdParameterAdd("@initialOrderBy", DbType.String, initEmployeeID, DBCommand)
        End If
        If initStoreID <> "" Then
            Call cmdParameterAdd("@storeID", DbType.String, initStoreID, DBCommand)
        End If
        ' The raw clause goes at the end of the text, so appending it after the parameters were
        ' added does not shift any ? binding.
        If initSqlClause <> "" Then
            sql.Append(" and " & initSqlClause)
        End If
        DBCommand.CommandText = sql.ToString
        Dim tmpState As ConnectionState = DBConnection.State
        Try
            If DBConnection.State = ConnectionState.Closed Then DBConnection.Open()
            Call qualifyParameterDBCommand(DBCommand)
            DBReader = DBCommand.ExecuteReader(CommandBehavior.Default)
            Do While (DBReader.Read())
                ' The single aggregate row sets the count; it stays 0 if no row is read.
                totalCount = posCommonApi.valDB(DBReader("countA"), 0)
            Loop
            DBReader.Close()

        Catch ex As Exception
            ' After the error is shown, the function returns 0, which looks the same as a window
            ' with no discounted orders.
            Call displayError(ex, defineVariable.errorType.sql, True, "", True)
        Finally
            If tmpState = ConnectionState.Closed Then DBConnection.Close()
        End Try
        Return totalCount
    End Function
    ''' <summary>
    ''' Same as getTotalCountDiscount, except that it counts orders with a positive vipDiscount.
    ''' </summary>
    Public Function getTotalCountVipDiscount(ByVal initStartTime As DateTime, ByVal initStopTime As DateTime, Optional ByVal initTerminalNo As Integer = -1, Optional ByVal initEmployeeID As String = "", Optional ByVal isInvoiceTime As Boolean = False, Optional ByVal initStoreID As String = "", Optional ByVal initSqlClause As String = "") As Double
        Dim DBConnection As System.Data.Common.DbConnection = DBfactory.CreateConnection
        DBConnection.ConnectionString = trnConString
        Dim DBCommand As System.Data.Common.DbCommand = DBConnection.CreateCommand()
        Dim DBReader As DbDataReader
        Dim sql As StringBuilder = New StringBuilder
        Dim returnData As ArrayList = New ArrayList
        Dim returnValue As New returnData
        Dim totalCount As Double
        DBCommand.Connection = DBConnection
        DBCommand.CommandType = CommandType.Text
        sql.Append("SELECT count(*) as countA")
        sql.Append(" FROM [transactionPos].[dbo].[order]")

        If isInvoiceTime = True Then
            sql.Append(" where [invoiceOrderTime] BETWEEN ? AND ?")
        Else
            sql.Append(" where [checkInTime] BETWEEN ? AND ?")
        End If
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
        ' Only a positive vipDiscount counts; the regular discount column is not checked.
        sql.Append(" and vipDiscount > 0")
        If isInvoiceTime = True Then
            Call cmdParameterAdd("@invoiceOrderTime", DbType.DateTime, initStartTime, DBCommand)
            Call cmdParameterAdd("@invoiceOrderTime1", DbType.DateTime, initStopTime, DBCommand)
        Else
            Call cmdParameterAdd("@checkInTime", DbType.DateTime, initStartTime, DBCommand)
            Call cmdParameterAdd("@checkInTime2", DbType.DateTime, initStopTime, DBCommand)
        End If
        Call cmdParameterAdd("@orderStatus", DbType.String, "Void", DBCommand)
        If initTerminalNo <> -1 Then
            Call cmdParameterAdd("@terminalNo", DbType.Int32, initTerminalNo, DBCommand)
        End If
        If initEmployeeID <> "" Then
            Call cmdParameterAdd("@initialOrderBy", DbType.String, initEmployeeID, DBCommand)
        End If
        If initStoreID <> "" Then
            Call cmdParameterAdd("@storeID", DbType.String, initStoreID, DBCommand)
        End If
        If initSqlClause <> "" Then
            sql.Append(" and " & initSqlClause)
        End If
        DBCommand.CommandText = sql.ToString
        Dim tmpState As ConnectionState = DBConnection.State
        Try
            If DBConnection.State = ConnectionState.Closed Then DBConnection.Open()
            Call qualifyParameterDBCommand(DBCommand)
            DBReader = DBCommand.ExecuteReader(CommandBehavior.Default)
            Do While (DBReader.Read())
                totalCount = posCommonApi.valDB(DBReader("countA"), 0)
            Loop
            DBReader.Close()

        Catch ex As Exception
            ' A failure returns 0 after displayError reports it.
            Call displayError(ex, defineVariable.errorType.sql, True, "", True)
        Finally
            If tmpState = ConnectionState.Closed Then DBConnection.Close()
        End Try
        Return totalCount
    End Function
#End Region
End Class

' Reads and updates the kitchen display status of orders for a kitchen screen, working on order
' tables in two databases. The connection built from trnConString targets transactionPos, and the
' one built from logConString targets logPos, which holds back kitchen copies of orders and dishes
' plus an order log. Each method creates its own connection from DBfactory and records the
' connection state before opening it. It adds its values as parameters in the same order as the ?
' markers in its SQL and runs qualifyParameterDBCommand just before executing. In Finally it
' closes the connection only if it was closed when recorded. The two-statement updates on logPos
' run inside one transaction, and the remaining methods carry a back kitchen bump over to
' transactionPos, check, read or rewrite one order log row, and build a sales summary of sub
' dishes grouped per dish.
Imports System.Drawing.Printing
Imports System.Text
Imports System.Data
Imports System.Data.Common
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq

Partial Public Class dbService

    ''' <summary>
    ''' Returns the orderIDs of up to eight orders for one screen page, stepping from the order
    ''' whose invoice number is initInvoiceNo. initIsBump selects bumped orders
    ''' (kitchenDisplayStatus &gt;= 1) instead of unbumped ones (&lt;= 0), and initIsPageDown
    ''' selects the page after that invoice rather than the page before it. Only orders with
    ''' checkInTime in the range and printNumkitchen above zero are listed, and each page comes back
    ''' in ascending invoice order. A null orderID is added as an empty entry.
    ''' </summary>
    Public Function getKitchenOrderID(initStartTime As DateTime, initStopTime As DateTime, initInvoiceNo As Double, initIsBump As Boolean, initIsPageDown As Boolean) As List(Of String)
        Dim conn As DbConnection = DBfactory.CreateConnection
        conn.ConnectionString = trnConString
        Dim cmd As DbCommand = conn.CreateCommand
        Dim dr As DbDataReader
        Dim returnOrderID As New List(Of String)
        Dim newOrderID As String = ""
        Dim strSQL As New StringBuilder

        cmd.Connection = conn
        cmd.CommandType = Data.CommandType.Text
        If Not initIsBump Then
            If initIsPageDown Then
                ' Page down takes the eight lowest invoice numbers strictly greater than
                ' initInvoiceNo. For example, with invoices 1 to 20 and initInvoiceNo 10, this
                ' returns 11 to 18.
                strSQL.Append("SELECT Top 8 [orderID] FROM [transactionPos].[dbo].[order] where checkInTime between ? and ? and printNumkitchen > ? and invoiceNo > ? and kitchenDisplayStatus <= ? order by invoiceNo ASC")
            Else
                strSQL.Append("SELECT [orderID] FROM ")
                ' Page up sorts descending in the inner query to take the eight invoices just
                ' below initInvoiceNo, then the outer query re-sorts them ascending. With invoices
                ' 1 to 20 and initInvoiceNo 10, the inner query picks 9 down to 2 and the page
                ' shows 2 to 9. Fewer than eight earlier invoices simply give a shorter page.
                strSQL.Append(" (SELECT Top 8 * FROM [transactionPos].[dbo].[order] where checkInTime between ? and ? and printNumkitchen > ? and invoiceNo < ? and kitchenDisplayStatus <= ? order by invoiceNo DESC) as q1")
                strSQL.Append(" order by invoiceNo ASC")
            End If

            ' These five values fill the ? markers in text order: range start, range end, the
            ' printNumkitchen floor 0, the invoice bound, and the status ceiling 0. The Double
            ' initInvoiceNo is sent as an Int32.
            cmdParameterAdd("@checkInTime", DbType.DateTime, initStartTime, cmd)
            cmdParameterAdd("@checkInTime1", DbType.DateTime, initStopTime, cmd)
            cmdParameterAdd("@printNumkitchen", DbType.Int32, 0, cmd)
            cmdParameterAdd("@invoiceNo", DbType.Int32, initInvoiceNo, cmd)
            cmdParameterAdd("@kitchenDisplayStatus", DbType.Int32, 0, cmd)
        Else

            If initIsPageDown Then
                strSQL.Append("SELECT Top 8 [orderID] FROM [transactionPos].[dbo].[order] where checkInTime between ? and ? and printNumkitchen > ? and invoiceNo > ? and kitchenDisplayStatus >= ? order by invoiceNo ASC")
            Else
                strSQL.Append("SELECT [orderID] FROM ")
                strSQL.Append(" (SELECT Top 8 * FROM [transactionPos].[dbo].[order] where checkInTime between ? and ? and printNumkitchen > ? and invoiceNo < ? and kitchenDisplayStatus >= ? order by invoiceNo DESC) as q1")
                strSQL.Append(" order by invoiceNo ASC")
            End If
            cmdParameterAdd("@checkInTime2", DbType.DateTime, initStartTime, cmd)
            cmdParameterAdd("@checkInTime3", DbType.DateTime, initStopTime, cmd)
            cmdParameterAdd("@printNumkitchen4", DbType.Int32, 0, cmd)
            cmdParameterAdd("@invoiceNo5", DbType.Int32, initInvoiceNo, cmd)
            ' The value 1 turns the last condition into kitchenDisplayStatus >= 1, so this branch
            ' lists only orders already bumped.
            cmdParameterAdd("@kitchenDisplayStatus6", DbType.Int32, 1, cmd)
        End If
        cmd.CommandText = strSQL.ToString
        ' The state is recorded before Open, so Finally closes only a connection that this method
        ' opened.
        Dim iniCmdState As ConnectionState = conn.State

        Try
            If conn.State = ConnectionState.Closed Then conn.Open()
            qualifyParameterDBCommand(cmd)
            dr = cmd.ExecuteReader(CommandBehavior.Default)
            Do While dr.Read
                If Convert.IsDBNull(dr(("orderID"))) Then
                    newOrderID = ""
                Else
                    newOrderID = CStr(dr(("orderID")))
                End If
                returnOrderID.Add(newOrderID)
            Loop
            dr.Close()
        Catch ex As Exception
            ' Any orderIDs read before the failure are dropped, so an error yields an empty list
            ' rather than a partial page.
            returnOrderID = New List(Of String)

            Call displayError(ex, defineVariable.errorType.sql, True, "", True)
        Finally
            If iniCmdState = ConnectionState.Closed Then conn.Close()
        End Try


        Return returnOrderID
    End Function


    ''' <summary>
    '''  Method: This method will update Kitchen Status to 1 for Orders that have not been updated for initAutoNMinutes minutes. i.e New Orders will be transferred to the back of the queue if not moving after initAutoNMinutes minutes.
    '''  Tables Updated: [orderDish], [order] in the log database
    '''  Returns: True when both updates are committed
    ''' </summary>
    ''' <param name="initStartTime">start of the lastUpdateTime range</param>
    ''' <param name="initStoptime">end of the lastUpdateTime range</param>
    ''' <param name="initAutoNMinutes">minutes without update before the order is moved</param>
    ''' <returns></returns>
    Public Function updateAutoBumpOrderBackKitchenScreenStatus(initStartTime As DateTime, initStoptime As DateTime, initAutoNMinutes As Double) As Boolean

        Dim conn As DbConnection = DBfactory.CreateConnection
        conn.ConnectionString = logConString
        Dim cmd As DbCommand = conn.CreateCommand
        Dim trans As DbTransaction
        Dim strSQL As New StringBuilder
        '' NOTE: Autobump may not update to the status, as it has been bump but perhaps the bump button was disabled
        Dim iniCmdState As ConnectionState = conn.State

        cmd.Connection = conn
        cmd.CommandType = Data.CommandType.Text
        ' Open and BeginTransaction run outside the Try, so a failure at this point reaches the
        ' caller as an exception instead of returning False.
        If conn.State = ConnectionState.Closed Then conn.Open()
        trans = conn.BeginTransaction
        cmd.Transaction = trans


        Try
            cmd.Parameters.Clear()
            strSQL = New StringBuilder
            ' The orderDish update must run before the order update. Its subquery selects orders
            ' still at kitchenDisplayStatus 0, and once the second statement sets those orders to
            ' 1, the subquery would match nothing and their dishes would stay at 0.
            strSQL.Append("UPDATE [logPos].[dbo].[orderDish] SET  [kitchenDisplayStatus] = 1")
            ' dateDiff(n, lastUpdateTime, now) counts the minute boundaries crossed since the last
            ' update. With lastUpdateTime 12:00, now 12:07 and initAutoNMinutes 5, the result 7 is
            ' at least 5 and the order qualifies; at 12:04 the result 4 would not.
            strSQL.Append(" WHERE [orderID] in ( select orderID from [order] where kitchenDisplayStatus = 0 and lastUpdateTime between ? and ? and dateDiff(n,lastUpdateTime,?) >= ?)")

            cmdParameterAdd("@lastUpdateTime", DbType.DateTime, initStartTime, cmd)
            cmdParameterAdd("@lastUpdateTime1", DbType.DateTime, initStoptime, cmd)
            ' Date.Now is read separately for each statement, so the two updates compare against
            ' times a moment apart.
            cmdParameterAdd("@lastUpdateTime2", DbType.DateTime, Date.Now, cmd)
            cmdParameterAdd("@autoNMinutes", DbType.Double, initAutoNMinutes, cmd)
            cmd.CommandText = strSQL.ToString

            qualifyParameterDBCommand(cmd)
            cmd.ExecuteNonQuery()
            ' The command object is reused, so the first statement's parameters are cleared before
            ' the second set is added.
            cmd.Parameters.Clear()
            strSQL = New StringBuilder
            strSQL.Append("UPDATE [logPos].[dbo].[order] SET [kitchenDisplayStatus] = 1 WHERE kitchenDisplayStatus = 0 and lastUpdateTime between ? and ? and dateDiff(n,lastUpdateTime,?) >= ?")
            cmdParameterAdd("@lastUpdateTime3", DbType.DateTime, initStartTime, cmd)
            cmdParameterAdd("@lastUpdateTime4", DbType.DateTime, initStoptime, cmd)
            cmdParameterAdd("@lastUpdateTime5", DbType.DateTime, Date.Now, cmd)
            cmdParameterAdd("@autoNMinutes6", DbType.Double, initAutoNMinutes, cmd)
            cmd.CommandText = strSQL.ToString

            qualifyParameterDBCommand(cmd)
            cmd.ExecuteNonQuery()

            ' Both updates commit together. On any error, Rollback also undoes the dish update and
            ' the method returns False.
            trans.Commit()
            updateAutoBumpOrderBackKitchenScreenStatus = True
        Catch ex As Exception
            updateAutoBumpOrderBackKitchenScreenStatus = False
            trans.Rollback()
            Call displayError(ex, defineVariable.errorType.sql, True, "", True)
        Finally
            If iniCmdState = ConnectionState.Closed Then conn.Close()
        End Try
        Return updateAutoBumpOrderBackKitchenScreenStatus
    End Function
    ''' <summary>
    ''' Sets unbumped orders in transactionPos to status 1 once at least initAutoNMinutes minute
    ''' boundaries have passed since checkInTime, limited to orders checked in within the range.
    ''' Unlike the logPos version, it measures from checkInTime rather than lastUpdateTime, touches
    ''' only the order table and uses no transaction.
    ''' </summary>
    Public Function updateAutoBumpOrderKitchenScreenStatus(initStartTime As DateTime, initStoptime As DateTime, initAutoNMinutes As Double) As Boolean

        Dim conn As DbConnection = DBfactory.CreateConnection
        conn.ConnectionString = trnConString
        Dim cmd As DbCommand = conn.CreateCommand
        '' NOTE: Autobump may not update to the status, as it has been bump but perhaps the bump button was disabled

        cmd.Connection = conn
        cmd.CommandType = Data.CommandType.Text
        cmd.CommandText = "UPDATE [transactionPos].[dbo].[order] SET [kitchenDisplayStatus] = 1 WHERE kitchenDisplayStatus = 0 and checkInTime between ? and ? and dateDiff(n,checkInTime,?) >= ?"
        cmdParameterAdd("@checkInTime", DbType.DateTime, initStartTime, cmd)
        cmdParameterAdd("@checkInTime1", DbType.DateTime, initStoptime, cmd)
        cmdParameterAdd("@checkInTime2", DbType.DateTime, Date.Now, cmd)
        cmdParameterAdd("@autoNMinutes", DbType.Double, initAutoNMinutes, cmd)
        Dim iniCmdState As ConnectionState = conn.State

        Try
            If conn.State = ConnectionState.Closed Then conn.Open()
            qualifyParameterDBCommand(cmd)
            cmd.ExecuteNonQuery()
            ' This is set only after the update runs. If the update throws, the empty Catch leaves
            ' the result at its default False and nothing is reported.
            updateAutoBumpOrderKitchenScreenStatus = True
        Catch ex As Exception

        Finally
            If iniCmdState = ConnectionState.Closed Then conn.Close()
        End Try
        Return updateAutoBumpOrderKitchenScreenStatus
    End Function
    ''' <summary>
    ''' Sets one order's kitchenDisplayStatus in transactionPos unless the status is already 1. It
    ''' returns True whenever the statement runs, even when no row matched because the order is
    ''' missing or already at 1.
    ''' </summary>
    Public Function updateOrderKitchenScreenStatus(initOrderID As String, initKitchenStatus As Integer) As Boolean
        Dim conn As DbConnection = DBfactory.CreateConnection
        conn.ConnectionString = trnConString
        Dim cmd As DbCommand = conn.CreateCommand
        '' When the order is bump, the kitchen status here is 1. Once kitchen status is one, don't allow out save to alter the status
        cmd.Connection = conn
        cmd.CommandType = Data.CommandType.Text
        cmd.CommandText = "UPDATE [transactionPos].[dbo].[order] SET [kitchenDisplayStatus] = ? WHERE orderID = ? and [kitchenDisplayStatus] <> 1"
        cmdParameterAdd("@kitchenDisplayStatus", DbType.Int32, initKitchenStatus, cmd)
        cmdParameterAdd("@orderID", DbType.String, initOrderID, cmd)
        Dim iniCmdState As ConnectionState = conn.State

        Try
            If conn.State = ConnectionState.Closed Then conn.Open()
            qualifyParameterDBCommand(cmd)
            cmd.ExecuteNonQuery()
            updateOrderKitchenScreenStatus = True
        Catch ex As Exception
            updateOrderKitchenScreenStatus = False
            Call displayError(ex, defineVariable.errorType.sql, True, "", True)
        Finally
            If iniCmdState = ConnectionState.Closed Then conn.Close()
        End Try

        Return updateOrderKitchenScreenStatus
    End Function
    ''' <summary>
    ''' Sets kitchenDisplayStatus for a back kitchen order in logPos, first on its orderDish rows
    ''' and then on its order row, within one transaction. A non-empty initPrinterName adds a
    ''' printerName filter to both statements. True means both statements committed, not that any
    ''' row changed.
    ''' </summary>
    Public Function updateOrderKitchenScreenStatusForBackKitchenDisplay(initOrderID As String, initKitchenStatus As Integer, initPrinterName As String) As Boolean
        Dim conn As DbConnection = DBfactory.CreateConnection
        conn.ConnectionString = logConString
        Dim cmd As DbCommand = conn.CreateCommand
        Dim trans As DbTransaction
        Dim strSQL As New StringBuilder
        Dim iniCmdState As ConnectionState = conn.State

        cmd.Connection = conn
        ' As in the auto bump method, Open and BeginTransaction sit outside the Try, so their
        ' errors propagate to the caller.
        If conn.State = ConnectionState.Closed Then conn.Open()
        trans = conn.BeginTransaction
        cmd.Transaction = trans


        Try
            cmd.Parameters.Clear()
            strSQL.Append("UPDATE [orderDish] SET [kitchenDisplayStatus] = ? WHERE orderID = ? ")
            cmdParameterAdd("@kitchenDisplayStatus", DbType.Int32, initKitchenStatus, cmd)
            cmdParameterAdd("@orderID", DbType.String, initOrderID, cmd)

            ' The marker and its parameter are appended together, so the printer ? stays last,
            ' after the orderID ?.
            If initPrinterName <> "" Then
                strSQL.Append(" and [printerName] = ?")
                cmdParameterAdd("@printerName", DbType.String, initPrinterName, cmd)
            End If
            cmd.CommandText = strSQL.ToString
            qualifyParameterDBCommand(cmd)
            cmd.ExecuteNonQuery()
            strSQL = New StringBuilder
            cmd.Parameters.Clear()
            cmd.CommandType = Data.CommandType.Text
            strSQL.Append("UPDATE [order] SET [kitchenDisplayStatus] =? WHERE orderID = ? ")
            cmdParameterAdd("@kitchenDisplayStatus1", DbType.Int32, initKitchenStatus, cmd)
            cmdParameterAdd("@orderID2", DbType.String, initOrderID, cmd)
            ' The order row is filtered by its own printerName column. When a printer name is
            ' given and the order row's printerName differs, that printer's dishes are updated but
            ' the order row is left unchanged.
            If initPrinterName <> "" Then
                strSQL.Append(" and printerName = ?")
                cmdParameterAdd("@printerName3", DbType.String, initPrinterName, cmd)
            End If

            cmd.CommandText = strSQL.ToString
            qualifyParameterDBCommand(cmd)
            cmd.ExecuteNonQuery()

            trans.Commit()
            updateOrderKitchenScreenStatusForBackKitchenDisplay = True
        Catch ex As Exception
            updateOrderKitchenScreenStatusForBackKitchenDisplay = False
            trans.Rollback()
            Call displayError(ex, defineVariable.errorType.sql, True, "", True)
        Finally
            If iniCmdState = ConnectionState.Closed Then conn.Close()
        End Try

        Return updateOrderKitchenScreenStatusForBackKitchenDisplay
    End Function
    ''' <summary>
    ''' Sets the status of one back kitchen dish row in logPos, chosen by its ID together with
    ''' printerName. The printer filter is applied on every call. The method returns False when no
    ''' row matched or on error, so a caller can tell whether that dish exists for that printer.
    ''' </summary>
    Public Function updateOrderDishKitchenScreenStatusForBackKitchenDisplay(initID As String, initKitchenStatus As Integer, initPrinterName As String) As Boolean
        Dim conn As DbConnection = DBfactory.CreateConnection
        conn.ConnectionString = logConString
        Dim cmd As DbCommand = conn.CreateCommand
        cmd.Connection = conn
        cmd.CommandType = Data.CommandType.Text
        cmd.CommandText = "UPDATE [orderDish] SET [kitchenDisplayStatus] = ? WHERE ID = ? and [printerName] = ?"
        cmdParameterAdd("@kitchenDisplayStatus", DbType.Int32, initKitchenStatus, cmd)
        ' The parameter labelled @orderID carries the dish ID and fills the ID marker.
        cmdParameterAdd("@orderID", DbType.String, initID, cmd)
        cmdParameterAdd("@printerName", DbType.String, initPrinterName, cmd)
        Dim iniCmdState As ConnectionState = conn.State

        Try
            If conn.State = ConnectionState.Closed Then conn.Open()

            qualifyParameterDBCommand(cmd)
            If cmd.ExecuteNonQuery = 0 Then
                '' there is no orderDish updated
                updateOrderDishKitchenScreenStatusForBackKitchenDisplay = False
            Else
                updateOrderDishKitchenScreenStatusForBackKitchenDisplay = True
            End If


        Catch ex As Exception
            updateOrderDishKitchenScreenStatusForBackKitchenDisplay = False
            Call displayError(ex, defineVariable.errorType.sql, True, "", True)
        Finally
            If iniCmdState = ConnectionState.Closed Then conn.Close()
        End Try

        Return updateOrderDishKitchenScreenStatusForBackKitchenDisplay
    End Function
    ''' <summary>
    ''' when a item is removed from the back kitchen order list due to bum, the item in the original kitchen back end also need to be updated.
    ''' </summary>
    ''' <param name="initOrderID"></param>
    ''' <param name="initKitchenStatus"></param>
    ''' <param name="initPrinterName"></param>
    ''' <returns></returns>
    Public Function updateOriginalOrderDishKitchenStatusByFromBackKitchenOrder(initOrderID As String, initKitchenStatus As Integer, initPrinterName As String) As Boolean
        ' Marks dishes in transactionPos as bumped when their back kitchen copies in logPos are
        ' bumped. The subquery collects originalOrderDishID from logPos orderDish rows of the
        ' given order and printer whose status is already 1, and the outer UPDATE sets the
        ' matching transactionPos orderDish rows to 1. It therefore has an effect only after the
        ' back kitchen dishes have been set to 1; run earlier, the subquery finds nothing and no
        ' row changes.
        Dim strSQL As New StringBuilder
        Dim conn As DbConnection = DBfactory.CreateConnection
        conn.ConnectionString = trnConString
        Dim cmd As DbCommand = conn.CreateCommand
        Dim updateResult As Boolean = False
        Dim iniCmdState As ConnectionState
        cmd.Connection = conn
        cmd.CommandType = Data.CommandType.Text

        strSQL.AppendLine(" UPDATE [transactionPos].[dbo].[orderDish]")
        strSQL.AppendLine("    SET [kitchenDisplayStatus] = ?")
        ' COLLATE DATABASE_DEFAULT gives both sides of each string comparison the current
        ' database's collation. This lets keys from logPos and transactionPos be compared even
        ' when the two databases use different collations.
        strSQL.AppendLine("  WHERE orderDishID COLLATE DATABASE_DEFAULT in")
        strSQL.AppendLine("  (")
        strSQL.AppendLine("  ")
        strSQL.AppendLine("  SELECT  ordDish.[originalOrderDishID]")
        strSQL.AppendLine("   FROM [logPos].[dbo].[orderDish] as ordDish")
        ' The inner join keeps only dishes whose order row exists in logPos; no column of ord is
        ' used in the filter.
        strSQL.AppendLine("   inner join  [logPos].[dbo].[order] as ord on ord.OrderID COLLATE DATABASE_DEFAULT = ordDish.orderID COLLATE DATABASE_DEFAULT ")
        strSQL.AppendLine(" WHERE  [ordDish].[kitchenDisplayStatus] = ? and [ordDish].[orderID] =  ? and [ordDish].printerName = ?")
        strSQL.AppendLine("  ")
        strSQL.AppendLine("  )")
        cmd.CommandText = strSQL.ToString
        ' The four values fill the four markers in text order: the SET value, then the dish
        ' status, orderID and printerName of the subquery. Both status values are the constant 1.
        cmdParameterAdd("@kitchenDisplayStatus", DbType.Int32, 1, cmd)
        cmdParameterAdd("@kitchenDisplayStatus1", DbType.Int32, 1, cmd)
        cmdParameterAdd("@orderID", DbType.String, initOrderID, cmd)
        cmdParameterAdd("@printerName", DbType.String, initPrinterName, cmd)
        iniCmdState = conn.State

        Try
            If conn.State = ConnectionState.Closed Then conn.Open()
            qualifyParameterDBCommand(cmd)
            cmd.ExecuteNonQuery()
            updateResult = True
        Catch ex As Exception
            updateResult = False
            Call displayError(ex, defineVariable.errorType.sql, True, "", True)
        Finally
            If iniCmdState = ConnectionState.Closed Then conn.Close()
        End Try

        Return updateResult
    End Function
    ''' <summary>
    '''  Method: This function is used for checking whether an order log entry with the given ID exists or not
    '''  Parameters: initID
    '''  Tables Read: [orderLog]
    '''  Returns: Boolean
    '''  Memo: no error propagated back
    ''' </summary>
    ''' <param name="initID"></param>
    ''' <returns></returns>
    Public Function isOrderLogExist(initID As String) As Boolean
        ' The result starts at False, so no matching row, or any error (caught without being
        ' reported), returns False. Any row read sets it to True.
        isOrderLogExist = False
        Dim conn As DbConnection = DBfactory.CreateConnection
        conn.ConnectionString = logConString
        Dim cmd As DbCommand = conn.CreateCommand
        Dim dr As DbDataReader
        Dim strSQL As New StringBuilder
        Dim returnArray As New ArrayList

        cmd.Connection = conn
        cmd.CommandType = Data.CommandType.Text
        strSQL.Append("SELECT * FROM [logPos].[dbo].[orderLog] where ID = ?")
        cmd.CommandText = strSQL.ToString
        cmdParameterAdd("@ID", DbType.String, initID, cmd)
        Dim iniCmdState As ConnectionState = conn.State

        Try
            If conn.State = ConnectionState.Closed Then conn.Open()
            qualifyParameterDBCommand(cmd)
            dr = cmd.ExecuteReader(CommandBehavior.Default)
            Do While dr.Read
                isOrderLogExist = True
            Loop
            dr.Close()
        Catch ex As Exception
        Finally
            If iniCmdState = ConnectionState.Closed Then conn.Close()
        End Try

        Return isOrderLogExist
    End Function

    ''' <summary>
    '''  Method: This method updates an order log entry with the values of initOrderLog
    '''  Parameters: posLog
    '''  Tables Updated: [orderLog]
    '''  Returns: True when exactly one row is updated
    '''  Memo: no error propagated back
    ''' </summary>
    ''' <param name="initOrderLog"></param>
    ''' <returns></returns>
    Public Function updateOrderLogDB(initOrderLog As posLog) As Boolean

        Dim conn As DbConnection = DBfactory.CreateConnection
        conn.ConnectionString = logConString
        Dim cmd As DbCommand = conn.CreateCommand
        Dim strSQL As New StringBuilder

        cmd.Connection = conn
        cmd.CommandType = Data.CommandType.Text
        strSQL.AppendLine(" UPDATE [logPos].[dbo].[orderLog]")
        strSQL.AppendLine(" SET [orderID] = ?")
        strSQL.AppendLine(" ,[employeeID] = ?")
        strSQL.AppendLine(" ,[type] = ?")
        strSQL.AppendLine(" ,[action] = ?")
        strSQL.AppendLine(" ,[remark] = ?")
        strSQL.AppendLine(" ,[actionTime] = ?")
        strSQL.AppendLine(" WHERE [ID] = ?")
        cmd.CommandText = strSQL.ToString
        ' The six SET values come first and vID comes last, matching the order of the ? markers.
        ' ID appears only in WHERE, so it is never changed.
        With initOrderLog
            cmdParameterAdd("@orderID", DbType.String, .vOrderID, cmd)
            cmdParameterAdd("@employeeID", DbType.String, .vEmployeeID, cmd)
            cmdParameterAdd("@type", DbType.String, .vType, cmd)
            cmdParameterAdd("@action", DbType.String, .vAction, cmd)
            cmdParameterAdd("@remark", DbType.String, .vRemark, cmd)
            cmdParameterAdd("@actionTime", DbType.DateTime, .vActionTime, cmd)
            cmdParameterAdd("@ID", DbType.String, .vID, cmd)
        End With
        Dim iniCmdState As ConnectionState = conn.State

        Try
            If conn.State = ConnectionState.Closed Then conn.Open()
            qualifyParameterDBCommand(cmd)
            ' Only exactly one updated row counts as success. Zero rows means no log entry has
            ' that ID, and more than one means the ID matched several rows; both return False, as
            ' does any error, which is not reported.
            If cmd.ExecuteNonQuery = 1 Then
                updateOrderLogDB = True
            Else
                updateOrderLogDB = False
            End If

        Catch ex As Exception
            updateOrderLogDB = False
        Finally
            If iniCmdState = ConnectionState.Closed Then conn.Close()
        End Try

        Return updateOrderLogDB
    End Function
    ''' <summary>
    ''' Reads the order log row with the given ID into a posLog. If several rows match, the last one
    ''' read wins; if none match, a new posLog with its default values is returned. Only ID,
    ''' employeeID, actionTime, remark and action are copied, so vOrderID and vType are not set
    ''' here.
    ''' </summary>
    Public Function getLogForAOrder(initID As String) As posLog
        Dim conn As DbConnection = DBfactory.CreateConnection
        conn.ConnectionString = logConString
        Dim cmd As DbCommand = conn.CreateCommand
        Dim dr As DbDataReader
        Dim strSQL As New StringBuilder
        Dim orderLog As New posLog
        Dim returnArray As New List(Of posLog)

        cmd.Connection = conn
        cmd.CommandType = Data.CommandType.Text
        strSQL.Append("SELECT * FROM [logPos].[dbo].[orderLog] where ID = ?")
        cmd.CommandText = strSQL.ToString
        cmdParameterAdd("@intID", DbType.String, initID, cmd)
        Dim iniCmdState As ConnectionState = conn.State

        Try
            If conn.State = ConnectionState.Closed Then conn.Open()
            qualifyParameterDBCommand(cmd)
            dr = cmd.ExecuteReader(CommandBehavior.Default)
            Do While dr.Read
                orderLog = New posLog
                orderLog.vID = dr(("ID")).ToString
                orderLog.vEmployeeID = dr(("employeeID")).ToString
                ' actionTime is converted through its string form with CDate, so a null value
                ' throws. The empty Catch swallows the error and the method returns orderLog as
                ' filled up to that point.
                orderLog.vActionTime = CDate(dr(("actionTime")).ToString)
                orderLog.vRemark = dr(("remark")).ToString
                orderLog.vAction = dr(("action")).ToString
            Loop
            dr.Close()


        Catch ex As Exception

        Finally
            If iniCmdState = ConnectionState.Closed Then conn.Close()
        End Try

        Return orderLog
    End Function


    ''' <summary>
    ''' returning analysis data based on dish and its cost
    ''' </summary>
    ''' <param name="initStartTime"></param>
    ''' <param name="initStopTime"></param>
    ''' <param name="initSubDishType"></param>
    ''' <returns></returns>
    Public Function getDishSaleAndSubDish(initStartTime As DateTime, initStopTime As DateTime, initSubDishType As defineVariable.subDishType, Optional initStoreID As String = "") As List(Of returnData)
        ' Sums sub dish quantity and price per pair of main dish and sub dish over orders checked
        ' in within the range, then joins the restaurantPos menu tables to supply names. Deleted
        ' dishes and sub dishes are left out. Only orders in Append, Sent, Check or Paid status
        ' count, plus Void orders whose splitStatus is moneySplit or multiPay. Each returnData
        ' carries the main dish name1 in vID, the sub dish names in vDishName1 and vDishName2, and
        ' the summed quantity and price; an error returns an empty list after displayError.
        Dim conn As DbConnection = DBfactory.CreateConnection
        conn.ConnectionString = trnConString
        Dim cmd As DbCommand = conn.CreateCommand
        Dim dr As DbDataReader
        Dim strSQL As New StringBuilder
        Dim returnArray As New List(Of returnData)
        Dim isHaveData As Integer = 0
        Dim newData As New returnData
        cmd.Connection = conn
        cmd.CommandType = Data.CommandType.Text
        ' This aggregate spans three tables and two databases, so it is given 120 seconds instead
        ' of the provider default.
        cmd.CommandTimeout = 120
        strSQL.Append("select menuDish.Name1 as Name1, menuDish.Name2 as Name2 ,menuSubdish.name1 as subName1,menuSubdish.name2 as subName2,quanity as qty,price from")
        ' price is summed as stored on each sub dish row and is not multiplied by quantity here.
        strSQL.Append(" (SELECT oDish.itemID as menuDishID, oSubDish.itemID as menuSubDishID,sum(oSubDish.quantity) as quanity,sum(oSubDish.price) as price ")
        strSQL.Append(" FROM [transactionPos].[dbo].[orderSubDish]as oSubDish")
        strSQL.Append(" inner join [transactionPos].[dbo].[orderDish] as oDish")
        strSQL.Append(" on  oSubDish.orderDishID=oDish.orderDishID")
        strSQL.Append(" inner join [transactionPos].[dbo].[order] as ord")
        strSQL.Append(" on oDish.OrderID = ord.OrderID")
        strSQL.Append(" where checkInTime BETWEEN ? AND ? and oDish.status <> ? and oSubDish.status <> ?")
        ' Each optional filter adds its ? marker here and its parameter at the matching point
        ' below, type before store, so markers and values stay aligned. Without either filter
        ' there are 12 markers; with both there are 14.
        If initSubDishType <> defineVariable.subDishType.all Then strSQL.Append(" and oSubDish.Type = ? ")
        If initStoreID <> "" Then
            strSQL.Append(" and ord.StoreID = ? ")
        End If
        strSQL.Append("  and ( orderStatus = ? or orderStatus = ? or orderStatus = ? or orderStatus = ? or (orderStatus = ? and splitStatus = ?) or (orderStatus = ? and splitStatus = ?) ) ")
        strSQL.Append(" group by oSubDish.itemID,oDish.itemID) as tranOrder")
        strSQL.Append(" inner join [restaurantPos].[dbo].[menuDish]")
        strSQL.Append(" on tranOrder.menuDishID = menuDish.DishID ")
        strSQL.Append(" inner join [restaurantPos].[dbo].[menuSubDish]")
        strSQL.Append(" on tranOrder.menuSubDishID = menuSubdish.subDishID")
        strSQL.Append(" order by name1 ASC")
        cmd.CommandText = strSQL.ToString
        cmdParameterAdd("@checkInTime", DbType.DateTime, initStartTime, cmd)
        cmdParameterAdd("@checkInTime1", DbType.DateTime, initStopTime, cmd)
        ' Labels such as @oDish.status are only parameter names; these two values fill the two
        ' status <> ? markers in turn.
        cmdParameterAdd("@oDish.status", DbType.String, "Deleted", cmd)
        cmdParameterAdd("@oSubDish.status", DbType.String, "Deleted", cmd)
        If initSubDishType <> defineVariable.subDishType.all Then cmdParameterAdd("@type", DbType.Int32, initSubDishType, cmd)
        If initStoreID <> "" Then
            cmdParameterAdd("@storeID", DbType.String, initStoreID, cmd)
        End If
        cmdParameterAdd("@orderStatus", DbType.String, "Append", cmd)
        cmdParameterAdd("@orderStatus2", DbType.String, "Sent", cmd)
        cmdParameterAdd("@orderStatus3", DbType.String, "Check", cmd)
        cmdParameterAdd("@orderStatus4", DbType.String, "Paid", cmd)
        ' Each Void value is paired with the splitStatus value that follows it. A void order
        ' therefore counts only when its split status is moneySplit (first pair) or multiPay
        ' (second pair).
        cmdParameterAdd("@orderStatus5", DbType.String, "Void", cmd)
        cmdParameterAdd("@splitStatus", DbType.Int32, defineVariable.splitStatus.moneySplit, cmd)
        cmdParameterAdd("@orderStatus6", DbType.String, "Void", cmd)
        cmdParameterAdd("@splitStatus7", DbType.Int32, defineVariable.splitStatus.multiPay, cmd)
        Dim iniCmdState As ConnectionState = conn.State

        Try
            If conn.State = ConnectionState.Closed Then conn.Open()
            qualifyParameterDBCommand(cmd)
            dr = cmd.ExecuteReader(CommandBehavior.Default)
            Do While dr.Read
                newData = New returnData
                With newData
                    .vID = CStr(dr("name1"))
                    .vDishName1 = dr(("subName1")).ToString
                    .vDishName2 = dr(("subName2")).ToString
                    ' A row is kept only when qty is not null. isHaveData records this and is
                    ' reset after every row, so a row with a null qty is skipped even if its price
                    ' is set.
                    If Convert.IsDBNull(dr(("qty"))) Then
                        .vQuantity = 0
                    Else
                        .vQuantity = CDbl(dr(("qty")))
                        isHaveData = 1
                    End If

                    If Convert.IsDBNull(dr(("price"))) Then
                        .vPrice = 0
                    Else
                        .vPrice = CDbl(dr(("price")))
                    End If


                End With

                If isHaveData = 1 Then returnArray.Add(newData)

                isHaveData = 0
            Loop
            dr.Close()
        Catch ex As Exception

            ' Rows read before the failure are discarded, so an error returns an empty list rather
            ' than a partial summary.
            returnArray = New List(Of returnData)

            Call displayError(ex, defineVariable.errorType.sql, True, "", True)
        Finally
            If iniCmdState = ConnectionState.Closed Then conn.Close()
        End Try

        Return returnArray
    End Function


End Class

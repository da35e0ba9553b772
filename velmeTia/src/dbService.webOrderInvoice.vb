' Data-access helpers for three areas: gift-card transaction lookup and voiding, numbering and
' storage of web and self-order invoices in the tempWebOrder table, and totals and lists of
' tax-exempt orders. Each method opens its own connection from DBfactory using one of several
' connection strings, binds positional "?" parameters through cmdParameterAdd, passes the command
' through qualifyParameterDBCommand just before executing it, and reports failures through
' displayError instead of rethrowing. The invoice-number functions, the duplicate checks, and the
' add and update methods all read or write the same webOrderInvoice column. The gift-card methods
' hand off to globleRewardHostServices when the restaurant is configured for a hosted gift-card
' service.
Option Explicit On
Imports Newtonsoft.Json
Imports System.Text
Imports System.Data.Common
Imports Microsoft.VisualBasic.FileIO.FileSystem
Imports System.Xml.Serialization
Imports System.Windows.Forms
Imports System.Drawing.Printing
Imports System.Drawing
Imports Microsoft.VisualBasic.FileIO
Partial Public Class dbService
#Region "gift card"
    ''' <summary>
    ''' Returns the gift-card transaction whose ID matches, or a fresh empty giftCardTran when no
    ''' row matches or the query fails. initIsShowMsg controls whether displayError shows the
    ''' failure.
    ''' </summary>
    Public Function getGiftcardTranOnly(initID As String, Optional initIsShowMsg As Boolean = True) As giftCardTran
        ' A setting of 1 sends the lookup to the hosted web service, and the local gift-card
        ' database is never touched.
        If restaurant.vTypeGiftCardHostService = 1 Then
            Return globleRewardHostServices.getGiftcardTranOnlyWs(initID, initIsShowMsg)
        End If

        Dim result As Boolean
        Dim sqlConn As DbConnection = DBfactory.CreateConnection
        sqlConn.ConnectionString = gftConString
        Dim sqlComm As DbCommand = sqlConn.CreateCommand
        Dim sqlDr As DbDataReader
        Dim sqlTrn As giftCardTran = New giftCardTran
        Dim sqlTrns As New List(Of giftCardTran)
        sqlComm.Connection = sqlConn
        sqlComm.CommandType = CommandType.Text
        sqlComm.CommandText = "SELECT  *  FROM [dbo].[giftCardTranPos] where ID = ?"
        ' The single "?" placeholder is filled by position, so this parameter binds to "ID = ?" no
        ' matter what it is named.
        cmdParameterAdd("@ID", DbType.String, initID, sqlComm)
        Dim reVal As Integer = 0
        ' The state is captured before opening. The Finally block closes the connection only if
        ' this method opened it, and for a connection just created by the factory that is always
        ' the case here.
        Dim connState As ConnectionState = sqlConn.State
        Try
            If sqlConn.State = ConnectionState.Closed Then
                sqlConn.Open()
            End If
            qualifyParameterDBCommand(sqlComm)
            sqlDr = sqlComm.ExecuteReader(CommandBehavior.Default)
            ' Each row replaces sqlTrn, so if several rows shared an ID the last one read would be
            ' returned.
            While sqlDr.Read()
                sqlTrn = New giftCardTran
                With sqlTrn
                    .vID = sqlDr("ID").ToString
                    .vGiftCardID = sqlDr("giftCardID").ToString
                    .vOrderID = sqlDr("orderID").ToString
                    ' Columns assigned directly from the reader have no fallback, so a null in one
                    ' of them throws and the catch returns an empty transaction. The amount
                    ' columns further down use valDB with 0 instead.
                    .vPurchaseAmount = sqlDr("purchaseAmount")
                    .vInvoiceTime = sqlDr("invoiceTime")
                    .vRemark = sqlDr("remark").ToString
                    .vTranAction = sqlDr("tranAction").ToString
                    .vOperatorByName = sqlDr("operatorByName").ToString
                    .vOperatorById = sqlDr("operatorByID").ToString
                    .vTerminal = sqlDr("terminal")
                    .vStoreID = sqlDr("storeID").ToString
                    .vIp = sqlDr("ip").ToString
                    .vPaymentType = sqlDr("paymentType").ToString
                    .vGiftInvoiceNo = sqlDr("giftInvoiceNo")
                    .vOrderInvoiceNo = sqlDr("orderInvoiceNo")
                    .vType = sqlDr("type")
                    ' lastUpdateTime is read inside its own Try, so a failure on this one field
                    ' leaves its default value without abandoning the rest of the row.
                    Try
                        .vLastUpdateTime = sqlDr("lastUpdateTime")
                    Catch ex As Exception
                    End Try
                    .vTipAmount = valDB(sqlDr("tipAmount"), 0)
                    .vDiscountAmount = valDB(sqlDr("discountAmount"), 0)
                    .vFinalReceivedAmount = valDB(sqlDr("finalReceivedAmount"), 0)
                    .vChangeAmount = valDB(sqlDr("changeAmount"), 0)
                    .vPaidAmount = valDB(sqlDr("paidAmount"), 0)
                End With
            End While
            sqlDr.Close()
            ' On success the method returns from inside the Try. The Finally block still runs and
            ' closes the connection.
            Return sqlTrn
        Catch ex As Exception
            ' After a failure the caller gets a blank transaction rather than a partly filled one.
            sqlTrn = New giftCardTran
            displayError(ex, errorType.sql, initIsShowMsg, "", initIsShowMsg)
        Finally
            If connState = ConnectionState.Closed Then sqlConn.Close()
        End Try

        Return sqlTrn
    End Function
    ''' <summary>
    ''' Marks a gift-card transaction as voided by setting its tranAction to tranTypeCreditVoid.
    ''' Returns True only when the UPDATE reports at least one affected row.
    ''' </summary>
    Public Function voidGiftCardTransactionOnly(initGiftCardTranID As String) As Boolean
        ' In hosted mode the void is delegated to the web service and its result is returned
        ' unchanged.
        If restaurant.vTypeGiftCardHostService = 1 Then
            Return globleRewardHostServices.voidGiftCardTransactionOnlyWs(initGiftCardTranID)
        End If

        Dim result As Boolean
        Dim sqlConn As DbConnection = DBfactory.CreateConnection
        sqlConn.ConnectionString = gftConString
        Dim sqlComm As DbCommand = sqlConn.CreateCommand
        Dim sb As New StringBuilder()
        sqlComm.Connection = sqlConn
        sqlComm.CommandType = CommandType.Text
        Dim reVal As Integer = 0

        Dim connState As ConnectionState = sqlConn.State
        Try
            If sqlConn.State = ConnectionState.Closed Then
                sqlConn.Open()
            End If
            sb = New StringBuilder()
            sqlComm.Parameters.Clear()
            sb.AppendLine(" UPDATE [giftCardTranPos]")
            sb.AppendLine(" SET  [tranAction] = ?")
            sb.AppendLine(" WHERE ID = ?")
            sqlComm.CommandText = sb.ToString
            ' Parameters are added in the same order as the placeholders, first tranAction and
            ' then ID, because "?" markers bind by position.
            cmdParameterAdd("@tranAction", DbType.String, tranTypeCreditVoid, sqlComm)
            cmdParameterAdd("@ID", DbType.String, initGiftCardTranID, sqlComm)
            qualifyParameterDBCommand(sqlComm)
            reVal = sqlComm.ExecuteNonQuery
            ' result is a failure flag: it is raised when no row matched the ID. For example, an
            ' unknown ID gives reVal 0, result True, and a return value of False.
            If reVal = 0 Then
                result = True
            End If
        Catch ex As Exception
            ' A database error also raises the failure flag, and displayError always shows the
            ' message here.
            result = True
            displayError(ex, errorType.sql, True, "", True)
        Finally
            If connState = ConnectionState.Closed Then sqlConn.Close()
        End Try
        ' The flag is inverted on return, so False means no row was voided or an error occurred,
        ' and True means the update touched a row.
        If result Then
            Return False
        End If
        Return True
    End Function
#End Region
#Region " webOrderInvoice"
    ''' <summary>
    ''' Computes the next web-order invoice number as the largest stored webOrderInvoice plus one,
    ''' with 70000 as the lowest starting point.
    ''' </summary>
    Public Function getMaxWebOrderInvoiceNo() As Double
        Dim sqlConn As DbConnection = DBfactory.CreateConnection
        sqlConn.ConnectionString = webOrderConString
        Dim sqlComm As DbCommand = sqlConn.CreateCommand
        Dim sqlDr As DbDataReader

        Dim resultSet As Double = 0
        sqlComm.Connection = sqlConn
        sqlComm.CommandType = CommandType.Text
        sqlComm.CommandText = "SELECT max([webOrderInvoice]) as invoiceNo FROM  [tempWebOrder]"
        Dim connState As ConnectionState = sqlConn.State
        Try
            If sqlConn.State = ConnectionState.Closed Then
                sqlConn.Open()
            End If
            qualifyParameterDBCommand(sqlComm)
            sqlDr = sqlComm.ExecuteReader(CommandBehavior.Default)
            ' MAX returns a single row, and its value is null when the table is empty. The
            ' fallback 0 passed to valDB covers that case.
            While sqlDr.Read()
                resultSet = valDB(sqlDr("invoiceNo"), 0)
            End While

            ' Raising the value to 70000 before adding one keeps new numbers at 70001 or above. An
            ' empty table gives 70001, a stored max of 500 also gives 70001, and a max of 70500
            ' gives 70501.
            If resultSet < 70000 Then resultSet = 70000
            resultSet = resultSet + 1
            sqlDr.Close()
        Catch ex As Exception
            ' If the query fails before the read, resultSet is still 0 and the caller receives 0
            ' rather than a number of 70001 or more.
            displayError(ex, errorType.sql, True, "", True)
        Finally
            If connState = ConnectionState.Closed Then sqlConn.Close()
        End Try
        Return resultSet

    End Function
    ''' <summary>
    ''' Counts the tempWebOrder rows that carry the given invoice number across all order types.
    ''' </summary>
    Public Function isDuplicateWebOrderInvoiceNo(initInvoice As Double) As Boolean
        Dim sqlConn As DbConnection = DBfactory.CreateConnection
        sqlConn.ConnectionString = webOrderConString
        Dim sqlComm As DbCommand = sqlConn.CreateCommand
        Dim sqlDr As DbDataReader

        Dim resultSet As Double = 0
        sqlComm.Connection = sqlConn
        sqlComm.CommandType = CommandType.Text
        sqlComm.CommandText = "SELECT count(*) as countA  FROM  [tempWebOrder] where webOrderInvoice = ? "
        ' The Double invoice number is bound with DbType.String, and the comparison is left to the
        ' database provider.
        cmdParameterAdd("@webOrderInvoice", DbType.String, initInvoice, sqlComm)
        Dim connState As ConnectionState = sqlConn.State
        Try
            If sqlConn.State = ConnectionState.Closed Then
                sqlConn.Open()
            End If
            qualifyParameterDBCommand(sqlComm)
            sqlDr = sqlComm.ExecuteReader(CommandBehavior.Default)
            While sqlDr.Read()
                resultSet = valDB(sqlDr("countA"), 0)
                ' Only a count of two or more returns True. A count of 0 or 1 returns False, so a
                ' single existing row using the number is not reported as a duplicate.
                If resultSet > 1 Then
                    isDuplicateWebOrderInvoiceNo = True
                Else
                    isDuplicateWebOrderInvoiceNo = False
                End If

            End While

            resultSet = resultSet + 1
            sqlDr.Close()
        Catch ex As Exception
            displayError(ex, errorType.sql, True, "", True)
        Finally
            If connState = ConnectionState.Closed Then sqlConn.Close()
        End Try
        ' The function-name variable starts as False, so a failed query also returns False.
        Return isDuplicateWebOrderInvoiceNo

    End Function
    ''' <summary>
    ''' Same count as isDuplicateWebOrderInvoiceNo, but restricted to rows whose typeOrder equals
    ''' typeOfOrder.selfOrder, with the same rule that two or more rows means duplicate.
    ''' </summary>
    Public Function isDuplicateSelfOrderInvoiceNo(initInvoice As Double) As Boolean
        Dim sqlConn As DbConnection = DBfactory.CreateConnection
        sqlConn.ConnectionString = webOrderConString
        Dim sqlComm As DbCommand = sqlConn.CreateCommand
        Dim sqlDr As DbDataReader

        Dim resultSet As Double = 0
        sqlComm.Connection = sqlConn
        sqlComm.CommandType = CommandType.Text
        sqlComm.CommandText = "SELECT count(*) as countA  FROM  [tempWebOrder] where webOrderInvoice = ? and typeOrder = ? "
        cmdParameterAdd("@webOrderInvoice", DbType.String, initInvoice, sqlComm)
        ' Bound second to match the placeholder order in the WHERE clause: invoice first, then
        ' typeOrder.
        cmdParameterAdd("@typeOrder", DbType.Int32, typeOfOrder.selfOrder, sqlComm)
        Dim connState As ConnectionState = sqlConn.State
        Dim isDuplicate As Boolean = False
        Try
            If sqlConn.State = ConnectionState.Closed Then
                sqlConn.Open()
            End If
            qualifyParameterDBCommand(sqlComm)
            sqlDr = sqlComm.ExecuteReader(CommandBehavior.Default)
            While sqlDr.Read()
                resultSet = valDB(sqlDr("countA"), 0)
                If resultSet > 1 Then
                    isDuplicate = True
                Else
                    isDuplicate = False
                End If

            End While

            resultSet = resultSet + 1
            sqlDr.Close()
        Catch ex As Exception
            displayError(ex, errorType.sql, True, "", True)
        Finally
            If connState = ConnectionState.Closed Then sqlConn.Close()
        End Try
        Return isDuplicate

    End Function
    ''' <summary>
    ''' Next self-order invoice number. It is the largest webOrderInvoice among self-order rows
    ''' only, so web-order rows of other types do not advance this series.
    ''' </summary>
    Public Function getMaxSelfOrderInvoiceNo() As Double
        Dim sqlConn As DbConnection = DBfactory.CreateConnection
        sqlConn.ConnectionString = webOrderConString
        Dim sqlComm As DbCommand = sqlConn.CreateCommand
        Dim sqlDr As DbDataReader

        Dim resultSet As Double = 0
        sqlComm.Connection = sqlConn
        sqlComm.CommandType = CommandType.Text
        sqlComm.CommandText = "SELECT max([webOrderInvoice]) as invoiceNo FROM  [tempWebOrder]  where typeOrder = ? "
        cmdParameterAdd("@typeOrder", DbType.Int32, typeOfOrder.selfOrder, sqlComm)
        Dim connState As ConnectionState = sqlConn.State
        Try
            If sqlConn.State = ConnectionState.Closed Then
                sqlConn.Open()
            End If
            qualifyParameterDBCommand(sqlComm)
            sqlDr = sqlComm.ExecuteReader(CommandBehavior.Default)
            While sqlDr.Read()
                resultSet = valDB(sqlDr("invoiceNo"), 0)
            End While

            ' Uses the same 70000 floor and +1 as the web-order series. With no self-order rows
            ' the result is 70001, even if other order types already use that number.
            If resultSet < 70000 Then resultSet = 70000
            resultSet = resultSet + 1
            sqlDr.Close()
        Catch ex As Exception
            displayError(ex, errorType.sql, True, "", True)
        Finally
            If connState = ConnectionState.Closed Then sqlConn.Close()
        End Try
        Return resultSet

    End Function
    ''' <summary>
    ''' Returns True when a tempWebOrder row with this ID exists, and False when none exists or the
    ''' query fails, since the function variable defaults to False.
    ''' </summary>
    Public Function isExistWebOrderInvoice(initID As String) As Boolean
        Dim sqlConn As DbConnection = DBfactory.CreateConnection
        sqlConn.ConnectionString = webOrderConString
        Dim sqlComm As DbCommand = sqlConn.CreateCommand
        Dim obj As webOrderInvoice = New webOrderInvoice
        sqlComm.Connection = sqlConn
        sqlComm.CommandType = CommandType.Text
        sqlComm.CommandText = "SELECT ID FROM  [tempWebOrder] where ID = ?"
        cmdParameterAdd("@ID", DbType.String, initID, sqlComm)
        Dim sqlDr As DbDataReader
        Dim connState As ConnectionState = sqlConn.State
        Try
            If sqlConn.State = ConnectionState.Closed Then
                sqlConn.Open()
            End If
            qualifyParameterDBCommand(sqlComm)
            sqlDr = sqlComm.ExecuteReader(CommandBehavior.Default)
            ' Any row read sets the flag. The loop only needs to run once because ID is the
            ' filter.
            While sqlDr.Read()
                isExistWebOrderInvoice = True
            End While
            sqlDr.Close()
        Catch ex As Exception

            displayError(ex, errorType.sql, True, "", True)
        Finally
            If connState = ConnectionState.Closed Then sqlConn.Close()
        End Try
        Return isExistWebOrderInvoice
    End Function
    ''' <summary>
    ''' Inserts one tempWebOrder row from the given webOrderInvoice. Returns True only when exactly
    ''' one row was inserted, and False otherwise or on error.
    ''' </summary>
    Public Function addWebOrderInvoice(initWebOrderInvoice As webOrderInvoice) As Boolean
        Dim sqlConn As DbConnection = DBfactory.CreateConnection
        sqlConn.ConnectionString = webOrderConString
        Dim sqlComm As DbCommand = sqlConn.CreateCommand
        Dim sb As New StringBuilder()
        sqlComm.Connection = sqlConn
        sqlComm.CommandType = CommandType.Text
        sb.AppendLine(" INSERT INTO [tempWebOrder]")
        sb.AppendLine(" ([ID]")
        sb.AppendLine(" ,[orderID]")
        sb.AppendLine(" ,[webOrderInvoice]")
        sb.AppendLine(" ,[total]")
        sb.AppendLine(" ,[checkInTime]")
        sb.AppendLine(" ,[createdTime]")
        sb.AppendLine(" ,[customerID]")
        sb.AppendLine(" ,[xmlOrder]")
        sb.AppendLine(" ,[xmlNote])")
        ' Nine placeholders match the nine listed columns, and the parameters below must be added
        ' in exactly this column order.
        sb.AppendLine(" VALUES (?,?,?,?,?,?,?,?,?)")
        sqlComm.CommandText = sb.ToString
        With initWebOrderInvoice
            cmdParameterAdd("@ID", DbType.String, .vID, sqlComm)
            cmdParameterAdd("@orderID", DbType.String, .vOrderID, sqlComm)
            cmdParameterAdd("@webOrderInvoice", DbType.Double, .vWebOrderInvoice, sqlComm)
            cmdParameterAdd("@total", DbType.Double, .vTotal, sqlComm)
            cmdParameterAdd("@checkInTime", DbType.DateTime, .vCheckInTime, sqlComm)
            cmdParameterAdd("@createdTime", DbType.DateTime, .vCreatedTime, sqlComm)
            cmdParameterAdd("@customerID", DbType.String, .vCustomerID, sqlComm)
            cmdParameterAdd("@xmlOrder", DbType.String, .vXmlOrder, sqlComm)
            cmdParameterAdd("@xmlNote", DbType.String, .vXmlNote, sqlComm)

        End With
        Dim connState As ConnectionState = sqlConn.State
        Try
            If sqlConn.State = ConnectionState.Closed Then
                sqlConn.Open()
            End If
            qualifyParameterDBCommand(sqlComm)
            ' ExecuteNonQuery runs inside the If, so the insert happens once and its affected-row
            ' count is tested directly.
            If sqlComm.ExecuteNonQuery = 1 Then
                addWebOrderInvoice = True
            Else
                addWebOrderInvoice = False
            End If
        Catch ex As Exception
            displayError(ex, errorType.sql, True, "", True)
        Finally
            If connState = ConnectionState.Closed Then sqlConn.Close()
        End Try
    End Function
    ''' <summary>
    ''' Overwrites every stored field of the tempWebOrder row identified by vID. Returns True only
    ''' when exactly one row changed, so an unknown ID returns False.
    ''' </summary>
    Public Function updateWebOrderInvoice(initWebOrderInvoice As webOrderInvoice) As Boolean
        Dim sqlConn As DbConnection = DBfactory.CreateConnection
        sqlConn.ConnectionString = webOrderConString
        Dim sqlComm As DbCommand = sqlConn.CreateCommand
        Dim sb As New StringBuilder()
        sqlComm.Connection = sqlConn
        sqlComm.CommandType = CommandType.Text
        sb.AppendLine(" UPDATE [tempWebOrder]")
        sb.AppendLine(" SET [orderID] = ?")
        sb.AppendLine(" ,[webOrderInvoice] = ?")
        sb.AppendLine(" ,[total] = ?")
        sb.AppendLine(" ,[checkInTime] = ?")
        sb.AppendLine(" ,[createdTime] = ?")
        sb.AppendLine(" ,[customerID] = ?")
        sb.AppendLine(" ,[xmlOrder] = ?")
        sb.AppendLine(" ,[xmlNote] = ?")
        sb.AppendLine(" WHERE [ID] = ?")
        sqlComm.CommandText = sb.ToString
        With initWebOrderInvoice
            cmdParameterAdd("@orderID", DbType.String, .vOrderID, sqlComm)
            cmdParameterAdd("@webOrderInvoice", DbType.Double, .vWebOrderInvoice, sqlComm)
            cmdParameterAdd("@total", DbType.Double, .vTotal, sqlComm)
            cmdParameterAdd("@checkInTime", DbType.DateTime, .vCheckInTime, sqlComm)
            cmdParameterAdd("@createdTime", DbType.DateTime, .vCreatedTime, sqlComm)
            cmdParameterAdd("@customerID", DbType.String, .vCustomerID, sqlComm)
            cmdParameterAdd("@xmlOrder", DbType.String, .vXmlOrder, sqlComm)
            cmdParameterAdd("@xmlNote", DbType.String, .vXmlNote, sqlComm)
            ' ID is bound last because its placeholder is in the WHERE clause, after the eight SET
            ' placeholders.
            cmdParameterAdd("@ID", DbType.String, .vID, sqlComm)

        End With
        Dim connState As ConnectionState = sqlConn.State
        Try
            If sqlConn.State = ConnectionState.Closed Then
                sqlConn.Open()
            End If
            qualifyParameterDBCommand(sqlComm)
            ' A count other than 1 means either no row had this ID or more than one did, and both
            ' return False.
            If sqlComm.ExecuteNonQuery = 1 Then
                updateWebOrderInvoice = True
            Else
                updateWebOrderInvoice = False
            End If
        Catch ex As Exception
            displayError(ex, errorType.sql, True, "", True)
        Finally
            If connState = ConnectionState.Closed Then sqlConn.Close()
        End Try
    End Function
#End Region

#Region "tax Exemption"
    ''' <summary>
    ''' Totals the tax-exempt orders (isNoTax = True) in a time window, excluding orders with status
    ''' "Void" and orders with payment type "Unpaid". The optional filters are applied only when
    ''' they differ from their defaults: -1 for the terminal and an empty string for the others.
    ''' </summary>
    Public Function getTaxExemptionTotal(initStartTime As Date, initStopTime As Date, Optional initTerminalNo As Integer = -1,
                                    Optional initEmployeeID As String = "", Optional isInvoiceTime As Boolean = False, Optional initStoreID As String = "",
                                         Optional initOrderType As String = "", Optional initSqlClause As String = "") As returnData
        Dim sqlConn As DbConnection = DBfactory.CreateConnection
        sqlConn.ConnectionString = trnConString
        Dim sqlComm As DbCommand = sqlConn.CreateCommand
        Dim sqlDr As DbDataReader
        Dim sb As New StringBuilder()
        Dim results As New List(Of returnData)
        Dim result As New returnData()
        sqlComm.Connection = sqlConn
        sqlComm.CommandType = CommandType.Text
        sb.Append("SELECT count(*) as numOfOrder,sum([total]) as totalAmount ,sum([tip]) as tip ,sum(miscCharge) as miscCharge,sum(tax) as tax,sum(deliveryFee) as deliveryFee")
        sb.Append(" FROM [transactionPos].[dbo].[order]")
        ' isInvoiceTime chooses whether the window applies to invoiceOrderTime or to checkInTime.
        ' BETWEEN includes both endpoints.
        If isInvoiceTime Then
            sb.Append(" where [invoiceOrderTime] BETWEEN ? AND ?")
        Else
            sb.Append(" where [checkInTime] BETWEEN ? AND ?")
        End If
        ' Each optional AND clause is added only when its argument is set. The matching
        ' cmdParameterAdd calls below use the same conditions in the same order, because
        ' positional placeholders would otherwise bind to the wrong values.
        sb.Append(" and [orderStatus] <> ? ")
        sb.Append(" and [paymentType] <> ? ")
        If initTerminalNo <> -1 Then
            sb.Append(" and [terminalNo] = ?")
        End If
        If initEmployeeID <> "" Then
            sb.Append(" and [initialOrderBy] = ?")
        End If
        If initStoreID <> "" Then
            sb.Append(" and [storeID] = ?")
        End If
        If initOrderType <> "" Then
            sb.Append(" and [orderType] = ?")
        End If
        sb.Append(" and [isNoTax] = ?")
        ' initSqlClause is appended exactly as given as one more AND condition. It must be
        ' complete SQL text with no "?" placeholders, since no parameter is added for it.
        If initSqlClause <> "" Then
            sb.Append(" and " & initSqlClause)
        End If
        sqlComm.CommandText = sb.ToString
        ' Parameter order mirrors the text: the two window bounds, status, payment type, the
        ' optional terminal, employee, store and order type, then isNoTax last.
        If isInvoiceTime Then
            cmdParameterAdd("@invoiceOrderTime", DbType.DateTime, initStartTime, sqlComm)
            cmdParameterAdd("@invoiceOrderTime1", DbType.DateTime, initStopTime, sqlComm)
        Else
            cmdParameterAdd("@checkInTime", DbType.DateTime, initStartTime, sqlComm)
            cmdParameterAdd("@checkInTime2", DbType.DateTime, initStopTime, sqlComm)
        End If
        cmdParameterAdd("@orderStatus", DbType.String, "Void", sqlComm)
        cmdParameterAdd("@paymentType", DbType.String, "Unpaid", sqlComm)
        If initTerminalNo <> -1 Then
            cmdParameterAdd("@terminalNo", DbType.Int32, initTerminalNo, sqlComm)
        End If
        If initEmployeeID <> "" Then
            cmdParameterAdd("@initialOrderBy", DbType.String, initEmployeeID, sqlComm)
        End If
        If initStoreID <> "" Then
            cmdParameterAdd("@storeID", DbType.String, initStoreID, sqlComm)
        End If
        If initOrderType <> "" Then
            cmdParameterAdd("orderType", DbType.String, initOrderType, sqlComm)
        End If
        ' isNoTax is always bound as True, so only orders flagged as no-tax are counted.
        cmdParameterAdd("isNoTax", DbType.Boolean, True, sqlComm)
        Dim connState As ConnectionState = sqlConn.State

        Try
            If sqlConn.State = ConnectionState.Closed Then
                sqlConn.Open()
            End If
            qualifyParameterDBCommand(sqlComm)
            sqlDr = sqlComm.ExecuteReader(CommandBehavior.Default)
            ' The aggregate query returns one row. With no matching orders the count is 0 and the
            ' sums are null, and valDB's fallback turns them into 0.
            While sqlDr.Read()
                result = New returnData
                result.vCount = CInt(valDB(sqlDr("numOfOrder"), 0))
                result.vTotal = valDB(sqlDr("totalAmount"), 0)
                result.vTip = valDB(sqlDr("tip"), 0)
                result.vMiscCharge = valDB(sqlDr("miscCharge"), 0)
                result.vTax = valDB(sqlDr("tax"), 0)
                result.vDeliveryFee = valDB(sqlDr("deliveryFee"), 0)
            End While
            sqlDr.Close()
            getTaxExemptionTotal = result
        Catch ex As Exception
            ' On failure the caller receives an empty returnData instead of partial totals.
            result = New returnData
            getTaxExemptionTotal = result
            displayError(ex, errorType.sql, True, "", True)
        Finally
            If connState = ConnectionState.Closed Then sqlConn.Close()
        End Try
    End Function
    ''' <summary>
    ''' Lists the individual orders behind getTaxExemptionTotal, using the same window, exclusions
    ''' and optional filters (without the free-form SQL clause), so the rows add up to that method's
    ''' totals for the same arguments.
    ''' </summary>
    Public Function getTaxExemptionOrderList(initStartTime As Date, initStopTime As Date,
                                         Optional initTerminalNo As Integer = -1, Optional initEmployeeID As String = "",
                                             Optional isInvoiceTime As Boolean = False, Optional initStoreID As String = "", Optional initOrderType As String = "") As List(Of order)
        Dim sqlConn As DbConnection = DBfactory.CreateConnection
        sqlConn.ConnectionString = trnConString
        Dim sqlComm As DbCommand = sqlConn.CreateCommand
        Dim sqlDr As DbDataReader
        Dim sb As New StringBuilder()
        Dim sqlTrns As New List(Of order)
        Dim sqlTrn As New order
        sqlComm.Connection = sqlConn
        sqlComm.CommandType = CommandType.Text
        sb.Append("SELECT [total],tip,miscCharge,tax,deliveryFee,invoiceNo,checkInTime,taxID,initialOrderBy,paymentType,orderStatus")
        sb.Append(" FROM [transactionPos].[dbo].[order]")
        If isInvoiceTime Then
            sb.Append(" where [invoiceOrderTime] BETWEEN ? AND ?")
        Else
            sb.Append(" where [checkInTime] BETWEEN ? AND ?")
        End If
        sb.Append(" and [orderStatus] <> ? ")
        sb.Append(" and [paymentType] <> ? ")
        If initTerminalNo <> -1 Then
            sb.Append(" and [terminalNo] = ?")
        End If
        If initEmployeeID <> "" Then
            sb.Append(" and [initialOrderBy] = ?")
        End If
        If initStoreID <> "" Then
            sb.Append(" and [storeID] = ?")
        End If
        If initOrderType <> "" Then
            sb.Append(" and [orderType] = ?")
        End If
        sb.Append(" and [isNoTax] = ?")
        ' Sorting by checkInTime and then invoiceNo gives a stable chronological list, even when
        ' isInvoiceTime filtered on invoiceOrderTime instead.
        sb.Append(" order by checkInTime,invoiceNo ASC")
        sqlComm.CommandText = sb.ToString
        If isInvoiceTime Then
            cmdParameterAdd("@invoiceOrderTime", DbType.DateTime, initStartTime, sqlComm)
            cmdParameterAdd("@invoiceOrderTime1", DbType.DateTime, initStopTime, sqlComm)
        Else
            cmdParameterAdd("@checkInTime", DbType.DateTime, initStartTime, sqlComm)
            cmdParameterAdd("@checkInTime2", DbType.DateTime, initStopTime, sqlComm)
        End If
        cmdParameterAdd("@orderStatus", DbType.String, "Void", sqlComm)
        cmdParameterAdd("@paymentType", DbType.String, "Unpaid", sqlComm)
        If initTerminalNo <> -1 Then
            cmdParameterAdd("@terminalNo", DbType.Int32, initTerminalNo, sqlComm)
        End If
        If initEmployeeID <> "" Then
            cmdParameterAdd("@initialOrderBy", DbType.String, initEmployeeID, sqlComm)
        End If
        If initStoreID <> "" Then
            cmdParameterAdd("@storeID", DbType.String, initStoreID, sqlComm)
        End If
        If initOrderType <> "" Then
            ' This parameter and isNoTax below are added without the "@" prefix the others use.
            ' Binding still works because placeholders are matched by position, not by name.
            cmdParameterAdd("orderType", DbType.String, initOrderType, sqlComm)
        End If
        cmdParameterAdd("isNoTax", DbType.Boolean, True, sqlComm)
        Dim connState As ConnectionState = sqlConn.State

        Try
            If sqlConn.State = ConnectionState.Closed Then
                sqlConn.Open()
            End If
            qualifyParameterDBCommand(sqlComm)
            sqlDr = sqlComm.ExecuteReader(CommandBehavior.Default)
            ' One order object is built per row. total and tip are assigned directly, while
            ' miscCharge, tax and deliveryFee fall back to 0 through valDB.
            While sqlDr.Read()
                sqlTrn = New order
                sqlTrn.vInvoiceNo = sqlDr("invoiceNo")
                sqlTrn.vCheckInTime = sqlDr("checkInTime")
                sqlTrn.vTotal = sqlDr("total")
                sqlTrn.vTip = sqlDr("tip")
                sqlTrn.vMiscCharge = valDB(sqlDr("miscCharge"), 0)
                sqlTrn.vTax = valDB(sqlDr("tax"), 0)
                sqlTrn.vDeliveryFee = valDB(sqlDr("deliveryFee"), 0)
                sqlTrn.vTaxID = sqlDr("taxID").ToString
                sqlTrn.vPaymentType = sqlDr("paymentType").ToString
                sqlTrn.vOrderStatus = sqlDr("orderStatus").ToString
                sqlTrns.Add(sqlTrn)
            End While
            sqlDr.Close()
        Catch ex As Exception
            ' Any failure discards rows already read and returns an empty list, so callers never
            ' see a partial report.
            sqlTrns = New List(Of order)
            displayError(ex, errorType.sql, True, "", True)
        Finally
            If connState = ConnectionState.Closed Then sqlConn.Close()
        End Try
        Return sqlTrns
    End Function

#End Region

End Class

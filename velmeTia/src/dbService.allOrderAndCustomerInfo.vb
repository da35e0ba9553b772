' Reads orders from the order table of the transaction database and writes or checks caller ID log
' rows. The order query filters by a time window plus optional criteria, builds one order object
' per row, and attaches each order's customer info through a further lookup. Each method creates
' its own connection from DBfactory with trnConString. It adds parameters with cmdParameterAdd,
' calls qualifyParameterDBCommand just before executing, and in Finally closes the connection only
' if it was closed beforehand. The SQL uses ? markers bound by position, so every clause appended
' to the text must add its parameters in the same order its markers appear.
Imports Newtonsoft.Json
Imports System.Xml.Serialization
Imports System.Text
Imports System.Drawing.Imaging

Partial Public Class dbService


#Region "Variable"
#End Region

#Region "Function/Procedure"

#Region "Order"

    ''' <summary>
    ''' Builds the SELECT text piece by piece from whichever filters are set and returns the
    ''' matching orders, optionally one page of them. A value of -1 for the numeric options and an
    ''' empty string for the text options means "no filter". On any SQL error, or if a customer
    ''' lookup reports failure, an empty list is returned instead of partial results.
    ''' </summary>
    Public Function getAllOrderAndCustomerInfo(initAction As String, initStartTime As DateTime, initEndTime As DateTime, Optional initExludeOrderType As String = "", Optional isSortDESC As Boolean = True, Optional initTerminalNo As Integer = -1, Optional initEmployeeID As String = "", Optional IsInvoiceTime As Boolean = False, Optional initExludeOrderType2 As String = "", Optional initStoreID As String = "", Optional initCustomerID As String = "", Optional initOrderStatus As String = "", Optional initIsShowMsg As Boolean = True, Optional initCurrentPage As Integer = -1, Optional initPageSize As Integer = -1, Optional initTableID As String = "", Optional initOrderType As String = "", Optional initAssignDriver As String = "", Optional initSqlClause As String = "", Optional initPaymentType As String = "") As List(Of order)
        ' Becomes True on an exception or a failed customer lookup; checked after the Try block to
        ' discard everything read so far.
        Dim hasError As Boolean
        Dim vConnection As System.Data.Common.DbConnection = DBfactory.CreateConnection
        vConnection.ConnectionString = trnConString
        Dim vCommand As System.Data.Common.DbCommand = vConnection.CreateCommand()
        Dim vReader As System.Data.Common.DbDataReader
        Dim objOrder As New order
        Dim objOrders As New List(Of order)
        Dim customer As New customerInfo

        Dim cmdStr As String
        vCommand.Connection = vConnection
        vCommand.CommandType = CommandType.Text
        Dim strSQL As New StringBuilder
        ' Paging is used only when both page number and page size are given. The filtered query
        ' then becomes a derived table, and ROW_NUMBER, ordered by the clause built here, numbers
        ' its rows. If only one of the two values is -1, the query is neither paged nor given an
        ' ORDER BY, because the later sort block needs both to be -1.
        If (initCurrentPage <> -1) And (initPageSize <> -1) Then
            strSQL.Append("SELECT * FROM (SELECT ROW_NUMBER() OVER")
            strSQL.Append(" (ORDER BY ")
            If IsInvoiceTime = True Then
                If isSortDESC Then
                    strSQL.Append("checkInTime DESC")
                Else
                    strSQL.Append("checkInTime,[invoiceNo] ASC")
                End If

            Else
                If isSortDESC Then
                    strSQL.Append("[invoiceNo] DESC")
                Else
                    strSQL.Append("[checkInTime] ,[invoiceNo] ASC")
                End If
            End If

            ' Adds a rownum column ahead of all columns and opens the inner derived table; both
            ' parentheses are closed by the text appended after the filters.
            strSQL.Append(") AS rownum, * from ")
            strSQL.Append(" (")
        End If

        ' The column list feeds both the time-window variants below. Each name here must also be
        ' read by name in the loop that fills the order object; a column added in one place but
        ' not the other will either be unused or make the reader throw.
        Dim strOrder As New StringBuilder
        strOrder.AppendLine("        [orderID]")
        strOrder.AppendLine("       ,[storeID]")
        strOrder.AppendLine("       ,[terminalNo]")
        strOrder.AppendLine("       ,[customerID]")
        strOrder.AppendLine("       ,[customerFName]")
        strOrder.AppendLine("       ,[customerLName]")
        strOrder.AppendLine("       ,[invoiceNo]")
        strOrder.AppendLine("       ,[guestNo]")
        strOrder.AppendLine("       ,[tables]")
        strOrder.AppendLine("       ,[checkInTime]")
        strOrder.AppendLine("       ,[checkOutTime]")
        strOrder.AppendLine("       ,[initialOrderBy]")
        strOrder.AppendLine("       ,[initialOrderTime]")
        strOrder.AppendLine("       ,[modifyOrderBy]")
        strOrder.AppendLine("       ,[modifyOrderTime]")
        strOrder.AppendLine("       ,[deleteOrderBy]")
        strOrder.AppendLine("       ,[deleteOrderTime]")
        strOrder.AppendLine("       ,[invoiceOrderBy]")
        strOrder.AppendLine("       ,[invoiceOrderTime]")
        strOrder.AppendLine("       ,[orderStatus]")
        strOrder.AppendLine("       ,[orderType]")
        strOrder.AppendLine("       ,[tax]")
        strOrder.AppendLine("       ,[taxRate]")
        strOrder.AppendLine("       ,[discount]")
        strOrder.AppendLine("       ,[discountRate]")
        strOrder.AppendLine("       ,[tip]")
        strOrder.AppendLine("       ,[tipRate]")
        strOrder.AppendLine("       ,[subTotal]")
        strOrder.AppendLine("       ,[total]")
        strOrder.AppendLine("       ,[changeAmount]")
        strOrder.AppendLine("       ,[paidAmount]")
        strOrder.AppendLine("       ,[paymentType]")
        strOrder.AppendLine("       ,[paymentTypeID]")
        strOrder.AppendLine("       ,[remark]")
        strOrder.AppendLine("       ,[deliveryFee]")
        strOrder.AppendLine("       ,[splitAmount]")
        strOrder.AppendLine("       ,[splitStatus]")
        strOrder.AppendLine("       ,[gratuity]")
        strOrder.AppendLine("       ,[splitOrderID]")
        strOrder.AppendLine("       ,[isAutoSent]")
        strOrder.AppendLine("       ,[isDiscountbyPercent]")
        strOrder.AppendLine("       ,[isTipByPercent]")
        strOrder.AppendLine("       ,[autoSendTime]")
        strOrder.AppendLine("       ,[lastUpdateTime]")
        strOrder.AppendLine("       ,[lastAddDishTime]")
        strOrder.AppendLine("       ,[printNumReceipt]")
        strOrder.AppendLine("       ,[printNumTakeout]")
        strOrder.AppendLine("       ,[printNumkitchen]")
        strOrder.AppendLine("       ,[ticketNo]")
        strOrder.AppendLine("       ,[assignDeliveryEmpID]")
        strOrder.AppendLine("       ,[miniDeliveryMoney]")
        strOrder.AppendLine("       ,[deliveryChargeFee]")
        strOrder.AppendLine("       ,[isAutoTip]")
        strOrder.AppendLine("       ,[numberOfGuestForAutoTip]")
        strOrder.AppendLine("       ,[autoTipRate]")
        strOrder.AppendLine("       ,[isNoTax]")
        strOrder.AppendLine("       ,[coupon]")
        strOrder.AppendLine("       ,[couponRate]")
        strOrder.AppendLine("       ,[couponID]")
        strOrder.AppendLine("       ,[rewardID]")
        strOrder.AppendLine("       ,[isAutoSendByDish]")
        strOrder.AppendLine("       ,[xmlCategory]")
        strOrder.AppendLine("       ,[isCouponByPercent]")
        strOrder.AppendLine("       ,[discountID]")
        strOrder.AppendLine("       ,[vipID]")
        strOrder.AppendLine("       ,[vipDiscount]")
        strOrder.AppendLine("       ,[vipDiscountRate]")
        strOrder.AppendLine("       ,[isVipByPercentage]")
        strOrder.AppendLine("       ,[authCode]")
        strOrder.AppendLine("       ,[asOfDay]")
        strOrder.AppendLine("       ,[asOfTime]")
        strOrder.AppendLine("       ,[tableGroup]")
        strOrder.AppendLine("       ,[taxID]")
        strOrder.AppendLine("       ,[taxRateIfRequestTaxForBar]")
        strOrder.AppendLine("       ,[RoundOffMoney]")
        strOrder.AppendLine("       ,[isRequestTaxIfOrderFoodInBar]")
        strOrder.AppendLine("       ,[kitchenDisplayStatus]")
        strOrder.AppendLine("       ,[sychroTime]")
        strOrder.AppendLine("       ,[originalOrderID]")
        strOrder.AppendLine("       ,[isRoundOffAmount]")
        strOrder.AppendLine("       ,[isAutoMiscCharge]")
        strOrder.AppendLine("       ,[numberOfGuestForAutoMiscCharge]")
        strOrder.AppendLine("       ,[autoMiscChargeRate]")
        strOrder.AppendLine("       ,[doNotIncludeTaxforMisCharge]")
        strOrder.AppendLine("       ,[miscCharge]")
        strOrder.AppendLine("       ,[miscChargeRate]")
        strOrder.AppendLine("       ,[isMiscChargeByPercent]")
        strOrder.AppendLine("       ,[typeOrder],[surcharge]")

        ' BETWEEN includes both ends of the window. IsInvoiceTime selects which timestamp column
        ' the window applies to. The parameter names differ between branches but do not affect
        ' binding, which goes by position.
        If IsInvoiceTime Then
            cmdStr = "SELECT  " & strOrder.ToString & " FROM [transactionPos].[dbo].[order] where invoiceOrderTime between ? and ? "
            cmdParameterAdd("@invoiceOrderTime", DbType.DateTime, initStartTime, vCommand)
            cmdParameterAdd("@invoiceOrderTime1", DbType.DateTime, initEndTime, vCommand)
        Else
            cmdStr = "SELECT " & strOrder.ToString & " FROM [transactionPos].[dbo].[order] where checkInTime between ? and ? "
            cmdParameterAdd("@checkInTime", DbType.DateTime, initStartTime, vCommand)
            cmdParameterAdd("@checkInTime2", DbType.DateTime, initEndTime, vCommand)

        End If

        ' For a service-type action, rows match that orderType or have a null orderStatus. The
        ' parentheses keep the OR from bypassing the AND filters appended later. Action values not
        ' listed in any branch add no type or status filter at all.
        If initAction = "Delivery" Or initAction = "PickUp" Or initAction = "Stay" Or initAction = "ToGo" Or initAction = "DineIn" Or initAction = "Bar" Then
            cmdStr &= " and ([orderType]  = ?"
            cmdStr &= " or orderStatus is null) "
            cmdParameterAdd("@orderType", DbType.String, initAction, vCommand)
        ElseIf initAction = "Void" Then
            cmdStr &= " and [orderStatus]  = ?"
            cmdParameterAdd("@orderStatus", DbType.String, initAction, vCommand)
        ElseIf initAction = "Paid" Then
            cmdStr &= " and [orderStatus]  = ?"
            cmdParameterAdd("@orderStatus3", DbType.String, initAction, vCommand)
        ElseIf initAction = "OpenOrder" Then
            ' Open orders are those whose status is neither Paid nor Void. A null status would
            ' fail both <> tests under SQL's null comparison rules, so the explicit IS NULL keeps
            ' such rows.
            cmdStr &= " and (([orderStatus]  <> ? and [orderStatus] <> ?) or orderStatus is null)"
            ' The exclusion marker is appended to the text before the two status parameters are
            ' added. In the text it still sits after the two status markers, so adding Paid, Void
            ' and then the excluded type keeps the positional binding aligned.
            If initExludeOrderType <> "" Then
                cmdStr &= " and [orderType] <>  ?"
            End If
            cmdParameterAdd("@orderStatus4", DbType.String, "Paid", vCommand)
            cmdParameterAdd("@orderStatus5", DbType.String, "Void", vCommand)
            If initExludeOrderType <> "" Then
                cmdParameterAdd("@orderType6", DbType.String, initExludeOrderType, vCommand)
            End If
            ' A second excluded order type follows the same pattern, and its marker and parameter
            ' come last among the OpenOrder ones.
            If initExludeOrderType2 <> "" Then
                cmdStr &= " and [orderType] <>  ?"
            End If
            If initExludeOrderType2 <> "" Then
                cmdParameterAdd("@orderType7", DbType.String, initExludeOrderType2, vCommand)
            End If
        End If
        ' -1 means all terminals; any other number restricts to that terminal.
        If initTerminalNo <> -1 Then
            cmdStr &= " and [terminalNo] = ?"
            cmdParameterAdd("@terminalNo", DbType.Int32, initTerminalNo, vCommand)
        End If
        ' The employee filter matches the employee who created the order, not the one who last
        ' modified or invoiced it.
        If initEmployeeID <> "" Then
            cmdStr &= " and [initialOrderBy] = ?"
            cmdParameterAdd("@initialOrderBy", DbType.String, initEmployeeID, vCommand)
        End If
        If initStoreID <> "" Then
            cmdStr &= " and [storeID] = ?"
            cmdParameterAdd("@storeID", DbType.String, initStoreID, vCommand)
        End If
        If initCustomerID <> "" Then
            cmdStr &= " and [customerID] = ? "
            cmdParameterAdd("@customerID", DbType.String, initCustomerID, vCommand)
        End If
        If initOrderStatus <> "" Then
            cmdStr &= " and [orderStatus] = ? "
            cmdParameterAdd("@orderStatus8", DbType.String, initOrderStatus, vCommand)
        End If
        ' Wrapping the table ID in % makes this a substring match, so "5" matches a tables value
        ' of "5", "15" or "T5,T6".
        If initTableID <> "" Then
            cmdStr &= " and [tables] like  ?"
            cmdParameterAdd("@tableID", DbType.String, "%" & initTableID & "%", vCommand)
        End If
        If initOrderType <> "" Then
            cmdStr &= " and [orderType] =  ?"
            cmdParameterAdd("@orderType9", DbType.String, initOrderType, vCommand)
        End If
        If initPaymentType <> "" Then
            cmdStr &= " and [paymentType] =  ?"
            cmdParameterAdd("@paymentType", DbType.String, initPaymentType, vCommand)
        End If
        ' The special value "-1" is turned into an empty string to match orders whose
        ' assignDeliveryEmpID is stored as empty. Rows where that column is null do not match an =
        ' comparison.
        If initAssignDriver <> "" Then
            cmdStr &= " and [assignDeliveryEmpID] = ? "
            If initAssignDriver = "-1" Then
                cmdParameterAdd("@assignDeliveryEmpID", DbType.String, "", vCommand)
            Else
                cmdParameterAdd("@assignDeliveryEmpID10", DbType.String, initAssignDriver, vCommand)
            End If

        End If


        ' The caller's clause is appended as raw SQL after all parameterized filters and adds no
        ' parameters. It must be a complete boolean expression, and any ? inside it would shift
        ' the positional binding.
        If initSqlClause <> "" Then
            cmdStr &= " and " & initSqlClause
        End If
        ' ORDER BY is added only in unpaged mode, since in paged mode ROW_NUMBER supplies the
        ' order. Descending always sorts by invoiceNo. Ascending sorts by timestamp then invoiceNo
        ' when posCommonApi.DateDiff reports more than one day, and by invoiceNo alone otherwise.
        ' For example, a difference of 2 days gives time order, while 0 or 1 gives invoice order.
        If (initCurrentPage = -1) And (initPageSize = -1) Then
            If IsInvoiceTime = True Then
                If isSortDESC Then
                    cmdStr &= " order by [invoiceNo] DESC"
                Else
                    If posCommonApi.DateDiff(posCommonApi.DateInterval.Day, initStartTime, initEndTime) > 1 Then
                        cmdStr &= " order by [invoiceOrderTime] ,[invoiceNo] ASC"
                    Else
                        cmdStr &= " order by [invoiceNo] ASC"
                    End If

                End If

            Else
                If isSortDESC Then
                    cmdStr &= " order by [invoiceNo] DESC"
                Else
                    If posCommonApi.DateDiff(posCommonApi.DateInterval.Day, initStartTime, initEndTime) > 1 Then
                        cmdStr &= " order by [checkInTime] ,[invoiceNo] ASC"
                    Else
                        cmdStr &= " order by [invoiceNo] ASC"
                    End If

                End If
            End If

        End If
        ' The filtered query is appended after the paging prefix, or stands alone when paging is
        ' off.
        strSQL.Append(cmdStr)
        If (initCurrentPage <> -1) And (initPageSize <> -1) Then
            ' Closes the inner derived table and the ROW_NUMBER wrapper. SQL Server does not allow
            ' ORDER BY inside a derived table without TOP, which is one reason ordering is left to
            ' OVER here.
            strSQL.Append(" ) AS tmpOrder ) as gOrder  ")
            strSQL.Append(" where (rownum >= ? And rownum <= ?)")
            ' Pages are zero-based. Page 0 with size 20 covers rownum 1 to 20, and page 2 covers
            ' 41 to 60. These two parameters are added last, matching their markers at the end of
            ' the text.
            cmdParameterAdd("@rowNum", DbType.Int32, initCurrentPage * initPageSize + 1, vCommand)
            cmdParameterAdd("@rowNum11", DbType.Int32, initCurrentPage * initPageSize + initPageSize, vCommand)
        End If

        vCommand.CommandText = strSQL.ToString
        ' The state is recorded before opening so Finally only closes a connection this method
        ' opened itself.
        Dim previousConnectionState = vConnection.State

        Try
            If vConnection.State = ConnectionState.Closed Then
                vConnection.Open()
            End If
            qualifyParameterDBCommand(vCommand)
            vReader = vCommand.ExecuteReader(CommandBehavior.Default)
            ' Columns read through ToString turn DBNull into an empty string. Columns passed
            ' through posCommonApi.valDB are given 0 as their fallback. The remaining columns are
            ' assigned from the reader value as is.
            While vReader.Read()
                objOrder = New order
                objOrder.vOrderID = vReader("orderID")
                objOrder.vStoreID = vReader("storeID").ToString
                objOrder.vTerminalNo = vReader("terminalNo").ToString
                objOrder.vCustomerID = vReader("customerID").ToString
                objOrder.vCustomerFName = vReader("customerFName").ToString
                objOrder.vCustomerLName = vReader("customerLName").ToString
                objOrder.vInvoiceNo = vReader("invoiceNo")
                objOrder.vGuestNo = vReader("guestNo")
                objOrder.vTables = vReader("tables").ToString
                objOrder.vCheckInTime = vReader("checkInTime")
                objOrder.vCheckOutTime = vReader("checkOutTime")
                objOrder.vInitialOrderBy = vReader("initialOrderBy").ToString
                objOrder.vInitialOrderTime = vReader("initialOrderTime")
                objOrder.vModifyOrderBy = vReader("modifyOrderBy").ToString
                objOrder.vModifyOrderTime = vReader("modifyOrderTime")
                objOrder.vDeleteOrderBy = vReader("deleteOrderBy").ToString
                objOrder.vDeleteOrderTime = vReader("deleteOrderTime")
                objOrder.vInvoiceOrderBy = vReader("invoiceOrderBy").ToString
                objOrder.vInvoiceOrderTime = vReader("invoiceOrderTime")
                objOrder.vOrderStatus = vReader("orderStatus").ToString
                objOrder.vOrderType = vReader("orderType").ToString
                objOrder.vTax = vReader("tax")
                objOrder.vTaxRate = vReader("taxRate")
                objOrder.vDiscount = vReader("discount")
                objOrder.vDiscountRate = vReader("discountRate")
                objOrder.vTip = vReader("tip")
                objOrder.vTipRate = vReader("tipRate")
                objOrder.vSubTotal = vReader("subTotal")
                objOrder.vTotal = vReader("total")
                objOrder.vChangeAmount = vReader("changeAmount")
                objOrder.vPaidAmount = vReader("paidAmount")
                objOrder.vPaymentType = vReader("paymentType").ToString
                objOrder.vPaymentTypeID = vReader("paymentTypeID").ToString
                objOrder.vRemark = vReader("remark").ToString
                objOrder.vDeliveryFee = vReader("deliveryFee")
                objOrder.vSplitAmount = vReader("splitAmount")
                objOrder.vSplitStatus = vReader("splitStatus")
                objOrder.vGratuity = vReader("gratuity")
                objOrder.vSplitOrderID = vReader("splitOrderID").ToString
                objOrder.vIsAutoSent = vReader("isAutoSent")
                objOrder.vIsDiscountByPercent = vReader("isDiscountbyPercent")
                objOrder.vIsTipByPercent = vReader("isTipByPercent")
                objOrder.vAutoSendTime = vReader("autoSendTime")
                objOrder.vLastUpdateTime = vReader("lastUpdateTime")
                objOrder.vLastAddDishTime = vReader("lastAddDishTime")
                objOrder.vPrintNumReceipt = vReader("printNumReceipt")
                objOrder.vPrintNumTakeout = vReader("printNumTakeout")
                objOrder.vPrintNumKitchen = vReader("printNumkitchen")
                objOrder.vTicketNo = vReader("ticketNo")
                objOrder.vAssignDeliveryEmpId = vReader("assignDeliveryEmpID")
                objOrder.vMiniDeliveryMoney = vReader("miniDeliveryMoney")
                objOrder.vDeliveryChargeFee = vReader("deliveryChargeFee")
                objOrder.vIsAutoTip = vReader("isAutoTip")
                objOrder.vNumberOfGuestForAutoTip = vReader("numberOfGuestForAutoTip")
                objOrder.vAutoTipRate = vReader("autoTipRate")
                objOrder.vIsNoTax = vReader("isNoTax")
                objOrder.vCoupon = vReader("coupon")
                objOrder.vCouponRate = vReader("couponRate")
                objOrder.vCouponID = vReader("couponID")
                objOrder.vRewardID = vReader("rewardID")
                objOrder.vIsAutoSendByDish = vReader("isAutoSendByDish")
                objOrder.vXmlCategory = vReader("xmlCategory")
                objOrder.vIsCouponByPercent = vReader("isCouponByPercent")
                objOrder.vDiscountID = vReader("discountID").ToString
                objOrder.vVipID = vReader("vipID").ToString
                objOrder.vVipDiscount = vReader("vipDiscount")
                objOrder.vVipDiscountRate = vReader("vipDiscountRate")
                objOrder.vIsVipByPercentage = vReader("isVipByPercentage")
                objOrder.vAuthCode = vReader("AuthCode")
                objOrder.vAsOfDay = vReader("asOfDay").ToString
                objOrder.vAsOfTime = vReader("asOfTime").ToString
                objOrder.vTableGroup = vReader("tableGroup").ToString
                objOrder.vTaxID = vReader("taxID").ToString
                objOrder.vTaxRateIfRequestTaxForBar = posCommonApi.valDB(vReader("taxRateIfRequestTaxForBar"), 0)
                objOrder.vRoundOffMoney = posCommonApi.valDB(vReader("roundOffMoney"), 0)
                ' Numeric flag columns become Booleans: 0 gives False and any other value gives
                ' True.
                objOrder.vIsRequestTaxIfOrderFoodInBar = If(posCommonApi.valDB(vReader("isRequestTaxIfOrderFoodInBar"), 0) = 0, False, True)
                objOrder.vOriginalOrderID = vReader("originalOrderID").ToString
                objOrder.vIsRoundOffAmount = If(posCommonApi.valDB(vReader("isRoundOffAmount"), 0) = 0, False, True)
                objOrder.vIsAutoMiscCharge = If(posCommonApi.valDB(vReader("isAutoMiscCharge"), 0) = 0, False, True)
                objOrder.vNumberOfGuestForAutoMiscCharge = CInt(posCommonApi.valDB(vReader("numberOfGuestForAutoMiscCharge"), 0))
                objOrder.vAutoMiscChargeRate = posCommonApi.valDB(vReader("autoMiscChargeRate"), 0)
                objOrder.vDoNotIncludeTaxforMisCharge = If(posCommonApi.valDB(vReader("doNotIncludeTaxforMisCharge"), 0) = 0, False, True)
                objOrder.vMiscCharge = posCommonApi.valDB(vReader("miscCharge"), 0)
                objOrder.vMiscChargeRate = posCommonApi.valDB(vReader("miscChargeRate"), 0)
                objOrder.vIsMiscChargeByPercent = If(posCommonApi.valDB(vReader("isMiscChargeByPercent"), 0) = 0, False, True)
                objOrder.vTableGroup = vReader("tableGroup").ToString
                objOrder.vSurcharge = posCommonApi.valDB(vReader("surcharge"), 0)

                ' A separate customer query runs for every order row while this reader is still
                ' open. A returned customer ID of "-1" marks the whole call as failed. The loop
                ' still continues and adds the order, but the list is discarded at the end.
                customer = getOrderCustomerInfofromDB(objOrder.vOrderID, initIsShowMsg, "")
                If customer.vCustomerID = "-1" Then
                    hasError = True
                Else
                    objOrder.vCustomerInfo = customer
                End If

                objOrders.Add(objOrder)
            End While
            ' The reader is closed only when reading completes; after an exception, only the
            ' connection is closed in Finally.
            vReader.Close()
        Catch ex As Exception
            hasError = True
            ' The error is reported through displayError with the caller's show-message flag, and
            ' the flag is also set so the partial list is dropped.
            displayError(ex, defineVariable.errorType.sql, initIsShowMsg, "", initIsShowMsg)
        Finally
            ' Closing only when the connection started closed leaves an already open connection in
            ' the caller's hands.
            If previousConnectionState = ConnectionState.Closed Then
                vConnection.Close()
            End If

        End Try
        ' Replacing the list on error means an empty result can mean either no matching orders or
        ' a failure; callers cannot tell the two apart from the return value.
        If hasError Then objOrders = New List(Of order)
        Return objOrders
    End Function

#End Region

#Region "CallerId"


    ''' <summary>
    ''' Returns True when at least one callerIDLog row has a phoneStatus equal to the given value.
    ''' All matching rows are read, but only their existence matters.
    ''' </summary>
    Public Function isExistCallerIDLogDB(initID As String) As Boolean
        Dim vConnection As System.Data.Common.DbConnection = DBfactory.CreateConnection
        vConnection.ConnectionString = trnConString
        Dim vCommand As System.Data.Common.DbCommand = vConnection.CreateCommand()
        Dim vReader As System.Data.Common.DbDataReader
        Dim isExist As Boolean = False
        Dim cmdStr As String

        vCommand.Connection = vConnection
        vCommand.CommandType = CommandType.Text

        cmdStr = "SELECT [phoneStatus] FROM [transactionPos].[dbo].[callerIDLog] where phoneStatus = ?"
        cmdParameterAdd("@phoneStatus", DbType.String, initID, vCommand)


        vCommand.CommandText = cmdStr
        Dim previousConnectionState = vConnection.State

        ' Exceptions here are swallowed without a report, so a query failure returns False just as
        ' a missing row does.
        Try
            If vConnection.State = ConnectionState.Closed Then
                vConnection.Open()
            End If
            qualifyParameterDBCommand(vCommand)
            vReader = vCommand.ExecuteReader(CommandBehavior.Default)
            While vReader.Read()
                ' Every matching row sets the same flag, so one row or many gives the same True
                ' result.
                isExist = True
            End While
            vReader.Close()
        Catch ex As Exception
        Finally
            ' As in the order query, the connection is closed only if this method opened it.
            If previousConnectionState = ConnectionState.Closed Then
                vConnection.Close()
            End If
        End Try

        Return isExist
    End Function

    ''' <summary>
    ''' Inserts one callerIDLog row built from the given object. Returns True only when exactly one
    ''' row is affected, and False on any other count or on an error.
    ''' </summary>
    Public Function addCallerIDLogDB(initCallerLog As callerIDLog) As Boolean
        Dim vConnection As System.Data.Common.DbConnection = DBfactory.CreateConnection
        vConnection.ConnectionString = trnConString
        Dim vCommand As System.Data.Common.DbCommand = vConnection.CreateCommand()

        vCommand.Connection = vConnection
        vCommand.CommandType = CommandType.Text

        ' The five markers bind by position to the five parameters added below, so their order
        ' must stay in step with the column list.
        vCommand.CommandText = "INSERT INTO [transactionPos].[dbo].[callerIDLog]([phonelineNo],[phoneNo],[phoneName],[phoneStatus],[PhoneTime])VALUES(?,?,?,?,?)"

        With initCallerLog

            cmdParameterAdd("@phonelineNo", DbType.String, .vPhoneLineNo, vCommand)
            cmdParameterAdd("@phoneNo", DbType.String, .vPhoneNo, vCommand)
            cmdParameterAdd("@phoneName", DbType.String, .vPhoneName, vCommand)
            cmdParameterAdd("@phoneStatus", DbType.String, .vPhoneStatus, vCommand)
            cmdParameterAdd("@PhoneTime", DbType.DateTime, .vPhoneTime, vCommand)

        End With


        Dim previousConnectionState = vConnection.State

        Try
            If vConnection.State = ConnectionState.Closed Then
                vConnection.Open()
            End If
            qualifyParameterDBCommand(vCommand)

            ' Returning from inside Try still runs Finally, so the connection is closed on both
            ' the True and False paths.
            If vCommand.ExecuteNonQuery = 1 Then
                Return True
            Else
                Return False
            End If

        Catch ex As Exception
            Debug.Print(ex.ToString)
            ' Assigning to the function name sets the return value. No Return follows in this
            ' path, so False is what the function gives back once the Finally block has run.
            addCallerIDLogDB = False
            ' Unlike the order query, this call always passes fixed flags to displayError instead
            ' of a caller-supplied show-message option.
            displayError(ex, defineVariable.errorType.sql, False, "", True)
        Finally
            If previousConnectionState = ConnectionState.Closed Then
                vConnection.Close()
            End If
        End Try

    End Function
#End Region



#End Region

End Class

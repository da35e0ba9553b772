' Loads the orders whose check-in time falls within a date range from the transaction database,
' optionally narrowed by order type and status, and returns them sorted by invoice number.
' getGroupOrder builds a parameterized SQL statement one filter at a time and reads each row into
' an order object. For each row it also calls getOrderCustomerInfofromDB to attach customer
' details. If any exception occurs, or any customer lookup returns "-1", the caller gets an empty
' list rather than a partial one.
Imports System.Text
Partial Public Class dbService
    ''' <summary>
    ''' An empty initOrderType or initOrderStatus means that filter is skipped. When
    ''' initDoNotIncludedCloseOrder is True, Paid and Void orders are excluded. The result is empty,
    ''' never Nothing, on failure.
    ''' </summary>
    Public Function getGroupOrder(initStartTime As Date, initStopTime As Date, initOrderType As String, initOrderStatus As String, Optional initDoNotIncludedCloseOrder As Boolean = False) As List(Of order)
        Dim sql As New StringBuilder
        Dim conn As Data.Common.DbConnection = DBfactory.CreateConnection()
        conn.ConnectionString = trnConString
        Dim cmd As Data.Common.DbCommand = conn.CreateCommand
        Dim rs As Data.Common.DbDataReader
        Dim tmpOrder As New order
        Dim errorFlag As Boolean
        Dim orderList As New List(Of order)
        Dim cusInfo As New customerInfo

        cmd.Connection = conn
        cmd.CommandType = CommandType.Text
        ' The ? markers are positional, so the parameters are filled in the order they are added.
        ' Any new filter must append its SQL text and add its parameter together, in the same
        ' branch. BETWEEN includes both endpoints, so orders checked in exactly at initStopTime
        ' are returned.
        sql.Append("SELECT * FROM [transactionPos].[dbo].[order] where checkInTime between ? and ?  ")
        cmdParameterAdd("@checkInTime", Data.DbType.DateTime, initStartTime, cmd)
        cmdParameterAdd("@checkInTime1", Data.DbType.DateTime, initStopTime, cmd)
        If initOrderType <> "" Then
            sql.Append(" and orderType = ? ")
            cmdParameterAdd("@orderType", Data.DbType.String, initOrderType, cmd)
        End If

        If initOrderStatus <> "" Then
            sql.Append(" and orderStatus = ? ")
            cmdParameterAdd("@orderStatus", Data.DbType.String, initOrderStatus, cmd)
        End If
        ' This combines with the status filter above. For example, initOrderStatus = "Paid" with
        ' this flag True gives "orderStatus = 'Paid' and orderStatus <> 'Paid'", which matches no
        ' rows.
        If initDoNotIncludedCloseOrder Then
            sql.Append(" and orderStatus <> ?  and  orderStatus <> ?  ")
            cmdParameterAdd("@orderStatus2", Data.DbType.String, "Paid", cmd)
            cmdParameterAdd("@orderStatus3", Data.DbType.String, "Void", cmd)

        End If
        sql.Append("  order by invoiceNo ASC")
        cmd.CommandText = sql.ToString
        ' The connection's state is captured before opening so that Finally closes it only when
        ' this method was the one that opened it.
        Dim tmpState As ConnectionState = conn.State
        Try
            If conn.State = ConnectionState.Closed Then conn.Open()

            qualifyParameterDBCommand(cmd)
            rs = cmd.ExecuteReader(CommandBehavior.Default)

            ' A new order object is created for each row so that list entries do not share an
            ' instance. Columns read through .ToString turn a NULL into an empty string. CDbl,
            ' CInt, CBool and CDate on a NULL column throw an exception instead, which reaches
            ' Catch and empties the whole result.
            Do While rs.Read
                tmpOrder = New order
                tmpOrder.vOrderID = rs.Item("orderID")
                tmpOrder.vStoreID = rs.Item("storeID").ToString
                ' terminalNo is converted to text first, so a NULL becomes "" and the CInt
                ' conversion then throws.
                tmpOrder.vTerminalNo = CInt(rs.Item("terminalNo").ToString)
                tmpOrder.vCustomerID = rs.Item("customerID").ToString
                tmpOrder.vCustomerFName = rs.Item("customerFName").ToString
                tmpOrder.vCustomerLName = rs.Item("customerLName").ToString
                tmpOrder.vInvoiceNo = CDbl(rs.Item("invoiceNo"))
                tmpOrder.vGuestNo = rs.Item("guestNo")
                tmpOrder.vTables = rs.Item("tables").ToString
                tmpOrder.vCheckInTime = rs.Item("checkInTime")
                tmpOrder.vCheckOutTime = rs.Item("checkOutTime")
                tmpOrder.vInitialOrderBy = rs.Item("initialOrderBy").ToString
                tmpOrder.vInitialOrderTime = rs.Item("initialOrderTime")
                tmpOrder.vModifyOrderBy = rs.Item("modifyOrderBy").ToString
                tmpOrder.vModifyOrderTime = rs.Item("modifyOrderTime")
                tmpOrder.vDeleteOrderBy = rs.Item("deleteOrderBy").ToString
                tmpOrder.vDeleteOrderTime = rs.Item("deleteOrderTime")
                tmpOrder.vInvoiceOrderBy = rs.Item("invoiceOrderBy").ToString
                tmpOrder.vInvoiceOrderTime = rs.Item("invoiceOrderTime")
                tmpOrder.vOrderStatus = rs.Item("orderStatus").ToString
                tmpOrder.vOrderType = rs.Item("orderType").ToString
                tmpOrder.vTax = CDbl(rs.Item("tax"))
                tmpOrder.vTaxRate = CDbl(rs.Item("taxRate"))
                tmpOrder.vDiscount = CDbl(rs.Item("discount"))
                tmpOrder.vDiscountRate = CDbl(rs.Item("discountRate"))
                tmpOrder.vTip = CDbl(rs.Item("tip"))
                tmpOrder.vTipRate = CDbl(rs.Item("tipRate"))
                tmpOrder.vSubTotal = CDbl(rs.Item("subTotal"))
                tmpOrder.vTotal = CDbl(rs.Item("total"))
                tmpOrder.vChangeAmount = CDbl(rs.Item("changeAmount"))
                tmpOrder.vPaidAmount = CDbl(rs.Item("paidAmount"))
                tmpOrder.vPaymentType = rs.Item("paymentType").ToString
                tmpOrder.vPaymentTypeID = rs.Item("paymentTypeID").ToString
                tmpOrder.vRemark = rs.Item("remark").ToString
                tmpOrder.vDeliveryFee = CDbl(rs.Item("deliveryFee"))
                tmpOrder.vSplitAmount = CDbl(rs.Item("splitAmount"))
                tmpOrder.vSplitStatus = CDbl(rs.Item("splitStatus"))
                tmpOrder.vGratuity = CDbl(rs.Item("gratuity"))
                tmpOrder.vSplitOrderID = rs.Item("splitOrderID").ToString
                tmpOrder.vIsAutoSent = CBool(rs.Item("isAutoSent"))
                tmpOrder.vIsDiscountByPercent = CBool(rs.Item("isDiscountbyPercent"))
                tmpOrder.vIsTipByPercent = CBool(rs.Item("isTipByPercent"))
                tmpOrder.vAutoSendTime = CDate(rs.Item("autoSendTime"))
                tmpOrder.vLastUpdateTime = CDate(rs.Item("lastUpdateTime"))
                tmpOrder.vLastAddDishTime = CDate(rs.Item("lastAddDishTime"))
                tmpOrder.vPrintNumReceipt = CInt(rs.Item("printNumReceipt"))
                tmpOrder.vPrintNumTakeout = CInt(rs.Item("printNumTakeout"))
                tmpOrder.vPrintNumKitchen = CInt(rs.Item("printNumkitchen"))
                tmpOrder.vTicketNo = CDbl(rs.Item("ticketNo"))
                tmpOrder.vAssignDeliveryEmpId = rs.Item("assignDeliveryEmpID")
                tmpOrder.vMiniDeliveryMoney = CDbl(rs.Item("miniDeliveryMoney"))
                tmpOrder.vDeliveryChargeFee = CDbl(rs.Item("deliveryChargeFee"))
                tmpOrder.vIsAutoTip = CBool(rs.Item("isAutoTip"))
                tmpOrder.vNumberOfGuestForAutoTip = CInt(rs.Item("numberOfGuestForAutoTip"))
                tmpOrder.vAutoTipRate = CDbl(rs.Item("autoTipRate"))
                tmpOrder.vIsNoTax = CBool(rs.Item("isNoTax"))
                tmpOrder.vCoupon = CDbl(rs.Item("coupon"))
                tmpOrder.vCouponRate = CDbl(rs.Item("couponRate"))
                tmpOrder.vCouponID = rs.Item("couponID")
                tmpOrder.vRewardID = rs.Item("rewardID")
                tmpOrder.vIsAutoSendByDish = CBool(rs.Item("isAutoSendByDish"))
                tmpOrder.vXmlCategory = rs.Item("xmlCategory")
                tmpOrder.vIsCouponByPercent = CBool(rs.Item("isCouponByPercent"))
                tmpOrder.vDiscountID = rs.Item("discountID").ToString
                tmpOrder.vVipID = rs.Item("vipID").ToString
                tmpOrder.vVipDiscount = CDbl(rs.Item("vipDiscount"))
                tmpOrder.vVipDiscountRate = CDbl(rs.Item("vipDiscountRate"))
                tmpOrder.vIsVipByPercentage = CBool(rs.Item("isVipByPercentage"))
                tmpOrder.vAuthCode = rs.Item("AuthCode")
                tmpOrder.vAsOfDay = rs.Item("asOfDay").ToString
                tmpOrder.vAsOfTime = rs.Item("asOfTime").ToString

                ' One extra customer lookup runs per order while the reader is still open. A
                ' returned customer ID of "-1" marks a failed lookup. That order is still added to
                ' the list, but errorFlag later discards the entire list.
                cusInfo = getOrderCustomerInfofromDB(tmpOrder.vOrderID, True, "")
                If cusInfo.vCustomerID = "-1" Then
                    errorFlag = True
                Else
                    tmpOrder.vCustomerInfo = cusInfo
                End If
                orderList.Add(tmpOrder)

            Loop
            rs.Close()

        Catch ex As Exception
            errorFlag = True
            ' The exception is reported here and not rethrown, so callers cannot tell a failure
            ' from a query that found no orders.
            displayError(ex, defineVariable.errorType.sql, True, "", True)

        Finally
            ' The connection is closed only if it was closed on entry, leaving any caller-opened
            ' state as it was.
            If tmpState = ConnectionState.Closed Then conn.Close()

        End Try

        ' The result is all-or-nothing: one failed row or customer lookup replaces every order
        ' already read with an empty list.
        If errorFlag Then
            orderList = New List(Of order)
        End If
        Return orderList

    End Function
End Class

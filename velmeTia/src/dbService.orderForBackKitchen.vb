' Loads one order for the back kitchen, filtered by printer name, into an order object holding its
' header, active dishes with their sub-dishes, a set of deleted dishes and customer info, and
' separately builds and runs a parameterized UPDATE against the restaurant database. The read runs
' three queries in sequence on one connection: order header, non-deleted dishes, then deleted
' dishes. For each dish row it runs a sub-dish query on a second connection while the dish reader
' is still open. Every read query matches printerName as well as the ID, so one order ID can give
' different contents per printer. Any caught exception, or a customer lookup that returns ID "-1",
' makes the read return a new empty order instead of a partly filled one. The update assembles its
' SET and WHERE clauses from parallel name, type and value lists and returns whether any row
' changed.
Imports System.Data.Common

Partial Public Class dbService

#Region "Order Information"

    ''' <summary>
    ''' Get order from database for back kitchen
    ''' </summary>
    ''' <param name="initOrderID">orderID</param>
    ''' <param name="initIsIncludeDeleteDish">True is return deleted dish object in return orders.</param>
    ''' <param name="initIsIncludeDeleteSubDish">True is return deleted subdish object in return orders. False is don't include deleted subdish object in return</param>
    ''' <param name="initIsIncludeAllDeleteDishAndSubDish">True is return all deleted dish object in return orders.</param>
    Function getOrderForBackKitchenDB(ByVal initOrderID As String, _
                           Optional ByVal initIsIncludeDeleteDish As Boolean = False, _
                           Optional ByVal initIsIncludeDeleteSubDish As Boolean = False, _
                           Optional ByVal initIsIncludeAllDeleteDishAndSubDish As Boolean = False, _
                           Optional ByVal initShowMsg As Boolean = True, _
                           Optional ByVal initPrinterName As String = "") As order


        ' Set by every catch block and by a failed customer lookup. Once True, the partly filled
        ' order is thrown away at the end, so the caller gets either the full result or an empty
        ' order.
        Dim isErr As Boolean
        Dim dBConnection As DbConnection = DBfactory.CreateConnection
        dBConnection.ConnectionString = logConString
        Dim cmdDBCommand As DbCommand = dBConnection.CreateCommand

        ' The dish readers stay open while each dish's sub-dishes are queried, so the sub-dish
        ' queries need a connection of their own.
        Dim dBConnectionForSubDish As DbConnection = DBfactory.CreateConnection
        dBConnectionForSubDish.ConnectionString = logConString
        Dim cmdDBCommandForSubDish As DbCommand = dBConnection.CreateCommand
        Dim dtrDataReaderForSubDish As DbDataReader

        ' Filled in stages: header fields, then vDish, then vDeletedDish, then vCustomerInfo.
        Dim mOrders As New order
        Dim mOrderDish As orderDish
        Dim mOrderSubDish As orderSubDish
        Dim mOrderCustomerInfo As New customerInfo

        cmdDBCommand.Connection = dBConnection
        cmdDBCommand.CommandType = CommandType.Text
        cmdDBCommandForSubDish.CommandType = CommandType.Text
        ' This moves the sub-dish command, which was created from the first connection, onto the
        ' second one. That lets the sub-dish reader run while the dish reader on the first
        ' connection is still open.
        cmdDBCommandForSubDish.Connection = dBConnectionForSubDish

        '============ get orders from database ============
        cmdDBCommand.CommandText = "SELECT * FROM [order] WHERE [orderID] =  ? and printerName = ?"
        ' The SQL uses positional "?" markers, so parameters must be added in the same order as
        ' the markers appear; the "@" names are only labels. Here orderID binds to the first
        ' marker and printerName to the second.
        cmdParameterAdd("@orderID", DbType.String, initOrderID, cmdDBCommand)
        cmdParameterAdd("@printerName", DbType.String, initPrinterName, cmdDBCommand)

        Dim dtrDataReader As DbDataReader
        Dim currentState As ConnectionState
        ' The connection was just created, so this records Closed. The Finally block closes it
        ' only if it was closed before this method opened it.
        currentState = dBConnection.State
        Try
            If dBConnection.State = ConnectionState.Closed Then dBConnection.Open()
            qualifyParameterDBCommand(cmdDBCommand)
            dtrDataReader = cmdDBCommand.ExecuteReader(CommandBehavior.Default)
            ' If several rows match both ID and printer, each one overwrites the fields and the
            ' last row read wins. If none match, mOrders keeps its starting values, and the dish
            ' queries below search with its default vOrderID.
            While dtrDataReader.Read

                mOrders.vOrderID = dtrDataReader.Item("orderID")
                ' ToString turns a database null into an empty string. Columns assigned without
                ' ToString or valDB hand their raw value straight to the member.
                mOrders.vStoreID = dtrDataReader.Item("storeID").ToString
                ' terminalNo goes through valDB with -1 as the second argument, while the flag and
                ' amount columns further down pass 0.
                mOrders.vTerminalNo = valDB(dtrDataReader.Item("terminalNo"), -1)
                mOrders.vCustomerID = dtrDataReader.Item("customerID").ToString
                mOrders.vCustomerFName = dtrDataReader.Item("customerFName").ToString
                mOrders.vCustomerLName = dtrDataReader.Item("customerLName").ToString
                mOrders.vInvoiceNo = dtrDataReader.Item("invoiceNo")
                mOrders.vGuestNo = dtrDataReader.Item("guestNo")
                mOrders.vTables = dtrDataReader.Item("tables").ToString
                mOrders.vCheckInTime = dtrDataReader.Item("checkInTime")
                mOrders.vCheckOutTime = dtrDataReader.Item("checkOutTime")
                mOrders.vInitialOrderBy = dtrDataReader.Item("initialOrderBy").ToString
                mOrders.vInitialOrderTime = dtrDataReader.Item("initialOrderTime")
                mOrders.vModifyOrderBy = dtrDataReader.Item("modifyOrderBy").ToString
                mOrders.vModifyOrderTime = dtrDataReader.Item("modifyOrderTime")
                mOrders.vDeleteOrderBy = dtrDataReader.Item("deleteOrderBy").ToString
                mOrders.vDeleteOrderTime = dtrDataReader.Item("deleteOrderTime")
                mOrders.vInvoiceOrderBy = dtrDataReader.Item("invoiceOrderBy").ToString
                mOrders.vInvoiceOrderTime = dtrDataReader.Item("invoiceOrderTime")
                mOrders.vOrderStatus = dtrDataReader.Item("orderStatus").ToString
                mOrders.vOrderType = dtrDataReader.Item("orderType").ToString
                mOrders.vTax = dtrDataReader.Item("tax")
                mOrders.vTaxRate = dtrDataReader.Item("taxRate")
                mOrders.vDiscount = dtrDataReader.Item("discount")
                mOrders.vDiscountRate = dtrDataReader.Item("discountRate")
                mOrders.vTip = dtrDataReader.Item("tip")
                mOrders.vTipRate = dtrDataReader.Item("tipRate")
                mOrders.vSubTotal = dtrDataReader.Item("subTotal")
                mOrders.vTotal = dtrDataReader.Item("total")
                mOrders.vChangeAmount = dtrDataReader.Item("changeAmount")
                mOrders.vPaidAmount = dtrDataReader.Item("paidAmount")
                mOrders.vPaymentType = dtrDataReader.Item("paymentType").ToString
                mOrders.vPaymentTypeID = dtrDataReader.Item("paymentTypeID").ToString
                mOrders.vRemark = dtrDataReader.Item("remark").ToString
                mOrders.vDeliveryFee = dtrDataReader.Item("deliveryFee")
                mOrders.vSplitAmount = dtrDataReader.Item("splitAmount")
                mOrders.vSplitStatus = dtrDataReader.Item("splitStatus")
                mOrders.vGratuity = dtrDataReader.Item("gratuity")
                mOrders.vSplitOrderID = dtrDataReader.Item("splitOrderID").ToString
                mOrders.vIsAutoSent = dtrDataReader.Item("isAutoSent")
                mOrders.vIsDiscountByPercent = dtrDataReader.Item("isDiscountbyPercent")
                mOrders.vIsTipByPercent = dtrDataReader.Item("isTipByPercent")
                mOrders.vAutoSendTime = dtrDataReader.Item("autoSendTime")
                mOrders.vLastUpdateTime = dtrDataReader.Item("lastUpdateTime")
                mOrders.vLastAddDishTime = dtrDataReader.Item("lastAddDishTime")
                mOrders.vPrintNumReceipt = dtrDataReader.Item("printNumReceipt")
                mOrders.vPrintNumTakeout = dtrDataReader.Item("printNumTakeout")
                mOrders.vPrintNumKitchen = dtrDataReader.Item("printNumkitchen")
                mOrders.vTicketNo = dtrDataReader.Item("ticketNo")
                mOrders.vAssignDeliveryEmpId = dtrDataReader.Item("assignDeliveryEmpID")
                mOrders.vMiniDeliveryMoney = dtrDataReader.Item("miniDeliveryMoney")
                mOrders.vDeliveryChargeFee = dtrDataReader.Item("deliveryChargeFee")
                mOrders.vIsAutoTip = dtrDataReader.Item("isAutoTip")
                mOrders.vNumberOfGuestForAutoTip = dtrDataReader.Item("numberOfGuestForAutoTip")
                mOrders.vAutoTipRate = dtrDataReader.Item("autoTipRate")
                mOrders.vIsNoTax = dtrDataReader.Item("isNoTax")
                mOrders.vCoupon = dtrDataReader.Item("coupon")
                mOrders.vCouponRate = dtrDataReader.Item("couponRate")
                mOrders.vCouponID = dtrDataReader.Item("couponID")
                mOrders.vRewardID = dtrDataReader.Item("rewardID")
                mOrders.vIsAutoSendByDish = dtrDataReader.Item("isAutoSendByDish")
                mOrders.vXmlCategory = dtrDataReader.Item("xmlCategory")
                mOrders.vIsCouponByPercent = dtrDataReader.Item("isCouponByPercent")
                mOrders.vDiscountID = dtrDataReader.Item("discountID").ToString
                mOrders.vVipID = dtrDataReader.Item("vipID").ToString
                mOrders.vVipDiscount = dtrDataReader.Item("vipDiscount")
                mOrders.vVipDiscountRate = dtrDataReader.Item("vipDiscountRate")
                mOrders.vIsVipByPercentage = dtrDataReader.Item("isVipByPercentage")
                mOrders.vAuthCode = dtrDataReader.Item("authCode").ToString
                mOrders.vAsOfDay = dtrDataReader.Item("asOfDay").ToString
                mOrders.vAsOfTime = dtrDataReader.Item("asOfTime").ToString
                mOrders.vTableGroup = dtrDataReader.Item("tableGroup").ToString
                mOrders.vTaxID = dtrDataReader.Item("taxID").ToString
                mOrders.vTaxRateIfRequestTaxForBar = valDB(dtrDataReader.Item("taxRateIfRequestTaxForBar"), 0)
                mOrders.vRoundOffMoney = valDB(dtrDataReader.Item("roundOffMoney"), 0)
                mOrders.vIsRequestTaxIfOrderFoodInBar = valDB(dtrDataReader.Item("isRequestTaxIfOrderFoodInBar"), 0)
                mOrders.vKitchenDisplayStatus = valDB(dtrDataReader.Item("kitchenDisplayStatus"), 0)
                mOrders.vOriginalOrderID = dtrDataReader.Item("originalOrderID").ToString
                mOrders.vIsRoundOffAmount = valDB(dtrDataReader.Item("isRoundOffAmount"), 0)
                mOrders.vIsAutoMiscCharge = valDB(dtrDataReader.Item("isAutoMiscCharge"), 0)
                mOrders.vNumberOfGuestForAutoMiscCharge = valDB(dtrDataReader.Item("numberOfGuestForAutoMiscCharge"), 0)
                mOrders.vAutoMiscChargeRate = valDB(dtrDataReader.Item("autoMiscChargeRate"), 0)
                mOrders.vDoNotIncludeTaxforMisCharge = valDB(dtrDataReader.Item("doNotIncludeTaxforMisCharge"), 0)
                mOrders.vMiscCharge = valDB(dtrDataReader.Item("miscCharge"), 0)
                mOrders.vMiscChargeRate = valDB(dtrDataReader.Item("miscChargeRate"), 0)
                mOrders.vIsMiscChargeByPercent = valDB(dtrDataReader.Item("isMiscChargeByPercent"), 0)
                mOrders.vTypeOrder = valDB(dtrDataReader.Item("typeOrder"), 0)
                mOrders.vIsPayByWebOrder = valDB(dtrDataReader.Item("isPayByWebOrder"), 0)
                mOrders.vWebOrderInvoiceNo = valDB(dtrDataReader.Item("webOrderInvoiceNo"), 0)
                mOrders.vWebOrderXmlNote = dtrDataReader.Item("webOrderXmlNote").ToString
                mOrders.vXmlNote = dtrDataReader.Item("xmlNote").ToString
            End While
            dtrDataReader.Close()
            ' Cleared so the next query binds only its own parameters. Otherwise the two header
            ' parameters would stay in front and take the first "?" positions.
            cmdDBCommand.Parameters.Clear()

            '============ get orderDish data from database ============

            cmdDBCommand.CommandText = "SELECT *  FROM [orderDish] WHERE [orderID] =  ?  and [status] <> ? and printerName = ? order by [clickTime] ASC"
            ' Uses the orderID read from the header row, not initOrderID.
            cmdParameterAdd("@orderID1", DbType.String, mOrders.vOrderID, cmdDBCommand)
            cmdParameterAdd("@status", DbType.String, "Deleted", cmdDBCommand)
            cmdParameterAdd("@printerName2", DbType.String, initPrinterName, cmdDBCommand)


            qualifyParameterDBCommand(cmdDBCommand)
            dtrDataReader = cmdDBCommand.ExecuteReader(CommandBehavior.Default)
            While dtrDataReader.Read
                ' A new orderDish for each row, so each entry added to vDish is a separate object
                ' with its own vSubDish list.
                mOrderDish = New orderDish

                mOrderDish.vOrderDishID = dtrDataReader.Item("orderDishID").ToString
                mOrderDish.vOrderID = dtrDataReader.Item("orderID").ToString
                mOrderDish.vQuantity = dtrDataReader.Item("quantity")
                mOrderDish.vItemID = dtrDataReader.Item("itemID").ToString
                mOrderDish.vTables = dtrDataReader.Item("tables").ToString
                mOrderDish.vSize = dtrDataReader.Item("size").ToString
                mOrderDish.vChangeStatus = dtrDataReader.Item("changeStatus").ToString
                mOrderDish.vStatus = dtrDataReader.Item("status").ToString
                mOrderDish.vPrice = dtrDataReader.Item("price")
                mOrderDish.vTaxRate = dtrDataReader.Item("taxRate")
                mOrderDish.vPrintTime = dtrDataReader.Item("printTime")
                mOrderDish.vClickTime = dtrDataReader.Item("clickTime")
                mOrderDish.vModifyBy = dtrDataReader.Item("modifyBy").ToString
                mOrderDish.vAddBy = dtrDataReader.Item("addBy").ToString
                mOrderDish.vDeletedBy = dtrDataReader.Item("deletedBy").ToString
                mOrderDish.vComment = dtrDataReader.Item("comment").ToString
                mOrderDish.vPrintToWhere = dtrDataReader.Item("printToWhere")
                mOrderDish.vType = dtrDataReader.Item("type").ToString
                mOrderDish.vLastQuantity = dtrDataReader.Item("lastQuantity")
                mOrderDish.vPriceChange = dtrDataReader.Item("priceChange")
                mOrderDish.vDeletedStatus = dtrDataReader.Item("deletedStatus")
                mOrderDish.vTaxID = dtrDataReader.Item("taxID").ToString
                mOrderDish.vItemType = valDB(dtrDataReader.Item("itemType"), 0)
                mOrderDish.vIsLiquor = valDB(dtrDataReader.Item("isLiquor"), 0)
                mOrderDish.vCategory = dtrDataReader.Item("category").ToString
                mOrderDish.vKitchenDisplayStatus = valDB(dtrDataReader.Item("kitchenDisplayStatus"), 0)
                mOrderDish.vID = dtrDataReader.Item("ID").ToString
                mOrderDish.vOriginalOrderDishID = dtrDataReader.Item("originalOrderDishID").ToString

                '============ get orderSubDish data from database ============
                cmdDBCommandForSubDish.Parameters.Clear()
                ' The flag chooses whether deleted sub-dishes are returned. The first branch binds
                ' three markers and the second binds two, each in the order its SQL lists them.
                If Not initIsIncludeDeleteSubDish Then
                    cmdDBCommandForSubDish.CommandText = "SELECT * FROM [orderSubDish] WHERE [orderDishID] =  ?  and [status] <> ? and printerName = ? order by [clickTime] ASC "
                    cmdParameterAdd("@orderDishID", DbType.String, mOrderDish.vOrderDishID, cmdDBCommandForSubDish)
                    cmdParameterAdd("@status", DbType.String, "Deleted", cmdDBCommandForSubDish)
                    cmdParameterAdd("@printerName", DbType.String, initPrinterName, cmdDBCommandForSubDish)

                Else
                    cmdDBCommandForSubDish.CommandText = "SELECT * FROM [orderSubDish] WHERE [orderDishID] =  ? and printerName = ? order by [clickTime] ASC "
                    cmdParameterAdd("@orderDishID1", DbType.String, mOrderDish.vOrderDishID, cmdDBCommandForSubDish)
                    cmdParameterAdd("@printerName2", DbType.String, initPrinterName, cmdDBCommandForSubDish)
                End If
                Dim currentStateForSubDish As ConnectionState
                ' The sub-dish connection is closed again in Finally after each dish, so this is
                ' Closed every time, and each dish row opens and closes that connection once.
                currentStateForSubDish = dBConnectionForSubDish.State
                Try
                    If dBConnectionForSubDish.State = ConnectionState.Closed Then dBConnectionForSubDish.Open()
                    qualifyParameterDBCommand(cmdDBCommandForSubDish)
                    dtrDataReaderForSubDish = cmdDBCommandForSubDish.ExecuteReader(CommandBehavior.Default)
                    While dtrDataReaderForSubDish.Read
                        mOrderSubDish = New orderSubDish

                        mOrderSubDish.vOrderSubDishID = dtrDataReaderForSubDish.Item("orderSubDishID").ToString
                        mOrderSubDish.vOrderDishID = dtrDataReaderForSubDish.Item("orderDishID").ToString
                        mOrderSubDish.vQuantity = dtrDataReaderForSubDish.Item("quantity")
                        mOrderSubDish.vItemID = dtrDataReaderForSubDish.Item("itemID").ToString
                        mOrderSubDish.vStatus = dtrDataReaderForSubDish.Item("status").ToString
                        mOrderSubDish.vPrice = dtrDataReaderForSubDish.Item("price")
                        mOrderSubDish.vTaxRate = dtrDataReaderForSubDish.Item("taxRate")
                        mOrderSubDish.vComment = dtrDataReaderForSubDish.Item("comment").ToString
                        mOrderSubDish.vClickTime = dtrDataReaderForSubDish.Item("clickTime")
                        mOrderSubDish.vPrintToWhere = dtrDataReaderForSubDish.Item("printToWhere")
                        mOrderSubDish.vType = dtrDataReaderForSubDish.Item("type")
                        mOrderSubDish.vColor = dtrDataReaderForSubDish.Item("color").ToString
                        mOrderSubDish.vPrefixComment = dtrDataReaderForSubDish.Item("prefixComment").ToString
                        mOrderSubDish.vCookingStyleAction = dtrDataReaderForSubDish.Item("cookingStyleAction")
                        mOrderSubDish.vLastQuantity = dtrDataReaderForSubDish.Item("lastQuantity")
                        mOrderSubDish.vSize = dtrDataReaderForSubDish.Item("size")
                        mOrderSubDish.vPriceChange = dtrDataReaderForSubDish.Item("priceChange")
                        mOrderSubDish.vDeletedStatus = dtrDataReaderForSubDish.Item("deletedStatus")
                        mOrderSubDish.vItemType = valDB(dtrDataReaderForSubDish.Item("itemType"), 0)
                        ' Sub-dish rows are added to the current dish in clickTime order.
                        mOrderDish.vSubDish.Add(mOrderSubDish)
                    End While
                    dtrDataReaderForSubDish.Close()
                    ' The dish is added only after all its sub-dishes were read without error. If
                    ' a sub-dish query fails, this dish is left out, isErr is set, and the loop
                    ' moves on to the next dish row.
                    mOrders.vDish.Add(mOrderDish)
                Catch ex As Exception
                    isErr = True
                    ' The error is reported and handled here so the outer dish reader keeps going.
                    ' The isErr check at the end still discards the whole order.
                    displayError(ex, errorType.sql, initShowMsg, "", initShowMsg)
                Finally
                    If currentStateForSubDish = ConnectionState.Closed Then dBConnectionForSubDish.Close()
                End Try


            End While
            ' Closed before cmdDBCommand runs again on the same connection, which in general
            ' allows only one open reader at a time.
            dtrDataReader.Close()

            cmdDBCommand.Parameters.Clear()

            'get deleted order from database
            If initIsIncludeDeleteDish Then
                If Not initIsIncludeAllDeleteDishAndSubDish Then
                    cmdDBCommand.CommandText = "SELECT *  FROM  [orderDish] WHERE [orderID] =  ?  and [status] = ? and [changeStatus] = ? and printerName = ?  order by [clickTime] ASC"
                    cmdParameterAdd("@orderID3", DbType.String, mOrders.vOrderID, cmdDBCommand)
                    ' Both values are "Deleted": the first marker compares status and the second
                    ' compares changeStatus.
                    cmdParameterAdd("@status4", DbType.String, "Deleted", cmdDBCommand)
                    cmdParameterAdd("@status5", DbType.String, "Deleted", cmdDBCommand)
                    cmdParameterAdd("@printerName6", DbType.String, initPrinterName, cmdDBCommand)
                Else
                    cmdDBCommand.CommandText = "SELECT *  FROM  [orderDish] WHERE [orderID] =  ?  and [status] = ? and printerName = ?  order by [clickTime] ASC"
                    cmdParameterAdd("@orderID7", DbType.String, mOrders.vOrderID, cmdDBCommand)
                    cmdParameterAdd("@status8", DbType.String, "Deleted", cmdDBCommand)
                    cmdParameterAdd("@printerName9", DbType.String, initPrinterName, cmdDBCommand)
                End If
            Else
                ' When initIsIncludeDeleteDish is False, deleted dishes are still read, but only
                ' those whose changeStatus is not "Deleted", and the "all" flag has no effect.
                cmdDBCommand.CommandText = "SELECT *  FROM  [orderDish] WHERE [orderID] =  ?  and [status] = ? and [changeStatus] <> ? and printerName = ?  order by [clickTime] ASC"
                cmdParameterAdd("@orderID10", DbType.String, mOrders.vOrderID, cmdDBCommand)
                cmdParameterAdd("@status11", DbType.String, "Deleted", cmdDBCommand)
                ' Same text as the status value because this marker is the changeStatus
                ' comparison.
                cmdParameterAdd("@status12", DbType.String, "Deleted", cmdDBCommand)
                cmdParameterAdd("@printerName13", DbType.String, initPrinterName, cmdDBCommand)
            End If

            qualifyParameterDBCommand(cmdDBCommand)
            dtrDataReader = cmdDBCommand.ExecuteReader(CommandBehavior.Default)
            While dtrDataReader.Read
                ' Filled the same way as an active dish, but the object goes into vDeletedDish.
                mOrderDish = New orderDish

                mOrderDish.vOrderDishID = dtrDataReader.Item("orderDishID").ToString
                mOrderDish.vOrderID = dtrDataReader.Item("orderID").ToString
                mOrderDish.vQuantity = dtrDataReader.Item("quantity")
                mOrderDish.vItemID = dtrDataReader.Item("itemID").ToString
                mOrderDish.vTables = dtrDataReader.Item("tables").ToString
                mOrderDish.vSize = dtrDataReader.Item("size").ToString
                mOrderDish.vChangeStatus = dtrDataReader.Item("changeStatus").ToString
                mOrderDish.vStatus = dtrDataReader.Item("status").ToString
                mOrderDish.vPrice = dtrDataReader.Item("price")
                mOrderDish.vTaxRate = dtrDataReader.Item("taxRate")
                mOrderDish.vPrintTime = dtrDataReader.Item("printTime")
                mOrderDish.vClickTime = dtrDataReader.Item("clickTime")
                mOrderDish.vModifyBy = dtrDataReader.Item("modifyBy").ToString
                mOrderDish.vAddBy = dtrDataReader.Item("addBy").ToString
                mOrderDish.vDeletedBy = dtrDataReader.Item("deletedBy").ToString
                mOrderDish.vComment = dtrDataReader.Item("comment").ToString
                mOrderDish.vPrintToWhere = dtrDataReader.Item("printToWhere")
                mOrderDish.vType() = dtrDataReader.Item("type").ToString
                mOrderDish.vLastQuantity = dtrDataReader.Item("lastQuantity")
                mOrderDish.vSize = dtrDataReader.Item("size")
                mOrderDish.vPriceChange = dtrDataReader.Item("priceChange")
                mOrderDish.vDeletedStatus = dtrDataReader.Item("deletedStatus")
                mOrderDish.vTaxID = dtrDataReader.Item("taxID").ToString
                mOrderDish.vItemType = valDB(dtrDataReader.Item("itemType"), 0)
                mOrderDish.vIsLiquor = valDB(dtrDataReader.Item("isLiquor"), 0)
                mOrderDish.vCategory = dtrDataReader.Item("category").ToString
                mOrderDish.vID = dtrDataReader.Item("ID").ToString

                ' Sub-dishes of deleted dishes always exclude "Deleted" sub-dishes, whatever
                ' initIsIncludeDeleteSubDish says.
                cmdDBCommandForSubDish.Parameters.Clear()
                cmdDBCommandForSubDish.CommandText = "SELECT * FROM  [orderSubDish] WHERE [orderDishID] =  ?  and [status] <> ? and printerName = ? order by [clickTime] ASC "
                cmdParameterAdd("@orderDishID3", DbType.String, mOrderDish.vOrderDishID, cmdDBCommandForSubDish)
                cmdParameterAdd("@status4", DbType.String, "Deleted", cmdDBCommandForSubDish)
                cmdParameterAdd("@printerName5", DbType.String, initPrinterName, cmdDBCommandForSubDish)

                Dim currentStateForSubDish As ConnectionState
                currentStateForSubDish = dBConnectionForSubDish.State
                Try
                    If dBConnectionForSubDish.State = ConnectionState.Closed Then dBConnectionForSubDish.Open()
                    qualifyParameterDBCommand(cmdDBCommandForSubDish)
                    dtrDataReaderForSubDish = cmdDBCommandForSubDish.ExecuteReader(CommandBehavior.Default)
                    While dtrDataReaderForSubDish.Read
                        mOrderSubDish = New orderSubDish

                        mOrderSubDish.vOrderSubDishID = dtrDataReaderForSubDish.Item("orderSubDishID").ToString
                        mOrderSubDish.vOrderDishID = dtrDataReaderForSubDish.Item("orderDishID").ToString
                        mOrderSubDish.vQuantity = dtrDataReaderForSubDish.Item("quantity")
                        mOrderSubDish.vItemID = dtrDataReaderForSubDish.Item("itemID").ToString
                        mOrderSubDish.vStatus = dtrDataReaderForSubDish.Item("status").ToString
                        mOrderSubDish.vPrice = dtrDataReaderForSubDish.Item("price")
                        mOrderSubDish.vTaxRate = dtrDataReaderForSubDish.Item("taxRate")
                        mOrderSubDish.vComment = dtrDataReaderForSubDish.Item("comment").ToString
                        mOrderSubDish.vClickTime = dtrDataReaderForSubDish.Item("clickTime")
                        mOrderSubDish.vPrintToWhere = dtrDataReaderForSubDish.Item("printToWhere")
                        mOrderSubDish.vType = dtrDataReaderForSubDish.Item("type")
                        mOrderSubDish.vColor = dtrDataReaderForSubDish.Item("color").ToString
                        mOrderSubDish.vPrefixComment = dtrDataReaderForSubDish.Item("prefixComment").ToString
                        mOrderSubDish.vCookingStyleAction = dtrDataReaderForSubDish.Item("cookingStyleAction")
                        mOrderSubDish.vLastQuantity = dtrDataReaderForSubDish.Item("lastQuantity")
                        mOrderSubDish.vSize = dtrDataReaderForSubDish.Item("size")
                        mOrderSubDish.vPriceChange = dtrDataReaderForSubDish.Item("priceChange")
                        mOrderSubDish.vDeletedStatus = dtrDataReaderForSubDish.Item("deletedStatus")
                        mOrderSubDish.vItemType = valDB(dtrDataReaderForSubDish.Item("itemType"), 0)
                        mOrderDish.vSubDish.Add(mOrderSubDish)
                    End While
                    dtrDataReaderForSubDish.Close()
                    ' Added only after its sub-dishes load. On failure the dish is skipped and
                    ' isErr is set, as in the active-dish loop.
                    mOrders.vDeletedDish.Add(mOrderDish)
                Catch ex As Exception
                    isErr = True
                    displayError(ex, errorType.sql, initShowMsg, "", initShowMsg)
                Finally
                    If currentStateForSubDish = ConnectionState.Closed Then dBConnectionForSubDish.Close()
                End Try
            End While
            ' Closes the deleted-dish reader before the connection is released in Finally.
            dtrDataReader.Close()

        Catch ex As Exception
            isErr = True
            ' A failure in the header or dish queries jumps here and skips the remaining queries.
            ' The customer lookup below still runs, and the order is then discarded.
            displayError(ex, errorType.sql, initShowMsg, "", initShowMsg)
        Finally
            ' Closes only a connection this method opened; with a freshly created connection, that
            ' is always the case.
            If currentState = ConnectionState.Closed Then dBConnection.Close()
        End Try

        ' Runs after the first connection is closed, whether or not an error happened. It uses the
        ' header's orderID, the same printer name and the same message flag.
        mOrderCustomerInfo = getOrderCustomerInfoForBackKitchenfromDB(mOrders.vOrderID, initShowMsg, initPrinterName)
        ' A customer ID of "-1" from the lookup is treated as a failure, so the whole order is
        ' discarded. Any other result is attached to the order.
        If mOrderCustomerInfo.vCustomerID = "-1" Then
            isErr = True
        Else
            mOrders.vCustomerInfo = mOrderCustomerInfo
        End If

        ' Any recorded error replaces everything loaded so far with a new order object.
        If isErr Then mOrders = New order
        Return mOrders
    End Function

#End Region

    ''' <summary>
    ''' Update Restaurant DB
    ''' </summary>
    ''' <param name="initCommandText">mySqlCommandText Object</param>
    Function updateRestaurantDB(ByVal initCommandText As mySqlCommandText) As Boolean
        ' Uses rstConString, a different connection string from the logConString used by the read
        ' above.
        Dim dBConnection As DbConnection = DBfactory.CreateConnection
        dBConnection.ConnectionString = rstConString
        Dim cmdDBCommand As DbCommand = dBConnection.CreateCommand

        Dim tmpCommandText As String = ""
        Dim tmpSetFieldText As String = ""
        Dim tmpConditionText As String = ""
        Dim mySqlCommandText As mySqlCommandText

        mySqlCommandText = initCommandText
        ' The database and schema are fixed and only the table name varies. Doubling "]" keeps a
        ' bracket inside the name from ending the bracketed identifier; for example "a]b" becomes
        ' "[a]]b]".
        tmpCommandText = "UPDATE [restaurantPos].[dbo].[" & Replace(mySqlCommandText.vTableName, "]", "]]") & "] SET "
        For i As Integer = 0 To mySqlCommandText.vFieldName.Count - 1
            ' A comma follows every field except the last. The first test covers a single field,
            ' which the second test would also catch. For fields "name" and "price" this builds
            ' "[name] = ? ,[price] = ?".
            If mySqlCommandText.vFieldName.Count - 1 = 0 Or i = mySqlCommandText.vFieldName.Count - 1 Then
                tmpSetFieldText &= "[" & Replace(mySqlCommandText.vFieldName(i), "]", "]]") & "] = ?"
            Else
                tmpSetFieldText &= "[" & Replace(mySqlCommandText.vFieldName(i), "]", "]]") & "] = ? ,"
            End If
            ' The parameter is added in the same loop pass as its marker, so SET parameters bind
            ' in field order. vFieldType and vFieldValue are read at the same index and need at
            ' least as many entries as vFieldName.
            cmdParameterAdd("@" & mySqlCommandText.vFieldName(i), mySqlCommandText.vFieldType(i), mySqlCommandText.vFieldValue(i), cmdDBCommand)
        Next
        ' For IDs "storeID" and "itemID" this builds " where [storeID] = ? and [itemID] = ? ".
        ' With an empty vIDName list, no WHERE clause is produced.
        For i As Integer = 0 To mySqlCommandText.vIDName.Count - 1
            If i = 0 Then
                tmpConditionText &= " where [" & Replace(mySqlCommandText.vIDName(i), "]", "]]") & "] = ? "
            Else
                tmpConditionText &= "and [" & Replace(mySqlCommandText.vIDName(i), "]", "]]") & "] = ? "
            End If
            ' Added after all SET parameters, which matches their markers coming after the SET
            ' markers in the final text. vIDType and vIDValue are indexed in parallel with
            ' vIDName.
            cmdParameterAdd("@" & mySqlCommandText.vIDName(i), mySqlCommandText.vIDType(i), mySqlCommandText.vIDValue(i), cmdDBCommand)
        Next
        ' Only clears the local variable; the object the caller passed in is left unchanged.
        mySqlCommandText = Nothing

        cmdDBCommand.Connection = dBConnection
        cmdDBCommand.CommandType = Data.CommandType.Text
        ' With table "t", fields "a" and "b" and ID "id", the text is "UPDATE
        ' [restaurantPos].[dbo].[t] SET [a] = ? ,[b] = ? where [id] = ? ".
        cmdDBCommand.CommandText = tmpCommandText & tmpSetFieldText & tmpConditionText

        Dim currentState As ConnectionState
        ' Records the connection state so Finally closes only a connection this method opened.
        currentState = dBConnection.State
        Try
            If dBConnection.State = ConnectionState.Closed Then dBConnection.Open()
            qualifyParameterDBCommand(cmdDBCommand)
            ' ExecuteNonQuery returns the number of affected rows, so no matching row gives False.
            ' The Finally block still runs after either Return.
            If cmdDBCommand.ExecuteNonQuery = 0 Then
                Return False
            Else
                Return True
            End If
        Catch ex As Exception
            ' Errors are always shown here. Execution then reaches the end of the function without
            ' a Return, so it returns False, the same as when no row matched.
            displayError(ex, errorType.sql, True, "", True)
        Finally
            If currentState = ConnectionState.Closed Then dBConnection.Close()
        End Try
    End Function
End Class

' Copies an order, with its dishes and sub-dishes, into the order, orderDish and orderSubDish
' tables under IDs from posCommonApi.buildNewID, tagging every copied row with a printer name. It
' also offers three lookups that check whether a row with a given ID and printer name exists. The
' save does all inserts on one command inside one transaction, clearing parameters before each
' insert. The new order ID links each dish row, and each new dish ID links that dish's sub-dish
' rows. After the transaction ends, the customer info is saved through
' saveOrderCustomerKitchenDisplay, keyed by the new order ID.
Imports System.Data.Common
Imports System.Text

Partial Public Class dbService


    ''' <summary>
    ''' Returns True only when no exception reaches the Catch and saveOrderCustomerKitchenDisplay
    ''' returns True. It changes the caller's objects: initOrder.vOriginalOrderID and
    ''' initOrder.vCustomerInfo.vCustomerID are overwritten whether or not the inserts succeed. An
    ''' empty initListOrderDish still inserts the order row and nothing else.
    ''' </summary>
    Public Function saveOrderForKitchenDB(initOrder As order, initListOrderDish As List(Of orderDish), initPrinterName As String) As Boolean
        ' Starts False by default; only the Catch block or a failed customer save sets it to True.
        Dim isError As Boolean
        Dim returnResult As Boolean
        Dim cn As DbConnection = DBfactory.CreateConnection

        cn.ConnectionString = logConString

        Dim cmd As DbCommand = cn.CreateCommand
        Dim trans As DbTransaction
        Dim strPrinterName As String = initPrinterName

        cmd.Connection = cn
        cmd.CommandType = CommandType.Text

        Dim sbSql As New StringBuilder
        ' Records the state before opening, so the Finally block closes the connection only if
        ' this method opened it.
        Dim cnStat As ConnectionState = cn.State
        If cn.State = ConnectionState.Closed Then cn.Open()
        ' One transaction covers the order, dish and sub-dish inserts, so a failure at any point
        ' can undo all of them. The command must carry the transaction, or its executes would not
        ' be part of it.
        trans = cn.BeginTransaction
        cmd.Transaction = trans
        ' This ID becomes the copy's orderID, the orderID of every dish row inserted below, and
        ' finally the customer info's ID.
        Dim strNewID As String = posCommonApi.buildNewID("k", "")
        Dim strNewOrderDishID As String = posCommonApi.buildNewID("k", "")
        ' The source order's own ID is stored before the insert, so the copied row records where
        ' it came from in originalOrderID.
        initOrder.vOriginalOrderID = initOrder.vOrderID
        Try
            'insert new order to database
            cmd.Parameters.Clear()
            ' With ? placeholders the values bind by position, so the cmdParameterAdd calls below
            ' must follow this column list exactly. Adding or removing a column means changing
            ' both the list and the matching call at the same position.
            cmd.CommandText = "INSERT INTO [order]([orderID],[storeID],[terminalNo],[customerID],[customerFName],[customerLName],[invoiceNo],[guestNo],[tables],[checkInTime],[checkOutTime],[initialOrderBy],[initialOrderTime],[modifyOrderBy],[modifyOrderTime],[deleteOrderBy],[deleteOrderTime],[invoiceOrderBy],[invoiceOrderTime],[orderStatus],[orderType],[tax],[taxRate],[discount],[discountRate],[tip],[tipRate],[subTotal],[total],[changeAmount],[paidAmount],[paymentType],[paymentTypeID],[remark],[deliveryFee],[splitAmount],[splitStatus],[gratuity],[splitOrderID],[isAutoSent],[isDiscountbyPercent],[isTipByPercent],[autoSendTime],[lastUpdateTime],[lastAddDishTime],[printNumReceipt],[printNumTakeout],[printNumkitchen],[ticketNo],[assignDeliveryEmpID],[miniDeliveryMoney],[deliveryChargeFee],[isAutoTip],[numberOfGuestForAutoTip],[autoTipRate],[isNoTax],[coupon],[couponRate],[couponID],[rewardID],[isAutoSendByDish],[xmlCategory],[isCouponByPercent],[discountID],[vipID],[vipDiscount],[vipDiscountRate],[isVipByPercentage],[authCode],[asOfDay],[asOfTime],[tableGroup],[taxID],[taxRateIfRequestTaxForBar],[RoundOffMoney],[isRequestTaxIfOrderFoodInBar],[originalOrderID],[isRoundOffAmount],[isAutoMiscCharge],[numberOfGuestForAutoMiscCharge],[autoMiscChargeRate],[doNotIncludeTaxforMisCharge],[miscCharge],[miscChargeRate],[isMiscChargeByPercent],[typeOrder],[isPayByWebOrder],[xmlNote],[webOrderXmlNote],[webOrderInvoiceNo],[ID],[printerName])VALUES(?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?)"
            With initOrder
                cmdParameterAdd("@orderID", DbType.String, strNewID, cmd)
                cmdParameterAdd("@storeID", DbType.String, .vStoreID, cmd)
                cmdParameterAdd("@terminalNo", DbType.String, .vTerminalNo, cmd)
                cmdParameterAdd("@customerID", DbType.String, .vCustomerID, cmd)
                cmdParameterAdd("@customerFName", DbType.String, .vCustomerFName, cmd)
                cmdParameterAdd("@customerLName", DbType.String, .vCustomerLName, cmd)
                cmdParameterAdd("@invoiceNo", DbType.Double, .vInvoiceNo, cmd)
                cmdParameterAdd("@guestNo", DbType.Int32, .vGuestNo, cmd)
                cmdParameterAdd("@tables", DbType.String, .vTables, cmd)
                cmdParameterAdd("@checkInTime", DbType.DateTime, .vCheckInTime, cmd)
                cmdParameterAdd("@checkOutTime", DbType.DateTime, .vCheckOutTime, cmd)
                cmdParameterAdd("@initialOrderBy", DbType.String, .vInitialOrderBy, cmd)
                cmdParameterAdd("@initialOrderTime", DbType.DateTime, .vInitialOrderTime, cmd)
                cmdParameterAdd("@modifyOrderBy", DbType.String, .vModifyOrderBy, cmd)
                cmdParameterAdd("@modifyOrderTime", DbType.DateTime, .vModifyOrderTime, cmd)
                cmdParameterAdd("@deleteOrderBy", DbType.String, .vDeleteOrderBy, cmd)
                cmdParameterAdd("@deleteOrderTime", DbType.DateTime, .vDeleteOrderTime, cmd)
                cmdParameterAdd("@invoiceOrderBy", DbType.String, .vInvoiceOrderBy, cmd)
                cmdParameterAdd("@invoiceOrderTime", DbType.DateTime, .vInvoiceOrderTime, cmd)
                cmdParameterAdd("@orderStatus", DbType.String, .vOrderStatus, cmd)
                cmdParameterAdd("@orderType", DbType.String, .vOrderType, cmd)
                cmdParameterAdd("@tax", DbType.Double, .vTax, cmd)
                cmdParameterAdd("@taxRate", DbType.Double, .vTaxRate, cmd)
                cmdParameterAdd("@discount", DbType.Double, .vDiscount, cmd)
                cmdParameterAdd("@discountRate", DbType.Double, .vDiscountRate, cmd)
                cmdParameterAdd("@tip", DbType.Double, .vTip, cmd)
                cmdParameterAdd("@tipRate", DbType.Double, .vTipRate, cmd)
                cmdParameterAdd("@subTotal", DbType.Double, .vSubTotal, cmd)
                cmdParameterAdd("@total", DbType.Double, .vTotal, cmd)
                cmdParameterAdd("@changeAmount", DbType.Double, .vChangeAmount, cmd)
                cmdParameterAdd("@paidAmount", DbType.Double, .vPaidAmount, cmd)
                cmdParameterAdd("@paymentType", DbType.String, .vPaymentType, cmd)
                cmdParameterAdd("@paymentTypeID", DbType.String, .vPaymentTypeID, cmd)
                cmdParameterAdd("@remark", DbType.String, .vRemark, cmd)
                cmdParameterAdd("@deliveryFee", DbType.Double, .vDeliveryFee, cmd)
                cmdParameterAdd("@splitAmount", DbType.Double, .vSplitAmount, cmd)
                cmdParameterAdd("@splitStatus", DbType.Int32, .vSplitStatus, cmd)
                cmdParameterAdd("@gratuity", DbType.Double, .vGratuity, cmd)
                cmdParameterAdd("@splitOrderID", DbType.String, .vSplitOrderID, cmd)
                cmdParameterAdd("@isAutoSent", DbType.Boolean, .vIsAutoSent, cmd)
                cmdParameterAdd("@isDiscountbyPercent", DbType.Boolean, .vIsDiscountByPercent, cmd)
                cmdParameterAdd("@isTipByPercent", DbType.Boolean, .vIsTipByPercent, cmd)
                cmdParameterAdd("@autoSendTime", DbType.DateTime, .vAutoSendTime, cmd)
                ' lastUpdateTime is not copied from the source order; it is stamped with the time
                ' of this save.
                cmdParameterAdd("@lastUpdateTime", DbType.DateTime, Date.Now, cmd)
                cmdParameterAdd("@lastAddDishTime", DbType.DateTime, .vLastAddDishTime, cmd)
                cmdParameterAdd("@printNumReceipt", DbType.Int32, .vPrintNumReceipt, cmd)
                cmdParameterAdd("@printNumTakeout", DbType.Int32, .vPrintNumTakeout, cmd)
                cmdParameterAdd("@printNumkitchen", DbType.Int32, .vPrintNumKitchen, cmd)
                cmdParameterAdd("@ticketNo", DbType.Double, .vTicketNo, cmd)
                cmdParameterAdd("@assignDeliveryEmpID", DbType.String, .vAssignDeliveryEmpId, cmd)
                cmdParameterAdd("@miniDeliveryMoney", DbType.Double, .vMiniDeliveryMoney, cmd)
                cmdParameterAdd("@deliveryChargeFee", DbType.Double, .vDeliveryChargeFee, cmd)
                cmdParameterAdd("@isAutoTip", DbType.Boolean, .vIsAutoTip, cmd)
                cmdParameterAdd("@numberOfGuestForAutoTip", DbType.Int32, .vNumberOfGuestForAutoTip, cmd)
                cmdParameterAdd("@autoTipRate", DbType.Double, .vAutoTipRate, cmd)
                cmdParameterAdd("@isNoTax", DbType.Boolean, .vIsNoTax, cmd)
                cmdParameterAdd("@coupon", DbType.Double, .vCoupon, cmd)
                cmdParameterAdd("@couponRate", DbType.Double, .vCouponRate, cmd)
                cmdParameterAdd("@couponID", DbType.String, .vCouponID, cmd)
                cmdParameterAdd("@rewardID", DbType.String, .vRewardID, cmd)
                cmdParameterAdd("@isAutoSendByDish", DbType.Boolean, .vIsAutoSendByDish, cmd)
                cmdParameterAdd("@xmlCategory", DbType.String, .vXmlCategory, cmd)
                cmdParameterAdd("@isCouponByPercent", DbType.Boolean, .vIsCouponByPercent, cmd)
                cmdParameterAdd("@discountID", DbType.String, .vDiscountID, cmd)
                cmdParameterAdd("@vipID", DbType.String, .vVipID, cmd)
                cmdParameterAdd("@vipDiscount", DbType.Double, .vVipDiscount, cmd)
                cmdParameterAdd("@vipDiscountRate", DbType.Double, .vVipDiscountRate, cmd)
                cmdParameterAdd("@isVipByPercentage", DbType.Boolean, .vIsVipByPercentage, cmd)
                cmdParameterAdd("@authCode", DbType.String, .vAuthCode, cmd)
                cmdParameterAdd("@asOfDay", DbType.String, .vAsOfDay, cmd)
                cmdParameterAdd("@asOfTime", DbType.String, .vAsOfTime, cmd)
                cmdParameterAdd("@tableGroup", DbType.String, .vTableGroup, cmd)
                cmdParameterAdd("@taxID", DbType.String, .vTaxID, cmd)
                cmdParameterAdd("@taxRateIfRequestTaxForBar", DbType.Double, .vTaxRateIfRequestTaxForBar, cmd)
                cmdParameterAdd("@roundOffMoney", DbType.Double, .vRoundOffMoney, cmd)
                cmdParameterAdd("@isRequestTaxIfOrderFoodInBar", DbType.Boolean, .vIsRequestTaxIfOrderFoodInBar, cmd)
                cmdParameterAdd("@originalOrderID", DbType.String, .vOriginalOrderID, cmd)
                cmdParameterAdd("@isRoundOffAmount", DbType.Boolean, .vIsRoundOffAmount, cmd)
                cmdParameterAdd("@isAutoMiscCharge", DbType.Boolean, .vIsAutoMiscCharge, cmd)
                cmdParameterAdd("@numberOfGuestForAutoMiscCharge", DbType.Int32, .vNumberOfGuestForAutoMiscCharge, cmd)
                cmdParameterAdd("@autoMiscChargeRate", DbType.Double, .vAutoMiscChargeRate, cmd)
                cmdParameterAdd("@doNotIncludeTaxforMisCharge", DbType.Boolean, .vDoNotIncludeTaxforMisCharge, cmd)
                cmdParameterAdd("@miscCharge", DbType.Double, .vMiscCharge, cmd)
                cmdParameterAdd("@miscChargeRate", DbType.Double, .vMiscChargeRate, cmd)
                cmdParameterAdd("@isMiscChargeByPercent", DbType.Boolean, .vIsMiscChargeByPercent, cmd)
                cmdParameterAdd("@typeOrder", DbType.Int32, .vTypeOrder, cmd)
                cmdParameterAdd("@isPayByWebOrder", DbType.Boolean, .vIsPayByWebOrder, cmd)
                cmdParameterAdd("@xmlNote", DbType.String, .vXmlNote, cmd)
                cmdParameterAdd("@webOrderXmlNote", DbType.String, .vWebOrderXmlNote, cmd)
                cmdParameterAdd("@webOrderInvoiceNo", DbType.Double, .vWebOrderInvoiceNo, cmd)
                ' The ID column gets its own value, separate from orderID (strNewID) above.
                cmdParameterAdd("@ID", DbType.String, posCommonApi.buildNewID("k", ""), cmd)
                ' The printer name marks this copy. The isExistIn... lookups below filter on it,
                ' so the same source order can be copied once per printer.
                cmdParameterAdd("@printerName", DbType.String, strPrinterName, cmd)
            End With
            ' Runs on the finished parameter list just before execution, the same as every query
            ' in this class.
            qualifyParameterDBCommand(cmd)
            cmd.ExecuteNonQuery()
            'insert new Order Dish

            For intIndex As Int32 = 0 To initListOrderDish.Count - 1 Step 1
                cmd.Parameters.Clear()
                cmd.Parameters.Clear()
                sbSql = New StringBuilder
                sbSql.AppendLine(" INSERT INTO [dbo].[orderDish]")
                sbSql.AppendLine(" ([ID]")
                sbSql.AppendLine(" ,[orderDishID]")
                sbSql.AppendLine(" ,[orderID]")
                sbSql.AppendLine(" ,[quantity]")
                sbSql.AppendLine(" ,[itemID]")
                sbSql.AppendLine(" ,[tables]")
                sbSql.AppendLine(" ,[size]")
                sbSql.AppendLine(" ,[changeStatus]")
                sbSql.AppendLine(" ,[status]")
                sbSql.AppendLine(" ,[price]")
                sbSql.AppendLine(" ,[taxRate]")
                sbSql.AppendLine(" ,[printTime]")
                sbSql.AppendLine(" ,[clickTime]")
                sbSql.AppendLine(" ,[modifyBy]")
                sbSql.AppendLine(" ,[addBy]")
                sbSql.AppendLine(" ,[deletedBy]")
                sbSql.AppendLine(" ,[comment]")
                sbSql.AppendLine(" ,[printToWhere]")
                sbSql.AppendLine(" ,[type]")
                sbSql.AppendLine(" ,[lastQuantity]")
                sbSql.AppendLine(" ,[category]")
                sbSql.AppendLine(" ,[priceChange]")
                sbSql.AppendLine(" ,[deletedStatus]")
                sbSql.AppendLine(" ,[taxID]")
                sbSql.AppendLine(" ,[itemType]")
                sbSql.AppendLine(" ,[isLiquor]")
                sbSql.AppendLine(" ,[printerName],[requestItemID],[originalOrderDishID])")
                sbSql.AppendLine(" VALUES (?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?)")
                ' Each dish gets a new ID at the start of its loop pass. The sub-dish loop below
                ' reuses it, so sub-dishes attach to this copied dish rather than to the source
                ' dish.
                strNewOrderDishID = posCommonApi.buildNewID("k", "")

                With initListOrderDish(intIndex)
                    cmdParameterAdd("@ID1", DbType.String, posCommonApi.buildNewID("k", ""), cmd)
                    cmdParameterAdd("@orderDishID", DbType.String, strNewOrderDishID, cmd)
                    ' Links the dish row to the order row inserted above, not to the source order.
                    cmdParameterAdd("@orderID2", DbType.String, strNewID, cmd)
                    cmdParameterAdd("@quantity", DbType.Double, .vQuantity, cmd)
                    cmdParameterAdd("@itemID", DbType.String, .vItemID, cmd)
                    cmdParameterAdd("@tables3", DbType.String, .vTables, cmd)
                    cmdParameterAdd("@size", DbType.String, .vSize, cmd)
                    cmdParameterAdd("@changeStatus", DbType.String, .vChangeStatus, cmd)
                    cmdParameterAdd("@status", DbType.String, .vStatus, cmd)
                    cmdParameterAdd("@price", DbType.Double, .vPrice, cmd)
                    cmdParameterAdd("@taxRate4", DbType.Double, .vTaxRate, cmd)
                    cmdParameterAdd("@printTime", DbType.DateTime, .vPrintTime, cmd)
                    cmdParameterAdd("@clickTime", DbType.DateTime, .vClickTime, cmd)
                    cmdParameterAdd("@modifyBy", DbType.String, .vModifyBy, cmd)
                    cmdParameterAdd("@addBy", DbType.String, .vAddBy, cmd)
                    cmdParameterAdd("@deletedBy", DbType.String, .vDeletedBy, cmd)
                    cmdParameterAdd("@comment", DbType.String, .vComment, cmd)
                    cmdParameterAdd("@printToWhere", DbType.Int32, .vPrintToWhere, cmd)
                    cmdParameterAdd("@type", DbType.Int32, .vType, cmd)
                    cmdParameterAdd("@lastQuantity", DbType.Double, .vLastQuantity, cmd)
                    cmdParameterAdd("@category", DbType.String, .vCategory, cmd)
                    cmdParameterAdd("@priceChange", DbType.Int32, .vPriceChange, cmd)
                    cmdParameterAdd("@deletedStatus", DbType.Int32, .vDeletedStatus, cmd)
                    cmdParameterAdd("@taxID5", DbType.String, .vTaxID, cmd)
                    cmdParameterAdd("@itemType", DbType.Int32, .vItemType, cmd)
                    cmdParameterAdd("@isLiquor", DbType.Boolean, .vIsLiquor, cmd)

                    cmdParameterAdd("@printerName6", DbType.String, strPrinterName, cmd)
                    cmdParameterAdd("@requestItemID", DbType.String, .vRequestItemID, cmd)
                    ' Mirrors the order's originalOrderID: the source dish's own vOrderDishID is
                    ' kept as a back-reference.
                    cmdParameterAdd("@originalOrderDishID", DbType.String, .vOrderDishID, cmd)
                End With

                ' CommandText is set after the parameters are added. That is fine, because both
                ' are in place before ExecuteNonQuery.
                cmd.CommandText = sbSql.ToString
                qualifyParameterDBCommand(cmd)
                cmd.ExecuteNonQuery()
                ' Inside this block, .Item(intIndex) is the dish just inserted, and
                ' .Item(intIndex).vSubDish(intIndex2) is its current sub-dish.
                With initListOrderDish

                    'insert into ordersubDish

                    cmd.Parameters.Clear()
                    ' Runs zero times when the dish has no sub-dishes. If vSubDish is Nothing,
                    ' .Count throws, and the Catch rolls back the whole order.
                    For intIndex2 As Int32 = 0 To initListOrderDish(intIndex).vSubDish.Count - 1 Step 1
                        cmd.Parameters.Clear()
                        cmd.CommandText = "INSERT INTO [orderSubDish]([orderSubDishID],[orderDishID],[quantity],[itemID],[status],[price],[taxRate],[comment],[clickTime],[printToWhere],[type],[color],[prefixComment],[cookingStyleAction],[lastQuantity],[priceChange],[deletedStatus],[taxID],[itemType],[ID],[printerName])VALUES(?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?)"

                        cmdParameterAdd("@orderSubDishID", DbType.String, posCommonApi.buildNewID("k", ""), cmd)
                        ' Uses the new dish ID from this loop pass, so every sub-dish row of dish
                        ' N points at the copy of dish N.
                        cmdParameterAdd("@orderDishID7", DbType.String, strNewOrderDishID, cmd)
                        cmdParameterAdd("@quantity8", DbType.Double, .Item(intIndex).vSubDish(intIndex2).vQuantity, cmd)
                        cmdParameterAdd("@itemID9", DbType.String, .Item(intIndex).vSubDish(intIndex2).vItemID, cmd)
                        cmdParameterAdd("@status10", DbType.String, .Item(intIndex).vSubDish(intIndex2).vStatus, cmd)
                        cmdParameterAdd("@price11", DbType.Double, .Item(intIndex).vSubDish(intIndex2).vPrice, cmd)
                        cmdParameterAdd("@taxRate12", DbType.Double, .Item(intIndex).vSubDish(intIndex2).vTaxRate, cmd)
                        cmdParameterAdd("@comment13", DbType.String, .Item(intIndex).vSubDish(intIndex2).vComment, cmd)
                        cmdParameterAdd("@clickTime14", DbType.DateTime, .Item(intIndex).vSubDish(intIndex2).vClickTime, cmd)
                        cmdParameterAdd("@printToWhere15", DbType.Int32, .Item(intIndex).vSubDish(intIndex2).vPrintToWhere, cmd)
                        cmdParameterAdd("@type16", DbType.Int32, .Item(intIndex).vSubDish(intIndex2).vType, cmd)
                        cmdParameterAdd("@color", DbType.String, .Item(intIndex).vSubDish(intIndex2).vColor, cmd)
                        cmdParameterAdd("@prefixComment", DbType.String, .Item(intIndex).vSubDish(intIndex2).vPrefixComment, cmd)
                        cmdParameterAdd("@cookingStyleAction", DbType.Int32, .Item(intIndex).vSubDish(intIndex2).vCookingStyleAction, cmd)
                        cmdParameterAdd("@lastQuantity17", DbType.Double, .Item(intIndex).vSubDish(intIndex2).vLastQuantity, cmd)
                        cmdParameterAdd("@priceChange18", DbType.Int32, .Item(intIndex).vSubDish(intIndex2).vPriceChange, cmd)
                        cmdParameterAdd("@deletedStatus19", DbType.Int32, .Item(intIndex).vSubDish(intIndex2).vDeletedStatus, cmd)
                        ' taxID and itemType come from the parent dish (.Item(intIndex)), not from
                        ' the sub-dish. Every sub-dish row therefore gets its dish's values for
                        ' these two columns.
                        cmdParameterAdd("@taxID20", DbType.String, .Item(intIndex).vTaxID, cmd)
                        cmdParameterAdd("@itemType21", DbType.Int32, .Item(intIndex).vItemType, cmd)
                        ' Like the order's ID column, the sub-dish ID column gets a different new
                        ' value from orderSubDishID.
                        cmdParameterAdd("@ID22", DbType.String, posCommonApi.buildNewID("k", ""), cmd)
                        cmdParameterAdd("@printerName23", DbType.String, strPrinterName, cmd)

                        qualifyParameterDBCommand(cmd)
                        cmd.ExecuteNonQuery()
                    Next
                End With
            Next 'order dish

            ' Commits only after every order, dish and sub-dish insert has run without an
            ' exception.
            trans.Commit()


        Catch ex As Exception
            ' Any exception from an insert lands here. Rollback discards all rows written in this
            ' call, and the method then reports failure through isError.
            isError = True
            trans.Rollback()
            displayError(ex, defineVariable.errorType.sql, False, "", True)


        Finally
            ' Closes only a connection this method opened; one that was already open stays open
            ' for its owner.
            If cnStat = ConnectionState.Closed Then cn.Close()
        End Try

        ' Runs after the transaction has committed or rolled back, and outside it. The customer
        ' info is keyed by the new order ID and saved even when the order inserts were rolled
        ' back.
        initOrder.vCustomerInfo.vCustomerID = strNewID
        ' For example, if the inserts commit but this call returns False, the method returns False
        ' while the order, dish and sub-dish rows stay committed.
        If saveOrderCustomerKitchenDisplay(initOrder.vCustomerInfo, initPrinterName) = False Then
            isError = True
        End If
        ' isError is True after a rollback or a failed customer save, so the result is True only
        ' when neither happened.
        returnResult = Not isError
        Return returnResult


    End Function


    ''' <summary>
    ''' Returns True when the order table holds a row with this orderID and printer name. It returns
    ''' False when there is none, or when an exception occurs before any row is read. The same
    ''' orderID saved under another printer name counts as absent.
    ''' </summary>
    Public Function isExistInOrderKitchenDisplay(ByVal initOrderID As String, ByVal initPrinterName As String) As Boolean
        Dim cn As DbConnection = DBfactory.CreateConnection
        cn.ConnectionString = logConString
        Dim cmd As DbCommand = cn.CreateCommand
        Dim dr As DbDataReader
        Dim initOrder As New order
        cmd.Connection = cn
        cmd.CommandType = CommandType.Text
        ' Both conditions must match. This check pairs with the printerName written by
        ' saveOrderForKitchenDB.
        cmd.CommandText = "SELECT orderID FROM [order] WHERE [orderID] =  ? and printerName = ? "
        cmdParameterAdd("@orderID", DbType.String, initOrderID, cmd)
        cmdParameterAdd("@printerName", DbType.String, initPrinterName, cmd)
        ' As in the save, the initial state decides whether Finally closes the connection.
        Dim cs As ConnectionState = cn.State
        Try
            If cn.State = ConnectionState.Closed Then cn.Open()

            qualifyParameterDBCommand(cmd)
            dr = cmd.ExecuteReader(CommandBehavior.Default)
            ' Every row read sets the result to True, so one matching row is enough. With no rows,
            ' the function keeps its default False.
            While dr.Read
                isExistInOrderKitchenDisplay = True
            End While
            dr.Close()

        Catch ex As Exception
            ' The error is reported and the function falls through with whatever value it has so
            ' far, normally False.
            displayError(ex, defineVariable.errorType.sql, True, "", True)

        Finally
            If cs = ConnectionState.Closed Then cn.Close()
        End Try
    End Function
    ''' <summary>
    ''' Same check as isExistInOrderKitchenDisplay but on orderDish: it is True only when a row has
    ''' this orderDishID and printer name. The copies made by saveOrderForKitchenDB carry the new
    ''' orderDishID, while the source dish ID is kept in originalOrderDishID, a column this query
    ''' does not search.
    ''' </summary>
    Public Function isExistInOrderDishKitchenDisplay(ByVal initOrderDishID As String, ByVal initPrinterName As String) As Boolean
        Dim cn As DbConnection = DBfactory.CreateConnection
        cn.ConnectionString = logConString
        Dim cmd As DbCommand = cn.CreateCommand
        Dim dr As DbDataReader
        Dim initOrder As New order
        cmd.Connection = cn
        cmd.CommandType = CommandType.Text
        ' Filters on orderDishID and printerName together, matching the values bound by the dish
        ' insert in the save.
        cmd.CommandText = "SELECT orderDishID from [orderDish] WHERE [orderDishID] =  ? and printerName = ?"
        cmdParameterAdd("@orderDishID", DbType.String, initOrderDishID, cmd)
        cmdParameterAdd("@printerName", DbType.String, initPrinterName, cmd)
        Dim cs As ConnectionState = cn.State
        Try
            If cn.State = ConnectionState.Closed Then cn.Open()

            qualifyParameterDBCommand(cmd)
            dr = cmd.ExecuteReader(CommandBehavior.Default)
            ' One matching row is enough to return True; otherwise the default False stands.
            While dr.Read
                isExistInOrderDishKitchenDisplay = True

            End While
            dr.Close()

        Catch ex As Exception
            ' On an exception the result stays at its value so far, normally False, after the
            ' error is reported.
            displayError(ex, defineVariable.errorType.sql, True, "", True)

        Finally
            If cs = ConnectionState.Closed Then cn.Close()
        End Try
    End Function


    ''' <summary>
    ''' Same check on orderSubDish: it is True only when a row has this orderSubDishID and printer
    ''' name. Sub-dish copies receive new orderSubDishID values from posCommonApi.buildNewID, so
    ''' this lookup matches copied rows by their new IDs.
    ''' </summary>
    Public Function isExistInOrderSubDishKitchenDisplay(ByVal initOrderSubDishID As String, ByVal initPrinterName As String) As Boolean
        Dim cn As DbConnection = DBfactory.CreateConnection
        cn.ConnectionString = logConString
        Dim cmd As DbCommand = cn.CreateCommand
        Dim dr As DbDataReader
        Dim initOrder As New order
        cmd.Connection = cn
        cmd.CommandType = CommandType.Text
        ' Both orderSubDishID and printerName must match, as written by the sub-dish insert in the
        ' save.
        cmd.CommandText = "SELECT [orderSubDishID] FROM [orderSubDish] WHERE  [orderSubDishID] = ?  and printerName = ?"
        cmdParameterAdd("@orderSubDishID", DbType.String, initOrderSubDishID, cmd)
        cmdParameterAdd("@printerName", DbType.String, initPrinterName, cmd)
        Dim cs As ConnectionState = cn.State
        Try
            If cn.State = ConnectionState.Closed Then cn.Open()

            qualifyParameterDBCommand(cmd)
            dr = cmd.ExecuteReader(CommandBehavior.Default)
            ' Any row read sets the result to True; a query with no rows leaves it False.
            While dr.Read
                isExistInOrderSubDishKitchenDisplay = True

            End While
            dr.Close()

        Catch ex As Exception
            ' Unlike the two lookups above, this one forces False on error, even if a row was
            ' already read before the exception.
            isExistInOrderSubDishKitchenDisplay = False
            displayError(ex, defineVariable.errorType.sql, True, "", True)


        Finally
            ' Closes only a connection this method opened.
            If cs = ConnectionState.Closed Then cn.Close()
        End Try
    End Function

End Class

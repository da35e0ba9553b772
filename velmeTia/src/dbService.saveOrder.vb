Imports System.Data.Common

Partial Public Class dbService

    ''' <param name="initDoNotUseSerializeObject">If True do not insert seiralize object in order object, Vice version</param>
    Public Function saveOrderDB(ByRef initOrder As order, Optional initDoNotUseSerializeObject As Boolean = False, Optional initConString As String = "") As Boolean
        ' Saves initOrder to the database in one transaction. It writes the order row, then each
        ' dish followed by its modifiers, then the deleted dishes, then the deleted modifiers.
        ' Each row is updated if it already exists and inserted otherwise. The customer details
        ' are saved afterwards, outside that transaction. The method returns True only if the
        ' transaction committed and saveOrderCustomer returned True. The caller's order object is
        ' changed along the way: cancelled items that were never saved may be dropped from its
        ' deleted lists, its saved flags may be set, and vSerializeOrder may be rewritten.
        Dim isError As Boolean = False
        ' These two lists gather the items that the serialization block switches from False to
        ' True. Live and deleted dishes go in the first list and modifiers in the second.
        Dim tmpNewlyFlaggedDish As New List(Of orderDish)
        Dim tmpNewlyFlaggedSubDish As New List(Of orderSubDish)

        ' An empty string, which is also the default, means trnConString is used. This resolved
        ' value is also what the existence checks and saveOrderCustomer receive.
        If initConString = "" Then
            initConString = trnConString
        End If

        ' The restaurant-wide setting takes precedence over initDoNotUseSerializeObject. When
        ' vDoNotUseSerialObject is True, none of this block runs. vSerializeOrder keeps whatever
        ' text it already holds and is written to the database unchanged. The deleted lists are
        ' not pruned, so cancelled items that were never saved are still written below as deleted
        ' rows. No vIsSavedInDB flag is touched.
        If restaurant.vDoNotUseSerialObject = False Then
            ' The order is pruned, flagged and serialized only when both the restaurant setting
            ' and initDoNotUseSerializeObject are False. With initDoNotUseSerializeObject True,
            ' the stored snapshot is blanked instead.
            If initDoNotUseSerializeObject = False Then
                ' Any exception in this block is swallowed and the database save carries on. What
                ' state it leaves depends on where it stopped. A failure in the flag loops leaves
                ' vSerializeOrder unchanged. A failure inside SerializeAnObject leaves it empty.
                Try

                    'Remove all cancel first. and save flag is not saving deleted Obj in the DB.
                    Try
                        ' Matches are collected first and removed in a separate loop. Removing
                        ' from vDeletedDish while stepping through it by index would shift the
                        ' later items, so entries would be skipped or the index would run past the
                        ' end.
                        Dim tmpDeleteDishList As New List(Of orderDish)
                        For i = 0 To initOrder.vDeletedDish.Count - 1
                            ' A deleted dish is dropped only if all three conditions hold: its
                            ' status is "Deleted", its deletedStatus is 0, and it was never saved.
                            ' Dropping it keeps it out of both the serialized order and the
                            ' deleted-dish insert further down. A deleted dish that was saved
                            ' before stays in the list, so its existing row is updated to the
                            ' deleted state. VB's And evaluates every operand, so each item is
                            ' read for all three tests even when the first one fails.
                            If initOrder.vDeletedDish(i).vStatus = "Deleted" And initOrder.vDeletedDish(i).vDeletedStatus = 0 And initOrder.vDeletedDish(i).vIsSavedInDB = False Then
                                tmpDeleteDishList.Add(initOrder.vDeletedDish(i))
                            End If
                        Next
                        ' List.Remove takes out the first matching occurrence. An object listed
                        ' twice in vDeletedDish is collected twice, so both copies are removed.
                        For Each tmpDeletedDish In tmpDeleteDishList
                            initOrder.vDeletedDish.Remove(tmpDeletedDish)
                        Next
                    Catch ex As Exception

                    End Try

                    ' The same pruning is applied to modifiers, in its own Try so that a failure
                    ' with the dishes does not stop this step, and the reverse. A deleted modifier
                    ' with no row would be skipped at write time anyway, since deleted modifiers
                    ' are never inserted. Pruning it here also keeps it out of the serialized
                    ' order.
                    Try
                        Dim tmpDeleteSubDishList As New List(Of orderSubDish)
                        For i = 0 To initOrder.vDeletedSubDish.Count - 1
                            If initOrder.vDeletedSubDish(i).vStatus = "Deleted" And initOrder.vDeletedSubDish(i).vDeletedStatus = 0 And initOrder.vDeletedSubDish(i).vIsSavedInDB = False Then
                                tmpDeleteSubDishList.Add(initOrder.vDeletedSubDish(i))
                            End If
                        Next
                        For Each tmpDeleteSubDish In tmpDeleteSubDishList
                            initOrder.vDeletedSubDish.Remove(tmpDeleteSubDish)
                        Next
                    Catch ex As Exception

                    End Try

                    ' Every remaining dish, modifier and deleted item is marked as saved before
                    ' anything is written, so the serialized snapshot records them as saved. Flags
                    ' turned on here are turned off again if the transaction below rolls back. They are set only
                    ' on this path: with serialization turned off, this method never changes
                    ' vIsSavedInDB. A failure in these loops jumps to the outer Catch, which skips
                    ' serialization and leaves vSerializeOrder as it was.
                    For Each tmpDish In initOrder.vDish
                        ' The test must come before the assignment. Checked after the flag is set,
                        ' it would always see True and record nothing for rollback.
                        If tmpDish.vIsSavedInDB = False Then tmpNewlyFlaggedDish.Add(tmpDish)
                        tmpDish.vIsSavedInDB = True
                        ' Modifiers are walked for every live dish, including dishes saved
                        ' earlier. A new modifier on an old dish is therefore flagged and recorded
                        ' as well.
                        For Each tmpSubDish In tmpDish.vSubDish
                            If tmpSubDish.vIsSavedInDB = False Then tmpNewlyFlaggedSubDish.Add(tmpSubDish)
                            tmpSubDish.vIsSavedInDB = True
                        Next
                    Next
                    ' At this point vDeletedDish holds only the deleted dishes that survived the
                    ' filter above. These are exactly the ones written as deleted rows later in
                    ' the transaction.
                    For Each tmpDeletedDish In initOrder.vDeletedDish
                        If tmpDeletedDish.vIsSavedInDB = False Then tmpNewlyFlaggedDish.Add(tmpDeletedDish)
                        tmpDeletedDish.vIsSavedInDB = True
                    Next
                    For Each tmpDeletedSubDish In initOrder.vDeletedSubDish
                        If tmpDeletedSubDish.vIsSavedInDB = False Then tmpNewlyFlaggedSubDish.Add(tmpDeletedSubDish)
                        tmpDeletedSubDish.vIsSavedInDB = True
                    Next
                    'Serialize order
                    initOrder.vSerializeOrder = ""
                    ' vSerializeOrder is blanked just before this call. If SerializeAnObject
                    ' throws, the field is left empty rather than holding an older snapshot, and
                    ' that empty value is what gets saved. If the serializer writes this field,
                    ' the previous snapshot is also not nested inside the new one.
                    initOrder.vSerializeOrder = SerializeAnObject(initOrder)
                Catch ex As Exception

                End Try
            Else
                ' The caller asked for no snapshot, so the serializeOrder column is saved empty.
                ' The deleted lists and saved flags are left exactly as they came in.
                initOrder.vSerializeOrder = ""
            End If
        End If

        ' A new connection is created from DBfactory on every call. The single command made here
        ' serves every statement in this method.
        Dim sqlConnect As DbConnection = DBfactory.CreateConnection
        sqlConnect.ConnectionString = initConString
        ' CreateCommand already ties the command to sqlConnect, and the next line sets the same
        ' connection explicitly.
        Dim sqlComamnd As DbCommand = sqlConnect.CreateCommand
        sqlComamnd.Connection = sqlConnect
        ' Every statement below is plain SQL text with positional ? placeholders.
        sqlComamnd.CommandType = CommandType.Text
        ' Only a positive setting is applied. Zero, which in ADO.NET means waiting indefinitely,
        ' and negative values both leave the provider's default timeout in place.
        If rstTerminalInfo.vSqlCommandTimeOut > 0 Then
            sqlComamnd.CommandTimeout = rstTerminalInfo.vSqlCommandTimeOut
        End If

        ' The state is read before opening, so that Finally closes the connection only if this
        ' method opened it.
        Dim oldState As ConnectionState = sqlConnect.State
        If sqlConnect.State = ConnectionState.Closed Then
            ' A connection freshly created by the factory starts closed, so it is normally opened
            ' here and closed again in Finally.
            sqlConnect.Open()
        End If
        ' Every statement for the order, dishes and modifiers runs in this one transaction. A
        ' failure at any step therefore rolls all of them back together, and the database never
        ' holds half an order from this call.
        Dim sqlTransaction As DbTransaction = sqlConnect.BeginTransaction()
        ' The shared command must carry the transaction. ADO.NET providers reject a command on a
        ' connection with a pending transaction if the command is not enlisted in it.
        sqlComamnd.Transaction = sqlTransaction

        ' The connection is opened and the transaction begun before this Try. An exception from
        ' either goes straight to the caller, not to the Catch below.
        Try
            ' This check decides between UPDATE and INSERT for the order row. It is given the
            ' connection string, not this connection or transaction.
            If isExistInOrder(initOrder.vOrderID, initConString, -1) = True Then

                ' Parameters are cleared before each statement because one command object is
                ' reused for every row this method writes.
                sqlComamnd.Parameters.Clear()
                ' The placeholders are positional ? marks, so the parameters added below must
                ' follow this column order exactly. The final ? belongs to the WHERE clause.
                ' orderID is also set to its own value, which leaves the key unchanged.
                sqlComamnd.CommandText = "UPDATE [order] SET [orderID] = ? ," _
                                    & "[storeID] =? ," _
                                    & "[terminalNo] = ? ," _
                                    & "[customerID] = ? ," _
                                    & "[customerFName] = ? ," _
                                    & "[customerLName] =? ," _
                                    & "[invoiceNo] = ? ," _
                                    & "[guestNo] = ? ," _
                                    & "[tables] = ? ," _
                                    & "[checkInTime] = ? ," _
                                    & "[checkOutTime] = ? ," _
                                    & "[initialOrderBy] = ? ," _
                                    & "[initialOrderTime] = ? ," _
                                    & "[modifyOrderBy] = ? ," _
                                    & "[modifyOrderTime] = ? ," _
                                    & "[deleteOrderBy] = ? ," _
                                    & "[deleteOrderTime] = ? ," _
                                    & "[invoiceOrderBy] = ? ," _
                                    & "[invoiceOrderTime] = ? ," _
                                    & "[orderStatus] = ? ," _
                                    & "[orderType] = ? ," _
                                    & "[tax] = ? ," _
                                    & "[taxRate] = ? ," _
                                    & "[discount] = ? ," _
                                    & "[discountRate] = ? ," _
                                    & "[tip] = ? ," _
                                    & "[tipRate] = ? ," _
                                    & "[subTotal] = ? ," _
                                    & "[total] = ? ," _
                                    & "[changeAmount] = ? ," _
                                    & "[paidAmount] = ? ," _
                                    & "[paymentType] = ? ," _
                                    & "[paymentTypeID] = ? ," _
                                    & "[remark] = ? ," _
                                    & "[deliveryFee] = ? ," _
                                    & "[splitAmount] = ? ," _
                                    & "[splitStatus] = ? ," _
                                    & "[gratuity] = ? ," _
                                    & "[splitOrderID] = ? ," _
                                    & "[isAutoSent]= ? ," _
                                    & "[isDiscountbyPercent] = ?  ," _
                                    & "[isTipByPercent] = ?  ," _
                                    & "[autoSendTime] = ? ," _
                                    & "[lastUpdateTime] = ? ," _
                                    & "[lastAddDishTime] = ? ," _
                                    & "[printNumReceipt] = ? ," _
                                    & "[printNumTakeout] = ? ," _
                                    & "[printNumkitchen] = ? ," _
                                    & "[ticketNo] = ? ," _
                                    & "[assignDeliveryEmpID] =?  ," _
                                    & "[miniDeliveryMoney] = ? ," _
                                    & "[deliveryChargeFee] = ?," _
                                    & "[isAutoTip] = ?," _
                                    & "[numberOfGuestForAutoTip] = ? ," _
                                    & "[autoTipRate] = ?," _
                                    & "[isNoTax] = ? ," _
                                    & "[coupon] = ?," _
                                    & "[couponRate] = ? ," _
                                    & "[couponID] = ? ," _
                                    & "[rewardID] = ? ," _
                                    & "[isAutoSendByDish] = ?," _
                                    & "[xmlCategory] = ? ," _
                                    & "[isCouponByPercent] = ?," _
                                    & "[discountID] = ? ," _
                                    & "[vipID] = ? ," _
                                    & "[vipDiscount] = ? ," _
                                    & "[vipDiscountRate] = ? ," _
                                    & "[isVipByPercentage] = ? ," _
                                    & "[authCode] = ? ," _
                                    & "[asOfDay] = ? ," _
                                    & "[asOfTime] = ? ," _
                                    & "[tableGroup] = ? ," _
                                    & "[taxID] = ? ," _
                                    & "[taxRateIfRequestTaxForBar] = ? ," _
                                    & "[RoundOffMoney] = ? ," _
                                    & "[isRequestTaxIfOrderFoodInBar] = ?," _
                                    & "[originalOrderID] = ? ," _
                                    & "[isRoundOffAmount]=?," _
                                    & "[isAutoMiscCharge]=?," _
                                    & "[numberOfGuestForAutoMiscCharge]=?," _
                                    & "[autoMiscChargeRate]=?," _
                                    & "[doNotIncludeTaxforMisCharge]=?," _
                                    & "[miscCharge]=?," _
                                    & "[miscChargeRate]=?," _
                                    & "[isMiscChargeByPercent]=?," _
                                    & "[typeOrder]=?," _
                                    & "[isPayByWebOrder] = ?," _
                                    & "[xmlNote] = ?," _
                                    & "[webOrderXmlNote] = ? ," _
                                    & "[webOrderInvoiceNo] = ?," _
                                    & "doNotIncludedTaxForDeliveryFee = ? ," _
                                    & "[depositAmount]=?," _
                                    & "[isClosedOrder]=?," _
                                    & "[serializeOrder]=? ," _
                                    & "[secondInitialOrderBy] = ? ," _
                                    & "[isAllDiscountAfterTax] = ?," _
                                    & "[totalItemDiscount] =?, " _
                                    & "[isAfterTaxCouponDisc] = ?," _
                                    & "originalTotal = ?, " _
                                    & "useOriginalTotalCalculateTip =? ," _
                                    & "totalOrderDiscount = ?," _
                                    & "sychroTime = ? ," _
                                    & "[hostStatus] = ? ," _
                                    & "[HostByID]= ?," _
                                    & "[childrenGuestNo] = ?," _
                                    & "[deliveryDepartTime]=?," _
                                    & "[deliveryArrivedTime]=?," _
                                    & "[deliveryStatus]=?," _
                                    & "[closedOutID]=?," _
                                    & "[isClosedOut]=?," _
                                    & "[isclearForTable]=? ," _
                                    & "[surcharge] = ? ," _
                                    & "[strSurcharge] = ? " _
                                    & "WHERE [orderID] = ?"
                ' There are 113 SET values followed by the order ID for WHERE, 114 parameters in
                ' all. The order of these calls must match the order of the ? marks above. The
                ' numeric suffixes on later names only keep the names distinct across statements.
                With initOrder
                    cmdParameterAdd("@orderID", DbType.String, .vOrderID, sqlComamnd)
                    cmdParameterAdd("@storeID", DbType.String, .vStoreID, sqlComamnd)
                    ' terminalNo is bound as String in both the update and the insert, while
                    ' saleForFood binds its terminalNo filter as Int32.
                    cmdParameterAdd("@terminalNo", DbType.String, .vTerminalNo, sqlComamnd)
                    cmdParameterAdd("@customerID", DbType.String, .vCustomerID, sqlComamnd)
                    cmdParameterAdd("@customerFName", DbType.String, .vCustomerFName, sqlComamnd)
                    cmdParameterAdd("@customerLName", DbType.String, .vCustomerLName, sqlComamnd)
                    ' invoiceNo, ticketNo and webOrderInvoiceNo are sent as Double, not as
                    ' integers or strings. childrenGuestNo is also sent as Double, while guestNo
                    ' is Int32.
                    cmdParameterAdd("@invoiceNo", DbType.Double, .vInvoiceNo, sqlComamnd)
                    cmdParameterAdd("@guestNo", DbType.Int32, .vGuestNo, sqlComamnd)
                    cmdParameterAdd("@tables", DbType.String, .vTables, sqlComamnd)
                    ' saleForFood selects orders by this checkInTime with BETWEEN. The value
                    ' stored here decides which report window the order falls into.
                    cmdParameterAdd("@checkInTime", DbType.DateTime, .vCheckInTime, sqlComamnd)
                    cmdParameterAdd("@checkOutTime", DbType.DateTime, .vCheckOutTime, sqlComamnd)
                    cmdParameterAdd("@initialOrderBy", DbType.String, .vInitialOrderBy, sqlComamnd)
                    cmdParameterAdd("@initialOrderTime", DbType.DateTime, .vInitialOrderTime, sqlComamnd)
                    cmdParameterAdd("@modifyOrderBy", DbType.String, .vModifyOrderBy, sqlComamnd)
                    cmdParameterAdd("@modifyOrderTime", DbType.DateTime, .vModifyOrderTime, sqlComamnd)
                    cmdParameterAdd("@deleteOrderBy", DbType.String, .vDeleteOrderBy, sqlComamnd)
                    cmdParameterAdd("@deleteOrderTime", DbType.DateTime, .vDeleteOrderTime, sqlComamnd)
                    cmdParameterAdd("@invoiceOrderBy", DbType.String, .vInvoiceOrderBy, sqlComamnd)
                    cmdParameterAdd("@invoiceOrderTime", DbType.DateTime, .vInvoiceOrderTime, sqlComamnd)
                    ' saleForFood's food totals count an order only when its orderStatus is
                    ' Append, Sent, Check or Paid, or is Void with one of two split statuses. Its
                    ' summary query excludes Void alone.
                    cmdParameterAdd("@orderStatus", DbType.String, .vOrderStatus, sqlComamnd)
                    cmdParameterAdd("@orderType", DbType.String, .vOrderType, sqlComamnd)
                    cmdParameterAdd("@tax", DbType.Double, .vTax, sqlComamnd)
                    cmdParameterAdd("@taxRate", DbType.Double, .vTaxRate, sqlComamnd)
                    ' saleForFood adds discount, coupon and vipDiscount together to form its
                    ' Discount row.
                    cmdParameterAdd("@discount", DbType.Double, .vDiscount, sqlComamnd)
                    cmdParameterAdd("@discountRate", DbType.Double, .vDiscountRate, sqlComamnd)
                    cmdParameterAdd("@tip", DbType.Double, .vTip, sqlComamnd)
                    cmdParameterAdd("@tipRate", DbType.Double, .vTipRate, sqlComamnd)
                    cmdParameterAdd("@subTotal", DbType.Double, .vSubTotal, sqlComamnd)
                    cmdParameterAdd("@total", DbType.Double, .vTotal, sqlComamnd)
                    cmdParameterAdd("@changeAmount", DbType.Double, .vChangeAmount, sqlComamnd)
                    cmdParameterAdd("@paidAmount", DbType.Double, .vPaidAmount, sqlComamnd)
                    cmdParameterAdd("@paymentType", DbType.String, .vPaymentType, sqlComamnd)
                    cmdParameterAdd("@paymentTypeID", DbType.String, .vPaymentTypeID, sqlComamnd)
                    cmdParameterAdd("@remark", DbType.String, .vRemark, sqlComamnd)
                    cmdParameterAdd("@deliveryFee", DbType.Double, .vDeliveryFee, sqlComamnd)
                    cmdParameterAdd("@splitAmount", DbType.Double, .vSplitAmount, sqlComamnd)
                    ' splitStatus is bound as Int32. saleForFood compares it with
                    ' defineVariable.splitStatus values to decide which Void orders still count in
                    ' its food totals.
                    cmdParameterAdd("@splitStatus", DbType.Int32, .vSplitStatus, sqlComamnd)
                    cmdParameterAdd("@gratuity", DbType.Double, .vGratuity, sqlComamnd)
                    cmdParameterAdd("@splitOrderID", DbType.String, .vSplitOrderID, sqlComamnd)
                    cmdParameterAdd("@isAutoSent", DbType.Boolean, .vIsAutoSent, sqlComamnd)
                    cmdParameterAdd("@isDiscountbyPercent", DbType.Boolean, .vIsDiscountByPercent, sqlComamnd)
                    cmdParameterAdd("@isTipByPercent", DbType.Boolean, .vIsTipByPercent, sqlComamnd)
                    cmdParameterAdd("@autoSendTime", DbType.DateTime, .vAutoSendTime, sqlComamnd)
                    cmdParameterAdd("@lastUpdateTime", DbType.DateTime, .vLastUpdateTime, sqlComamnd)
                    cmdParameterAdd("@lastAddDishTime", DbType.DateTime, .vLastAddDishTime, sqlComamnd)
                    cmdParameterAdd("@printNumReceipt", DbType.Int32, .vPrintNumReceipt, sqlComamnd)
                    cmdParameterAdd("@printNumTakeout", DbType.Int32, .vPrintNumTakeout, sqlComamnd)
                    cmdParameterAdd("@printNumkitchen", DbType.Int32, .vPrintNumKitchen, sqlComamnd)
                    cmdParameterAdd("@ticketNo", DbType.Double, .vTicketNo, sqlComamnd)
                    cmdParameterAdd("@assignDeliveryEmpID", DbType.String, .vAssignDeliveryEmpId, sqlComamnd)
                    cmdParameterAdd("@miniDeliveryMoney", DbType.Double, .vMiniDeliveryMoney, sqlComamnd)
                    cmdParameterAdd("@deliveryChargeFee", DbType.Double, .vDeliveryChargeFee, sqlComamnd)
                    cmdParameterAdd("@isAutoTip", DbType.Boolean, .vIsAutoTip, sqlComamnd)
                    cmdParameterAdd("@numberOfGuestForAutoTip", DbType.Int32, .vNumberOfGuestForAutoTip, sqlComamnd)
                    cmdParameterAdd("@autoTipRate", DbType.Double, .vAutoTipRate, sqlComamnd)
                    cmdParameterAdd("@isNoTax", DbType.Boolean, .vIsNoTax, sqlComamnd)
                    cmdParameterAdd("@coupon", DbType.Double, .vCoupon, sqlComamnd)
                    cmdParameterAdd("@couponRate", DbType.Double, .vCouponRate, sqlComamnd)
                    cmdParameterAdd("@couponID", DbType.String, .vCouponID, sqlComamnd)
                    cmdParameterAdd("@rewardID", DbType.String, .vRewardID, sqlComamnd)
                    cmdParameterAdd("@isAutoSendByDish", DbType.Boolean, .vIsAutoSendByDish, sqlComamnd)
                    cmdParameterAdd("@xmlCategory", DbType.String, .vXmlCategory, sqlComamnd)
                    cmdParameterAdd("@isCouponByPercent", DbType.Boolean, .vIsCouponByPercent, sqlComamnd)
                    cmdParameterAdd("@discountID", DbType.String, .vDiscountID, sqlComamnd)
                    cmdParameterAdd("@vipID", DbType.String, .vVipID, sqlComamnd)
                    cmdParameterAdd("@vipDiscount", DbType.Double, .vVipDiscount, sqlComamnd)
                    cmdParameterAdd("@vipDiscountRate", DbType.Double, .vVipDiscountRate, sqlComamnd)
                    cmdParameterAdd("@isVipByPercentage", DbType.Boolean, .vIsVipByPercentage, sqlComamnd)
                    cmdParameterAdd("@authCode", DbType.String, .vAuthCode, sqlComamnd)
                    cmdParameterAdd("@asOfDay", DbType.String, .vAsOfDay, sqlComamnd)
                    cmdParameterAdd("@asOfTime", DbType.String, .vAsOfTime, sqlComamnd)
                    ' tableGroup is one of the optional filters in saleForFood, so the text stored
                    ' here must match what the report is asked for.
                    cmdParameterAdd("@tableGroup", DbType.String, .vTableGroup, sqlComamnd)
                    cmdParameterAdd("@taxID", DbType.String, .vTaxID, sqlComamnd)
                    cmdParameterAdd("@taxRateIfRequestTaxForBar", DbType.Double, .vTaxRateIfRequestTaxForBar, sqlComamnd)
                    ' saleForFood sums RoundOffMoney into its Round Off row.
                    cmdParameterAdd("@roundOffMoney", DbType.Double, .vRoundOffMoney, sqlComamnd)
                    cmdParameterAdd("@isRequestTaxIfOrderFoodInBar", DbType.Boolean, .vIsRequestTaxIfOrderFoodInBar, sqlComamnd)
                    cmdParameterAdd("@originalOrderID", DbType.String, .vOriginalOrderID, sqlComamnd)
                    cmdParameterAdd("@isRoundOffAmount", DbType.Boolean, .vIsRoundOffAmount, sqlComamnd)
                    cmdParameterAdd("@isAutoMiscCharge", DbType.Boolean, .vIsAutoMiscCharge, sqlComamnd)
                    cmdParameterAdd("@numberOfGuestForAutoMiscCharge", DbType.Int32, .vNumberOfGuestForAutoMiscCharge, sqlComamnd)
                    cmdParameterAdd("@autoMiscChargeRate", DbType.Double, .vAutoMiscChargeRate, sqlComamnd)
                    cmdParameterAdd("@doNotIncludeTaxforMisCharge", DbType.Boolean, .vDoNotIncludeTaxforMisCharge, sqlComamnd)
                    cmdParameterAdd("@miscCharge", DbType.Double, .vMiscCharge, sqlComamnd)
                    cmdParameterAdd("@miscChargeRate", DbType.Double, .vMiscChargeRate, sqlComamnd)
                    cmdParameterAdd("@isMiscChargeByPercent", DbType.Boolean, .vIsMiscChargeByPercent, sqlComamnd)
                    ' typeOrder is bound as Int32, while orderType, written earlier, is bound as
                    ' String.
                    cmdParameterAdd("@typeOrder", DbType.Int32, .vTypeOrder, sqlComamnd)
                    cmdParameterAdd("@isPayByWebOrder", DbType.Boolean, .vIsPayByWebOrder, sqlComamnd)
                    cmdParameterAdd("@xmlNote", DbType.String, .vXmlNote, sqlComamnd)
                    cmdParameterAdd("@webOrderXmlNote", DbType.String, .vWebOrderXmlNote, sqlComamnd)

                    cmdParameterAdd("@webOrderInvoiceNo", DbType.Double, .vWebOrderInvoiceNo, sqlComamnd)
                    cmdParameterAdd("@doNotIncludedTaxForDeliveryFee", DbType.Boolean, .vDoNotIncludedTaxForDeliveryFee, sqlComamnd)
                    cmdParameterAdd("@depositAmount", DbType.Double, .vDepositAmount, sqlComamnd)
                    cmdParameterAdd("isClosedOrder", DbType.Boolean, .vIsClosedOrder, sqlComamnd)
                    ' The snapshot bound here is whatever the block above left in vSerializeOrder.
                    ' That is a fresh serialization, an empty string, or the caller's own text
                    ' when the restaurant setting turned serialization off.
                    cmdParameterAdd("@serializeOrder", DbType.String, .vSerializeOrder, sqlComamnd)
                    cmdParameterAdd("@secondInitialOrderBy", DbType.String, .vSecondInitialOrderBy, sqlComamnd)
                    cmdParameterAdd("@isAllDiscountAfterTax", DbType.Boolean, .vIsAllDiscountAfterTax, sqlComamnd)
                    cmdParameterAdd("@totalItemDiscount", DbType.Double, .vTotalItemDiscount, sqlComamnd)
                    cmdParameterAdd("@isAfterTaxCouponDisc", DbType.Boolean, .vIsAfterTaxCouponDisc, sqlComamnd)
                    cmdParameterAdd("@originalTotal", DbType.Double, .vOriginalTotal, sqlComamnd)
                    cmdParameterAdd("@useOriginalTotalCalculateTip", DbType.Boolean, .vUseOriginalTotalCalculateTip, sqlComamnd)
                    cmdParameterAdd("@totalOrderDiscount", DbType.Double, .vTotalOrderDiscount, sqlComamnd)
                    cmdParameterAdd("@sychroTime", DbType.DateTime, .vSychroTime, sqlComamnd)
                    cmdParameterAdd("@hostStatus", DbType.Int32, .vHostStatus, sqlComamnd)
                    cmdParameterAdd("@hostByID", DbType.String, .vHostByID, sqlComamnd)
                    cmdParameterAdd("@childrenGuestNo", DbType.Double, .vChildrenGuestNo, sqlComamnd)
                    cmdParameterAdd("@deliveryDepartTime", DbType.DateTime, .vDeliveryDepartTime, sqlComamnd)
                    cmdParameterAdd("@deliveryArrivedTime", DbType.DateTime, .vDeliveryArrivedTime, sqlComamnd)
                    cmdParameterAdd("@deliveryStatus", DbType.Int32, .vDeliveryStatus, sqlComamnd)
                    cmdParameterAdd("@closedOutID", DbType.String, .vClosedOutID, sqlComamnd)
                    cmdParameterAdd("@isClosedOut", DbType.Boolean, .vIsClosedOut, sqlComamnd)
                    cmdParameterAdd("@isclearForTable", DbType.Boolean, .vIsClearForTable, sqlComamnd)
                    ' saleForFood reports this column in its surcharge row.
                    cmdParameterAdd("@surcharge", DbType.Double, .vSurcharge, sqlComamnd)
                    cmdParameterAdd("@strSurcharge", DbType.String, .vStrSurcharge, sqlComamnd)
                    ' This second copy of the order ID fills the WHERE placeholder. Without it,
                    ' the statement would have one more ? than there are parameters.
                    cmdParameterAdd("@orderID1", DbType.String, .vOrderID, sqlComamnd)
                End With

                ' qualifyParameterDBCommand is called after the last parameter is added and right
                ' before execution. Every statement in this method follows that pattern.
                qualifyParameterDBCommand(sqlComamnd)
                ' The affected-row count is not read, so an update that matches no row still
                ' counts as success. Only an exception stops the save.
                sqlComamnd.ExecuteNonQuery()

            Else

                sqlComamnd.Parameters.Clear()
                ' The column list and VALUES list must stay aligned with the parameters below: 113
                ' columns, one ? each, in the same order.
                sqlComamnd.CommandText = "INSERT INTO [order](" _
                                    & "[orderID]," _
                                    & "[storeID]," _
                                    & "[terminalNo]," _
                                    & "[customerID]," _
                                    & "[customerFName]," _
                                    & "[customerLName]," _
                                    & "[invoiceNo]," _
                                    & "[guestNo]," _
                                    & "[tables]," _
                                    & "[checkInTime]," _
                                    & "[checkOutTime]," _
                                    & "[initialOrderBy]," _
                                    & "[initialOrderTime]," _
                                    & "[modifyOrderBy]," _
                                    & "[modifyOrderTime]," _
                                    & "[deleteOrderBy]," _
                                    & "[deleteOrderTime]," _
                                    & "[invoiceOrderBy]," _
                                    & "[invoiceOrderTime]," _
                                    & "[orderStatus]," _
                                    & "[orderType]," _
                                    & "[tax]," _
                                    & "[taxRate]," _
                                    & "[discount]," _
                                    & "[discountRate]," _
                                    & "[tip]," _
                                    & "[tipRate]," _
                                    & "[subTotal]," _
                                    & "[total]," _
                                    & "[changeAmount]," _
                                    & "[paidAmount]," _
                                    & "[paymentType]," _
                                    & "[paymentTypeID]," _
                                    & "[remark]," _
                                    & "[deliveryFee]," _
                                    & "[splitAmount]," _
                                    & "[splitStatus]," _
                                    & "[gratuity]," _
                                    & "[splitOrderID]," _
                                    & "[isAutoSent]," _
                                    & "[isDiscountbyPercent]," _
                                    & "[isTipByPercent]," _
                                    & "[autoSendTime]," _
                                    & "[lastUpdateTime]," _
                                    & "[lastAddDishTime]," _
                                    & "[printNumReceipt]," _
                                    & "[printNumTakeout]," _
                                    & "[printNumkitchen]," _
                                    & "[ticketNo]," _
                                    & "[assignDeliveryEmpID]," _
                                    & "[miniDeliveryMoney]," _
                                    & "[deliveryChargeFee]," _
                                    & "[isAutoTip]," _
                                    & "[numberOfGuestForAutoTip]," _
                                    & "[autoTipRate]," _
                                    & "[isNoTax]," _
                                    & "[coupon]," _
                                    & "[couponRate]," _
                                    & "[couponID]," _
                                    & "[rewardID]," _
                                    & "[isAutoSendByDish]," _
                                    & "[xmlCategory]," _
                                    & "[isCouponByPercent]," _
                                    & "[discountID]," _
                                    & "[vipID]," _
                                    & "[vipDiscount]," _
                                    & "[vipDiscountRate]," _
                                    & "[isVipByPercentage]," _
                                    & "[authCode]," _
                                    & "[asOfDay]," _
                                    & "[asOfTime]," _
                                    & "[tableGroup]," _
                                    & "[taxID]," _
                                    & "[taxRateIfRequestTaxForBar]," _
                                    & "[RoundOffMoney]," _
                                    & "[isRequestTaxIfOrderFoodInBar]," _
                                    & "[originalOrderID]," _
                                    & "[isRoundOffAmount]," _
                                    & "[isAutoMiscCharge]," _
                                    & "[numberOfGuestForAutoMiscCharge]," _
                                    & "[autoMiscChargeRate]," _
                                    & "[doNotIncludeTaxforMisCharge]," _
                                    & "[miscCharge]," _
                                    & "[miscChargeRate]," _
                                    & "[isMiscChargeByPercent]," _
                                    & "[typeOrder]," _
                                    & "[isPayByWebOrder]," _
                                    & "[xmlNote]," _
                                    & "[webOrderXmlNote]," _
                                    & "[webOrderInvoiceNo]," _
                                    & "[doNotIncludedTaxForDeliveryFee]," _
                                    & "[depositAmount]," _
                                    & "[isClosedOrder]," _
                                    & "[serializeOrder]," _
                                    & "[secondInitialOrderBy]," _
                                    & "[isAllDiscountAfterTax]," _
                                    & "[totalItemDiscount]," _
                                    & "[isAfterTaxCouponDisc]," _
                                    & "[originalTotal]," _
                                    & "[useOriginalTotalCalculateTip]," _
                                    & "[totalOrderDiscount]," _
                                    & "[sychroTime]," _
                                    & "[hostStatus]," _
                                    & "[HostByID]," _
                                    & "[childrenGuestNo]," _
                                    & "[deliveryDepartTime]," _
                                    & "[deliveryArrivedTime]," _
                                    & "[deliveryStatus]," _
                                    & "[closedOutID]," _
                                    & "[isClosedOut]," _
                                    & "[isclearForTable]," _
                                    & "[surcharge]," _
                                    & "[strSurcharge]" _
                                    & ")" _
                                    & "VALUES(?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?)"

                ' These are the same values as the UPDATE, in the same order, without the trailing
                ' WHERE key: 113 parameters.
                With initOrder
                    ' These are bound in the same sequence as the INSERT column list. Their names
                    ' differ from the update's only by their numeric suffixes.
                    cmdParameterAdd("@orderID2", DbType.String, .vOrderID, sqlComamnd)
                    cmdParameterAdd("@storeID3", DbType.String, .vStoreID, sqlComamnd)
                    cmdParameterAdd("@terminalNo4", DbType.String, .vTerminalNo, sqlComamnd)
                    cmdParameterAdd("@customerID5", DbType.String, .vCustomerID, sqlComamnd)
                    cmdParameterAdd("@customerFName6", DbType.String, .vCustomerFName, sqlComamnd)
                    cmdParameterAdd("@customerLName7", DbType.String, .vCustomerLName, sqlComamnd)
                    cmdParameterAdd("@invoiceNo8", DbType.Double, .vInvoiceNo, sqlComamnd)
                    cmdParameterAdd("@guestNo9", DbType.Int32, .vGuestNo, sqlComamnd)
                    cmdParameterAdd("@tables10", DbType.String, .vTables, sqlComamnd)
                    cmdParameterAdd("@checkInTime11", DbType.DateTime, .vCheckInTime, sqlComamnd)
                    cmdParameterAdd("@checkOutTime12", DbType.DateTime, .vCheckOutTime, sqlComamnd)
                    cmdParameterAdd("@initialOrderBy13", DbType.String, .vInitialOrderBy, sqlComamnd)
                    cmdParameterAdd("@initialOrderTime14", DbType.DateTime, .vInitialOrderTime, sqlComamnd)
                    cmdParameterAdd("@modifyOrderBy15", DbType.String, .vModifyOrderBy, sqlComamnd)
                    cmdParameterAdd("@modifyOrderTime16", DbType.DateTime, .vModifyOrderTime, sqlComamnd)
                    cmdParameterAdd("@deleteOrderBy17", DbType.String, .vDeleteOrderBy, sqlComamnd)
                    cmdParameterAdd("@deleteOrderTime18", DbType.DateTime, .vDeleteOrderTime, sqlComamnd)
                    cmdParameterAdd("@invoiceOrderBy19", DbType.String, .vInvoiceOrderBy, sqlComamnd)
                    cmdParameterAdd("@invoiceOrderTime20", DbType.DateTime, .vInvoiceOrderTime, sqlComamnd)
                    cmdParameterAdd("@orderStatus21", DbType.String, .vOrderStatus, sqlComamnd)
                    cmdParameterAdd("@orderType22", DbType.String, .vOrderType, sqlComamnd)
                    cmdParameterAdd("@tax23", DbType.Double, .vTax, sqlComamnd)
                    cmdParameterAdd("@taxRate24", DbType.Double, .vTaxRate, sqlComamnd)
                    cmdParameterAdd("@discount25", DbType.Double, .vDiscount, sqlComamnd)
                    cmdParameterAdd("@discountRate26", DbType.Double, .vDiscountRate, sqlComamnd)
                    cmdParameterAdd("@tip27", DbType.Double, .vTip, sqlComamnd)
                    cmdParameterAdd("@tipRate28", DbType.Double, .vTipRate, sqlComamnd)
                    cmdParameterAdd("@subTotal29", DbType.Double, .vSubTotal, sqlComamnd)
                    cmdParameterAdd("@total30", DbType.Double, .vTotal, sqlComamnd)
                    cmdParameterAdd("@changeAmount31", DbType.Double, .vChangeAmount, sqlComamnd)
                    cmdParameterAdd("@paidAmount32", DbType.Double, .vPaidAmount, sqlComamnd)
                    cmdParameterAdd("@paymentType33", DbType.String, .vPaymentType, sqlComamnd)
                    cmdParameterAdd("@paymentTypeID34", DbType.String, .vPaymentTypeID, sqlComamnd)
                    cmdParameterAdd("@remark35", DbType.String, .vRemark, sqlComamnd)
                    cmdParameterAdd("@deliveryFee36", DbType.Double, .vDeliveryFee, sqlComamnd)
                    cmdParameterAdd("@splitAmount37", DbType.Double, .vSplitAmount, sqlComamnd)
                    cmdParameterAdd("@splitStatus38", DbType.Int32, .vSplitStatus, sqlComamnd)
                    cmdParameterAdd("@gratuity39", DbType.Double, .vGratuity, sqlComamnd)
                    cmdParameterAdd("@splitOrderID40", DbType.String, .vSplitOrderID, sqlComamnd)
                    cmdParameterAdd("@isAutoSent41", DbType.Boolean, .vIsAutoSent, sqlComamnd)
                    cmdParameterAdd("@isDiscountbyPercent42", DbType.Boolean, .vIsDiscountByPercent, sqlComamnd)
                    cmdParameterAdd("@isTipByPercent43", DbType.Boolean, .vIsTipByPercent, sqlComamnd)
                    cmdParameterAdd("@autoSendTime44", DbType.DateTime, .vAutoSendTime, sqlComamnd)
                    cmdParameterAdd("@lastUpdateTime45", DbType.DateTime, .vLastUpdateTime, sqlComamnd)
                    cmdParameterAdd("@lastAddDishTime46", DbType.DateTime, .vLastAddDishTime, sqlComamnd)
                    cmdParameterAdd("@printNumReceipt47", DbType.Int32, .vPrintNumReceipt, sqlComamnd)
                    cmdParameterAdd("@printNumTakeout48", DbType.Int32, .vPrintNumTakeout, sqlComamnd)
                    cmdParameterAdd("@printNumkitchen49", DbType.Int32, .vPrintNumKitchen, sqlComamnd)
                    cmdParameterAdd("@ticketNo50", DbType.Double, .vTicketNo, sqlComamnd)
                    cmdParameterAdd("@assignDeliveryEmpID51", DbType.String, .vAssignDeliveryEmpId, sqlComamnd)
                    cmdParameterAdd("@miniDeliveryMoney52", DbType.Double, .vMiniDeliveryMoney, sqlComamnd)
                    cmdParameterAdd("@deliveryChargeFee53", DbType.Double, .vDeliveryChargeFee, sqlComamnd)
                    cmdParameterAdd("@isAutoTip54", DbType.Boolean, .vIsAutoTip, sqlComamnd)
                    cmdParameterAdd("@numberOfGuestForAutoTip55", DbType.Int32, .vNumberOfGuestForAutoTip, sqlComamnd)
                    cmdParameterAdd("@autoTipRate56", DbType.Double, .vAutoTipRate, sqlComamnd)
                    cmdParameterAdd("@isNoTax57", DbType.Boolean, .vIsNoTax, sqlComamnd)
                    cmdParameterAdd("@coupon58", DbType.Double, .vCoupon, sqlComamnd)
                    cmdParameterAdd("@couponRate59", DbType.Double, .vCouponRate, sqlComamnd)
                    cmdParameterAdd("@couponID60", DbType.String, .vCouponID, sqlComamnd)
                    cmdParameterAdd("@rewardID61", DbType.String, .vRewardID, sqlComamnd)
                    cmdParameterAdd("@isAutoSendByDish62", DbType.Boolean, .vIsAutoSendByDish, sqlComamnd)
                    cmdParameterAdd("@xmlCategory63", DbType.String, .vXmlCategory, sqlComamnd)
                    cmdParameterAdd("@isCouponByPercent64", DbType.Boolean, .vIsCouponByPercent, sqlComamnd)
                    cmdParameterAdd("@discountID65", DbType.String, .vDiscountID, sqlComamnd)
                    cmdParameterAdd("@vipID66", DbType.String, .vVipID, sqlComamnd)
                    cmdParameterAdd("@vipDiscount67", DbType.Double, .vVipDiscount, sqlComamnd)
                    cmdParameterAdd("@vipDiscountRate68", DbType.Double, .vVipDiscountRate, sqlComamnd)
                    cmdParameterAdd("@isVipByPercentage69", DbType.Boolean, .vIsVipByPercentage, sqlComamnd)
                    cmdParameterAdd("@authCode70", DbType.String, .vAuthCode, sqlComamnd)
                    cmdParameterAdd("@asOfDay71", DbType.String, .vAsOfDay, sqlComamnd)
                    cmdParameterAdd("@asOfTime72", DbType.String, .vAsOfTime, sqlComamnd)
                    cmdParameterAdd("@tableGroup73", DbType.String, .vTableGroup, sqlComamnd)
                    cmdParameterAdd("@taxID74", DbType.String, .vTaxID, sqlComamnd)
                    cmdParameterAdd("@taxRateIfRequestTaxForBar75", DbType.Double, .vTaxRateIfRequestTaxForBar, sqlComamnd)
                    cmdParameterAdd("@roundOffMoney76", DbType.Double, .vRoundOffMoney, sqlComamnd)
                    cmdParameterAdd("@isRequestTaxIfOrderFoodInBar77", DbType.Boolean, .vIsRequestTaxIfOrderFoodInBar, sqlComamnd)
                    cmdParameterAdd("@originalOrderID78", DbType.String, .vOriginalOrderID, sqlComamnd)
                    cmdParameterAdd("@isRoundOffAmount79", DbType.Boolean, .vIsRoundOffAmount, sqlComamnd)
                    cmdParameterAdd("@isAutoMiscCharge80", DbType.Boolean, .vIsAutoMiscCharge, sqlComamnd)
                    cmdParameterAdd("@numberOfGuestForAutoMiscCharge81", DbType.Int32, .vNumberOfGuestForAutoMiscCharge, sqlComamnd)
                    cmdParameterAdd("@autoMiscChargeRate82", DbType.Double, .vAutoMiscChargeRate, sqlComamnd)
                    cmdParameterAdd("@doNotIncludeTaxforMisCharge83", DbType.Boolean, .vDoNotIncludeTaxforMisCharge, sqlComamnd)
                    cmdParameterAdd("@miscCharge84", DbType.Double, .vMiscCharge, sqlComamnd)
                    cmdParameterAdd("@miscChargeRate85", DbType.Double, .vMiscChargeRate, sqlComamnd)
                    cmdParameterAdd("@isMiscChargeByPercent86", DbType.Boolean, .vIsMiscChargeByPercent, sqlComamnd)
                    cmdParameterAdd("@typeOrder87", DbType.Int32, .vTypeOrder, sqlComamnd)
                    cmdParameterAdd("@isPayByWebOrder88", DbType.Boolean, .vIsPayByWebOrder, sqlComamnd)
                    cmdParameterAdd("@xmlNote89", DbType.String, .vXmlNote, sqlComamnd)
                    cmdParameterAdd("@webOrderXmlNote90", DbType.String, .vWebOrderXmlNote, sqlComamnd)
                    cmdParameterAdd("@webOrderInvoiceNo91", DbType.Double, .vWebOrderInvoiceNo, sqlComamnd)
                    cmdParameterAdd("@doNotIncludedTaxForDeliveryFee92", DbType.Boolean, .vDoNotIncludedTaxForDeliveryFee, sqlComamnd)
                    cmdParameterAdd("@depositAmount93", DbType.Double, .vDepositAmount, sqlComamnd)
                    cmdParameterAdd("isClosedOrder94", DbType.Boolean, .vIsClosedOrder, sqlComamnd)
                    cmdParameterAdd("@serializeOrder95", DbType.String, .vSerializeOrder, sqlComamnd)
                    cmdParameterAdd("@secondInitialOrderBy96", DbType.String, .vSecondInitialOrderBy, sqlComamnd)
                    cmdParameterAdd("@isAllDiscountAfterTax97", DbType.Boolean, .vIsAllDiscountAfterTax, sqlComamnd)
                    cmdParameterAdd("@totalItemDiscount98", DbType.Double, .vTotalItemDiscount, sqlComamnd)
                    cmdParameterAdd("@isAfterTaxCouponDisc99", DbType.Boolean, .vIsAfterTaxCouponDisc, sqlComamnd)
                    cmdParameterAdd("@originalTotal100", DbType.Double, .vOriginalTotal, sqlComamnd)
                    cmdParameterAdd("@useOriginalTotalCalculateTip101", DbType.Boolean, .vUseOriginalTotalCalculateTip, sqlComamnd)
                    cmdParameterAdd("@totalOrderDiscount102", DbType.Double, .vTotalOrderDiscount, sqlComamnd)
                    cmdParameterAdd("@sychroTime103", DbType.DateTime, .vSychroTime, sqlComamnd)
                    cmdParameterAdd("@hostStatus104", DbType.Int32, .vHostStatus, sqlComamnd)
                    cmdParameterAdd("@hostByID105", DbType.String, .vHostByID, sqlComamnd)
                    cmdParameterAdd("@childrenGuestNo106", DbType.Double, .vChildrenGuestNo, sqlComamnd)
                    cmdParameterAdd("@deliveryDepartTime107", DbType.DateTime, .vDeliveryDepartTime, sqlComamnd)
                    cmdParameterAdd("@deliveryArrivedTime108", DbType.DateTime, .vDeliveryArrivedTime, sqlComamnd)
                    cmdParameterAdd("@deliveryStatus109", DbType.Int32, .vDeliveryStatus, sqlComamnd)
                    cmdParameterAdd("@closedOutID110", DbType.String, .vClosedOutID, sqlComamnd)
                    cmdParameterAdd("@isClosedOut111", DbType.Boolean, .vIsClosedOut, sqlComamnd)
                    cmdParameterAdd("@isclearForTable112", DbType.Boolean, .vIsClearForTable, sqlComamnd)
                    cmdParameterAdd("@surcharge113", DbType.Double, .vSurcharge, sqlComamnd)
                    cmdParameterAdd("@strSurcharge114", DbType.String, .vStrSurcharge, sqlComamnd)

                End With


                qualifyParameterDBCommand(sqlComamnd)
                ' The insert runs only when isExistInOrder found no row for vOrderID. A later call
                ' with the same order therefore takes the update path.
                sqlComamnd.ExecuteNonQuery()

            End If

            'Insert into order Dish
            For i = 0 To initOrder.vDish.Count - 1
                ' This clears the parameters left over from the order statement or from the
                ' previous dish's modifiers.
                sqlComamnd.Parameters.Clear()

                ' Each dish is upserted on its own existence check, so one save can mix updated
                ' and newly inserted dishes. The dish's own vOrderID is written as it stands and
                ' is not replaced by initOrder.vOrderID.
                If isExistInOrderDish(initOrder.vDish(i).vOrderDishID, initConString) = True Then
                    'Update orderDish
                    sqlComamnd.CommandText = "UPDATE [orderDish]SET " _
                                            & "[orderDishID] = ? ," _
                                            & "[orderID] = ? ," _
                                            & "[quantity] = ? ," _
                                            & "[itemID] = ? ," _
                                            & "[tables] =? ," _
                                            & "[size] = ? ," _
                                            & "[changeStatus] = ? ," _
                                            & "[status] = ? ," _
                                            & "[price] = ? ," _
                                            & "[taxRate] = ? ," _
                                            & "[printTime] = ? ," _
                                            & "[clickTime] = ? ," _
                                            & "[modifyBy] = ? ," _
                                            & "[addBy] = ? ," _
                                            & "[deletedBy] = ? ," _
                                            & "[comment] = ? ," _
                                            & "[printToWhere] = ? ," _
                                            & "[type] = ? ," _
                                            & "[lastQuantity] =? ," _
                                            & "[category] = ? ," _
                                            & "[priceChange] = ? ," _
                                            & "[deletedStatus] = ? ," _
                                            & "[taxID] = ? ," _
                                            & "[itemType] = ? ," _
                                            & "[isLiquor] = ? ," _
                                            & "[requestItemID] =?  " _
                                            & "WHERE [orderDishID] = ? "
                    ' There are 26 SET values plus the dish ID for WHERE, 27 parameters in all, in
                    ' the statement's column order.
                    With initOrder
                        ' Inside With initOrder, each value is read through .vDish(i), the current
                        ' dish of the outer loop.
                        cmdParameterAdd("@orderDishID", DbType.String, .vDish(i).vOrderDishID, sqlComamnd)
                        cmdParameterAdd("@orderID115", DbType.String, .vDish(i).vOrderID, sqlComamnd)
                        ' quantity and lastQuantity are bound as Double, so fractional quantities
                        ' are accepted.
                        cmdParameterAdd("@quantity", DbType.Double, .vDish(i).vQuantity, sqlComamnd)
                        ' saleForFood joins this itemID to menuDish.dishID to find the dish's
                        ' family group. An ID with no menu match is reported under "Self Input
                        ' Item".
                        cmdParameterAdd("@itemID", DbType.String, .vDish(i).vItemID, sqlComamnd)
                        cmdParameterAdd("@tables116", DbType.String, .vDish(i).vTables, sqlComamnd)
                        cmdParameterAdd("@size", DbType.String, .vDish(i).vSize, sqlComamnd)
                        cmdParameterAdd("@changeStatus", DbType.String, .vDish(i).vChangeStatus, sqlComamnd)
                        ' saleForFood leaves out any dish whose status is "Deleted". A dish kept
                        ' in vDish with that status still drops out of the report.
                        cmdParameterAdd("@status", DbType.String, .vDish(i).vStatus, sqlComamnd)
                        ' saleForFood sums this price directly, without multiplying by quantity.
                        cmdParameterAdd("@price", DbType.Double, .vDish(i).vPrice, sqlComamnd)
                        cmdParameterAdd("@taxRate117", DbType.Double, .vDish(i).vTaxRate, sqlComamnd)
                        cmdParameterAdd("@printTime", DbType.DateTime, .vDish(i).vPrintTime, sqlComamnd)
                        cmdParameterAdd("@clickTime", DbType.DateTime, .vDish(i).vClickTime, sqlComamnd)
                        cmdParameterAdd("@modifyBy", DbType.String, .vDish(i).vModifyBy, sqlComamnd)
                        cmdParameterAdd("@addBy", DbType.String, .vDish(i).vAddBy, sqlComamnd)
                        cmdParameterAdd("@deletedBy", DbType.String, .vDish(i).vDeletedBy, sqlComamnd)
                        cmdParameterAdd("@comment", DbType.String, .vDish(i).vComment, sqlComamnd)
                        ' printToWhere, type, priceChange, deletedStatus and itemType are bound as
                        ' Int32 in every dish statement in this method.
                        cmdParameterAdd("@printToWhere", DbType.Int32, .vDish(i).vPrintToWhere, sqlComamnd)
                        cmdParameterAdd("@type", DbType.Int32, .vDish(i).vType, sqlComamnd)
                        cmdParameterAdd("@lastQuantity", DbType.Double, .vDish(i).vLastQuantity, sqlComamnd)
                        cmdParameterAdd("@category", DbType.String, .vDish(i).vCategory, sqlComamnd)
                        cmdParameterAdd("@priceChange", DbType.Int32, .vDish(i).vPriceChange, sqlComamnd)
                        cmdParameterAdd("@deletedStatus", DbType.Int32, .vDish(i).vDeletedStatus, sqlComamnd)
                        cmdParameterAdd("@taxID118", DbType.String, .vDish(i).vTaxID, sqlComamnd)
                        cmdParameterAdd("@itemType", DbType.Int32, .vDish(i).vItemType, sqlComamnd)
                        cmdParameterAdd("@isLiquor", DbType.Boolean, .vDish(i).vIsLiquor, sqlComamnd)
                        cmdParameterAdd("@requestItemID", DbType.String, .vDish(i).vRequestItemID, sqlComamnd)
                        ' The final parameter fills WHERE [orderDishID] = ?, and the first one
                        ' rewrites the same column with the same value.
                        cmdParameterAdd("@orderDishID119", DbType.String, .vDish(i).vOrderDishID, sqlComamnd)
                    End With

                    qualifyParameterDBCommand(sqlComamnd)
                    sqlComamnd.ExecuteNonQuery()
                Else
                    sqlComamnd.Parameters.Clear()
                    'Insert to orderDish
                    sqlComamnd.CommandText = "INSERT INTO [orderDish](" _
                                            & "[orderDishID]," _
                                            & "[orderID]," _
                                            & "[quantity]," _
                                            & "[itemID]," _
                                            & "[tables]," _
                                            & "[size]," _
                                            & "[changeStatus]," _
                                            & "[status]," _
                                            & "[price]," _
                                            & "[taxRate]," _
                                            & "[printTime]," _
                                            & "[clickTime]," _
                                            & "[modifyBy]," _
                                            & "[addBy]," _
                                            & "[deletedBy]," _
                                            & "[comment]," _
                                            & "[printToWhere]," _
                                            & "[type]," _
                                            & "[lastQuantity]," _
                                            & "[category]," _
                                            & "[priceChange]," _
                                            & "[deletedStatus]," _
                                            & "[taxID]," _
                                            & "[itemType]," _
                                            & "[isLiquor]," _
                                            & "[requestItemID]" _
                                            & ")" _
                                            & "VALUES(?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?)"

                    ' This insert has 26 columns, 26 placeholders and 26 parameters, all in the
                    ' same order as the column list.
                    With initOrder
                        ' The insert binds the dish ID only once, as the first column, and has no
                        ' WHERE key.
                        cmdParameterAdd("@orderDishID120", DbType.String, .vDish(i).vOrderDishID, sqlComamnd)
                        cmdParameterAdd("@orderID121", DbType.String, .vDish(i).vOrderID, sqlComamnd)
                        cmdParameterAdd("@quantity122", DbType.Double, .vDish(i).vQuantity, sqlComamnd)
                        cmdParameterAdd("@itemID ", DbType.String, .vDish(i).vItemID, sqlComamnd)
                        cmdParameterAdd("@tables123", DbType.String, .vDish(i).vTables, sqlComamnd)
                        cmdParameterAdd("@size124", DbType.String, .vDish(i).vSize, sqlComamnd)
                        cmdParameterAdd("@changeStatus125", DbType.String, .vDish(i).vChangeStatus, sqlComamnd)
                        cmdParameterAdd("@status126", DbType.String, .vDish(i).vStatus, sqlComamnd)
                        cmdParameterAdd("@price127", DbType.Double, .vDish(i).vPrice, sqlComamnd)
                        cmdParameterAdd("@taxRate128", DbType.Double, .vDish(i).vTaxRate, sqlComamnd)
                        cmdParameterAdd("@printTime129", DbType.DateTime, .vDish(i).vPrintTime, sqlComamnd)
                        cmdParameterAdd("@clickTime130", DbType.DateTime, .vDish(i).vClickTime, sqlComamnd)
                        cmdParameterAdd("@modifyBy131", DbType.String, .vDish(i).vModifyBy, sqlComamnd)
                        cmdParameterAdd("@addBy132", DbType.String, .vDish(i).vAddBy, sqlComamnd)
                        cmdParameterAdd("@deletedBy133", DbType.String, .vDish(i).vDeletedBy, sqlComamnd)
                        cmdParameterAdd("@comment134", DbType.String, .vDish(i).vComment, sqlComamnd)
                        cmdParameterAdd("@printToWhere135", DbType.Int32, .vDish(i).vPrintToWhere, sqlComamnd)
                        cmdParameterAdd("@type136", DbType.Int32, .vDish(i).vType, sqlComamnd)
                        cmdParameterAdd("@lastQuantity137", DbType.Double, .vDish(i).vLastQuantity, sqlComamnd)
                        cmdParameterAdd("@category138", DbType.String, .vDish(i).vCategory, sqlComamnd)
                        cmdParameterAdd("@priceChange139", DbType.Int32, .vDish(i).vPriceChange, sqlComamnd)
                        cmdParameterAdd("@deletedStatus140", DbType.Int32, .vDish(i).vDeletedStatus, sqlComamnd)
                        cmdParameterAdd("@taxID141", DbType.String, .vDish(i).vTaxID, sqlComamnd)
                        cmdParameterAdd("@itemType142", DbType.Int32, .vDish(i).vItemType, sqlComamnd)
                        cmdParameterAdd("@isLiquor143", DbType.Boolean, .vDish(i).vIsLiquor, sqlComamnd)
                        cmdParameterAdd("@requestItemID144", DbType.String, .vDish(i).vRequestItemID, sqlComamnd)
                    End With
                    qualifyParameterDBCommand(sqlComamnd)
                    ' Each dish row is written before any of its modifiers, so within this
                    ' transaction a modifier row never comes ahead of the dish row it points to.
                    sqlComamnd.ExecuteNonQuery()
                End If

                'Insert into orderSubDish
                With initOrder.vDish
                    ' Each dish's modifiers are written right after that dish, inside the same
                    ' transaction. Each modifier is upserted on its own existence check. A dish
                    ' with an empty vSubDish writes no modifier rows.
                    For j = 0 To initOrder.vDish(i).vSubDish.Count - 1
                        ' With initOrder.vDish makes .Item(i) the current dish, so
                        ' .Item(i).vSubDish.Item(j) is its j-th modifier. Each modifier gets its
                        ' own existence query before it is written.
                        If isExistInOrderSubDish(.Item(i).vSubDish.Item(j).vOrderSubDishID, initConString) = True Then
                            sqlComamnd.Parameters.Clear()

                            'Update orderSubDish
                            sqlComamnd.CommandText = "UPDATE [orderSubDish]SET " _
                                                    & "[orderSubDishID] = ? ," _
                                                    & "[orderDishID] = ? ," _
                                                    & "[quantity] = ? ," _
                                                    & "[itemID] = ? ," _
                                                    & "[status] = ? ," _
                                                    & "[price] = ? ," _
                                                    & "[taxRate] = ? ," _
                                                    & "[comment] = ? ," _
                                                    & "[clickTime] = ? ," _
                                                    & "[printToWhere] = ? ," _
                                                    & "[type] = ? ," _
                                                    & "[color] = ? ," _
                                                    & "[prefixComment] = ? ," _
                                                    & "[cookingStyleAction] = ? ," _
                                                    & "[lastQuantity] = ? ," _
                                                    & "[priceChange] = ? ," _
                                                    & "[deletedStatus] = ? ," _
                                                    & "[taxID] = ? ," _
                                                    & "[itemType] = ? ," _
                                                    & "[size] = ? " _
                                                    & "WHERE orderSubDishID = ? "

                            ' There are 20 SET values plus the modifier ID for WHERE, 21
                            ' parameters in all.
                            cmdParameterAdd("@orderSubDishID", DbType.String, .Item(i).vSubDish.Item(j).vOrderSubDishID, sqlComamnd)
                            ' The modifier's own vOrderDishID is written, not the parent dish's.
                            ' saleForFood reaches modifiers through this column, so a modifier
                            ' whose value names no dish row is absent from its food totals.
                            cmdParameterAdd("@orderDishID145", DbType.String, .Item(i).vSubDish.Item(j).vOrderDishID, sqlComamnd)
                            cmdParameterAdd("@quantity146", DbType.Double, .Item(i).vSubDish.Item(j).vQuantity, sqlComamnd)
                            ' saleForFood joins this itemID to menuSubDish to find the family
                            ' group. Any itemID containing <Disc>Disc</Disc> goes into the
                            ' discount total instead.
                            cmdParameterAdd("@itemID147", DbType.String, .Item(i).vSubDish.Item(j).vItemID, sqlComamnd)
                            cmdParameterAdd("@status148", DbType.String, .Item(i).vSubDish.Item(j).vStatus, sqlComamnd)
                            ' Only nonzero modifier prices appear in saleForFood's totals.
                            cmdParameterAdd("@price149", DbType.Double, .Item(i).vSubDish.Item(j).vPrice, sqlComamnd)
                            cmdParameterAdd("@taxRate150", DbType.Double, .Item(i).vSubDish.Item(j).vTaxRate, sqlComamnd)
                            cmdParameterAdd("@comment151", DbType.String, .Item(i).vSubDish.Item(j).vComment, sqlComamnd)
                            cmdParameterAdd("@clickTime152", DbType.DateTime, .Item(i).vSubDish.Item(j).vClickTime, sqlComamnd)
                            cmdParameterAdd("@printToWhere153", DbType.Int32, .Item(i).vSubDish.Item(j).vPrintToWhere, sqlComamnd)
                            cmdParameterAdd("@type154", DbType.Int32, .Item(i).vSubDish.Item(j).vType, sqlComamnd)
                            cmdParameterAdd("@color", DbType.String, .Item(i).vSubDish.Item(j).vColor, sqlComamnd)
                            cmdParameterAdd("@prefixComment", DbType.String, .Item(i).vSubDish.Item(j).vPrefixComment, sqlComamnd)
                            cmdParameterAdd("@cookingStyleAction", DbType.Int32, .Item(i).vSubDish.Item(j).vCookingStyleAction, sqlComamnd)
                            cmdParameterAdd("@lastQuantity155", DbType.Double, .Item(i).vSubDish.Item(j).vLastQuantity, sqlComamnd)
                            cmdParameterAdd("@priceChange156", DbType.Int32, .Item(i).vSubDish.Item(j).vPriceChange, sqlComamnd)
                            cmdParameterAdd("@deletedStatus157", DbType.Int32, .Item(i).vSubDish.Item(j).vDeletedStatus, sqlComamnd)
                            ' For a live modifier, taxID and itemType come from the parent dish
                            ' (.Item(i)), not from the modifier itself. This holds in both this
                            ' update and the insert below. The deleted-modifier update further
                            ' down takes both values from the modifier's own fields instead.
                            cmdParameterAdd("@taxID158", DbType.String, .Item(i).vTaxID, sqlComamnd)
                            cmdParameterAdd("@itemType159", DbType.Int32, .Item(i).vItemType, sqlComamnd)
                            ' Modifier size is sent as Int32, while dish size is sent as String.
                            cmdParameterAdd("@size160", DbType.Int32, .Item(i).vSubDish.Item(j).vSize, sqlComamnd)
                            ' The closing parameter fills the WHERE key.
                            cmdParameterAdd("@orderSubDishID161", DbType.String, .Item(i).vSubDish.Item(j).vOrderSubDishID, sqlComamnd)

                            qualifyParameterDBCommand(sqlComamnd)
                            sqlComamnd.ExecuteNonQuery()
                        Else
                            ' Clearing here drops the parameters left by the previous modifier or
                            ' by the parent dish's statement.
                            sqlComamnd.Parameters.Clear()
                            'Insert to orderSubDish
                            sqlComamnd.CommandText = "INSERT INTO [orderSubDish](" _
                                                    & "[orderSubDishID]," _
                                                    & "[orderDishID]," _
                                                    & "[quantity]," _
                                                    & "[itemID]," _
                                                    & "[status]," _
                                                    & "[price]," _
                                                    & "[taxRate]," _
                                                    & "[comment]," _
                                                    & "[clickTime]," _
                                                    & "[printToWhere]," _
                                                    & "[type]," _
                                                    & "[color]," _
                                                    & "[prefixComment]," _
                                                    & "[cookingStyleAction]," _
                                                    & "[lastQuantity]," _
                                                    & "[priceChange]," _
                                                    & "[deletedStatus]," _
                                                    & "[taxID]," _
                                                    & "[itemType]," _
                                                    & "[size]" _
                                                    & ")" _
                                                    & "VALUES(?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?)"

                            ' This insert has 20 columns and 20 parameters, in the column list's
                            ' order.
                            cmdParameterAdd("@orderSubDishID162", DbType.String, .Item(i).vSubDish.Item(j).vOrderSubDishID, sqlComamnd)
                            cmdParameterAdd("@orderDishID163", DbType.String, .Item(i).vSubDish.Item(j).vOrderDishID, sqlComamnd)
                            cmdParameterAdd("@quantity164", DbType.Double, .Item(i).vSubDish.Item(j).vQuantity, sqlComamnd)
                            cmdParameterAdd("@itemID165", DbType.String, .Item(i).vSubDish.Item(j).vItemID, sqlComamnd)
                            cmdParameterAdd("@status166", DbType.String, .Item(i).vSubDish.Item(j).vStatus, sqlComamnd)
                            cmdParameterAdd("@price167", DbType.Double, .Item(i).vSubDish.Item(j).vPrice, sqlComamnd)
                            cmdParameterAdd("@taxRate168", DbType.Double, .Item(i).vSubDish.Item(j).vTaxRate, sqlComamnd)
                            cmdParameterAdd("@comment169", DbType.String, .Item(i).vSubDish.Item(j).vComment, sqlComamnd)
                            cmdParameterAdd("@clickTime170", DbType.DateTime, .Item(i).vSubDish.Item(j).vClickTime, sqlComamnd)
                            cmdParameterAdd("@printToWhere171", DbType.Int32, .Item(i).vSubDish.Item(j).vPrintToWhere, sqlComamnd)
                            cmdParameterAdd("@type172", DbType.Int32, .Item(i).vSubDish.Item(j).vType, sqlComamnd)
                            cmdParameterAdd("@color173", DbType.String, .Item(i).vSubDish.Item(j).vColor, sqlComamnd)
                            cmdParameterAdd("@prefixComment174", DbType.String, .Item(i).vSubDish.Item(j).vPrefixComment, sqlComamnd)
                            cmdParameterAdd("@cookingStyleAction175", DbType.Int32, .Item(i).vSubDish.Item(j).vCookingStyleAction, sqlComamnd)
                            cmdParameterAdd("@lastQuantity176", DbType.Double, .Item(i).vSubDish.Item(j).vLastQuantity, sqlComamnd)
                            cmdParameterAdd("@priceChange177", DbType.Int32, .Item(i).vSubDish.Item(j).vPriceChange, sqlComamnd)
                            cmdParameterAdd("@deletedStatus178", DbType.Int32, .Item(i).vSubDish.Item(j).vDeletedStatus, sqlComamnd)
                            cmdParameterAdd("@taxID179", DbType.String, .Item(i).vTaxID, sqlComamnd)
                            cmdParameterAdd("@itemType180", DbType.Int32, .Item(i).vItemType, sqlComamnd)
                            cmdParameterAdd("@size181", DbType.Int32, .Item(i).vSubDish.Item(j).vSize, sqlComamnd)
                            qualifyParameterDBCommand(sqlComamnd)
                            sqlComamnd.ExecuteNonQuery()
                        End If
                    Next
                End With
            Next

            'Update deleted All
            For i = 0 To initOrder.vDeletedDish.Count - 1

                'Update deleted Dish
                If isExistInOrderDish(initOrder.vDeletedDish(i).vOrderDishID, initConString) Then

                    ' Deleted dishes are upserted the same way as live ones. A deleted dish with
                    ' no row yet is inserted carrying its deleted state, and an existing row is
                    ' kept and rewritten rather than removed. Only the dish row is written here. A
                    ' deleted dish's own modifiers are not walked; modifiers reach the database as
                    ' deleted only through vDeletedSubDish.
                    sqlComamnd.Parameters.Clear()
                    ' Unlike the live-dish update, this statement has no category column, so a
                    ' deleted dish keeps the category already stored for it. The insert below does
                    ' include category. That makes 25 SET values plus the WHERE key, 26 parameters
                    ' in all.
                    sqlComamnd.CommandText = "UPDATE [orderDish]SET " _
                                                        & "[orderDishID] = ? ," _
                                                        & "[orderID] = ? ," _
                                                        & "[quantity] = ? ," _
                                                        & "[itemID] = ? ," _
                                                        & "[tables] =? ," _
                                                        & "[size] = ? ," _
                                                        & "[changeStatus] = ? ," _
                                                        & "[status] = ? ," _
                                                        & "[price] = ? ," _
                                                        & "[taxRate] = ? ," _
                                                        & "[printTime] = ? ," _
                                                        & "[clickTime] = ? ," _
                                                        & "[modifyBy] = ? ," _
                                                        & "[addBy] = ? ," _
                                                        & "[deletedBy] = ? ," _
                                                        & "[comment] = ? ," _
                                                        & "[printToWhere] = ? ," _
                                                        & "[type] = ? ," _
                                                        & "[lastQuantity] = ? ," _
                                                        & "[priceChange] = ? ," _
                                                        & "[deletedStatus] = ? ," _
                                                        & "[taxID] = ? ," _
                                                        & "[itemType] = ? ," _
                                                        & "[isLiquor] = ? ," _
                                                        & "[requestItemID] = ?  " _
                                                        & "WHERE [orderDishID] = ? "
                    ' The order of these calls must follow the statement above, which lacks
                    ' category. Adding a column there means adding its parameter at the same
                    ' position here.
                    With initOrder.vDeletedDish
                        ' With initOrder.vDeletedDish makes .Item(i) the current deleted dish.
                        cmdParameterAdd("@orderDishID182", DbType.String, .Item(i).vOrderDishID, sqlComamnd)
                        cmdParameterAdd("@orderID183", DbType.String, .Item(i).vOrderID, sqlComamnd)
                        cmdParameterAdd("@quantity184", DbType.Double, .Item(i).vQuantity, sqlComamnd)
                        cmdParameterAdd("@itemID185", DbType.String, .Item(i).vItemID, sqlComamnd)
                        cmdParameterAdd("@tables186", DbType.String, .Item(i).vTables, sqlComamnd)
                        cmdParameterAdd("@size187", DbType.String, .Item(i).vSize, sqlComamnd)
                        cmdParameterAdd("@changeStatus188", DbType.String, .Item(i).vChangeStatus, sqlComamnd)
                        ' The deleted dish's own status is written as it stands. Whether
                        ' saleForFood excludes the dish depends on that value being "Deleted".
                        cmdParameterAdd("@status189", DbType.String, .Item(i).vStatus, sqlComamnd)
                        cmdParameterAdd("@price190", DbType.Double, .Item(i).vPrice, sqlComamnd)
                        cmdParameterAdd("@taxRate191", DbType.Double, .Item(i).vTaxRate, sqlComamnd)
                        cmdParameterAdd("@printTime192", DbType.DateTime, .Item(i).vPrintTime, sqlComamnd)
                        cmdParameterAdd("@clickTime193", DbType.DateTime, .Item(i).vClickTime, sqlComamnd)
                        cmdParameterAdd("@modifyBy194", DbType.String, .Item(i).vModifyBy, sqlComamnd)
                        cmdParameterAdd("@addBy195", DbType.String, .Item(i).vAddBy, sqlComamnd)
                        cmdParameterAdd("@deletedBy196", DbType.String, .Item(i).vDeletedBy, sqlComamnd)
                        cmdParameterAdd("@comment197", DbType.String, .Item(i).vComment, sqlComamnd)
                        cmdParameterAdd("@printToWhere198", DbType.Int32, .Item(i).vPrintToWhere, sqlComamnd)
                        cmdParameterAdd("@type199", DbType.Int32, .Item(i).vType, sqlComamnd)
                        cmdParameterAdd("@lastQuantity200", DbType.Double, .Item(i).vLastQuantity, sqlComamnd)
                        cmdParameterAdd("@priceChange201", DbType.Int32, .Item(i).vPriceChange, sqlComamnd)
                        ' deletedStatus is written as it stands. When the pruning block ran, a
                        ' deleted dish with status "Deleted" and deletedStatus 0 reaches this
                        ' point only if it had been saved before.
                        cmdParameterAdd("@deletedStatus202", DbType.Int32, .Item(i).vDeletedStatus, sqlComamnd)
                        cmdParameterAdd("@taxID203", DbType.String, .Item(i).vTaxID, sqlComamnd)
                        cmdParameterAdd("@itemType204", DbType.Int32, .Item(i).vItemType, sqlComamnd)
                        cmdParameterAdd("@isLiquor205", DbType.Boolean, .Item(i).vIsLiquor, sqlComamnd)
                        cmdParameterAdd("@requestItemID206", DbType.String, .Item(i).vRequestItemID, sqlComamnd)
                        cmdParameterAdd("@orderDishID207", DbType.String, .Item(i).vOrderDishID, sqlComamnd)

                        qualifyParameterDBCommand(sqlComamnd)
                        sqlComamnd.ExecuteNonQuery()
                    End With

                Else
                    sqlComamnd.Parameters.Clear()

                    'Insert to orderDish
                    sqlComamnd.CommandText = "INSERT INTO [orderDish](" _
                                            & "[orderDishID]," _
                                            & "[orderID]," _
                                            & "[quantity]," _
                                            & "[itemID]," _
                                            & "[tables]," _
                                            & "[size]," _
                                            & "[changeStatus]," _
                                            & "[status]," _
                                            & "[price]," _
                                            & "[taxRate]," _
                                            & "[printTime]," _
                                            & "[clickTime]," _
                                            & "[modifyBy]," _
                                            & "[addBy]," _
                                            & "[deletedBy]," _
                                            & "[comment]," _
                                            & "[printToWhere]," _
                                            & "[type]," _
                                            & "[lastQuantity]," _
                                            & "[category]," _
                                            & "[priceChange]," _
                                            & "[deletedStatus]," _
                                            & "[taxID]," _
                                            & "[itemType]," _
                                            & "[isLiquor]," _
                                            & "[requestItemID]" _
                                            & ")" _
                                            & "VALUES(?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?)"

                    ' This uses the same 26 columns and order as the live-dish insert, including
                    ' category.
                    With initOrder.vDeletedDish
                        cmdParameterAdd("@orderDishID208", DbType.String, .Item(i).vOrderDishID, sqlComamnd)
                        cmdParameterAdd("@orderID209", DbType.String, .Item(i).vOrderID, sqlComamnd)
                        cmdParameterAdd("@quantity210", DbType.Double, .Item(i).vQuantity, sqlComamnd)
                        cmdParameterAdd("@ itemID ", DbType.String, .Item(i).vItemID, sqlComamnd)
                        cmdParameterAdd("@tables211", DbType.String, .Item(i).vTables, sqlComamnd)
                        cmdParameterAdd("@size212", DbType.String, .Item(i).vSize, sqlComamnd)
                        cmdParameterAdd("@changeStatus213", DbType.String, .Item(i).vChangeStatus, sqlComamnd)
                        cmdParameterAdd("@status214", DbType.String, .Item(i).vStatus, sqlComamnd)
                        cmdParameterAdd("@price215", DbType.Double, .Item(i).vPrice, sqlComamnd)
                        cmdParameterAdd("@taxRate216", DbType.Double, .Item(i).vTaxRate, sqlComamnd)
                        cmdParameterAdd("@printTime217", DbType.DateTime, .Item(i).vPrintTime, sqlComamnd)
                        cmdParameterAdd("@clickTime218", DbType.DateTime, .Item(i).vClickTime, sqlComamnd)
                        cmdParameterAdd("@modifyBy219", DbType.String, .Item(i).vModifyBy, sqlComamnd)
                        cmdParameterAdd("@addBy220", DbType.String, .Item(i).vAddBy, sqlComamnd)
                        cmdParameterAdd("@deletedBy221", DbType.String, .Item(i).vDeletedBy, sqlComamnd)
                        cmdParameterAdd("@comment222", DbType.String, .Item(i).vComment, sqlComamnd)
                        cmdParameterAdd("@printToWhere223", DbType.Int32, .Item(i).vPrintToWhere, sqlComamnd)
                        cmdParameterAdd("@type224", DbType.Int32, .Item(i).vType, sqlComamnd)
                        cmdParameterAdd("@lastQuantity225", DbType.Double, .Item(i).vLastQuantity, sqlComamnd)
                        cmdParameterAdd("@category226", DbType.String, .Item(i).vCategory, sqlComamnd)
                        cmdParameterAdd("@priceChange227", DbType.Int32, .Item(i).vPriceChange, sqlComamnd)
                        cmdParameterAdd("@deletedStatus228", DbType.Int32, .Item(i).vDeletedStatus, sqlComamnd)
                        cmdParameterAdd("@taxID229", DbType.String, .Item(i).vTaxID, sqlComamnd)
                        cmdParameterAdd("@itemType230", DbType.Int32, .Item(i).vItemType, sqlComamnd)
                        cmdParameterAdd("@isLiquor231", DbType.Boolean, .Item(i).vIsLiquor, sqlComamnd)
                        cmdParameterAdd("@requestItemID232", DbType.String, .Item(i).vRequestItemID, sqlComamnd)
                    End With
                    qualifyParameterDBCommand(sqlComamnd)
                    sqlComamnd.ExecuteNonQuery()
                End If
            Next

            'Update subDish
            For i = 0 To initOrder.vDeletedSubDish.Count - 1
                ' Deleted modifiers are only ever updated. One with no row in the database is
                ' skipped and never inserted, unlike deleted dishes, which are inserted when
                ' missing.
                If isExistInOrderSubDish(initOrder.vDeletedSubDish(i).vOrderSubDishID, initConString) Then
                    sqlComamnd.Parameters.Clear()

                    'Update orderSubDish
                    sqlComamnd.CommandText = "UPDATE [orderSubDish]SET " _
                                            & "[orderSubDishID] = ? ," _
                                            & "[orderDishID] = ? ," _
                                            & "[quantity] = ? ," _
                                            & "[itemID] = ? ," _
                                            & "[status] = ? ," _
                                            & "[price] = ? ," _
                                            & "[taxRate] = ? ," _
                                            & "[comment] = ? ," _
                                            & "[clickTime] = ? ," _
                                            & "[printToWhere] = ? ," _
                                            & "[type] = ? ," _
                                            & "[color] = ? ," _
                                            & "[prefixComment] = ? ," _
                                            & "[cookingStyleAction] = ? ," _
                                            & "[lastQuantity] = ? ," _
                                            & "[size] = ? ," _
                                            & "[priceChange] = ? ," _
                                            & "[deletedStatus] = ? ," _
                                            & "[taxID] = ? ," _
                                            & "[itemType] = ?  " _
                                            & "WHERE orderSubDishID = ? "


                    ' In this statement size comes before priceChange, unlike the live-modifier
                    ' update, and the parameters follow that order. Here taxID and itemType are
                    ' the modifier's own values.
                    With initOrder.vDeletedSubDish
                        ' With initOrder.vDeletedSubDish makes .Item(i) the current deleted
                        ' modifier.
                        cmdParameterAdd("@orderSubDishID233", DbType.String, .Item(i).vOrderSubDishID, sqlComamnd)
                        cmdParameterAdd("@orderDishID234", DbType.String, .Item(i).vOrderDishID, sqlComamnd)
                        cmdParameterAdd("@quantity235", DbType.Double, .Item(i).vQuantity, sqlComamnd)
                        cmdParameterAdd("@itemID236", DbType.String, .Item(i).vItemID, sqlComamnd)
                        cmdParameterAdd("@status237", DbType.String, .Item(i).vStatus, sqlComamnd)
                        cmdParameterAdd("@price238", DbType.Double, .Item(i).vPrice, sqlComamnd)
                        cmdParameterAdd("@taxRate239", DbType.Double, .Item(i).vTaxRate, sqlComamnd)
                        cmdParameterAdd("@comment240", DbType.String, .Item(i).vComment, sqlComamnd)
                        cmdParameterAdd("@clickTime241", DbType.DateTime, .Item(i).vClickTime, sqlComamnd)
                        cmdParameterAdd("@printToWhere242", DbType.Int32, .Item(i).vPrintToWhere, sqlComamnd)
                        cmdParameterAdd("@type243", DbType.Int32, .Item(i).vType, sqlComamnd)
                        cmdParameterAdd("@color244", DbType.String, .Item(i).vColor, sqlComamnd)
                        cmdParameterAdd("@prefixComment245", DbType.String, .Item(i).vPrefixComment, sqlComamnd)
                        cmdParameterAdd("@cookingStyleAction246", DbType.Int32, .Item(i).vCookingStyleAction, sqlComamnd)
                        cmdParameterAdd("@lastQuantity247", DbType.Double, .Item(i).vLastQuantity, sqlComamnd)
                        cmdParameterAdd("@size248", DbType.Int32, .Item(i).vSize, sqlComamnd)
                        cmdParameterAdd("@priceChange249", DbType.Int32, .Item(i).vPriceChange, sqlComamnd)
                        cmdParameterAdd("@deletedStatus250", DbType.Int32, .Item(i).vDeletedStatus, sqlComamnd)
                        cmdParameterAdd("@taxID251", DbType.String, .Item(i).vTaxID, sqlComamnd)
                        cmdParameterAdd("@itemType252", DbType.Int32, .Item(i).vItemType, sqlComamnd)
                        ' The last parameter fills WHERE orderSubDishID = ?.
                        cmdParameterAdd("@orderSubDishID253", DbType.String, .Item(i).vOrderSubDishID, sqlComamnd)
                    End With

                    qualifyParameterDBCommand(sqlComamnd)
                    sqlComamnd.ExecuteNonQuery()

                End If
            Next

            ' The commit happens only after the order, every dish, every modifier and every
            ' deleted item has been written. The first exception skips it.
            sqlTransaction.Commit()

        Catch ex As Exception
            ' Any exception in the transaction ends up here, including one raised by an existence
            ' check.
            isError = True
            ' This undoes every row written in this call. Saved flags turned on by this call are
            ' turned off again; pruned lists and the new snapshot stay in place.
            sqlTransaction.Rollback()
            ' Only the recorded items are walked, so each flag returns to the value it had before
            ' the call. When the serialization block was skipped, both lists are empty and nothing
            ' changes.
            For Each tmpFlaggedDish In tmpNewlyFlaggedDish
                tmpFlaggedDish.vIsSavedInDB = False
            Next
            For Each tmpFlaggedSubDish In tmpNewlyFlaggedSubDish
                tmpFlaggedSubDish.vIsSavedInDB = False
            Next
            ' Errors are displayed with True in both flag positions. saleForFood instead forwards
            ' its caller's initShowMsg.
            displayError(ex, errorType.sql, True, "", True)
        Finally
            ' The connection is closed on both success and failure, but only when it was closed
            ' before this method opened it.
            If oldState = ConnectionState.Closed Then
                sqlConnect.Close()
            End If
        End Try

        ' The customer record takes the order's ID as its customer ID, so each order's customer
        ' details are saved under that order. This also overwrites vCustomerInfo.vCustomerID on
        ' the caller's object, because initOrder is passed ByRef and changed in place.
        initOrder.vCustomerInfo.vCustomerID = initOrder.vOrderID
        ' This runs after the transaction has finished and outside it, even when the order was
        ' rolled back. A failure here makes the method return False, but an order that already
        ' committed stays committed. The customer save and the order save are not atomic together.
        If saveOrderCustomer(initOrder.vCustomerInfo, initConString) = False Then
            ' Setting isError here never clears a True left by the Catch, so either failure alone
            ' makes the method return False.
            isError = True
        End If

        ' This is True only when the transaction committed and the customer save also succeeded.
        Return Not isError

    End Function

End Class

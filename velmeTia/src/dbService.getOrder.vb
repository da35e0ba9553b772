Partial Public Class dbService

    ''' <summary>
    ''' Builds a full order from the database. If serialised objects are allowed, it first returns
    ''' the result of getOrderDBSerializeObject when that result carries an order ID. Otherwise it
    ''' reads the order row, then every non-deleted dish with its sub-dishes into vDish, then a
    ''' flag-chosen set of deleted dishes into vDeletedDish, and finally the customer info. Any
    ''' error along the way makes it return a new, unfilled order instead of partial data.
    ''' </summary>
    Public Function getOrderDB(ByVal initOrderID As String, Optional ByVal initIsIncludeDeleteDish As Boolean = False, Optional ByVal initIsIncludeDeleteSubDish As Boolean = False, Optional ByVal initIsIncludeAllDeleteDishAndSubDish As Boolean = False, Optional ByVal initShowMsg As Boolean = True, Optional initDoNotUseSerialObject As Boolean = False, Optional ByVal initConString As String = "", Optional initOnlyIncludeDishAfterSentKitchen As Boolean = False) As order
        Dim err As Boolean
        ' An empty connection string falls back to trnConString, and that resolved string is used
        ' for the serialised lookup, both connections and the customer-info query.
        If initConString = "" Then initConString = trnConString

        ' The serialised shortcut needs both the restaurant-wide setting and this call's
        ' initDoNotUseSerialObject to allow it. If it is skipped or yields no order ID, the code
        ' falls through to the row-by-row read below.
        If Not defineVariable.restaurant.vDoNotUseSerialObject AndAlso Not initDoNotUseSerialObject Then
            Dim SerialObj As order = getOrderDBSerializeObject(initOrderID, initIsIncludeDeleteDish, initIsIncludeDeleteSubDish, initIsIncludeAllDeleteDishAndSubDish, initShowMsg, initConString)
            If SerialObj.vOrderID <> "" Then
                Return SerialObj
            End If
        End If

        ' This connection serves the order query and both dish queries. Its dish reader stays open
        ' while each dish's sub-dishes are fetched.
        Dim con As System.Data.Common.DbConnection = DBfactory.CreateConnection
        con.ConnectionString = initConString
        Dim cmd As System.Data.Common.DbCommand = con.CreateCommand


        ' This second connection runs the per-dish sub-dish queries, so they never share a
        ' connection with the dish reader that is still open on con.
        Dim conChild As System.Data.Common.DbConnection = DBfactory.CreateConnection
        conChild.ConnectionString = initConString
        Dim cmdChild As System.Data.Common.DbCommand = con.CreateCommand

        Dim dr As System.Data.Common.DbDataReader
        Dim drChild As System.Data.Common.DbDataReader

        Dim readOrder As New order
        Dim readDish As orderDish
        Dim readOrderSubDish As orderSubDish

        Dim customerInfo As New customerInfo


        cmd.Connection = con
        cmd.CommandType = CommandType.Text
        ' The default timeout is 90 seconds. A positive terminal setting overrides it, while zero
        ' or a negative value keeps 90. The same rule is applied to cmdChild below.
        cmd.CommandTimeout = 90
        If defineVariable.rstTerminalInfo.vSqlCommandTimeOut > 0 Then
            cmd.CommandTimeout = defineVariable.rstTerminalInfo.vSqlCommandTimeOut
        End If
        cmdChild.CommandType = CommandType.Text
        cmdChild.Connection = conChild
        cmdChild.CommandTimeout = 90
        If defineVariable.rstTerminalInfo.vSqlCommandTimeOut > 0 Then
            cmdChild.CommandTimeout = defineVariable.rstTerminalInfo.vSqlCommandTimeOut
        End If


        ' Each ? is bound to a parameter in the order the parameters are added, so the
        ' cmdParameterAdd calls must follow the order of the placeholders. Parameters are cleared
        ' before every reuse of the command.
        cmd.CommandText = "SELECT * FROM [order] WHERE [orderID] =  ? "
        cmdParameterAdd("@orderID", DbType.String, initOrderID, cmd)

        ' The starting state is recorded so that the Finally block closes con only if this method
        ' was the one that opened it.
        Dim initStateOrderConnection = con.State

        Try
            If con.State = ConnectionState.Closed Then con.Open()

            qualifyParameterDBCommand(cmd)
            dr = cmd.ExecuteReader(System.Data.CommandBehavior.Default)
            ' If no row matches, readOrder stays unfilled, and the dish queries below key on
            ' readOrder.vOrderID rather than on initOrderID.
            While dr.Read
                With readOrder
                    .vOrderID = CStr(dr.Item("orderID"))
                    .vStoreID = dr.Item("storeID").ToString
                    ' terminalNo goes through valDB with -1 as its fallback. Most columns from
                    ' here to autoSendTime, by contrast, are converted directly with CDbl, CInt,
                    ' CDate or CBool.
                    .vTerminalNo = CInt(posCommonApi.valDB(dr.Item("terminalNo"), -1))
                    .vCustomerID = dr.Item("customerID").ToString
                    .vCustomerFName = dr.Item("customerFName").ToString
                    .vCustomerLName = dr.Item("customerLName").ToString
                    ' A DBNull in any directly converted column makes the conversion throw. The
                    ' outer Catch then sets err, and the caller receives an empty order.
                    .vInvoiceNo = CDbl(dr.Item("invoiceNo"))
                    .vGuestNo = CInt(dr.Item("guestNo"))
                    .vTables = dr.Item("tables").ToString
                    .vCheckInTime = CDate(dr.Item("checkInTime"))
                    .vCheckOutTime = CDate(dr.Item("checkOutTime"))
                    .vInitialOrderBy = dr.Item("initialOrderBy").ToString
                    .vInitialOrderTime = CDate(dr.Item("initialOrderTime"))
                    .vModifyOrderBy = dr.Item("modifyOrderBy").ToString
                    .vModifyOrderTime = CDate(dr.Item("modifyOrderTime"))
                    .vDeleteOrderBy = dr.Item("deleteOrderBy").ToString
                    .vDeleteOrderTime = CDate(dr.Item("deleteOrderTime"))
                    .vInvoiceOrderBy = dr.Item("invoiceOrderBy").ToString
                    .vInvoiceOrderTime = CDate(dr.Item("invoiceOrderTime"))
                    .vOrderStatus = dr.Item("orderStatus").ToString
                    .vOrderType = dr.Item("orderType").ToString
                    .vTax = CDbl(dr.Item("tax"))
                    .vTaxRate = CDbl(dr.Item("taxRate"))
                    .vDiscount = CDbl(dr.Item("discount"))
                    .vDiscountRate = CDbl(dr.Item("discountRate"))
                    .vTip = CDbl(dr.Item("tip"))
                    .vTipRate = CDbl(dr.Item("tipRate"))
                    .vSubTotal = CDbl(dr.Item("subTotal"))
                    .vTotal = CDbl(dr.Item("total"))
                    .vChangeAmount = CDbl(dr.Item("changeAmount"))
                    .vPaidAmount = CDbl(dr.Item("paidAmount"))
                    .vPaymentType = dr.Item("paymentType").ToString
                    .vPaymentTypeID = dr.Item("paymentTypeID").ToString
                    .vRemark = dr.Item("remark").ToString
                    .vDeliveryFee = CDbl(dr.Item("deliveryFee"))
                    .vSplitAmount = CDbl(dr.Item("splitAmount"))
                    .vSplitStatus = CDbl(dr.Item("splitStatus"))
                    .vGratuity = CDbl(dr.Item("gratuity"))
                    .vSplitOrderID = dr.Item("splitOrderID").ToString
                    .vIsAutoSent = CBool(dr.Item("isAutoSent"))
                    .vIsDiscountByPercent = CBool(dr.Item("isDiscountbyPercent"))
                    .vIsTipByPercent = CBool(dr.Item("isTipByPercent"))
                    .vAutoSendTime = CDate(dr.Item("autoSendTime"))
                    .vLastUpdateTime = CDate(dr.Item("lastUpdateTime"))
                    .vLastAddDishTime = CDate(dr.Item("lastAddDishTime"))
                    .vPrintNumReceipt = CInt(dr.Item("printNumReceipt"))
                    .vPrintNumTakeout = CInt(dr.Item("printNumTakeout"))
                    .vPrintNumKitchen = CInt(dr.Item("printNumkitchen"))
                    .vTicketNo = CDbl(dr.Item("ticketNo"))
                    .vAssignDeliveryEmpId = CStr(dr.Item("assignDeliveryEmpID"))
                    .vMiniDeliveryMoney = CDbl(dr.Item("miniDeliveryMoney"))
                    .vDeliveryChargeFee = CDbl(dr.Item("deliveryChargeFee"))
                    .vIsAutoTip = CBool(dr.Item("isAutoTip"))
                    .vNumberOfGuestForAutoTip = CInt(dr.Item("numberOfGuestForAutoTip"))
                    .vAutoTipRate = CDbl(dr.Item("autoTipRate"))
                    .vIsNoTax = CBool(dr.Item("isNoTax"))
                    .vCoupon = CDbl(dr.Item("coupon"))
                    .vCouponRate = CDbl(dr.Item("couponRate"))
                    .vCouponID = CStr(dr.Item("couponID"))
                    .vRewardID = CStr(dr.Item("rewardID"))
                    .vIsAutoSendByDish = CBool(dr.Item("isAutoSendByDish"))
                    .vXmlCategory = CStr(dr.Item("xmlCategory"))
                    .vIsCouponByPercent = CBool(dr.Item("isCouponByPercent"))
                    .vDiscountID = dr.Item("discountID").ToString
                    .vVipID = dr.Item("vipID").ToString
                    .vVipDiscount = CDbl(dr.Item("vipDiscount"))
                    .vVipDiscountRate = CDbl(dr.Item("vipDiscountRate"))
                    .vIsVipByPercentage = CBool(dr.Item("isVipByPercentage"))
                    .vAuthCode = dr.Item("authCode").ToString
                    .vAsOfDay = dr.Item("asOfDay").ToString
                    .vAsOfTime = dr.Item("asOfTime").ToString
                    .vTableGroup = dr.Item("tableGroup").ToString
                    .vTaxID = dr.Item("taxID").ToString
                    ' From here on, most columns go through valDB with 0 as the fallback, and the
                    ' ToString reads turn DBNull into an empty string.
                    .vTaxRateIfRequestTaxForBar = posCommonApi.valDB(dr.Item("taxRateIfRequestTaxForBar"), 0)
                    .vRoundOffMoney = posCommonApi.valDB(dr.Item("roundOffMoney"), 0)
                    .vIsRequestTaxIfOrderFoodInBar = CBool(posCommonApi.valDB(dr.Item("isRequestTaxIfOrderFoodInBar"), 0))
                    .vKitchenDisplayStatus = posCommonApi.valDB(dr.Item("kitchenDisplayStatus"), 0)
                    .vOriginalOrderID = dr.Item("originalOrderID").ToString
                    .vIsRoundOffAmount = CBool(posCommonApi.valDB(dr.Item("isRoundOffAmount"), 0))
                    .vIsAutoMiscCharge = CBool(posCommonApi.valDB(dr.Item("isAutoMiscCharge"), 0))
                    .vNumberOfGuestForAutoMiscCharge = posCommonApi.valDB(dr.Item("numberOfGuestForAutoMiscCharge"), 0)
                    .vAutoMiscChargeRate = posCommonApi.valDB(dr.Item("autoMiscChargeRate"), 0)
                    .vDoNotIncludeTaxforMisCharge = CBool(posCommonApi.valDB(dr.Item("doNotIncludeTaxforMisCharge"), 0))
                    .vMiscCharge = posCommonApi.valDB(dr.Item("miscCharge"), 0)
                    .vMiscChargeRate = posCommonApi.valDB(dr.Item("miscChargeRate"), 0)
                    .vIsMiscChargeByPercent = CBool(posCommonApi.valDB(dr.Item("isMiscChargeByPercent"), 0))
                    .vTypeOrder = posCommonApi.valDB(dr.Item("typeOrder"), 0)
                    .vIsPayByWebOrder = CBool(posCommonApi.valDB(dr.Item("isPayByWebOrder"), 0))
                    .vWebOrderInvoiceNo = posCommonApi.valDB(dr.Item("webOrderInvoiceNo"), 0)
                    .vWebOrderXmlNote = dr.Item("webOrderXmlNote").ToString
                    .vXmlNote = dr.Item("xmlNote").ToString
                    .vDoNotIncludedTaxForDeliveryFee = CBool(posCommonApi.valDB(dr.Item("doNotIncludedTaxForDeliveryFee"), 0))
                    .vDepositAmount = posCommonApi.valDB(dr.Item("depositAmount"), 0)
                    .vIsClosedOrder = CBool(posCommonApi.valDB(dr.Item("isClosedOrder"), 0))
                    .vSerializeOrder = dr.Item("serializeOrder").ToString
                    .vSecondInitialOrderBy = dr.Item("secondInitialOrderBy").ToString
                    .vIsAllDiscountAfterTax = CBool(posCommonApi.valDB(dr.Item("isAllDiscountAfterTax"), 0))
                    .vTotalItemDiscount = posCommonApi.valDB(dr.Item("totalItemDiscount"), 0)
                    .vIsAfterTaxCouponDisc = CBool(posCommonApi.valDB(dr.Item("isAfterTaxCouponDisc"), 0))
                    .vOriginalTotal = posCommonApi.valDB(dr.Item("originalTotal"), 0)
                    .vUseOriginalTotalCalculateTip = CBool(posCommonApi.valDB(dr.Item("useOriginalTotalCalculateTip"), 0))
                    .vTotalOrderDiscount = posCommonApi.valDB(dr.Item("totalOrderDiscount"), 0)
                    .vHostStatus = CInt(posCommonApi.valDB(dr.Item("hostStatus"), 0))
                    .vHostByID = dr.Item("hostByID").ToString
                    .vChildrenGuestNo = posCommonApi.valDB(dr.Item("childrenGuestNo"), 0)
                    ' The two delivery times are assigned without conversion inside their own Try.
                    ' If either read fails, the failure is swallowed and the order read continues,
                    ' so the properties can be left unset.
                    Try
                        .vDeliveryDepartTime = dr.Item("deliveryDepartTime")
                        .vDeliveryArrivedTime = dr.Item("deliveryArrivedTime")
                    Catch ex As Exception

                    End Try
                    .vDeliveryStatus = posCommonApi.valDB(dr.Item("deliveryStatus"), 0)
                    .vClosedOutID = dr.Item("closedOutID").ToString
                    .vIsClosedOut = CBool(posCommonApi.valDB(dr.Item("isClosedOut"), 0))
                    .vIsClearForTable = CBool(posCommonApi.valDB(dr.Item("isClearForTable"), 0))
                    .vSurcharge = posCommonApi.valDB(dr.Item("surcharge"), 0)
                    .vStrSurcharge = dr.Item("strSurcharge").ToString
                End With
            End While
            ' The reader must be closed before cmd is reused for the dish query on the same
            ' connection.
            dr.Close()

            ' The command object is reused, so the order-ID parameter has to be removed before new
            ' ones are bound.
            cmd.Parameters.Clear()
            ' This selects every dish of the order whose status is not "Deleted", in the order the
            ' dishes were clicked. The matching rows go into vDish.
            cmd.CommandText = "SELECT *  FROM [orderDish] WHERE [orderID] =  ?  and [status] <> ? order by [clickTime] ASC"

            cmdParameterAdd("@orderID1", DbType.String, readOrder.vOrderID, cmd)
            cmdParameterAdd("@status", DbType.String, "Deleted", cmd)

            qualifyParameterDBCommand(cmd)
            dr = cmd.ExecuteReader(System.Data.CommandBehavior.Default)
            While dr.Read
                readDish = New orderDish
                With readDish
                    .vOrderDishID = dr.Item("orderDishID").ToString
                    .vOrderID = dr.Item("orderID").ToString
                    .vQuantity = CDbl(dr.Item("quantity"))
                    .vItemID = dr.Item("itemID").ToString
                    .vTables = dr.Item("tables").ToString
                    ' Here vSize takes the raw text. The deleted-dish loop, by contrast, passes
                    ' the value through CInt as well.
                    .vSize = dr.Item("size").ToString
                    .vChangeStatus = dr.Item("changeStatus").ToString
                    .vStatus = dr.Item("status").ToString
                    .vPrice = CDbl(dr.Item("price"))
                    .vTaxRate = CDbl(dr.Item("taxRate"))
                    .vPrintTime = CDate(dr.Item("printTime"))
                    .vClickTime = CDate(dr.Item("clickTime"))
                    .vModifyBy = dr.Item("modifyBy").ToString
                    .vAddBy = dr.Item("addBy").ToString
                    .vDeletedBy = dr.Item("deletedBy").ToString
                    .vComment = dr.Item("comment").ToString
                    .vPrintToWhere = CInt(dr.Item("printToWhere"))
                    ' type is read as text and then passed to CInt. An empty or non-numeric value
                    ' throws, and that exception is caught by the outer handler.
                    .vType = CInt(dr.Item("type").ToString)
                    .vLastQuantity = CDbl(dr.Item("lastQuantity"))
                    .vPriceChange = CInt(dr.Item("priceChange"))
                    .vDeletedStatus = CInt(dr.Item("deletedStatus"))
                    .vTaxID = dr.Item("taxID").ToString
                    .vItemType = posCommonApi.valDB(dr.Item("itemType"), 0)
                    .vIsLiquor = CBool(posCommonApi.valDB(dr.Item("isLiquor"), 0))
                    .vCategory = dr.Item("category").ToString
                    .vRequestItemID = dr.Item("requestItemID").ToString
                    ' Marks each dish as loaded from the database. Sub-dishes get the same marking
                    ' further down.
                    .vIsSavedInDB = True
                    .vKitchenDisplayStatus = posCommonApi.valDB(dr.Item("kitchenDisplayStatus"), 0)

                    ' cmdChild is reused for every dish, so the previous dish's parameters are
                    ' cleared first.
                    cmdChild.Parameters.Clear()

                    ' By default, sub-dishes with status "Deleted" are left out. When
                    ' initIsIncludeDeleteSubDish is True, all sub-dishes of the dish are returned.
                    If Not initIsIncludeDeleteSubDish Then
                        cmdChild.CommandText = "SELECT * FROM [orderSubDish] WHERE [orderDishID] =  ?  and [status] <> ? order by [clickTime] ASC "
                        cmdParameterAdd("@orderDishID", DbType.String, readDish.vOrderDishID, cmdChild)
                        cmdParameterAdd("@status", DbType.String, "Deleted", cmdChild)
                    Else
                        cmdChild.CommandText = "SELECT * FROM [orderSubDish] WHERE [orderDishID] =  ? order by [clickTime] ASC "
                        cmdParameterAdd("@orderDishID1", DbType.String, readDish.vOrderDishID, cmdChild)
                    End If

                    ' The state is captured for each dish, so conChild is closed after a dish only
                    ' if it was closed before that dish's query ran.
                    Dim initState = conChild.State

                    ' A failure while reading one dish's sub-dishes sets err and reports the
                    ' error, and the dish loop goes on. Because err is set, the final result is
                    ' still an empty order.
                    Try
                        If conChild.State = ConnectionState.Closed Then conChild.Open()

                        qualifyParameterDBCommand(cmdChild)
                        drChild = cmdChild.ExecuteReader(System.Data.CommandBehavior.Default)

                        While drChild.Read
                            readOrderSubDish = New orderSubDish
                            With readOrderSubDish
                                .vOrderSubDishID = drChild.Item("orderSubDishID").ToString
                                .vOrderDishID = drChild.Item("orderDishID").ToString
                                .vQuantity = CDbl(drChild.Item("quantity"))
                                .vItemID = drChild.Item("itemID").ToString
                                .vStatus = drChild.Item("status").ToString
                                .vPrice = CDbl(drChild.Item("price"))
                                .vTaxRate = CDbl(drChild.Item("taxRate"))
                                .vComment = drChild.Item("comment").ToString
                                .vClickTime = CDate(drChild.Item("clickTime"))
                                .vPrintToWhere = CInt(drChild.Item("printToWhere"))
                                .vType = CInt(drChild.Item("type"))
                                .vColor = drChild.Item("color").ToString
                                .vPrefixComment = drChild.Item("prefixComment").ToString
                                .vCookingStyleAction = CInt(drChild.Item("cookingStyleAction"))
                                .vLastQuantity = CDbl(drChild.Item("lastQuantity"))
                                .vSize = CInt(drChild.Item("size"))
                                .vPriceChange = CInt(drChild.Item("priceChange"))
                                .vDeletedStatus = CInt(drChild.Item("deletedStatus"))
                                .vItemType = posCommonApi.valDB(drChild.Item("itemType"), 0)
                                .vIsSavedInDB = True
                                ' Sub-dishes are attached to the current dish in clickTime order,
                                ' as sorted by the query.
                                readDish.vSubDish.Add(readOrderSubDish)
                            End With
                        End While
                        drChild.Close()
                        ' A dish is added only after all of its sub-dishes have been read. A dish
                        ' whose sub-dish read fails is therefore never added to vDish.
                        readOrder.vDish.Add(readDish)
                    Catch ex As Exception
                        err = True
                        Call displayError(ex, defineVariable.errorType.sql, initShowMsg, "", initShowMsg)
                    Finally
                        If initState = ConnectionState.Closed Then conChild.Close()
                    End Try
                End With
            End While
            ' The dish reader is closed only after every per-dish sub-dish query has finished on
            ' conChild.
            dr.Close()

            cmd.Parameters.Clear()
            ' The deleted-dish rows are chosen by the flags. With initIsIncludeDeleteDish off, the
            ' query takes Deleted dishes whose changeStatus is not "Sent". With it on, it takes
            ' Deleted dishes that were "Sent". With it on and initIsIncludeAllDeleteDishAndSubDish
            ' also on, it takes every Deleted dish. For example, a Deleted dish marked Sent is
            ' returned only when initIsIncludeDeleteDish is True.
            If initIsIncludeDeleteDish Then
                If Not initIsIncludeAllDeleteDishAndSubDish Then
                    cmd.CommandText = "SELECT *  FROM [orderDish] WHERE [orderID] =  ?  and [status] = ? and [changeStatus] = ?  "
                    cmd.CommandText &= " order by [clickTime] ASC"
                    cmdParameterAdd("@orderID2", DbType.String, readOrder.vOrderID, cmd)
                    cmdParameterAdd("@status3", DbType.String, "Deleted", cmd)
                    cmdParameterAdd("@changeStatus", DbType.String, "Sent", cmd)
                Else
                    cmd.CommandText = "SELECT *  FROM [orderDish] WHERE [orderID] =  ?  and [status] = ? "
                    cmdParameterAdd("@orderID4", DbType.String, readOrder.vOrderID, cmd)
                    cmdParameterAdd("@status5", DbType.String, "Deleted", cmd)
                    cmd.CommandText &= " order by [clickTime] ASC"

                End If
            Else
                cmd.CommandText = "SELECT *  FROM [orderDish] WHERE [orderID] =  ?  and [status] = ? and [changeStatus] <> ?  "
                cmd.CommandText &= "  order by [clickTime] ASC "
                cmdParameterAdd("@orderID6", DbType.String, readOrder.vOrderID, cmd)
                cmdParameterAdd("@status7", DbType.String, "Deleted", cmd)
                cmdParameterAdd("@changeStatus8", DbType.String, "Sent", cmd)


            End If

            ' The parameters bound in whichever branch ran are passed through
            ' qualifyParameterDBCommand before execution, as happens before every execute in this
            ' method.
            qualifyParameterDBCommand(cmd)

            dr = cmd.ExecuteReader(System.Data.CommandBehavior.Default)
            ' These rows fill vDeletedDish, not vDish. Even with the default flags, this list can
            ' hold Deleted dishes that were never sent.
            While dr.Read
                readDish = New orderDish
                With readDish
                    .vOrderDishID = dr.Item("orderDishID").ToString
                    .vOrderID = dr.Item("orderID").ToString
                    .vQuantity = CDbl(dr.Item("quantity"))
                    .vItemID = dr.Item("itemID").ToString
                    .vTables = dr.Item("tables").ToString
                    .vSize = dr.Item("size").ToString
                    .vChangeStatus = dr.Item("changeStatus").ToString
                    .vStatus = dr.Item("status").ToString
                    .vPrice = CDbl(dr.Item("price"))
                    .vTaxRate = CDbl(dr.Item("taxRate"))
                    .vPrintTime = CDate(dr.Item("printTime"))
                    .vClickTime = CDate(dr.Item("clickTime"))
                    .vModifyBy = dr.Item("modifyBy").ToString
                    .vAddBy = dr.Item("addBy").ToString
                    .vDeletedBy = dr.Item("deletedBy").ToString
                    .vComment = dr.Item("comment").ToString
                    .vPrintToWhere = CInt(dr.Item("printToWhere"))
                    .vType = CInt(dr.Item("type").ToString)
                    .vLastQuantity = CDbl(dr.Item("lastQuantity"))
                    ' vSize is assigned again here through CInt, replacing the text from the line
                    ' above. A DBNull or non-numeric size therefore throws in this loop.
                    .vSize = CInt(dr.Item("size"))
                    .vPriceChange = CInt(dr.Item("priceChange"))
                    .vDeletedStatus = CInt(dr.Item("deletedStatus"))
                    .vTaxID = dr.Item("taxID").ToString
                    .vItemType = posCommonApi.valDB(dr.Item("itemType"), 0)
                    .vIsLiquor = CBool(posCommonApi.valDB(dr.Item("isLiquor"), 0))
                    .vCategory = dr.Item("category").ToString
                    .vRequestItemID = dr.Item("requestItemID").ToString
                    .vIsSavedInDB = True
                    .vKitchenDisplayStatus = posCommonApi.valDB(dr.Item("kitchenDisplayStatus"), 0)


                    cmdChild.Parameters.Clear()

                    ' Sub-dishes of deleted dishes always leave out "Deleted" sub-dishes, whatever
                    ' initIsIncludeDeleteSubDish is set to.
                    cmdChild.CommandText = "SELECT * FROM [orderSubDish] WHERE [orderDishID] =  ?  and [status] <> ? order by [clickTime] ASC "

                    cmdParameterAdd("@orderDishID2", DbType.String, readDish.vOrderDishID, cmdChild)
                    cmdParameterAdd("@status3", DbType.String, "Deleted", cmdChild)

                    ' As in the first loop, conChild is closed after this dish only if it was
                    ' closed beforehand.
                    Dim initState = conChild.State

                    Try
                        If conChild.State = ConnectionState.Closed Then conChild.Open()

                        qualifyParameterDBCommand(cmdChild)
                        drChild = cmdChild.ExecuteReader(System.Data.CommandBehavior.Default)
                        While drChild.Read
                            readOrderSubDish = New orderSubDish
                            With readOrderSubDish
                                .vOrderSubDishID = drChild.Item("orderSubDishID").ToString
                                .vOrderDishID = drChild.Item("orderDishID").ToString
                                .vQuantity = CDbl(drChild.Item("quantity"))
                                .vItemID = drChild.Item("itemID").ToString
                                .vStatus = drChild.Item("status").ToString
                                .vPrice = CDbl(drChild.Item("price"))
                                .vTaxRate = CDbl(drChild.Item("taxRate"))
                                .vComment = drChild.Item("comment").ToString
                                .vClickTime = CDate(drChild.Item("clickTime"))
                                .vPrintToWhere = CInt(drChild.Item("printToWhere"))
                                .vType = CInt(drChild.Item("type"))
                                .vColor = drChild.Item("color").ToString
                                .vPrefixComment = drChild.Item("prefixComment").ToString
                                .vCookingStyleAction = CInt(drChild.Item("cookingStyleAction"))
                                .vLastQuantity = CDbl(drChild.Item("lastQuantity"))
                                .vSize = CInt(drChild.Item("size"))
                                .vPriceChange = CInt(drChild.Item("priceChange"))
                                .vDeletedStatus = CInt(drChild.Item("deletedStatus"))
                                .vItemType = posCommonApi.valDB(drChild.Item("itemType"), 0)
                                .vIsSavedInDB = True
                                readDish.vSubDish.Add(readOrderSubDish)
                            End With
                        End While
                        drChild.Close()
                        ' As in the first loop, a deleted dish is added only once its sub-dishes
                        ' have been read without error.
                        readOrder.vDeletedDish.Add(readDish)
                    Catch ex As Exception
                        ' A sub-dish failure here also sets err, so the whole order is discarded
                        ' at the end even though the loop continues.
                        err = True
                        Call displayError(ex, defineVariable.errorType.sql, initShowMsg, "", initShowMsg)
                    Finally
                        If initState = ConnectionState.Closed Then conChild.Close()
                    End Try
                End With
            End While
            dr.Close()
        Catch ex As Exception
            err = True
            Call displayError(ex, defineVariable.errorType.sql, initShowMsg, "", initShowMsg)
        Finally
            ' con is closed only if it was closed when the method began. This runs on both the
            ' success path and the error path.
            If initStateOrderConnection = ConnectionState.Closed Then con.Close()
        End Try

        ' Customer info is fetched only after a clean read, using the order ID that came back from
        ' the database and the same connection string.
        If Not err Then
            customerInfo = getOrderCustomerInfofromDB(readOrder.vOrderID, initShowMsg, initConString)
            ' A customer ID of "-1" from getOrderCustomerInfofromDB counts as a failure, so the
            ' whole order is discarded, not just the customer part.
            If customerInfo.vCustomerID = "-1" Then
                err = True
            Else
                readOrder.vCustomerInfo = customerInfo
            End If
        End If

        ' On any error, whether in the SQL reads or in the customer lookup, the partly filled
        ' order is replaced by a new one, so callers never see a half-loaded order.
        If err Then readOrder = New order
        ' Assigning to the function name sets the return value. No further statements run after
        ' this.
        getOrderDB = readOrder

    End Function

End Class

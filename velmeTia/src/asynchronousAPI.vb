' Splits an order into a partial-payment child order, formats table and menu data for display, and
' merges menu data held in a posData into shared in-memory menu, tax and printer lists.
' buildPartialOrder scales the source order's money fields by the fraction the partial amount
' makes of its total. It then represents that share as a single dish from buildSplitOrderDish,
' optionally with a discount sub-dish, and calls calculateOrder twice around adding the tip.
' getSynchronizeAllMenuChanged updates shared global lists keyed by ID, replacing matches in place
' and appending new entries. taxID is a plain property holder for one tax rate entry, matched by
' vTaxID during that merge.
Partial Public Class takeOrderFunction
    ''' <summary>
    ''' Returns a new order in "Check" status holding one money line that stands for a share of
    ''' initOrder; initOrder is only read here. initParitalCount feeds both the new order's ID,
    ''' through buildNewOrder, and the split dish ID.
    ''' </summary>
    Public Shared Function buildPartialOrder(initOrder As order, initPartialAmount As Double, initPartitalTipAmount As Double, initParitalCount As Integer, initUserID As String) As order
        Dim resultOrderlist As New ArrayList

        Dim newOrder As New order

        Dim partitalOrderPercent As Double = 0

        Dim newOrderItemToSplitPayment As New orderDish
        Dim subDiscountOrderDish As New orderSubDish

        Dim partialTotalDiscount As Double = 0
        Dim initPartialItemDiscount As Double = 0

        Dim subOrderDish As New orderDish


        'yi build new order for partial payment
        newOrder = buildNewOrder(initParitalCount.ToString, initOrder.vOrderType)
        ' The customer record takes the new order's own ID as its key while the name, phone and
        ' address fields are copied, so the split check carries the same customer details.
        newOrder.vCustomerInfo.vCustomerID = newOrder.vOrderID
        newOrder.vCustomerInfo.vFirstName = initOrder.vCustomerInfo.vFirstName
        newOrder.vCustomerInfo.vLastName = initOrder.vCustomerInfo.vLastName
        newOrder.vCustomerInfo.vPhoneNo = initOrder.vCustomerInfo.vPhoneNo
        newOrder.vCustomerInfo.vPhoneNoExtension = initOrder.vCustomerInfo.vPhoneNoExtension
        newOrder.vCustomerInfo.vStreetNumber = initOrder.vCustomerInfo.vStreetNumber
        newOrder.vCustomerInfo.vStreetName = initOrder.vCustomerInfo.vStreetName
        newOrder.vCustomerInfo.vAptNo = initOrder.vCustomerInfo.vAptNo
        newOrder.vCustomerInfo.vAddress = initOrder.vCustomerInfo.vAddress
        newOrder.vCustomerInfo.vCity = initOrder.vCustomerInfo.vCity
        newOrder.vCustomerInfo.vState = initOrder.vCustomerInfo.vState
        newOrder.vCustomerInfo.vZip = initOrder.vCustomerInfo.vZip
        newOrder.vCustomerInfo.vComment = initOrder.vCustomerInfo.vComment

        newOrder.vSplitAmount = 0
        ' This share is used for every scaled amount below; e.g. a partial amount of 25 on a total
        ' of 100 gives 0.25. A vTotal of 0 makes this Double division give Infinity or NaN instead
        ' of throwing.
        partitalOrderPercent = initPartialAmount / initOrder.vTotal

        ' Links the partial order back to the order it was split from.
        newOrder.vSplitOrderID = initOrder.vOrderID

        newOrder.vCheckInTime = initOrder.vCheckInTime
        newOrder.vOrderType = initOrder.vOrderType
        newOrder.vInvoiceNo = 0
        newOrder.vTables = initOrder.vTables
        newOrder.vInitialOrderBy = initOrder.vInitialOrderBy
        newOrder.vGuestNo = initOrder.vGuestNo

        ' Percentage flags are cleared and the discount, coupon and VIP IDs emptied, since the
        ' amounts set below are already fixed money shares rather than rates to reapply.
        newOrder.vIsVipByPercentage = False
        newOrder.vIsCouponByPercent = False
        newOrder.vIsDiscountByPercent = False
        newOrder.vIsTipByPercent = False


        newOrder.vDiscountID = ""
        newOrder.vCouponID = ""
        newOrder.vVipID = ""
        newOrder.vRewardID = initOrder.vRewardID

        newOrder.vMiniDeliveryMoney = 0
        newOrder.vDeliveryChargeFee = initOrder.vDeliveryChargeFee


        newOrder.vSubTotal = myMathRound((initOrder.vTotal - initOrder.vTip - initOrder.vTax + initOrder.vCoupon + initOrder.vVipDiscount + initOrder.vDiscount - initOrder.vDeliveryFee) * partitalOrderPercent, 2)

        ' Each amount is scaled and rounded to cents on its own, so their sum can differ by a cent
        ' from the scaled total; vSplitAmount later records the gap between the requested amount
        ' and the computed total.
        newOrder.vVipDiscount = myMathRound(initOrder.vVipDiscount * partitalOrderPercent, 2)
        newOrder.vCoupon = myMathRound(initOrder.vCoupon * partitalOrderPercent, 2)
        newOrder.vDiscount = myMathRound(initOrder.vDiscount * partitalOrderPercent, 2)
        newOrder.vTip = myMathRound(initOrder.vTip * partitalOrderPercent, 2)
        newOrder.vDeliveryFee = myMathRound(initOrder.vDeliveryFee * partitalOrderPercent, 2)
        newOrder.vTax = myMathRound(initOrder.vTax * partitalOrderPercent, 2)


        newOrder.vTaxRate = myMathRound(initOrder.vTax / (initOrder.vSubTotal - initOrder.vCoupon - initOrder.vVipDiscount - initOrder.vDiscount + initOrder.vDeliveryFee), 6)

        newOrder.vIsAutoTip = initOrder.vIsAutoTip
        newOrder.vNumberOfGuestForAutoTip = initOrder.vNumberOfGuestForAutoTip
        newOrder.vAutoTipRate = initOrder.vAutoTipRate

        newOrder.vIsNoTax = initOrder.vIsNoTax
        newOrder.vIsAutoSendByDish = initOrder.vIsAutoSendByDish

        newOrder.vXmlCategory = initOrder.vXmlCategory
        newOrder.vTableGroup = initOrder.vTableGroup
        newOrder.vChildrenGuestNo = initOrder.vChildrenGuestNo

        newOrder.vHostByID = initOrder.vHostByID
        newOrder.vHostStatus = initOrder.vHostStatus

        newOrder.vXmlNote = initOrder.vXmlNote

        'for partial payment
        newOrder.setIsSplitOrder(True)
        ' Marks the new order as a split with its own partial-payment state starting empty: no
        ' payment infos, zero balance, zero paid and no prior partial checks.
        newOrder.setPartialPaymentInfos("")
        newOrder.setPaymentBalance(0)
        newOrder.setTotalPartialPaymentAmount(0)
        newOrder.setCurrentSplitPartialCheckCount(0)
        newOrder.setIsUsePartialPayment(True)


        partialTotalDiscount = 0


        'yii build new order item for partial payment
        initPartialItemDiscount = 0

        ' Money share for the single split dish: total with tip, misc charge, tax, delivery fee
        ' and surcharge removed and coupon, VIP and order discounts added back, times the share.
        ' E.g. total 100, tip 8, tax 7, delivery 5, others 0, share 0.25 gives (100-8-7-5)*0.25 =
        ' 20. When discounts apply after tax, the item discount is also added back here and its
        ' share is subtracted again through a sub-dish below.
        If initOrder.vIsAllDiscountAfterTax Then
            partialTotalDiscount = myMathRound((initOrder.vTotal - initOrder.vTip - initOrder.vMiscCharge - initOrder.vTax + initOrder.vCoupon + initOrder.vVipDiscount + initOrder.vDiscount + initOrder.vTotalItemDiscount - initOrder.vDeliveryFee - initOrder.vSurcharge) * partitalOrderPercent, 2)
            initPartialItemDiscount = myMathRound(initOrder.vTotalItemDiscount * partitalOrderPercent, 2)
        Else
            partialTotalDiscount = myMathRound((initOrder.vTotal - initOrder.vTip - initOrder.vMiscCharge - initOrder.vTax + initOrder.vCoupon + initOrder.vVipDiscount + initOrder.vDiscount - initOrder.vDeliveryFee - initOrder.vSurcharge) * partitalOrderPercent, 2)
        End If


        ' The split dish price comes from vSubTotal, and the dish is built with the source's
        ' average tax rate; vTaxRate is switched back to the source's vTaxRate only after the dish
        ' exists.
        newOrder.vSubTotal = partialTotalDiscount
        newOrder.vTaxRate = initOrder.vAverageTaxRate

        newOrder.vIsMiscChargeByPercent = False
        newOrder.vTaxID = initOrder.vTaxID
        newOrder.vTaxRateIfRequestTaxForBar = initOrder.vTaxRateIfRequestTaxForBar
        newOrder.vRoundOffMoney = initOrder.vRoundOffMoney
        newOrder.vIsRequestTaxIfOrderFoodInBar = initOrder.vIsRequestTaxIfOrderFoodInBar
        newOrder.vIsRoundOffAmount = initOrder.vIsRoundOffAmount
        newOrder.vIsAutoMiscCharge = initOrder.vIsAutoMiscCharge
        newOrder.vNumberOfGuestForAutoMiscCharge = initOrder.vNumberOfGuestForAutoMiscCharge
        newOrder.vAutoMiscChargeRate = initOrder.vAutoMiscChargeRate
        newOrder.vDoNotIncludeTaxforMisCharge = initOrder.vDoNotIncludeTaxforMisCharge

        ' Misc charge and surcharge are scaled like the other amounts, while their rate and auto
        ' settings are copied unchanged.
        newOrder.vMiscCharge = myMathRound(initOrder.vMiscCharge * partitalOrderPercent, 2)
        newOrder.vMiscChargeRate = initOrder.vMiscChargeRate
        newOrder.vSurcharge = myMathRound(initOrder.vSurcharge * partitalOrderPercent, 2)
        ' CType turns the Double into text using the current culture.
        newOrder.vStrSurcharge = CType(newOrder.vSurcharge, String)

        ' The item ID carries the source invoice number as readable text after the "*:" marker.
        newOrderItemToSplitPayment = buildSplitOrderDish(newOrder, "*:Money Split From Invoice No: " & initOrder.vInvoiceNo, initParitalCount.ToString(), newOrder.vSubTotal, newOrder.vTaxRate, initUserID)

        'yii add newOrderItemToSplitPayment to one discount item
        If initPartialItemDiscount > 0 Then
            ' Only a positive item-discount share, which the after-tax branch alone sets, adds
            ' this "S-" regular discount sub-dish so the dish price nets back down by that share.
            subDiscountOrderDish = buildNewDiscountSubDish(newOrderItemToSplitPayment, initPartialItemDiscount, currentUser.vID, typeDiscount.regularDisc, "S-", False, "")
            newOrderItemToSplitPayment.vSubDish.Add(subDiscountOrderDish)
        End If

        newOrder.vDish.Add(newOrderItemToSplitPayment)

        newOrder.vTaxRate = initOrder.vTaxRate

        ' The first calculation gives the total before the extra tip; vSplitAmount is the
        ' requested partial amount minus that total, e.g. 25 - 24.99 = 0.01, rounded to cents.
        newOrder.calculateOrder()

        'yii calulate result
        newOrder.vSplitAmount = myMathRound(initPartialAmount - newOrder.vTotal, 2)

        ' The extra tip is added after vSplitAmount is taken, so that gap excludes it, and the
        ' second calculateOrder runs with the raised tip.
        newOrder.vIsTipByPercent = False
        newOrder.vTip = newOrder.vTip + initPartitalTipAmount
        newOrder.calculateOrder()

        Dim tempDish = newOrder.vDish(0)

        newOrder.vOrderStatus = "Check"

        Return newOrder
    End Function
    ''' <summary>
    ''' Builds the one-quantity money line for a partial order: its price is the whole share, it is
    ''' stamped with the current time and the given user, and it starts in the sent-to-kitchen
    ''' status.
    ''' </summary>
    Public Shared Function buildSplitOrderDish(initOrder As order, initItemID As String, initSplitID As Integer, initPrice As Double, initTaxRate As Double, initUserID As String) As orderDish
        Dim rtnOrderDish As New orderDish
        rtnOrderDish.vOrderID = initOrder.vOrderID
        ' The "S-" prefix matches the one used on the split discount sub-dish and on the "S-None"
        ' tax ID below.
        rtnOrderDish.vOrderDishID = "S-" & buildNewID(initSplitID.ToString, "")
        rtnOrderDish.vItemID = initItemID
        rtnOrderDish.vQuantity = 1
        rtnOrderDish.vTables = ""
        rtnOrderDish.vSize = ItemPrice.small
        rtnOrderDish.vChangeStatus = ""
        rtnOrderDish.vStatus = statusSendToKitchen
        rtnOrderDish.vPrice = initPrice
        rtnOrderDish.vClickTime = Date.Now
        rtnOrderDish.vModifyBy = "none"
        rtnOrderDish.vAddBy = initUserID
        rtnOrderDish.vDeletedBy = "none"
        rtnOrderDish.vComment = ""
        rtnOrderDish.vPrintToWhere = -1
        rtnOrderDish.vTaxRate = initTaxRate
        rtnOrderDish.vTaxID = "S-None"
        Return rtnOrderDish
    End Function
    ''' <summary>
    ''' Joins the invoice numbers of non-void orders as "#n," entries in list order; e.g. invoices
    ''' 101, 102 (void) and 103 give "#101,#103,". The trailing comma is kept, and an empty or
    ''' all-void list gives "".
    ''' </summary>
    Public Shared Function getUndoSplitOrderInvoiceNo(initOrderList As List(Of order)) As String
        Dim result As String = ""

        For Each tempOrder In initOrderList
            If tempOrder.vOrderStatus = statusVoid Then
                Continue For
            End If
            result = result & "#" & tempOrder.vInvoiceNo & ","

        Next

        Return result
    End Function
    ''' <summary>
    ''' Resets the payment fields of the order passed by reference back to an unpaid check: invoice
    ''' and checkout times cleared, amounts zeroed, payment type none, auto-send off. The terminal
    ''' number is the only value taken from input rather than reset.
    ''' </summary>
    Public Shared Sub setClearOrderPaymentData(ByRef initOrder As order, initTerminalInfo As terminalInfo)
        With initOrder
            .vInvoiceOrderBy = ""
            .vInvoiceOrderTime = CDateNothing()
            .vOrderStatus = statusCheck
            .vCheckOutTime = CDateNothing()
            .vPaidAmount = 0
            .vChangeAmount = 0
            .vInvoiceOrderBy = ""
            .vPaymentType = payByNone
            .vTerminalNo = initTerminalInfo.vTerminalNo
            .vIsAutoSent = False
        End With

    End Sub
    ''' <summary>
    ''' When the restaurant setting is on, vPrintNumTakeout is returned as stored; otherwise it is
    ''' forced non-positive, so 2 gives -2, -3 stays -3 and 0 stays 0.
    ''' </summary>
    Public Shared Function getIsNeedPrintPackingReceipt(initOrder As order) As Integer
        Dim rtnResult As Integer = 0
        If restaurant.vDoNotNeedPrintPackingReceiptIfDoNotHaveKitchenItem Then
            rtnResult = initOrder.vPrintNumTakeout
        Else
            rtnResult = Math.Abs(initOrder.vPrintNumTakeout) * -1
        End If
        Return rtnResult
    End Function
    ''' <summary>
    ''' Fills placeholders in the format string from the table status; tokens not listed here are
    ''' left as they are.
    ''' </summary>
    Public Shared Function getTextDisplayForTable(initTableStatus As tableStatus, initTextDisplayFormat As String) As String
        Dim rtnStr As String = ""
        With initTableStatus
            Dim tempTextFormat As String = initTextDisplayFormat

            ' Guest count shows children after a plus, e.g. 4 guests and 2 children give "4+2";
            ' with no children only "4".
            If .vChildrenGuestNo > 0 Then
                rtnStr = .vGuest & "+" & .vChildrenGuestNo
            Else
                rtnStr = .vGuest
            End If
            Dim tempServerName As String = getEmployeeName(.vInitByWho, defineVariable.nameAction.firstAndInitalLastName)
            ' {DurationInMinutes} is the minutes from check-in to now, and {Total} is
            ' currency-formatted in the current culture.
            rtnStr = tempTextFormat. _
                Replace("{GuestNo}", rtnStr). _
                Replace("{CustomerFName}", .vCustomerFName). _
                Replace("{InvoiceNo}", .vInvoiceNo). _
                Replace("{TableName}", .vName). _
                Replace("{ServerName}", tempServerName). _
                Replace("{DurationInMinutes}", DateDiff(posCommonApi.DateInterval.Minute, .vOrderCheckInTime, Date.Now)). _
                Replace("{Total}", FormatCurrency(.vTotalAmount))
        End With
        ' {NewLine} is replaced last, after all values are in, so the token also becomes a line
        ' break if it appears inside an inserted value.
        Return rtnStr.Replace("{NewLine}", vbCrLf)
    End Function
    ''' <summary>
    ''' An item counts as unavailable for the e-menu when it is out of stock or not flagged for web
    ''' orders; either alone is enough.
    ''' </summary>
    Public Shared Function isOutStockForEmenu(initMenuDish As menuDish) As Boolean
        Dim result As Boolean = False
        If initMenuDish.vIsOutOfStock = True Or initMenuDish.vIsWebOrder = False Then
            result = True
        End If

        Return result
    End Function
    ''' <summary>
    ''' Copies the menu changes held in initPosData into the shared global lists. Each incoming
    ''' entry replaces the global entry with the same key or is appended when none matches, so an ID
    ''' repeated in the incoming list is appended once and then overwritten. Any exception stops the
    ''' merge where it is: entries already merged stay, and globleLastLoadMenuTime keeps its old
    ''' value.
    ''' </summary>
    Public Shared Sub getSynchronizeAllMenuChanged(initPosData As posData)
        Try
            Dim tempLastLoadMenuCheckTime As DateTime
            tempLastLoadMenuCheckTime = globleLastLoadMenuTime 'for check changed
            Dim tempLocallistMenuAllDishFoodTypeID As List(Of menuFoodType)
            Dim tempLocallistMenu As List(Of menuDish)
            Dim tempLocalListMenuSubDish As List(Of menuSubDish)
            Dim tempLocallistAllDishTaxID As List(Of taxID)
            Dim tempLocallistRstAllPrinter As List(Of printerInfo)
            Dim tempLocalStoreInfo As storeInfo

            tempLocallistMenuAllDishFoodTypeID = initPosData.vLocallistMenuAllDishFoodTypeID
            tempLocallistMenu = initPosData.vLocallistMenu
            tempLocalListMenuSubDish = initPosData.vLocalListMenuSubDish
            tempLocallistAllDishTaxID = initPosData.vLocallistAllDishTaxID
            tempLocallistRstAllPrinter = initPosData.vLocallistRstAllPrinter
            tempLocalStoreInfo = initPosData.vLocalStoreInfo

            Dim intUpdateTotal As Integer = 0


            ' The store settings replace restaurant only when both the XML settings and the ID are
            ' non-empty.
            If (tempLocalStoreInfo.vXmlSetting <> "") And (tempLocalStoreInfo.vID <> "") Then
                restaurant = tempLocalStoreInfo
            End If

            Dim isUpdateAlready As Boolean = False
            ' Food types are routed by vType to one of four global lists and matched by
            ' vFoodTypeID; any other vType is skipped. GoTo END_1 leaves after a replacement so
            ' the append check is bypassed.
            For Each tempFoodType In tempLocallistMenuAllDishFoodTypeID
                isUpdateAlready = False
                If tempFoodType.vType = defineVariable.foodType.dish Then ' foodType
                    For i = 0 To menuAllDishFoodTypeID.Count - 1
                        If tempFoodType.vFoodTypeID = menuAllDishFoodTypeID.Item(i).vFoodTypeID Then
                            menuAllDishFoodTypeID.Item(i) = tempFoodType
                            isUpdateAlready = True
                            intUpdateTotal = intUpdateTotal + 1
                            GoTo END_1
                        End If
                    Next

                    If isUpdateAlready = False Then
                        menuAllDishFoodTypeID.Add(tempFoodType)
                        intUpdateTotal = intUpdateTotal + 1
                    End If
                ElseIf tempFoodType.vType = defineVariable.foodType.cookingStyle Then 'cook style
                    For i = 0 To menuCookingStyleFoodType.Count - 1
                        If tempFoodType.vFoodTypeID = menuCookingStyleFoodType.Item(i).vFoodTypeID Then
                            menuCookingStyleFoodType.Item(i) = tempFoodType
                            intUpdateTotal = intUpdateTotal + 1
                            isUpdateAlready = True
                            GoTo END_1
                        End If
                    Next
                    If isUpdateAlready = False Then
                        menuCookingStyleFoodType.Add(tempFoodType)
                        intUpdateTotal = intUpdateTotal + 1
                    End If
                ElseIf tempFoodType.vType = defineVariable.foodType.request Then 'request
                    For i = 0 To menuRequestFoodType.Count - 1
                        If tempFoodType.vFoodTypeID = menuRequestFoodType.Item(i).vFoodTypeID Then
                            menuRequestFoodType.Item(i) = tempFoodType
                            isUpdateAlready = True
                            intUpdateTotal = intUpdateTotal + 1
                            GoTo END_1
                        End If
                    Next

                    If isUpdateAlready = False Then
                        menuRequestFoodType.Add(tempFoodType)
                        intUpdateTotal = intUpdateTotal + 1
                    End If

                ElseIf tempFoodType.vType = defineVariable.foodType.accessory Then 'accessary
                    For i = 0 To menuAccessoryFoodType.Count - 1
                        If tempFoodType.vFoodTypeID = menuAccessoryFoodType.Item(i).vFoodTypeID Then
                            menuAccessoryFoodType.Item(i) = tempFoodType
                            isUpdateAlready = True
                            intUpdateTotal = intUpdateTotal + 1
                            GoTo END_1
                        End If
                    Next

                    If isUpdateAlready = False Then
                        menuAccessoryFoodType.Add(tempFoodType)
                        intUpdateTotal = intUpdateTotal + 1
                    End If
                End If
END_1:
            Next

            ' Menu dishes all go to one list and are matched by vItemID.
            For Each tempMenu In tempLocallistMenu
                'menu 
                isUpdateAlready = False
                For i = 0 To menu.Count - 1
                    If tempMenu.vItemID = menu.Item(i).vItemID Then
                        menu.Item(i) = tempMenu
                        isUpdateAlready = True
                        intUpdateTotal = intUpdateTotal + 1
                        GoTo END_2
                    End If

                Next

                If isUpdateAlready = False Then
                    menu.Add(tempMenu)
                    intUpdateTotal = intUpdateTotal + 1
                End If
END_2:
            Next


            ' Sub-dishes are routed by vType to the accessory, cooking style or request list and
            ' matched by vItemID; other types are skipped.
            For Each tempSubmenu In tempLocalListMenuSubDish
                'submenu 
                isUpdateAlready = False
                If tempSubmenu.vType = defineVariable.subDishType.accessory Then 'accessary
                    For i = 0 To menuAccessory.Count - 1
                        If tempSubmenu.vItemID = menuAccessory.Item(i).vItemID Then
                            menuAccessory.Item(i) = tempSubmenu
                            isUpdateAlready = True
                            intUpdateTotal = intUpdateTotal + 1
                            GoTo END_3
                        End If
                    Next

                    If isUpdateAlready = False Then
                        menuAccessory.Add(tempSubmenu)
                        intUpdateTotal = intUpdateTotal + 1
                    End If
                ElseIf tempSubmenu.vType = defineVariable.subDishType.cookingStyle Then 'cook stysle
                    For i = 0 To menuCookingStyle.Count - 1
                        If tempSubmenu.vItemID = menuCookingStyle.Item(i).vItemID Then
                            menuCookingStyle.Item(i) = tempSubmenu
                            isUpdateAlready = True
                            intUpdateTotal = intUpdateTotal + 1
                            GoTo END_3
                        End If
                    Next

                    If isUpdateAlready = False Then
                        menuCookingStyle.Add(tempSubmenu)
                        intUpdateTotal = intUpdateTotal + 1
                    End If

                ElseIf tempSubmenu.vType = defineVariable.subDishType.request Then 'request
                    For i = 0 To menuRequest.Count - 1
                        If tempSubmenu.vItemID = menuRequest.Item(i).vItemID Then
                            menuRequest.Item(i) = tempSubmenu
                            isUpdateAlready = True
                            intUpdateTotal = intUpdateTotal + 1
                            GoTo END_3
                        End If
                    Next

                    If isUpdateAlready = False Then
                        menuRequest.Add(tempSubmenu)
                        intUpdateTotal = intUpdateTotal + 1
                    End If
                End If
END_3:
            Next

            ' Tax entries match on vTaxID and printers on vDeviceName; Exit For here ends the
            ' search as the GoTo does above.
            For Each temptaxID In tempLocallistAllDishTaxID
                isUpdateAlready = False
                For i = 0 To allDishTaxID.Count - 1  'taxid
                    If temptaxID.vTaxID = allDishTaxID.Item(i).vTaxID Then
                        allDishTaxID.Item(i) = temptaxID
                        isUpdateAlready = True
                        intUpdateTotal = intUpdateTotal + 1
                        Exit For
                    End If
                Next

                If isUpdateAlready = False Then
                    allDishTaxID.Add(temptaxID)
                    intUpdateTotal = intUpdateTotal + 1
                End If

            Next

            For Each tempPrinter In tempLocallistRstAllPrinter
                isUpdateAlready = False
                For i = 0 To rstAllPrinter.Count - 1 'printer
                    If tempPrinter.vDeviceName = rstAllPrinter.Item(i).vDeviceName Then
                        rstAllPrinter.Item(i) = tempPrinter
                        isUpdateAlready = True
                        intUpdateTotal = intUpdateTotal + 1
                        Exit For
                    End If
                Next

                If isUpdateAlready = False Then
                    rstAllPrinter.Add(tempPrinter)
                    intUpdateTotal = intUpdateTotal + 1
                End If
            Next


            ' Reached only after every list merged without an exception.
            globleLastLoadMenuTime = Date.Now
        Catch ex As Exception

        End Try
    End Sub

End Class
''' <summary>
''' Holds one tax rate with its store and time stamps; getSynchronizeAllMenuChanged matches
''' instances by vTaxID.
''' </summary>
Public Class taxID
    Private _taxID As String = ""
    Private taxRate As Double = 0
    Private storeID As String = ""
    ''' <summary>
    ''' Nothing for a DateTime gives DateTime.MinValue, so both stamps start at that value until
    ''' set.
    ''' </summary>
    Private lastUpdateTime As DateTime = Nothing
    Private SychroTime As DateTime = Nothing
    Public Property vSychroTime() As DateTime
        Get
            Return SychroTime
        End Get
        Set(ByVal value As DateTime)
            SychroTime = value
        End Set
    End Property

    Public Property vTaxID() As String
        Get
            Return _taxID
        End Get
        Set(ByVal value As String)
            _taxID = value
        End Set
    End Property

    Public Property vTaxRate() As Double
        Get
            Return taxRate
        End Get
        Set(ByVal value As Double)
            taxRate = value
        End Set
    End Property

    Public Property vLastUpdateTime() As DateTime
        Get
            Return lastUpdateTime
        End Get
        Set(ByVal value As DateTime)
            lastUpdateTime = value
        End Set
    End Property
    Public Property vStoreID() As String
        Get
            Return storeID
        End Get
        Set(ByVal value As String)
            storeID = value
        End Set
    End Property
End Class

' Builds new order lines (menu dishes, open-price dishes, modifier sub-dishes and discount
' sub-dishes) from menu definitions, and provides the lookups used while taking an order. Each
' builder gives the new line a fresh ID from posCommonApi.buildNewID, marks it "Add" and selected,
' and stores vPrice as unit price times signed quantity, so returned items carry negative
' quantities and totals. Sub-dishes and discount lines point at their parent through the parent's
' vOrderDishID, so the parent dish must be built first. The other helpers resolve tax rates and
' order-type discounts from allDishTaxID or the shared restaurant settings, log quantity
' reductions as deleted-dish records on the order, take a merged sub-dish price back out of its
' dish, and format dish button text.
Imports System.Drawing.Printing
Partial Public Class takeOrderFunction
    ''' <summary>
    ''' Builds a priced order line for a menu dish, with the unit price chosen by getMenuDishPrice
    ''' for the order's type. Menu flags are copied on, and optional ones only when they are set,
    ''' which leaves the orderDish defaults otherwise. Example: a unit price of 12.50 with quantity
    ''' 2 gives vPrice 25. The same call as a return gives quantity -2 and vPrice -25.
    ''' </summary>
    Public Shared Function buildNewOrderDish(ByVal initMenuDish As menuDish, ByVal initQuantity As Double, ByVal initItemPrice As defineVariable.ItemPrice, ByVal initSize As Integer, ByVal initTable As String, ByVal initComment As String, ByVal initOrder As order, ByVal initUserID As String, Optional ByVal initIsReturnItem As Boolean = False) As orderDish
        Dim newOrderDish As New orderDish
        With newOrderDish
            .vOrderID = initOrder.vOrderID
            .vOrderDishID = posCommonApi.buildNewID("d", "")
            .vItemID = initMenuDish.vItemID
            .vTaxID = initMenuDish.vTaxID
            ' A blank tax ID or "orderTypeTaxID" means the tax comes from the order type, so no
            ' lookup is done. An ID missing from allDishTaxID returns the -1 sentinel, and the
            ' line then falls back to order-type tax with rate 0.
            If Not (.vTaxID = "" Or .vTaxID = "orderTypeTaxID") Then
                .vTaxRate = getDishTaxRate(initMenuDish.vTaxID)
                If .vTaxRate = -1 Then
                    .vTaxID = "orderTypeTaxID"
                    .vTaxRate = 0
                End If
            End If
            If initMenuDish.vIsScaleItem = True Then
                .vItemType = defineVariable.itemType.scaleItem
            End If
            ' Only the quantity is negated; the price turns negative because it is computed from
            ' this quantity below.
            If initIsReturnItem = True Then
                .vQuantity = (initQuantity * -1)
            Else
                .vQuantity = initQuantity
            End If
            .vTables = initTable
            .vSize = initSize
            .vChangeStatus = ""
            .vStatus = "Add"
            ' The unit price is kept in its own variable because time-tracked items use it as the
            ' hourly rate, not the line total.
            Dim itemPrice As Double = getMenuDishPrice(initMenuDish, initItemPrice, initOrder.vOrderType)
            .vPrice = itemPrice * .vQuantity
            .vClickTime = Date.Now
            .vModifyBy = ""
            .vAddBy = initUserID
            .vDeletedBy = ""
            .vComment = initComment
            .vPrintToWhere = initMenuDish.vPrintToWhere
            .vIsDisplaySelect = True
            .vIsCurrentSelect = True
            ' The food type is looked up twice, once for the liquor flag and once for the
            ' appetizer flag.
            .vIsLiquor = getMenuDishFoodTypeByID(initMenuDish.vFoodTypeID).vIsLiquor
            .setAppetizer(getMenuDishFoodTypeByID(initMenuDish.vFoodTypeID).vIsAppetizer)
            .setGroupDisc(CStr(initMenuDish.vGroupDisc))
            .setIsScaleItem(initMenuDish.vIsScaleItem)
            ' The isSubDish value is read from the menu dish's XML and handed, together with the
            ' line's comment XML, to updateAndAddFieldForXml. No return value is assigned, so the
            ' comment is updated only through that call's argument.
            posCommonApi.updateAndAddFieldForXml(.vComment, "isSubDish", posCommonApi.getSingleTagXml(initMenuDish.vXmlDish, "isSubDish"), True)
            .setDoNotPrintOnReceipt(initMenuDish.vDoNotShowOnReceipt)
            If initMenuDish.getDoNotDiscount Then
                .setDoNotDiscount(True)
            End If
            ' The buffet flag is copied only when the restaurant requires certified buffet dishes.
            ' Otherwise the line keeps its default.
            If restaurant.vIsRequestCertifiedBuffetDish = True Then
                .setIsBuffetDish(initMenuDish.getIsBuffetDish())
            End If
            Dim strLimitSubdish As String = initMenuDish.getLimitSubdish()
            If strLimitSubdish <> "" Then
                .setlimitSubdish(strLimitSubdish)
            End If
            If initMenuDish.isPrintQtyCount Then
                .setIsPrintQtyCount(True)
            End If
            Dim strDoNotPrint As String = initMenuDish.getDoNotPrint()
            If strDoNotPrint <> "" Then
                .setDoNotPrint(strDoNotPrint)
            End If
            ' The count-as-guest flag is copied only when the restaurant counts dishes as guests.
            If restaurant.vIsUseCountDishAsGuest Then
                .setCountAsGuest(initMenuDish.isCountAsGuest())
            End If
            ' Recovers the unit price from the signed line total, so a return still records a
            ' positive unit price. Example: -25 / -2 = 12.50.
            .setOriginalUnitPrice(posCommonApi.myMathRound(.vPrice / .vQuantity, 2))
            .setOrderDishName(initMenuDish.vDishName(0), initMenuDish.vDishName(1))
            Dim isNoRewardPoint As Boolean = initMenuDish.isNoRewardPoint()
            If isNoRewardPoint Then
                .setNoRewardPoint(isNoRewardPoint)
            End If
            Dim isNoRedeemRewardPoint As Boolean = initMenuDish.isNoRedemmRewardPoint()
            If isNoRedeemRewardPoint Then
                .setNoRedeemRewardPoint(isNoRedeemRewardPoint)
            End If

            Dim isDoNotPrintPackingReceipt As Boolean = initMenuDish.getDoNotPrintPackingReceipt()
            If isDoNotPrintPackingReceipt Then
                .setDoNotPrintPackingReceipt(isDoNotPrintPackingReceipt)
            End If

            Dim isUseRoundCount As Boolean = initMenuDish.getIsUseRoundCount()
            If isUseRoundCount Then
                .setIsUseRoundCount(isUseRoundCount)
            End If
            ' For time-tracked items the start and stop times are both set to the current server
            ' time, so the tracked span starts at zero. The hourly rate is the unit price, not
            ' vPrice.
            If initMenuDish.getEnableTimeTrack Then
                .setEnableTimeTrack(initMenuDish.getEnableTimeTrack)
                .setHourRateTimeTrack(itemPrice)
                .setByPersonTimeTrack(initMenuDish.getByPersonTimeTrack)
                .setTypeRateTimeTrack(initMenuDish.getTypeRateTimeTrack)
                .setTypeTimeTrack(initMenuDish.getTypeTimeTrack)
                .setNoChargeAfterNMinuteTimeTrack(initMenuDish.getNoChargeAfterNMinuteTimeTrack)
                .setStartTimeTimeTrack(posCommonApi.getServerTime)
                .setStopTimeTimeTrack(posCommonApi.getServerTime)
                .setIsEnableSpecialPrice(initMenuDish.getIsEnableSpecialPrice)
                .setXmlSpecialPrice(initMenuDish.getXmlSpecialPrice)
            End If
            Dim isNoEligibleCouponForItem As Boolean = initMenuDish.getIsNoEligibleCouponForItem()
            If isNoEligibleCouponForItem Then
                .setIsNoEligibleCouponForItem(isNoEligibleCouponForItem)
            End If
            If initMenuDish.getMiniRequireAmountForItem > 0 Then
                .setMiniRequireAmountForItem(initMenuDish.getMiniRequireAmountForItem)
            End If
            If initMenuDish.vImage <> "" Then
                .setImageFileName(initMenuDish.vImage)
            End If
            .setMenuNo(initMenuDish.vMenuNo)

            .setEnableItemScheduleDiscount(initMenuDish.vEnableItemScheduleDiscount)

        End With
        Return newOrderDish
    End Function
    ''' <summary>
    ''' Builds an order line at a price supplied by the caller instead of the menu price. Its
    ''' parameter order differs from buildNewOrderDish (price, table, comment, then size). It copies
    ''' fewer menu settings: it sets no original unit price, dish name, reward-point,
    ''' packing-receipt, round-count, time-track, coupon, minimum-amount, image, menu-number or
    ''' schedule-discount fields.
    ''' </summary>
    Public Shared Function buildNewOrderOpenDishPrice(ByVal initMenuDish As menuDish, ByVal initQuantity As Double, ByVal initPrice As Double, ByVal initTable As String, ByVal initComment As String, ByVal initSize As Integer, ByVal initOrder As order, ByVal initUserID As String, Optional ByVal initIsReturnItem As Boolean = False) As orderDish
        Dim newOrderDish As New orderDish
        With newOrderDish
            .vOrderID = initOrder.vOrderID
            .vOrderDishID = posCommonApi.buildNewID("d", "")
            .vItemID = initMenuDish.vItemID
            .vTaxID = initMenuDish.vTaxID
            ' Same tax rule as buildNewOrderDish: an unknown tax ID falls back to order-type tax
            ' at rate 0.
            If Not (.vTaxID = "" Or .vTaxID = "orderTypeTaxID") Then
                .vTaxRate = getDishTaxRate(initMenuDish.vTaxID)
                If .vTaxRate = -1 Then
                    .vTaxID = "orderTypeTaxID"
                    .vTaxRate = 0
                End If
            End If
            If initMenuDish.vIsScaleItem = True Then
                .vItemType = defineVariable.itemType.scaleItem
            End If
            If initIsReturnItem = True Then
                .vQuantity = (initQuantity * -1)
            Else
                .vQuantity = initQuantity
            End If
            .vTables = initTable
            .vSize = initSize
            .vChangeStatus = ""
            .vStatus = "Add"
            ' The caller's price is per unit. Example: 8.00 with quantity 3 gives 24.00, or -24.00
            ' as a return.
            .vPrice = initPrice * .vQuantity
            .vClickTime = Date.Now
            .vModifyBy = ""
            .vAddBy = initUserID
            .vDeletedBy = ""
            .vComment = initComment
            .vPrintToWhere = initMenuDish.vPrintToWhere
            .vIsDisplaySelect = True
            .vIsCurrentSelect = True
            .vIsLiquor = getMenuDishFoodTypeByID(initMenuDish.vFoodTypeID).vIsLiquor
            .setAppetizer(getMenuDishFoodTypeByID(initMenuDish.vFoodTypeID).vIsAppetizer)

            posCommonApi.updateAndAddFieldForXml(.vComment, "isSubDish", posCommonApi.getSingleTagXml(initMenuDish.vXmlDish, "isSubDish"), True)
            .setGroupDisc(CStr(initMenuDish.vGroupDisc))
            .setIsScaleItem(initMenuDish.vIsScaleItem)
            .setDoNotPrintOnReceipt(initMenuDish.vDoNotShowOnReceipt)
            If initMenuDish.getDoNotDiscount Then
                .setDoNotDiscount(True)
            End If
            If restaurant.vIsRequestCertifiedBuffetDish = True Then
                .setIsBuffetDish(initMenuDish.getIsBuffetDish())
            End If
            Dim strLimitSubdish As String = initMenuDish.getLimitSubdish()
            If strLimitSubdish <> "" Then
                .setlimitSubdish(strLimitSubdish)
            End If
            If initMenuDish.isPrintQtyCount Then
                .setIsPrintQtyCount(True)
            End If
            Dim strDoNotPrint As String = initMenuDish.getDoNotPrint()
            If strDoNotPrint <> "" Then
                .setDoNotPrint(strDoNotPrint)
            End If
        End With
        Return newOrderDish
    End Function
    ''' <summary>
    ''' Builds a modifier line under an existing order dish. The parent's vOrderDishID links the
    ''' two, and the price is initPrice times the signed quantity. The size is set only when
    ''' initSize is not the default -1, and the cooking style action is used only for type 2.
    ''' </summary>
    Public Shared Function buildNewSubDish(ByVal initOrderDish As orderDish, ByVal initMenuSubDish As menuSubDish, ByVal initQuantity As Double, ByVal initPrice As Double, ByVal initType As Integer, ByVal initPrefixComment As String, Optional ByVal initCookingStyleAction As Integer = -1, Optional ByVal initSize As Integer = -1, Optional ByVal initIsReturnItem As Boolean = False) As orderSubDish
        Dim newOrderSubDish As New orderSubDish
        With newOrderSubDish
            .vOrderDishID = initOrderDish.vOrderDishID
            .vOrderSubDishID = posCommonApi.buildNewID("s", "")
            .vItemID = initMenuSubDish.vItemID
            If initIsReturnItem = True Then
                .vQuantity = initQuantity * -1
            Else
                .vQuantity = initQuantity
            End If
            .vPrice = initPrice * .vQuantity
            .vClickTime = Date.Now
            .vType = initType
            .vPrefixComment = initPrefixComment
            .vStatus = "Add"

            ' For type 2 lines the cooking style action is stored. When the restaurant does not
            ' price cooking styles, the price is zeroed for every action except 4.
            If initType = 2 Then
                .vCookingStyleAction = initCookingStyleAction
                If restaurant.vIsUseCookingStylePrice = False Then
                    If initCookingStyleAction <> 4 Then
                        .vPrice = 0
                    End If
                End If
            End If
            .vIsDisplaySelect = True
            .vIsCurrentSelect = True

            If initSize <> -1 Then
                .vSize = initSize
            End If
            ' The merge type and group ID are copied only when present (greater than 0 or
            ' non-blank).
            Dim intTypeMerge As Integer = initMenuSubDish.getTypeMerge()
            Dim strGroupID As String = initMenuSubDish.getGroupID()
            If intTypeMerge > 0 Then
                .setTypeMerge(intTypeMerge)
            End If
            If strGroupID <> "" Then
                .setGroupID(strGroupID)
            End If
            If initMenuSubDish.isPrintQtyCount Then
                .setIsPrintQtyCount(True)
            End If
            Dim strDoNotPrint As String = initMenuSubDish.getDoNotPrint()
            If strDoNotPrint <> "" Then
                .setDoNotPrint(strDoNotPrint)
            End If
            .setOrderSubDishName(initMenuSubDish.vDishName(0), initMenuSubDish.vDishName(1))
            ' Computed after any zeroing above, so a cooking style with its price zeroed records
            ' an original unit price of 0.
            .setOriginalUnitPrice(posCommonApi.myMathRound(.vPrice / .vQuantity, 2))
            .setIsOverRidePrintOnTopIndexForDish(initMenuSubDish.isOverRidePrintOnTopIndexForDish)
            .setPrintOnTopIndex(initMenuSubDish.getPrintOnTopIndex)
        End With
        Return newOrderSubDish
    End Function
    ''' <summary>
    ''' Builds a zero-priced discount line under an order dish, with the discount string carried in
    ''' the item ID and the comment XML. A string without "%" is treated as an amount and scaled by
    ''' the dish quantity through the line's quantity. Example: "2.00" on a dish of quantity 3 gives
    ''' quantity 3, while "10%" gives quantity 1. As returns these become -3 and -1.
    ''' </summary>
    Public Shared Function buildNewDiscountSubDish(ByVal initOrderDish As orderDish, ByVal initStrDiscount As String, Optional ByVal initUser As String = "", Optional ByVal initDiscountType As String = "", Optional ByVal initOrderSubDishIDAppend As String = "", Optional ByVal initIsReturnItem As Boolean = False, Optional ByVal initGroupDiscXML As String = "") As orderSubDish
        Dim newOrderSubDish As New orderSubDish

        With newOrderSubDish
            .vOrderDishID = initOrderDish.vOrderDishID
            .vOrderSubDishID = posCommonApi.buildNewID("s", "")

            ' An optional prefix goes in front of the generated ID, so the caller can tell its
            ' discount lines apart.
            If initOrderSubDishIDAppend <> "" Then
                .vOrderSubDishID = initOrderSubDishIDAppend & .vOrderSubDishID
            End If

            ' The item ID is a small tagged string (Disc and P) holding the raw discount text, not
            ' a menu item ID.
            .vItemID = "<Disc>" & "Disc" & "</Disc>" & _
                       "<P>" & initStrDiscount & "</P>"

            If initIsReturnItem = True Then
                .vQuantity = -1
            Else
                .vQuantity = 1
            End If

            If initStrDiscount.Contains("%") = False Then
                .vQuantity = .vQuantity * initOrderDish.vQuantity
            End If

            ' The line is priced at 0; the discount is kept in its tags and in the
            ' changeDiscountAmtPercentage value, not in vPrice.
            .vPrice = 0
            .vClickTime = Date.Now
            .vType = subDishType.request
            .vPrefixComment = ""
            .vStatus = "Add"
            .vIsDisplaySelect = True
            .vIsCurrentSelect = True
            ' Records who applied the discount and its type, appended to whatever comment the new
            ' sub-dish already holds.
            .vComment = .vComment & "<priceDiscountBy>" & initUser & "</priceDiscountBy>"
            .vComment = .vComment & "<DiscType>" & initDiscountType & "</DiscType>"
            ' Override settings from a group discount are copied only when group XML is supplied.
            If initGroupDiscXML <> "" Then
                posCommonApi.updateAndAddFieldForXml(.vComment, "isOverideDiscountByAdvanceSetting", posCommonApi.getSingleTagXml(initGroupDiscXML, "isOverideDiscountByAdvanceSetting"), True)
                posCommonApi.updateAndAddFieldForXml(.vComment, "isOverideDiscountByAdvanceSettingXml", posCommonApi.getSingleTagXml(initGroupDiscXML, "isOverideDiscountByAdvanceSettingXml"), True)
            End If
            ' The unparsed discount text is kept in originalDisc.
            posCommonApi.updateAndAddFieldForXml(.vComment, "originalDisc", initStrDiscount, True)

            ' P holds the amount for one unit; getItemDiscountPrice multiplies it by the line's quantity.
            If initStrDiscount.Contains("%") = False Then
                ' Val reads the leading number from the text, which is then rounded to 2 places.
                ' Example: "2.499" gives 2.5.
                Dim zDiscAmtPercentage As Double = myMathRound(Val(initStrDiscount), 2)
                .changeDiscountAmtPercentage(zDiscAmtPercentage)
            End If
        End With
        Return newOrderSubDish
    End Function
    ''' <summary>
    ''' Linear search of allDishTaxID that returns the first matching rate. It returns -1 when no
    ''' tax ID matches, which the dish builders use as their fallback signal.
    ''' </summary>
    Public Shared Function getDishTaxRate(ByVal initTaxID As String) As Double
        getDishTaxRate = -1
        For Each myTax In allDishTaxID
            If myTax.vTaxID = initTaxID Then
                getDishTaxRate = myTax.vTaxRate
                Exit Function
            End If
        Next
    End Function
    ''' <summary>
    ''' When a sub-dish's price had been merged into its dish, takes the merge price back out of the
    ''' dish's unit price and rebuilds the line total. The dish is changed in place. Example: vPrice
    ''' 30, quantity 2 and merge price 3 give unit 15 - 3 = 12, so vPrice becomes 24. Other merge
    ''' types leave the dish unchanged.
    ''' </summary>
    Public Shared Sub deleteRelatedSubDish(ByRef initOrderDish As orderDish, ByRef initOrderSubDish As orderSubDish)
        With initOrderSubDish
            If .getTypeMerge() = typeMerge.mergeSubDishPriceToDishPrice Then
                Dim myMergePrice As Double = initOrderSubDish.getMergePrice
                Dim myOrigPrice As Double = myMathRound(initOrderDish.vPrice / initOrderDish.vQuantity - myMergePrice, 2)
                initOrderDish.vPrice = myMathRound(myOrigPrice * initOrderDish.vQuantity, 2)
            End If
        End With
    End Sub
    ''' <summary>
    ''' Logs a quantity reduction on a dish as a deleted-dish record on the order. Nothing happens
    ''' unless the quantity went down. Earlier records for the same dish are dropped first, so only
    ''' one record per dish remains. Example: last quantity 5 and new quantity 3 give a deleted
    ''' quantity of 2 and the comment "Change Qt from 5 to 3".
    ''' </summary>
    Public Shared Sub changeQtForDeleteDish(ByVal initOrder As order, ByVal initOrderDish As orderDish, ByVal initUserID As String)
        Dim oldDeleteDish As New orderDish
        With initOrderDish
            If .vLastQuantity > .vQuantity Then
                ' Runs backwards so that RemoveAt does not shift entries that have not been
                ' checked yet. Records are matched by the lastDishID tag written below.
                For i = initOrder.vDeletedDish.Count - 1 To 0 Step -1
                    If posCommonApi.getSingleTagXml(initOrder.vDeletedDish(i).vComment, "lastDishID") = initOrderDish.vOrderDishID Then initOrder.vDeletedDish.RemoveAt(i)
                Next
                With oldDeleteDish
                    ' The record gets its own "k" ID; the dish it came from is kept in the
                    ' lastDishID tag.
                    .vOrderDishID = posCommonApi.buildNewID("k", "")
                    .vOrderID = initOrderDish.vOrderID
                    .vPrintTime = Date.Now
                    .vPrintToWhere = initOrderDish.vPrintToWhere
                    .vSize = initOrderDish.vSize
                    .vItemID = initOrderDish.vItemID
                    .vTables = initOrderDish.vTables
                    .vTaxID = initOrderDish.vTaxID
                    .vTaxRate = initOrderDish.vTaxRate
                    ' Stores the per-unit price, because the record's quantity is the reduction,
                    ' not the dish's quantity.
                    .vPrice = CDbl(initOrderDish.vPrice) / CDbl(initOrderDish.vQuantity)
                    .vType = initOrderDish.vType
                    .vModifyBy = initUserID
                    .vAddBy = initOrderDish.vAddBy
                    .vCategory = initOrderDish.vCategory
                    .vClickTime = initOrderDish.vClickTime
                    .vComment = initOrderDish.vComment & "<lastDishID>" & initOrderDish.vOrderDishID & "</lastDishID><deletedDish>Change Qt from " & CStr(initOrderDish.vLastQuantity) & " to " & CStr(initOrderDish.vQuantity) & "</deletedDish>"
                    .vPriceChange = initOrderDish.vPriceChange
                    ' Replaces the Date.Now print time set above with the dish's own print time.
                    .vPrintTime = initOrderDish.vPrintTime
                    .vDeletedStatus = 1

                    .vStatus = "Deleted"
                    .vChangeStatus = "Sent"
                    .vQuantity = initOrderDish.vLastQuantity - initOrderDish.vQuantity
                    .vLastQuantity = 0
                    .vDeletedBy = initUserID
                    initOrder.vDeletedDish.Add(oldDeleteDish)
                End With
            End If
        End With
    End Sub
    ''' <summary>
    ''' Finds the first menu item with the given ID and returns its select-accessory-size flag. If
    ''' no item matches, the loop ends and the function returns the Boolean default, False.
    ''' </summary>
    Public Shared Function isSelectAccecessorySize(ByVal initID As String) As Boolean
        For i = 0 To menu.Count - 1
            If menu(i).vItemID = initID Then
                If menu(i).vIsSelectAccessorySize = True Then
                    Return True
                Else
                    Return False
                End If
            End If
        Next
    End Function
    ''' <summary>
    ''' Maps an order-type string to the matching tax setting of the shared restaurant. Any other
    ''' string leaves the Double default, 0.
    ''' </summary>
    Public Shared Function getRstTax(ByVal initOrderType As String) As Double
        Dim myRst As storeInfo = restaurant
        Select Case initOrderType
            Case "Delivery"
                getRstTax = myRst.vTaxForDelivery
            Case "DineIn"
                getRstTax = myRst.vTaxForDineIn
            Case "PickUp"
                getRstTax = myRst.vTaxForPickUp
            Case "Stay"
                getRstTax = myRst.vTaxForStay
            Case "ToGo"
                getRstTax = myRst.vTaxForToGo
            Case "Bar"
                getRstTax = myRst.vTaxForBar
        End Select
    End Function
    ''' <summary>
    ''' Same mapping as the overload above, but read from the storeInfo passed in instead of the
    ''' shared restaurant.
    ''' </summary>
    Public Shared Function getRstTax(ByVal initOrderType As String, ByVal initRst As storeInfo) As Double
        Dim myRst As storeInfo = initRst
        Select Case initOrderType
            Case "Delivery"
                getRstTax = myRst.vTaxForDelivery
            Case "DineIn"
                getRstTax = myRst.vTaxForDineIn
            Case "PickUp"
                getRstTax = myRst.vTaxForPickUp
            Case "Stay"
                getRstTax = myRst.vTaxForStay
            Case "ToGo"
                getRstTax = myRst.vTaxForToGo
            Case "Bar"
                getRstTax = myRst.vTaxForBar
        End Select
    End Function
    ''' <summary>
    ''' Returns the discount set for an order type, but only when that type's discount is enabled.
    ''' Disabled or unknown types give "".
    ''' </summary>
    Public Shared Function getOrderTypeDiscount(ByVal initOrderType As String) As String
        getOrderTypeDiscount = ""
        Dim myRst As storeInfo = restaurant
        Select Case initOrderType
            Case "Bar"
                If myRst.vEnableBarOrderTypeDisc = True Then
                    getOrderTypeDiscount = myRst.vBarOrderTypeDisc
                End If
            Case "DineIn"
                If myRst.vEnableDineInOrderTypeDisc = True Then
                    getOrderTypeDiscount = myRst.vDineInOrderTypeDisc
                End If
            Case "ToGo"
                If myRst.vEnableToGoOrderTypeDisc = True Then
                    getOrderTypeDiscount = myRst.vToGoOrderTypeDisc
                End If
            Case "Delivery"
                If myRst.vEnableDeliveryOrderTypeDisc = True Then
                    getOrderTypeDiscount = myRst.vDeliveryOrderTypeDisc
                End If
            Case "PickUp"
                If myRst.vEnablePickUpOrderTypeDisc = True Then
                    getOrderTypeDiscount = myRst.vPickUpOrderTypeDisc
                End If
            Case "Stay"
                If myRst.vEnableStayOrderTypeDisc = True Then
                    getOrderTypeDiscount = myRst.vStayOrderTypeDisc
                End If
        End Select
    End Function
    ''' <summary>
    ''' Builds a dish button's caption. When menu numbers are shown, the caption starts with one
    ''' space per character of the menu number. Example: menu number "12" gives two leading spaces.
    ''' Each "&amp;" is doubled so the button shows it as a literal character and not as a Windows
    ''' Forms mnemonic marker.
    ''' </summary>
    Public Shared Function getMenuDishNameForDisplay(ByVal initMenuDish As menuDish, ByVal initLang As Integer) As String
        Dim buttonText As String = ""
        With initMenuDish
            If restaurant.vIsShowMenuNoOnDisplayButton = True And .vMenuNo.Trim <> "" Then
                buttonText = strDup(.vMenuNo.Length, " ")
            End If
            ' The display name is used only for language 0 and only when it is non-blank; every
            ' other case uses the dish name for the requested language.
            If restaurant.vUseDishDisplayNameForButton = True And initLang = 0 Then
                If .vDisplayName <> "" Then
                    buttonText = buttonText & .vDisplayName.Replace("&", "&&")
                Else
                    buttonText = buttonText & .vDishName(initLang).Replace("&", "&&")
                End If
            Else
                buttonText = buttonText & .vDishName(initLang).Replace("&", "&&")
            End If
        End With
        getMenuDishNameForDisplay = buttonText
    End Function
End Class

' Helpers for the order-taking class that turn store settings and menu data into values an order
' needs. getOrderTypeName picks a display name by language mask. The dish lookups map a selected
' row to its dish. isPopSelectItemListSize decides whether a dish has more than one price, reading
' either the dish's own 11-slot price array or its advance-price XML through
' isPopSelectForAdvancePrice and isPopSelectForAdvancePrice2, and getDishPriceForClient builds the
' price text from that decision. rebuildOrderSetting and reBuildWebOrderSetting copy store
' settings into an order, and changOrderPayBy records card or cash payment. Most methods read
' shared, unqualified values such as restaurant, the ...NameP name holders and the menu lists.
Imports velmeTia.defineVariable
Partial Public Class takeOrderFunction
#Region "get setting value"
    ''' <summary>
    ''' Maps an order-type key to its label from the matching name holder: mask 0 gives vName(0),
    ''' mask 1 gives vName(1), and mask 2 gives both as "vName(1) vName(0)". For example, names
    ''' "Bar" and "B" with mask 2 give "B Bar".
    ''' </summary>
    Public Shared Function getOrderTypeName(ByVal initOrderType As String, ByVal initMaskLang As Integer) As String
        Dim optionPosName As String
        ' Starting from the raw key means an unknown order type, or a mask other than 0, 1 or 2,
        ' returns the key unchanged.
        optionPosName = initOrderType
        Select Case initOrderType
            Case Is = "Delivery"
                If initMaskLang = 0 Then
                    optionPosName = deliveryNameP.vName(0)
                ElseIf initMaskLang = 2 Then
                    ' When both language names are the same, only one copy is shown, so mask 2
                    ' never prints a doubled word.
                    If deliveryNameP.vName(0) = deliveryNameP.vName(1) Then
                        optionPosName = deliveryNameP.vName(0)
                    Else
                        optionPosName = deliveryNameP.vName(1) + " " + deliveryNameP.vName(0)
                    End If
                ElseIf initMaskLang = 1 Then
                    optionPosName = deliveryNameP.vName(1)
                End If
            Case Is = "DineIn"
                If initMaskLang = 0 Then
                    optionPosName = dineInNameP.vName(0)
                ElseIf initMaskLang = 2 Then
                    If dineInNameP.vName(0) = dineInNameP.vName(1) Then
                        optionPosName = dineInNameP.vName(0)
                    Else
                        optionPosName = dineInNameP.vName(1) + " " + dineInNameP.vName(0)
                    End If
                ElseIf initMaskLang = 1 Then
                    optionPosName = dineInNameP.vName(1)
                End If
            Case Is = "PickUp"
                If initMaskLang = 0 Then
                    optionPosName = pickUpNameP.vName(0)
                ElseIf initMaskLang = 2 Then
                    If pickUpNameP.vName(0) = pickUpNameP.vName(1) Then
                        optionPosName = pickUpNameP.vName(0)
                    Else
                        optionPosName = pickUpNameP.vName(1) + " " + pickUpNameP.vName(0)
                    End If
                ElseIf initMaskLang = 1 Then
                    optionPosName = pickUpNameP.vName(1)
                End If
            Case Is = "Stay"
                If initMaskLang = 0 Then
                    optionPosName = stayNameP.vName(0)
                ElseIf initMaskLang = 2 Then
                    If stayNameP.vName(0) = stayNameP.vName(1) Then
                        optionPosName = stayNameP.vName(0)
                    Else
                        optionPosName = stayNameP.vName(1) + " " + stayNameP.vName(0)
                    End If
                ElseIf initMaskLang = 1 Then
                    optionPosName = stayNameP.vName(1)
                End If
            Case Is = "ToGo"
                If initMaskLang = 0 Then
                    optionPosName = toGoNameP.vName(0)
                ElseIf initMaskLang = 2 Then
                    If toGoNameP.vName(0) = toGoNameP.vName(1) Then
                        optionPosName = toGoNameP.vName(0)
                    Else
                        optionPosName = toGoNameP.vName(1) + " " + toGoNameP.vName(0)
                    End If
                ElseIf initMaskLang = 1 Then
                    optionPosName = toGoNameP.vName(1)
                End If
            Case Is = "Bar"
                If initMaskLang = 0 Then
                    optionPosName = barNameP.vName(0)
                ElseIf initMaskLang = 2 Then
                    If barNameP.vName(0) = barNameP.vName(1) Then
                        optionPosName = barNameP.vName(0)
                    Else
                        optionPosName = barNameP.vName(1) + " " + barNameP.vName(0)
                    End If
                ElseIf initMaskLang = 1 Then
                    optionPosName = barNameP.vName(1)
                End If
        End Select
        Return optionPosName
    End Function

    ''' <summary>
    ''' Scans vDish in order and returns the position of the first dish whose vOrderDishID matches,
    ''' or -1 when no dish matches or the list is empty.
    ''' </summary>
    Public Shared Function getIndexForOrderDishByOrderDishID(ByVal initOrder As order, ByVal initOrderDishID As String) As Integer
        Dim result As Integer = -1
        For i As Integer = 0 To initOrder.vDish.Count - 1
            If initOrder.vDish.Item(i).vOrderDishID = initOrderDishID Then
                result = i
                Exit For
            End If
        Next
        Return result
    End Function

    ''' <summary>
    ''' Resolves a selected row ID to the owning dish ID. A dish row matches on its own ID. A
    ''' sub-dish row matches on vOrderSubDishID and returns that sub-dish's vOrderDishID. Returns ""
    ''' when nothing matches.
    ''' </summary>
    Public Shared Function getSelectOrderDishIDBySelectRowID(ByVal initOrder As order, ByVal initCurrentSelectDishRowID As String) As String
        Dim vOrderDishID As String = ""
        For Each oDish As orderDish In initOrder.vDish
            If oDish.vOrderDishID = initCurrentSelectDishRowID Then
                vOrderDishID = oDish.vOrderDishID
                Exit For
            Else
                ' Sub-dishes are only searched under dishes whose own ID did not match, and the
                ' first matching sub-dish ends the whole search.
                For Each oSubDish As orderSubDish In oDish.vSubDish
                    If oSubDish.vOrderSubDishID = initCurrentSelectDishRowID Then
                        vOrderDishID = oSubDish.vOrderDishID
                        Return vOrderDishID
                    End If
                Next
            End If
        Next
        Return vOrderDishID
    End Function

    ''' <summary>
    ''' Returns the store's hide flag for the given order type, and False for any other key.
    ''' </summary>
    Public Shared Function isDoNotShowOrderTypeButton(ByVal initOrderType As String) As Boolean
        Dim result As Boolean = False
        Dim r As storeInfo = restaurant
        Select Case initOrderType
            Case Is = "Delivery"
                result = r.vDoNotShowOrderTypeDelivery
            Case Is = "Bar"
                result = r.vDoNotShowOrderTypeBar
            Case Is = "DineIn"
                result = r.vDoNotShowOrderTypeDineIn
            Case Is = "PickUp"
                result = r.vDoNotShowOrderTypePickUp
            Case Is = "Stay"
                result = r.vDoNotShowOrderTypeStay
            Case Is = "ToGo"
                result = r.vDoNotShowOrderTypeToGo
        End Select
        ' Clearing r only drops this local reference to the store info.
        r = Nothing
        Return result
    End Function

    ''' <summary>
    ''' True means the dish has more than one price and the caller should offer a size choice.
    ''' Without advance pricing, slot 5 of vDishPrice is the baseline and every slot 0 to 10 is
    ''' compared to it. For example, all slots at 10 gives False, and slot 2 at 12 gives True. With
    ''' advance pricing, the XML check decides.
    ''' </summary>
    Public Shared Function isPopSelectItemListSize(ByVal iniMenuDish As menuDish, initOrderType As String) As Boolean
        Dim result As Boolean
        Dim baseValue As Double = 0
        With iniMenuDish
            ' The loop reads vDishPrice(0) through vDishPrice(10), so the array must hold at least
            ' 11 entries.
            If Not (.vIsUseAdvancePrice) Then
                baseValue = .vDishPrice(5)
                For i As Integer = 0 To 10
                    If (baseValue <> .vDishPrice(i)) Then
                        result = True
                        Exit For
                    End If
                Next
            ElseIf (isPopSelectForAdvancePrice(initOrderType, .vStrAdvancePrice)) Then
                result = True
            End If
        End With
        Return result
    End Function
    ''' <summary>
    ''' Used for advance-price method 2, where each order type has its own lunch and dinner tag (for
    ''' example DineInLunch or DeliveryDiner). Each tag holds child tags "0" to "10" that are parsed
    ''' with Val, so a missing slot reads as 0.
    ''' </summary>
    Public Shared Function isPopSelectForAdvancePrice2(ByVal initOrderType As String, ByVal initStrAdvancePrice As String) As Boolean

        Dim strValue As String = ""
        Dim iPrice() As Double = New Double(10) {}
        Dim result As Boolean = False
        Dim baseValue As Double
        ' An order type not listed here leaves all 11 prices at 0, so the result is False.
        Select Case (initOrderType)
            Case Is = "DineIn"
                ' Whether it is lunch time is checked once per call and selects the Lunch or Diner
                ' tag.
                If (isLunchTime()) Then
                    strValue = getSingleTagXml(initStrAdvancePrice, "DineInLunch")
                    For i As Integer = 0 To 10
                        iPrice(i) = Val(getSingleTagXml(strValue, CStr(i)))
                    Next
                Else
                    strValue = getSingleTagXml(initStrAdvancePrice, "DineInDiner")
                    For i As Integer = 0 To 10
                        iPrice(i) = Val(getSingleTagXml(strValue, CStr(i)))
                    Next
                End If
            Case Is = "Bar"
                If (isLunchTime()) Then
                    strValue = getSingleTagXml(initStrAdvancePrice, "BarLunch")
                    For i As Integer = 0 To 10
                        iPrice(i) = Val(getSingleTagXml(strValue, CStr(i)))
                    Next
                Else
                    strValue = getSingleTagXml(initStrAdvancePrice, "BarDiner")
                    For i As Integer = 0 To 10
                        iPrice(i) = Val(getSingleTagXml(strValue, CStr(i)))
                    Next
                End If
            Case Is = "Stay"
                If (isLunchTime()) Then
                    strValue = getSingleTagXml(initStrAdvancePrice, "StayLunch")
                    For i As Integer = 0 To 10
                        iPrice(i) = Val(getSingleTagXml(strValue, CStr(i)))
                    Next
                Else
                    strValue = getSingleTagXml(initStrAdvancePrice, "StayDiner")
                    For i As Integer = 0 To 10
                        iPrice(i) = Val(getSingleTagXml(strValue, CStr(i)))
                    Next
                End If
            Case Is = "ToGo"
                If (isLunchTime()) Then
                    strValue = getSingleTagXml(initStrAdvancePrice, "ToGoLunch")
                    For i As Integer = 0 To 10
                        iPrice(i) = Val(getSingleTagXml(strValue, CStr(i)))
                    Next
                Else
                    strValue = getSingleTagXml(initStrAdvancePrice, "ToGoDiner")
                    For i As Integer = 0 To 10
                        iPrice(i) = Val(getSingleTagXml(strValue, CStr(i)))
                    Next
                End If
            Case Is = "PickUp"
                If (isLunchTime()) Then
                    strValue = getSingleTagXml(initStrAdvancePrice, "PickUpLunch")
                    For i As Integer = 0 To 10
                        iPrice(i) = Val(getSingleTagXml(strValue, CStr(i)))
                    Next
                Else
                    strValue = getSingleTagXml(initStrAdvancePrice, "PickUpDiner")
                    For i As Integer = 0 To 10
                        iPrice(i) = Val(getSingleTagXml(strValue, CStr(i)))
                    Next
                End If
            Case Is = "Delivery"
                If (isLunchTime()) Then
                    strValue = getSingleTagXml(initStrAdvancePrice, "DeliveryLunch")
                    For i As Integer = 0 To 10
                        iPrice(i) = Val(getSingleTagXml(strValue, CStr(i)))
                    Next
                Else
                    strValue = getSingleTagXml(initStrAdvancePrice, "DeliveryDiner")
                    For i As Integer = 0 To 10
                        iPrice(i) = Val(getSingleTagXml(strValue, CStr(i)))
                    Next
                End If
        End Select
        ' As with the plain price array, slot 5 is the baseline, and any slot that differs from it
        ' means the dish has several prices.
        baseValue = iPrice(5)
        For i As Integer = 0 To 10
            If (baseValue <> iPrice(i)) Then
                result = True
                Exit For
            End If
        Next
        Return result
    End Function
    ''' <summary>
    ''' Reads typeAdvancePriceMethod from the advance-price XML and sends method 2 to
    ''' isPopSelectForAdvancePrice2. Any other value, including a missing tag that Val reads as 0,
    ''' uses two shared groups: dineIn tags for Bar, DineIn and Stay, and dineOut tags for PickUp,
    ''' ToGo and Delivery.
    ''' </summary>
    Public Shared Function isPopSelectForAdvancePrice(ByVal initOrderType As String, ByVal initStrAdvancePrice As String) As Boolean
        Dim strValue As String = ""
        Dim iPrice() As Double = New Double(10) {}
        Dim result As Boolean = False
        If (CInt(Val(getSingleTagXml(initStrAdvancePrice, "typeAdvancePriceMethod"))) = 2) Then
            result = isPopSelectForAdvancePrice2(initOrderType, initStrAdvancePrice)
        Else
            ' Tag names in this path start with a lower-case letter (dineInLunch), unlike the
            ' per-type tags used by method 2.
            If (initOrderType = "Bar") Or (initOrderType = "DineIn") Or (initOrderType = "Stay") Then
                If (isLunchTime()) Then
                    strValue = getSingleTagXml(initStrAdvancePrice, "dineInLunch")
                    For i As Integer = 0 To 10
                        iPrice(i) = Val(getSingleTagXml(strValue, CStr(i)))
                    Next
                Else
                    strValue = getSingleTagXml(initStrAdvancePrice, "dineInDiner")
                    For i As Integer = 0 To 10
                        iPrice(i) = Val(getSingleTagXml(strValue, CStr(i)))
                    Next
                End If
            ElseIf (initOrderType = "PickUp") Or (initOrderType = "ToGo") Or (initOrderType = "Delivery") Then
                If (isLunchTime()) Then
                    strValue = getSingleTagXml(initStrAdvancePrice, "dineOutLunch")
                    For i As Integer = 0 To 10
                        iPrice(i) = Val(getSingleTagXml(strValue, CStr(i)))
                    Next
                Else
                    strValue = getSingleTagXml(initStrAdvancePrice, "dineOutDiner")
                    For i As Integer = 0 To 10
                        iPrice(i) = Val(getSingleTagXml(strValue, CStr(i)))
                    Next
                End If
            End If
            ' An order type outside both groups leaves every price at 0, so no slot differs and
            ' the result stays False.
            Dim baseValue As Double = iPrice(5)
            For i As Integer = 0 To 10
                If (baseValue <> iPrice(i)) Then
                    result = True
                    Exit For
                End If
            Next
        End If
        Return result
    End Function
    ''' <summary>
    ''' Builds the client-facing price text. A dish with one price shows vDishPrice(0). A dish whose
    ''' XML has PopUpSelectSizeWithRequestName shows slot 5 followed by "+". Otherwise, each slot
    ''' with a positive price is listed as size name plus price, separated by initJoinLine.
    ''' </summary>
    Public Shared Function getDishPriceForClient(ByVal initMenuDish As menuDish, ByVal initOrderType As String, ByVal initLanguage As Language, Optional ByVal initJoinLine As String = "") As String
        Dim strJoin As String = " "
        Dim strDishPrice As String = ""
        Dim strPopUpSelectSizeWithRequestName As String = ""
        strPopUpSelectSizeWithRequestName = getSingleTagXml(initMenuDish.vXmlDish, "PopUpSelectSizeWithRequestName")
        ' An empty join argument keeps the default single-space separator.
        If (initJoinLine <> "") Then
            strJoin = initJoinLine
        End If
        Dim oDish As menuDish
        oDish = initMenuDish
        ' This uses the same multi-price decision as the size pop-up, so the text and the pop-up
        ' stay consistent.
        If Not (isPopSelectItemListSize(initMenuDish, initOrderType)) Then
            strDishPrice = FormatCurrency(oDish.vDishPrice(0))
        Else
            If strPopUpSelectSizeWithRequestName <> "" Then
                strDishPrice = FormatCurrency(oDish.vDishPrice(5)) + "+"
            Else
                ' Slot order sets the listing order. For example, slot 1 at 8 and slot 3 at 10
                ' give the name for slot 1 and its price, the separator, then the name for slot 3
                ' and its price. FormatCurrency follows the current culture.
                For i As Integer = 0 To 10
                    If (oDish.vDishPrice(i) > 0) Then
                        ' No separator goes before the first listed size, so the text never starts
                        ' with the join string.
                        If strDishPrice = "" Then
                            strDishPrice = strDishPrice + getDishSizeName(i, initLanguage) + FormatCurrency(oDish.vDishPrice(i))
                        Else
                            strDishPrice = strDishPrice + strJoin + getDishSizeName(i, initLanguage) + FormatCurrency(oDish.vDishPrice(i))
                        End If
                    End If
                Next
            End If
        End If
        oDish = Nothing
        Return strDishPrice
    End Function
    ''' <summary>
    ''' Formats the getOnlyNumeric result as a phone number with dashes after the third and sixth
    ''' characters. For example, "5551234567" becomes "555-123-4567". Values longer than 10
    ''' characters are not trimmed, so "15551234567" becomes "155-512-34567".
    ''' </summary>
    Public Shared Function getformatPhoneForSearch(ByVal initiPhone As String) As String
        Dim retPhone As String = getOnlyNumeric(initiPhone)
        ' Padding to 10 characters with trailing spaces keeps both Insert positions inside the
        ' string. For example, "12345" becomes "123-45 -    ".
        If (retPhone.Length <= 10) Then
            retPhone = retPhone.PadRight(10)
        End If
        retPhone = retPhone.Insert(3, "-")
        retPhone = retPhone.Insert(7, "-")

        Return retPhone
    End Function
#End Region

#Region "order value"
    ''' <summary>
    ''' An order needs printing unless every dish has been sent to the kitchen and vPrintNumTakeout
    ''' is 0 or more.
    ''' </summary>
    Public Shared Function isOrderNeedToPrint(ByVal initOrder As order) As Boolean
        Dim result As Boolean
        If (isOrderSendToKitchen(initOrder) AndAlso initOrder.vPrintNumTakeout >= 0) Then
            result = False
        Else
            result = True
        End If
        Return result
    End Function
    ''' <summary>
    ''' True only when every current dish has status "Sent" and no dish in vDeletedDish still has
    ''' change status "Deleted". An order with no dishes and no deletions counts as sent.
    ''' </summary>
    Public Shared Function isOrderSendToKitchen(ByVal initOrder As order) As Boolean
        For Each oDish As orderDish In initOrder.vDish
            If oDish.vStatus <> "Sent" Then
                Return False
            End If
        Next
        For Each oDish As orderDish In initOrder.vDeletedDish
            If oDish.vChangeStatus = "Deleted" Then
                Return False
            End If
        Next
        Return True
    End Function
    ''' <summary>
    ''' Builds one CRLF-terminated line per dish in the form quantity, "X ", the print name, and the
    ''' formatted vPrice.
    ''' </summary>
    Public Shared Function getOrderDishNameForLog(ByVal initOrder As order) As String
        Dim result As String = ""
        For Each oDish As orderDish In initOrder.vDish
            result = result & CStr(oDish.vQuantity) & "X " & getOrderDishNameForPrint(oDish, 0, False, 0, False, False, False, False) & " " & FormatCurrency(oDish.vPrice) & vbCrLf
        Next
        Return result
    End Function
    ''' <summary>
    ''' Refreshes an order's tax, delivery, tip, misc charge, discount, rounding and surcharge
    ''' settings from the shared restaurant settings, then returns the same order object.
    ''' </summary>
    Public Shared Function rebuildOrderSetting(ByRef initOrder As order) As order
        'There are 3 variables which are set value by javascript code:vOrderType, vPrintNumTakeout, vPaymentTypeIndex
        With initOrder
            ' The tax rate depends on vOrderType, so the order type must already be set before
            ' this call.
            .vTaxRate = getRstTax(.vOrderType)
            .vMiniDeliveryMoney = restaurant.vMiniDelivery
            .vDeliveryChargeFee = restaurant.vDeliveryFee
            .vNumberOfGuestForAutoTip = restaurant.vNumberOfGuestAutoTip
            .vAutoTipRate = restaurant.vTipByPercent
            .vIsRequestTaxIfOrderFoodInBar = restaurant.vIsRequestTaxIfOrderFoodInBar
            .vTaxRateIfRequestTaxForBar = restaurant.vTaxRateIfRequestTaxForBar
            .vIsRoundOffAmount = restaurant.vIsRoundOffAmount
            .vIsAutoMiscCharge = restaurant.vIsAutoMiscCharge
            .vAutoMiscChargeRate = restaurant.vAutoMiscChargeRate
            .vNumberOfGuestForAutoMiscCharge = restaurant.vNumberOfGuestForAutoMiscCharge
            .vDoNotIncludeTaxforMisCharge = restaurant.vDoNotIncludeTaxforMisCharge
            .vDoNotIncludedTaxForDeliveryFee = restaurant.vDoNotIncludedTaxForDeliveryFee
            ' With order-type discounts off, the discount fields already on the order are left as
            ' they are.
            If (restaurant.vEnableOrderTypeDisc) Then
                Dim strOrderTypeDisc As String = getOrderTypeDiscount(.vOrderType)
                ' A "%" value is stored as a rate rounded to 2 decimals. For example, Val("10%")
                ' is 10, which gives a rate of 0.1 and a fixed amount of 0. Any other value
                ' becomes a fixed amount with a rate of 0.
                If strOrderTypeDisc.Contains("%") Then
                    .vDiscount = 0
                    .vDiscountRate = myMathRound(Val(strOrderTypeDisc) / 100, 2)
                    .vIsDiscountByPercent = True
                Else
                    .vDiscount = Val(strOrderTypeDisc)
                    .vDiscountRate = 0
                    .vIsDiscountByPercent = False
                End If
            End If
            .vIsAllDiscountAfterTax = restaurant.vIsAllDiscountAfterTax
            .vIsAfterTaxCouponDisc = restaurant.vIsAfterTaxCouponDisc
            .vUseOriginalTotalCalculateTip = restaurant.vUseOriginalTotalCalculateTip
            ' The liquor discount cap for preferred accounts is kept in the order's XML note
            ' instead of a typed field.
            updateAndAddFieldForXml(.vXmlNote, "maxDiscAmtForPreferAccount", CStr(restaurant.vMaxLiqourDiscForPreferedAccount), True)
            .setRoundOffPennyMethod(restaurant.vTypeMethodPennyRoundOff)
            .setIsTipIncludeTaxForPercentage(restaurant.vIsTipIncludeTaxForPercentage)
            .setisMiscChargeIncludeTaxForPercentage(restaurant.vIsMiscChargeIncludeTaxForPercentage)
            ' With auto surcharge off, the surcharge string is cleared, so a surcharge from
            ' earlier settings does not stay on the order.
            If restaurant.vIsUseAutoSurcharge Then
                .vStrSurcharge = restaurant.vAutoStrSurcharge
            Else
                .vStrSurcharge = ""
            End If
            .setIsUseTaxIncludedForLiqour(restaurant.vIsUseTaxIncludedForLiqour)
            .setDoNotIncludedTaxForSurcharge(restaurant.vDoNotIncludedTaxForSurcharge)
        End With
        ' When the no-tax-for-cash option is off, pay-by is reset to 0. changOrderPayBy then only
        ' writes orderPayByCard=0 and leaves the tax flags alone.
        If Not (restaurant.vUseNoTaxPayByCash) Then
            changOrderPayBy(initOrder, 0)
        End If
        Return initOrder
    End Function
    ''' <summary>
    ''' Web version of rebuildOrderSetting. It takes the store info and the time as arguments
    ''' instead of reading restaurant and the clock. It also clears tables, sets one guest and turns
    ''' on offline partial payment.
    ''' </summary>
    Public Shared Function reBuildWebOrderSetting(ByRef initOrder As order, ByVal initRst As storeInfo, ByVal initCurrentTime As DateTime) As order
        'There are 3 variables which are set value by javascript code:vOrderType, vPrintNumTakeout, vPaymentTypeIndex
        With initOrder
            .vTaxRate = getRstTax(.vOrderType, initRst)
            .vDoNotIncludedTaxForDeliveryFee = initRst.vDoNotIncludedTaxForDeliveryFee
            .vMiniDeliveryMoney = initRst.vMiniDelivery
            .vDeliveryChargeFee = initRst.vDeliveryFee
            .vIsAfterTaxCouponDisc = initRst.vIsAfterTaxCouponDisc
            .vIsAllDiscountAfterTax = initRst.vIsAllDiscountAfterTax
            .vTables = ""
            .vTableGroup = ""
            .vGuestNo = 1
            .setIsUseOfflinePartialPayment(True)
            Dim strDisc As String = getWebStrDiscount(initRst, initCurrentTime)
            ' Only percentage discounts are applied. For example, "15%" gives a rate of 0.15. A
            ' non-empty string without "%" leaves the existing discount fields unchanged, and an
            ' empty string resets them to zero.
            If strDisc <> "" Then
                If strDisc.Contains("%") Then
                    .vIsDiscountByPercent = True
                    .vDiscount = 0
                    .vDiscountRate = myMathRound(Val(strDisc) / 100, 2)
                End If
            Else
                .vIsDiscountByPercent = False
                .vDiscount = 0
                .vDiscountRate = 0
            End If
        End With
        Return initOrder
    End Function
    ''' <summary>
    ''' Picks the web order discount string. With time sessions on, it returns the dinner string
    ''' when the time is strictly after today's lunch time and the lunch string otherwise. For
    ''' example, 18:00 against a lunch time of 11:00 returns the dinner string.
    ''' </summary>
    Public Shared Function getWebStrDiscount(ByVal initRst As storeInfo, ByVal initCurrentTime As DateTime) As String
        Dim result As String = ""
        If (initRst.vIsUseTimeSessionWebOrderDiscount) Then
            Dim curentTime As DateTime
            Dim lunchStartTime As DateTime
            curentTime = initCurrentTime
            lunchStartTime = getRstStartTime(curentTime)
            ' The lunch time is built from the date part of the current time plus vLunchTime, and
            ' CDate parses that text using the current culture.
            lunchStartTime = CDate(FormatDateTime(curentTime, DateFormat.ShortDate) + " " + CStr(initRst.vLunchTime))
            If (curentTime > lunchStartTime) Then
                result = initRst.vWebOrderdinnerStrDiscount
            Else
                result = initRst.vWebOrderlunchStrDiscount
            End If
        Else
            ' Without time sessions, only a non-empty string containing "%" is returned, after
            ' trimming. Any other value returns "".
            If (initRst.vWebOrderStrDiscount <> "") Then
                If (initRst.vWebOrderStrDiscount.Contains("%")) Then
                    result = initRst.vWebOrderStrDiscount.Trim
                End If
            End If
        End If
        Return result
    End Function
    ' change order Pay by
    Public Shared Sub changOrderPayBy(ByRef initOrder As order, ByVal initType As Integer, Optional ByVal initPaymentTypeIndex As Integer = -1, Optional ByVal initPaymentTypeID As String = "", Optional ByVal initPaymentTypeName As String = "")
        ' A positive type records card payment in the orderPayByCard note. Zero or a negative
        ' value records 0. When no-tax-for-cash is on, card payment clears the no-tax flag and
        ' cash payment sets it. Both cases clear the tax ID.
        If initType > 0 Then
            'Pay order
            updateAndAddFieldForXml(initOrder.vXmlNote, "orderPayByCard", CStr(initType), True)
            If (restaurant.vUseNoTaxPayByCash) Then
                initOrder.vIsNoTax = False
                initOrder.vTaxID = ""
            End If
        Else
            ' NoPaybill
            updateAndAddFieldForXml(initOrder.vXmlNote, "orderPayByCard", CStr(0), True)
            If (restaurant.vUseNoTaxPayByCash) Then
                initOrder.vIsNoTax = True
                initOrder.vTaxID = ""
            End If
        End If
        ' The prepaid payment name and ID are set only when the caller passes a payment type index
        ' of 0 or more. The default of -1 skips this step.
        If initPaymentTypeIndex > -1 Then
            Try
                initOrder.setOrderPrepaidPaidByName(initPaymentTypeName)
                initOrder.setOrderPrepaidPaidByValue(initPaymentTypeID)
            Catch ex As Exception

            End Try

        End If
    End Sub
#End Region

#Region "accessory,request,cooking style"
    ''' <summary>
    ''' Returns the first accessory whose vItemID matches. When none matches, it returns a new empty
    ''' menuSubDish, never Nothing, so callers get an object either way.
    ''' </summary>
    Public Shared Function getAccessoryByID(ByVal initID As String) As menuSubDish
        For i As Integer = 0 To menuAccessory.Count - 1
            If (menuAccessory.Item(i).vItemID = initID) Then
                Return menuAccessory.Item(i)
            End If
        Next
        Return New menuSubDish
    End Function
    ''' <summary>
    ''' Same lookup as getAccessoryByID, run over menuCookingStyle, with an empty menuSubDish when
    ''' there is no match.
    ''' </summary>
    Public Shared Function getCookingStyleByID(ByVal initID As String) As menuSubDish
        For i As Integer = 0 To menuCookingStyle.Count - 1
            If (menuCookingStyle.Item(i).vItemID = initID) Then
                Return menuCookingStyle.Item(i)
            End If
        Next
        Return New menuSubDish
    End Function
    ''' <summary>
    ''' Same lookup as getAccessoryByID, run over menuRequest, with an empty menuSubDish when there
    ''' is no match.
    ''' </summary>
    Public Shared Function getRequestByID(ByVal initID As String) As menuSubDish
        For i As Integer = 0 To menuRequest.Count - 1
            If (menuRequest.Item(i).vItemID = initID) Then
                Return menuRequest.Item(i)
            End If
        Next
        Return New menuSubDish
    End Function
#End Region

End Class

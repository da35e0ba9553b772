' Builds the printable text and prices used around restaurant orders. This covers merged sub-dish
' labels for receipts, price tiers chosen by order type and time of day, payment-type display
' names, kitchen-print lines, discount and tax captions, and tax-included amounts. Most methods
' read tagged strings through getSingleTagXml and convert the values with Val, so a missing tag
' usually becomes zero or empty text. Sub-item pricing flows from getMenuSubItemPrice into
' getAdvancePrice, which hands off to getAdvancePrice2 when the price string selects method 2.
' Many methods read shared settings on defineVariable, and
' setEnableAutoSettingForExPrinterAndDisplay writes three of those shared flags from the current
' day's schedule.
Imports Newtonsoft.Json

Partial Public Class takeOrderFunction
    ''' <summary>
    ''' getMergeSubDishNameForReceiptPrint
    ''' If in Brief Receipt - only print the item with no price.
    ''' </summary>
    Public Overloads Shared Function getMergeSubDishNameForReceiptPrint(initOrderDish As orderDish,
                                                        ByVal isPrintPrice As Boolean,
                                                        ByVal initLang As Integer, ByVal initIsBriefReceipt As Boolean,
                                                        initDoNotPrintSplitInfoForSubDish As Boolean,
                                                        Optional ByVal donotShowOnlyOneQt As Boolean = True) As String
        ' result collects one " [...]" segment per kept sub dish, in list order. It stays an empty
        ' string when vSubDish is empty or every sub dish is filtered out.
        Dim result As String = ""
        Dim doNotPrintSplitInfoForSubDish As Boolean = initDoNotPrintSplitInfoForSubDish
        Dim quantity As String = ""

        ' The restaurant-wide setting overrides the caller's flag, so a single quantity is printed
        ' too: "1xOnion" instead of "Onion".
        If defineVariable.restaurant.vAlwayShowQtForSubDish = True Then
            donotShowOnlyOneQt = False
        End If

        For Each eachSubDish As orderSubDish In initOrderDish.vSubDish
            ' In the brief path a sub dish is kept only when its price is zero, its ID does not
            ' start with "S-", it has no discount tag, and doNotPrintSplitInfoForSubDish is False.
            ' When that flag is True, every sub dish is skipped and the result is empty.
            If initIsBriefReceipt Then
                'Brief receipt, don't show sub dish part
                If (eachSubDish.vPrice = 0 And InStr(eachSubDish.vOrderSubDishID, "S-") = 1) OrElse
                        (eachSubDish.vPrice = 0 And doNotPrintSplitInfoForSubDish = True) OrElse
                            eachSubDish.vPrice <> 0 OrElse
                                eachSubDish.vItemID.Contains("<Disc>Disc</Disc>") = True Then
                Else
                    '2016-09-04,Brief, Only include those not upcharge item in merge subDishName
                    '2013-07-22, If subDish is open item, we should not print it in HH receipt.
                    result = result & " ["
                    ' quantity is reassigned for every kept sub dish, so no value carries over
                    ' from the previous one. Quantity 2 gives "2x", and -3 gives "-3x". Quantity 1
                    ' or -1 gives no prefix while donotShowOnlyOneQt is True, because Math.Abs is
                    ' compared with 1.
                    If donotShowOnlyOneQt = False Or Math.Abs(eachSubDish.vQuantity) > 1 Then
                        quantity = eachSubDish.vQuantity & "x"
                    ElseIf donotShowOnlyOneQt = True Then
                        quantity = ""
                    End If
                    If quantity <> "" Then result = result & quantity
                    ' For cooking-style sub dishes the trimmed action name goes between the
                    ' quantity and the sub-dish name, with no separating space.
                    If eachSubDish.vType = defineVariable.subDishType.cookingStyle Then result = result & getCookingStyleActionName(eachSubDish.vCookingStyleAction, initLang).Trim
                    result = result & getSubDishName(eachSubDish, initLang)

                    'Upcharge item
                    If eachSubDish.vPrice = 0 Then
                    ElseIf eachSubDish.vCookingStyleAction = 4 Then
                        result = result & " " & FormatCurrency(eachSubDish.vPrice)
                    End If
                    result = result & "]"
                End If
            Else
                ' The full path keeps zero-price sub dishes whose ID does not start with "S-" and
                ' that carry no discount tag. doNotPrintSplitInfoForSubDish has no effect here.
                ' For example, Onion with quantity 2 and Garlic with quantity 1 give " [2xOnion]
                ' [Garlic]".
                If InStr(eachSubDish.vOrderSubDishID, "S-") = 1 OrElse eachSubDish.vPrice <> 0 OrElse eachSubDish.vItemID.Contains("<Disc>Disc</Disc>") = True Then
                    'Do nothing for Free subDish or upcharge sub dish
                Else
                    '2013-07-22, If subDish is open item, we should not print it in HH receipt.
                    result = result & " ["
                    If donotShowOnlyOneQt = False Or Math.Abs(eachSubDish.vQuantity) > 1 Then
                        quantity = eachSubDish.vQuantity & "x"
                    ElseIf donotShowOnlyOneQt = True Then
                        quantity = ""
                    End If
                    If quantity <> "" Then result = result & quantity

                    If eachSubDish.vType = defineVariable.subDishType.cookingStyle Then result = result & getCookingStyleActionName(eachSubDish.vCookingStyleAction, initLang).Trim
                    result = result & getSubDishName(eachSubDish, initLang)
                    'Upcharge item
                    If eachSubDish.vPrice = 0 Then
                    ElseIf eachSubDish.vCookingStyleAction = 4 Then
                        result = result & " " & FormatCurrency(eachSubDish.vPrice)
                    End If
                    result = result & "]"
                End If
            End If
        Next
        Return result
    End Function

    ''' <summary>
    ''' getAdvancePrice
    ''' </summary>
    Public Shared Function getAdvancePrice(ByVal initOrderType As String, ByVal initStrAdvancePrice As String, ByVal initItemPrice As Integer) As Double
        Dim xmlOrderTypePrice As String = ""
        ' The eleven tier slots start at 0, so any tier missing from the price string prices as 0.
        Dim altPrice(0 To 10) As Double

        'PriceIndex must be 0-10. PriceIndex = 0, PizzaPrice(0)=PizzaPriceSmall

        If CInt(Val(getSingleTagXml(initStrAdvancePrice, "typeAdvancePriceMethod"))) = 2 Then
            ' When the typeAdvancePriceMethod tag reads 2, the per-order-type layout of
            ' getAdvancePrice2 is used and its value is returned unchanged.
            getAdvancePrice = getAdvancePrice2(initOrderType, initStrAdvancePrice, initItemPrice)
            Exit Function
        End If

        ' Bar, DineIn and Stay share the dineIn sections, and PickUp, ToGo and Delivery share the
        ' dineOut sections. isLunchTime picks the Lunch or Diner section at call time. These tag
        ' names start in lower case, unlike those read by getAdvancePrice2.
        If initOrderType = "Bar" Or initOrderType = "DineIn" Or initOrderType = "Stay" Then
            If isLunchTime() Then
                xmlOrderTypePrice = getSingleTagXml(initStrAdvancePrice, "dineInLunch")

                ' Each tier index 0 to 10 is looked up in the chosen section. Val turns empty or
                ' non-numeric text into 0.
                For itemPrice As Integer = 0 To 10
                    altPrice(itemPrice) = Val(getSingleTagXml(xmlOrderTypePrice, itemPrice))
                Next
            Else
                xmlOrderTypePrice = getSingleTagXml(initStrAdvancePrice, "dineInDiner")

                For itemPrice As Integer = 0 To 10
                    altPrice(itemPrice) = Val(getSingleTagXml(xmlOrderTypePrice, itemPrice))
                Next
            End If

        ElseIf initOrderType = "PickUp" Or initOrderType = "ToGo" Or initOrderType = "Delivery" Then
            If isLunchTime() Then
                xmlOrderTypePrice = getSingleTagXml(initStrAdvancePrice, "dineOutLunch")

                For itemPrice As Integer = 0 To 10
                    altPrice(itemPrice) = Val(getSingleTagXml(xmlOrderTypePrice, itemPrice))
                Next
            Else
                xmlOrderTypePrice = getSingleTagXml(initStrAdvancePrice, "dineOutDiner")

                For itemPrice As Integer = 0 To 10
                    altPrice(itemPrice) = Val(getSingleTagXml(xmlOrderTypePrice, itemPrice))
                Next
            End If

        End If
        ' Any other order type leaves every slot at 0, so the result is 0. An initItemPrice
        ' outside 0 to 10 raises IndexOutOfRangeException.
        getAdvancePrice = altPrice(initItemPrice)

    End Function

    ''' <summary>
    ''' getAdvancePrice2
    ''' </summary>
    Public Shared Function getAdvancePrice2(ByVal initOrderType As String, ByVal initStrAdvancePrice As String, ByVal initItemPrice As Integer) As Double
        Dim xmlOrderTypePrice As String = ""
        Dim altPrice(0 To 10) As Double

        'PriceIndex must be 0-10. PriceIndex = 0, PizzaPrice(0)=PizzaPriceSmall

        Select Case initOrderType
            ' Each of the six order types has its own Lunch and Diner sections. For example, "Bar"
            ' outside lunch time reads "BarDiner". An unmatched order type leaves all tiers at 0.
            Case "DineIn"
                If isLunchTime() Then
                    xmlOrderTypePrice = getSingleTagXml(initStrAdvancePrice, "DineInLunch")

                    For itemPrice As Integer = 0 To 10
                        altPrice(itemPrice) = Val(getSingleTagXml(xmlOrderTypePrice, itemPrice))
                    Next
                Else
                    'DineIn Supper
                    xmlOrderTypePrice = getSingleTagXml(initStrAdvancePrice, "DineInDiner")

                    For itemPrice As Integer = 0 To 10
                        altPrice(itemPrice) = Val(getSingleTagXml(xmlOrderTypePrice, itemPrice))
                    Next
                End If

            Case "Bar"
                If isLunchTime() Then
                    xmlOrderTypePrice = getSingleTagXml(initStrAdvancePrice, "BarLunch")

                    For itemPrice As Integer = 0 To 10
                        altPrice(itemPrice) = Val(getSingleTagXml(xmlOrderTypePrice, itemPrice))
                    Next
                Else
                    xmlOrderTypePrice = getSingleTagXml(initStrAdvancePrice, "BarDiner")

                    For itemPrice As Integer = 0 To 10
                        altPrice(itemPrice) = Val(getSingleTagXml(xmlOrderTypePrice, itemPrice))
                    Next
                End If

            Case "Stay"
                If isLunchTime() Then
                    xmlOrderTypePrice = getSingleTagXml(initStrAdvancePrice, "StayLunch")

                    For itemPrice As Integer = 0 To 10
                        altPrice(itemPrice) = Val(getSingleTagXml(xmlOrderTypePrice, itemPrice))
                    Next
                Else
                    xmlOrderTypePrice = getSingleTagXml(initStrAdvancePrice, "StayDiner")

                    For itemPrice As Integer = 0 To 10
                        altPrice(itemPrice) = Val(getSingleTagXml(xmlOrderTypePrice, itemPrice))
                    Next
                End If

            Case "ToGo"
                If isLunchTime() Then
                    xmlOrderTypePrice = getSingleTagXml(initStrAdvancePrice, "ToGoLunch")

                    For itemPrice As Integer = 0 To 10
                        altPrice(itemPrice) = Val(getSingleTagXml(xmlOrderTypePrice, itemPrice))
                    Next
                Else
                    xmlOrderTypePrice = getSingleTagXml(initStrAdvancePrice, "ToGoDiner")

                    For itemPrice As Integer = 0 To 10
                        altPrice(itemPrice) = Val(getSingleTagXml(xmlOrderTypePrice, itemPrice))
                    Next
                End If

            Case "PickUp"
                If isLunchTime() Then
                    xmlOrderTypePrice = getSingleTagXml(initStrAdvancePrice, "PickUpLunch")

                    For itemPrice As Integer = 0 To 10
                        altPrice(itemPrice) = Val(getSingleTagXml(xmlOrderTypePrice, itemPrice))
                    Next
                Else
                    xmlOrderTypePrice = getSingleTagXml(initStrAdvancePrice, "PickUpDiner")

                    For itemPrice As Integer = 0 To 10
                        altPrice(itemPrice) = Val(getSingleTagXml(xmlOrderTypePrice, itemPrice))
                    Next
                End If

            Case "Delivery"
                If isLunchTime() Then
                    xmlOrderTypePrice = getSingleTagXml(initStrAdvancePrice, "DeliveryLunch")

                    For itemPrice As Integer = 0 To 10
                        altPrice(itemPrice) = Val(getSingleTagXml(xmlOrderTypePrice, itemPrice))
                    Next
                Else
                    xmlOrderTypePrice = getSingleTagXml(initStrAdvancePrice, "DeliveryDiner")

                    For itemPrice As Integer = 0 To 10
                        altPrice(itemPrice) = Val(getSingleTagXml(xmlOrderTypePrice, itemPrice))
                    Next
                End If


        End Select
        ' The same index rule applies as in getAdvancePrice: initItemPrice must be 0 to 10.
        Return altPrice(initItemPrice)

    End Function

    ''' <summary>
    ''' getMenuSubItemPrice
    ''' Note: Before get the price of submenu item, we should calandate the meunItem price first.
    ''' </summary>
    Public Overloads Shared Function getMenuSubItemPrice(ByVal initMenuSubDish As menuSubDish, ByVal initDishSize As defineVariable.ItemPrice, ByVal initOrderType As String, Optional ByVal initCookingStyleAction As Integer = -1) As Double
        Dim result As Double = 0

        ' The base price is either the fixed per-size vDishPrice entry or a tier from the advance
        ' price string. initDishSize is passed on as the tier index, so its numeric value must
        ' fall within 0 to 10 on the advance path.
        If initMenuSubDish.vIsUseAdvancePrice = False Then
            result = initMenuSubDish.vDishPrice(initDishSize)
        Else
            result = getAdvancePrice(initOrderType, initMenuSubDish.vStrAdvancePrice, initDishSize)
        End If

        'IsUseCookingStylePrice
        If (defineVariable.restaurant.vIsUseCookingStylePrice And initMenuSubDish.vType = defineVariable.subDishType.cookingStyle) Then
            ' With cooking-style pricing on, a cooking-style sub dish discards the base price and
            ' takes the vDishPrice slot matched to its action, whatever the size or order type.
            ' For example, action 6 reads the DoublePortion slot. The default -1, or any unlisted
            ' action, gives 0.
            Select Case initCookingStyleAction
                Case 4  'Missed upcharge: Need show cooking style price
                    result = initMenuSubDish.vDishPrice(defineVariable.ItemPrice.MisCharge)
                Case 6
                    result = initMenuSubDish.vDishPrice(defineVariable.ItemPrice.DoublePortion)
                Case 8
                    result = initMenuSubDish.vDishPrice(defineVariable.ItemPrice.Garnish)
                Case 1
                    result = initMenuSubDish.vDishPrice(defineVariable.ItemPrice.Regular)
                Case 10
                    result = initMenuSubDish.vDishPrice(defineVariable.ItemPrice.Preset)
                Case 5
                    result = initMenuSubDish.vDishPrice(defineVariable.ItemPrice.AlterNatively)
                Case 7
                    result = initMenuSubDish.vDishPrice(defineVariable.ItemPrice.No)
                Case Else
                    result = 0
            End Select
        End If

        Return result
    End Function


    ''' <summary>
    ''' getPaymentStatus
    ''' </summary>
    Public Overloads Shared Function getPaymentStatus(ByVal initPaymentType As String,
                                             ByVal initOrderStatus As String, Optional ByVal initLang As Integer = 0) As String
        ' The display name is resolved first, and a voided order then replaces it with "None"
        ' whatever the payment type was.
        getPaymentStatus = getPaymentTypeName(initPaymentType, initLang)
        If initOrderStatus = "Void" Then
            getPaymentStatus = "None"
        End If
    End Function

    ''' <summary>
    ''' getPaymentTypeName
    ''' </summary>
    Public Shared Function getPaymentTypeName(ByVal initPaymentType As String, ByVal initLanguage As Integer) As String
        ' Starting from the raw type string means an unknown payment type is returned as given.
        ' For Cash and GiftCard, a language other than 0 or 1 also keeps the raw string. Card
        ' brands use fixed text, and the remaining types read configured names by language index.
        getPaymentTypeName = initPaymentType
        Select Case initPaymentType
            Case "Amex"
                getPaymentTypeName = "Amex"

            Case "Cash"
                If initLanguage = 0 Then
                    getPaymentTypeName = "Cash"
                ElseIf initLanguage = 1 Then
                    getPaymentTypeName = "现金"
                End If
            Case "Discover"
                getPaymentTypeName = "Discover"

            Case "GiftCard"
                If initLanguage = 0 Then
                    getPaymentTypeName = "GiftCard"
                ElseIf initLanguage = 1 Then
                    getPaymentTypeName = "礼券卡"
                End If
            Case "MasterCard"
                getPaymentTypeName = "MasterCard"

            Case "OtherCreditCard"
                ' The configured names are indexed directly by the language number.
                getPaymentTypeName = defineVariable.otherCreditCardPaymentName.vName(initLanguage)

            Case "Visa"
                getPaymentTypeName = "Visa"

            Case "Misc"
                getPaymentTypeName = defineVariable.miscNamePayment.vName(initLanguage)
            Case "Misc2"
                getPaymentTypeName = defineVariable.misc2NamePayment.vName(initLanguage)
            Case "Misc3"
                getPaymentTypeName = defineVariable.misc3NamePayment.vName(initLanguage)
            Case "Check"
                getPaymentTypeName = defineVariable.checkNamePayment.vName(initLanguage)
            Case "Debit"
                getPaymentTypeName = defineVariable.debitNamePayment.vName(initLanguage)
            Case "Misc4"
                getPaymentTypeName = defineVariable.misc4NamePayment.vName(initLanguage)
            Case "Misc5"
                getPaymentTypeName = defineVariable.misc5NamePayment.vName(initLanguage)
            Case "Misc6"
                getPaymentTypeName = defineVariable.misc6NamePayment.vName(initLanguage)
            Case "Misc7"
                getPaymentTypeName = defineVariable.misc7NamePayment.vName(initLanguage)
            Case "Misc8"
                getPaymentTypeName = defineVariable.misc8NamePayment.vName(initLanguage)
            Case "Misc9"
                getPaymentTypeName = defineVariable.misc9NamePayment.vName(initLanguage)
            Case "WeChatPay"
                getPaymentTypeName = defineVariable.weChatPayNamePayment.vName(initLanguage)
            Case "AliPay"
                getPaymentTypeName = defineVariable.aliPayNamePayment.vName(initLanguage)
        End Select

    End Function

    ''' <summary>
    ''' setEnableAutoSettingForExPrinterAndDisplay
    ''' </summary>
    Public Shared Sub setEnableAutoSettingForExPrinterAndDisplay()
        ' Any exception is caught and ignored. If it comes from the schedule check, all three
        ' flags keep their previous values.
        Try
            ' One schedule result drives all three shared flags together, so the packing printer
            ' name, kitchen printer name and order-type display switch on or off as a group.
            If isEnableAutoSettingForKitchenPrinterAndDisplay(defineVariable.restaurant.vSettingForKitchenPrinterAndDisplayXml) = True Then
                'Enable auto setting part
                defineVariable.restaurant.vEnablePackingPrinterExName = True
                defineVariable.restaurant.vEnableKitchenPrinterExName = True
                defineVariable.rstTerminalInfo.vEnableShowOrderTypeForPackingKitchenDisplay = True
            Else
                'Disable auto setting part
                defineVariable.restaurant.vEnablePackingPrinterExName = False
                defineVariable.restaurant.vEnableKitchenPrinterExName = False
                defineVariable.rstTerminalInfo.vEnableShowOrderTypeForPackingKitchenDisplay = False
            End If


        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' isEnableAutoSettingForKitchenPrinterAndDisplay
    ''' </summary>
    Public Overloads Shared Function isEnableAutoSettingForKitchenPrinterAndDisplay(ByVal initSettingXml As String) As Boolean
        ' False is the default until a matching day entry proves the time window.
        isEnableAutoSettingForKitchenPrinterAndDisplay = False

        Dim dayOfWeekName As String = ""
        Dim startDateTime As Date = Nothing
        Dim stopDateTime As Date = Nothing

        Dim isDisable As Boolean = False

        Dim currentTime As DateTime = Nothing

        Dim strStartTime As String = ""
        Dim strStopTime As String = ""

        Dim settingXml As String = ""
        '<SettingForKitchenPrinterAndDisplay>
        '<Monday>
        '<Disable>0</Disable>
        '<StartTime></StartTime>
        '<StopTime></StopTime>
        '</Monday>
        '<Tuesday>
        '<Disable></Disable>
        '<StartTime></StartTime>
        '<StopTime></StopTime>
        '</Tuesday>
        '<Wednesday>
        '<Disable></Disable>
        '<StartTime></StartTime>
        '<StopTime></StopTime>
        '</Wednesday>
        '<Thursday>
        '<Disable></Disable>
        '<StartTime></StartTime>
        '<StopTime></StopTime>
        '</Thursday>
        '<Friday>
        '<Disable></Disable>
        '<StartTime></StartTime>
        '<StopTime></StopTime>
        '</Friday>
        '<Saturday>
        '<Disable></Disable>
        '<StartTime></StartTime>
        '<StopTime></StopTime>
        '</Saturday>
        '<Sunday>
        '<Disable></Disable>
        '<StartTime></StartTime>
        '<StopTime></StopTime>
        '</Sunday>
        '</SettingForKitchenPrinterAndDisplay>
        Dim isEnableAutoSetting = False
        currentTime = Date.Now
        settingXml = initSettingXml
        ' An empty setting string returns False without reading any day entry.
        If settingXml = "" Then
            Return False
        End If

        ' The English day name chosen here must match the day tag names in the setting XML. All
        ' seven days are covered, so the empty Case Else never assigns.
        Select Case Date.Now.DayOfWeek
            Case DayOfWeek.Monday
                dayOfWeekName = "Monday"
            Case DayOfWeek.Tuesday
                dayOfWeekName = "Tuesday"
            Case DayOfWeek.Wednesday
                dayOfWeekName = "Wednesday"
            Case DayOfWeek.Thursday
                dayOfWeekName = "Thursday"
            Case DayOfWeek.Friday
                dayOfWeekName = "Friday"
            Case DayOfWeek.Saturday
                dayOfWeekName = "Saturday"
            Case DayOfWeek.Sunday
                dayOfWeekName = "Sunday"
            Case Else

        End Select

        Dim settingXmlForEachDay As String

        settingXmlForEachDay = getSingleTagXml(settingXml, dayOfWeekName)
        ' Val of the Disable tag converts to Boolean, so any nonzero value is True. A zero or
        ' missing value skips the time check, and the method returns False.
        isDisable = Val(getSingleTagXml(settingXmlForEachDay, "Disable"))
        strStartTime = getSingleTagXml(settingXmlForEachDay, "StartTime")
        strStopTime = getSingleTagXml(settingXmlForEachDay, "StopTime")

        If isDisable Then
            ' Both StartTime and StopTime must parse with IsDate. If either does not, the result
            ' is False.
            If isDate(strStartTime) = False Or isDate(strStopTime) = False Then
                isEnableAutoSetting = False
            Else
                startDateTime = CDate(strStartTime)
                stopDateTime = CDate(strStopTime)
                ' The current time, start and stop are compared as short-time formatted strings.
                ' Both bounds are exclusive, so a time equal to start or stop gives False.
                If FormatDateTime(currentTime, DateFormat.ShortTime) > FormatDateTime(startDateTime, DateFormat.ShortTime) And FormatDateTime(currentTime, DateFormat.ShortTime) < FormatDateTime(stopDateTime, DateFormat.ShortTime) Then
                    isEnableAutoSetting = True
                Else
                    isEnableAutoSetting = False
                End If
            End If
        End If

        Return isEnableAutoSetting
    End Function

    ''' <summary>
    ''' getQtyAndDishNameForKitchenPrint
    ''' If initdonotprintqty = false, return qty1 then dishname else return dishname;
    ''' </summary>
    Public Overloads Shared Function getQtyAndDishNameForKitchenPrint(ByVal initQuantity As Double, ByVal initOrderDish As orderDish, ByVal initLang As Integer, Optional ByRef initDishSepLine As Boolean = False, Optional ByVal initDoNotPrintQty As Boolean = False) As String
        Dim result, tmpStr1, tmpStr2 As String
        tmpStr1 = ""
        tmpStr2 = ""
        result = ""

        ' For a sub dish the quantity is handled inside getOrderDishNameForPrint through the flag
        ' pair (True, False) or (False, True), and its text is returned as is. initDishSepLine is
        ' passed along by reference.
        If initOrderDish.isSubDish Then
            If initDoNotPrintQty Then
                tmpStr1 = getOrderDishNameForPrint(initOrderDish, initLang, initDishSepLine, initQuantity, True, False, False, False)
            Else
                tmpStr1 = getOrderDishNameForPrint(initOrderDish, initLang, initDishSepLine, initQuantity, False, True, False, False)
            End If

            tmpStr2 = tmpStr1
        Else
            ' For a main dish the quantity text and the dish name are fetched separately. Unless
            ' initDoNotPrintQty is set, they are joined here as "<quantity> <name>" with one
            ' space.
            tmpStr1 = getQuantityForDishPrint(initQuantity, initOrderDish, initLang, False)
            tmpStr2 = getOrderDishNameForPrint(initOrderDish, initLang, initDishSepLine, 0, False, False, False, False)

            If initDoNotPrintQty Then

                tmpStr2 = tmpStr2
            Else
                tmpStr2 = tmpStr1 & " " & tmpStr2
            End If

        End If

        Return tmpStr2

    End Function

    ''' <summary>
    ''' getPayByTypeNameFromOrderXmlNote
    ''' </summary>
    Public Shared Function getPayByTypeNameFromOrderXmlNote(ByVal initOrderXml As String) As String
        Dim xmlNodeOrderPayByCard As String = getSingleTagXml(initOrderXml, "orderPayByCard")

        ' The orderPayByCard code selects the banner: 1 for card, 2 for gift card, 7 for Check, 6
        ' for Debit, and 3, 4 and 5 for Misc, Misc2 and Misc3. Configured names are always read in
        ' language 0.
        If Val(xmlNodeOrderPayByCard) = 1 Then
            getPayByTypeNameFromOrderXmlNote = "****Pay By Card****"
        ElseIf Val(xmlNodeOrderPayByCard) = 2 Then
            getPayByTypeNameFromOrderXmlNote = "****Pay By Gift Card****"
        ElseIf Val(xmlNodeOrderPayByCard) = 7 Then
            getPayByTypeNameFromOrderXmlNote = "****" & getPaymentTypeName("Check", 0) & "****"
        ElseIf Val(xmlNodeOrderPayByCard) = 6 Then
            getPayByTypeNameFromOrderXmlNote = "****" & getPaymentTypeName("Debit", 0) & "****"
        ElseIf Val(xmlNodeOrderPayByCard) = 3 Then
            getPayByTypeNameFromOrderXmlNote = "****" & getPaymentTypeName("Misc", 0) & "****"
        ElseIf Val(xmlNodeOrderPayByCard) = 4 Then
            getPayByTypeNameFromOrderXmlNote = "****" & getPaymentTypeName("Misc2", 0) & "****"
        ElseIf Val(xmlNodeOrderPayByCard) = 5 Then
            getPayByTypeNameFromOrderXmlNote = "****" & getPaymentTypeName("Misc3", 0) & "****"
        Else
            ' Codes outside this mapping, including a missing tag read as 0, give an empty string.
            getPayByTypeNameFromOrderXmlNote = ""
        End If
    End Function

    ''' <summary>
    ''' is not support for pay by gift yet.
    ''' 
    ''' </summary>
    Public Shared Function isPayByCard(ByVal initOrderXml As String) As Boolean
        isPayByCard = False
        ' The tag text is compared exactly with "1" rather than through Val, so text such as "01"
        ' is not matched.
        If getSingleTagXml(initOrderXml, "orderPayByCard") = "1" Then isPayByCard = True
        Return isPayByCard
    End Function

    ''' <summary>
    ''' is not support for pay by card yet.
    ''' 
    ''' </summary>
    Public Shared Function isPayByGiftCard(ByVal initOrderXml As String) As Boolean
        isPayByGiftCard = False
        If getSingleTagXml(initOrderXml, "orderPayByCard") = "2" Then isPayByGiftCard = True
        Return isPayByGiftCard
    End Function

    ''' <summary>
    ''' getOrderPrepaidPaidBy
    ''' </summary>
    Public Shared Function getOrderPrepaidPaidBy(ByVal initOrderXml As String) As Integer
        ' The tag value passes through Val, is rounded to two places, and is converted with CInt.
        ' A missing tag gives 0, and "6" gives 6.
        Return CInt(myMathRound(Val(getSingleTagXml(initOrderXml, "orderPayByCard")), 2))
    End Function

    ''' <summary>
    ''' getMiscChargeName
    ''' </summary>
    Public Shared Function getMiscChargeName(ByVal initLang As Integer) As String
        ' Any language other than 1 falls back to the name at index 0.
        getMiscChargeName = defineVariable.miscChargeNameP.vName(0)
        If initLang = 0 Then
            getMiscChargeName = defineVariable.miscChargeNameP.vName(0)
        ElseIf initLang = 1 Then
            getMiscChargeName = defineVariable.miscChargeNameP.vName(1)
        End If
        Return getMiscChargeName
    End Function

    ''' <summary>
    ''' getTipName
    ''' </summary>
    Public Shared Function getTipName(ByVal initLang As Integer) As String
        ' As in getMiscChargeName, only language 1 reads index 1, and every other value uses index
        ' 0.
        getTipName = defineVariable.tipNameP.vName(0)
        If initLang = 0 Then
            getTipName = defineVariable.tipNameP.vName(0)
        ElseIf initLang = 1 Then
            getTipName = defineVariable.tipNameP.vName(1)
        End If
        Return getTipName
    End Function

    ''' <summary>
    ''' getOrderDisountName
    ''' </summary>
    Public Shared Function getOrderDisountName(ByVal initXmlNote As String) As String

        Dim tmpDiscountName As String = "DISCOUNT"
        Dim tmpDiscountTypeName As String

        'Set discount type
        If defineVariable.restaurant.vIsPopUpSelectDiscountType = True Then
            ' When discount-type selection is enabled and getTypeDiscountName returns a non-empty
            ' name X, the caption becomes "DISCOUNT [X]". Otherwise it stays "DISCOUNT".
            tmpDiscountTypeName = getTypeDiscountName(initXmlNote, -1)
            If tmpDiscountTypeName <> "" Then
                tmpDiscountName = tmpDiscountName & " [" & tmpDiscountTypeName & "]"
            End If
        End If
        Return tmpDiscountName
    End Function

    ''' <summary>
    ''' getTaxIncludeText
    ''' </summary>
    Public Shared Function getTaxIncludeText(ByVal initOrder As order) As String

        Dim tmpTaxIncludeText As String = "Tax Included"
        If Not defineVariable.restaurant.vIsShowTaxIncludeAmount Then

            Return tmpTaxIncludeText
        Else
            ' When the amount is shown, the result is the formatted amount in brackets, a tab,
            ' then the caption.
            Return "[" & FormatCurrency(getTaxIncludeAmount(initOrder)) & "]" & vbTab & tmpTaxIncludeText
        End If


    End Function

    ''' <summary>
    ''' getTaxIncludeAmount
    ''' </summary>
    Public Shared Function getTaxIncludeAmount(ByVal initOrder As order) As Double

        ' The configured rate is applied to the adjusted total at the end of this method.
        Dim tmpTaxIncludeAmountRate As Double = defineVariable.restaurant.vTaxIncludeAmountRate
        'Tax include will exclude coupon,discount,vip
        getTaxIncludeAmount = initOrder.vSubTotal
        ' When all discounts apply after tax, the total item discount is added back onto the
        ' subtotal. Otherwise the order discount and VIP discount are subtracted, and the coupon
        ' is subtracted too unless it is flagged as after-tax.
        If initOrder.vIsAllDiscountAfterTax Then
            getTaxIncludeAmount = getTaxIncludeAmount + initOrder.vTotalItemDiscount
        Else
            getTaxIncludeAmount = getTaxIncludeAmount - initOrder.vDiscount
            getTaxIncludeAmount = getTaxIncludeAmount - initOrder.vVipDiscount
            If initOrder.vIsAfterTaxCouponDisc = False Then
                getTaxIncludeAmount = getTaxIncludeAmount - initOrder.vCoupon
            End If
        End If

        ' The misc charge and delivery fee each join the taxable base unless the order excludes
        ' them.
        If initOrder.vDoNotIncludeTaxforMisCharge = False Then getTaxIncludeAmount = getTaxIncludeAmount + initOrder.vMiscCharge

        'include or not for delivery fee
        If initOrder.vDoNotIncludedTaxForDeliveryFee = False Then
            getTaxIncludeAmount = getTaxIncludeAmount + initOrder.vDeliveryFee
        End If

        ' Worked example: subtotal 100, discount 10, VIP 0, a before-tax coupon of 5, misc charge
        ' 2, delivery fee 3 and rate 0.08 give 90 × 0.08 = 7.2 after rounding to two places.
        getTaxIncludeAmount = myMathRound(getTaxIncludeAmount * tmpTaxIncludeAmountRate, 2)

    End Function


End Class

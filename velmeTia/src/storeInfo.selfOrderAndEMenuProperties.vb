' Holds store-level settings as read/write properties of storeInfo. They cover label, receipt and
' kitchen printing, surcharges, self-order and e-menu screens, tips and tip pools, SMS, app
' auto-update, reservations, report options and mobile colours. Each property is a plain accessor:
' the getter returns the field with the same name minus the leading v, and the setter stores the
' incoming value unchanged. No validation, conversion, event or saving happens in any of them. A
' read therefore returns exactly the last value written through the property or to the field. Any
' default, range or cross-check between settings must come from whatever fills or reads these
' fields. No call order is required among the properties, and each getter/setter pair is
' independent of every other.
Partial Public Class storeInfo
#Region "Property for storeInfo"
    ''' <summary>
    ''' Boolean pass-through. A flag that was never loaded and one explicitly set to False read back
    ''' identically, so the getter cannot show whether the setting was ever assigned.
    ''' </summary>
    Public Property vDoNotPrintOrderInfoForLabel As Boolean
        Get
            Return doNotPrintOrderInfoForLabel
        End Get
        Set(value As Boolean)
            doNotPrintOrderInfoForLabel = value
        End Set
    End Property
    ''' <summary>
    ''' This flag and the surcharge flag below are separate fields. Setting one never changes the
    ''' other, and any mix of True and False is accepted.
    ''' </summary>
    Public Property vDoNotPrintSurchargeOnReceipt As Boolean
        Get
            Return doNotPrintSurchargeOnReceipt
        End Get
        Set(value As Boolean)
            doNotPrintSurchargeOnReceipt = value
        End Set
    End Property
    ''' <summary>
    ''' Only records the choice. No surcharge amount is computed in this accessor, so code that
    ''' calculates a surcharge must read this flag itself each time it needs it.
    ''' </summary>
    Public Property vIsUseTotalToCalculateForSurcharge As Boolean
        Get
            Return isUseTotalToCalculateForSurcharge
        End Get
        Set(value As Boolean)
            isUseTotalToCalculateForSurcharge = value
        End Set
    End Property

    ''' <summary>
    ''' The device name is stored verbatim, with no trimming, case folding or null check. " Kitchen"
    ''' and "Kitchen" are therefore different stored values, and Nothing reads back as Nothing.
    ''' </summary>
    Public Property vDoNotPrintDishForPrinterDeviceName As String
        Get
            Return doNotPrintDishForPrinterDeviceName
        End Get
        Set(value As String)
            doNotPrintDishForPrinterDeviceName = value
        End Set
    End Property
    ''' <summary>
    ''' Flag only, with no side effect. Changing it at run time does not by itself open or close any
    ''' printer selection.
    ''' </summary>
    Public Property vIsPopSelectPrintKitchenPrinter As Boolean
        Get
            Return isPopSelectPrintKitchenPrinter
        End Get
        Set(value As Boolean)
            isPopSelectPrintKitchenPrinter = value
        End Set
    End Property

    ''' <summary>
    ''' Stores whether a password is requested. No password is held or checked by this accessor.
    ''' </summary>
    Public Property vSelfOrderIsRequestPasswordForSendOrder As Boolean
        Get
            Return selfOrderIsRequestPasswordForSendOrder
        End Get
        Set(value As Boolean)
            selfOrderIsRequestPasswordForSendOrder = value
        End Set
    End Property

    ''' <summary>
    ''' The four properties ending in 2 form one group of connection values. Each is set on its own,
    ''' so the group can be left partly filled and nothing here detects that.
    ''' </summary>
    Public Property vHeroHostServiceStoreID2 As String
        Get
            Return heroHostServiceStoreID2
        End Get
        Set(value As String)
            heroHostServiceStoreID2 = value
        End Set
    End Property
    ''' <summary>
    ''' The URI is kept as a plain String, not parsed into a Uri. A malformed value is accepted here
    ''' and only fails where it is used.
    ''' </summary>
    Public Property vHeroHostServiceWebApiUri2 As String
        Get
            Return heroHostServiceWebApiUri2
        End Get
        Set(value As String)
            heroHostServiceWebApiUri2 = value
        End Set
    End Property
    ''' <summary>
    ''' String pass-through. Empty and Nothing are stored as given and are not normalised to one
    ''' another.
    ''' </summary>
    Public Property vHeroHostServiceClientID2 As String
        Get
            Return heroHostServiceClientID2
        End Get
        Set(value As String)
            heroHostServiceClientID2 = value
        End Set
    End Property
    ''' <summary>
    ''' Written and read independently of the store ID, URI and client ID in the same group.
    ''' </summary>
    Public Property vHeroHostserviceClientSecret2 As String
        Get
            Return heroHostserviceClientSecret2
        End Get
        Set(value As String)
            heroHostserviceClientSecret2 = value
        End Set
    End Property


    ''' <summary>
    ''' An Integer mode code with no range check. Any Integer, including negatives, is stored and
    ''' returned unchanged, so the meaning of each code is fixed by the readers.
    ''' </summary>
    Public Property vEMenuRealTimeDataMode As Integer
        Get
            Return eMenuRealTimeDataMode
        End Get
        Set(value As Integer)
            eMenuRealTimeDataMode = value
        End Set
    End Property
    ''' <summary>
    ''' The row and column counts for the payment-type layout are separate Integers. With 3 rows and
    ''' 4 columns a 12-cell grid would follow, but no product or upper bound is computed here, and 0
    ''' or negative counts are accepted.
    ''' </summary>
    Public Property vPaymentTypeLayoutRowCount As Integer
        Get
            Return paymentTypeLayoutRowCount
        End Get
        Set(value As Integer)
            paymentTypeLayoutRowCount = value
        End Set
    End Property
    ''' <summary>
    ''' Set independently of the row count above. Changing one never adjusts the other.
    ''' </summary>
    Public Property vPaymentTypeLayoutColumnCount As Integer
        Get
            Return paymentTypeLayoutColumnCount
        End Get
        Set(value As Integer)
            paymentTypeLayoutColumnCount = value
        End Set
    End Property

    ''' <summary>
    ''' Kept as plain text, with no URL parsing or format check.
    ''' </summary>
    Public Property vStoreWebsite2 As String
        Get
            Return storeWebsite2
        End Get
        Set(value As String)
            storeWebsite2 = value
        End Set
    End Property
    'lock down store order in N mins
    Public Property vLockDownOrderInNMins As Double
        Get
            ' The minute count is a Double, so a fractional value such as 1.5 is kept as given.
            ' Zero and negative values are not rejected.
            Return lockDownOrderInNMins
        End Get
        Set(value As Double)
            lockDownOrderInNMins = value
        End Set
    End Property
    ''' <summary>
    ''' Independent of the font-size adjustment below, which keeps its value whether this flag is
    ''' True or False.
    ''' </summary>
    Public Property vIsPrintOtherStationDish As Boolean
        Get
            Return isPrintOtherStationDish
        End Get
        Set(value As Boolean)
            isPrintOtherStationDish = value
        End Set
    End Property
    ''' <summary>
    ''' Despite the Int prefix the value is a Double, so an adjustment such as 2.5 keeps its
    ''' fraction. No clamp is applied, so negative values pass through.
    ''' </summary>
    Public Property vIntPlusFontSizeOtherStation As Double
        Get
            Return intPlusFontSizeOtherStation
        End Get
        Set(value As Double)
            intPlusFontSizeOtherStation = value
        End Set
    End Property
    ''' <summary>
    ''' Flag pass-through. Nothing else is produced or printed by the accessor.
    ''' </summary>
    Public Property vSelfOrderIsPrintBarcode As Boolean
        Get
            Return selfOrderIsPrintBarcode
        End Get
        Set(value As Boolean)
            selfOrderIsPrintBarcode = value
        End Set
    End Property
    ' is allow server add tip suggestion to self order webpage
    Public Property vIsAllowServerSelectPrintTipSuggestion As Boolean
        Get
            ' Stores only whether the option is allowed. The suggestion list is a separate String
            ' below and is never checked against this flag, so a list can exist while the flag is
            ' False.
            Return isAllowServerSelectPrintTipSuggestion
        End Get
        Set(value As Boolean)
            isAllowServerSelectPrintTipSuggestion = value
        End Set
    End Property
    ''' <summary>
    ''' The whole list is one String. No splitting or parsing into numbers happens here, so its
    ''' separator and number format are set only by the code that writes and reads it.
    ''' </summary>
    Public Property vSelectPrintTipSuggestionList As String
        Get
            Return selectPrintTipSuggestionList
        End Get
        Set(value As String)
            selectPrintTipSuggestionList = value
        End Set
    End Property
    ''' <summary>
    ''' The Apple Pay and Google Pay flags are separate fields. Both may be True or both False,
    ''' because nothing here makes them exclusive.
    ''' </summary>
    Public Property vIsSupportApplePayForApp As Boolean
        Get
            Return isSupportApplePayForApp
        End Get
        Set(value As Boolean)
            isSupportApplePayForApp = value
        End Set
    End Property
    Public Property vIsSupportGooglePayForApp As Boolean
        Get
            Return isSupportGooglePayForApp
        End Get
        Set(value As Boolean)
            isSupportGooglePayForApp = value
        End Set
    End Property
    ''' <summary>
    ''' Format strings are stored raw. Placeholders inside them are not validated, so a bad format
    ''' only shows up where the string is applied.
    ''' </summary>
    Public Property vDisplayTableTextFormatForDineIn As String
        Get
            Return displayTableTextFormatForDineIn
        End Get
        Set(value As String)
            displayTableTextFormatForDineIn = value
        End Set
    End Property
    ''' <summary>
    ''' Kept apart from the dine-in format above so the two can differ. Both accept Nothing or empty
    ''' text.
    ''' </summary>
    Public Property vDisplayTabletTextFormatForBar As String
        Get
            Return displayTabletTextFormatForBar
        End Get
        Set(value As String)
            displayTabletTextFormatForBar = value
        End Set
    End Property
    ''' <summary>
    ''' Flag pass-through. Whether a kitchen item exists is not evaluated here.
    ''' </summary>
    Public Property vDoNotNeedPrintPackingReceiptIfDoNotHaveKitchenItem As Boolean
        Get
            Return doNotNeedPrintPackingReceiptIfDoNotHaveKitchenItem
        End Get
        Set(value As Boolean)
            doNotNeedPrintPackingReceiptIfDoNotHaveKitchenItem = value
        End Set
    End Property
    ''' <summary>
    ''' The dine-in and bar restrictions are stored separately. Both True, both False, or one of
    ''' each are all accepted.
    ''' </summary>
    Public Property vCreditCardTipPercentageFeeChargeToServerOnlyForDineIn As Boolean
        Get
            Return creditCardTipPercentageFeeChargeToServerOnlyForDineIn
        End Get
        Set(value As Boolean)
            creditCardTipPercentageFeeChargeToServerOnlyForDineIn = value
        End Set
    End Property
    Public Property vCreditCardTipPercentageFeeChargeToServerOnlyForBar As Boolean
        Get
            Return creditCardTipPercentageFeeChargeToServerOnlyForBar
        End Get
        Set(value As Boolean)
            creditCardTipPercentageFeeChargeToServerOnlyForBar = value
        End Set
    End Property

    ''' <summary>
    ''' The tip-pool settings are four independent fields: this switch, a percentage, and the
    ''' dine-in and bar restrictions. None of them is checked against the others, so a percentage
    ''' can be stored while the switch is False.
    ''' </summary>
    Public Property vUseCreditCardTipForTipPool As Boolean
        Get
            Return useCreditCardTipForTipPool
        End Get
        Set(value As Boolean)
            useCreditCardTipForTipPool = value
        End Set
    End Property
    ''' <summary>
    ''' The percentage is stored as a Double with no bounds. Values above 100 or below 0 are kept as
    ''' given, and whether 15 means fifteen percent or a fraction is decided by the reader.
    ''' </summary>
    Public Property vCreditCardTipForTipPoolPercentage As Double
        Get
            Return creditCardTipForTipPoolPercentage
        End Get
        Set(value As Double)
            creditCardTipForTipPoolPercentage = value
        End Set
    End Property
    ''' <summary>
    ''' Same pass-through as the bar restriction below. The two restrictions can both be True at
    ''' once.
    ''' </summary>
    Public Property vCreditcardTipForTipPoolOnlyForDineIn As Boolean
        Get
            Return creditcardTipForTipPoolOnlyForDineIn
        End Get
        Set(value As Boolean)
            creditcardTipForTipPoolOnlyForDineIn = value
        End Set
    End Property
    Public Property vCreditcardTipForTipPoolOnlyForBar As Boolean
        Get
            Return creditcardTipForTipPoolOnlyForBar
        End Get
        Set(value As Boolean)
            creditcardTipForTipPoolOnlyForBar = value
        End Set
    End Property
    ''' <summary>
    ''' Turning this flag on starts nothing by itself. It only changes what later reads of the
    ''' property return.
    ''' </summary>
    Public Property vEnableAppApiAutoUpdateServices As Boolean
        Get
            Return enableAppApiAutoUpdateServices
        End Get
        Set(value As Boolean)
            enableAppApiAutoUpdateServices = value
        End Set
    End Property
    ''' <summary>
    ''' The auto-update values are separate Strings for the IDs, credentials and two addresses. Each
    ''' is set on its own with no cross-check, so any subset can be empty.
    ''' </summary>
    Public Property vAppAutoUpdateStoreID As String
        Get
            Return appAutoUpdateStoreID
        End Get
        Set(value As String)
            appAutoUpdateStoreID = value
        End Set
    End Property
    ''' <summary>
    ''' A multi-store value is kept as one String. No splitting into individual IDs happens here.
    ''' </summary>
    Public Property vAppAutoUpdateMultiStoreID As String
        Get
            Return appAutoUpdateMultiStoreID
        End Get
        Set(value As String)
            appAutoUpdateMultiStoreID = value
        End Set
    End Property
    Public Property vAppAutoUpdateUserID As String
        Get
            Return appAutoUpdateUserID
        End Get
        Set(value As String)
            appAutoUpdateUserID = value
        End Set
    End Property
    Public Property vAppAutoUpdatePassword As String
        Get
            Return appAutoUpdatePassword
        End Get
        Set(value As String)
            appAutoUpdatePassword = value
        End Set
    End Property
    ''' <summary>
    ''' The server address and the local service address are distinct fields. Neither is parsed or
    ''' tested for reachability.
    ''' </summary>
    Public Property vAppAutoUpdateServerAddress As String
        Get
            Return appAutoUpdateServerAddress
        End Get
        Set(value As String)
            appAutoUpdateServerAddress = value
        End Set
    End Property
    Public Property vAppAutoUpdateLocalServiceAddress As String
        Get
            Return appAutoUpdateLocalServiceAddress
        End Get
        Set(value As String)
            appAutoUpdateLocalServiceAddress = value
        End Set
    End Property

    ''' <summary>
    ''' The whole SMS setting is a single String. Any structure inside it is opaque to this
    ''' accessor.
    ''' </summary>
    Public Property vSmsMessageSetting As String
        Get
            Return smsMessageSetting
        End Get
        Set(value As String)
            smsMessageSetting = value
        End Set
    End Property
    ''' <summary>
    ''' Flag pass-through. Customer details themselves are not stored by this property.
    ''' </summary>
    Public Property vAskCustomerInfoForStay As Boolean
        Get
            Return askCustomerInfoForStay
        End Get
        Set(value As Boolean)
            askCustomerInfoForStay = value
        End Set
    End Property
    ''' <summary>
    ''' There are three per-order-type flags, for delivery, pickup and stay. Each stands alone, so
    ''' any combination of them can be on.
    ''' </summary>
    Public Property vIsShowSelectPaymentNoteForOrderDelivery As Boolean
        Get
            Return isShowSelectPaymentNoteForOrderDelivery
        End Get
        Set(value As Boolean)
            isShowSelectPaymentNoteForOrderDelivery = value
        End Set
    End Property
    Public Property vIsShowSelectPaymentNoteForOrderPickup As Boolean
        Get
            Return isShowSelectPaymentNoteForOrderPickup
        End Get
        Set(value As Boolean)
            isShowSelectPaymentNoteForOrderPickup = value
        End Set
    End Property
    Public Property vIsShowSelectPaymentNoteForOrderStay As Boolean
        Get
            Return isShowSelectPaymentNoteForOrderStay
        End Get
        Set(value As Boolean)
            isShowSelectPaymentNoteForOrderStay = value
        End Set
    End Property

    ''' <summary>
    ''' An Integer stored without bounds. Zero and negative values are kept like any other, so any
    ''' meaning such as "no timeout" must be applied by the reader.
    ''' </summary>
    Public Property vSelfOrderNSecondIdleTimeOut As Integer
        Get
            Return selfOrderNSecondIdleTimeOut
        End Get
        Set(value As Integer)
            selfOrderNSecondIdleTimeOut = value
        End Set
    End Property
    ''' <summary>
    ''' The colour is kept as text, not as a Color. An unrecognised colour string is accepted here
    ''' and only fails where it is converted.
    ''' </summary>
    Public Property vSelfOrderSystemBackgroundColor As String
        Get
            Return selfOrderSystemBackgroundColor
        End Get
        Set(value As String)
            selfOrderSystemBackgroundColor = value
        End Set
    End Property
    ''' <summary>
    ''' Sits beside the endpoint and authorization strings below. Setting it True does not require
    ''' those strings to be filled.
    ''' </summary>
    Public Property vChineseMenuApiIsUseWebRestApiGetNewOrder As Boolean
        Get
            Return chineseMenuApiIsUseWebRestApiGetNewOrder
        End Get
        Set(value As Boolean)
            chineseMenuApiIsUseWebRestApiGetNewOrder = value
        End Set
    End Property
    ''' <summary>
    ''' The endpoint is stored raw with no normalisation. A value with and a value without a
    ''' trailing slash are different strings here.
    ''' </summary>
    Public Property vChineseMenuApiEndPoint As String
        Get
            Return chineseMenuApiEndPoint
        End Get
        Set(value As String)
            chineseMenuApiEndPoint = value
        End Set
    End Property
    ''' <summary>
    ''' Stored as one String and returned unchanged, independent of the endpoint above.
    ''' </summary>
    Public Property vChineseMenuApiAuthorization As String
        Get
            Return chineseMenuApiAuthorization
        End Get
        Set(value As String)
            chineseMenuApiAuthorization = value
        End Set
    End Property
    ''' <summary>
    ''' Held as a Double, so a dotted version with more than one dot cannot be represented. 1.10 and
    ''' 1.1 are the same stored value, and both compare below 1.9.
    ''' </summary>
    Public Property vPosAppVersionRequire As Double
        Get
            Return posAppVersionRequire
        End Get
        Set(value As Double)
            posAppVersionRequire = value
        End Set
    End Property
    ''' <summary>
    ''' The override flag and the Integer target below are separate. The target keeps its value even
    ''' while this flag is False.
    ''' </summary>
    Public Property vIsOverrideKitchenPrinterSettingForThirdApp As Boolean
        Get
            Return isOverrideKitchenPrinterSettingForThirdApp
        End Get
        Set(value As Boolean)
            isOverrideKitchenPrinterSettingForThirdApp = value
        End Set
    End Property
    ''' <summary>
    ''' An Integer code with no range check. Any value is stored as given.
    ''' </summary>
    Public Property vPrinterToWhereForThirdApp As Integer
        Get
            Return printerToWhereForThirdApp
        End Get
        Set(value As Integer)
            printerToWhereForThirdApp = value
        End Set
    End Property

    ''' <summary>
    ''' Flag pass-through. No payment amount is held here.
    ''' </summary>
    Public Property vIsAllowPartialAmountPayment As Boolean
        Get
            Return isAllowPartialAmountPayment
        End Get
        Set(value As Boolean)
            isAllowPartialAmountPayment = value
        End Set
    End Property
    Public Property vSelfOrderDoNotUseOrderDetailDisplayColor As Boolean
        Get
            Return selfOrderDoNotUseOrderDetailDisplayColor
        End Get
        Set(value As Boolean)
            selfOrderDoNotUseOrderDetailDisplayColor = value
        End Set
    End Property
    ''' <summary>
    ''' The password flags for sending an order, entering the place-menu screen and going back to
    ''' make a new order are three separate Booleans. None implies another.
    ''' </summary>
    Public Property vSelfOrderIsRequestPasswordForEnterPlaceMenuScreen As Boolean
        Get
            Return selfOrderIsRequestPasswordForEnterPlaceMenuScreen
        End Get
        Set(value As Boolean)
            selfOrderIsRequestPasswordForEnterPlaceMenuScreen = value
        End Set
    End Property
    ''' <summary>
    ''' Minutes are held as a Double. A value of 0 is accepted like any other, and fractions are
    ''' kept.
    ''' </summary>
    Public Property vSelfOrderNMinutePlaceNewOrderAfterPlaceOrder As Double
        Get
            Return selfOrderNMinutePlaceNewOrderAfterPlaceOrder
        End Get
        Set(value As Double)
            selfOrderNMinutePlaceNewOrderAfterPlaceOrder = value
        End Set
    End Property
    ''' <summary>
    ''' The pop-up flag and the food type ID below are independent. The ID is stored even when the
    ''' flag is False.
    ''' </summary>
    Public Property vSelfOrderIsPopUpSelectMenu As Boolean
        Get
            Return selfOrderIsPopUpSelectMenu
        End Get
        Set(value As Boolean)
            selfOrderIsPopUpSelectMenu = value
        End Set
    End Property
    ''' <summary>
    ''' The ID is a free String. A value that matches no food type is not detected here.
    ''' </summary>
    Public Property vSelfOrderPopUpSelectMenuFoodTypeID As String
        Get
            Return selfOrderPopUpSelectMenuFoodTypeID
        End Get
        Set(value As String)
            selfOrderPopUpSelectMenuFoodTypeID = value
        End Set
    End Property
    Public Property vSelfOrderIsRequestPasswordForGoBackToMakeNewOrder As Boolean
        Get
            Return selfOrderIsRequestPasswordForGoBackToMakeNewOrder
        End Get
        Set(value As Boolean)
            selfOrderIsRequestPasswordForGoBackToMakeNewOrder = value
        End Set
    End Property
    ''' <summary>
    ''' The account SID, auth token, from number and messaging service SID are four Strings set
    ''' independently. Nothing here checks that they belong together.
    ''' </summary>
    Public Property vTwilioAccountSid As String
        Get
            Return twilioAccountSid
        End Get
        Set(value As String)
            twilioAccountSid = value
        End Set
    End Property
    Public Property vTwilioAuthToken As String
        Get
            Return twilioAuthToken
        End Get
        Set(value As String)
            twilioAuthToken = value
        End Set
    End Property
    ''' <summary>
    ''' The phone number is kept as text, so formatting such as a leading plus sign or spaces is
    ''' preserved exactly as entered.
    ''' </summary>
    Public Property vTwilioPhoneNoFrom As String
        Get
            Return twilioPhoneNoFrom
        End Get
        Set(value As String)
            twilioPhoneNoFrom = value
        End Set
    End Property
    ''' <summary>
    ''' The SMS type is an Integer code with no range check. It is stored apart from the Twilio
    ''' strings and does not require them to be set.
    ''' </summary>
    Public Property vSMSType As Integer
        Get
            Return SMSType
        End Get
        Set(value As Integer)
            SMSType = value
        End Set
    End Property
    Public Property vTwilioMessagingServiceSID As String
        Get
            Return twilioMessagingServiceSID
        End Get
        Set(value As String)
            twilioMessagingServiceSID = value
        End Set
    End Property
    ''' <summary>
    ''' Report flag pass-through. No report content is produced by the accessor.
    ''' </summary>
    Public Property vIsShowTipPoolForTipReport As Boolean
        Get
            Return isShowTipPoolForTipReport
        End Get
        Set(value As Boolean)
            isShowTipPoolForTipReport = value
        End Set
    End Property
    Public Property vDoNotShowViewLogButton As Boolean
        Get
            Return doNotShowViewLogButton
        End Get
        Set(value As Boolean)
            doNotShowViewLogButton = value
        End Set
    End Property
    Public Property vIsReportChangeDishPriceTransactionInMail As Boolean
        Get
            Return isReportChangeDishPriceTransactionInMail
        End Get
        Set(value As Boolean)
            isReportChangeDishPriceTransactionInMail = value
        End Set
    End Property
    ''' <summary>
    ''' Both self-order font adjustments are Doubles, so 0.5 is kept. Negative values are accepted
    ''' and stored unchanged.
    ''' </summary>
    Public Property vSelfOrderDishFontSizePlus As Double
        Get
            Return selfOrderDishFontSizePlus
        End Get
        Set(value As Double)
            selfOrderDishFontSizePlus = value
        End Set
    End Property
    Public Property vSelfOrderFoodTypeFontSizePlus As Double
        Get
            Return selfOrderFoodTypeFontSizePlus
        End Get
        Set(value As Double)
            selfOrderFoodTypeFontSizePlus = value
        End Set
    End Property
    ''' <summary>
    ''' Flag only. No schedule times are held by this property.
    ''' </summary>
    Public Property vIsSetSelfOrderTakingOrderScheduleTime As Boolean
        Get
            Return isSetSelfOrderTakingOrderScheduleTime
        End Get
        Set(value As Boolean)
            isSetSelfOrderTakingOrderScheduleTime = value
        End Set
    End Property

    ''' <summary>
    ''' Minutes are held as a Double. A value of 15 is stored as 15, with no conversion to a
    ''' TimeSpan.
    ''' </summary>
    Public Property vSendBeforeNMinuteForAutoSendOrderForWebOrder As Double
        Get
            Return sendBeforeNMinuteForAutoSendOrderForWebOrder
        End Get
        Set(value As Double)
            sendBeforeNMinuteForAutoSendOrderForWebOrder = value
        End Set
    End Property
    ''' <summary>
    ''' This Boolean and the Integer mode near the top are separate fields. The mode keeps its value
    ''' even when this flag is False.
    ''' </summary>
    Public Property vEMenuIsUseRealTimeData As Boolean
        Get
            Return eMenuIsUseRealTimeData
        End Get
        Set(value As Boolean)
            eMenuIsUseRealTimeData = value
        End Set
    End Property

    Public Property vEMenuIsShowPictureInFirstPage As Boolean
        Get
            Return eMenuIsShowPictureInFirstPage
        End Get
        Set(value As Boolean)
            eMenuIsShowPictureInFirstPage = value
        End Set
    End Property
    Public Property vEMenuDoNotShowUnitPriceInOrderDetailDisplay As Boolean
        Get
            Return eMenuDoNotShowUnitPriceInOrderDetailDisplay
        End Get
        Set(value As Boolean)
            eMenuDoNotShowUnitPriceInOrderDetailDisplay = value
        End Set
    End Property
    ''' <summary>
    ''' The two navigation flags, for going back to the first screen and for going to the payment
    ''' screen, are independent. Both may be True together.
    ''' </summary>
    Public Property vEMenuDoNotGoBackFirstScreenAfterSendOrder As Boolean
        Get
            Return eMenuDoNotGoBackFirstScreenAfterSendOrder
        End Get
        Set(value As Boolean)
            eMenuDoNotGoBackFirstScreenAfterSendOrder = value
        End Set
    End Property
    Public Property vEMenuDoNotGoToPaymentScreen As Boolean
        Get
            Return eMenuDoNotGoToPaymentScreen
        End Get
        Set(value As Boolean)
            eMenuDoNotGoToPaymentScreen = value
        End Set
    End Property
    ''' <summary>
    ''' Flag pass-through. Button visibility is decided wherever this value is read.
    ''' </summary>
    Public Property vEMenuIsShowSendOrderButton As Boolean
        Get
            Return eMenuIsShowSendOrderButton
        End Get
        Set(value As Boolean)
            eMenuIsShowSendOrderButton = value
        End Set
    End Property
    ''' <summary>
    ''' Uses the same Double representation as the POS version requirement above, but the two values
    ''' are stored separately.
    ''' </summary>
    Public Property vAppVersionRequire As Double
        Get
            Return appVersionRequire
        End Get
        Set(value As Double)
            appVersionRequire = value
        End Set
    End Property

    Public Property vDoNotShowUpSelectStoreLocationEveryTimePlaceOrderForClient As Boolean
        Get
            Return doNotShowUpSelectStoreLocationEveryTimePlaceOrderForClient
        End Get
        Set(value As Boolean)
            doNotShowUpSelectStoreLocationEveryTimePlaceOrderForClient = value
        End Set
    End Property
    Public Property vIsShowRedeemRewardPointInStoreButtonForClient As Boolean
        Get
            Return isShowRedeemRewardPointInStoreButtonForClient
        End Get
        Set(value As Boolean)
            isShowRedeemRewardPointInStoreButtonForClient = value
        End Set
    End Property
    ''' <summary>
    ''' The fee is an unbounded Double. Whether 3 means three percent or a factor is fixed by its
    ''' readers, not here.
    ''' </summary>
    Public Property vCreditCardTipPercentageFeeChargeToServer As Double
        Get
            Return creditCardTipPercentageFeeChargeToServer
        End Get
        Set(value As Double)
            creditCardTipPercentageFeeChargeToServer = value
        End Set
    End Property
    ''' <summary>
    ''' Stored independently of the fee value above. Setting this True does not require a non-zero
    ''' fee.
    ''' </summary>
    Public Property vIsAutoReductCreditCardTipFees As Boolean
        Get
            Return isAutoReductCreditCardTipFees
        End Get
        Set(value As Boolean)
            isAutoReductCreditCardTipFees = value
        End Set
    End Property
    ''' <summary>
    ''' The path is held as a String. The file is not opened or checked for existence here.
    ''' </summary>
    Public Property vQrCode1ImagePath As String
        Get
            Return qrCode1ImagePath
        End Get
        Set(value As String)
            qrCode1ImagePath = value
        End Set
    End Property
    ''' <summary>
    ''' The description can be set without a path and is returned unchanged.
    ''' </summary>
    Public Property vQrCode1Description As String
        Get
            Return qrCode1Description
        End Get
        Set(value As String)
            qrCode1Description = value
        End Set
    End Property

    ''' <summary>
    ''' The client ID and secret for the POS web API are two Strings set independently, with no
    ''' check that both are present.
    ''' </summary>
    Public Property vPosWebApiClientID As String
        Get
            Return posWebApiClientID
        End Get
        Set(value As String)
            posWebApiClientID = value
        End Set
    End Property
    Public Property vPosWebApiClientSecret As String
        Get
            Return posWebApiClientSecret
        End Get
        Set(value As String)
            posWebApiClientSecret = value
        End Set
    End Property
    ''' <summary>
    ''' Flag pass-through. No totals are computed in the accessor.
    ''' </summary>
    Public Property vIsShowCashAndCreditCardTotalIfUseSurcharge As Boolean
        Get
            Return isShowCashAndCreditCardTotalIfUseSurcharge
        End Get
        Set(value As Boolean)
            isShowCashAndCreditCardTotalIfUseSurcharge = value
        End Set
    End Property

    Public Property vIsAllowCombineOrderForSameTableForDineIn As Boolean
        Get
            Return isAllowCombineOrderForSameTableForDineIn
        End Get
        Set(value As Boolean)
            isAllowCombineOrderForSameTableForDineIn = value
        End Set
    End Property
    Public Property vDoNotShowCustomizeTipOnReceipt As Boolean
        Get
            Return doNotShowCustomizeTipOnReceipt
        End Get
        Set(value As Boolean)
            doNotShowCustomizeTipOnReceipt = value
        End Set
    End Property

    ''' <summary>
    ''' The flag and the XML below are separate. The XML stays stored while the flag is False.
    ''' </summary>
    Public Property vIsUsePrinterNameAlternatePrinterByInvoiceNo As Boolean
        Get
            Return isUsePrinterNameAlternatePrinterByInvoiceNo
        End Get
        Set(value As Boolean)
            isUsePrinterNameAlternatePrinterByInvoiceNo = value
        End Set
    End Property
    ''' <summary>
    ''' The XML is held as a plain String and is not parsed or validated here. Malformed XML is
    ''' accepted and kept until a reader parses it.
    ''' </summary>
    Public Property vPrinterNameAlternatePrinterByInvoiceNoXml As String
        Get
            Return printerNameAlternatePrinterByInvoiceNoXml
        End Get
        Set(value As String)
            printerNameAlternatePrinterByInvoiceNoXml = value
        End Set
    End Property
    ''' <summary>
    ''' The three time-card report flags are independent Booleans. Any combination is accepted.
    ''' </summary>
    Public Property vIsShowNetSaleForTimeCardReport As Boolean
        Get
            Return isShowNetSaleForTimeCardReport
        End Get
        Set(value As Boolean)
            isShowNetSaleForTimeCardReport = value
        End Set
    End Property
    Public Property vIsShowTipDetailForTimeCardSessionForTimeCardReport As Boolean
        Get
            Return isShowTipDetailForTimeCardSessionForTimeCardReport
        End Get
        Set(value As Boolean)
            isShowTipDetailForTimeCardSessionForTimeCardReport = value
        End Set
    End Property
    Public Property vIsUseInvoiceTimeForTimeCardReport As Boolean
        Get
            Return isUseInvoiceTimeForTimeCardReport
        End Get
        Set(value As Boolean)
            isUseInvoiceTimeForTimeCardReport = value
        End Set
    End Property

    ''' <summary>
    ''' An Integer count with no lower bound. Zero and negative values are stored like any other.
    ''' </summary>
    Public Property vSelfOrderSingleCategoryExpandFlowLayoutHeightAfterNCounts As Integer
        Get
            Return selfOrderSingleCategoryExpandFlowLayoutHeightAfterNCounts
        End Get
        Set(value As Integer)
            selfOrderSingleCategoryExpandFlowLayoutHeightAfterNCounts = value
        End Set
    End Property

    ''' <summary>
    ''' A Double font adjustment, stored without clamping.
    ''' </summary>
    Public Property vOrderLabelHeaderFontSizePlus As Double
        Get
            Return orderLabelHeaderFontSizePlus
        End Get
        Set(value As Double)
            orderLabelHeaderFontSizePlus = value
        End Set
    End Property
    Public Property vIsUseRoundCountForKitchen As Boolean
        Get
            Return isUseRoundCountForKitchen
        End Get
        Set(value As Boolean)
            isUseRoundCountForKitchen = value
        End Set
    End Property
    ''' <summary>
    ''' Flag only. The saving named by the property is not performed by the accessor itself.
    ''' </summary>
    Public Property vDoAutoSaveOrderWhenTheInvoiceNoIsZeroAndFirstItemWasCreated As Boolean
        Get
            Return doAutoSaveOrderWhenTheInvoiceNoIsZeroAndFirstItemWasCreated
        End Get
        Set(value As Boolean)
            doAutoSaveOrderWhenTheInvoiceNoIsZeroAndFirstItemWasCreated = value
        End Set
    End Property

    Public Property vIsAlwaySaveOrderBeforeExitOrderScreen As Boolean
        Get
            Return isAlwaySaveOrderBeforeExitOrderScreen
        End Get
        Set(value As Boolean)
            isAlwaySaveOrderBeforeExitOrderScreen = value
        End Set
    End Property
    ''' <summary>
    ''' The guest-number threshold is an unbounded Integer. Zero or negative values are accepted and
    ''' returned as stored.
    ''' </summary>
    Public Property vPrintTipSuggestionGuideEqualOrGreaterThanNGuestNo As Integer
        Get
            Return printTipSuggestionGuideEqualOrGreaterThanNGuestNo
        End Get
        Set(value As Integer)
            printTipSuggestionGuideEqualOrGreaterThanNGuestNo = value
        End Set
    End Property

    Public Property vIsRequirePasswordForDeletingForAnyItem As Boolean
        Get
            Return isRequirePasswordForDeletingForAnyItem
        End Get
        Set(value As Boolean)
            isRequirePasswordForDeletingForAnyItem = value
        End Set
    End Property
    Public Property vIsUseBlockByCustomerAddress As Boolean
        Get
            Return isUseBlockByCustomerAddress
        End Get
        Set(value As Boolean)
            isUseBlockByCustomerAddress = value
        End Set
    End Property
    Public Property vIsUseWebApiForWebRequestReport As Boolean
        Get
            Return isUseWebApiForWebRequestReport
        End Get
        Set(value As Boolean)
            isUseWebApiForWebRequestReport = value
        End Set
    End Property
    Public Property vIsHideQuickCashButton As Boolean
        Get
            Return isHideQuickCashButton
        End Get
        Set(value As Boolean)
            isHideQuickCashButton = value
        End Set
    End Property
    ''' <summary>
    ''' The fee note, its print flag and the rate are three separate fields. The note is kept
    ''' whether or not printing is on.
    ''' </summary>
    Public Property vCreditCardProcessFeeNote As String
        Get
            Return creditCardProcessFeeNote
        End Get
        Set(value As String)
            creditCardProcessFeeNote = value
        End Set
    End Property
    Public Property vIsPrintCreditCardProcessFeeNote As Boolean
        Get
            Return isPrintCreditCardProcessFeeNote
        End Get
        Set(value As Boolean)
            isPrintCreditCardProcessFeeNote = value
        End Set
    End Property
    ''' <summary>
    ''' The rate is a Double with no bounds and no rounding applied here.
    ''' </summary>
    Public Property vCreditCardProcessFeeRate As Double
        Get
            Return creditCardProcessFeeRate
        End Get
        Set(value As Double)
            creditCardProcessFeeRate = value
        End Set
    End Property
    Public Property vIsRequireSomeDishDoNotSendToPackingReceipt As Boolean
        Get
            Return isRequireSomeDishDoNotSendToPackingReceipt
        End Get
        Set(value As Boolean)
            isRequireSomeDishDoNotSendToPackingReceipt = value
        End Set
    End Property
    Public Property vIsRequireCustomerInfoAddressForDeliveryAndPickup As Boolean
        Get
            Return isRequireCustomerInfoAddressForDeliveryAndPickup
        End Get
        Set(value As Boolean)
            isRequireCustomerInfoAddressForDeliveryAndPickup = value
        End Set
    End Property
    Public Property vIsUseDeliveryFeeByCity As Boolean
        Get
            Return isUseDeliveryFeeByCity
        End Get
        Set(value As Boolean)
            isUseDeliveryFeeByCity = value
        End Set
    End Property
    Public Property vDoNotShowWithFtForAutoWith As Boolean
        Get
            Return doNotShowWithFtForAutoWith
        End Get
        Set(value As Boolean)
            doNotShowWithFtForAutoWith = value
        End Set
    End Property
    Public Property vIsPrintEmployeeReportForSignOut As Boolean
        Get
            Return isPrintEmployeeReportForSignOut
        End Get
        Set(value As Boolean)
            isPrintEmployeeReportForSignOut = value
        End Set
    End Property
    Public Property vDoNotShowEngAndChineseButton As Boolean
        Get
            Return doNotShowEngAndChineseButton
        End Get
        Set(value As Boolean)
            doNotShowEngAndChineseButton = value
        End Set
    End Property
    Public Property vIsScanTableByQrCode As Boolean
        Get
            Return isScanTableByQrCode
        End Get
        Set(value As Boolean)
            isScanTableByQrCode = value
        End Set
    End Property
    ''' <summary>
    ''' The minimum tip percentage is a Double accepted without a bound. A value of 0 is stored like
    ''' any other.
    ''' </summary>
    Public Property vMiniTipPercetageReqiureForDineIn As Double
        Get
            Return miniTipPercetageReqiureForDineIn
        End Get
        Set(value As Double)
            miniTipPercetageReqiureForDineIn = value
        End Set
    End Property
    Public Property vIsShowLockButtonInEmenu As Boolean
        Get
            Return isShowLockButtonInEmenu
        End Get
        Set(value As Boolean)
            isShowLockButtonInEmenu = value
        End Set
    End Property
    Public Property vIsAllowVoidReservation As Boolean
        Get
            Return isAllowVoidReservation
        End Get
        Set(value As Boolean)
            isAllowVoidReservation = value
        End Set
    End Property
    ''' <summary>
    ''' Despite the Is prefix this holds a Double hour count. A value such as 2.5 is kept with its
    ''' fraction, and negative values are not rejected.
    ''' </summary>
    Public Property vIsAllowVoidWithinNHourBeforeReservationTime As Double
        Get
            Return isAllowVoidWithinNHourBeforeReservationTime
        End Get
        Set(value As Double)
            isAllowVoidWithinNHourBeforeReservationTime = value
        End Set
    End Property
    Public Property vIsUseReservationForWeb As Boolean
        Get
            Return isUseReservationForWeb
        End Get
        Set(value As Boolean)
            isUseReservationForWeb = value
        End Set
    End Property
    ''' <summary>
    ''' The fee is stored as a Double with no rounding to cents here.
    ''' </summary>
    Public Property vReservationFee As Double
        Get
            Return reservationFee
        End Get
        Set(value As Double)
            reservationFee = value
        End Set
    End Property
    ''' <summary>
    ''' The note text is returned exactly as set. Nothing is required to be non-empty.
    ''' </summary>
    Public Property vRequireReservationNoteBeforeReservation As String
        Get
            Return requireReservationNoteBeforeReservation
        End Get
        Set(value As String)
            requireReservationNoteBeforeReservation = value
        End Set
    End Property
    ''' <summary>
    ''' The schedule is one String. It is not parsed into days or times by this accessor.
    ''' </summary>
    Public Property vReservationSchedule As String
        Get
            Return reservationSchedule
        End Get
        Set(value As String)
            reservationSchedule = value
        End Set
    End Property

    ''' <summary>
    ''' An Integer message-type code with no range check. The message text below is stored
    ''' separately.
    ''' </summary>
    Public Property vTypeCursidePickupMessage As Integer
        Get
            Return typeCursidePickupMessage
        End Get
        Set(value As Integer)
            typeCursidePickupMessage = value
        End Set
    End Property
    Public Property vStoreCursidePhoneNoReceivedMessage As String
        Get
            Return storeCursidePhoneNoReceivedMessage
        End Get
        Set(value As String)
            storeCursidePhoneNoReceivedMessage = value
        End Set
    End Property
    ''' <summary>
    ''' An Integer layout code. Any value is accepted and returned unchanged.
    ''' </summary>
    Public Property vTypeItemDetailLayout As Integer
        Get
            Return typeItemDetailLayout
        End Get
        Set(value As Integer)
            typeItemDetailLayout = value
        End Set
    End Property
    Public Property vIsAllowTransferGiftcardOwner As Boolean
        Get
            Return isAllowTransferGiftcardOwner
        End Get
        Set(value As Boolean)
            isAllowTransferGiftcardOwner = value
        End Set
    End Property
    ''' <summary>
    ''' The shop food type ID and store ID are two Strings. Neither is checked against existing
    ''' records here.
    ''' </summary>
    Public Property vShopFoodTypeID As String
        Get
            Return shopFoodTypeID
        End Get
        Set(value As String)
            shopFoodTypeID = value
        End Set
    End Property
    Public Property vShopStoreID As String
        Get
            Return shopStoreID
        End Get
        Set(value As String)
            shopStoreID = value
        End Set
    End Property
    Public Property vIsAllowChangePriceBeforeSendToKitchen As Boolean
        Get
            Return isAllowChangePriceBeforeSendToKitchen
        End Get
        Set(value As Boolean)
            isAllowChangePriceBeforeSendToKitchen = value
        End Set
    End Property
    Public Property vIsOverideGroupDiscountByAdvanceSetting As Boolean
        Get
            Return isOverideGroupDiscountByAdvanceSetting
        End Get
        Set(value As Boolean)
            isOverideGroupDiscountByAdvanceSetting = value
        End Set
    End Property
    Public Property vIsFirstOrderUseCouponForNewUser As Boolean
        Get
            Return isFirstOrderUseCouponForNewUser
        End Get
        Set(value As Boolean)
            isFirstOrderUseCouponForNewUser = value
        End Set
    End Property
    ''' <summary>
    ''' The coupon value is one String, and whether it holds a percentage or an amount is not parsed
    ''' here. A value like "10" is stored as text exactly.
    ''' </summary>
    Public Property vStrFirstOrderCouponPerOrAmt As String
        Get
            Return strFirstOrderCouponPerOrAmt
        End Get
        Set(value As String)
            strFirstOrderCouponPerOrAmt = value
        End Set
    End Property
    Public Property vIsAllowCustomerUseOrderHistory As Boolean
        Get
            Return isAllowCustomerUseOrderHistory
        End Get
        Set(value As Boolean)
            isAllowCustomerUseOrderHistory = value
        End Set
    End Property
    Public Property vIsUseEGiftCard As Boolean
        Get
            Return isUseEGiftCard
        End Get
        Set(value As Boolean)
            isUseEGiftCard = value
        End Set
    End Property
    ''' <summary>
    ''' An Integer code for split payments with no range check.
    ''' </summary>
    Public Property vMultiSplitPayMethod As Integer
        Get
            Return multiSplitPayMethod
        End Get
        Set(value As Integer)
            multiSplitPayMethod = value
        End Set
    End Property
    ''' <summary>
    ''' The colour is kept as text and only converted where it is applied.
    ''' </summary>
    Public Property vForeTextColorIfHaveBackgroundImage As String
        Get
            Return foreTextColorIfHaveBackgroundImage
        End Get
        Set(value As String)
            foreTextColorIfHaveBackgroundImage = value
        End Set
    End Property
    Public Property vDoNotNeedTaxIDForTaxExemption As Boolean
        Get
            Return doNotNeedTaxIDForTaxExemption
        End Get
        Set(value As Boolean)
            doNotNeedTaxIDForTaxExemption = value
        End Set
    End Property
    Public Property vIsShowEmailButtonAtPrintScreen As Boolean
        Get
            Return isShowEmailButtonAtPrintScreen
        End Get
        Set(value As Boolean)
            isShowEmailButtonAtPrintScreen = value
        End Set
    End Property
    ''' <summary>
    ''' An Integer method code. Any value, including negatives, is stored.
    ''' </summary>
    Public Property vTypeAdvancePriceMethod As Integer
        Get
            Return typeAdvancePriceMethod
        End Get
        Set(value As Integer)
            typeAdvancePriceMethod = value
        End Set
    End Property
    ''' <summary>
    ''' The five mobile colours are separate Strings, each accepted in any format. Changing one
    ''' never alters the others.
    ''' </summary>
    Public Property vMobileDangerColor As String
        Get
            Return mobileDangerColor
        End Get
        Set(value As String)
            mobileDangerColor = value
        End Set
    End Property
    Public Property vMobileOrderControlColor As String
        Get
            Return mobileOrderControlColor
        End Get
        Set(value As String)
            mobileOrderControlColor = value
        End Set
    End Property
    Public Property vMobileWarningColor As String
        Get
            Return mobileWarningColor
        End Get
        Set(value As String)
            mobileWarningColor = value
        End Set
    End Property
    Public Property vMobilePrimaryColor As String
        Get
            Return mobilePrimaryColor
        End Get
        Set(value As String)
            mobilePrimaryColor = value
        End Set
    End Property
    Public Property vMobileImportantColor As String
        Get
            Return mobileImportantColor
        End Get
        Set(value As String)
            mobileImportantColor = value
        End Set
    End Property
    Public Property vPosLinkDoNotCheckAuthCodeForAddingTip As Boolean
        Get
            Return posLinkDoNotCheckAuthCodeForAddingTip
        End Get
        Set(value As Boolean)
            posLinkDoNotCheckAuthCodeForAddingTip = value
        End Set
    End Property
    ''' <summary>
    ''' The row and column counts for the dish item layout are Integers. With 4 rows and 5 columns a
    ''' 20-item page would follow, but no product or bound is computed here.
    ''' </summary>
    Public Property vMyDishItemLayoutNRowItem As Integer
        Get
            Return myDishItemLayoutNRowItem
        End Get
        Set(value As Integer)
            myDishItemLayoutNRowItem = value
        End Set
    End Property
    Public Property vMyDishItemLayoutNColumnItem As Integer
        Get
            Return myDishItemLayoutNColumnItem
        End Get
        Set(value As Integer)
            myDishItemLayoutNColumnItem = value
        End Set
    End Property
    ''' <summary>
    ''' This is an Integer, unlike the Double font adjustments elsewhere. A Double assigned by
    ''' implicit narrowing, where the compiler allows it, rounds to the nearest even number, so 2.5
    ''' becomes 2 and 3.5 becomes 4.
    ''' </summary>
    Public Property vMyDishItemLayoutFontSizePlus As Integer
        Get
            Return myDishItemLayoutFontSizePlus
        End Get
        Set(value As Integer)
            myDishItemLayoutFontSizePlus = value
        End Set
    End Property
    Public Property vSelfOrderSelectColor As String
        Get
            Return selfOrderSelectColor
        End Get
        Set(value As String)
            selfOrderSelectColor = value
        End Set
    End Property
    ''' <summary>
    ''' The font size Double and the font name String below are separate fields. Neither is checked
    ''' against the other.
    ''' </summary>
    Public Property vSelfOrderFontSize As Double
        Get
            Return selfOrderFontSize
        End Get
        Set(value As Double)
            selfOrderFontSize = value
        End Set
    End Property
    ''' <summary>
    ''' A name that matches no installed font is still accepted and returned here.
    ''' </summary>
    Public Property vSelfOrderFontName As String
        Get
            Return selfOrderFontName
        End Get
        Set(value As String)
            selfOrderFontName = value
        End Set
    End Property
    Public Property vSelfOrderIsDisplayAllSelection As Boolean
        Get
            Return selfOrderIsDisplayAllSelection
        End Get
        Set(value As Boolean)
            selfOrderIsDisplayAllSelection = value
        End Set
    End Property
    Public Property vIsShowManualModifyTotalOnReport As Boolean
        Get
            Return isShowManualModifyTotalOnReport
        End Get
        Set(value As Boolean)
            isShowManualModifyTotalOnReport = value
        End Set
    End Property
    ''' <summary>
    ''' The button background and control foreground colours are independent Strings. Contrast
    ''' between them is not checked.
    ''' </summary>
    Public Property vSelfOrderButtonBackGroundColor As String
        Get
            Return selfOrderButtonBackGroundColor
        End Get
        Set(value As String)
            selfOrderButtonBackGroundColor = value
        End Set
    End Property
    Public Property vSelfOrderControlButtonForeColor As String
        Get
            Return selfOrderControlButtonForeColor
        End Get
        Set(value As String)
            selfOrderControlButtonForeColor = value
        End Set
    End Property
    Public Property vSelfOrderIsShowRewardFunction As Boolean
        Get
            Return selfOrderIsShowRewardFunction
        End Get
        Set(value As Boolean)
            selfOrderIsShowRewardFunction = value
        End Set
    End Property

    Public Property vSelfOrderDoNotShowLabel As Boolean
        Get
            Return selfOrderDoNotShowLabel
        End Get
        Set(value As Boolean)
            selfOrderDoNotShowLabel = value
        End Set
    End Property
    ''' <summary>
    ''' The top and bottom screen spaces are unbounded Integers. Negative values are accepted.
    ''' </summary>
    Public Property vSelfOrderTopScreenSpace As Integer
        Get
            Return selfOrderTopScreenSpace
        End Get
        Set(value As Integer)
            selfOrderTopScreenSpace = value
        End Set
    End Property
    Public Property vSelfOrderButtomScreenSpace As Integer
        Get
            Return selfOrderButtomScreenSpace
        End Get
        Set(value As Integer)
            selfOrderButtomScreenSpace = value
        End Set
    End Property
    Public Property vSelfOrderDoNotShowPageButtonInItemList As Boolean
        Get
            Return selfOrderDoNotShowPageButtonInItemList
        End Get
        Set(value As Boolean)
            selfOrderDoNotShowPageButtonInItemList = value
        End Set
    End Property
    Public Property vDoNotShowCashStatementInReport As Boolean
        Get
            Return doNotShowCashStatementInReport
        End Get
        Set(value As Boolean)
            doNotShowCashStatementInReport = value
        End Set
    End Property
    ''' <summary>
    ''' Flag only. Scale items are not identified by this accessor.
    ''' </summary>
    Public Property vDoNotAllowChangeQtForScaleItem As Boolean
        Get
            Return doNotAllowChangeQtForScaleItem
        End Get
        Set(value As Boolean)
            doNotAllowChangeQtForScaleItem = value
        End Set
    End Property
    Public Property vStayInTableLayoutEvenInTakeOutMode As Boolean
        Get
            Return stayInTableLayoutEvenInTakeOutMode
        End Get
        Set(value As Boolean)
            stayInTableLayoutEvenInTakeOutMode = value
        End Set
    End Property
    Public Property vRememberLastActionForTableLayout As Boolean
        Get
            Return rememberLastActionForTableLayout
        End Get
        Set(value As Boolean)
            rememberLastActionForTableLayout = value
        End Set
    End Property
    ''' <summary>
    ''' An Integer height with no bounds. Zero or negative values are stored and returned unchanged.
    ''' </summary>
    Public Property vSelfOrderDishLayoutLabelHeight As Integer
        Get
            Return selfOrderDishLayoutLabelHeight
        End Get
        Set(value As Integer)
            selfOrderDishLayoutLabelHeight = value
        End Set
    End Property
#End Region
End Class

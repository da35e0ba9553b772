Partial Public Class storeInfo

    ''' <summary>
    ''' Each property in this part of the class is a plain pass-through. Get returns the backing
    ''' field whose name is the property name without the leading v, and Set writes the value
    ''' straight into that field with no check, conversion, event or lock. Reading back after a
    ''' write returns exactly what was written, so setting "Thank you" here and reading it gives
    ''' "Thank you", and Nothing goes in and comes out as Nothing.
    ''' </summary>
    Public Property vTipSuggestionNote2() As String
        Get
            Return Me.tipSuggestionNote2
        End Get
        Set(ByVal value As String)
            ' Strings in .NET are immutable, so the caller cannot change the stored text after
            ' handing it over. Only another Set replaces it.
            Me.tipSuggestionNote2 = value
        End Set
    End Property
    ''' <summary>
    ''' The offset is a Double, so a step such as 1.5 is kept without rounding and a negative value
    ''' is stored as given. Nothing here ties it to vTipSuggestionNote2 or to any base font size.
    ''' </summary>
    Public Property vTipSuggestionFontSizePlus() As Double
        Get
            Return Me.tipSuggestionFontSizePlus
        End Get
        Set(ByVal value As Double)
            Me.tipSuggestionFontSizePlus = value
        End Set
    End Property
    ''' <summary>
    ''' This flag and the note text in vTipSuggestionNote2 live in separate fields. Turning the flag
    ''' on does not fill the note, and clearing the note does not turn the flag off, so a reader may
    ''' see True alongside an empty or Nothing note.
    ''' </summary>
    Public Property vIsUsesuggestionNote2AfterSetTipAmount() As Boolean
        Get
            Return Me.isUsesuggestionNote2AfterSetTipAmount
        End Get
        Set(ByVal value As Boolean)
            Me.isUsesuggestionNote2AfterSetTipAmount = value
        End Set
    End Property
    ''' <summary>
    ''' The calling number settings are spread over separate fields: this flag, the offset in
    ''' vManuallyCallingNoFontSizePlus, the self-order prompt flag vSelfOrderPopEnterCallingNo and
    ''' its message vMsgSelfOrderPleaseEnterCallingNoText. None of these setters touches another, so
    ''' any mix of True, False and text can be stored at once.
    ''' </summary>
    Public Property vIsUseManuallyEnterCallingNo() As Boolean
        Get
            Return Me.isUseManuallyEnterCallingNo
        End Get
        Set(ByVal value As Boolean)
            Me.isUseManuallyEnterCallingNo = value
        End Set
    End Property
    ''' <summary>
    ''' Like the tip font offset, this Double passes through unchanged, whether it is 0, 2.25 or a
    ''' negative number.
    ''' </summary>
    Public Property vManuallyCallingNoFontSizePlus() As Double
        Get
            Return Me.manuallyCallingNoFontSizePlus
        End Get
        Set(ByVal value As Double)
            Me.manuallyCallingNoFontSizePlus = value
        End Set
    End Property
    ''' <summary>
    ''' This flag is a single Boolean field with no link to any other printing setting in this class
    ''' part.
    ''' </summary>
    Public Property vIsPrintingNameOnKitchenReceipt() As Boolean
        Get
            Return Me.isPrintingNameOnKitchenReceipt
        End Get
        Set(ByVal value As Boolean)
            Me.isPrintingNameOnKitchenReceipt = value
        End Set
    End Property
    Public Property vSelfOrderPopEnterCallingNo() As Boolean
        Get
            Return Me.selfOrderPopEnterCallingNo
        End Get
        Set(ByVal value As Boolean)
            Me.selfOrderPopEnterCallingNo = value
        End Set
    End Property
    ''' <summary>
    ''' There is no change notification on this or any other setter here. Code that copied the old
    ''' value earlier keeps that copy until it reads the property again.
    ''' </summary>
    Public Property vIsAllowSaveOrderInOrderTypeBar() As Boolean
        Get
            Return Me.isAllowSaveOrderInOrderTypeBar
        End Get
        Set(ByVal value As Boolean)
            Me.isAllowSaveOrderInOrderTypeBar = value
        End Set
    End Property

    ''' <summary>
    ''' Writing False here does not reset any other setting. Only this one field changes.
    ''' </summary>
    Public Property vEnableCriticalLog() As Boolean
        Get
            Return Me.enableCriticalLog
        End Get
        Set(ByVal value As Boolean)
            Me.enableCriticalLog = value
        End Set
    End Property
    Public Property vDisableQuickCashPayButton() As Boolean
        Get
            Return Me.disableQuickCashPayButton
        End Get
        Set(ByVal value As Boolean)
            Me.disableQuickCashPayButton = value
        End Set
    End Property
    ''' <summary>
    ''' The store ID, web API URI, client ID and client secret for the vHeroHostService settings are
    ''' four separate string fields, each set on its own. Between two Set calls an object can hold a
    ''' mix of old and new values, so code that changes them as a group should finish all four
    ''' writes before any reader uses them.
    ''' </summary>
    Public Property vHeroHostServiceStoreID() As String
        Get
            Return Me.heroHostServiceStoreID
        End Get
        Set(ByVal value As String)
            Me.heroHostServiceStoreID = value
        End Set
    End Property
    ''' <summary>
    ''' The host service type is a bare Integer. No set of allowed values is enforced, so any number
    ''' from Integer.MinValue to Integer.MaxValue is stored, including one the reading code has no
    ''' case for.
    ''' </summary>
    Public Property vTypeGiftCardHostService() As Integer
        Get
            Return Me.typeGiftCardHostService
        End Get
        Set(ByVal value As Integer)
            Me.typeGiftCardHostService = value
        End Set
    End Property
    ''' <summary>
    ''' vIsUseWsWebServerGetNewReservation and vIsUseWsWebServerGetNewClientMessage are separate
    ''' flags, so one can be on while the other is off.
    ''' </summary>
    Public Property vIsUseWsWebServerGetNewReservation() As Boolean
        Get
            Return Me.isUseWsWebServerGetNewReservation
        End Get
        Set(ByVal value As Boolean)
            Me.isUseWsWebServerGetNewReservation = value
        End Set
    End Property
    ''' <summary>
    ''' The prompt text may be Nothing or empty. No default message is substituted here.
    ''' </summary>
    Public Property vMsgSelfOrderPleaseEnterCallingNoText() As String
        Get
            Return Me.msgSelfOrderPleaseEnterCallingNoText
        End Get
        Set(ByVal value As String)
            Me.msgSelfOrderPleaseEnterCallingNoText = value
        End Set
    End Property
    Public Property vIsUseWsWebServerGetNewClientMessage() As Boolean
        Get
            Return Me.isUseWsWebServerGetNewClientMessage
        End Get
        Set(ByVal value As Boolean)
            Me.isUseWsWebServerGetNewClientMessage = value
        End Set
    End Property
    ''' <summary>
    ''' The delivery and pickup estimates are separate Doubles. Setting 20 here leaves
    ''' vEstimateNMinutesOrderReadyForPickup unchanged, and a fraction such as 12.5 is not rounded
    ''' to a whole number.
    ''' </summary>
    Public Property vEstimateNMinutesOrderReadyForDelivery() As Double
        Get
            Return Me.estimateNMinutesOrderReadyForDelivery
        End Get
        Set(ByVal value As Double)
            Me.estimateNMinutesOrderReadyForDelivery = value
        End Set
    End Property
    Public Property vEstimateNMinutesOrderReadyForPickup() As Double
        Get
            Return Me.estimateNMinutesOrderReadyForPickup
        End Get
        Set(ByVal value As Double)
            Me.estimateNMinutesOrderReadyForPickup = value
        End Set
    End Property
    ''' <summary>
    ''' DateTime is a value type, so the setter stores a copy that includes its Kind. A Local value
    ''' comes back Local and a Utc value comes back Utc, with no conversion between them. A
    ''' comparison against the current time needs a matching Kind to give the intended answer.
    ''' </summary>
    Public Property vOnlineOrderSubscriptionExpireDate() As DateTime
        Get
            Return Me.onlineOrderSubscriptionExpireDate
        End Get
        Set(ByVal value As DateTime)
            Me.onlineOrderSubscriptionExpireDate = value
        End Set
    End Property
    ''' <summary>
    ''' The curbside flag and its display name in vCursidePickUpOptionalName are stored apart, so a
    ''' name can be set while the flag is False, and the reverse.
    ''' </summary>
    Public Property vIsUseCursidePickUpMessage() As Boolean
        Get
            Return Me.isUseCursidePickUpMessage
        End Get
        Set(ByVal value As Boolean)
            Me.isUseCursidePickUpMessage = value
        End Set
    End Property
    Public Property vCursidePickUpOptionalName() As String
        Get
            Return Me.cursidePickUpOptionalName
        End Get
        Set(ByVal value As String)
            Me.cursidePickUpOptionalName = value
        End Set
    End Property

    ''' <summary>
    ''' Three option pairs follow: stay, pickup and delivery. Each pair is a Boolean flag plus a
    ''' String name, and like the curbside pair they are written independently of each other.
    ''' </summary>
    Public Property vIsUseStayOption1() As Boolean
        Get
            Return Me.isUseStayOption1
        End Get
        Set(ByVal value As Boolean)
            Me.isUseStayOption1 = value
        End Set
    End Property
    Public Property vStayOptionalName1() As String
        Get
            Return Me.stayOptionalName1
        End Get
        Set(ByVal value As String)
            Me.stayOptionalName1 = value
        End Set
    End Property
    Public Property vIsUsePickUpOption1() As Boolean
        Get
            Return Me.isUsePickUpOption1
        End Get
        Set(ByVal value As Boolean)
            Me.isUsePickUpOption1 = value
        End Set
    End Property
    Public Property vPickupOptionalName1() As String
        Get
            Return Me.pickupOptionalName1
        End Get
        Set(ByVal value As String)
            Me.pickupOptionalName1 = value
        End Set
    End Property
    Public Property vIsUseDeliveryOption1() As Boolean
        Get
            Return Me.isUseDeliveryOption1
        End Get
        Set(ByVal value As Boolean)
            Me.isUseDeliveryOption1 = value
        End Set
    End Property
    Public Property vDeliveryOptionalName1() As String
        Get
            Return Me.deliveryOptionalName1
        End Get
        Set(ByVal value As String)
            Me.deliveryOptionalName1 = value
        End Set
    End Property
    ''' <summary>
    ''' Table selection is stored per order type, with one flag for stay and one for pickup. Setting
    ''' one leaves the other as it was.
    ''' </summary>
    Public Property vEnableStayOrderTypeSelectTable() As Boolean
        Get
            Return Me.enableStayOrderTypeSelectTable
        End Get
        Set(ByVal value As Boolean)
            Me.enableStayOrderTypeSelectTable = value
        End Set
    End Property
    Public Property vEnablePickUpOrderTypeSelectTable() As Boolean
        Get
            Return Me.enablePickUpOrderTypeSelectTable
        End Get
        Set(ByVal value As Boolean)
            Me.enablePickUpOrderTypeSelectTable = value
        End Set
    End Property
    ''' <summary>
    ''' vDoNotUseStayForWebOrder and vDoNotUseDineInForWebOrder are independent fields. Nothing here
    ''' stops both from being True at once.
    ''' </summary>
    Public Property vDoNotUseStayForWebOrder() As Boolean
        Get
            Return Me.doNotUseStayForWebOrder
        End Get
        Set(ByVal value As Boolean)
            Me.doNotUseStayForWebOrder = value
        End Set
    End Property

    Public Property vDoNotUseDineInForWebOrder() As Boolean
        Get
            Return Me.doNotUseDineInForWebOrder
        End Get
        Set(ByVal value As Boolean)
            Me.doNotUseDineInForWebOrder = value
        End Set
    End Property

    ''' <summary>
    ''' All app sizes below are independent Doubles with no minimum. A caller can set one without
    ''' the others.
    ''' </summary>
    Public Property vAppDishOptionItemRequestHeight() As Double
        Get
            Return Me.appDishOptionItemRequestHeight
        End Get
        Set(ByVal value As Double)
            Me.appDishOptionItemRequestHeight = value
        End Set
    End Property
    ''' <summary>
    ''' Width and height for category items are separate properties. Setting a width of 120 leaves
    ''' vAppCategoryItemRequestHeight and vAppCategoryItemImageRequestHeight as they were, so no
    ''' aspect ratio is kept here.
    ''' </summary>
    Public Property vAppCategoryItemRequestWidth() As Double
        Get
            Return Me.appCategoryItemRequestWidth
        End Get
        Set(ByVal value As Double)
            Me.appCategoryItemRequestWidth = value
        End Set
    End Property
    Public Property vAppListDishItemRequestHeight() As Double
        Get
            Return Me.appListDishItemRequestHeight
        End Get
        Set(ByVal value As Double)
            Me.appListDishItemRequestHeight = value
        End Set
    End Property
    Public Property vAppCategoryItemRequestHeight() As Double
        Get
            Return Me.appCategoryItemRequestHeight
        End Get
        Set(ByVal value As Double)
            Me.appCategoryItemRequestHeight = value
        End Set
    End Property
    Public Property vAppCategoryItemImageRequestHeight() As Double
        Get
            Return Me.appCategoryItemImageRequestHeight
        End Get
        Set(ByVal value As Double)
            Me.appCategoryItemImageRequestHeight = value
        End Set
    End Property
    ''' <summary>
    ''' The list layout type is an Integer with no range check, stored as given.
    ''' </summary>
    Public Property vTypeListMenuLayout() As Integer
        Get
            Return Me.typeListMenuLayout
        End Get
        Set(ByVal value As Integer)
            Me.typeListMenuLayout = value
        End Set
    End Property
    ''' <summary>
    ''' The cash coupon switch and the amount text in vStrCashCouponAmount are kept apart. Turning
    ''' the switch on does not require or supply an amount.
    ''' </summary>
    Public Property vIsUseCashCoupon() As Boolean
        Get
            Return Me.isUseCashCoupon
        End Get
        Set(ByVal value As Boolean)
            Me.isUseCashCoupon = value
        End Set
    End Property
    ''' <summary>
    ''' The amount is kept as text and is not parsed here. An empty or unparseable string is stored
    ''' just the same, so the reader must handle a failed conversion.
    ''' </summary>
    Public Property vStrCashCouponAmount() As String
        Get
            Return Me.strCashCouponAmount
        End Get
        Set(ByVal value As String)
            ' No trimming happens, so leading or trailing spaces and any currency sign in the text
            ' are kept as part of the stored string.
            Me.strCashCouponAmount = value
        End Set
    End Property
    Public Property vIsUseRewardPointforWebOrder() As Boolean
        Get
            Return Me.isUseRewardPointforWebOrder
        End Get
        Set(ByVal value As Boolean)
            Me.isUseRewardPointforWebOrder = value
        End Set
    End Property
    Public Property vIsUseDualName() As Boolean
        Get
            Return Me.isUseDualName
        End Get
        Set(ByVal value As Boolean)
            Me.isUseDualName = value
        End Set
    End Property
    ''' <summary>
    ''' vGoogleDirectionApiKey, vGoogleGeocodingApiKey and vGoogleApiKey each have their own field.
    ''' Setting one does not fill the others, so a reader of one key gets whatever that field last
    ''' held, even if only another key was set.
    ''' </summary>
    Public Property vGoogleDirectionApiKey() As String
        Get
            Return Me.googleDirectionApiKey
        End Get
        Set(ByVal value As String)
            Me.googleDirectionApiKey = value
        End Set
    End Property
    ''' <summary>
    ''' Any Double is accepted here, including negative, zero and NaN.
    ''' </summary>
    Public Property vMiniTipReqiure() As Double
        Get
            ' Because NaN compares unequal to everything, a stored NaN makes a test such as tip >=
            ' vMiniTipReqiure come out False for every tip amount.
            Return Me.miniTipReqiure
        End Get
        Set(ByVal value As Double)
            Me.miniTipReqiure = value
        End Set
    End Property
    ''' <summary>
    ''' The delivery-fee-by-mile setting is only a flag in this property. It carries no rate or
    ''' distance.
    ''' </summary>
    Public Property vIsUseDeliveryFeeByMile() As Boolean
        Get
            Return Me.isUseDeliveryFeeByMile
        End Get
        Set(ByVal value As Boolean)
            Me.isUseDeliveryFeeByMile = value
        End Set
    End Property
    Public Property vIsShowCouponList() As Boolean
        Get
            Return Me.isShowCouponList
        End Get
        Set(ByVal value As Boolean)
            Me.isShowCouponList = value
        End Set
    End Property
    ''' <summary>
    ''' This image height and vAppSingleDishImageRequestHeightPercentage are separate fields.
    ''' Setting one does not change the other.
    ''' </summary>
    Public Property vAppListItemImageRequestHeight() As Double
        Get
            Return Me.appListItemImageRequestHeight
        End Get
        Set(ByVal value As Double)
            Me.appListItemImageRequestHeight = value
        End Set
    End Property
    ''' <summary>
    ''' Nothing here clamps the value or fixes its scale. Whether 50 or 0.5 stands for half is up to
    ''' the code that reads it, and values above 100 or below zero pass through.
    ''' </summary>
    Public Property vAppSingleDishImageRequestHeightPercentage() As Double
        Get
            Return Me.appSingleDishImageRequestHeightPercentage
        End Get
        Set(ByVal value As Double)
            Me.appSingleDishImageRequestHeightPercentage = value
        End Set
    End Property
    ''' <summary>
    ''' The announcement text is stored as given, so markup or line breaks in it are kept unchanged.
    ''' Any encoding for display is left to the code that reads it.
    ''' </summary>
    Public Property vWebAnnouncement() As String
        Get
            Return Me.webAnnouncement
        End Get
        Set(ByVal value As String)
            Me.webAnnouncement = value
        End Set
    End Property
    ''' <summary>
    ''' This layout size is any Double and is not clamped. Zero or negative values are stored as
    ''' given.
    ''' </summary>
    Public Property vAppSelectItemRequestHeight() As Double
        Get
            Return Me.appSelectItemRequestHeight
        End Get
        Set(ByVal value As Double)
            Me.appSelectItemRequestHeight = value
        End Set
    End Property
    Public Property vIsUseCouponWebOrder() As Boolean
        Get
            Return Me.isUseCouponWebOrder
        End Get
        Set(ByVal value As Boolean)
            Me.isUseCouponWebOrder = value
        End Set
    End Property
    ''' <summary>
    ''' The Android and Apple link strings are stored whether or not vIsUseThirdPartyAppForDelivery
    ''' is True. Neither is checked to be a well-formed link.
    ''' </summary>
    Public Property vIsUseThirdPartyAppForDelivery() As Boolean
        Get
            Return Me.isUseThirdPartyAppForDelivery
        End Get
        Set(ByVal value As Boolean)
            Me.isUseThirdPartyAppForDelivery = value
        End Set
    End Property
    Public Property vThirdPartyDeliveryAppForAndroidLink() As String
        Get
            Return Me.thirdPartyDeliveryAppForAndroidLink
        End Get
        Set(ByVal value As String)
            Me.thirdPartyDeliveryAppForAndroidLink = value
        End Set
    End Property
    Public Property vThirdPartyDeliveryAppForAppleLink() As String
        Get
            Return Me.thirdPartyDeliveryAppForAppleLink
        End Get
        Set(ByVal value As String)
            Me.thirdPartyDeliveryAppForAppleLink = value
        End Set
    End Property
    Public Property vGoogleGeocodingApiKey() As String
        Get
            Return Me.googleGeocodingApiKey
        End Get
        Set(ByVal value As String)
            Me.googleGeocodingApiKey = value
        End Set
    End Property
    ''' <summary>
    ''' The time zone is held as text, not as a TimeZoneInfo. If a reader passes it to
    ''' TimeZoneInfo.FindSystemTimeZoneById, an unknown ID throws TimeZoneNotFoundException and
    ''' Nothing throws ArgumentNullException. Nothing here checks the value first.
    ''' </summary>
    Public Property vWebOrderTimeZone() As String
        Get
            Return Me.webOrderTimeZone
        End Get
        Set(ByVal value As String)
            Me.webOrderTimeZone = value
        End Set
    End Property
    ''' <summary>
    ''' This flag and vIsUseMutliStoreLocation are separate and can be set in any combination.
    ''' </summary>
    Public Property vIsShowAllMultiStoreLocationOnPageLoad() As Boolean
        Get
            Return Me.isShowAllMultiStoreLocationOnPageLoad
        End Get
        Set(ByVal value As Boolean)
            Me.isShowAllMultiStoreLocationOnPageLoad = value
        End Set
    End Property
    Public Property vGoogleApiKey() As String
        Get
            Return Me.googleApiKey
        End Get
        Set(ByVal value As String)
            Me.googleApiKey = value
        End Set
    End Property
    ''' <summary>
    ''' The menu store ID is a string separate from vHeroHostServiceStoreID and vStoreAppClientID,
    ''' and each of these is set on its own.
    ''' </summary>
    Public Property vMenuStoreID() As String
        Get
            Return Me.menuStoreID
        End Get
        Set(ByVal value As String)
            Me.menuStoreID = value
        End Set
    End Property
    ''' <summary>
    ''' The payment settings from here through vPaymentDirectTokenizationPublicKey are nine separate
    ''' strings. No setter checks that the gateway name matches the keys stored beside it, so a
    ''' caller switching gateways must write each related value itself.
    ''' </summary>
    Public Property vApplePayMerchantIdentifier() As String
        Get
            Return Me.applePayMerchantIdentifier
        End Get
        Set(ByVal value As String)
            Me.applePayMerchantIdentifier = value
        End Set
    End Property
    ''' <summary>
    ''' The four gateway credentials below are stored exactly as passed, with no trimming. A
    ''' trailing space copied along with a key is kept and returned.
    ''' </summary>
    Public Property vPayeezyApiKey() As String
        Get
            Return Me.payeezyApiKey
        End Get
        Set(ByVal value As String)
            Me.payeezyApiKey = value
        End Set
    End Property
    Public Property vPayeezySecretKey() As String
        Get
            Return Me.payeezySecretKey
        End Get
        Set(ByVal value As String)
            Me.payeezySecretKey = value
        End Set
    End Property
    Public Property vPayeezyMerchantToken() As String
        Get
            Return Me.payeezyMerchantToken
        End Get
        Set(ByVal value As String)
            Me.payeezyMerchantToken = value
        End Set
    End Property
    Public Property vPayeezyTatoken() As String
        Get
            Return Me.payeezyTatoken
        End Get
        Set(ByVal value As String)
            Me.payeezyTatoken = value
        End Set
    End Property
    Public Property vPaymentMerchantID() As String
        Get
            Return Me.paymentMerchantID
        End Get
        Set(ByVal value As String)
            Me.paymentMerchantID = value
        End Set
    End Property
    ''' <summary>
    ''' The gateway name is free text with no list of allowed names, so a misspelled value is stored
    ''' like any other.
    ''' </summary>
    Public Property vPaymentGatewateName() As String
        Get
            Return Me.paymentGatewateName
        End Get
        Set(ByVal value As String)
            Me.paymentGatewateName = value
        End Set
    End Property
    Public Property vPaymentMerchantName() As String
        Get
            Return Me.paymentMerchantName
        End Get
        Set(ByVal value As String)
            Me.paymentMerchantName = value
        End Set
    End Property
    Public Property vPaymentDirectTokenizationPublicKey() As String
        Get
            Return Me.paymentDirectTokenizationPublicKey
        End Get
        Set(ByVal value As String)
            Me.paymentDirectTokenizationPublicKey = value
        End Set
    End Property
    ''' <summary>
    ''' This flag is written only by callers of this setter. It is not derived from
    ''' vDoNotUseCouponAmount or any other payment setting.
    ''' </summary>
    Public Property vDoNotAllowPrintOrderBeforePay() As Boolean
        Get
            Return Me.doNotAllowPrintOrderBeforePay
        End Get
        Set(ByVal value As Boolean)
            Me.doNotAllowPrintOrderBeforePay = value
        End Set
    End Property
    ''' <summary>
    ''' This setting is stored as raw text with no format check. A reader that splits or parses it
    ''' must cope with Nothing, empty or malformed input.
    ''' </summary>
    Public Property vStrDiscountTypeSetting() As String
        Get
            Return Me.strDiscountTypeSetting
        End Get
        Set(ByVal value As String)
            Me.strDiscountTypeSetting = value
        End Set
    End Property
    ''' <summary>
    ''' vDoNotUseCouponAmount, vIsUseCashCoupon and vIsUseCouponWebOrder are three separate flags.
    ''' Opposing values, such as True here and True on vIsUseCashCoupon, can be stored together.
    ''' </summary>
    Public Property vDoNotUseCouponAmount() As Boolean
        Get
            Return Me.doNotUseCouponAmount
        End Get
        Set(ByVal value As Boolean)
            Me.doNotUseCouponAmount = value
        End Set
    End Property
    ''' <summary>
    ''' The printing version is an Integer with no range check, so 0 or a negative number is stored
    ''' as given.
    ''' </summary>
    Public Property vIntTipSuggetionPrintingVerisionForReceipt() As Integer
        Get
            Return Me.IntTipSuggetionPrintingVerisionForReceipt
        End Get
        Set(ByVal value As Integer)
            Me.IntTipSuggetionPrintingVerisionForReceipt = value
        End Set
    End Property
    Public Property vEnableAutoSignInForTimeCard() As Boolean
        Get
            Return Me.enableAutoSignInForTimeCard
        End Get
        Set(ByVal value As Boolean)
            Me.enableAutoSignInForTimeCard = value
        End Set
    End Property
    ''' <summary>
    ''' The quick discount button flag and the values in vQuickDiscountTypeStrDiscount,
    ''' vQuickDiscountTypeMethod and vQuickDiscountType are written one at a time. A reader between
    ''' writes can see the flag True alongside values from an older setting.
    ''' </summary>
    Public Property vIsUseQuickDiscountTypeButton() As Boolean
        Get
            Return Me.isUseQuickDiscountTypeButton
        End Get
        Set(ByVal value As Boolean)
            Me.isUseQuickDiscountTypeButton = value
        End Set
    End Property
    ''' <summary>
    ''' This is also plain text, stored separately from vQuickDiscountTypeMethod and
    ''' vQuickDiscountType. Setting one of the three never updates the others.
    ''' </summary>
    Public Property vQuickDiscountTypeStrDiscount() As String
        Get
            Return Me.quickDiscountTypeStrDiscount
        End Get
        Set(ByVal value As String)
            Me.quickDiscountTypeStrDiscount = value
        End Set
    End Property
    Public Property vQuickDiscountTypeMethod() As Integer
        Get
            Return Me.quickDiscountTypeMethod
        End Get
        Set(ByVal value As Integer)
            Me.quickDiscountTypeMethod = value
        End Set
    End Property
    Public Property vQuickDiscountType() As Integer
        Get
            Return Me.quickDiscountType
        End Get
        Set(ByVal value As Integer)
            Me.quickDiscountType = value
        End Set
    End Property
    ''' <summary>
    ''' The whole DateTime is stored, including its date part. Nothing here reduces it to TimeOfDay,
    ''' so a reader that cares only about the clock time must take that part itself.
    ''' </summary>
    Public Property vAutoDailyReportTime() As DateTime
        Get
            Return Me.autoDailyReportTime
        End Get
        Set(ByVal value As DateTime)
            Me.autoDailyReportTime = value
        End Set
    End Property
    ''' <summary>
    ''' vIsUseAutoDailyReport and vAutoDailyReportTime are separate fields. Setting the time does
    ''' not turn the report on.
    ''' </summary>
    Public Property vIsUseAutoDailyReport() As Boolean
        Get
            Return Me.isUseAutoDailyReport
        End Get
        Set(ByVal value As Boolean)
            Me.isUseAutoDailyReport = value
        End Set
    End Property
    Public Property vIsUseRealTimeGetData() As Boolean
        Get
            Return Me.isUseRealTimeGetData
        End Get
        Set(ByVal value As Boolean)
            Me.isUseRealTimeGetData = value
        End Set
    End Property
    ''' <summary>
    ''' vTypeStoreApp is an Integer code like the other type properties, and no enum is enforced on
    ''' it.
    ''' </summary>
    Public Property vTypeStoreApp() As Integer
        Get
            Return Me.typeStoreApp
        End Get
        Set(ByVal value As Integer)
            Me.typeStoreApp = value
        End Set
    End Property
    Public Property vSendToFriendMsg() As String
        Get
            Return Me.sendToFriendMsg
        End Get
        Set(ByVal value As String)
            Me.sendToFriendMsg = value
        End Set
    End Property
    ''' <summary>
    ''' The day count is an Integer, so a fractional number of days cannot be stored. Zero and
    ''' negative counts are accepted.
    ''' </summary>
    Public Property vNDayExpireForCustomerSelfScanQRCodeRewardPoint() As Integer
        Get
            Return Me.nDayExpireForCustomerSelfScanQRCodeRewardPoint
        End Get
        Set(ByVal value As Integer)
            Me.nDayExpireForCustomerSelfScanQRCodeRewardPoint = value
        End Set
    End Property
    Public Property vIsPrintRewardPointOnReceipt() As Boolean
        Get
            Return Me.isPrintRewardPointOnReceipt
        End Get
        Set(ByVal value As Boolean)
            Me.isPrintRewardPointOnReceipt = value
        End Set
    End Property
    Public Property vIsShowNetTotalInDeliveryReport() As Boolean
        Get
            Return Me.isShowNetTotalInDeliveryReport
        End Get
        Set(ByVal value As Boolean)
            Me.isShowNetTotalInDeliveryReport = value
        End Set
    End Property
    ''' <summary>
    ''' The website string is not validated as a URI and may be Nothing or empty.
    ''' </summary>
    Public Property vStoreWebsite() As String
        Get
            Return Me.storeWebsite
        End Get
        Set(ByVal value As String)
            Me.storeWebsite = value
        End Set
    End Property
    ''' <summary>
    ''' vTypeRewardPointHostService and vTypeGiftCardHostService are separate codes, so one object
    ''' can hold different values for the two.
    ''' </summary>
    Public Property vTypeRewardPointHostService() As Integer
        Get
            Return Me.typeRewardPointHostService
        End Get
        Set(ByVal value As Integer)
            Me.typeRewardPointHostService = value
        End Set
    End Property
    Public Property vHeroHostServiceWebApiUri() As String
        Get
            Return Me.heroHostServiceWebApiUri
        End Get
        Set(ByVal value As String)
            Me.heroHostServiceWebApiUri = value
        End Set
    End Property
    Public Property vHeroHostServiceClientID() As String
        Get
            Return Me.heroHostServiceClientID
        End Get
        Set(ByVal value As String)
            Me.heroHostServiceClientID = value
        End Set
    End Property
    ''' <summary>
    ''' The field name spells Hostservice with a lower-case s. VB names are case-insensitive, so
    ''' this is the same identifier as a HostService spelling would be.
    ''' </summary>
    Public Property vHeroHostserviceClientSecret() As String
        Get
            Return Me.heroHostserviceClientSecret
        End Get
        Set(ByVal value As String)
            Me.heroHostserviceClientSecret = value
        End Set
    End Property
    Public Property vIsUseCustomerSelfScanForGettingRewardPoint() As Boolean
        Get
            Return Me.isUseCustomerSelfScanForGettingRewardPoint
        End Get
        Set(ByVal value As Boolean)
            Me.isUseCustomerSelfScanForGettingRewardPoint = value
        End Set
    End Property
    ''' <summary>
    ''' This flag and vIsUseCustomerSelfScanForGettingRewardPoint are independent, so this one can
    ''' be True while self scan is off.
    ''' </summary>
    Public Property vIsOnlyPrintQRCodeRewardPointAfterPaid() As Boolean
        Get
            Return Me.isOnlyPrintQRCodeRewardPointAfterPaid
        End Get
        Set(ByVal value As Boolean)
            Me.isOnlyPrintQRCodeRewardPointAfterPaid = value
        End Set
    End Property
    ''' <summary>
    ''' The store app client ID and secret are two fields written separately, like the
    ''' vHeroHostService client pair above. Changing one leaves the other as it was.
    ''' </summary>
    Public Property vStoreAppClientID() As String
        Get
            Return Me.storeAppClientID
        End Get
        Set(ByVal value As String)
            Me.storeAppClientID = value
        End Set
    End Property
    Public Property vStoreAppClientSecret() As String
        Get
            Return Me.storeAppClientSecret
        End Get
        Set(ByVal value As String)
            Me.storeAppClientSecret = value
        End Set
    End Property
    ''' <summary>
    ''' The multi-location flag has no effect on vLatitude and vLongitude, which hold a single
    ''' coordinate pair per object.
    ''' </summary>
    Public Property vIsUseMutliStoreLocation() As Boolean
        Get
            Return Me.isUseMutliStoreLocation
        End Get
        Set(ByVal value As Boolean)
            Me.isUseMutliStoreLocation = value
        End Set
    End Property
    ''' <summary>
    ''' VB names are case-insensitive, so a property named Latitude would clash with this field. The
    ''' v prefix on every property keeps each field and property pair apart, and dropping it would
    ''' stop the class from compiling.
    ''' </summary>
    Public Property vLatitude() As Double
        Get
            ' There is no range check, so a latitude of 200 is stored even though valid latitudes
            ' lie between -90 and 90. A swapped pair is also accepted without complaint.
            Return Me.Latitude
        End Get
        Set(ByVal value As Double)
            Me.Latitude = value
        End Set
    End Property
    Public Property vLongitude() As Double
        Get
            Return Me.Longitude
        End Get
        Set(ByVal value As Double)
            ' Setting only one coordinate leaves the other at its previous value, so an update to
            ' a new position must write both vLatitude and vLongitude.
            Me.Longitude = value
        End Set
    End Property

End Class

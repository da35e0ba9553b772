Partial Public Class storeInfo

    ''' <summary>
    ''' Every v-prefixed property in this class is a plain pass-through to its backing field. None
    ''' of them validates, trims, range-checks or raises a change event, so zero, negative, empty or
    ''' Nothing values are stored exactly as given. Any limits on counts, minutes, rates or days
    ''' have to be enforced by the callers.
    ''' </summary>
    Public Property vToGoOrderTypeDisc() As String
        Get
            ' The getter returns toGoOrderTypeDisc exactly as last assigned, so a reader gets
            ' Nothing back if Nothing was set. The Stay and PickUp description properties below
            ' each keep their own field, and writing one of them never changes the others.
            Return toGoOrderTypeDisc
        End Get
        Set(ByVal value As String)
            toGoOrderTypeDisc = value
        End Set
    End Property

    ''' <summary>
    ''' Holds the description text for the Stay order type on stayOrderTypeDisc. It is read and
    ''' written on its own, with no link to the ToGo or PickUp description strings.
    ''' </summary>
    Public Property vStayOrderTypeDisc() As String
        Get
            Return stayOrderTypeDisc
        End Get
        Set(ByVal value As String)
            stayOrderTypeDisc = value
        End Set
    End Property

    ''' <summary>
    ''' Holds the PickUp description on pickUpOrderTypeDisc. As with the other description strings,
    ''' no trimming is applied, so leading or trailing spaces in the assigned text stay part of the
    ''' stored value.
    ''' </summary>
    Public Property vPickUpOrderTypeDisc() As String
        Get
            Return pickUpOrderTypeDisc
        End Get
        Set(ByVal value As String)
            pickUpOrderTypeDisc = value
        End Set
    End Property

    ''' <summary>
    ''' A store-wide Boolean kept in use12ButtonFoodType. Being a Boolean, it has only two states,
    ''' so code that reads it never has to handle an unset or third value.
    ''' </summary>
    Public Property vUse12ButtonFoodType() As Boolean
        Get
            Return use12ButtonFoodType
        End Get
        Set(ByVal value As Boolean)
            use12ButtonFoodType = value
        End Set
    End Property

    ''' <summary>
    ''' The colour is kept as a String, not as a colour type, so any text is accepted. Turning it
    ''' into a real colour, and handling text that does not parse, is left to whatever reads it, as
    ''' with vTableForeColor and vNoOrderTableColor further down.
    ''' </summary>
    Public Property vSystemBackGroundColor() As String
        Get
            Return systemBackGroundColor
        End Get
        Set(ByVal value As String)
            systemBackGroundColor = value
        End Set
    End Property

    ''' <summary>
    ''' Only a flag is stored here. The fee amount itself lives in vDeliveryFee, and these accessors
    ''' do no tax arithmetic, so the flag takes effect only where other code reads both values
    ''' together.
    ''' </summary>
    Public Property vDoNotIncludedTaxForDeliveryFee() As Boolean
        Get
            Return doNotIncludedTaxForDeliveryFee
        End Get
        Set(ByVal value As Boolean)
            doNotIncludedTaxForDeliveryFee = value
        End Set
    End Property

    ''' <summary>
    ''' Image use is switched separately for the POS and for web orders. Each flag has its own
    ''' field, so turning one off leaves the other as it was.
    ''' </summary>
    Public Property vDoNotUseImageForPos() As Boolean
        Get
            Return doNotUseImageForPos
        End Get
        Set(ByVal value As Boolean)
            doNotUseImageForPos = value
        End Set
    End Property

    ''' <summary>
    ''' Web-order image flag on doNotUseImageForWebOrder, set independently of vDoNotUseImageForPos.
    ''' </summary>
    Public Property vDoNotUseImageForWebOrder() As Boolean
        Get
            Return doNotUseImageForWebOrder
        End Get
        Set(ByVal value As Boolean)
            doNotUseImageForWebOrder = value
        End Set
    End Property

    ''' <summary>
    ''' Reads and writes isSkipMostPassword directly. Any effect on password prompts comes from code
    ''' that reads this flag, not from the accessor itself.
    ''' </summary>
    Public Property vIsSkipMostPassword() As Boolean
        Get
            Return isSkipMostPassword
        End Get
        Set(ByVal value As Boolean)
            isSkipMostPassword = value
        End Set
    End Property

    ''' <summary>
    ''' Kept in useKitchenDisplay with no link to the per-order-type kitchen printing flags, so
    ''' turning on the display does not turn off any of the vIs...PrintKitchen settings.
    ''' </summary>
    Public Property vUseKitchenDisplay() As Boolean
        Get
            Return useKitchenDisplay
        End Get
        Set(ByVal value As Boolean)
            useKitchenDisplay = value
        End Set
    End Property

    ''' <summary>
    ''' Stored on isGroupByDish, independent of vIsPrintSingleDish. Both can be True at once, since
    ''' neither setter checks the other.
    ''' </summary>
    Public Property vIsGroupByDish() As Boolean
        Get
            Return isGroupByDish
        End Get
        Set(ByVal value As Boolean)
            isGroupByDish = value
        End Set
    End Property

    ''' <summary>
    ''' vChargeItProSourceKey, vChargeItProPin and vChargeItProEFormLink are three independent
    ''' String fields. None of their setters trims, masks or checks the format of the text they
    ''' receive.
    ''' </summary>
    Public Property vChargeItProSourceKey() As String
        Get
            Return chargeItProSourceKey
        End Get
        Set(ByVal value As String)
            chargeItProSourceKey = value
        End Set
    End Property

    ''' <summary>
    ''' The getter hands back chargeItProPin exactly as stored, without masking, so anything that
    ''' displays or logs this property shows the full value.
    ''' </summary>
    Public Property vChargeItProPin() As String
        Get
            Return chargeItProPin
        End Get
        Set(ByVal value As String)
            chargeItProPin = value
        End Set
    End Property

    ''' <summary>
    ''' FAQ text stored as a single String. Line breaks and markup inside the text are kept as
    ''' given, and no length limit is applied.
    ''' </summary>
    Public Property vWebOrderFAQ() As String
        Get
            Return webOrderFAQ
        End Get
        Set(ByVal value As String)
            webOrderFAQ = value
        End Set
    End Property

    ''' <summary>
    ''' The form link is stored as plain text, and the setter does not check that it forms a valid
    ''' URL.
    ''' </summary>
    Public Property vChargeItProEFormLink() As String
        Get
            Return chargeItProEFormLink
        End Get
        Set(ByVal value As String)
            chargeItProEFormLink = value
        End Set
    End Property

    ''' <summary>
    ''' vkeepNDayForOrderCC starts with a lowercase "vk", unlike its web-order twin below. VB
    ''' identifiers are case-insensitive, so callers may write it as vKeepNDayForOrderCC and reach
    ''' the same property.
    ''' </summary>
    Public Property vkeepNDayForOrderCC() As Integer
        Get
            Return keepNDayForOrderCC
        End Get
        Set(ByVal value As Integer)
            keepNDayForOrderCC = value
        End Set
    End Property

    ''' <summary>
    ''' Day count for web orders, kept on keepNDayForWebOrderCC apart from the count for ordinary
    ''' orders. Setting one leaves the other untouched.
    ''' </summary>
    Public Property vKeepNDayForWebOrderCC() As Integer
        Get
            Return keepNDayForWebOrderCC
        End Get
        Set(ByVal value As Integer)
            keepNDayForWebOrderCC = value
        End Set
    End Property

    ''' <summary>
    ''' Kept on isDisableSelectTimeForWebOrder with no link to vWebOrderOpenTime or
    ''' vWebOrderCloseTime.
    ''' </summary>
    Public Property vIsDisableSelectTimeForWebOrder() As Boolean
        Get
            Return isDisableSelectTimeForWebOrder
        End Get
        Set(ByVal value As Boolean)
            isDisableSelectTimeForWebOrder = value
        End Set
    End Property

    ''' <summary>
    ''' Flag for the brief form of the customer order history print, held separately from
    ''' vIsPrintBriefReceipt.
    ''' </summary>
    Public Property vIsPrintBriefCustomerOrderHistory() As Boolean
        Get
            Return isPrintBriefCustomerOrderHistory
        End Get
        Set(ByVal value As Boolean)
            isPrintBriefCustomerOrderHistory = value
        End Set
    End Property

    ''' <summary>
    ''' Stored on doNotPrintStoreInfo. The address builders getStoreAddress and getStoreMapAddress
    ''' do not read this flag, so they still return the full address when it is True.
    ''' </summary>
    Public Property vDoNotPrintStoreInfo() As Boolean
        Get
            Return doNotPrintStoreInfo
        End Get
        Set(ByVal value As Boolean)
            doNotPrintStoreInfo = value
        End Set
    End Property

    ''' <summary>
    ''' Kitchen-receipt address flag, independent of vOnlyShowAddressForDelivery. Both flags can be
    ''' set together.
    ''' </summary>
    Public Property vIsShowAddressInKitchenReceipt() As Boolean
        Get
            Return isShowAddressInKitchenReceipt
        End Get
        Set(ByVal value As Boolean)
            isShowAddressInKitchenReceipt = value
        End Set
    End Property

    ''' <summary>
    ''' Held as an Integer, so only whole numbers are kept. This differs from the minute-based
    ''' settings such as vNMinuteCheckWebOrder and vNumOfMinsForScreenSaver, which are Doubles and
    ''' accept fractions.
    ''' </summary>
    Public Property vNSecondExitingPayment() As Integer
        Get
            Return nSecondExitingPayment
        End Get
        Set(ByVal value As Integer)
            nSecondExitingPayment = value
        End Set
    End Property

    ''' <summary>
    ''' Merchant identifier kept as a String, so leading zeros and letters are preserved exactly as
    ''' assigned.
    ''' </summary>
    Public Property vMerchantID() As String
        Get
            Return merchantID
        End Get
        Set(ByVal value As String)
            merchantID = value
        End Set
    End Property

    ''' <summary>
    ''' Free-text note stored unchanged, including any line breaks it contains.
    ''' </summary>
    Public Property vCreditCardNoteOnReceipt() As String
        Get
            Return creditCardNoteOnReceipt
        End Get
        Set(ByVal value As String)
            creditCardNoteOnReceipt = value
        End Set
    End Property

    ''' <summary>
    ''' Stored on chargeProSetupString, apart from vChargeProPorts, vChargeProMachineNameOrIP and
    ''' vChargeServerID. None of these setters builds or updates the others.
    ''' </summary>
    Public Property vChargeProSetupString() As String
        Get
            Return chargeProSetupString
        End Get
        Set(ByVal value As String)
            chargeProSetupString = value
        End Set
    End Property

    ''' <summary>
    ''' Dine-in detail flag on doNotShowDetailForDineInBeforeEnterOrder, not tied to
    ''' vDoNotShowOrderTypeDineIn.
    ''' </summary>
    Public Property vDoNotShowDetailForDineInBeforeEnterOrder() As Boolean
        Get
            Return doNotShowDetailForDineInBeforeEnterOrder
        End Get
        Set(ByVal value As Boolean)
            doNotShowDetailForDineInBeforeEnterOrder = value
        End Set
    End Property

    ''' <summary>
    ''' Each order type has its own hide flag. Setting all six to True is accepted here, since
    ''' nothing in this class requires at least one order type to stay visible.
    ''' </summary>
    Public Property vDoNotShowOrderTypeDelivery() As Boolean
        Get
            ' The getter returns only the Delivery hide flag. Working out whether any order type
            ' remains visible means reading every hide flag in this group.
            Return doNotShowOrderTypeDelivery
        End Get
        Set(ByVal value As Boolean)
            doNotShowOrderTypeDelivery = value
        End Set
    End Property

    ''' <summary>
    ''' PickUp hide flag on doNotShowOrderTypePickUp. It has no link to vDoNotShowOrderTypeDelivery,
    ''' even though both concern off-site orders.
    ''' </summary>
    Public Property vDoNotShowOrderTypePickUp() As Boolean
        Get
            Return doNotShowOrderTypePickUp
        End Get
        Set(ByVal value As Boolean)
            doNotShowOrderTypePickUp = value
        End Set
    End Property

    Public Property vDoNotShowOrderTypeStay() As Boolean
        Get
            Return doNotShowOrderTypeStay
        End Get
        Set(ByVal value As Boolean)
            doNotShowOrderTypeStay = value
        End Set
    End Property

    Public Property vDoNotShowOrderTypeToGo() As Boolean
        Get
            Return doNotShowOrderTypeToGo
        End Get
        Set(ByVal value As Boolean)
            doNotShowOrderTypeToGo = value
        End Set
    End Property

    Public Property vDoNotShowOrderTypeDineIn() As Boolean
        Get
            Return doNotShowOrderTypeDineIn
        End Get
        Set(ByVal value As Boolean)
            doNotShowOrderTypeDineIn = value
        End Set
    End Property

    Public Property vDoNotShowOrderTypeBar() As Boolean
        Get
            Return doNotShowOrderTypeBar
        End Get
        Set(ByVal value As Boolean)
            doNotShowOrderTypeBar = value
        End Set
    End Property

    ''' <summary>
    ''' Copy count for the runner receipt. It is kept apart from vNumOfPrintingForPackingReceipt and
    ''' vNumOfReceipt, and the three counts can each hold a different value.
    ''' </summary>
    Public Property vNumOfPrintingForRunnerReceipt() As Integer
        Get
            Return numOfPrintingForRunnerReceipt
        End Get
        Set(ByVal value As Integer)
            numOfPrintingForRunnerReceipt = value
        End Set
    End Property

    ''' <summary>
    ''' Packing-receipt copy count on numOfPrintingForPackingReceipt. Its value is not affected by
    ''' the vIs...PrintPacking flags.
    ''' </summary>
    Public Property vNumOfPrintingForPackingReceipt() As Integer
        Get
            Return numOfPrintingForPackingReceipt
        End Get
        Set(ByVal value As Integer)
            numOfPrintingForPackingReceipt = value
        End Set
    End Property

    ''' <summary>
    ''' Kitchen-receipt price flag, separate from vIsShowAddressInKitchenReceipt and from the
    ''' kitchen printing flags.
    ''' </summary>
    Public Property vDoNotPrintPriceForKitchenReceipt() As Boolean
        Get
            Return doNotPrintPriceForKitchenReceipt
        End Get
        Set(ByVal value As Boolean)
            doNotPrintPriceForKitchenReceipt = value
        End Set
    End Property

    ''' <summary>
    ''' The after-pay send-to-kitchen flags come one per order type: ToGo, PickUp, Delivery, Bar,
    ''' Dine and Stay. Each is stored on its own field with no link between them.
    ''' </summary>
    Public Property vTogoAfterPaySendKitchen() As Boolean
        Get
            Return togoAfterPaySendKitchen
        End Get
        Set(ByVal value As Boolean)
            togoAfterPaySendKitchen = value
        End Set
    End Property

    Public Property vPickUpAfterPaySendKitchen() As Boolean
        Get
            Return pickUpAfterPaySendKitchen
        End Get
        Set(ByVal value As Boolean)
            pickUpAfterPaySendKitchen = value
        End Set
    End Property

    Public Property vDeliveryAfterPaySendKitchen() As Boolean
        Get
            Return deliveryAfterPaySendKitchen
        End Get
        Set(ByVal value As Boolean)
            deliveryAfterPaySendKitchen = value
        End Set
    End Property

    Public Property vBarAfterPaySendKitchen() As Boolean
        Get
            Return barAfterPaySendKitchen
        End Get
        Set(ByVal value As Boolean)
            barAfterPaySendKitchen = value
        End Set
    End Property

    Public Property vDineAfterPaySendKitchen() As Boolean
        Get
            Return dineAfterPaySendKitchen
        End Get
        Set(ByVal value As Boolean)
            dineAfterPaySendKitchen = value
        End Set
    End Property

    Public Property vStayAfterPaySendKitchen() As Boolean
        Get
            Return stayAfterPaySendKitchen
        End Get
        Set(ByVal value As Boolean)
            stayAfterPaySendKitchen = value
        End Set
    End Property

    ''' <summary>
    ''' The cash option for web orders sits beside the card flags that follow (Visa, Master,
    ''' Discover, other and Amex). Each is independent, so all of them can be False at the same
    ''' time.
    ''' </summary>
    Public Property vWebOrderCash() As Boolean
        Get
            Return webOrderCash
        End Get
        Set(ByVal value As Boolean)
            webOrderCash = value
        End Set
    End Property

    ''' <summary>
    ''' Kept as a bare Integer. This class attaches no meaning to any number, so any Integer is
    ''' stored, and the mapping from values to methods lives with the code that reads it.
    ''' vWebOrderMethod works the same way.
    ''' </summary>
    Public Property vCreditCardMethod() As Integer
        Get
            Return creditCardMethod
        End Get
        Set(ByVal value As Integer)
            creditCardMethod = value
        End Set
    End Property


    ''' <summary>
    ''' Directions text stored as given, with no link to the address fields used by getStoreAddress.
    ''' </summary>
    Public Property vDirection() As String
        Get
            Return direction
        End Get
        Set(ByVal value As String)
            direction = value
        End Set
    End Property

    Public Property vAboutUs() As String
        Get
            Return aboutUs
        End Get
        Set(ByVal value As String)
            aboutUs = value
        End Set
    End Property

    ''' <summary>
    ''' The email address is kept as a String, and the setter does not check its format. The
    ''' separate mail server settings live in vMyMailInfo.
    ''' </summary>
    Public Property vEmail() As String
        Get
            Return email
        End Get
        Set(ByVal value As String)
            email = value
        End Set
    End Property


    ''' <summary>
    ''' A single store-wide flag. It applies to whichever of the per-order-type tip suggestion flags
    ''' below are switched on.
    ''' </summary>
    Public Property vTipSuggestionIncludeTax() As Boolean
        Get
            Return tipSuggestionIncludeTax
        End Get
        Set(ByVal value As Boolean)
            tipSuggestionIncludeTax = value
        End Set
    End Property

    ''' <summary>
    ''' Tip suggestion is switched on per order type by these six flags. vTipSuggestionIncludeTax
    ''' and vTipSuggestionText are single store-wide values shared by all order types.
    ''' </summary>
    Public Property vPickUpTipSuggestion() As Boolean
        Get
            Return pickUpTipSuggestion
        End Get
        Set(ByVal value As Boolean)
            pickUpTipSuggestion = value
        End Set
    End Property

    Public Property vStayTipSuggestion() As Boolean
        Get
            Return stayTipSuggestion
        End Get
        Set(ByVal value As Boolean)
            stayTipSuggestion = value
        End Set
    End Property

    Public Property vToGoTipSuggestion() As Boolean
        Get
            Return toGoTipSuggestion
        End Get
        Set(ByVal value As Boolean)
            toGoTipSuggestion = value
        End Set
    End Property

    Public Property vBarTipSuggestion() As Boolean
        Get
            Return barTipSuggestion
        End Get
        Set(ByVal value As Boolean)
            barTipSuggestion = value
        End Set
    End Property

    Public Property vDineInTipSuggestion() As Boolean
        Get
            Return dineInTipSuggestion
        End Get
        Set(ByVal value As Boolean)
            dineInTipSuggestion = value
        End Set
    End Property

    Public Property vDeliveryTipSuggestion() As Boolean
        Get
            Return deliveryTipSuggestion
        End Get
        Set(ByVal value As Boolean)
            deliveryTipSuggestion = value
        End Set
    End Property

    ''' <summary>
    ''' A single suggestion text shared by all order types. Changing it affects every order type
    ''' whose tip suggestion flag is True.
    ''' </summary>
    Public Property vTipSuggestionText() As String
        Get
            Return tipSuggestionText
        End Get
        Set(ByVal value As String)
            tipSuggestionText = value
        End Set
    End Property

    ''' <summary>
    ''' Table text colour stored as a String, the same way as vNoOrderTableColor and
    ''' vSystemBackGroundColor.
    ''' </summary>
    Public Property vTableForeColor() As String
        Get
            Return tableForeColor
        End Get
        Set(ByVal value As String)
            tableForeColor = value
        End Set
    End Property

    ''' <summary>
    ''' A Double minimum for web-order delivery, so fractional amounts such as 12.5 are kept. Zero
    ''' is stored as-is, and this accessor does not treat it specially.
    ''' </summary>
    Public Property vMiniWebOrderForDelivery() As Double
        Get
            Return miniWebOrderForDelivery
        End Get
        Set(ByVal value As Double)
            miniWebOrderForDelivery = value
        End Set
    End Property

    ''' <summary>
    ''' The Visa flag for web orders. Like each card flag that follows, it is a separate field that
    ''' can be switched without affecting the others.
    ''' </summary>
    Public Property vWebOrderVisa() As Boolean
        Get
            Return webOrderVisa
        End Get
        Set(ByVal value As Boolean)
            webOrderVisa = value
        End Set
    End Property

    Public Property vWebOrderMaster() As Boolean
        Get
            Return webOrderMaster
        End Get
        Set(ByVal value As Boolean)
            webOrderMaster = value
        End Set
    End Property

    Public Property vWebOrderDiscover() As Boolean
        Get
            Return webOrderDiscover
        End Get
        Set(ByVal value As Boolean)
            webOrderDiscover = value
        End Set
    End Property

    ''' <summary>
    ''' Flag for cards other than the named brands, kept on webOrderOtherCreditCard. Setting it does
    ''' not change any named-brand flag.
    ''' </summary>
    Public Property vWebOrderOtherCreditCard() As Boolean
        Get
            Return webOrderOtherCreditCard
        End Get
        Set(ByVal value As Boolean)
            webOrderOtherCreditCard = value
        End Set
    End Property

    Public Property vWebOrderAmex() As Boolean
        Get
            Return webOrderAmex
        End Get
        Set(ByVal value As Boolean)
            webOrderAmex = value
        End Set
    End Property

    ''' <summary>
    ''' Logo width and height are independent Integers. Nothing ties one to the other, so changing
    ''' only the width can distort the logo's proportions wherever both are applied together.
    ''' </summary>
    Public Property vLogoWidth() As Integer
        Get
            Return logoWidth
        End Get
        Set(ByVal value As Integer)
            logoWidth = value
        End Set
    End Property

    Public Property vLogoHeight() As Integer
        Get
            Return logoHeight
        End Get
        Set(ByVal value As Integer)
            logoHeight = value
        End Set
    End Property

    ''' <summary>
    ''' The backing field is rstlogoName. Because VB is case-insensitive, that name would also match
    ''' any other spelling of it that differs only in letter case.
    ''' </summary>
    Public Property vRstLogoName() As String
        Get
            Return rstlogoName
        End Get
        Set(ByVal value As String)
            rstlogoName = value
        End Set
    End Property

    ''' <summary>
    ''' Kept apart from vWebOrderOpenTime and vWebOrderCloseTime. The setters for those times do not
    ''' set or clear this flag based on how the times compare.
    ''' </summary>
    Public Property vWebOrderCloseTimeNextDay() As Boolean
        Get
            Return webOrderCloseTimeNextDay
        End Get
        Set(ByVal value As Boolean)
            webOrderCloseTimeNextDay = value
        End Set
    End Property

    ''' <summary>
    ''' The sqlSettingInfo objects for web orders come in three kinds (menu, order and remote), and
    ''' each has its own field. Each also has a string form further down that is stored separately.
    ''' </summary>
    Public Property vWebOrderMenuSqlInfo() As sqlSettingInfo
        Get
            Return webOrderMenuSqlInfo
        End Get
        Set(ByVal value As sqlSettingInfo)
            webOrderMenuSqlInfo = value
        End Set
    End Property

    Public Property vWebOrderSqlInfo() As sqlSettingInfo
        Get
            Return webOrderSqlInfo
        End Get
        Set(ByVal value As sqlSettingInfo)
            webOrderSqlInfo = value
        End Set
    End Property

    Public Property vWebOrderRemoteSqlInfo() As sqlSettingInfo
        Get
            Return webOrderRemoteSqlInfo
        End Get
        Set(ByVal value As sqlSettingInfo)
            webOrderRemoteSqlInfo = value
        End Set
    End Property

    ''' <summary>
    ''' DateTime is a value type, so the getter returns a copy. Changing the value a caller gets
    ''' back leaves webOrderOpenTime unchanged until the setter is used.
    ''' </summary>
    Public Property vWebOrderOpenTime() As DateTime
        Get
            Return webOrderOpenTime
        End Get
        Set(ByVal value As DateTime)
            webOrderOpenTime = value
        End Set
    End Property

    ''' <summary>
    ''' The setter does not compare this value with vWebOrderOpenTime. A close time earlier than the
    ''' open time is stored exactly as given.
    ''' </summary>
    Public Property vWebOrderCloseTime() As DateTime
        Get
            Return webOrderCloseTime
        End Get
        Set(ByVal value As DateTime)
            webOrderCloseTime = value
        End Set
    End Property

    ''' <summary>
    ''' Flag on isRealTimeWebOrderPayment, independent of the card and cash flags for web orders.
    ''' </summary>
    Public Property vIsRealTimeWebOrderPayment() As Boolean
        Get
            Return isRealTimeWebOrderPayment
        End Get
        Set(ByVal value As Boolean)
            isRealTimeWebOrderPayment = value
        End Set
    End Property

    Public Property vIsPrintWebOrderReceiptOnly() As Boolean
        Get
            Return isPrintWebOrderReceiptOnly
        End Get
        Set(ByVal value As Boolean)
            isPrintWebOrderReceiptOnly = value
        End Set
    End Property

    ''' <summary>
    ''' Auto-send flag for web orders, kept apart from the per-order-type after-pay send-to-kitchen
    ''' flags.
    ''' </summary>
    Public Property vIsAutoSendToKitchenWebOrder() As Boolean
        Get
            Return isAutoSendToKitchenWebOrder
        End Get
        Set(ByVal value As Boolean)
            isAutoSendToKitchenWebOrder = value
        End Set
    End Property

    ''' <summary>
    ''' A Double, so fractional minutes are kept: 0.5 stays 0.5 rather than being rounded to a whole
    ''' minute.
    ''' </summary>
    Public Property vNMinuteCheckWebOrder() As Double
        Get
            Return nMinuteCheckWebOrder
        End Get
        Set(ByVal value As Double)
            nMinuteCheckWebOrder = value
        End Set
    End Property

    ''' <summary>
    ''' An Integer with no mapping defined here, like vCreditCardMethod. Any whole number is stored.
    ''' </summary>
    Public Property vWebOrderMethod() As Integer
        Get
            Return webOrderMethod
        End Get
        Set(ByVal value As Integer)
            webOrderMethod = value
        End Set
    End Property

    ''' <summary>
    ''' This string and vWebOrderMenuSqlInfo are separate fields. Setting one does not update the
    ''' other, so a caller that changes one form has to keep the other in step itself.
    ''' </summary>
    Public Property vStrWebOrderMenuSqlInfo() As String
        Get
            Return strWebOrderMenuSqlInfo
        End Get
        Set(ByVal value As String)
            strWebOrderMenuSqlInfo = value
        End Set
    End Property

    ''' <summary>
    ''' Stored apart from vWebOrderSqlInfo. Neither setter touches the other field.
    ''' </summary>
    Public Property vStrWebOrderSqlInfo() As String
        Get
            Return strWebOrderSqlInfo
        End Get
        Set(ByVal value As String)
            strWebOrderSqlInfo = value
        End Set
    End Property

    ''' <summary>
    ''' Stored apart from vWebOrderRemoteSqlInfo. Neither setter touches the other field.
    ''' </summary>
    Public Property vStrWebOrderRemoteSqlInfo() As String
        Get
            Return strWebOrderRemoteSqlInfo
        End Get
        Set(ByVal value As String)
            strWebOrderRemoteSqlInfo = value
        End Set
    End Property

    ''' <summary>
    ''' The three print colour flags (With, Request and Ingredia) each have their own field. All,
    ''' some or none of them can be True.
    ''' </summary>
    Public Property vIsPrintColorForWith() As Boolean
        Get
            Return isPrintColorForWith
        End Get
        Set(ByVal value As Boolean)
            isPrintColorForWith = value
        End Set
    End Property

    Public Property vIsPrintColorForRequest() As Boolean
        Get
            Return isPrintColorForRequest
        End Get
        Set(ByVal value As Boolean)
            isPrintColorForRequest = value
        End Set
    End Property

    Public Property vIsPrintColorForIngredia() As Boolean
        Get
            Return isPrintColorForIngredia
        End Get
        Set(ByVal value As Boolean)
            isPrintColorForIngredia = value
        End Set
    End Property

    ''' <summary>
    ''' Last sync time as a DateTime. The getter returns a copy of the stored value, and nothing
    ''' here updates it automatically, so it changes only when a caller sets it.
    ''' </summary>
    Public Property vLastSynTime() As DateTime
        Get
            Return lastSynTime
        End Get
        Set(ByVal value As DateTime)
            lastSynTime = value
        End Set
    End Property

    ''' <summary>
    ''' Site key and site code are two separate Strings. Neither setter derives or checks the other.
    ''' </summary>
    Public Property vCmsSiteKey() As String
        Get
            Return cmsSiteKey
        End Get
        Set(ByVal value As String)
            cmsSiteKey = value
        End Set
    End Property

    Public Property vCmsSiteCode() As String
        Get
            Return cmsSiteCode
        End Get
        Set(ByVal value As String)
            cmsSiteCode = value
        End Set
    End Property

    ''' <summary>
    ''' The backing field is CMSSqlInfo, in capitals, unlike the camel-case fields of its
    ''' neighbours. The gift and reward sqlSettingInfo objects below follow the same pass-through
    ''' pattern.
    ''' </summary>
    Public Property vCMSSqlInfo() As sqlSettingInfo
        Get
            Return CMSSqlInfo
        End Get
        Set(ByVal value As sqlSettingInfo)
            CMSSqlInfo = value
        End Set
    End Property

    Public Property vGiftSqlInfo() As sqlSettingInfo
        Get
            Return giftSqlInfo
        End Get
        Set(ByVal value As sqlSettingInfo)
            giftSqlInfo = value
        End Set
    End Property

    Public Property vRewardSqlInfo() As sqlSettingInfo
        Get
            Return rewardSqlInfo
        End Get
        Set(ByVal value As sqlSettingInfo)
            rewardSqlInfo = value
        End Set
    End Property

    ''' <summary>
    ''' This string and vCMSSqlInfo are separate fields. Neither setter updates the other.
    ''' </summary>
    Public Property vSqlSettingForCMS() As String
        Get
            Return sqlSettingForCMS
        End Get
        Set(ByVal value As String)
            sqlSettingForCMS = value
        End Set
    End Property

    ''' <summary>
    ''' Stored apart from vGiftSqlInfo. Neither setter updates the other.
    ''' </summary>
    Public Property vSqlSettingForGift() As String
        Get
            Return sqlSettingForGift
        End Get
        Set(ByVal value As String)
            sqlSettingForGift = value
        End Set
    End Property

    ''' <summary>
    ''' Stored apart from vRewardSqlInfo. Neither setter updates the other.
    ''' </summary>
    Public Property vSqlSettingForReward() As String
        Get
            Return sqlSettingForReward
        End Get
        Set(ByVal value As String)
            sqlSettingForReward = value
        End Set
    End Property

    ''' <summary>
    ''' Rounding flag on isRoundOffAmount, kept apart from vIsRoundOffForTotal. The two can be set
    ''' independently.
    ''' </summary>
    Public Property vIsRoundOffAmount() As Boolean
        Get
            Return isRoundOffAmount
        End Get
        Set(ByVal value As Boolean)
            isRoundOffAmount = value
        End Set
    End Property

    ''' <summary>
    ''' The auto misc charge group is made up of this flag, a guest count, a rate and a tax flag.
    ''' Switching the flag on does not require the rate or the guest count to be non-zero.
    ''' </summary>
    Public Property vIsAutoMiscCharge() As Boolean
        Get
            Return isAutoMiscCharge
        End Get
        Set(ByVal value As Boolean)
            isAutoMiscCharge = value
        End Set
    End Property

    ''' <summary>
    ''' Integer guest count for the misc charge, independent of vNumberOfGuestAutoTip, which is a
    ''' separate setting for auto tip.
    ''' </summary>
    Public Property vNumberOfGuestForAutoMiscCharge() As Integer
        Get
            Return numberOfGuestForAutoMiscCharge
        End Get
        Set(ByVal value As Integer)
            numberOfGuestForAutoMiscCharge = value
        End Set
    End Property

    ''' <summary>
    ''' The rate is stored as a Double without scaling. Both 15 and 0.15 are accepted, and which
    ''' form is meant is settled by the code that applies it.
    ''' </summary>
    Public Property vAutoMiscChargeRate() As Double
        Get
            Return autoMiscChargeRate
        End Get
        Set(ByVal value As Double)
            autoMiscChargeRate = value
        End Set
    End Property

    Public Property vDoNotIncludeTaxforMisCharge() As Boolean
        Get
            Return doNotIncludeTaxforMisCharge
        End Get
        Set(ByVal value As Boolean)
            doNotIncludeTaxforMisCharge = value
        End Set
    End Property

    ''' <summary>
    ''' Invoice numbering is spread over this time, vIsUseRestInvoiceNo and vMaxInvoiceNo. Setting
    ''' one leaves the other two unchanged.
    ''' </summary>
    Public Property vLastRestInvoiceTime() As DateTime
        Get
            Return lastRestInvoiceTime
        End Get
        Set(ByVal value As DateTime)
            lastRestInvoiceTime = value
        End Set
    End Property

    Public Property vIsUseRestInvoiceNo() As Boolean
        Get
            Return isUseRestInvoiceNo
        End Get
        Set(ByVal value As Boolean)
            isUseRestInvoiceNo = value
        End Set
    End Property

    ''' <summary>
    ''' Held as a Double. A Double stores whole numbers exactly up to 9,007,199,254,740,992, so
    ''' invoice numbers below that round-trip without loss.
    ''' </summary>
    Public Property vMaxInvoiceNo() As Double
        Get
            Return maxInvoiceNo
        End Get
        Set(ByVal value As Double)
            maxInvoiceNo = value
        End Set
    End Property


    ''' <summary>
    ''' Last update time as a DateTime, set only by callers. No setter in this class stamps it when
    ''' another property changes.
    ''' </summary>
    Public Property vLastUpdateTime() As DateTime
        Get
            Return lastUpdateTime
        End Get
        Set(ByVal value As DateTime)
            lastUpdateTime = value
        End Set
    End Property


    ''' <summary>
    ''' vStoreID and vID are backed by separate fields. Setting one does not copy the value into the
    ''' other.
    ''' </summary>
    Public Property vStoreID() As String
        Get
            Return storeID
        End Get
        Set(ByVal value As String)
            storeID = value
        End Set
    End Property

    Public Property vNoOrderTableColor() As String
        Get
            Return noOrderTableColor
        End Get
        Set(ByVal value As String)
            noOrderTableColor = value
        End Set
    End Property

    ''' <summary>
    ''' The setter stores whatever it is given, including Nothing. Only setMyMailInfo replaces a
    ''' failed or Nothing result with a default mailInfo, so values assigned here skip that
    ''' fallback.
    ''' </summary>
    Public Property vMyMailInfo() As mailInfo

        Get
            ' Returns the current reference, whatever it is. After setMyMailInfo returns normally
            ' it holds a mailInfo object, but a direct assignment through this setter can leave it
            ' as Nothing.
            Return myMailInfo
        End Get
        Set(ByVal value As mailInfo)
            myMailInfo = value
        End Set

    End Property

    ''' <summary>
    ''' The top and bottom barcode flags are independent, so both can be True at once and the
    ''' setters do not prevent it.
    ''' </summary>
    Public Property vPrintBarCodeOnButtom() As Boolean
        Get
            Return printBarCodeOnButtom
        End Get
        Set(value As Boolean)
            printBarCodeOnButtom = value
        End Set
    End Property

    Public Property vPrintBarCodeOnTop() As Boolean
        Get
            Return printBarCodeOnTop
        End Get
        Set(value As Boolean)
            printBarCodeOnTop = value
        End Set
    End Property

    ''' <summary>
    ''' The property name starts with a lowercase "vis". Since VB is case-insensitive, callers can
    ''' also write it as vIsToGoPrintCallingNo.
    ''' </summary>
    Public Property visToGoPrintCallingNo() As Boolean
        Get
            Return isToGoPrintCallingNo
        End Get
        Set(value As Boolean)
            isToGoPrintCallingNo = value
        End Set
    End Property

    Public Property vIsStayPrintCallingNo() As String
        Get
            Return isStayPrintCallingNo
        End Get
        Set(value As String)
            isStayPrintCallingNo = value
        End Set
    End Property

    Public Property vIsPrintBriefReceipt() As Boolean
        Get
            Return isPrintBriefReceipt
        End Get
        Set(value As Boolean)
            isPrintBriefReceipt = value
        End Set
    End Property

    ''' <summary>
    ''' Title font size as an Integer, separate from the four dish font sizes below.
    ''' </summary>
    Public Property vStoreTitleFontSize() As Integer
        Get
            Return storeTitleFontSize
        End Get
        Set(value As Integer)
            storeTitleFontSize = value
        End Set
    End Property

    ''' <summary>
    ''' Kept on onlyShowAddressForDelivery. It is not read by getStoreAddress or getStoreMapAddress,
    ''' so it does not change what they return.
    ''' </summary>
    Public Property vOnlyShowAddressForDelivery() As Boolean
        Get
            Return onlyShowAddressForDelivery
        End Get
        Set(value As Boolean)
            onlyShowAddressForDelivery = value
        End Set
    End Property

    Public Property vIsUseCreditCardCompany() As Boolean
        Get
            Return isUseCreditCardCompany
        End Get
        Set(value As Boolean)
            isUseCreditCardCompany = value
        End Set
    End Property

    ''' <summary>
    ''' The server ID, ports and machine name or IP are three separate Strings. Ports are kept as
    ''' text, so a list such as "1,2" is stored unparsed.
    ''' </summary>
    Public Property vChargeServerID() As String
        Get
            Return chargeServerID
        End Get
        Set(value As String)
            chargeServerID = value
        End Set
    End Property

    Public Property vChargeProPorts() As String
        Get
            Return chargeProPorts
        End Get
        Set(value As String)
            chargeProPorts = value
        End Set
    End Property

    Public Property vChargeProMachineNameOrIP() As String
        Get
            Return chargeProMachineNameOrIP
        End Get
        Set(value As String)
            chargeProMachineNameOrIP = value
        End Set
    End Property

    ''' <summary>
    ''' The backing field is numOfItemPopAlpha. Callers go through vNumOfItemPopApha, as the
    ''' property is named.
    ''' </summary>
    Public Property vNumOfItemPopApha() As Integer
        Get
            Return numOfItemPopAlpha
        End Get
        Set(value As Integer)
            numOfItemPopAlpha = value
        End Set
    End Property

    Public Property vIsPrintSingleDish() As Boolean
        Get
            Return isPrintSingleDish
        End Get
        Set(value As Boolean)
            isPrintSingleDish = value
        End Set
    End Property

    ''' <summary>
    ''' Receipt copy count, kept apart from the runner and packing receipt counts.
    ''' </summary>
    Public Property vNumOfReceipt() As Integer
        Get
            Return numOfReceipt
        End Get
        Set(value As Integer)
            numOfReceipt = value
        End Set
    End Property


    ''' <summary>
    ''' Time card flag on isRequireSignInTimeCardBeforeWorking. Whatever enforcement it triggers
    ''' lives outside these accessors.
    ''' </summary>
    Public Property vIsRequireSignInTimeCardBeforeWorking() As Boolean
        Get
            Return isRequireSignInTimeCardBeforeWorking
        End Get
        Set(value As Boolean)
            isRequireSignInTimeCardBeforeWorking = value
        End Set
    End Property

    ''' <summary>
    ''' A Double number of minutes. A value such as 2.5 keeps its fraction.
    ''' </summary>
    Public Property vNumOfMinsForScreenSaver() As Double
        Get
            Return numOfMinsForScreenSaver
        End Get
        Set(ByVal value As Double)
            numOfMinsForScreenSaver = value
        End Set
    End Property

    Public Property vIsShowTaxIsIncludeIt() As Boolean
        Get
            Return isShowTaxIsIncludeIt
        End Get
        Set(ByVal value As Boolean)
            isShowTaxIsIncludeIt = value
        End Set
    End Property

    ''' <summary>
    ''' Rounding flag for totals, separate from vIsRoundOffAmount. Both can be True together.
    ''' </summary>
    Public Property vIsRoundOffForTotal() As Boolean
        Get
            Return isRoundOffForTotal
        End Get

        Set(ByVal value As Boolean)
            isRoundOffForTotal = value
        End Set
    End Property

    ''' <summary>
    ''' Table warning delay in minutes, stored as a Double so fractions are kept.
    ''' </summary>
    Public Property vAfterNMinutesShowWarningForTable() As Double
        Get
            Return afterNMinutesShowWarningForTable
        End Get
        Set(ByVal value As Double)
            afterNMinutesShowWarningForTable = value
        End Set
    End Property

    ''' <summary>
    ''' Lead time in minutes for auto-sent orders, stored as a Double.
    ''' </summary>
    Public Property vSendBeforeNMinuteForAutoSendOrder() As Double
        Get
            Return sendBeforeNMinuteForAutoSendOrder
        End Get
        Set(ByVal value As Double)
            sendBeforeNMinuteForAutoSendOrder = value
        End Set
    End Property

    ''' <summary>
    ''' Kitchen printing has one flag per order type: Bar, DineIn, ToGo, Stay, PickUp and Delivery.
    ''' Each flag is set on its own, and the check and packing groups below follow the same six-flag
    ''' pattern.
    ''' </summary>
    Public Property vIsBarInPrintKitchen() As Boolean
        Get
            Return isBarInPrintKitchen
        End Get
        Set(ByVal value As Boolean)
            isBarInPrintKitchen = value
        End Set
    End Property

    Public Property vIsDineInPrintKitchen() As Boolean
        Get
            Return isDineInPrintKitchen
        End Get
        Set(ByVal value As Boolean)
            isDineInPrintKitchen = value
        End Set
    End Property

    Public Property vIsToGoPrintKitchen() As Boolean
        Get
            Return isToGoPrintKitchen
        End Get
        Set(ByVal value As Boolean)
            isToGoPrintKitchen = value
        End Set
    End Property

    Public Property vIsStayPrintKitchen() As Boolean
        Get
            Return isStayPrintKitchen
        End Get
        Set(ByVal value As Boolean)
            isStayPrintKitchen = value
        End Set
    End Property

    Public Property vIsPickUpPrintKitchen() As Boolean
        Get
            Return isPickUpPrintKitchen
        End Get
        Set(ByVal value As Boolean)
            isPickUpPrintKitchen = value
        End Set
    End Property

    Public Property vIsDeliveryPrintKitchen() As Boolean
        Get
            Return isDeliveryPrintKitchen
        End Get
        Set(ByVal value As Boolean)
            isDeliveryPrintKitchen = value
        End Set
    End Property

    ''' <summary>
    ''' The bar tax rate and the request flag below are a pair. Setting the rate does not turn the
    ''' flag on, and the rate is also separate from vTaxForBar.
    ''' </summary>
    Public Property vTaxRateIfRequestTaxForBar() As Double
        Get
            Return taxRateIfRequestTaxForBar
        End Get
        Set(ByVal value As Double)
            taxRateIfRequestTaxForBar = value
        End Set
    End Property

    Public Property vIsRequestTaxIfOrderFoodInBar() As Boolean
        Get
            Return isRequestTaxIfOrderFoodInBar
        End Get
        Set(ByVal value As Boolean)
            isRequestTaxIfOrderFoodInBar = value
        End Set
    End Property

    ''' <summary>
    ''' vIsByPosition and vIsByPositionForName2Only are independent flags. The setters accept both
    ''' being True at once.
    ''' </summary>
    Public Property vIsByPosition() As Boolean
        Get
            Return isByPosition
        End Get
        Set(ByVal value As Boolean)
            isByPosition = value
        End Set
    End Property

    Public Property vIsByPositionForName2Only() As Boolean
        Get
            Return isByPositionForName2Only
        End Get
        Set(ByVal value As Boolean)
            isByPositionForName2Only = value
        End Set
    End Property

    ''' <summary>
    ''' This reads and writes xmlSeting, the same string that getAppSlideImage parses for its
    ''' appSlideImageList tag. Whatever is set here decides the slide list returned later.
    ''' </summary>
    Public Property vXmlSetting() As String
        Get
            Return xmlSeting
        End Get
        Set(ByVal value As String)
            xmlSeting = value
        End Set
    End Property

    ''' <summary>
    ''' Item discount schedule kept as one String, with no parsing in this accessor.
    ''' </summary>
    Public Property vitemDiscSche() As String
        Get
            Return itemDiscSche
        End Get
        Set(ByVal value As String)
            itemDiscSche = value
        End Set
    End Property

    ''' <summary>
    ''' The four font sizes (dish name 1 and 2, and sub-dish name 1 and 2) are independent Integers.
    ''' Changing one does not scale the others.
    ''' </summary>
    Public Property vSubDishName2FontSize() As Integer
        Get
            Return subDishName2FontSize
        End Get
        Set(ByVal value As Integer)
            subDishName2FontSize = value
        End Set
    End Property

    Public Property vSubDishName1FontSize() As Integer
        Get
            Return subDishName1FontSize
        End Get
        Set(ByVal value As Integer)
            subDishName1FontSize = value
        End Set
    End Property

    Public Property vDishName2FontSize() As Integer
        Get
            Return dishName2FontSize
        End Get
        Set(value As Integer)
            dishName2FontSize = value
        End Set
    End Property


    Public Property vDishName1FontSize() As Integer
        Get
            Return dishName1FontSize
        End Get
        Set(value As Integer)
            dishName1FontSize = value
        End Set
    End Property

    Public Property vIsShowMenuNo() As Boolean
        Get
            Return isShowMenuNo
        End Get
        Set(ByVal value As Boolean)
            isShowMenuNo = value
        End Set
    End Property

    Public Property vEnableFingerPrint() As Boolean
        Get
            Return enableFingerPrint
        End Get
        Set(ByVal value As Boolean)
            enableFingerPrint = value
        End Set
    End Property

    Public Property vReceiptNote() As String
        Get
            Return receiptNote
        End Get
        Set(ByVal value As String)
            receiptNote = value
        End Set
    End Property

    ''' <summary>
    ''' The reward and coupon figures in this group are plain Doubles. None of them is scaled, so
    ''' whether a value is a percentage or a fraction depends on the code that uses it.
    ''' </summary>
    Public Property vRewardConvertRate() As Double
        Get
            Return rewardConvertRate
        End Get
        Set(ByVal value As Double)
            rewardConvertRate = value
        End Set
    End Property

    Public Property vOrderAmountConvertCouponAmountByPercentage() As Double
        Get
            Return orderAmountConvertCouponAmountByPercentage
        End Get
        Set(ByVal value As Double)
            orderAmountConvertCouponAmountByPercentage = value
        End Set
    End Property

    Public Property vCouponOrderAmountReachAt() As Double
        Get
            Return couponOrderAmountReachAt
        End Get
        Set(ByVal value As Double)
            couponOrderAmountReachAt = value
        End Set
    End Property

    Public Property vRewardPointReachAt() As Double
        Get
            Return rewardPointReachAt
        End Get
        Set(ByVal value As Double)
            rewardPointReachAt = value
        End Set
    End Property

    Public Property vIsDoubleRewardPoint() As Boolean
        Get
            Return isDoubleRewardPoint
        End Get
        Set(ByVal value As Boolean)
            isDoubleRewardPoint = value
        End Set
    End Property

    ''' <summary>
    ''' The backing field is isAutoPrinCoupon. The property keeps the spelling vIsAutoPrintCoupon.
    ''' </summary>
    Public Property vIsAutoPrintCoupon() As Boolean
        Get
            Return isAutoPrinCoupon
        End Get
        Set(ByVal value As Boolean)
            isAutoPrinCoupon = value
        End Set
    End Property

    ''' <summary>
    ''' The auto tip flag and vNumberOfGuestAutoTip mirror the auto misc charge pair, but they are
    ''' separate fields with no link to it.
    ''' </summary>
    Public Property vIsEnableAutoTip() As Boolean
        Get
            Return isEnableAutoTip
        End Get
        Set(ByVal value As Boolean)
            isEnableAutoTip = value
        End Set
    End Property

    Public Property vNumberOfGuestAutoTip() As Integer
        Get
            Return numberOfGuestAutoTip
        End Get
        Set(ByVal value As Integer)
            numberOfGuestAutoTip = value
        End Set
    End Property

    ''' <summary>
    ''' The six per-order-type tax values are Doubles accepted as given. For example, 8.25 and
    ''' 0.0825 are both stored, and the code that applies them decides which form it expects.
    ''' </summary>
    Public Property vTaxForBar() As Double
        Get
            Return taxForBar
        End Get
        Set(ByVal value As Double)
            taxForBar = value
        End Set
    End Property

    Public Property vTaxForDineIn() As Double
        Get
            Return taxForDineIn
        End Get
        Set(ByVal value As Double)
            taxForDineIn = value
        End Set
    End Property

    Public Property vTaxForPickUp() As Double
        Get
            Return taxForPickUp
        End Get
        Set(ByVal value As Double)
            taxForPickUp = value
        End Set
    End Property

    Public Property vTaxForDelivery() As Double
        Get
            Return taxForDelivery
        End Get
        Set(ByVal value As Double)
            taxForDelivery = value
        End Set
    End Property

    Public Property vTaxForToGo() As Double
        Get
            Return taxForToGo
        End Get
        Set(ByVal value As Double)
            taxForToGo = value
        End Set
    End Property

    Public Property vTaxForStay() As Double
        Get
            Return taxForStay
        End Get
        Set(ByVal value As Double)
            taxForStay = value
        End Set
    End Property

    ''' <summary>
    ''' Kept on isPrintAfterPay, apart from the per-order-type after-pay send-to-kitchen flags.
    ''' </summary>
    Public Property vIsPrintAfterPay() As Boolean
        Get
            Return isPrintAfterPay
        End Get
        Set(ByVal value As Boolean)
            isPrintAfterPay = value
        End Set
    End Property

    ''' <summary>
    ''' This is the first flag of the check printing group. Like the kitchen and packing groups,
    ''' each order type's flag is set on its own.
    ''' </summary>
    Public Property vIsBarInPrintCheck() As Boolean
        Get
            Return isBarInPrintCheck
        End Get
        Set(ByVal value As Boolean)
            isBarInPrintCheck = value
        End Set
    End Property

    Public Property vIsDineInPrintCheck() As Boolean
        Get
            Return isDineInPrintCheck
        End Get
        Set(ByVal value As Boolean)
            isDineInPrintCheck = value
        End Set
    End Property

    Public Property vIsToGoPrintCheck() As Boolean
        Get
            Return isToGoPrintCheck
        End Get
        Set(ByVal value As Boolean)
            isToGoPrintCheck = value
        End Set
    End Property

    Public Property vIsStayPrintCheck() As Boolean
        Get
            Return isStayPrintCheck
        End Get
        Set(ByVal value As Boolean)
            isStayPrintCheck = value
        End Set
    End Property

    Public Property vIsPickUpPrintCheck() As Boolean
        Get
            Return isPickUpPrintCheck
        End Get
        Set(ByVal value As Boolean)
            isPickUpPrintCheck = value
        End Set
    End Property

    Public Property vIsDeliveryPrintCheck() As Boolean
        Get
            Return isDeliveryPrintCheck
        End Get
        Set(ByVal value As Boolean)
            isDeliveryPrintCheck = value
        End Set
    End Property

    Public Property vIsBarInPrintPacking() As Boolean
        Get
            Return isBarInPrintPacking
        End Get
        Set(ByVal value As Boolean)
            isBarInPrintPacking = value
        End Set
    End Property

    Public Property vIsDineInPrintPacking() As Boolean
        Get
            Return isDineInPrintPacking
        End Get
        Set(ByVal value As Boolean)
            isDineInPrintPacking = value
        End Set
    End Property

    Public Property vIsToGoPrintPacking() As Boolean
        Get
            Return isToGoPrintPacking
        End Get
        Set(ByVal value As Boolean)
            isToGoPrintPacking = value
        End Set
    End Property

    Public Property vIsStayPrintPacking() As Boolean
        Get
            Return isStayPrintPacking
        End Get
        Set(ByVal value As Boolean)
            isStayPrintPacking = value
        End Set
    End Property

    Public Property vIsPickUpPrintPacking() As Boolean
        Get
            Return isPickUpPrintPacking
        End Get
        Set(ByVal value As Boolean)
            isPickUpPrintPacking = value
        End Set
    End Property

    Public Property vIsDeliveryPrintPacking() As Boolean
        Get
            Return isDeliveryPrintPacking
        End Get
        Set(ByVal value As Boolean)
            isDeliveryPrintPacking = value
        End Set
    End Property

    ''' <summary>
    ''' vTaxRate is kept apart from the per-order-type rates (vTaxForBar, vTaxForDineIn,
    ''' vTaxForPickUp, vTaxForDelivery, vTaxForToGo, vTaxForStay) and from
    ''' vTaxRateIfRequestTaxForBar. Nothing in this class keeps those values in step with each
    ''' other.
    ''' </summary>
    Public Property vTaxRate() As Double
        Get
            Return taxRate
        End Get
        Set(ByVal value As Double)
            taxRate = value
        End Set
    End Property

    ''' <summary>
    ''' The delivery fee is a Double amount. The separate vDoNotIncludedTaxForDeliveryFee flag
    ''' decides tax handling elsewhere, not in this setter.
    ''' </summary>
    Public Property vDeliveryFee() As Double
        Get
            Return deliveryFee
        End Get
        Set(ByVal value As Double)
            deliveryFee = value
        End Set
    End Property


    ''' <summary>
    ''' vMiniDelivery and vMiniWebOrderForDelivery are separate fields. Setting one leaves the other
    ''' unchanged.
    ''' </summary>
    Public Property vMiniDelivery() As Double
        Get
            Return miniDelivery
        End Get
        Set(ByVal value As Double)
            miniDelivery = value
        End Set
    End Property


    ''' <summary>
    ''' The "percent" in the name is not applied here. The value is neither divided by 100 nor
    ''' clamped, and the same is true of vDiscountByPercent.
    ''' </summary>
    Public Property vTipByPercent() As Double
        Get
            Return tipByPercent
        End Get
        Set(ByVal value As Double)
            tipByPercent = value
        End Set
    End Property

    Public Property vDiscountByPercent() As Double
        Get
            Return discountByPercent
        End Get
        Set(ByVal value As Double)
            discountByPercent = value
        End Set
    End Property

    ''' <summary>
    ''' Lunch time as a DateTime, separate from the open hours, open time and web order times.
    ''' </summary>
    Public Property vLunchTime() As DateTime
        Get
            Return lunchTime
        End Get
        Set(ByVal value As DateTime)
            lunchTime = value
        End Set
    End Property

    Public Property vID() As String
        Get
            Return ID
        End Get
        Set(ByVal value As String)
            ID = value
        End Set
    End Property

    ''' <summary>
    ''' The title is kept apart from vStoreName. The address builders use neither of them.
    ''' </summary>
    Public Property vTitle() As String
        Get
            Return title
        End Get
        Set(ByVal value As String)
            title = value
        End Set
    End Property


    ''' <summary>
    ''' openHours and openTime are two separate DateTime fields reached through vOpenHours and
    ''' vOpentTime. Setting one leaves the other unchanged.
    ''' </summary>
    Public Property vOpenHours() As DateTime
        Get
            Return openHours
        End Get
        Set(ByVal value As DateTime)
            openHours = value
        End Set

    End Property

    Public Property vOpentTime() As DateTime
        Get
            Return openTime
        End Get
        Set(ByVal value As DateTime)
            openTime = value
        End Set

    End Property

    Public Property vFax2() As String
        Get
            Return fax2
        End Get
        Set(ByVal value As String)
            fax2 = value
        End Set
    End Property

    Public Property vFax1() As String
        Get
            Return fax1
        End Get
        Set(ByVal value As String)
            fax1 = value
        End Set
    End Property


    ''' <summary>
    ''' addressNumber and streetName make up the first line of both address builders. Nothing is
    ''' cached, so a change here shows in the next call to either method.
    ''' </summary>
    Public Property vStreetName() As String
        Get
            Return streetName
        End Get
        Set(ByVal value As String)
            streetName = value
        End Set
    End Property

    Public Property vAddressNumber() As String
        Get
            Return addressNumber
        End Get
        Set(ByVal value As String)
            addressNumber = value
        End Set
    End Property

    ''' <summary>
    ''' The zip code comes last in the city line of both address builders, after a single space.
    ''' </summary>
    Public Property vZipCode() As String
        Get
            Return zipCode
        End Get
        Set(ByVal value As String)
            zipCode = value
        End Set
    End Property

    Public Property vState() As String
        Get
            Return state
        End Get
        Set(ByVal value As String)
            state = value
        End Set
    End Property
    ''' <summary>
    ''' The city is placed before a comma with no space after it in both address builders.
    ''' </summary>
    Public Property vCity() As String
        Get
            Return city
        End Get
        Set(ByVal value As String)
            city = value
        End Set
    End Property

    ''' <summary>
    ''' The store name is not part of getStoreAddress or getStoreMapAddress output.
    ''' </summary>
    Public Property vStoreName() As String
        Get
            Return storeName
        End Get
        Set(ByVal value As String)
            storeName = value
        End Set
    End Property

    Public Property vAddress1() As String
        Get
            Return address1
        End Get
        Set(ByVal value As String)
            address1 = value
        End Set
    End Property

    ''' <summary>
    ''' address2 is stored but not read by either address builder, so setting it does not change
    ''' their output.
    ''' </summary>
    Public Property vAddress2() As String
        Get
            Return address2
        End Get
        Set(ByVal value As String)
            address2 = value
        End Set
    End Property



    Public Property vPhone1() As String
        Get
            Return phone1
        End Get
        Set(ByVal value As String)
            phone1 = value
        End Set
    End Property


    Public Property vPhone2() As String
        Get
            Return phone2
        End Get
        Set(ByVal value As String)
            phone2 = value
        End Set
    End Property

    ''' <summary>
    ''' Coupon expiry in whole days as an Integer, separate from the retention day counts for
    ''' orders.
    ''' </summary>
    Public Property vNumOfDaysCouponExpire() As Integer
        Get
            Return numOfDaysCouponExpire
        End Get
        Set(ByVal value As Integer)
            numOfDaysCouponExpire = value
        End Set
    End Property

    Public Property vCouponNote() As String
        Get
            Return couponNote
        End Get
        Set(ByVal value As String)
            couponNote = value
        End Set
    End Property

    Public Property vDoNotAutoGoBackDish() As Boolean
        Get
            Return doNotAutoGoBackDish
        End Get
        Set(ByVal value As Boolean)
            doNotAutoGoBackDish = value
        End Set
    End Property

    ''' <summary>
    ''' Stored as a String, so any comparison between stored values is text-based unless the reader
    ''' parses it first.
    ''' </summary>
    Public Property vDBVersion() As String
        Get
            Return DBVersion
        End Get

        Set(ByVal value As String)
            DBVersion = value
        End Set
    End Property
    ''' <summary>
    ''' Loads the mail settings from an XML string into myMailInfo. The deserialize call sits
    ''' outside the Try, so an exception it throws reaches the caller and myMailInfo keeps its
    ''' previous value. When the method returns normally, myMailInfo is never Nothing.
    ''' </summary>
    Public Sub setMyMailInfo(ByVal initXMLMailInfo As String)
        ' A new mailInfo is created on every call and passed along with the XML. The returned
        ' object replaces myMailInfo before any check runs.
        myMailInfo = posCommonApi.deSerializeAnObject(initXMLMailInfo, New mailInfo)

        ' The empty If exists only to read a member of the result. If deserialization handed back
        ' Nothing, reading vSmtpServerHost throws, and the Catch below swaps in a new mailInfo.
        ' Keep the read even though the If body is empty; without it a Nothing result would be
        ' stored and kept.
        Try
            ' For example, a result whose vSmtpServerHost is "" or Nothing passes this test
            ' without error and is kept as loaded. Only a result that throws when read is
            ' replaced.
            If myMailInfo.vSmtpServerHost = "" Then
            End If

        Catch ex As Exception
            ' Any exception while probing the result lands here, not only a Nothing result. The
            ' deserialized value is then dropped whole and replaced by a default mailInfo rather
            ' than partly kept.
            myMailInfo = New mailInfo
        End Try
    End Sub
    ''' <summary>
    ''' Serializes the current myMailInfo with posCommonApi. This is the string a caller would store
    ''' and later hand back to setMyMailInfo. If vMyMailInfo was set to Nothing directly, that
    ''' Nothing is what gets passed to the serializer.
    ''' </summary>
    Public Function getMyMailInfo() As String
        ' There is no Try here, so an exception from the serializer reaches the caller and nothing
        ' in this object is changed.
        Return posCommonApi.SerializeAnObject(myMailInfo)
    End Function

    ''' <summary>
    ''' Builds a multi-line address from the store fields in the form "&lt;number&gt;
    ''' &lt;street&gt;", then "&lt;address1&gt;" only when it is non-empty, then
    ''' "&lt;city&gt;,&lt;state&gt; &lt;zip&gt;". Lines are joined with vbCrLf. address2 is not used
    ''' here or in getStoreMapAddress.
    ''' </summary>
    Public Function getStoreAddress() As String
        ' The starting "" is overwritten on the next assignment and never appears in the result.
        Dim result As String = ""

        ' In VB, & treats Nothing as "", so missing fields give empty pieces rather than an
        ' exception. A store with no number and no street still starts this line with a single
        ' space.
        result = addressNumber & " " & streetName
        ' In VB, the comparison <> "" is False for Nothing as well as for "", so a Nothing
        ' address1 is skipped the same way as an empty one.
        If address1 <> "" Then
            ' With number "N", street "R", address1 "A", city "C", state "S" and zip "Z", the
            ' result is "N R", vbCrLf, "A", vbCrLf, "C,S Z", which is three lines. Without
            ' address1 it is two lines.
            result = result & vbCrLf & address1
        End If
        ' There is no space after the comma between city and state. For example, city "C", state
        ' "S" and zip "Z" give "C,S Z". An empty city leaves the line starting with ",".
        result = result & vbCrLf & city & "," & state & " " & zipCode
        ' There is always at least one vbCrLf, and no line break after the zip code.
        Return result
    End Function
    ''' <summary>
    ''' Uses the same pieces as getStoreAddress, but the city line is joined with "," instead of a
    ''' line break. For example, "&lt;number&gt; &lt;street&gt;,&lt;city&gt;,&lt;state&gt;
    ''' &lt;zip&gt;" when address1 is empty.
    ''' </summary>
    Public Function getStoreMapAddress() As String
        Dim result As String = ""

        ' As in getStoreAddress, a Nothing number or street becomes "" here, so the result always
        ' starts with the number, a space and the street.
        result = addressNumber & " " & streetName
        If address1 <> "" Then
            ' The optional address1 line is still joined with vbCrLf here, so the result is a
            ' single line only when address1 is empty or Nothing.
            result = result & vbCrLf & address1
        End If
        ' With address1 "A", the comma follows it: "N R", vbCrLf, "A,C,S Z". When every field is
        ' empty or Nothing, the result is " ,, " (space, two commas, space).
        result = result & "," & city & "," & state & " " & zipCode
        ' Nothing is trimmed, so spaces from empty pieces stay in the returned text.
        Return result
    End Function

    ''' <param name="initPrefixPath">đường dãn hoặc địa chỉ web</param>
    Public Function getAppSlideImage(ByVal initPrefixPath As String) As List(Of String)
        ' The list is created before the Try and returned after it, so callers always get a list,
        ' never Nothing. On any error it holds only the entries added before the failure.
        Dim result As New List(Of String)
        Try
            ' The slide list is kept as one comma-separated value in the appSlideImageList tag of
            ' xmlSeting, so replacing vXmlSetting changes what this returns. If the lookup gives
            ' back Nothing, the Split below throws and the Catch leaves the list empty.
            Dim tagListString = posCommonApi.getSingleTagXml(xmlSeting, "appSlideImageList")
            ' A value with no commas yields one piece. An empty tag value yields a single empty
            ' piece, which the check below skips, so it ends as an empty list.
            Dim images = tagListString.Split(","c)
            ' Pieces are added in tag order, and duplicates are kept. For example, "a.jpg,a.jpg"
            ' gives two identical paths.
            For Each image In images
                ' Skips empty pieces from a leading or trailing comma or from ",,". For example,
                ' prefix "img" with the tag value "a.jpg,,b.png," gives "img/a.jpg" and
                ' "img/b.png". Pieces are not trimmed, so "a.jpg, b.png" gives "img/ b.png" with
                ' the space kept.
                If image <> "" Then
                    ' A "/" is always inserted between prefix and name. A prefix that already ends
                    ' in "/" therefore yields "//" in each path. An empty prefix yields paths that
                    ' start with "/".
                    result.Add(initPrefixPath & "/" & image)
                End If

            Next

        Catch ex As Exception

        End Try
        ' Callers cannot tell an empty tag apart from a failed lookup, because both return an
        ' empty list.
        Return result
    End Function
End Class

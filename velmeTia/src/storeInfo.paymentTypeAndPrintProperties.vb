' Holds store-wide settings as read/write properties: which payment types are offered, receipt and
' kitchen print layout, reports, web ordering, discounts, appointments and printer routing. Every
' property is a plain pass-through, where the getter returns one backing field and the setter
' assigns that same field. There is no validation, conversion, side effect or change notification
' in any of them, so the properties can be set and read in any order. Any rule about what a value
' means, or how two settings interact, lives in the code that reads these values, not here.
Partial Public Class storeInfo
    ''' <summary>
    ''' The v prefix keeps each property name distinct from its field. Visual Basic is
    ''' case-insensitive, so it rejects a property and a field that share a name even when the case
    ''' differs. The setter writes only its own field and raises no event, so code that cached an
    ''' earlier read keeps the old value until it reads again.
    ''' </summary>
    Public Property vIsEnableFingerPrintForPassword() As Boolean
        Get
            ' A read just after a set returns exactly the value that was set, because both
            ' accessors touch the same field and nothing else.
            Return isEnableFingerPrintForPassword
        End Get
        Set(value As Boolean)
            isEnableFingerPrintForPassword = value
        End Set
    End Property
    Public Property vIsShowTotalSaleInTipReport() As Boolean
        Get
            Return isShowTotalSaleInTipReport
        End Get
        Set(value As Boolean)
            isShowTotalSaleInTipReport = value
        End Set
    End Property
    ''' <summary>
    ''' String setters store the reference as given, with no trimming, null check or length limit.
    ''' Nothing, an empty string and a string with trailing spaces are all kept as they are, so code
    ''' that reads this value must handle each of those cases itself.
    ''' </summary>
    Public Property vKitchenPrintSectionSymbolLine() As String
        Get
            Return kitchenPrintSectionSymbolLine
        End Get
        Set(value As String)
            kitchenPrintSectionSymbolLine = value
        End Set
    End Property
    ''' <summary>
    ''' This is independent of vKitchenPrintSectionSymbolLine. Setting one never copies a value into
    ''' the other, so each symbol line has to be assigned on its own.
    ''' </summary>
    Public Property vKitchenPrintContinueSymbolLine() As String
        Get
            Return kitchenPrintContinueSymbolLine
        End Get
        Set(value As String)
            kitchenPrintContinueSymbolLine = value
        End Set
    End Property
    Public Property vDoNotIncludeHosterGuest() As Boolean
        Get
            Return doNotIncludeHosterGuest
        End Get
        Set(value As Boolean)
            doNotIncludeHosterGuest = value
        End Set
    End Property
    Public Property vIsPrintCloseInputDishForm() As Boolean
        Get
            Return isPrintCloseInputDishForm
        End Get
        Set(value As Boolean)
            isPrintCloseInputDishForm = value
        End Set
    End Property
    ''' <summary>
    ''' The identifier is used exactly as declared. Any caller has to spell it the same way, because
    ''' no alias property maps a differently spelled name onto this field.
    ''' </summary>
    Public Property vDoNotUseSavePasswordFuncton() As Boolean
        Get
            Return doNotUseSavePasswordFuncton
        End Get
        Set(value As Boolean)
            doNotUseSavePasswordFuncton = value
        End Set
    End Property
    Public Property vIsShowShortReportUnderManageScreen() As Boolean
        Get
            Return IsShowShortReportUnderManageScreen
        End Get
        Set(value As Boolean)
            IsShowShortReportUnderManageScreen = value
        End Set
    End Property
    ''' <summary>
    ''' The rate is stored as a raw Double with no range check. A value such as 0.08 or 8 is kept as
    ''' given, and so are negative numbers and NaN. Whether it is read as a fraction or a percentage
    ''' is decided only by the code that uses it.
    ''' </summary>
    Public Property vTaxIncludeAmountRate() As Double
        Get
            Return taxIncludeAmountRate
        End Get
        Set(value As Double)
            taxIncludeAmountRate = value
        End Set
    End Property
    ''' <summary>
    ''' This is a separate Boolean from vTaxIncludeAmountRate. Turning it on does not set or check
    ''' the rate, so a rate of zero stays zero.
    ''' </summary>
    Public Property vIsShowTaxIncludeAmount() As Boolean
        Get
            Return isShowTaxIncludeAmount
        End Get
        Set(value As Boolean)
            isShowTaxIncludeAmount = value
        End Set
    End Property
    Public Property vIsUseTerminalSettingForChargeProSetupString() As Boolean
        Get
            Return isUseTerminalSettingForChargeProSetupString
        End Get
        Set(value As Boolean)
            isUseTerminalSettingForChargeProSetupString = value
        End Set
    End Property
    Public Property vIsPrintSellByDateInLabel() As Boolean
        Get
            Return isPrintSellByDateInLabel
        End Get
        Set(value As Boolean)
            isPrintSellByDateInLabel = value
        End Set
    End Property
    ''' <summary>
    ''' The colour is kept as text with no parsing here. A value that cannot be read as a colour is
    ''' stored and returned unchanged, and it fails, if at all, only where it is converted.
    ''' </summary>
    Public Property vBackgroundLayoutColorForTable() As String
        Get
            Return backgroundLayoutColorForTable
        End Get
        Set(value As String)
            backgroundLayoutColorForTable = value
        End Set
    End Property
    Public Property vIsShowTipReportUnderManageScreen() As Boolean
        Get
            Return isShowTipReportUnderManageScreen
        End Get
        Set(value As Boolean)
            isShowTipReportUnderManageScreen = value
        End Set
    End Property
    Public Property vIsShowClearTableButton() As Boolean
        Get
            Return isShowClearTableButton
        End Get
        Set(value As Boolean)
            isShowClearTableButton = value
        End Set
    End Property
    ''' <summary>
    ''' This Integer is a selector with no allowed set enforced here. Values such as 0, 1, 7 or -1
    ''' are all stored and returned as given. Any mapping from number to behaviour belongs to the
    ''' code that reads it.
    ''' </summary>
    Public Property vPrintDishNameMethod() As Integer
        Get
            Return printDishNameMethod
        End Get
        Set(value As Integer)
            printDishNameMethod = value
        End Set
    End Property
    Public Property vUseAssignDriverDepartAndArrived() As Boolean
        Get
            Return useAssignDriverDepartAndArrived
        End Get
        Set(value As Boolean)
            useAssignDriverDepartAndArrived = value
        End Set
    End Property
    ''' <summary>
    ''' These line-feed counts are plain Integers with no clamping. Zero, negative values and very
    ''' large values are all accepted, so code that loops on this count must guard its own range.
    ''' This property and vPrintNLineFeedForReceiptAtTop are separate fields, so changing one leaves
    ''' the other as it was.
    ''' </summary>
    Public Property vPrintNLineFeeForKitchenReceiptAtTop() As Integer
        Get
            Return printNLineFeeForKitchenReceiptAtTop
        End Get
        Set(value As Integer)
            printNLineFeeForKitchenReceiptAtTop = value
        End Set
    End Property
    ''' <summary>
    ''' This bottom count is independent of the two top counts. For example, setting it to 3 does
    ''' not change a top value of 0.
    ''' </summary>
    Public Property vPrintNLineFeeForReceiptAtBottom() As Integer
        Get
            Return printNLineFeeForReceiptAtBottom
        End Get
        Set(value As Integer)
            printNLineFeeForReceiptAtBottom = value
        End Set
    End Property
    ''' <summary>
    ''' This is separate from vPrintNLineFeeForKitchenReceiptAtTop, so the customer receipt and the
    ''' kitchen receipt can hold different counts at the same time.
    ''' </summary>
    Public Property vPrintNLineFeeForReceiptAtTop() As Integer
        Get
            Return printNLineFeeForReceiptAtTop
        End Get
        Set(value As Integer)
            printNLineFeeForReceiptAtTop = value
        End Set
    End Property
    Public Property vDoNotAllowDeleteForIngredientItemForStock() As Boolean
        Get
            Return doNotAllowDeleteForIngredientItemForStock
        End Get
        Set(value As Boolean)
            doNotAllowDeleteForIngredientItemForStock = value
        End Set
    End Property
    ''' <summary>
    ''' Link strings are stored without any format or scheme check. An empty or malformed value is
    ''' returned exactly as it was set.
    ''' </summary>
    Public Property vOtherTimeCardLink() As String
        Get
            Return otherTimeCardLink
        End Get
        Set(value As String)
            otherTimeCardLink = value
        End Set
    End Property
    ''' <summary>
    ''' This is independent of vOtherTimeCardLink. The two fields may hold the same string or
    ''' different strings, and nothing here compares them.
    ''' </summary>
    Public Property vOtherScheduleLink() As String
        Get
            Return otherScheduleLink
        End Get
        Set(value As String)
            otherScheduleLink = value
        End Set
    End Property
    Public Property vIsShowPaidOrderOnTableUntilClearTable() As Boolean
        Get
            Return isShowPaidOrderOnTableUntilClearTable
        End Get
        Set(value As Boolean)
            isShowPaidOrderOnTableUntilClearTable = value
        End Set
    End Property
    Public Property vDoNotaskCustomerInfoForPickup() As Boolean
        Get
            Return doNotaskCustomerInfoForPickup
        End Get
        Set(value As Boolean)
            doNotaskCustomerInfoForPickup = value
        End Set
    End Property
    Public Property vIsPrintRewardPointCostValueOnReceipt() As Boolean
        Get
            Return isPrintRewardPointCostValueOnReceipt
        End Get
        Set(value As Boolean)
            isPrintRewardPointCostValueOnReceipt = value
        End Set
    End Property
    ''' <summary>
    ''' This flag is a plain Boolean. No rounding happens here, and setting it has no effect on any
    ''' stored amount.
    ''' </summary>
    Public Property vIsOnlyRoundOffCash() As Boolean
        Get
            Return isOnlyRoundOffCash
        End Get
        Set(value As Boolean)
            isOnlyRoundOffCash = value
        End Set
    End Property
    Public Property vDoNotShowPageDownAndUpForCategoryOnOrderScreen() As Boolean
        Get
            Return doNotShowPageDownAndUpForCategoryOnOrderScreen
        End Get
        Set(value As Boolean)
            doNotShowPageDownAndUpForCategoryOnOrderScreen = value
        End Set
    End Property
    Public Property vIsShowDetailForPrintTableName() As Boolean
        Get
            Return isShowDetailForPrintTableName
        End Get
        Set(value As Boolean)
            isShowDetailForPrintTableName = value
        End Set
    End Property
    ''' <summary>
    ''' From here down to vDoNotUsePaymentCash there are 19 Boolean payment flags, counting this
    ''' pop-up flag and vUseMorePaymenTypeOnPaymentScreen. Each has its own field, and no setter
    ''' reads or changes another flag. So nothing here stops every payment type from being turned
    ''' off at once, and the order in which they are set makes no difference.
    ''' </summary>
    Public Property vDoNotUsePopUpMiscPaymentType() As Boolean
        Get
            Return doNotUsePopUpMiscPaymentType
        End Get
        Set(value As Boolean)
            doNotUsePopUpMiscPaymentType = value
        End Set
    End Property
    Public Property vUseMorePaymenTypeOnPaymentScreen() As Boolean
        Get
            Return useMorePaymenTypeOnPaymentScreen
        End Get
        Set(value As Boolean)
            useMorePaymenTypeOnPaymentScreen = value
        End Set
    End Property
    ''' <summary>
    ''' The five misc flags, this one and Misc1 to Misc4, are five separate fields. Setting this
    ''' unnumbered flag does not cascade to the numbered ones.
    ''' </summary>
    Public Property vDoNotUsePaymentMisc() As Boolean
        Get
            Return doNotUsePaymentMisc
        End Get
        Set(value As Boolean)
            doNotUsePaymentMisc = value
        End Set
    End Property
    Public Property vDoNotUsePaymentMisc1() As Boolean
        Get
            Return doNotUsePaymentMisc1
        End Get
        Set(value As Boolean)
            doNotUsePaymentMisc1 = value
        End Set
    End Property
    Public Property vDoNotUsePaymentMisc2() As Boolean
        Get
            Return doNotUsePaymentMisc2
        End Get
        Set(value As Boolean)
            doNotUsePaymentMisc2 = value
        End Set
    End Property
    Public Property vDoNotUsePaymentMisc3() As Boolean
        Get
            Return doNotUsePaymentMisc3
        End Get
        Set(value As Boolean)
            doNotUsePaymentMisc3 = value
        End Set
    End Property
    Public Property vDoNotUsePaymentMisc4() As Boolean
        Get
            Return doNotUsePaymentMisc4
        End Get
        Set(value As Boolean)
            doNotUsePaymentMisc4 = value
        End Set
    End Property
    Public Property vDoNotUsePaymentAccount() As Boolean
        Get
            Return doNotUsePaymentAccount
        End Get
        Set(value As Boolean)
            doNotUsePaymentAccount = value
        End Set
    End Property
    Public Property vDoNotUsePaymentGiftcard() As Boolean
        Get
            Return doNotUsePaymentGiftcard
        End Get
        Set(value As Boolean)
            doNotUsePaymentGiftcard = value
        End Set
    End Property
    Public Property vDoNotUsePaymentCheck() As Boolean
        Get
            Return doNotUsePaymentCheck
        End Get
        Set(value As Boolean)
            doNotUsePaymentCheck = value
        End Set
    End Property
    Public Property vDoNotUsePaymentFoodStamp() As Boolean
        Get
            Return doNotUsePaymentFoodStamp
        End Get
        Set(value As Boolean)
            doNotUsePaymentFoodStamp = value
        End Set
    End Property
    Public Property vDoNotUsePaymentEBT() As Boolean
        Get
            Return doNotUsePaymentEBT
        End Get
        Set(value As Boolean)
            doNotUsePaymentEBT = value
        End Set
    End Property
    Public Property vDoNotUsePaymentDebit() As Boolean
        Get
            Return doNotUsePaymentDebit
        End Get
        Set(value As Boolean)
            doNotUsePaymentDebit = value
        End Set
    End Property
    Public Property vDoNotUsePaymentVisa() As Boolean
        Get
            Return doNotUsePaymentVisa
        End Get
        Set(value As Boolean)
            doNotUsePaymentVisa = value
        End Set
    End Property
    Public Property vDoNotUsePaymentMaster() As Boolean
        Get
            Return doNotUsePaymentMaster
        End Get
        Set(value As Boolean)
            doNotUsePaymentMaster = value
        End Set
    End Property
    Public Property vDoNotUsePaymentAmex() As Boolean
        Get
            Return doNotUsePaymentAmex
        End Get
        Set(value As Boolean)
            doNotUsePaymentAmex = value
        End Set
    End Property
    Public Property vDoNotUsePaymentDiscover() As Boolean
        Get
            Return doNotUsePaymentDiscover
        End Get
        Set(value As Boolean)
            doNotUsePaymentDiscover = value
        End Set
    End Property
    ''' <summary>
    ''' This catch-all card flag is stored apart from the named card flags above it. Setting all the
    ''' named flags to True does not change this one.
    ''' </summary>
    Public Property vDoNotUsePaymentOtherCreditCard() As Boolean
        Get
            Return doNotUsePaymentOtherCreditCard
        End Get
        Set(value As Boolean)
            doNotUsePaymentOtherCreditCard = value
        End Set
    End Property
    ''' <summary>
    ''' This is the last of the payment flags. Like the others, it is stored on its own with no
    ''' check against the rest of the set.
    ''' </summary>
    Public Property vDoNotUsePaymentCash() As Boolean
        Get
            Return doNotUsePaymentCash
        End Get
        Set(value As Boolean)
            doNotUsePaymentCash = value
        End Set
    End Property
    ''' <summary>
    ''' This property and the next four link properties store strings exactly as given, with no URL
    ''' parsing, encoding or reachability check. An unset link is whatever its field holds.
    ''' </summary>
    Public Property vGoogleLink() As String
        Get
            Return googleLink
        End Get
        Set(value As String)
            googleLink = value
        End Set
    End Property
    Public Property vFaceBookLink() As String
        Get
            Return faceBookLink
        End Get
        Set(value As String)
            faceBookLink = value
        End Set
    End Property
    Public Property vYelpLink() As String
        Get
            Return yelpLink
        End Get
        Set(value As String)
            yelpLink = value
        End Set
    End Property
    Public Property vTwitterLink() As String
        Get
            Return twitterLink
        End Get
        Set(value As String)
            twitterLink = value
        End Set
    End Property
    Public Property vFrontPageCouponLink() As String
        Get
            Return frontPageCouponLink
        End Get
        Set(value As String)
            frontPageCouponLink = value
        End Set
    End Property
    ''' <summary>
    ''' This flag only records the choice. The lunch and dinner discount strings below are separate
    ''' fields, and they keep their values whichever way this is set.
    ''' </summary>
    Public Property vIsUseTimeSessionWebOrderDiscount() As Boolean
        Get
            Return isUseTimeSessionWebOrderDiscount
        End Get
        Set(value As Boolean)
            isUseTimeSessionWebOrderDiscount = value
        End Set
    End Property
    ''' <summary>
    ''' The discount is held as text, not as a number, and nothing is parsed when it is set. A value
    ''' that cannot be parsed is accepted here and shows up only where it is read.
    ''' </summary>
    Public Property vWebOrderlunchStrDiscount() As String
        Get
            Return webOrderlunchStrDiscount
        End Get
        Set(value As String)
            webOrderlunchStrDiscount = value
        End Set
    End Property
    ''' <summary>
    ''' This is separate from the lunch string. Setting one of the pair never fills in or clears the
    ''' other.
    ''' </summary>
    Public Property vWebOrderdinnerStrDiscount() As String
        Get
            Return webOrderdinnerStrDiscount
        End Get
        Set(value As String)
            webOrderdinnerStrDiscount = value
        End Set
    End Property
    ''' <summary>
    ''' The image string and vHomePageCouponLink are independent fields. An image with no link, or a
    ''' link with no image, is stored without complaint.
    ''' </summary>
    Public Property vHomePageCouponImage() As String
        Get
            Return homePageCouponImage
        End Get
        Set(value As String)
            homePageCouponImage = value
        End Set
    End Property
    Public Property vHomePageCouponLink() As String
        Get
            Return homePageCouponLink
        End Get
        Set(value As String)
            homePageCouponLink = value
        End Set
    End Property
    Public Property vIsCertifiedOrderByTotalItem() As Boolean
        Get
            Return isCertifiedOrderByTotalItem
        End Get
        Set(value As Boolean)
            isCertifiedOrderByTotalItem = value
        End Set
    End Property
    Public Property vIsRequestCertifiedBuffetDish() As Boolean
        Get
            Return isRequestCertifiedBuffetDish
        End Get
        Set(value As Boolean)
            isRequestCertifiedBuffetDish = value
        End Set
    End Property
    Public Property vIsAllowEnterChildrenAgeForGuest() As Boolean
        Get
            Return isAllowEnterChildrenAgeForGuest
        End Get
        Set(value As Boolean)
            isAllowEnterChildrenAgeForGuest = value
        End Set
    End Property
    ''' <summary>
    ''' This is an Integer selector with no range enforced. Any value is kept, including values that
    ''' no reader handles.
    ''' </summary>
    Public Property vDisplayTableOrderTextType() As Integer
        Get
            Return displayTableOrderTextType
        End Get
        Set(value As Integer)
            displayTableOrderTextType = value
        End Set
    End Property
    Public Property vDoNotAllowDeleteScaleItem() As Boolean
        Get
            Return doNotAllowDeleteScaleItem
        End Get
        Set(value As Boolean)
            doNotAllowDeleteScaleItem = value
        End Set
    End Property
    Public Property vIsShowGuestInfoOnDineTableLayout() As Boolean
        Get
            Return isShowGuestInfoOnDineTableLayout
        End Get
        Set(value As Boolean)
            isShowGuestInfoOnDineTableLayout = value
        End Set
    End Property
    Public Property vIsEnableUseTimesessionForMenu() As Boolean
        Get
            Return isEnableUseTimesessionForMenu
        End Get
        Set(value As Boolean)
            isEnableUseTimesessionForMenu = value
        End Set
    End Property
    ''' <summary>
    ''' The font size is an Integer, so fractional sizes cannot be held. For example, assigning 10.6
    ''' from a Double with Option Strict off rounds to 11 on conversion. Zero and negative sizes are
    ''' accepted as they are.
    ''' </summary>
    Public Property vOrderReceiptTotalFontSize() As Integer
        Get
            Return orderReceiptTotalFontSize
        End Get
        Set(value As Integer)
            orderReceiptTotalFontSize = value
        End Set
    End Property
    ''' <summary>
    ''' This property and the next two void-print flags are three separate fields. Setting this
    ''' general one does not set the packing or kitchen flags.
    ''' </summary>
    Public Property vDoNotPrintVoidReceipt() As Boolean
        Get
            Return doNotPrintVoidReceipt
        End Get
        Set(value As Boolean)
            doNotPrintVoidReceipt = value
        End Set
    End Property
    Public Property vDoNotPrintVoidPackingReceipt() As Boolean
        Get
            Return doNotPrintVoidPackingReceipt
        End Get
        Set(value As Boolean)
            doNotPrintVoidPackingReceipt = value
        End Set
    End Property
    Public Property vDoNotPrintVoidKitchenReceipt() As Boolean
        Get
            Return doNotPrintVoidKitchenReceipt
        End Get
        Set(value As Boolean)
            doNotPrintVoidKitchenReceipt = value
        End Set
    End Property
    Public Property vIsShowAddCCTipButton() As Boolean
        Get
            Return isShowAddCCTipButton
        End Get
        Set(value As Boolean)
            isShowAddCCTipButton = value
        End Set
    End Property
    ''' <summary>
    ''' This and vIsPopUpSelectAuthCodeForCheck are separate flags, so the credit card choice and
    ''' the check choice can differ.
    ''' </summary>
    Public Property vIsPopUpSelectAuthCodeForCreditCard() As Boolean
        Get
            Return isPopUpSelectAuthCodeForCreditCard
        End Get
        Set(value As Boolean)
            isPopUpSelectAuthCodeForCreditCard = value
        End Set
    End Property
    Public Property vIsPopUpSelectAuthCodeForCheck() As Boolean
        Get
            Return isPopUpSelectAuthCodeForCheck
        End Get
        Set(value As Boolean)
            isPopUpSelectAuthCodeForCheck = value
        End Set
    End Property
    Public Property vDoNotAutoAddChangeForTipWhenPayCreditCard() As Boolean
        Get
            Return doNotAutoAddChangeForTipWhenPayCreditCard
        End Get
        Set(value As Boolean)
            doNotAutoAddChangeForTipWhenPayCreditCard = value
        End Set
    End Property
    ''' <summary>
    ''' The footer text is stored verbatim, with any embedded line breaks and spacing kept as they
    ''' are.
    ''' </summary>
    Public Property vDailyReportFooter() As String
        Get
            Return dailyReportFooter
        End Get
        Set(value As String)
            dailyReportFooter = value
        End Set
    End Property
    Public Property vDoNotShowRefundOnLastPayment() As Boolean
        Get
            Return doNotShowRefundOnLastPayment
        End Get
        Set(value As Boolean)
            doNotShowRefundOnLastPayment = value
        End Set
    End Property
    Public Property vIsShowEmployeeLoginIDOnTimeCardReport() As Boolean
        Get
            Return isShowEmployeeLoginIDOnTimeCardReport
        End Get
        Set(value As Boolean)
            isShowEmployeeLoginIDOnTimeCardReport = value
        End Set
    End Property
    ''' <summary>
    ''' This threshold is a plain Integer. Zero and negative values are stored as given, and any
    ''' comparison against it happens only in the code that reads it.
    ''' </summary>
    Public Property vLessThanNDishAndPrintEmptyLine() As Integer
        Get
            Return lessThanNDishAndPrintEmptyLine
        End Get
        Set(value As Integer)
            lessThanNDishAndPrintEmptyLine = value
        End Set
    End Property
    Public Property vIsPopUpSelectPaymentType() As Boolean
        Get
            Return isPopUpSelectPaymentType
        End Get
        Set(value As Boolean)
            isPopUpSelectPaymentType = value
        End Set
    End Property
    Public Property vIsUseChargeitProWebServicePayment() As Boolean
        Get
            Return isUseChargeitProWebServicePayment
        End Get
        Set(value As Boolean)
            isUseChargeitProWebServicePayment = value
        End Set
    End Property
    ''' <summary>
    ''' This is a count separate from vNEmptySpaceBetweenDishName and from the Boolean
    ''' vIsEmptySpaceBetweenDishNameForReceipt. Each is stored on its own.
    ''' </summary>
    Public Property vNEmptyLinesAfterDishNameOnReceipt() As Integer
        Get
            Return nEmptyLinesAfterDishNameOnReceipt
        End Get
        Set(value As Integer)
            nEmptyLinesAfterDishNameOnReceipt = value
        End Set
    End Property
    Public Property vIsEnableAutoGenerateIngredientReportforAllStore() As Boolean
        Get
            Return isEnableAutoGenerateIngredientReportforAllStore
        End Get
        Set(value As Boolean)
            isEnableAutoGenerateIngredientReportforAllStore = value
        End Set
    End Property
    Public Property vIsEnableUpdateIngredientInStockForCMS() As Boolean
        Get
            Return isEnableUpdateIngredientInStockForCMS
        End Get
        Set(value As Boolean)
            isEnableUpdateIngredientInStockForCMS = value
        End Set
    End Property
    ''' <summary>
    ''' The store ID is kept as a string, not a number. For example, a value such as "007" keeps its
    ''' leading zeros, and an empty string is accepted.
    ''' </summary>
    Public Property vCentralKitchenStoreID() As String
        Get
            Return centralKitchenStoreID
        End Get
        Set(value As String)
            centralKitchenStoreID = value
        End Set
    End Property
    ''' <summary>
    ''' This flag and vSettingForKitchenPrinterAndDisplayXml are independent. Turning the flag on
    ''' does not check that the XML string is set or well formed.
    ''' </summary>
    Public Property vIsEnableAutoSettingForKitchenPrinterAndDisplayXml() As Boolean
        Get
            Return isEnableAutoSettingForKitchenPrinterAndDisplayXml
        End Get
        Set(value As Boolean)
            isEnableAutoSettingForKitchenPrinterAndDisplayXml = value
        End Set
    End Property
    ''' <summary>
    ''' The XML is held as a raw string and is not parsed or validated when it is assigned.
    ''' </summary>
    Public Property vSettingForKitchenPrinterAndDisplayXml() As String
        Get
            Return settingForKitchenPrinterAndDisplayXml
        End Get
        Set(value As String)
            settingForKitchenPrinterAndDisplayXml = value
        End Set
    End Property
    ''' <summary>
    ''' This flag and vAutoBatchCreditCardTime are stored separately. The time keeps its value
    ''' whether the flag is on or off.
    ''' </summary>
    Public Property vIsSetAutoBatchCreditCard() As Boolean
        Get
            Return isSetAutoBatchCreditCard
        End Get
        Set(value As Boolean)
            isSetAutoBatchCreditCard = value
        End Set
    End Property
    ''' <summary>
    ''' The whole DateTime is stored, including its date part, its time part and its Kind. Nothing
    ''' here strips the date, so a reader that wants only the time of day must take it from the
    ''' value itself.
    ''' </summary>
    Public Property vAutoBatchCreditCardTime() As DateTime
        Get
            Return autoBatchCreditCardTime
        End Get
        Set(value As DateTime)
            autoBatchCreditCardTime = value
        End Set
    End Property
    Public Property vRequirePasswordForMemo() As Boolean
        Get
            Return requirePasswordForMemo
        End Get
        Set(value As Boolean)
            requirePasswordForMemo = value
        End Set
    End Property
    Public Property vUseTableGroupAdvanceSetting() As Boolean
        Get
            Return useTableGroupAdvanceSetting
        End Get
        Set(value As Boolean)
            useTableGroupAdvanceSetting = value
        End Set
    End Property
    ''' <summary>
    ''' This Integer count is unchecked, so negative or zero values are kept as given.
    ''' </summary>
    Public Property vNEmptySpaceBetweenDishName() As Integer
        Get
            Return nEmptySpaceBetweenDishName
        End Get
        Set(value As Integer)
            nEmptySpaceBetweenDishName = value
        End Set
    End Property
    ''' <summary>
    ''' This property and vDoNotUsePickupForWebOrder are separate flags. Both can be True together,
    ''' because neither setter looks at the other.
    ''' </summary>
    Public Property vDoNotUseDeliveryForWebOrder() As Boolean
        Get
            Return doNotUseDeliveryForWebOrder
        End Get
        Set(value As Boolean)
            doNotUseDeliveryForWebOrder = value
        End Set
    End Property
    Public Property vDoNotUsePickupForWebOrder() As Boolean
        Get
            Return doNotUsePickupForWebOrder
        End Get
        Set(value As Boolean)
            doNotUsePickupForWebOrder = value
        End Set
    End Property
    Public Property vIsShowTipFieldOnReceipt() As Boolean
        Get
            Return isShowTipFieldOnReceipt
        End Get
        Set(value As Boolean)
            isShowTipFieldOnReceipt = value
        End Set
    End Property
    Public Property vIsUseAutoSendEmail() As Boolean
        Get
            Return isUseAutoSendEmail
        End Get
        Set(value As Boolean)
            isUseAutoSendEmail = value
        End Set
    End Property
    Public Property vDoNotPrintNumberOfPrint() As Boolean
        Get
            Return doNotPrintNumberOfPrint
        End Get
        Set(value As Boolean)
            doNotPrintNumberOfPrint = value
        End Set
    End Property
    Public Property vIsEnableSynchGiftCardTransaction() As Boolean
        Get
            Return isEnableSynchGiftCardTransaction
        End Get
        Set(value As Boolean)
            isEnableSynchGiftCardTransaction = value
        End Set
    End Property
    Public Property vDoNotPrintDiscountOnKitchen() As Boolean
        Get
            Return doNotPrintDiscountOnKitchen
        End Get
        Set(value As Boolean)
            doNotPrintDiscountOnKitchen = value
        End Set
    End Property
    Public Property vIsShowEmployeeSaleReportButtonOnTimeCard() As Boolean
        Get
            Return isShowEmployeeSaleReportButtonOnTimeCard
        End Get
        Set(value As Boolean)
            isShowEmployeeSaleReportButtonOnTimeCard = value
        End Set
    End Property
    Public Property vIsOnlyOpenDrawerEmployeeCanOpen() As Boolean
        Get
            Return IsOnlyOpenDrawerEmployeeCanOpen
        End Get
        Set(value As Boolean)
            IsOnlyOpenDrawerEmployeeCanOpen = value
        End Set
    End Property
    Public Property vIsPopUpSelectDiscountType() As Boolean
        Get
            Return isPopUpSelectDiscountType
        End Get
        Set(value As Boolean)
            isPopUpSelectDiscountType = value
        End Set
    End Property
    Public Property vIsShowAccountReceived() As Boolean
        Get
            Return isShowAccountReceived
        End Get
        Set(value As Boolean)
            isShowAccountReceived = value
        End Set
    End Property
    Public Property vIsPrintInvoiceTime() As Boolean
        Get
            Return isPrintInvoiceTime
        End Get
        Set(value As Boolean)
            isPrintInvoiceTime = value
        End Set
    End Property
    ''' <summary>
    ''' This property and the next two strings are three independent fields. Setting one does not
    ''' require or check the others, and each getter returns its string exactly as it was set.
    ''' </summary>
    Public Property vGlobalTransportUserID() As String
        Get
            Return globalTransportUserID
        End Get
        Set(value As String)
            globalTransportUserID = value
        End Set
    End Property
    Public Property vGlobalTransportPassword() As String
        Get
            Return globalTransportPassword
        End Get
        Set(value As String)
            globalTransportPassword = value
        End Set
    End Property
    Public Property vGlobalTransportWsUrl() As String
        Get
            Return globalTransportWsUrl
        End Get
        Set(value As String)
            globalTransportWsUrl = value
        End Set
    End Property
    Public Property vIsPrintEmployeeSaleReportForSignOut() As Boolean
        Get
            Return isPrintEmployeeSaleReportForSignOut
        End Get
        Set(value As Boolean)
            isPrintEmployeeSaleReportForSignOut = value
        End Set
    End Property
    Public Property vIsShowPriceChangeOnReceipt() As Boolean
        Get
            Return isShowPriceChangeOnReceipt
        End Get
        Set(value As Boolean)
            isShowPriceChangeOnReceipt = value
        End Set
    End Property
    Public Property vDoNotPrintCashierLiabilityReport() As Boolean
        Get
            Return doNotPrintCashierLiabilityReport
        End Get
        Set(value As Boolean)
            doNotPrintCashierLiabilityReport = value
        End Set
    End Property
    Public Property vUseCounterReport() As Boolean
        Get
            Return useCounterReport
        End Get
        Set(value As Boolean)
            useCounterReport = value
        End Set
    End Property
    Public Property vIsShowTotalDeliveryOnTakeOutScreen() As Boolean
        Get
            Return isShowTotalDeliveryOnTakeOutScreen
        End Get
        Set(value As Boolean)
            isShowTotalDeliveryOnTakeOutScreen = value
        End Set
    End Property
    ''' <summary>
    ''' This flag and the three ws web order strings that follow are separate fields. Turning the
    ''' flag on does not check that the login ID, password or address are filled in.
    ''' </summary>
    Public Property vIsUseWsWebServerGetNewOrder() As Boolean
        Get
            Return isUseWsWebServerGetNewOrder
        End Get
        Set(value As Boolean)
            isUseWsWebServerGetNewOrder = value
        End Set
    End Property
    Public Property vWsWeborderLoginID() As String
        Get
            Return wsWeborderLoginID
        End Get
        Set(value As String)
            wsWeborderLoginID = value
        End Set
    End Property
    Public Property vWsWebOrderPassword() As String
        Get
            Return wsWebOrderPassword
        End Get
        Set(value As String)
            wsWebOrderPassword = value
        End Set
    End Property
    Public Property vWsWebOrderWebServicesAddress() As String
        Get
            Return wsWebOrderWebServicesAddress
        End Get
        Set(value As String)
            wsWebOrderWebServicesAddress = value
        End Set
    End Property
    Public Property vIsEnableSynDataFromCMS() As Boolean
        Get
            Return isEnableSynDataFromCMS
        End Get
        Set(value As Boolean)
            isEnableSynDataFromCMS = value
        End Set
    End Property
    ''' <summary>
    ''' This holds a sqlSettingInfo value and vSqlSettingForCustomer holds a string in its own
    ''' field. Neither setter updates the other, so keeping the two in step is up to the caller.
    ''' </summary>
    Public Property vCustomerSqlInfo() As sqlSettingInfo
        Get
            Return customerSqlInfo
        End Get
        Set(value As sqlSettingInfo)
            customerSqlInfo = value
        End Set
    End Property
    Public Property vSqlSettingForCustomer() As String
        Get
            Return sqlSettingForCustomer
        End Get
        Set(value As String)
            sqlSettingForCustomer = value
        End Set
    End Property
    Public Property vIsUseSaveWebOrderInPosSystem() As Boolean
        Get
            Return isUseSaveWebOrderInPosSystem
        End Get
        Set(value As Boolean)
            isUseSaveWebOrderInPosSystem = value
        End Set
    End Property
    Public Property vEnableReceiptPrinterExName() As Boolean
        Get
            Return enableReceiptPrinterExName
        End Get
        Set(value As Boolean)
            enableReceiptPrinterExName = value
        End Set
    End Property
    Public Property vIsPrintPaidStatusOnCallingReceipt() As Boolean
        Get
            Return isPrintPaidStatusOnCallingReceipt
        End Get
        Set(value As Boolean)
            isPrintPaidStatusOnCallingReceipt = value
        End Set
    End Property
    Public Property vIsDeliveryPrintCallingNo() As Boolean
        Get
            Return isDeliveryPrintCallingNo
        End Get
        Set(value As Boolean)
            isDeliveryPrintCallingNo = value
        End Set
    End Property
    ''' <summary>
    ''' The distance is a Double with no check. Fractional values such as 2.5 are kept, and zero,
    ''' negative values and NaN are stored as given.
    ''' </summary>
    Public Property vWebOrderDeliveryWithinNMiles() As Double
        Get
            Return webOrderDeliveryWithinNMiles
        End Get
        Set(value As Double)
            webOrderDeliveryWithinNMiles = value
        End Set
    End Property
    Public Property vIsUseWeorderOpenTimeDetail() As Boolean
        Get
            Return isUseWeorderOpenTimeDetail
        End Get
        Set(value As Boolean)
            isUseWeorderOpenTimeDetail = value
        End Set
    End Property
    ''' <summary>
    ''' The open-time detail is raw text that is not parsed here. It is stored apart from the
    ''' vIsUseWeorderOpenTimeDetail flag, so it can hold text while that flag is False.
    ''' </summary>
    Public Property vWebOrderOpenTimeDetail() As String
        Get
            Return webOrderOpenTimeDetail
        End Get
        Set(value As String)
            webOrderOpenTimeDetail = value
        End Set
    End Property
    ''' <summary>
    ''' This is an Integer selector with no allowed set enforced in this property.
    ''' </summary>
    Public Property vGiftCardMethod() As Integer
        Get
            Return giftCardMethod
        End Get
        Set(value As Integer)
            giftCardMethod = value
        End Set
    End Property
    Public Property vTypeTipTimeCardReport() As Integer
        Get
            Return typeTipTimeCardReport
        End Get
        Set(value As Integer)
            typeTipTimeCardReport = value
        End Set
    End Property
    ''' <summary>
    ''' The limit is stored as a Double with no sign or range check. Any comparison against an
    ''' amount happens only in the code that reads it.
    ''' </summary>
    Public Property vLimitCreditCardForPaid() As Double
        Get
            Return limitCreditCardForPaid
        End Get
        Set(value As Double)
            limitCreditCardForPaid = value
        End Set
    End Property
    ''' <summary>
    ''' This limit is separate from vLimitCreditCardForPaid. Setting one does not change the other.
    ''' </summary>
    Public Property vLimitAmountForDelivery() As Double
        Get
            Return limitAmountForDelivery
        End Get
        Set(value As Double)
            limitAmountForDelivery = value
        End Set
    End Property
    Public Property vUseRunnerKitchenDisplay() As Boolean
        Get
            Return useRunnerKitchenDisplay
        End Get
        Set(value As Boolean)
            useRunnerKitchenDisplay = value
        End Set
    End Property
    Public Property vIsUse24HourTimeForIngredientReport() As Boolean
        Get
            Return isUse24HourTimeForIngredientReport
        End Get
        Set(value As Boolean)
            isUse24HourTimeForIngredientReport = value
        End Set
    End Property
    Public Property vIsAutoRefillStockIn() As Boolean
        Get
            Return isAutoRefillStockIn
        End Get
        Set(value As Boolean)
            isAutoRefillStockIn = value
        End Set
    End Property
    Public Property vIsShowPayByPaymentTypeButton() As Boolean
        Get
            Return isShowPayByPaymentTypeButton
        End Get
        Set(value As Boolean)
            isShowPayByPaymentTypeButton = value
        End Set
    End Property
    Public Property vIsUseCookingStylePrice() As Boolean
        Get
            Return isUseCookingStylePrice
        End Get
        Set(value As Boolean)
            isUseCookingStylePrice = value
        End Set
    End Property
    Public Property vEnableExtraTipButton() As Boolean
        Get
            Return enableExtraTipButton
        End Get
        Set(value As Boolean)
            enableExtraTipButton = value
        End Set
    End Property
    Public Property vDoNotAllowOnlineOrderThisTime() As Boolean
        Get
            Return doNotAllowOnlineOrderThisTime
        End Get
        Set(value As Boolean)
            doNotAllowOnlineOrderThisTime = value
        End Set
    End Property
    Public Property vCancelGroupDiscountIfUseDiscCoupon() As Boolean
        Get
            Return cancelGroupDiscountIfUseDiscCoupon
        End Get
        Set(value As Boolean)
            cancelGroupDiscountIfUseDiscCoupon = value
        End Set
    End Property
    Public Property vRequirePasswordForOpenPrice() As Boolean
        Get
            Return requirePasswordForOpenPrice
        End Get
        Set(value As Boolean)
            requirePasswordForOpenPrice = value
        End Set
    End Property
    Public Property vIsAppointmentNextDay() As Boolean
        Get
            Return isAppointmentNextDay
        End Get
        Set(value As Boolean)
            isAppointmentNextDay = value
        End Set
    End Property
    ''' <summary>
    ''' Minutes are held as a Double, so fractional values survive. For example, 1.5 is stored as
    ''' 1.5, not rounded to 2.
    ''' </summary>
    Public Property vNotifyToClientAppointmentInNMinutes() As Double
        Get
            Return notifyToClientAppointmentInNMinutes
        End Get
        Set(value As Double)
            notifyToClientAppointmentInNMinutes = value
        End Set
    End Property
    ''' <summary>
    ''' The start and stop times are independent fields. Nothing here checks that the stop is after
    ''' the start, so a stop of 09:00 with a start of 17:00 is stored as given.
    ''' </summary>
    Public Property vAppointmentStartTime() As DateTime
        Get
            Return appointmentStartTime
        End Get
        Set(value As DateTime)
            appointmentStartTime = value
        End Set
    End Property
    Public Property vAppointmentStopTime() As DateTime
        Get
            Return appointmentStopTime
        End Get
        Set(value As DateTime)
            appointmentStopTime = value
        End Set
    End Property
    Public Property vIsUseLowestPriceForAutoDiscount() As Boolean
        Get
            Return isUseLowestPriceForAutoDiscount
        End Get
        Set(value As Boolean)
            isUseLowestPriceForAutoDiscount = value
        End Set
    End Property
    Public Property vIsShowDeliveyFeeOnOrderScreen() As Boolean
        Get
            Return isShowDeliveyFeeOnOrderScreen
        End Get
        Set(value As Boolean)
            isShowDeliveyFeeOnOrderScreen = value
        End Set
    End Property
    ''' <summary>
    ''' There are 14 group discount strings in all, numbered 1 to 14. They are declared 8 to 14
    ''' first and then 1 to 7. The order of declaration does not affect anything, since each
    ''' property touches only its own field.
    ''' </summary>
    Public Property vGroupDisc8() As String
        Get
            Return groupDisc8
        End Get
        Set(value As String)
            groupDisc8 = value
        End Set
    End Property
    Public Property vGroupDisc9() As String
        Get
            Return groupDisc9
        End Get
        Set(value As String)
            groupDisc9 = value
        End Set
    End Property
    Public Property vGroupDisc10() As String
        Get
            Return groupDisc10
        End Get
        Set(value As String)
            groupDisc10 = value
        End Set
    End Property
    Public Property vGroupDisc11() As String
        Get
            Return groupDisc11
        End Get
        Set(value As String)
            groupDisc11 = value
        End Set
    End Property
    Public Property vGroupDisc12() As String
        Get
            Return groupDisc12
        End Get
        Set(value As String)
            groupDisc12 = value
        End Set
    End Property
    Public Property vGroupDisc13() As String
        Get
            Return groupDisc13
        End Get
        Set(value As String)
            groupDisc13 = value
        End Set
    End Property
    Public Property vGroupDisc14() As String
        Get
            Return groupDisc14
        End Get
        Set(value As String)
            groupDisc14 = value
        End Set
    End Property
    ''' <summary>
    ''' The numbering resumes at 1 here. vGroupDisc1 is a separate field and is not linked to
    ''' vGroupDisc8 or any other group discount string.
    ''' </summary>
    Public Property vGroupDisc1() As String
        Get
            Return groupDisc1
        End Get
        Set(value As String)
            groupDisc1 = value
        End Set
    End Property
    Public Property vGroupDisc2() As String
        Get
            Return groupDisc2
        End Get
        Set(value As String)
            groupDisc2 = value
        End Set
    End Property
    Public Property vGroupDisc3() As String
        Get
            Return groupDisc3
        End Get
        Set(value As String)
            groupDisc3 = value
        End Set
    End Property
    Public Property vGroupDisc4() As String
        Get
            Return groupDisc4
        End Get
        Set(value As String)
            groupDisc4 = value
        End Set
    End Property
    Public Property vGroupDisc5() As String
        Get
            Return groupDisc5
        End Get
        Set(value As String)
            groupDisc5 = value
        End Set
    End Property
    Public Property vGroupDisc6() As String
        Get
            Return groupDisc6
        End Get
        Set(value As String)
            groupDisc6 = value
        End Set
    End Property
    Public Property vGroupDisc7() As String
        Get
            Return groupDisc7
        End Get
        Set(value As String)
            groupDisc7 = value
        End Set
    End Property
    ''' <summary>
    ''' This starting invoice number is held as a Double. Whole numbers are exact up to 2^53, so a
    ''' value such as 1000001 reads back unchanged. A fractional value would also be stored as
    ''' given.
    ''' </summary>
    Public Property vInvoiceNoStartWithNNumber() As Double
        Get
            Return invoiceNoStartWithNNumber
        End Get
        Set(value As Double)
            invoiceNoStartWithNNumber = value
        End Set
    End Property
    Public Property vRequirePasswordForOpenDrawer() As Boolean
        Get
            Return requirePasswordForOpenDrawer
        End Get
        Set(value As Boolean)
            requirePasswordForOpenDrawer = value
        End Set
    End Property
    ''' <summary>
    ''' This is one of three printer-name flags, together with vEnableReceiptPrinterExName and
    ''' vEnableKitchenPrinterExName. Each is a separate field, and none of them fills in or checks
    ''' the printer name strings.
    ''' </summary>
    Public Property vEnablePackingPrinterExName() As Boolean
        Get
            Return enablePackingPrinterExName
        End Get
        Set(value As Boolean)
            enablePackingPrinterExName = value
        End Set
    End Property
    Public Property vDoNotDoItemDiscountForLiqour() As Boolean
        Get
            Return doNotDoItemDiscountForLiqour
        End Get
        Set(value As Boolean)
            doNotDoItemDiscountForLiqour = value
        End Set
    End Property
    Public Property vIsShowPopSelectDiscountForAllDishItem() As Boolean
        Get
            Return isShowPopSelectDiscountForAllDishItem
        End Get
        Set(value As Boolean)
            isShowPopSelectDiscountForAllDishItem = value
        End Set
    End Property
    ''' <summary>
    ''' The property name starts with a lowercase "vis", unlike its siblings. Because Visual Basic
    ''' ignores case in identifiers, callers may write it either way.
    ''' </summary>
    Public Property visUseAutoSubDishFollowByOrderDishDisplayScreen() As Boolean
        Get
            Return isUseAutoSubDishFollowByOrderDishDisplayScreen
        End Get
        Set(value As Boolean)
            isUseAutoSubDishFollowByOrderDishDisplayScreen = value
        End Set
    End Property
    Public Property vDoNotChangeFontSizeForDishButton() As Boolean
        Get
            Return doNotChangeFontSizeForDishButton
        End Get
        Set(value As Boolean)
            doNotChangeFontSizeForDishButton = value
        End Set
    End Property
    Public Property vDoNotChangeFontSizeForCategoryButton() As Boolean
        Get
            Return doNotChangeFontSizeForCategoryButton
        End Get
        Set(value As Boolean)
            doNotChangeFontSizeForCategoryButton = value
        End Set
    End Property
    ''' <summary>
    ''' The font name is stored as text with no check that such a font exists. An empty string or
    ''' Nothing is kept as given.
    ''' </summary>
    Public Property vDisplayFontNameForButton() As String
        Get
            Return displayFontNameForButton
        End Get
        Set(value As String)
            displayFontNameForButton = value
        End Set
    End Property
    ''' <summary>
    ''' Dish and category button sizes are separate Doubles, so a value such as 10.5 keeps its
    ''' fraction. Neither is changed by the doNotChangeFontSize flags above, which are separate
    ''' fields.
    ''' </summary>
    Public Property vDisplayFontSizeForDishButton() As Double
        Get
            Return displayFontSizeForDishButton
        End Get
        Set(value As Double)
            displayFontSizeForDishButton = value
        End Set
    End Property
    Public Property vDisplayFontSizeForCategoryButton() As Double
        Get
            Return displayFontSizeForCategoryButton
        End Get
        Set(value As Double)
            displayFontSizeForCategoryButton = value
        End Set
    End Property
    ''' <summary>
    ''' The print font name is independent of vDisplayFontNameForButton. The two may differ, and
    ''' setting one never copies it into the other.
    ''' </summary>
    Public Property vFontNameForPrinting() As String
        Get
            Return fontNameForPrinting
        End Get
        Set(value As String)
            fontNameForPrinting = value
        End Set
    End Property
    Public Property vEnableKitchenPrinterExName() As Boolean
        Get
            Return enableKitchenPrinterExName
        End Get
        Set(value As Boolean)
            enableKitchenPrinterExName = value
        End Set
    End Property
    ''' <summary>
    ''' This and the next five properties hold six separate printer name strings, one per order
    ''' kind. The strings are stored without any check that a printer by that name exists. An empty
    ''' string and Nothing are both accepted.
    ''' </summary>
    Public Property vPrinterNameExDelivery() As String
        Get
            Return printerNameExDelivery
        End Get
        Set(value As String)
            printerNameExDelivery = value
        End Set
    End Property
    Public Property vPrinterNameExPickUp() As String
        Get
            Return printerNameExPickUp
        End Get
        Set(value As String)
            printerNameExPickUp = value
        End Set
    End Property
    Public Property vPrinterNameExToGo() As String
        Get
            Return printerNameExToGo
        End Get
        Set(value As String)
            printerNameExToGo = value
        End Set
    End Property
    Public Property vPrinterNameExStay() As String
        Get
            Return printerNameExStay
        End Get
        Set(value As String)
            printerNameExStay = value
        End Set
    End Property
    Public Property vPrinterNameExDineIn() As String
        Get
            Return printerNameExDineIn
        End Get
        Set(value As String)
            printerNameExDineIn = value
        End Set
    End Property
    Public Property vPrinterNameExBar() As String
        Get
            Return printerNameExBar
        End Get
        Set(value As String)
            printerNameExBar = value
        End Set
    End Property
    ''' <summary>
    ''' This flag is separate from vIsDeliveryPrintCallingNo. Setting it for pickup does not change
    ''' the delivery setting.
    ''' </summary>
    Public Property vIsPickUpPrintCallingNo() As Boolean
        Get
            Return isPickUpPrintCallingNo
        End Get
        Set(value As Boolean)
            isPickUpPrintCallingNo = value
        End Set
    End Property
    Public Property vIsShowOrderTipForTimeCardReport() As Boolean
        Get
            Return isShowOrderTipForTimeCardReport
        End Get
        Set(value As Boolean)
            isShowOrderTipForTimeCardReport = value
        End Set
    End Property
    ''' <summary>
    ''' This Boolean and the Integer vNEmptySpaceBetweenDishName are separate fields. Setting this
    ''' flag does not change the count, and a count of zero stays zero.
    ''' </summary>
    Public Property vIsEmptySpaceBetweenDishNameForReceipt() As Boolean
        Get
            Return isEmptySpaceBetweenDishNameForReceipt
        End Get
        Set(value As Boolean)
            isEmptySpaceBetweenDishNameForReceipt = value
        End Set
    End Property
End Class

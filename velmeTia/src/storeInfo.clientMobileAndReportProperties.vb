' Exposes store settings as public read-write properties, each prefixed with v and forwarding to a
' field whose name is the property name without that v, matched case-insensitively as Visual Basic
' always does. Every getter returns its field and every setter assigns the incoming value
' unchanged, with no validation, clamping, conversion or change notification, so nothing here
' alters a value between a set and a later get. No property reads or writes another property's
' field, so settings can be assigned in any order and related ones must each be set separately. As
' plain public read-write properties they are members that XmlSerializer and Json.NET, whose
' namespaces are imported, pick up by default, and the exact property spelling becomes the element
' or key name.
Imports System.Xml.Serialization
Imports Newtonsoft.Json

Partial Public Class storeInfo
    ''' <summary>
    ''' String wrapper: the setter stores whatever it receives, including Nothing or an empty
    ''' string, and the getter returns that same value, so a caller reading it must itself allow for
    ''' Nothing.
    ''' </summary>
    Public Property vDonotAllowOnlineOrderNote As String
        Get
            Return donotAllowOnlineOrderNote
        End Get
        Set(value As String)
            donotAllowOnlineOrderNote = value
        End Set
    End Property

    ''' <summary>
    ''' Kept as a String although the name ends in ID, so no numeric parsing happens here; a value
    ''' such as "07" reads back as "07", not 7, and any text at all is accepted.
    ''' </summary>
    Public Property vFreeCouponItemFoodTypeID As String
        Get
            Return freeCouponItemFoodTypeID
        End Get
        Set(value As String)
            freeCouponItemFoodTypeID = value
        End Set
    End Property

    Public Property vSelfOrderHelpMsg As String
        Get
            Return selfOrderHelpMsg
        End Get
        Set(value As String)
            selfOrderHelpMsg = value
        End Set
    End Property

    ''' <summary>
    ''' Boolean flag; where implicit conversion is allowed, a caller assigning a number gets Visual
    ''' Basic's rule that any nonzero value becomes True, so assigning 5 reads back as True and only
    ''' 0 reads back as False.
    ''' </summary>
    Public Property vIsUseTaxIncludedForLiqour As Boolean
        Get
            Return isUseTaxIncludedForLiqour
        End Get
        Set(value As Boolean)
            isUseTaxIncludedForLiqour = value
        End Set
    End Property

    ''' <summary>
    ''' Independent of vIsPrintTipDetailReportForTimeCardSignOut and every other flag; setting one
    ''' never changes another, so callers that need several tip-report flags to agree must assign
    ''' each one.
    ''' </summary>
    Public Property vIsShowTipDetailReportBeforeSignOut As Boolean
        Get
            Return isShowTipDetailReportBeforeSignOut
        End Get
        Set(value As Boolean)
            isShowTipDetailReportBeforeSignOut = value
        End Set
    End Property

    Public Property vIsAutoSendReportAfterBatchClose As Boolean
        Get
            Return isAutoSendReportAfterBatchClose
        End Get
        Set(value As Boolean)
            isAutoSendReportAfterBatchClose = value
        End Set
    End Property

    Public Property vIsShowOtherDetailOnTimeCardReport As Boolean
        Get
            Return isShowOtherDetailOnTimeCardReport
        End Get
        Set(value As Boolean)
            isShowOtherDetailOnTimeCardReport = value
        End Set
    End Property

    Public Property vDoNotShowViewMyHourInTimeCard As Boolean
        Get
            Return doNotShowViewMyHourInTimeCard
        End Get
        Set(value As Boolean)
            doNotShowViewMyHourInTimeCard = value
        End Set
    End Property

    Public Property vIsPrintAllEmployeeTimeCardReportShort As Boolean
        Get
            Return isPrintAllEmployeeTimeCardReportShort
        End Get
        Set(value As Boolean)
            isPrintAllEmployeeTimeCardReportShort = value
        End Set
    End Property

    ''' <summary>
    ''' Row count paired with vMyFoodTypeItemLayoutNColumnItem below; the two are stored separately
    ''' and nothing here checks that either is positive, so 0 or -3 is stored and read back exactly
    ''' as given.
    ''' </summary>
    Public Property vMyFoodTypeItemLayoutNRowItem As Integer
        Get
            Return myFoodTypeItemLayoutNRowItem
        End Get
        Set(value As Integer)
            myFoodTypeItemLayoutNRowItem = value
        End Set
    End Property

    ''' <summary>
    ''' Column half of the pair above; for example, setting rows to 3 and columns to 4 reads back 3
    ''' and 4, and any combined figure is left to whatever code reads both.
    ''' </summary>
    Public Property vMyFoodTypeItemLayoutNColumnItem As Integer
        Get
            Return myFoodTypeItemLayoutNColumnItem
        End Get
        Set(value As Integer)
            myFoodTypeItemLayoutNColumnItem = value
        End Set
    End Property
    Public Property vIsUseLargeSummaryReport As Boolean
        Get
            Return isUseLargeSummaryReport
        End Get
        Set(value As Boolean)
            isUseLargeSummaryReport = value
        End Set
    End Property
    Public Property vDisableAddDishForOrderHistory As Boolean
        Get
            Return disableAddDishForOrderHistory
        End Get
        Set(value As Boolean)
            disableAddDishForOrderHistory = value
        End Set
    End Property
    ''' <summary>
    ''' First of three parallel flags for cooking style, accessory and request; each has its own
    ''' field and none of them is derived from the others.
    ''' </summary>
    Public Property vIsAlwayShowSearchAbbrButtonForCookingStyle As Boolean
        Get
            Return isAlwayShowSearchAbbrButtonForCookingStyle
        End Get
        Set(value As Boolean)
            isAlwayShowSearchAbbrButtonForCookingStyle = value
        End Set
    End Property
    Public Property vIsAlwayShowSearchAbbrButtonForAccessory As Boolean
        Get
            Return isAlwayShowSearchAbbrButtonForAccessory
        End Get
        Set(value As Boolean)
            isAlwayShowSearchAbbrButtonForAccessory = value
        End Set
    End Property
    ''' <summary>
    ''' Note the capital E in SEarch: XmlSerializer matches element names case-sensitively, so
    ''' stored XML must use this exact casing, while Json.NET by default also accepts a
    ''' case-insensitive key match when reading.
    ''' </summary>
    Public Property vIsAlwayShowSEarchAbbrButtonForRequest As Boolean
        Get
            Return isAlwayShowSEarchAbbrButtonForRequest
        End Get
        Set(value As Boolean)
            isAlwayShowSEarchAbbrButtonForRequest = value
        End Set
    End Property
    Public Property vDoNotIncludeAutoOptionForSelfOrder As Boolean
        Get
            Return doNotIncludeAutoOptionForSelfOrder
        End Get
        Set(value As Boolean)
            doNotIncludeAutoOptionForSelfOrder = value
        End Set
    End Property
    ''' <summary>
    ''' Stored verbatim as text; no format check and no normalisation of separators or letter case
    ''' happens here, so two spellings of the same address are kept as different strings.
    ''' </summary>
    Public Property vServerAllPhyicalNetworkMacAddress As String
        Get
            Return serverAllPhyicalNetworkMacAddress
        End Get
        Set(value As String)
            serverAllPhyicalNetworkMacAddress = value
        End Set
    End Property
    Public Property vIsPrintOrderDishByAlphabet As Boolean
        Get
            Return isPrintOrderDishByAlphabet
        End Get
        Set(value As Boolean)
            isPrintOrderDishByAlphabet = value
        End Set
    End Property
    ''' <summary>
    ''' Order-level void flag, kept apart from the dish-level flag that follows; either can be True
    ''' while the other is False.
    ''' </summary>
    Public Property vIsReportVoidOrderTransactionInMail As Boolean
        Get
            Return isReportVoidOrderTransactionInMail
        End Get
        Set(value As Boolean)
            isReportVoidOrderTransactionInMail = value
        End Set
    End Property
    Public Property vIsReportVoidDishTransactionInMail As Boolean
        Get
            Return isReportVoidDishTransactionInMail
        End Get
        Set(value As Boolean)
            isReportVoidDishTransactionInMail = value
        End Set
    End Property
    Public Property vIsShowOrderPaymentDetailInReport As Boolean
        Get
            Return isShowOrderPaymentDetailInReport
        End Get
        Set(value As Boolean)
            isShowOrderPaymentDetailInReport = value
        End Set
    End Property
    ''' <summary>
    ''' Plain flag; the setter stores the Boolean as given and nothing here recalculates any stored
    ''' surcharge or tax amount when it changes.
    ''' </summary>
    Public Property vDoNotIncludedTaxForSurcharge As Boolean
        Get
            Return doNotIncludedTaxForSurcharge
        End Get
        Set(value As Boolean)
            doNotIncludedTaxForSurcharge = value
        End Set
    End Property
    ''' <summary>
    ''' Store identifier kept as a String, so leading zeros and letters are preserved and no lookup
    ''' or existence check happens on assignment.
    ''' </summary>
    Public Property vOnlineOrderStoreID As String
        Get
            Return onlineOrderStoreID
        End Get
        Set(value As String)
            onlineOrderStoreID = value
        End Set
    End Property
    ''' <summary>
    ''' First of three link strings for different platforms; each is stored as plain text with no
    ''' URI parsing, so a malformed or empty link is accepted and read back unchanged.
    ''' </summary>
    Public Property vAppleAppLink As String
        Get
            Return appleAppLink
        End Get
        Set(value As String)
            appleAppLink = value
        End Set
    End Property
    Public Property vAndroidAppLink As String
        Get
            Return androidAppLink
        End Get
        Set(value As String)
            androidAppLink = value
        End Set
    End Property
    Public Property vWinAppLink As String
        Get
            Return winAppLink
        End Get
        Set(value As String)
            winAppLink = value
        End Set
    End Property
    Public Property vIsAllowModifyTimeCardInTimeCardScreen As Boolean
        Get
            Return isAllowModifyTimeCardInTimeCardScreen
        End Get
        Set(value As Boolean)
            isAllowModifyTimeCardInTimeCardScreen = value
        End Set
    End Property
    ''' <summary>
    ''' Double font size; any Double, including 0, a negative number or NaN, is stored without
    ''' bounds checking.
    ''' </summary>
    Public Property vSelfOrderLoadAllOptionFontSize As Double
        Get
            Return selfOrderLoadAllOptionFontSize
        End Get
        Set(value As Double)
            selfOrderLoadAllOptionFontSize = value
        End Set
    End Property
    ''' <summary>
    ''' Start of the surcharge group; the enable flag, the text value and the cash-payment flag
    ''' below are separate fields, so enabling this does not supply a surcharge value.
    ''' </summary>
    Public Property vIsUseAutoSurcharge As Boolean
        Get
            Return isUseAutoSurcharge
        End Get
        Set(value As Boolean)
            isUseAutoSurcharge = value
        End Set
    End Property
    ''' <summary>
    ''' Held as a String, not a number, so "10" and "10.0" are stored as different text and any
    ''' parsing into an amount is left to the code that reads it.
    ''' </summary>
    Public Property vAutoStrSurcharge As String
        Get
            Return autoStrSurcharge
        End Get
        Set(value As String)
            autoStrSurcharge = value
        End Set
    End Property
    Public Property vIsAutoNoSurChargeForCashPayment As Boolean
        Get
            Return isAutoNoSurChargeForCashPayment
        End Get
        Set(value As Boolean)
            isAutoNoSurChargeForCashPayment = value
        End Set
    End Property
    ''' <summary>
    ''' Double percentage with no range enforcement: 150 stays 150 and 0.5 stays 0.5; whether a
    ''' reader treats it as a fraction or a whole percent is not decided here.
    ''' </summary>
    Public Property vSelfOrderOptionItemWidthPercentage As Double
        Get
            Return selfOrderOptionItemWidthPercentage
        End Get
        Set(value As Double)
            selfOrderOptionItemWidthPercentage = value
        End Set
    End Property
    ''' <summary>
    ''' Time zone identifier kept as text; nothing here checks it against the zones known to the
    ''' operating system, so an unknown name is stored without error.
    ''' </summary>
    Public Property vSystemTimeZoneID As String
        Get
            Return systemTimeZoneID
        End Get
        Set(value As String)
            systemTimeZoneID = value
        End Set
    End Property
    ''' <summary>
    ''' Typed Integer rather than Boolean, so any whole number, such as 2 or -1, is stored and
    ''' returned as given instead of being reduced to two states.
    ''' </summary>
    Public Property vAutoAdjustDaylightSavingTime As Integer
        Get
            Return autoAdjustDaylightSavingTime
        End Get
        Set(value As Integer)
            autoAdjustDaylightSavingTime = value
        End Set
    End Property
    ''' <summary>
    ''' First of five numbered slots; each of the five has its own field, and assigning one leaves
    ''' the other four untouched.
    ''' </summary>
    Public Property vTimeSectionIDStr1 As String
        Get
            Return timeSectionIDStr1
        End Get
        Set(value As String)
            timeSectionIDStr1 = value
        End Set
    End Property
    Public Property vTimeSectionIDStr2 As String
        Get
            Return timeSectionIDStr2
        End Get
        Set(value As String)
            timeSectionIDStr2 = value
        End Set
    End Property
    Public Property vTimeSectionIDStr3 As String
        Get
            Return timeSectionIDStr3
        End Get
        Set(value As String)
            timeSectionIDStr3 = value
        End Set
    End Property
    Public Property vTimeSectionIDStr4 As String
        Get
            Return timeSectionIDStr4
        End Get
        Set(value As String)
            timeSectionIDStr4 = value
        End Set
    End Property
    Public Property vTimeSectionIDStr5 As String
        Get
            Return timeSectionIDStr5
        End Get
        Set(value As String)
            timeSectionIDStr5 = value
        End Set
    End Property
    ''' <summary>
    ''' Free text stored as given; line breaks, leading spaces and trailing spaces survive, because
    ''' no trimming is done.
    ''' </summary>
    Public Property vSelfOrderAfterDoneMsg As String
        Get
            Return selfOrderAfterDoneMsg
        End Get
        Set(value As String)
            selfOrderAfterDoneMsg = value
        End Set
    End Property
    Public Property vDoNotShowCashInReport As Boolean
        Get
            Return doNotShowCashInReport
        End Get
        Set(value As Boolean)
            doNotShowCashInReport = value
        End Set
    End Property
    ''' <summary>
    ''' Integer characters-per-line count; 0 and negative values are accepted, so any wrapping logic
    ''' that reads it must cope with them itself.
    ''' </summary>
    Public Property vNumOfCharacterPerLineForModifyNoteForReport As Integer
        Get
            Return numOfCharacterPerLineForModifyNoteForReport
        End Get
        Set(value As Integer)
            numOfCharacterPerLineForModifyNoteForReport = value
        End Set
    End Property
    Public Property vIsSaveSelfOrderForWebOrderBeforePay As Boolean
        Get
            Return isSaveSelfOrderForWebOrderBeforePay
        End Get
        Set(value As Boolean)
            isSaveSelfOrderForWebOrderBeforePay = value
        End Set
    End Property
    Public Property vSelfOrderAllowSelectPrintingForReceipt As Boolean
        Get
            Return selfOrderAllowSelectPrintingForReceipt
        End Get
        Set(value As Boolean)
            selfOrderAllowSelectPrintingForReceipt = value
        End Set
    End Property
    Public Property vSelfOrderAllowSelectTipAmount As Boolean
        Get
            Return selfOrderAllowSelectTipAmount
        End Get
        Set(value As Boolean)
            selfOrderAllowSelectTipAmount = value
        End Set
    End Property
    Public Property vSelfOrderShowTapToOrderLabelOnNewOrder As Boolean
        Get
            Return selfOrderShowTapToOrderLabelOnNewOrder
        End Get
        Set(value As Boolean)
            selfOrderShowTapToOrderLabelOnNewOrder = value
        End Set
    End Property
    ''' <summary>
    ''' Typed Double despite the Is prefix, so where implicit conversion is allowed, assigning True
    ''' stores -1 and False stores 0, which are Visual Basic's numeric values for Boolean.
    ''' </summary>
    Public Property vIsShowTotalBeforeTipAmountOnReceipt As Double
        Get
            Return isShowTotalBeforeTipAmountOnReceipt
        End Get
        Set(value As Double)
            isShowTotalBeforeTipAmountOnReceipt = value
        End Set
    End Property
    Public Property vIsUseReportCountOneCheckForSplitOrder As Boolean
        Get
            Return isUseReportCountOneCheckForSplitOrder
        End Get
        Set(value As Boolean)
            isUseReportCountOneCheckForSplitOrder = value
        End Set
    End Property
    Public Property vDisableReward As Boolean
        Get
            Return disableReward
        End Get
        Set(value As Boolean)
            disableReward = value
        End Set
    End Property
    Public Property vDisableGiftCard As Boolean
        Get
            Return disableGiftCard
        End Get
        Set(value As Boolean)
            disableGiftCard = value
        End Set
    End Property
    Public Property vDisableIssueCoupon As Boolean
        Get
            Return disableIssueCoupon
        End Get
        Set(value As Boolean)
            disableIssueCoupon = value
        End Set
    End Property
    Public Property vIsPopUpSelectTerminalNoForBatchClose As Boolean
        Get
            Return isPopUpSelectTerminalNoForBatchClose
        End Get
        Set(value As Boolean)
            isPopUpSelectTerminalNoForBatchClose = value
        End Set
    End Property
    ''' <summary>
    ''' Integer method selector with no enumeration behind it here; any Integer is accepted, and its
    ''' meaning depends entirely on the code that reads it.
    ''' </summary>
    Public Property vSelfOrderMobileAddToCartMethod As Integer
        Get
            Return selfOrderMobileAddToCartMethod
        End Get
        Set(value As Integer)
            selfOrderMobileAddToCartMethod = value
        End Set
    End Property
    ''' <summary>
    ''' Portrait percentage, paired with the landscape value below; they are separate Doubles, so
    ''' changing one orientation's value never affects the other.
    ''' </summary>
    Public Property vSelfOrderMobileOrderDetailPortraitNPercentage As Double
        Get
            Return selfOrderMobileOrderDetailPortraitNPercentage
        End Get
        Set(value As Double)
            selfOrderMobileOrderDetailPortraitNPercentage = value
        End Set
    End Property
    Public Property vSelfOrderMobileOrderDetaillandscapeNPercentage As Double
        Get
            Return selfOrderMobileOrderDetaillandscapeNPercentage
        End Get
        Set(value As Double)
            selfOrderMobileOrderDetaillandscapeNPercentage = value
        End Set
    End Property
    ''' <summary>
    ''' Minute count kept as an Integer with no unit conversion: setting 30 reads back 30, not a
    ''' time span.
    ''' </summary>
    Public Property vSelfOrderLoadNMinutesHistory As Integer
        Get
            Return selfOrderLoadNMinutesHistory
        End Get
        Set(value As Integer)
            selfOrderLoadNMinutesHistory = value
        End Set
    End Property
    ''' <summary>
    ''' Flag paired with the message text below; setting the message does not turn the flag on, and
    ''' turning the flag on does not require a message.
    ''' </summary>
    Public Property vClientMobileIsPopUpMessageAtEnterNewOrder As Boolean
        Get
            Return clientMobileIsPopUpMessageAtEnterNewOrder
        End Get
        Set(value As Boolean)
            clientMobileIsPopUpMessageAtEnterNewOrder = value
        End Set
    End Property
    Public Property vClientMobilePopUpMessageAtEnterNewOrder As String
        Get
            Return clientMobilePopUpMessageAtEnterNewOrder
        End Get
        Set(value As String)
            clientMobilePopUpMessageAtEnterNewOrder = value
        End Set
    End Property
    Public Property vSelfOrderIsShowHistoryButton As Boolean
        Get
            Return selfOrderIsShowHistoryButton
        End Get
        Set(value As Boolean)
            selfOrderIsShowHistoryButton = value
        End Set
    End Property

    Public Property vClientMobileUseEmenuFontSettingForIphoneToo As Boolean
        Get
            Return clientMobileUseEmenuFontSettingForIphoneToo
        End Get
        Set(value As Boolean)
            clientMobileUseEmenuFontSettingForIphoneToo = value
        End Set
    End Property
    Public Property vClientMobileIsShowPriceOnEmenu As Boolean
        Get
            Return clientMobileIsShowPriceOnEmenu
        End Get
        Set(value As Boolean)
            clientMobileIsShowPriceOnEmenu = value
        End Set
    End Property
    Public Property vClientMobileIsAllowChangeTable As Boolean
        Get
            Return clientMobileIsAllowChangeTable
        End Get
        Set(value As Boolean)
            clientMobileIsAllowChangeTable = value
        End Set
    End Property
    Public Property vClientMobileSystemButtonIsShowText As Boolean
        Get
            Return clientMobileSystemButtonIsShowText
        End Get
        Set(value As Boolean)
            clientMobileSystemButtonIsShowText = value
        End Set
    End Property
    Public Property vClientMobileIsShowCallServerButton As Boolean
        Get
            Return clientMobileIsShowCallServerButton
        End Get
        Set(value As Boolean)
            clientMobileIsShowCallServerButton = value
        End Set
    End Property
    Public Property vClientMobileAfterDoneMessage As String
        Get
            Return clientMobileAfterDoneMessage
        End Get
        Set(value As String)
            clientMobileAfterDoneMessage = value
        End Set
    End Property
    ''' <summary>
    ''' First of three independent Double font sizes for labels, titles and buttons; none is derived
    ''' from another, so scaling all three means setting each one.
    ''' </summary>
    Public Property vClientMobileLabelFontSize As Double
        Get
            Return clientMobileLabelFontSize
        End Get
        Set(value As Double)
            clientMobileLabelFontSize = value
        End Set
    End Property
    Public Property vClientMobileTitleLabelFontSize As Double
        Get
            Return clientMobileTitleLabelFontSize
        End Get
        Set(value As Double)
            clientMobileTitleLabelFontSize = value
        End Set
    End Property
    Public Property vClientMobileButtonFontSize As Double
        Get
            Return clientMobileButtonFontSize
        End Get
        Set(value As Double)
            clientMobileButtonFontSize = value
        End Set
    End Property
    Public Property vClientMobileIsPopupEnterGuestNumber As Boolean
        Get
            Return clientMobileIsPopupEnterGuestNumber
        End Get
        Set(value As Boolean)
            clientMobileIsPopupEnterGuestNumber = value
        End Set
    End Property
    ''' <summary>
    ''' Integer property; where a Double is implicitly converted on assignment, Visual Basic rounds
    ''' halves to even, so 12.5 is stored as 12 and 13.5 as 14.
    ''' </summary>
    Public Property vClientMobileImageHeightLessThanItemHeight As Integer
        Get
            Return clientMobileImageHeightLessThanItemHeight
        End Get
        Set(value As Integer)
            clientMobileImageHeightLessThanItemHeight = value
        End Set
    End Property
    Public Property vClientMobileBackgroundImageSize As Integer
        Get
            Return clientMobileBackgroundImageSize
        End Get
        Set(value As Integer)
            clientMobileBackgroundImageSize = value
        End Set
    End Property
    Public Property vSelfOrderDoNotShowExitButton As Boolean
        Get
            Return selfOrderDoNotShowExitButton
        End Get
        Set(value As Boolean)
            selfOrderDoNotShowExitButton = value
        End Set
    End Property
    Public Property vSelfOrderDoNotShowEnglishNChinese As Boolean
        Get
            Return selfOrderDoNotShowEnglishNChinese
        End Get
        Set(value As Boolean)
            selfOrderDoNotShowEnglishNChinese = value
        End Set
    End Property
    ''' <summary>
    ''' The capitalised ClientMobileMenuLayoutType in the accessors still names the field, since
    ''' Visual Basic identifiers ignore case; it cannot recurse into this property, whose name
    ''' begins with v.
    ''' </summary>
    Public Property vClientMobileMenuLayoutType As Integer
        Get
            Return ClientMobileMenuLayoutType
        End Get
        Set(value As Integer)
            ClientMobileMenuLayoutType = value
        End Set
    End Property
    Public Property vClientMobileAItemImageSize As Integer
        Get
            Return clientMobileAItemImageSize
        End Get
        Set(value As Integer)
            clientMobileAItemImageSize = value
        End Set
    End Property
    ''' <summary>
    ''' The spelling Mobibe is part of the public name, and both serializers use the property name
    ''' as written, so stored data must use this spelling for the value to round-trip.
    ''' </summary>
    Public Property vClientMobibeOrderTypeImageThumbSize As Integer
        Get
            Return clientMobibeOrderTypeImageThumbSize
        End Get
        Set(value As Integer)
            clientMobibeOrderTypeImageThumbSize = value
        End Set
    End Property
    Public Property vClientMobibeItemImageThumbSize As Integer
        Get
            Return clientMobibeItemImageThumbSize
        End Get
        Set(value As Integer)
            clientMobibeItemImageThumbSize = value
        End Set
    End Property
    ''' <summary>
    ''' Integer percentage, unlike the Double percentages earlier in the class, so a fractional
    ''' value cannot be held: an implicitly converted 33.5 is stored as 34 under round-half-to-even.
    ''' </summary>
    Public Property vClientMobileAItemImagePercentageOfWidthVertical As Integer
        Get
            Return clientMobileAItemImagePercentageOfWidthVertical
        End Get
        Set(value As Integer)
            clientMobileAItemImagePercentageOfWidthVertical = value
        End Set
    End Property
    Public Property vClientMobileAItemImagePercentageOfWidthHorizontal As Integer
        Get
            Return clientMobileAItemImagePercentageOfWidthHorizontal
        End Get
        Set(value As Integer)
            clientMobileAItemImagePercentageOfWidthHorizontal = value
        End Set
    End Property
    Public Property vClientMobileOrderTypeItemHeight As Integer
        Get
            Return clientMobileOrderTypeItemHeight
        End Get
        Set(value As Integer)
            clientMobileOrderTypeItemHeight = value
        End Set
    End Property
    ''' <summary>
    ''' Vertical column count, paired with the horizontal count further down; they are stored
    ''' separately, so each orientation keeps its own value.
    ''' </summary>
    Public Property vClientMobileMenuColumnCountVertical As Integer
        Get
            Return clientMobileMenuColumnCountVertical
        End Get
        Set(value As Integer)
            clientMobileMenuColumnCountVertical = value
        End Set
    End Property
    ''' <summary>
    ''' Item and food-type heights are Doubles while the order-type height above is an Integer, so
    ''' fractional heights survive here but not there.
    ''' </summary>
    Public Property vClientMobileMenuDishItemHeight As Double
        Get
            Return clientMobileMenuDishItemHeight
        End Get
        Set(value As Double)
            clientMobileMenuDishItemHeight = value
        End Set
    End Property
    Public Property vClientMobileMenuFoodTypeHeight As Double
        Get
            Return clientMobileMenuFoodTypeHeight
        End Get
        Set(value As Double)
            clientMobileMenuFoodTypeHeight = value
        End Set
    End Property
    Public Property vClientMobileMenuColumnCountHorizontal As Integer
        Get
            Return clientMobileMenuColumnCountHorizontal
        End Get
        Set(value As Integer)
            clientMobileMenuColumnCountHorizontal = value
        End Set
    End Property
    ''' <summary>
    ''' Plain Boolean; like all flags in this class, its default state is whatever the field holds
    ''' before any assignment, and nothing in this wrapper sets it.
    ''' </summary>
    Public Property vClientMobileMenuItemDonotUsebackGroundColor As Boolean
        Get
            Return clientMobileMenuItemDonotUsebackGroundColor
        End Get
        Set(value As Boolean)
            clientMobileMenuItemDonotUsebackGroundColor = value
        End Set
    End Property
    Public Property vSelfOrderDoNotAllowSelfInputRequest As Boolean
        Get
            Return selfOrderDoNotAllowSelfInputRequest
        End Get
        Set(value As Boolean)
            selfOrderDoNotAllowSelfInputRequest = value
        End Set
    End Property
    Public Property vIsShowMultiPaymentAmountOnOriginalReceipt As Boolean
        Get
            Return isShowMultiPaymentAmountOnOriginalReceipt
        End Get
        Set(value As Boolean)
            isShowMultiPaymentAmountOnOriginalReceipt = value
        End Set
    End Property
    Public Property vIsShowInvoiceNoOnTop As Boolean
        Get
            Return isShowInvoiceNoOnTop
        End Get
        Set(value As Boolean)
            isShowInvoiceNoOnTop = value
        End Set
    End Property
    ''' <summary>
    ''' Integer font size, whereas most font sizes in this class are Doubles, so a value such as
    ''' 10.5 cannot be held exactly here.
    ''' </summary>
    Public Property vIntFontSizeforInvoiceNoOnly As Integer
        Get
            Return intFontSizeforInvoiceNoOnly
        End Get
        Set(value As Integer)
            intFontSizeforInvoiceNoOnly = value
        End Set
    End Property
    Public Property vIsShowPriceOnButtonForMenu As Boolean
        Get
            Return isShowPriceOnButtonForMenu
        End Get
        Set(value As Boolean)
            isShowPriceOnButtonForMenu = value
        End Set
    End Property
    ''' <summary>
    ''' Colour kept as text; nothing here parses it into a colour value, so an unrecognised string
    ''' is stored and read back without error.
    ''' </summary>
    Public Property vSelfOrderBackgroundColor As String
        Get
            Return selfOrderBackgroundColor
        End Get
        Set(value As String)
            selfOrderBackgroundColor = value
        End Set
    End Property
    Public Property vSelfOrderForeColor As String
        Get
            Return selfOrderForeColor
        End Get
        Set(value As String)
            selfOrderForeColor = value
        End Set
    End Property
    ''' <summary>
    ''' Four layout counts follow, columns and rows for dishes and for food types; each is an
    ''' independent Integer with no positivity check.
    ''' </summary>
    Public Property vSelfOrderlayoutNColumnsDish As Integer
        Get
            Return selfOrderlayoutNColumnsDish
        End Get
        Set(value As Integer)
            selfOrderlayoutNColumnsDish = value
        End Set
    End Property
    Public Property vSelfOrderLayoutNRowsDish As Integer
        Get
            Return selfOrderLayoutNRowsDish
        End Get
        Set(value As Integer)
            selfOrderLayoutNRowsDish = value
        End Set
    End Property
    Public Property vSelfOrderlayoutNColumnsFoodType As Integer
        Get
            Return selfOrderlayoutNColumnsFoodType
        End Get
        Set(value As Integer)
            selfOrderlayoutNColumnsFoodType = value
        End Set
    End Property
    Public Property vSelfOrderLayoutNRowsFoodType As Integer
        Get
            Return selfOrderLayoutNRowsFoodType
        End Get
        Set(value As Integer)
            selfOrderLayoutNRowsFoodType = value
        End Set
    End Property
    ''' <summary>
    ''' Per-item limit stored as an Integer; 0 is stored as 0 and nothing here gives 0 or a negative
    ''' value any special meaning.
    ''' </summary>
    Public Property vSelfOrderOrderQuantityLimitPerItem As Integer
        Get
            Return selfOrderOrderQuantityLimitPerItem
        End Get
        Set(value As Integer)
            selfOrderOrderQuantityLimitPerItem = value
        End Set
    End Property
    Public Property vIsUseCurrentTimeForItemDiscountSchedule As Boolean
        Get
            Return isUseCurrentTimeForItemDiscountSchedule
        End Get
        Set(value As Boolean)
            isUseCurrentTimeForItemDiscountSchedule = value
        End Set
    End Property
    ''' <summary>
    ''' First of five numbered payment flags, 5 through 9, followed by two further named payment
    ''' flags; all seven are separate fields and none affects another.
    ''' </summary>
    Public Property vDoNotUsePaymentMisc5 As Boolean
        Get
            Return doNotUsePaymentMisc5
        End Get
        Set(value As Boolean)
            doNotUsePaymentMisc5 = value
        End Set
    End Property
    Public Property vDoNotUsePaymentMisc6 As Boolean
        Get
            Return doNotUsePaymentMisc6
        End Get
        Set(value As Boolean)
            doNotUsePaymentMisc6 = value
        End Set
    End Property
    Public Property vDoNotUsePaymentMisc7 As Boolean
        Get
            Return doNotUsePaymentMisc7
        End Get
        Set(value As Boolean)
            doNotUsePaymentMisc7 = value
        End Set
    End Property
    Public Property vDoNotUsePaymentMisc8 As Boolean
        Get
            Return doNotUsePaymentMisc8
        End Get
        Set(value As Boolean)
            doNotUsePaymentMisc8 = value
        End Set
    End Property
    Public Property vDoNotUsePaymentMisc9 As Boolean
        Get
            Return doNotUsePaymentMisc9
        End Get
        Set(value As Boolean)
            doNotUsePaymentMisc9 = value
        End Set
    End Property
    Public Property vDoNotUsePaymentWeChatPay As Boolean
        Get
            Return doNotUsePaymentWeChatPay
        End Get
        Set(value As Boolean)
            doNotUsePaymentWeChatPay = value
        End Set
    End Property
    Public Property vDoNotUsePaymentAliPay As Boolean
        Get
            Return doNotUsePaymentAliPay
        End Get
        Set(value As Boolean)
            doNotUsePaymentAliPay = value
        End Set
    End Property
    Public Property vIsUseScreenForCallingNo As Boolean
        Get
            Return isUseScreenForCallingNo
        End Get
        Set(value As Boolean)
            isUseScreenForCallingNo = value
        End Set
    End Property
    ''' <summary>
    ''' Enable flag for the threshold that follows; the two are independent, so turning the flag on
    ''' does not give the threshold a value.
    ''' </summary>
    Public Property vIsUseAutoTipByTotalAmount As Boolean
        Get
            Return isUseAutoTipByTotalAmount
        End Get
        Set(value As Boolean)
            isUseAutoTipByTotalAmount = value
        End Set
    End Property
    ''' <summary>
    ''' Amount threshold stored as a Double, so decimal amounts are kept as the nearest binary
    ''' value; 0.1, for instance, is not represented exactly.
    ''' </summary>
    Public Property vTotalAmountOverCertainAmountAndAutoTipIsEnable As Double
        Get
            Return totalAmountOverCertainAmountAndAutoTipIsEnable
        End Get
        Set(value As Double)
            totalAmountOverCertainAmountAndAutoTipIsEnable = value
        End Set
    End Property
    Public Property vIsShowSurchargeButton As Boolean
        Get
            Return isShowSurchargeButton
        End Get
        Set(value As Boolean)
            isShowSurchargeButton = value
        End Set
    End Property
    Public Property vIsDisplayListItemHorizontal As Boolean
        Get
            Return isDisplayListItemHorizontal
        End Get
        Set(value As Boolean)
            isDisplayListItemHorizontal = value
        End Set
    End Property

    Public Property vIsUseCountDishAsGuest As Boolean
        Get
            Return isUseCountDishAsGuest
        End Get
        Set(value As Boolean)
            isUseCountDishAsGuest = value
        End Set
    End Property
    Public Property vDoNotPopUpSelectDateForReservation As Boolean
        Get
            Return doNotPopUpSelectDateForReservation
        End Get
        Set(value As Boolean)
            doNotPopUpSelectDateForReservation = value
        End Set
    End Property
    Public Property vIsAllowSelectSendDishByWithoutSelectParentDish As Boolean
        Get
            Return isAllowSelectSendDishByWithoutSelectParentDish
        End Get
        Set(value As Boolean)
            isAllowSelectSendDishByWithoutSelectParentDish = value
        End Set
    End Property
    Public Property vIsUseTerminalSettingFromServer As Boolean
        Get
            Return isUseTerminalSettingFromServer
        End Get
        Set(value As Boolean)
            isUseTerminalSettingFromServer = value
        End Set
    End Property
    Public Property vIsShowEatInAndTakeOut As Boolean
        Get
            Return isShowEatInAndTakeOut
        End Get
        Set(value As Boolean)
            isShowEatInAndTakeOut = value
        End Set
    End Property
    Public Property vEnableAdvanceCreditCardSetting As Boolean
        Get
            Return enableAdvanceCreditCardSetting
        End Get
        Set(value As Boolean)
            enableAdvanceCreditCardSetting = value
        End Set
    End Property
    ''' <summary>
    ''' Free-form setting text stored verbatim, with no parsing or structure check, whether or not
    ''' vEnableAdvanceCreditCardSetting is True.
    ''' </summary>
    Public Property vAdvanceCreditCardReceiptSetting As String
        Get
            Return advanceCreditCardReceiptSetting
        End Get
        Set(value As String)
            advanceCreditCardReceiptSetting = value
        End Set
    End Property
    ''' <summary>
    ''' Enable flag of a four-member group with the store ID, URL and token ID below; setting it
    ''' does not check that the other three have been filled in.
    ''' </summary>
    Public Property vWebReququestReportIsEnable As Boolean
        Get
            Return webReququestReportIsEnable
        End Get
        Set(value As Boolean)
            webReququestReportIsEnable = value
        End Set
    End Property
    Public Property vWebRequestReportStoreID As String
        Get
            Return webRequestReportStoreID
        End Get
        Set(value As String)
            webRequestReportStoreID = value
        End Set
    End Property
    ''' <summary>
    ''' URL stored as a plain String with no URI parsing, so a relative, malformed or empty value is
    ''' accepted.
    ''' </summary>
    Public Property vWebRequestReportUrl As String
        Get
            Return webRequestReportUrl
        End Get
        Set(value As String)
            webRequestReportUrl = value
        End Set
    End Property
    Public Property vWebRequestReportTokenID As String
        Get
            Return webRequestReportTokenID
        End Get
        Set(value As String)
            webRequestReportTokenID = value
        End Set
    End Property
    Public Property vIsUsePopSelectSendAllForHibachTable As Boolean
        Get
            Return isUsePopSelectSendAllForHibachTable
        End Get
        Set(value As Boolean)
            isUsePopSelectSendAllForHibachTable = value
        End Set
    End Property
    Public Property vIsUseLocalFolderGetNewWebOrder As Boolean
        Get
            Return isUseLocalFolderGetNewWebOrder
        End Get
        Set(value As Boolean)
            isUseLocalFolderGetNewWebOrder = value
        End Set
    End Property
    Public Property vIsRequestCertifiedLiqourDish As Boolean
        Get
            Return isRequestCertifiedLiqourDish
        End Get
        Set(value As Boolean)
            isRequestCertifiedLiqourDish = value
        End Set
    End Property
    Public Property vIsPrintSignInNoteForTimeCard As Boolean
        Get
            Return isPrintSignInNoteForTimeCard
        End Get
        Set(value As Boolean)
            isPrintSignInNoteForTimeCard = value
        End Set
    End Property
    Public Property vDoNotUseMultiPaymentButton As Boolean
        Get
            Return doNotUseMultiPaymentButton
        End Get
        Set(value As Boolean)
            doNotUseMultiPaymentButton = value
        End Set
    End Property
    Public Property vIsPrintHibachiSeatNo As Boolean
        Get
            Return isPrintHibachiSeatNo
        End Get
        Set(value As Boolean)
            isPrintHibachiSeatNo = value
        End Set
    End Property
    ''' <summary>
    ''' Integer type selector; any Integer is stored, and its meaning is left to the code that reads
    ''' it.
    ''' </summary>
    Public Property vTypeReceiptHibachiReceipt As Integer
        Get
            Return typeReceiptHibachiReceipt
        End Get
        Set(value As Integer)
            typeReceiptHibachiReceipt = value
        End Set
    End Property
    Public Property vNTimeHibachiBoxForReceipt As Integer
        Get
            Return nTimeHibachiBoxForReceipt
        End Get
        Set(value As Integer)
            nTimeHibachiBoxForReceipt = value
        End Set
    End Property
    ''' <summary>
    ''' Text value stored exactly as assigned, with no splitting or parsing at this level.
    ''' </summary>
    Public Property vFlipHibachiTable As String
        Get
            Return flipHibachiTable
        End Get
        Set(value As String)
            flipHibachiTable = value
        End Set
    End Property
    Public Property vDoNotAllowSignOutIfTheOrderIsNotclosedYet As Boolean
        Get
            Return doNotAllowSignOutIfTheOrderIsNotclosedYet
        End Get
        Set(value As Boolean)
            doNotAllowSignOutIfTheOrderIsNotclosedYet = value
        End Set
    End Property
    Public Property vIsUseCalculateOverTimeBySingleWeekForTimeCard As Boolean
        Get
            Return isUseCalculateOverTimeBySingleWeekForTimeCard
        End Get
        Set(value As Boolean)
            isUseCalculateOverTimeBySingleWeekForTimeCard = value
        End Set
    End Property
    ''' <summary>
    ''' Amount threshold kept as a Double with no rounding to cents, so a value such as 9.999 is
    ''' stored as given.
    ''' </summary>
    Public Property vDoNotOpenCashdrawerIfTotalisUnderAmount As Double
        Get
            Return doNotOpenCashdrawerIfTotalisUnderAmount
        End Get
        Set(value As Double)
            doNotOpenCashdrawerIfTotalisUnderAmount = value
        End Set
    End Property
    Public Property vIsUseWechatAndAliPayProcessingPayment As Boolean
        Get
            Return isUseWechatAndAliPayProcessingPayment
        End Get
        Set(value As Boolean)
            isUseWechatAndAliPayProcessingPayment = value
        End Set
    End Property
    Public Property vCitconStoreCode As String
        Get
            Return citconStoreCode
        End Get
        Set(value As String)
            citconStoreCode = value
        End Set
    End Property
    Public Property vCitonTimeZone As String
        Get
            Return citonTimeZone
        End Get
        Set(value As String)
            citonTimeZone = value
        End Set
    End Property
    ''' <summary>
    ''' Format text stored verbatim; nothing here checks that it is a valid format pattern before it
    ''' is stored.
    ''' </summary>
    Public Property vMenuNoPrintFormat As String
        Get
            Return menuNoPrintFormat
        End Get
        Set(value As String)
            menuNoPrintFormat = value
        End Set
    End Property
    ''' <summary>
    ''' Prefix and the following suffix are stored with no trimming, so deliberate leading or
    ''' trailing spaces survive a round trip.
    ''' </summary>
    Public Property vSubOrderDishNamePrefix As String
        Get
            Return subOrderDishNamePrefix
        End Get
        Set(value As String)
            subOrderDishNamePrefix = value
        End Set
    End Property
    Public Property vSubOrderdishNamePost As String
        Get
            Return subOrderdishNamePost
        End Get
        Set(value As String)
            subOrderdishNamePost = value
        End Set
    End Property
    Public Property vTitleFontNameForPrinting As String
        Get
            Return titleFontNameForPrinting
        End Get
        Set(value As String)
            titleFontNameForPrinting = value
        End Set
    End Property
    ''' <summary>
    ''' Integer space count; a negative number is stored as is, because nothing here clamps it to
    ''' zero.
    ''' </summary>
    Public Property vNSpaceBetweenQtyAndDishForDishPrinting As Integer
        Get
            Return nSpaceBetweenQtyAndDishForDishPrinting
        End Get
        Set(value As Integer)
            nSpaceBetweenQtyAndDishForDishPrinting = value
        End Set
    End Property
    Public Property vMyAutoSubItemLayoutNRowItem As Integer
        Get
            Return myAutoSubItemLayoutNRowItem
        End Get
        Set(value As Integer)
            myAutoSubItemLayoutNRowItem = value
        End Set
    End Property
    Public Property vMyAutoSubItemLayoutNColumnItem As Integer
        Get
            Return myAutoSubItemLayoutNColumnItem
        End Get
        Set(value As Integer)
            myAutoSubItemLayoutNColumnItem = value
        End Set
    End Property
    ''' <summary>
    ''' Integer adjustment added to a font size by whichever code reads it; negative values are
    ''' accepted, so it can shrink as well as enlarge.
    ''' </summary>
    Public Property vMyAutosubItemLayoutFontSizePlus As Integer
        Get
            Return myAutosubItemLayoutFontSizePlus
        End Get
        Set(value As Integer)
            myAutosubItemLayoutFontSizePlus = value
        End Set
    End Property
    Public Property vIsEnableScaleItemUseFingerprintForNewOrder As Boolean
        Get
            Return isEnableScaleItemUseFingerprintForNewOrder
        End Get
        Set(value As Boolean)
            isEnableScaleItemUseFingerprintForNewOrder = value
        End Set
    End Property
    Public Property vPrintLineSymbolForOnTopDish As String
        Get
            Return printLineSymbolForOnTopDish
        End Get
        Set(value As String)
            printLineSymbolForOnTopDish = value
        End Set
    End Property
    ''' <summary>
    ''' Integer version selector; any value, including ones no reader handles, is stored without
    ''' complaint.
    ''' </summary>
    Public Property vIntTipSuggetionPrintingVersion As Integer
        Get
            Return intTipSuggetionPrintingVersion
        End Get
        Set(value As Integer)
            intTipSuggetionPrintingVersion = value
        End Set
    End Property
    Public Property vIsPrintTipDetailReportForTimeCardSignOut As Boolean
        Get
            Return isPrintTipDetailReportForTimeCardSignOut
        End Get
        Set(value As Boolean)
            isPrintTipDetailReportForTimeCardSignOut = value
        End Set
    End Property
    Public Property vIsPrintQtyCountOnPackingReceipt As Boolean
        Get
            Return isPrintQtyCountOnPackingReceipt
        End Get
        Set(value As Boolean)
            isPrintQtyCountOnPackingReceipt = value
        End Set
    End Property
    Public Property vIsShowDeliveryFeeOnTop As Boolean
        Get
            Return isShowDeliveryFeeOnTop
        End Get
        Set(value As Boolean)
            isShowDeliveryFeeOnTop = value
        End Set
    End Property
    Public Property vIsUseStartEndCategory As Boolean
        Get
            Return isUseStartEndCategory
        End Get
        Set(value As Boolean)
            isUseStartEndCategory = value
        End Set
    End Property
    Public Property vIsUseDoNotPrintForSpecificPrinter As Boolean
        Get
            Return isUseDoNotPrintForSpecificPrinter
        End Get
        Set(value As Boolean)
            isUseDoNotPrintForSpecificPrinter = value
        End Set
    End Property
    Public Property vIsAllowReturnMode As Boolean
        Get
            Return isAllowReturnMode
        End Get
        Set(value As Boolean)
            isAllowReturnMode = value
        End Set
    End Property
    ''' <summary>
    ''' Tip and misc-charge tax-inclusion flags are separate fields, so each must be set on its own
    ''' to make both behave alike.
    ''' </summary>
    Public Property vIsTipIncludeTaxForPercentage As Boolean
        Get
            Return isTipIncludeTaxForPercentage
        End Get
        Set(value As Boolean)
            isTipIncludeTaxForPercentage = value
        End Set
    End Property
    Public Property vIsMiscChargeIncludeTaxForPercentage As Boolean
        Get
            Return isMiscChargeIncludeTaxForPercentage
        End Get
        Set(value As Boolean)
            isMiscChargeIncludeTaxForPercentage = value
        End Set
    End Property
    Public Property vIsPrintCreditCardReceiptWithSignature As Boolean
        Get
            Return isPrintCreditCardReceiptWithSignature
        End Get
        Set(value As Boolean)
            isPrintCreditCardReceiptWithSignature = value
        End Set
    End Property
    Public Property vIsShowTipFieldOnReceiptOnlyWebOrder As Boolean
        Get
            ' The accessors refer to IsShowTipFieldOnReceiptOnlyWebOrder with a capital I; because
            ' Visual Basic ignores identifier case, this is the same field as its lowercase
            ' spelling.
            Return IsShowTipFieldOnReceiptOnlyWebOrder
        End Get
        Set(value As Boolean)
            IsShowTipFieldOnReceiptOnlyWebOrder = value
        End Set
    End Property
    Public Property vIsShowCouponIDButtonOnPayment As Boolean
        Get
            Return isShowCouponIDButtonOnPayment
        End Get
        Set(value As Boolean)
            isShowCouponIDButtonOnPayment = value
        End Set
    End Property
    Public Property vIsMergeSubNameToDishNameForKitchen As Boolean
        Get
            Return isMergeSubNameToDishNameForKitchen
        End Get
        Set(value As Boolean)
            isMergeSubNameToDishNameForKitchen = value
        End Set
    End Property
    ''' <summary>
    ''' DateTime is stored as given, with no conversion between local and universal time, so the
    ''' Kind the caller supplies is kept unchanged.
    ''' </summary>
    Public Property vLastTimeMaintainSystem As DateTime
        Get
            Return lastTimeMaintainSystem
        End Get
        Set(value As DateTime)
            lastTimeMaintainSystem = value
        End Set
    End Property
    Public Property vIsRequirePasswordForReprintEvenAddNewItem As Boolean
        Get
            Return isRequirePasswordForReprintEvenAddNewItem
        End Get
        Set(value As Boolean)
            isRequirePasswordForReprintEvenAddNewItem = value
        End Set
    End Property
    Public Property vIsAllowBreakDownQtyDiscount As Boolean
        Get
            Return isAllowBreakDownQtyDiscount
        End Get
        Set(value As Boolean)
            isAllowBreakDownQtyDiscount = value
        End Set
    End Property
    ''' <summary>
    ''' Last flag in the class; like the rest, a plain stored Boolean with no side effects on
    ''' assignment.
    ''' </summary>
    Public Property vIsShowPayoutInMainScreen As Boolean
        Get
            Return isShowPayoutInMainScreen
        End Get
        Set(value As Boolean)
            isShowPayoutInMainScreen = value
        End Set
    End Property


End Class

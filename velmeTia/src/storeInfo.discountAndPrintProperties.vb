Partial Public Class storeInfo

    ''' <summary>
    ''' Getter and setter read and write one Boolean field and do nothing else, so the value
    ''' assigned is exactly what any later read returns. The same holds for each property below that
    ''' has no comment saying otherwise.
    ''' </summary>
    Public Property vIsEmptySpaceBetweenDishNameForPacking() As Boolean
        Get
            ' A read has no side effects, so callers may query this flag as often as they like
            ' while formatting each packing ticket.
            Return isEmptySpaceBetweenDishNameForPacking
        End Get
        Set(value As Boolean)
            isEmptySpaceBetweenDishNameForPacking = value
        End Set
    End Property

    ''' <summary>
    ''' This flag has its own field, separate from the packing flag above, so kitchen and packing
    ''' output can be set differently. Assigning one leaves the other unchanged.
    ''' </summary>
    Public Property vIsEmptySpaceBetweenDishNameForKitchen() As Boolean
        Get
            Return isEmptySpaceBetweenDishNameForKitchen
        End Get
        Set(value As Boolean)
            isEmptySpaceBetweenDishNameForKitchen = value
        End Set
    End Property

    ''' <summary>
    ''' The property returns its field directly, so a Boolean field that was never assigned reads as
    ''' False, the .NET default for Boolean.
    ''' </summary>
    Public Property vDoNotShowCCreditNumberForNewOrder() As Boolean
        Get
            Return doNotShowCCreditNumberForNewOrder
        End Get
        Set(value As Boolean)
            doNotShowCCreditNumberForNewOrder = value
        End Set
    End Property

    ''' <summary>
    ''' The setter stores the flag and returns without printing anything or checking any other time
    ''' card setting.
    ''' </summary>
    Public Property vIsPrintSignOutNoteForTimeCard() As Boolean
        Get
            Return isPrintSignOutNoteForTimeCard
        End Get
        Set(value As Boolean)
            isPrintSignOutNoteForTimeCard = value
        End Set
    End Property

    ''' <summary>
    ''' Setting this flag does not change any of the other credit card or tip properties in this
    ''' class. Each keeps whatever value it was last given.
    ''' </summary>
    Public Property vNoTipSettingCreditCardTran() As Boolean
        Get
            Return noTipSettingCreditCardTran
        End Get
        Set(value As Boolean)
            noTipSettingCreditCardTran = value
        End Set
    End Property

    ''' <summary>
    ''' The flag is stored as given. The setter neither checks totals nor touches any batch state.
    ''' </summary>
    Public Property vDoNotCheckTotalForCreditCardCloseBatch() As Boolean
        Get
            Return doNotCheckTotalForCreditCardCloseBatch
        End Get
        Set(value As Boolean)
            doNotCheckTotalForCreditCardCloseBatch = value
        End Set
    End Property

    ''' <summary>
    ''' A String property such as this one accepts Nothing as well as an empty string and returns
    ''' either unchanged. Nothing here trims, validates or defaults the text, so code that reads it
    ''' must handle both cases.
    ''' </summary>
    Public Property vAlertTextForSendToPrinter() As String
        Get
            Return alertTextForSendToPrinter
        End Get
        Set(value As String)
            alertTextForSendToPrinter = value
        End Set
    End Property

    ''' <summary>
    ''' The setter stores the raw text. Any structure inside it is not parsed when it is assigned,
    ''' so text of any shape is accepted here.
    ''' </summary>
    Public Property vFirstCategoryPageByOrderTypeSetting() As String
        Get
            Return firstCategoryPageByOrderTypeSetting
        End Get
        Set(value As String)
            firstCategoryPageByOrderTypeSetting = value
        End Set
    End Property

    ''' <summary>
    ''' This flag and the time card flag that follows have separate fields. Turning one on does not
    ''' change the other.
    ''' </summary>
    Public Property vDoNotShowTotalWageOnTimeCardReport() As Boolean
        Get
            Return doNotShowTotalWageOnTimeCardReport
        End Get
        Set(value As Boolean)
            doNotShowTotalWageOnTimeCardReport = value
        End Set
    End Property

    Public Property vIsShowTimeCardTotalByTimeSession() As Boolean
        Get
            Return isShowTimeCardTotalByTimeSession
        End Get
        Set(value As Boolean)
            isShowTimeCardTotalByTimeSession = value
        End Set
    End Property

    ''' <summary>
    ''' The Double is stored with no clamp. Values such as 150, -5 or NaN are kept as given, and
    ''' nothing here decides whether 20 means twenty percent or a fraction.
    ''' </summary>
    Public Property vMaxPercentCouponDisc() As Double
        Get
            Return maxPercentCouponDisc
        End Get
        Set(value As Double)
            maxPercentCouponDisc = value
        End Set
    End Property

    ''' <summary>
    ''' This limit is independent of the coupon limit above. Assigning one does not cap, copy or
    ''' compare with the other.
    ''' </summary>
    Public Property vMaxPercentDiscount() As Double
        Get
            Return maxPercentDiscount
        End Get
        Set(value As Double)
            maxPercentDiscount = value
        End Set
    End Property

    ''' <summary>
    ''' The name mentions Xml, but the setter only stores the string. It does not parse or check it
    ''' as XML, so text that is not well formed is accepted at this point.
    ''' </summary>
    Public Property vXmlFoodFamilyGroupOfPercentageForSale() As String
        Get
            Return xmlFoodFamilyGroupOfPercentageForSale
        End Get
        Set(value As String)
            xmlFoodFamilyGroupOfPercentageForSale = value
        End Set
    End Property

    ''' <summary>
    ''' This is a plain Boolean that is stored and returned unchanged. It is independent of the tip
    ''' flags elsewhere in this class.
    ''' </summary>
    Public Property vShowAdditionalTipFieldInCreditCardReceipt() As Boolean
        Get
            Return showAdditionalTipFieldInCreditCardReceipt
        End Get
        Set(value As Boolean)
            showAdditionalTipFieldInCreditCardReceipt = value
        End Set
    End Property

    ''' <summary>
    ''' The property name and the field name differ in word order: the property says
    ''' DineButtonInTakeOutScreen and the field says DineInButtonTakeOutScreen. Search for both
    ''' spellings when tracing uses.
    ''' </summary>
    Public Property vDoNotShowDineButtonInTakeOutScreen() As Boolean
        Get
            Return doNotShowDineInButtonTakeOutScreen
        End Get
        Set(value As Boolean)
            ' Writing through this property updates the same field that code using the field name
            ' reads, so the two spellings never disagree about the value.
            doNotShowDineInButtonTakeOutScreen = value
        End Set
    End Property

    ''' <summary>
    ''' Any Integer is stored here, including zero, a negative number or a length longer than the
    ''' text it may later be applied to. No range check happens at assignment.
    ''' </summary>
    Public Property vlengthOfHibachiPostfix() As Integer
        Get
            Return lengthOfHibachiPostfix
        End Get
        Set(value As Integer)
            lengthOfHibachiPostfix = value
        End Set
    End Property

    ''' <summary>
    ''' The mode flag is stored on its own. Setting it does not change any other restriction or lock
    ''' setting in this class.
    ''' </summary>
    Public Property vEnableHardRestrictMode() As Boolean
        Get
            Return enableHardRestrictMode
        End Get
        Set(value As Boolean)
            enableHardRestrictMode = value
        End Set
    End Property

    ''' <summary>
    ''' The Boolean is kept exactly as assigned. The setter does not look at any existing order
    ''' lock.
    ''' </summary>
    Public Property vOnlyOpenOrderTerminalCanRemoveLock() As Boolean
        Get
            Return onlyOpenOrderTerminalCanRemoveLock
        End Get
        Set(value As Boolean)
            onlyOpenOrderTerminalCanRemoveLock = value
        End Set
    End Property

    ''' <summary>
    ''' This flag only records a choice for packing output. It is separate from the packing
    ''' name-spacing flag near the top of this class.
    ''' </summary>
    Public Property vDoNotPrintPackingName() As Boolean
        Get
            Return doNotPrintPackingName
        End Get
        Set(value As Boolean)
            doNotPrintPackingName = value
        End Set
    End Property

    ''' <summary>
    ''' The flag is stored as given. Nothing here formats an order number or checks another print
    ''' setting.
    ''' </summary>
    Public Property visPrintOrderNumberInOneLine() As Boolean
        Get
            Return isPrintOrderNumberInOneLine
        End Get
        Set(value As Boolean)
            isPrintOrderNumberInOneLine = value
        End Set
    End Property

    ''' <summary>
    ''' The label count flag is independent of the other print flags. Assigning it alters no other
    ''' field.
    ''' </summary>
    Public Property vIsPrintTotalCountForLabel() As Boolean
        Get
            Return isPrintTotalCountForLabel
        End Get
        Set(value As Boolean)
            isPrintTotalCountForLabel = value
        End Set
    End Property

    ''' <summary>
    ''' The description is kept as plain text. No link to the numeric maximum below is enforced, so
    ''' either can be changed without the other.
    ''' </summary>
    Public Property vAppeDiscountDescription() As String
        Get
            Return appeDiscountDescription
        End Get
        Set(value As String)
            appeDiscountDescription = value
        End Set
    End Property

    ''' <summary>
    ''' This Double maximum is stored without a lower or upper bound. A negative value or NaN is
    ''' kept as given.
    ''' </summary>
    Public Property vMaxAppeDiscForPreferedAccount() As Double
        Get
            Return maxAppeDiscForPreferedAccount
        End Get
        Set(value As Double)
            maxAppeDiscForPreferedAccount = value
        End Set
    End Property

    ''' <summary>
    ''' The flag is stored unchanged. It does not rewrite any dish name that is already stored.
    ''' </summary>
    Public Property vIsDisplaySizeNameOnEndOfDish() As Boolean
        Get
            Return isDisplaySizeNameOnEndOfDish
        End Get
        Set(value As Boolean)
            isDisplaySizeNameOnEndOfDish = value
        End Set
    End Property

    ''' <summary>
    ''' This Boolean is separate from the credit card number display flag near the top of this
    ''' class. Setting one does not set the other.
    ''' </summary>
    Public Property vDoNotShowUpExistingCardNumber() As Boolean
        Get
            Return doNotShowUpExistingCardNumber
        End Get
        Set(value As Boolean)
            doNotShowUpExistingCardNumber = value
        End Set
    End Property

    ''' <summary>
    ''' The flag is stored as given and has no effect on any order at the moment it is assigned.
    ''' </summary>
    Public Property vShowContinueToPaySplitOrder() As Boolean
        Get
            Return showContinueToPaySplitOrder
        End Get
        Set(value As Boolean)
            showContinueToPaySplitOrder = value
        End Set
    End Property

    ''' <summary>
    ''' Storing this flag does not examine any order total. It only records the Boolean for later
    ''' readers.
    ''' </summary>
    Public Property vdoNotAllowToPayZeroOrder() As Boolean
        Get
            Return doNotAllowToPayZeroOrder
        End Get
        Set(value As Boolean)
            doNotAllowToPayZeroOrder = value
        End Set
    End Property

    ''' <summary>
    ''' The flag is stored independently of the order type setting below. Changing it does not reset
    ''' any invoice sequence.
    ''' </summary>
    Public Property vUseOrderTypeInvoiceSeq() As Boolean
        Get
            Return useOrderTypeInvoiceSeq
        End Get
        Set(value As Boolean)
            useOrderTypeInvoiceSeq = value
        End Set
    End Property

    ''' <summary>
    ''' The flag is stored as given. Orders that already exist are not inspected when it changes.
    ''' </summary>
    Public Property vDoNotAllowToChangeOrderType() As Boolean
        Get
            Return doNotAllowToChangeOrderType
        End Get
        Set(value As Boolean)
            doNotAllowToChangeOrderType = value
        End Set
    End Property

    ''' <summary>
    ''' This Boolean is stored unchanged. It is independent of the sub-dish print method Integer
    ''' further down.
    ''' </summary>
    Public Property vIsShowAllSubDishForOrderDetailList() As Boolean
        Get
            Return isShowAllSubDishForOrderDetailList
        End Get
        Set(value As Boolean)
            isShowAllSubDishForOrderDetailList = value
        End Set
    End Property

    ''' <summary>
    ''' Any Integer font size is stored, including zero or a negative number. No minimum is enforced
    ''' when it is assigned.
    ''' </summary>
    Public Property vReservationReportFontSize() As Integer
        Get
            Return reservationReportFontSize
        End Get
        Set(value As Integer)
            reservationReportFontSize = value
        End Set
    End Property

    ''' <summary>
    ''' This flag only switches the feature. The four FTP connection values below have separate
    ''' fields and are neither checked nor cleared when this flag changes.
    ''' </summary>
    Public Property vIsUseFtpServerGetNewWebOrder() As Boolean
        Get
            Return isUseFtpServerGetNewWebOrder
        End Get
        Set(value As Boolean)
            isUseFtpServerGetNewWebOrder = value
        End Set
    End Property

    ''' <summary>
    ''' The port is held as a String rather than a number, so non-numeric text such as "abc" or an
    ''' empty string is stored verbatim. Any conversion must happen where the value is read.
    ''' </summary>
    Public Property vFtpWebOrderPort() As String
        Get
            Return ftpWebOrderPort
        End Get
        Set(value As String)
            ftpWebOrderPort = value
        End Set
    End Property

    ''' <summary>
    ''' The server value is stored as plain text with no format check, so anything assigned is
    ''' returned unchanged.
    ''' </summary>
    Public Property vFtpWebOrderServer() As String
        Get
            Return ftpWebOrderServer
        End Get
        Set(value As String)
            ftpWebOrderServer = value
        End Set
    End Property

    ''' <summary>
    ''' The getter returns the same String reference that was last assigned. It applies no
    ''' transformation on the way in or out.
    ''' </summary>
    Public Property vFtpWebOrderPassword() As String
        Get
            Return ftpWebOrderPassword
        End Get
        Set(value As String)
            ftpWebOrderPassword = value
        End Set
    End Property

    ''' <summary>
    ''' The user name is stored independently of the password and server. Setting one does not
    ''' require or update the others.
    ''' </summary>
    Public Property vFtpWebOrderUserName() As String
        Get
            Return ftpWebOrderUserName
        End Get
        Set(value As String)
            ftpWebOrderUserName = value
        End Set
    End Property

    ''' <summary>
    ''' This Double is stored with no rounding, so a value such as 2.345 reads back unchanged.
    ''' Negative values are also kept.
    ''' </summary>
    Public Property vTipCredit() As Double
        Get
            Return tipCredit
        End Get
        Set(value As Double)
            tipCredit = value
        End Set
    End Property

    ''' <summary>
    ''' The property is spelled NEmpety while the field is nEmptyLineOnTopReceipt. Callers use the
    ''' property spelling.
    ''' </summary>
    Public Property vNEmpetyLineOnTopReceipt() As Double
        Get
            ' The Integer field widens to Double on return with no loss, so this always yields a
            ' whole number such as 3.0.
            Return nEmptyLineOnTopReceipt
        End Get
        Set(value As Double)
            ' CInt rounds half to even, so 2.5 is stored as 2, 3.5 as 4 and 2.6 as 3. A value
            ' outside the Integer range, or NaN, raises OverflowException, and the old value then
            ' stays in place. Reading the property back can therefore return a different number
            ' than the one assigned.
            nEmptyLineOnTopReceipt = CInt(value)
        End Set
    End Property

    ''' <summary>
    ''' Exposed as Double but backed by an Integer field, so only whole hours survive a round trip.
    ''' </summary>
    Public Property vspreadHourAfterNHourForADay() As Double
        Get
            ' Widening from Integer means the getter never returns a fractional hour.
            Return spreadHourAfterNHourForADay
        End Get
        Set(value As Double)
            ' Uses the same rounding as the empty-line count: 7.5 is stored as 8, 6.5 as 6 and 4.4
            ' as 4. Values beyond the Integer range, or NaN, throw OverflowException and leave the
            ' field unchanged.
            spreadHourAfterNHourForADay = CInt(value)
        End Set
    End Property

    ''' <summary>
    ''' Unlike the spread-hour threshold, this weekly total is kept as a full Double, so a
    ''' fractional value such as 37.5 is preserved.
    ''' </summary>
    Public Property vTotalReguarHourPerWeekForTimeCard() As Double
        Get
            Return totalReguarHourPerWeekForTimeCard
        End Get
        Set(value As Double)
            ' There is no rounding here, so 37.5 reads back as 37.5. Through the spread-hour
            ' property above, the same number would be stored as 38.
            totalReguarHourPerWeekForTimeCard = value
        End Set
    End Property

    ''' <summary>
    ''' The flag is kept as given. It is independent of the spread-hour rate and threshold
    ''' properties around it.
    ''' </summary>
    Public Property vUseCurrentEmployeeRate() As Boolean
        Get
            Return useCurrentEmployeeRate
        End Get
        Set(value As Boolean)
            useCurrentEmployeeRate = value
        End Set
    End Property

    ''' <summary>
    ''' Stored as a Double without rounding or a lower bound. A rate of 0 or below is kept as given.
    ''' </summary>
    Public Property vSpreadHourRate() As Double
        Get
            Return spreadHourRate
        End Get
        Set(value As Double)
            spreadHourRate = value
        End Set
    End Property

    ''' <summary>
    ''' Enabling auto sign-out stores the Boolean only. It does not trigger any sign-out or change
    ''' the time card method Integer below.
    ''' </summary>
    Public Property vEnableAutoSignOutForTimeCard() As Boolean
        Get
            Return enableAutoSignOutForTimeCard
        End Get
        Set(value As Boolean)
            enableAutoSignOutForTimeCard = value
        End Set
    End Property

    ''' <summary>
    ''' The meaning of each value is decided by whatever reads it. This setter accepts any Integer.
    ''' </summary>
    Public Property vIntTimeCardMethod() As Integer
        Get
            Return intTimeCardMethod
        End Get
        Set(value As Integer)
            intTimeCardMethod = value
        End Set
    End Property

    ''' <summary>
    ''' The flag is stored unchanged and is separate from the other time card flags in this class.
    ''' </summary>
    Public Property vEnableBeforeSignOutPopUpAskForReportTip() As Boolean
        Get
            Return enableBeforeSignOutPopUpAskForReportTip
        End Get
        Set(value As Boolean)
            enableBeforeSignOutPopUpAskForReportTip = value
        End Set
    End Property

    ''' <summary>
    ''' Any Integer is accepted as the method value, with no enumeration or range limiting it. What
    ''' each number means is decided by the code that reads it.
    ''' </summary>
    Public Property vPrintSubDishMethod() As Integer
        Get
            Return printSubDishMethod
        End Get
        Set(value As Integer)
            printSubDishMethod = value
        End Set
    End Property

    ''' <summary>
    ''' The Boolean is stored as given. It affects no other gift card or button setting here.
    ''' </summary>
    Public Property vdoNotShowSaleReturnButtonForAddEditGiftCard() As Boolean
        Get
            Return doNotShowSaleReturnButtonForAddEditGiftCard
        End Get
        Set(value As Boolean)
            doNotShowSaleReturnButtonForAddEditGiftCard = value
        End Set
    End Property

    ''' <summary>
    ''' This logo flag applies only to its own field and leaves the receipt top-line flag further
    ''' down untouched.
    ''' </summary>
    Public Property vdoNotPrintLogoOnCreditCard() As Boolean
        Get
            Return doNotPrintLogoOnCreditCard
        End Get
        Set(value As Boolean)
            doNotPrintLogoOnCreditCard = value
        End Set
    End Property

    ''' <summary>
    ''' The flag is stored unchanged. Assigning it has no immediate effect on any form or button.
    ''' </summary>
    Public Property visShowViewOrderLogButton() As Boolean
        Get
            Return isShowViewOrderLogButton
        End Get
        Set(value As Boolean)
            isShowViewOrderLogButton = value
        End Set
    End Property

    ''' <summary>
    ''' The Boolean is stored as given, independent of the print and receipt flags around it.
    ''' </summary>
    Public Property visPopUpSelectPrintCheckType() As Boolean
        Get
            Return isPopUpSelectPrintCheckType
        End Get
        Set(value As Boolean)
            isPopUpSelectPrintCheckType = value
        End Set
    End Property

    ''' <summary>
    ''' This flag is independent of the credit card logo flag above. Each controls its own field.
    ''' </summary>
    Public Property vdoNotShowPrintTopLineOnReceipt() As Boolean
        Get
            Return doNotShowPrintTopLineOnReceipt
        End Get
        Set(value As Boolean)
            doNotShowPrintTopLineOnReceipt = value
        End Set
    End Property

    ''' <summary>
    ''' The flag is stored unchanged. No password is checked or stored by this property.
    ''' </summary>
    Public Property vIsRequireMgmPasswordForDuplicateCCTran() As Boolean
        Get
            Return isRequireMgmPasswordForDuplicateCCTran
        End Get
        Set(value As Boolean)
            isRequireMgmPasswordForDuplicateCCTran = value
        End Set
    End Property

    ''' <summary>
    ''' This is the first of three pop-up price flags for sub-dishes, each with its own field.
    ''' Setting one does not set the others.
    ''' </summary>
    Public Property vIsAlwayPopUpEnterPriceForOnSideSubDish() As Boolean
        Get
            Return isAlwayPopUpEnterPriceForOnSideSubDish
        End Get
        Set(value As Boolean)
            isAlwayPopUpEnterPriceForOnSideSubDish = value
        End Set
    End Property

    ''' <summary>
    ''' This second sub-dish pop-up flag is stored on its own and leaves the on-side and
    ''' more-sub-dish flags unchanged.
    ''' </summary>
    Public Property vIsAlwayPopUpEnterPriceForAddingSubDish() As Boolean
        Get
            Return isAlwayPopUpEnterPriceForAddingSubDish
        End Get
        Set(value As Boolean)
            isAlwayPopUpEnterPriceForAddingSubDish = value
        End Set
    End Property

    ''' <summary>
    ''' This third pop-up flag is likewise independent, so all three must be set separately to
    ''' enable every case.
    ''' </summary>
    Public Property vIsAlwayPopUpEnterPriceForMoreSubDish() As Boolean
        Get
            Return isAlwayPopUpEnterPriceForMoreSubDish
        End Get
        Set(value As Boolean)
            isAlwayPopUpEnterPriceForMoreSubDish = value
        End Set
    End Property

    ''' <summary>
    ''' The copy count is held as a String rather than an Integer, so the setter does not check that
    ''' the text is numeric or positive.
    ''' </summary>
    Public Property vStrNumberOfCopySettingForPacking() As String
        Get
            Return strNumberOfCopySettingForPacking
        End Get
        Set(value As String)
            strNumberOfCopySettingForPacking = value
        End Set
    End Property

    ''' <summary>
    ''' Any Integer is accepted here, including ones the reading code may not handle.
    ''' </summary>
    Public Property vTypeMethodPennyRoundOff() As Integer
        Get
            Return typeMethodPennyRoundOff
        End Get
        Set(value As Integer)
            typeMethodPennyRoundOff = value
        End Set
    End Property

    ''' <summary>
    ''' A zero or negative count is stored unchanged, so any minimum has to be enforced where the
    ''' count is used.
    ''' </summary>
    Public Property vNumOfPrintingForReceipt() As Integer
        Get
            Return numOfPrintingForReceipt
        End Get
        Set(value As Integer)
            numOfPrintingForReceipt = value
        End Set
    End Property

    ''' <summary>
    ''' Any Integer is stored as the selection method. No range check or mapping is done here.
    ''' </summary>
    Public Property vSelectEmployeeTypeMethod() As Integer
        Get
            Return selectEmployeeTypeMethod
        End Get
        Set(value As Integer)
            selectEmployeeTypeMethod = value
        End Set
    End Property

    ''' <summary>
    ''' The flag is stored unchanged. Assigning it starts or stops nothing.
    ''' </summary>
    Public Property vEnableSlideShow() As Boolean
        Get
            Return enableSlideShow
        End Get
        Set(value As Boolean)
            enableSlideShow = value
        End Set
    End Property

    ''' <summary>
    ''' The kitchen print method is a plain Integer. Values outside whatever range the readers
    ''' expect are still accepted by this setter.
    ''' </summary>
    Public Property vPrintKitchenMethod() As Integer
        Get
            Return printKitchenMethod
        End Get
        Set(value As Integer)
            printKitchenMethod = value
        End Set
    End Property

    ''' <summary>
    ''' The Integer is stored and returned unchanged, with no range check.
    ''' </summary>
    Public Property vHideCode() As Integer
        Get
            Return hideCode
        End Get
        Set(value As Integer)
            hideCode = value
        End Set
    End Property

    ''' <summary>
    ''' The flag is stored as given, separately from the runner printer name further down.
    ''' </summary>
    Public Property vIsPrintCopyRunnerToReceipt() As Boolean
        Get
            Return isPrintCopyRunnerToReceipt
        End Get
        Set(value As Boolean)
            isPrintCopyRunnerToReceipt = value
        End Set
    End Property

    ''' <summary>
    ''' The discount is kept as text and not parsed when assigned, so any string, including an empty
    ''' one or Nothing, is accepted.
    ''' </summary>
    Public Property vWebOrderStrDiscount() As String
        Get
            Return webOrderStrDiscount
        End Get
        Set(value As String)
            webOrderStrDiscount = value
        End Set
    End Property

    ''' <summary>
    ''' This display flag is independent of the original total flags below.
    ''' </summary>
    Public Property vShowTotalOrderDiscount() As Boolean
        Get
            Return showTotalOrderDiscount
        End Get
        Set(value As Boolean)
            showTotalOrderDiscount = value
        End Set
    End Property

    ''' <summary>
    ''' The flag is stored unchanged. It is separate from the tip suggestion note and the add-tip
    ''' button flags further down.
    ''' </summary>
    Public Property vDoNotShowPecentageForTip() As Boolean
        Get
            Return doNotShowPecentageForTip
        End Get
        Set(value As Boolean)
            doNotShowPecentageForTip = value
        End Set
    End Property

    ''' <summary>
    ''' The flag is stored as given. It does not change the capitalisation of any dish name that is
    ''' already stored.
    ''' </summary>
    Public Property vDoNotCapitalDishName() As Boolean
        Get
            Return doNotCapitalDishName
        End Get
        Set(value As Boolean)
            doNotCapitalDishName = value
        End Set
    End Property

    ''' <summary>
    ''' This display flag and the tip-calculation flag that follows have separate fields. Enabling
    ''' one does not turn on the other.
    ''' </summary>
    Public Property vShowOriginalTotal() As Boolean
        Get
            Return showOriginalTotal
        End Get
        Set(value As Boolean)
            showOriginalTotal = value
        End Set
    End Property

    ''' <summary>
    ''' The flag is stored on its own. Existing tips are not recalculated when it changes.
    ''' </summary>
    Public Property vUseOriginalTotalCalculateTip() As Boolean
        Get
            Return useOriginalTotalCalculateTip
        End Get
        Set(value As Boolean)
            useOriginalTotalCalculateTip = value
        End Set
    End Property

    ''' <summary>
    ''' Any Integer is stored as the keypad method, with no check at assignment.
    ''' </summary>
    Public Property vIntKeyPadMethod() As Integer
        Get
            Return intKeyPadMethod
        End Get
        Set(value As Integer)
            intKeyPadMethod = value
        End Set
    End Property

    ''' <summary>
    ''' This coupon-specific flag is independent of the all-discount-after-tax flag further down.
    ''' Setting the broader flag leaves this one unchanged.
    ''' </summary>
    Public Property vIsAfterTaxCouponDisc() As Boolean
        Get
            Return isAfterTaxCouponDisc
        End Get
        Set(value As Boolean)
            isAfterTaxCouponDisc = value
        End Set
    End Property

    ''' <summary>
    ''' The Boolean is stored unchanged. Switching it does not stop or start any printing already in
    ''' progress.
    ''' </summary>
    Public Property vDoNotUseMultiThreadPrinting() As Boolean
        Get
            Return doNotUseMultiThreadPrinting
        End Get
        Set(value As Boolean)
            doNotUseMultiThreadPrinting = value
        End Set
    End Property

    ''' <summary>
    ''' The flag is stored as given. Dishes already sent are not re-examined when it changes.
    ''' </summary>
    Public Property vAllowChangeDishUpAfterSendToKitchen() As Boolean
        Get
            Return allowChangeDishUpAfterSendToKitchen
        End Get
        Set(value As Boolean)
            allowChangeDishUpAfterSendToKitchen = value
        End Set
    End Property

    ''' <summary>
    ''' The flag is stored independently of the other print flags.
    ''' </summary>
    Public Property vDisableMultiPagePrint() As Boolean
        Get
            Return disableMultiPagePrint
        End Get
        Set(value As Boolean)
            disableMultiPagePrint = value
        End Set
    End Property

    ''' <summary>
    ''' This flag does not write to the coupon-after-tax flag above, so the two can hold different
    ''' values at the same time.
    ''' </summary>
    Public Property vIsAllDiscountAfterTax() As Boolean
        Get
            Return isAllDiscountAfterTax
        End Get
        Set(value As Boolean)
            isAllDiscountAfterTax = value
        End Set
    End Property

    ''' <summary>
    ''' The font size is any Integer, including zero or a negative number. No bound is applied here.
    ''' </summary>
    Public Property vCreditCardReceiptFontSize() As Integer
        Get
            Return creditCardReceiptFontSize
        End Get
        Set(value As Integer)
            creditCardReceiptFontSize = value
        End Set
    End Property

    ''' <summary>
    ''' This flag and the area code string below are stored separately. The code keeps its text even
    ''' while this flag is False.
    ''' </summary>
    Public Property vUseDefaultAreaCode() As Boolean
        Get
            Return useDefaultAreaCode
        End Get
        Set(value As Boolean)
            useDefaultAreaCode = value
        End Set
    End Property

    ''' <summary>
    ''' The area code is kept as plain text, with no check on length or digits.
    ''' </summary>
    Public Property vDefaultAreaCode() As String
        Get
            Return defaultAreaCode
        End Get
        Set(value As String)
            defaultAreaCode = value
        End Set
    End Property

    ''' <summary>
    ''' The flag is stored unchanged. Assigning it does not reload anything.
    ''' </summary>
    Public Property vEnableRealTimeOutStockWithoutReloadSetting() As Boolean
        Get
            Return enableRealTimeOutStockWithoutReloadSetting
        End Get
        Set(value As Boolean)
            enableRealTimeOutStockWithoutReloadSetting = value
        End Set
    End Property

    ''' <summary>
    ''' The button flag is independent of the happy hour description and discount strings that
    ''' follow.
    ''' </summary>
    Public Property vShowHappyHourButton() As Boolean
        Get
            Return showHappyHourButton
        End Get
        Set(value As Boolean)
            showHappyHourButton = value
        End Set
    End Property

    ''' <summary>
    ''' The description is stored as given and is not matched against the discount string below.
    ''' </summary>
    Public Property vHappyHourDiscDescription() As String
        Get
            Return happyHourDiscDescription
        End Get
        Set(value As String)
            happyHourDiscDescription = value
        End Set
    End Property

    ''' <summary>
    ''' The discount is held as text and not parsed here, so its format is not checked at
    ''' assignment.
    ''' </summary>
    Public Property vHappyHourStrDiscount() As String
        Get
            Return happyHourStrDiscount
        End Get
        Set(value As String)
            happyHourStrDiscount = value
        End Set
    End Property

    ''' <summary>
    ''' The flag is stored as given and affects no form until something reads it.
    ''' </summary>
    Public Property vDisableVoidButton() As Boolean
        Get
            Return disableVoidButton
        End Get
        Set(value As Boolean)
            disableVoidButton = value
        End Set
    End Property

    ''' <summary>
    ''' This Boolean is stored unchanged and is separate from the request button flag further down.
    ''' </summary>
    Public Property vDoNotShowRequestFtForAutoRequest() As Boolean
        Get
            Return doNotShowRequestFtForAutoRequest
        End Get
        Set(value As Boolean)
            doNotShowRequestFtForAutoRequest = value
        End Set
    End Property

    ''' <summary>
    ''' The flag is stored independently of the maximum discount values in this class.
    ''' </summary>
    Public Property vDisableVipDiscount() As Boolean
        Get
            Return disableVipDiscount
        End Get
        Set(value As Boolean)
            disableVipDiscount = value
        End Set
    End Property

    ''' <summary>
    ''' The description is plain text. It is independent of the matching maximum Double below.
    ''' </summary>
    Public Property vLiqourDiscountDescription() As String
        Get
            Return liqourDiscountDescription
        End Get
        Set(value As String)
            liqourDiscountDescription = value
        End Set
    End Property

    ''' <summary>
    ''' The description is stored as given, with no link to any other discount setting here.
    ''' </summary>
    Public Property vScheduleDiscountDesription() As String
        Get
            Return scheduleDiscountDesription
        End Get
        Set(value As String)
            scheduleDiscountDesription = value
        End Set
    End Property

    ''' <summary>
    ''' This Double maximum has no bounds check, so negative values or NaN are kept.
    ''' </summary>
    Public Property vMaxLiqourDiscForPreferedAccount() As Double
        Get
            Return maxLiqourDiscForPreferedAccount
        End Get
        Set(value As Double)
            maxLiqourDiscForPreferedAccount = value
        End Set
    End Property

    ''' <summary>
    ''' The printer is identified by a plain String. The setter does not check that such a printer
    ''' exists.
    ''' </summary>
    Public Property vRunnerExceptionPrinter() As String
        Get
            Return runnerExceptionPrinter
        End Get
        Set(value As String)
            runnerExceptionPrinter = value
        End Set
    End Property

    ''' <summary>
    ''' The flag is stored unchanged and is separate from the sub-dish print method Integer above.
    ''' </summary>
    Public Property vDoNotPrintSplitInfoForSubDish() As Boolean
        Get
            Return doNotPrintSplitInfoForSubDish
        End Get
        Set(value As Boolean)
            doNotPrintSplitInfoForSubDish = value
        End Set
    End Property

    ''' <summary>
    ''' Any Integer is accepted as the report method and stored without mapping.
    ''' </summary>
    Public Property vIntReportMethod() As Integer
        Get
            Return intReportMethod
        End Get
        Set(value As Integer)
            intReportMethod = value
        End Set
    End Property

    ''' <summary>
    ''' This Boolean is stored as given, independent of the receipt copy count above.
    ''' </summary>
    Public Property vdoNotPrintCustomerCopyReceipt() As Boolean
        Get
            Return doNotPrintCustomerCopyReceipt
        End Get
        Set(value As Boolean)
            doNotPrintCustomerCopyReceipt = value
        End Set
    End Property

    ''' <summary>
    ''' The flag is stored unchanged. It does not alter any tip that already exists.
    ''' </summary>
    Public Property vdoNotNeedConfimForAddingTip() As Boolean
        Get
            Return doNotNeedConfimForAddingTip
        End Get
        Set(value As Boolean)
            doNotNeedConfimForAddingTip = value
        End Set
    End Property

    ''' <summary>
    ''' The flag is stored as given and is independent of the other credit card tip settings.
    ''' </summary>
    Public Property vIsSendCreditCardTipInOneTime() As Boolean
        Get
            Return isSendCreditCardTipInOneTime
        End Get
        Set(value As Boolean)
            isSendCreditCardTipInOneTime = value
        End Set
    End Property

    ''' <summary>
    ''' This time card flag is stored on its own. No sign-in state is checked here.
    ''' </summary>
    Public Property visRequestManageForSignInIfForgotSignOut() As Boolean
        Get
            Return isRequestManageForSignInIfForgotSignOut
        End Get
        Set(value As Boolean)
            isRequestManageForSignInIfForgotSignOut = value
        End Set
    End Property

    ''' <summary>
    ''' The flag is stored unchanged. Open orders are not examined when it is set.
    ''' </summary>
    Public Property vIsNotifyNotCloseOrderForReport() As Boolean
        Get
            Return isNotifyNotCloseOrderForReport
        End Get
        Set(value As Boolean)
            isNotifyNotCloseOrderForReport = value
        End Set
    End Property

    ''' <summary>
    ''' The Boolean is stored as given. Taxes on existing orders are not recomputed.
    ''' </summary>
    Public Property vUseNoTaxPayByCash() As Boolean
        Get
            Return useNoTaxPayByCash
        End Get
        Set(value As Boolean)
            useNoTaxPayByCash = value
        End Set
    End Property

    ''' <summary>
    ''' The flag is stored unchanged and independently of the menu number display flag that follows.
    ''' </summary>
    Public Property vIsUseDishRelateButton() As Boolean
        Get
            Return isUseDishRelateButton
        End Get
        Set(value As Boolean)
            isUseDishRelateButton = value
        End Set
    End Property

    ''' <summary>
    ''' The flag is stored as given and does not redraw any button.
    ''' </summary>
    Public Property vIsShowMenuNoOnDisplayButton() As Boolean
        Get
            Return isShowMenuNoOnDisplayButton
        End Get
        Set(value As Boolean)
            isShowMenuNoOnDisplayButton = value
        End Set
    End Property

    ''' <summary>
    ''' The flag is stored on its own, separate from the other credit card flags.
    ''' </summary>
    Public Property vEnableCreditCardServerID() As Boolean
        Get
            Return enableCreditCardServerID
        End Get
        Set(value As Boolean)
            enableCreditCardServerID = value
        End Set
    End Property

    ''' <summary>
    ''' The note is plain text that is not parsed, so Nothing or an empty string is returned as
    ''' stored.
    ''' </summary>
    Public Property vTipSuggestionNote() As String
        Get
            Return tipSuggestionNote
        End Get
        Set(value As String)
            tipSuggestionNote = value
        End Set
    End Property

    ''' <summary>
    ''' This Boolean is independent of the tip percentage and note settings above.
    ''' </summary>
    Public Property vDisableAddTipButtonOnAllOrder() As Boolean
        Get
            Return disableAddTipButtonOnAllOrder
        End Get
        Set(value As Boolean)
            disableAddTipButtonOnAllOrder = value
        End Set
    End Property

    ''' <summary>
    ''' The flag is stored unchanged. It takes effect only through code that reads it.
    ''' </summary>
    Public Property vUseOrderDisplayForInputDish() As Boolean
        Get
            Return useOrderDisplayForInputDish
        End Get
        Set(value As Boolean)
            useOrderDisplayForInputDish = value
        End Set
    End Property

    ''' <summary>
    ''' The warning flag is stored as given and does not inspect any order when assigned.
    ''' </summary>
    Public Property vShowWarningIfOrderIsNotSendToKitchen() As Boolean
        Get
            Return showWarningIfOrderIsNotSendToKitchen
        End Get
        Set(value As Boolean)
            showWarningIfOrderIsNotSendToKitchen = value
        End Set
    End Property

    ''' <summary>
    ''' The flag is stored unchanged, independent of the coupon discount limits above.
    ''' </summary>
    Public Property vDoNotShowIssueCoupon() As Boolean
        Get
            Return doNotShowIssueCoupon
        End Get
        Set(value As Boolean)
            doNotShowIssueCoupon = value
        End Set
    End Property

    ''' <summary>
    ''' The colour is held as a String. It is not converted to a colour here, so any text is
    ''' accepted.
    ''' </summary>
    Public Property vStrDishSendTokitchenColor() As String
        Get
            Return strDishSendTokitchenColor
        End Get
        Set(value As String)
            strDishSendTokitchenColor = value
        End Set
    End Property

    ''' <summary>
    ''' This colour string has its own field, separate from the sent-to-kitchen colour above.
    ''' Setting one does not change the other.
    ''' </summary>
    Public Property vStrDishNotSendKitchenColor() As String
        Get
            Return strDishNotSendKitchenColor
        End Get
        Set(value As String)
            strDishNotSendKitchenColor = value
        End Set
    End Property

    ''' <summary>
    ''' The background colour is also plain text with no conversion or check at assignment.
    ''' </summary>
    Public Property vStrDishBackgroundColor() As String
        Get
            Return strDishBackgroundColor
        End Get
        Set(value As String)
            strDishBackgroundColor = value
        End Set
    End Property

    ''' <summary>
    ''' The flag is stored unchanged and is separate from the receipt font size values.
    ''' </summary>
    Public Property vIsBoldFontForReceiptPrint() As Boolean
        Get
            Return isBoldFontForReceiptPrint
        End Get
        Set(value As Boolean)
            isBoldFontForReceiptPrint = value
        End Set
    End Property

    ''' <summary>
    ''' The separator is stored as a String, whatever text it contains, with no check of its
    ''' content.
    ''' </summary>
    Public Property vSeperateLineAsDishButton() As String
        Get
            Return seperateLineAsDishButton
        End Get
        Set(value As String)
            seperateLineAsDishButton = value
        End Set
    End Property

    ''' <summary>
    ''' The flag is stored as given and is independent of the auto-with-by-size string further down.
    ''' </summary>
    Public Property vDoNotGoBackDishEvenAutoWith() As Boolean
        Get
            Return doNotGoBackDishEvenAutoWith
        End Get
        Set(value As Boolean)
            doNotGoBackDishEvenAutoWith = value
        End Set
    End Property

    ''' <summary>
    ''' The line-feed count is stored as given. A negative value is not rejected at this point.
    ''' </summary>
    Public Property vPrintNLineFeeForKitchenReceiptAtEnd() As Integer
        Get
            Return printNLineFeeForKitchenReceiptAtEnd
        End Get
        Set(value As Integer)
            printNLineFeeForKitchenReceiptAtEnd = value
        End Set
    End Property

    ''' <summary>
    ''' The flag is stored unchanged and is separate from the ingredient report enable flag below.
    ''' </summary>
    Public Property vUseIngredientReportForCMS() As Boolean
        Get
            Return useIngredientReportForCMS
        End Get
        Set(value As Boolean)
            useIngredientReportForCMS = value
        End Set
    End Property

    ''' <summary>
    ''' The Boolean is stored as given. Existing customer records are not touched when it changes.
    ''' </summary>
    Public Property vdoNotOverwriteCustInfoByPhoneNo() As Boolean
        Get
            Return doNotOverwriteCustInfoByPhoneNo
        End Get
        Set(value As Boolean)
            doNotOverwriteCustInfoByPhoneNo = value
        End Set
    End Property

    ''' <summary>
    ''' Only this Date value is kept. Whether its date part or time part matters is up to the
    ''' reader, and the setter stores both unchanged.
    ''' </summary>
    Public Property vAutoGenerateIngredientReportItemTime() As Date
        Get
            Return autoGenerateIngredientReportItemTime
        End Get
        Set(value As Date)
            autoGenerateIngredientReportItemTime = value
        End Set
    End Property

    ''' <summary>
    ''' Enabling generation stores only this flag. The scheduled time above and the inventory flag
    ''' below keep their own values.
    ''' </summary>
    Public Property vEnableGenerateIngreditReport() As Boolean
        Get
            Return enableGenerateIngreditReport
        End Get
        Set(value As Boolean)
            enableGenerateIngreditReport = value
        End Set
    End Property

    ''' <summary>
    ''' The inventory flag is independent of both ingredient report flags.
    ''' </summary>
    Public Property vUseIngredientInventory() As Boolean
        Get
            Return useIngredientInventory
        End Get
        Set(value As Boolean)
            useIngredientInventory = value
        End Set
    End Property

    ''' <summary>
    ''' The fore colour is plain text, stored without conversion.
    ''' </summary>
    Public Property vSystemLabelForeColor() As String
        Get
            Return systemLabelForeColor
        End Get
        Set(value As String)
            systemLabelForeColor = value
        End Set
    End Property

    ''' <summary>
    ''' This flag and the report mode flag that follows each have their own field.
    ''' </summary>
    Public Property vEnableSystemControlSetting() As Boolean
        Get
            Return enableSystemControlSetting
        End Get
        Set(value As Boolean)
            enableSystemControlSetting = value
        End Set
    End Property

    Public Property vIsUseReportMode() As Boolean
        Get
            Return isUseReportMode
        End Get
        Set(value As Boolean)
            isUseReportMode = value
        End Set
    End Property

    ''' <summary>
    ''' The flag is stored unchanged. No cash records are affected when it is assigned.
    ''' </summary>
    Public Property vUseCashInCashOut() As Boolean
        Get
            Return useCashInCashOut
        End Get
        Set(value As Boolean)
            useCashInCashOut = value
        End Set
    End Property

    ''' <summary>
    ''' The flag is stored as given and is independent of the kitchen warning flag above.
    ''' </summary>
    Public Property vAllowUserChooseSendToKitchenOrNot() As Boolean
        Get
            Return allowUserChooseSendToKitchenOrNot
        End Get
        Set(value As Boolean)
            allowUserChooseSendToKitchenOrNot = value
        End Set
    End Property

    ''' <summary>
    ''' The password string is stored and returned as the same reference. Nothing transforms it in
    ''' this property.
    ''' </summary>
    Public Property vDomainPassword() As String
        Get
            Return domainPassword
        End Get
        Set(value As String)
            domainPassword = value
        End Set
    End Property

    ''' <summary>
    ''' The reward point flag is stored unchanged.
    ''' </summary>
    Public Property vIsAllowUseCurrentOrderOrderRewardPoint() As Boolean
        Get
            Return isAllowUseCurrentOrderOrderRewardPoint
        End Get
        Set(value As Boolean)
            isAllowUseCurrentOrderOrderRewardPoint = value
        End Set
    End Property

    ''' <summary>
    ''' This switch is stored independently of the domain ID, port, interval and link values, which
    ''' keep their text whichever way it is set.
    ''' </summary>
    Public Property vDomainEnable() As Boolean
        Get
            Return domainEnable
        End Get
        Set(value As Boolean)
            domainEnable = value
        End Set
    End Property

    Public Property vDomainID() As String
        Get
            Return domainID
        End Get
        Set(value As String)
            domainID = value
        End Set
    End Property

    ''' <summary>
    ''' The port is kept as a String, so non-numeric text is accepted and no range is checked.
    ''' </summary>
    Public Property vDomainPort() As String
        Get
            Return domainPort
        End Get
        Set(value As String)
            domainPort = value
        End Set
    End Property

    ''' <summary>
    ''' Stored as Double, so a fractional interval such as 0.5 minutes is kept.
    ''' </summary>
    Public Property vDomainAutoUpdateIntervalInMinutes() As Double
        Get
            Return domainAutoUpdateIntervalInMinutes
        End Get
        Set(value As Double)
            ' Zero or negative intervals are also stored. Nothing here enforces a minimum.
            domainAutoUpdateIntervalInMinutes = value
        End Set
    End Property

    ''' <summary>
    ''' The link is plain text, and its format is not checked when it is assigned.
    ''' </summary>
    Public Property vDomainUpdateLink() As String
        Get
            Return domainUpdateLink
        End Get
        Set(value As String)
            domainUpdateLink = value
        End Set
    End Property

    Public Property vDoNotUseSerialObject() As Boolean
        Get
            Return doNotUseSerialObject
        End Get
        Set(value As Boolean)
            doNotUseSerialObject = value
        End Set
    End Property

    Public Property vDoNotShowOpenOrderInMakeANewOrder() As Boolean
        Get
            Return doNotShowOpenOrderInMakeANewOrder
        End Get
        Set(value As Boolean)
            doNotShowOpenOrderInMakeANewOrder = value
        End Set
    End Property

    ''' <summary>
    ''' The five map address parts are separate Strings, and none is checked against the others. The
    ''' flag further down that enables them does not clear them.
    ''' </summary>
    Public Property vMapStreetNumber() As String
        Get
            Return mapStreetNumber
        End Get
        Set(value As String)
            mapStreetNumber = value
        End Set
    End Property

    Public Property vMapStreetName() As String
        Get
            Return mapStreetName
        End Get
        Set(value As String)
            mapStreetName = value
        End Set
    End Property

    Public Property vMapCity() As String
        Get
            Return mapCity
        End Get
        Set(value As String)
            mapCity = value
        End Set
    End Property

    Public Property vMapState() As String
        Get
            Return mapState
        End Get
        Set(value As String)
            mapState = value
        End Set
    End Property

    Public Property vMapZipCode() As String
        Get
            Return mapZipCode
        End Get
        Set(value As String)
            mapZipCode = value
        End Set
    End Property

    ''' <summary>
    ''' This flag is independent of the five address strings above, which keep their values whether
    ''' it is True or False.
    ''' </summary>
    Public Property vIsUseStoreMapAddress() As Boolean
        Get
            Return isUseStoreMapAddress
        End Get
        Set(value As Boolean)
            isUseStoreMapAddress = value
        End Set
    End Property

    ''' <summary>
    ''' The button count is any Integer, including zero or a negative number, and is not limited
    ''' here.
    ''' </summary>
    Public Property vNumberOfMenuSubFoodTypeBotton() As Integer
        Get
            Return numberOfMenuSubFoodTypeBotton
        End Get
        Set(value As Integer)
            numberOfMenuSubFoodTypeBotton = value
        End Set
    End Property

    Public Property vIsMergeAllSubMenu() As Boolean
        Get
            Return isMergeAllSubMenu
        End Get
        Set(value As Boolean)
            isMergeAllSubMenu = value
        End Set
    End Property

    ''' <summary>
    ''' This count has its own field, separate from the sub food type count above.
    ''' </summary>
    Public Property vNumberOfMenuFoodTypeBotton() As Integer
        Get
            Return numberOfMenuFoodTypeBotton
        End Get
        Set(value As Integer)
            numberOfMenuFoodTypeBotton = value
        End Set
    End Property

    ''' <summary>
    ''' The preset amounts are held as one String and are not split or parsed at assignment.
    ''' </summary>
    Public Property vQuickPreAmtForPrice() As String
        Get
            Return quickPreAmtForPrice
        End Get
        Set(value As String)
            quickPreAmtForPrice = value
        End Set
    End Property

    ''' <summary>
    ''' This discount preset text is stored unchanged, separately from the quick discount preset
    ''' property further down.
    ''' </summary>
    Public Property vQuickDiscountPreAmt() As String
        Get
            Return quickDiscountPreAmt
        End Get
        Set(value As String)
            quickDiscountPreAmt = value
        End Set
    End Property

    Public Property vIsUseEmailForWebOrder() As Boolean
        Get
            Return isUseEmailForWebOrder
        End Get
        Set(value As Boolean)
            isUseEmailForWebOrder = value
        End Set
    End Property

    ''' <summary>
    ''' Each of the four order font sizes here is a separate Integer, stored without a bound.
    ''' </summary>
    Public Property vOrderWebOrderFontSize() As Integer
        Get
            Return orderWebOrderFontSize
        End Get
        Set(value As Integer)
            orderWebOrderFontSize = value
        End Set
    End Property

    Public Property vOrderSubtotalFontSize() As Integer
        Get
            Return orderSubtotalFontSize
        End Get
        Set(value As Integer)
            orderSubtotalFontSize = value
        End Set
    End Property

    Public Property vOrderInvoiceNoFontSize() As Integer
        Get
            Return orderInvoiceNoFontSize
        End Get
        Set(value As Integer)
            orderInvoiceNoFontSize = value
        End Set
    End Property

    Public Property vOrderHeaderFontSize() As Integer
        Get
            Return orderHeaderFontSize
        End Get
        Set(value As Integer)
            orderHeaderFontSize = value
        End Set
    End Property

    ''' <summary>
    ''' The flag is stored as given and has no effect until something reads it.
    ''' </summary>
    Public Property vShowAllSubItemWhenNoItemFound() As Boolean
        Get
            Return showAllSubItemWhenNoItemFound
        End Get
        Set(value As Boolean)
            showAllSubItemWhenNoItemFound = value
        End Set
    End Property

    Public Property vAlwayShowFirstPageOfDishOnMenu() As Boolean
        Get
            Return alwayShowFirstPageOfDishOnMenu
        End Get
        Set(value As Boolean)
            alwayShowFirstPageOfDishOnMenu = value
        End Set
    End Property

    ''' <summary>
    ''' The flag is stored unchanged. Request settings are not restored when it is assigned.
    ''' </summary>
    Public Property vRestoreRequestOrignalSetting() As Boolean
        Get
            Return restoreRequestOrignalSetting
        End Get
        Set(value As Boolean)
            restoreRequestOrignalSetting = value
        End Set
    End Property

    Public Property vDoNotPrintMultiPayReceipt() As Boolean
        Get
            Return doNotPrintMultiPayReceipt
        End Get
        Set(value As Boolean)
            doNotPrintMultiPayReceipt = value
        End Set
    End Property

    Public Property vPrintOrderNumberAfterPay() As Boolean
        Get
            Return printOrderNumberAfterPay
        End Get
        Set(value As Boolean)
            printOrderNumberAfterPay = value
        End Set
    End Property

    ''' <summary>
    ''' The size setting is stored as a String, with no format check.
    ''' </summary>
    Public Property vAutoWithBySize() As String
        Get
            Return autoWithBySize
        End Get
        Set(value As String)
            autoWithBySize = value
        End Set
    End Property

    Public Property vShowRequestButton() As Boolean
        Get
            Return showRequestButton
        End Get
        Set(value As Boolean)
            showRequestButton = value
        End Set
    End Property

    Public Property vShowCCEntry() As Boolean
        Get
            Return showCCEntry
        End Get
        Set(value As Boolean)
            showCCEntry = value
        End Set
    End Property

    Public Property vPrintToKitByTableGroupForDineIn() As Boolean
        Get
            Return printToKitByTableGroupForDineIn
        End Get
        Set(value As Boolean)
            printToKitByTableGroupForDineIn = value
        End Set
    End Property

    ''' <summary>
    ''' The separator text is stored as given and is separate from the dish-button separator above.
    ''' </summary>
    Public Property vSeperateDishLine() As String
        Get
            Return seperateDishLine
        End Get
        Set(value As String)
            seperateDishLine = value
        End Set
    End Property

    Public Property vSwitchLeftOrRightOrderInputLayout() As Boolean
        Get
            Return switchLeftOrRightOrderInputLayout
        End Get
        Set(value As Boolean)
            switchLeftOrRightOrderInputLayout = value
        End Set
    End Property

    Public Property vUseDishDisplayNameForButton() As Boolean
        Get
            Return useDishDisplayNameForButton
        End Get
        Set(value As Boolean)
            useDishDisplayNameForButton = value
        End Set
    End Property

    Public Property vAlwayShowQtForSubDish() As Boolean
        Get
            Return alwayShowQtForSubDish
        End Get
        Set(value As Boolean)
            alwayShowQtForSubDish = value
        End Set
    End Property

    ''' <summary>
    ''' The preset text is not parsed here and is independent of the quick discount amounts above.
    ''' </summary>
    Public Property vQuickDiscountPreSet() As String
        Get
            Return quickDiscountPreSet
        End Get
        Set(value As String)
            quickDiscountPreSet = value
        End Set
    End Property

    Public Property vDoNotShowQuickQuantity() As Boolean
        Get
            Return doNotShowQuickQuantity
        End Get
        Set(value As Boolean)
            doNotShowQuickQuantity = value
        End Set
    End Property

    Public Property vDisableAddingOrderLog() As Boolean
        Get
            Return disableAddingOrderLog
        End Get
        Set(value As Boolean)
            disableAddingOrderLog = value
        End Set
    End Property

    Public Property vShowSelectAutoSize() As Boolean
        Get
            Return showSelectAutoSize
        End Get
        Set(value As Boolean)
            showSelectAutoSize = value
        End Set
    End Property

    Public Property vUnlockPCCharge() As Boolean
        Get
            Return unlockPCCharge
        End Get
        Set(value As Boolean)
            unlockPCCharge = value
        End Set
    End Property

    ''' <summary>
    ''' Both the date and the time of day are stored unchanged. No check keeps this time before the
    ''' dinner end time below.
    ''' </summary>
    Public Property vBreakfastEndTime() As Date
        Get
            Return breakfastEndTime
        End Get
        Set(value As Date)
            breakfastEndTime = value
        End Set
    End Property

    ''' <summary>
    ''' Returns the field spelled DinnerEndTime. That is the same member whatever its
    ''' capitalisation, because of Visual Basic's case rules.
    ''' </summary>
    Public Property vDinnerEndTime() As Date
        Get
            Return DinnerEndTime
        End Get
        Set(value As Date)
            DinnerEndTime = value
        End Set
    End Property

    Public Property vUseAllTimeSession() As Boolean
        Get
            Return useAllTimeSession
        End Get
        Set(value As Boolean)
            useAllTimeSession = value
        End Set
    End Property

    Public Property vDoNotStretchLargeImageForSecondDisplay() As Boolean
        Get
            Return doNotStretchLargeImageForSecondDisplay
        End Get
        Set(value As Boolean)
            doNotStretchLargeImageForSecondDisplay = value
        End Set
    End Property

    ''' <summary>
    ''' The note font size is any Integer, stored without a bound.
    ''' </summary>
    Public Property vReceiptNoteFontSize() As Integer
        Get
            Return receiptNoteFontSize
        End Get
        Set(value As Integer)
            receiptNoteFontSize = value
        End Set
    End Property

    ''' <summary>
    ''' This is the first of three independent credit card print flags. Each must be set on its own.
    ''' </summary>
    Public Property vDoNotPrintCCTime() As Boolean
        Get
            Return doNotPrintCCTime
        End Get
        Set(value As Boolean)
            doNotPrintCCTime = value
        End Set
    End Property

    Public Property vDoNotPrintCCInvoiceNo() As Boolean
        Get
            Return doNotPrintCCInvoiceNo
        End Get
        Set(value As Boolean)
            doNotPrintCCInvoiceNo = value
        End Set
    End Property

    Public Property vDoNotPrintCCSeqNo() As Boolean
        Get
            Return doNotPrintCCSeqNo
        End Get
        Set(value As Boolean)
            doNotPrintCCSeqNo = value
        End Set
    End Property

    ''' <summary>
    ''' The delivery flag and the delivery discount string below are stored separately. The string
    ''' keeps its text while the flag is False.
    ''' </summary>
    Public Property vEnableDeliveryOrderTypeDisc() As Boolean
        Get
            Return enableDeliveryOrderTypeDisc
        End Get
        Set(value As Boolean)
            enableDeliveryOrderTypeDisc = value
        End Set
    End Property

    ''' <summary>
    ''' The discount is held as text and not parsed at assignment, like the other order type
    ''' discount strings in this class.
    ''' </summary>
    Public Property vDeliveryOrderTypeDisc() As String
        Get
            Return deliveryOrderTypeDisc
        End Get
        Set(value As String)
            deliveryOrderTypeDisc = value
        End Set
    End Property

    ''' <summary>
    ''' This flag is stored separately from the per-type flags below, and assigning it does not set
    ''' or clear any of them.
    ''' </summary>
    Public Property vEnableOrderTypeDisc() As Boolean
        Get
            Return enableOrderTypeDisc
        End Get
        Set(value As Boolean)
            enableOrderTypeDisc = value
        End Set
    End Property

    ''' <summary>
    ''' Each per-type enable flag from here on has its own field and is set independently of the
    ''' others.
    ''' </summary>
    Public Property vEnableBarOrderTypeDisc() As Boolean
        Get
            Return enableBarOrderTypeDisc
        End Get
        Set(value As Boolean)
            enableBarOrderTypeDisc = value
        End Set
    End Property

    Public Property vEnableDineInOrderTypeDisc() As Boolean
        Get
            Return enableDineInOrderTypeDisc
        End Get
        Set(value As Boolean)
            enableDineInOrderTypeDisc = value
        End Set
    End Property

    Public Property vEnableToGoOrderTypeDisc() As Boolean
        Get
            Return enableToGoOrderTypeDisc
        End Get
        Set(value As Boolean)
            enableToGoOrderTypeDisc = value
        End Set
    End Property

    Public Property vEnablePickUpOrderTypeDisc() As Boolean
        Get
            Return enablePickUpOrderTypeDisc
        End Get
        Set(value As Boolean)
            enablePickUpOrderTypeDisc = value
        End Set
    End Property

    Public Property vEnableStayOrderTypeDisc() As Boolean
        Get
            Return enableStayOrderTypeDisc
        End Get
        Set(value As Boolean)
            enableStayOrderTypeDisc = value
        End Set
    End Property

    ''' <summary>
    ''' The bar discount is plain text, stored unchanged and not checked against its enable flag.
    ''' </summary>
    Public Property vBarOrderTypeDisc() As String
        Get
            Return barOrderTypeDisc
        End Get
        Set(value As String)
            barOrderTypeDisc = value
        End Set
    End Property

    ''' <summary>
    ''' The dine-in discount text is stored as given, with no parsing or validation.
    ''' </summary>
    Public Property vDineInOrderTypeDisc() As String
        Get
            Return dineInOrderTypeDisc
        End Get
        Set(value As String)
            dineInOrderTypeDisc = value
        End Set
    End Property

End Class

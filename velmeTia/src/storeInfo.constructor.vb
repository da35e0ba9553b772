Option Strict On

Partial Public Class storeInfo

    ''' <summary>
    ''' Gives every setting a fixed starting value before saved settings are loaded over it. Most
    ''' flags start False, numbers 0, strings empty and dates Date.MinValue. The lines that differ
    ''' from that pattern are the ones to check when a default changes.
    ''' </summary>
    Sub New()
        ' ID is assigned "1" again near the end of the constructor. The later assignment decides
        ' the value if the two ever differ.
        ID = "1"

        ' Strings start empty rather than Nothing, so calls such as Length or Trim on a new record
        ' do not throw before saved values arrive.
        Me.couponNote = ""
        Me.receiptNote = ""

        ' enableFingerPrint here and isEnableFingerPrintForPassword further down are separate
        ' fields. Both start False, and neither assignment reads the other.
        Me.enableFingerPrint = False

        ' itemDiscSche and xmlSeting hold their settings as text rather than as objects. They
        ' start empty, and this constructor builds no parsed counterpart for either.
        Me.itemDiscSche = ""
        Me.xmlSeting = ""

        ' Both position flags start False, and each is set on its own line without reference to
        ' the other.
        Me.isByPosition = False
        Me.isByPositionForName2Only = False

        ' The bar tax flag starts False and its rate starts at 0.0. If the rate multiplies an
        ' order amount, turning on only the flag adds nothing: 20.00 at 0.0 gives 0.00.
        Me.isRequestTaxIfOrderFoodInBar = False
        Me.taxRateIfRequestTaxForBar = 0.0

        ' Both minute counts start at 0.0, a Double literal. taxRate and the other fractional
        ' settings use the same zero form.
        Me.sendBeforeNMinuteForAutoSendOrder = 0.0
        Me.afterNMinutesShowWarningForTable = 0.0

        Me.isRoundOffForTotal = False

        Me.isShowTaxIsIncludeIt = False
        ' Read as minutes, as the name says, a saved value of 1.5 is 90 seconds. The 0.0 default
        ' gives 0 seconds.
        Me.numOfMinsForScreenSaver = 0.0

        Me.isRequireSignInTimeCardBeforeWorking = False

        ' numOfReceipt, isPrintSingleDish and numOfItemPopAlpha are set again at the very end with
        ' the same values. A new default here only holds if those end lines change with it.
        Me.numOfReceipt = 0
        Me.isPrintSingleDish = 0
        Me.numOfItemPopAlpha = 0

        ' The three charge server texts start empty. They are set apart from chargeProSetupString
        ' further down, which also starts empty.
        Me.chargeProMachineNameOrIP = ""
        Me.chargeProPorts = ""
        Me.chargeServerID = ""

        Me.isUseCreditCardCompany = False

        ' doNotAutoGoBackDish and doNotGoBackDishEvenAutoWith further down both start False.
        ' Nothing in this constructor links the two fields.
        Me.doNotAutoGoBackDish = False

        Me.DBVersion = ""

        Me.onlyShowAddressForDelivery = False

        ' storeTitleFontSize starts at 0, like most font sizes here. The dish name fonts set at
        ' the end are the exception.
        Me.storeTitleFontSize = 0

        Me.isPrintBriefReceipt = False

        ' The four calling-number flags all start False: Stay and ToGo here,
        ' isPickUpPrintCallingNo and isDeliveryPrintCallingNo further down.
        Me.isStayPrintCallingNo = False
        Me.isToGoPrintCallingNo = False

        ' The top and bottom bar code flags both start False, so a new record sets neither
        ' position.
        Me.printBarCodeOnTop = False
        Me.printBarCodeOnButtom = False

        ' A fresh mailInfo, so this field is never Nothing on a new record.
        Me.myMailInfo = New mailInfo
        ' Colors in this class are held as text names. noOrderTableColor, tableForeColor and most
        ' other color texts start empty, while several self-order and mobile colors further down
        ' start with names such as Red or Black.
        Me.noOrderTableColor = ""
        'this two fields will not be insert to db, just save it in used terminal setting
        Me.storeID = ""
        ' Date.MinValue is also the value an uninitialized Date holds, so these dates read the
        ' same as if they had been left unset.
        Me.lastUpdateTime = Date.MinValue
        ' maxInvoiceNo starts at the Double literal 0.0, while invoiceNoStartWithNNumber further
        ' down starts at the Integer literal 0. The two are assigned separately.
        Me.maxInvoiceNo = 0.0
        Me.isUseRestInvoiceNo = False
        Me.lastRestInvoiceTime = Date.MinValue

        ' isRoundOffAmount, isRoundOffForTotal above and isOnlyRoundOffCash further down all start
        ' False, and typeMethodPennyRoundOff starts at 0.
        Me.isRoundOffAmount = False

        ' The automatic misc charge starts off, with a guest count of 0 and a rate of 0.0. If the
        ' rate is applied as a percentage of a total, 0.0 on 80.00 gives 0.00, so enabling only
        ' the flag charges nothing.
        Me.isAutoMiscCharge = False

        Me.numberOfGuestForAutoMiscCharge = 0
        Me.autoMiscChargeRate = 0.0
        Me.doNotIncludeTaxforMisCharge = False

        ' Each text field here lines up by name with an sqlSettingInfo object set just below, as
        ' sqlSettingForCMS does with CMSSqlInfo. The constructor gives the text an empty string
        ' and the object a New instance, and it builds neither one from the other.
        Me.sqlSettingForCMS = ""
        Me.sqlSettingForGift = ""
        Me.sqlSettingForReward = ""
        Me.sqlSettingForCustomer = ""
        ' Each sqlSettingInfo field gets its own New instance. Changing one of them leaves the
        ' other three untouched.
        Me.CMSSqlInfo = New sqlSettingInfo
        Me.giftSqlInfo = New sqlSettingInfo
        Me.rewardSqlInfo = New sqlSettingInfo
        Me.customerSqlInfo = New sqlSettingInfo

        Me.lastSynTime = Date.MinValue

        ' cmsSiteKey and cmsSiteCode start empty, like the other key and credential texts in this
        ' record.
        Me.cmsSiteKey = ""
        Me.cmsSiteCode = ""

        ' All three color-printing flags start False, so none of them starts set.
        Me.isPrintColorForWith = False
        Me.isPrintColorForRequest = False
        Me.isPrintColorForIngredia = False

        ' Same pattern: three separate instances, not one shared object.
        Me.webOrderMenuSqlInfo = New sqlSettingInfo
        Me.webOrderSqlInfo = New sqlSettingInfo
        Me.webOrderRemoteSqlInfo = New sqlSettingInfo
        ' These str text fields pair by name with the three objects above. As with the CMS group,
        ' each side starts on its own.
        Me.strWebOrderMenuSqlInfo = ""
        Me.strWebOrderSqlInfo = ""
        Me.strWebOrderRemoteSqlInfo = ""
        ' webOrderMethod, creditCardMethod and most other method numbers start at 0.
        ' selectEmployeeTypeMethod further down starts at 1.
        Me.webOrderMethod = 0
        Me.isRealTimeWebOrderPayment = False
        Me.isPrintWebOrderReceiptOnly = False
        Me.isAutoSendToKitchenWebOrder = False
        ' Read as minutes, as the name says, a saved 0.5 is a 30-second check interval.
        Me.nMinuteCheckWebOrder = 0.0

        ' Open and close times both start at Date.MinValue and the next-day flag starts False, so
        ' on a new record the two times are equal. A check for a time after open and before close
        ' would find no time between them.
        Me.webOrderOpenTime = Date.MinValue
        Me.webOrderCloseTime = Date.MinValue
        Me.webOrderCloseTimeNextDay = False
        ' rstlogoName starts empty, and its width and height start at 0, so the logo size starts
        ' as a 0 by 0 area.
        Me.rstlogoName = ""
        Me.logoWidth = 0
        Me.logoHeight = 0
        ' miniWebOrderForDelivery starts at 0.0, as miniDelivery below does. If either is used as
        ' a minimum order amount, any amount of 0.00 or more meets it.
        Me.miniWebOrderForDelivery = 0.0
        ' The five web order card flags here and webOrderCash further down all start False.
        Me.webOrderVisa = False
        Me.webOrderMaster = False
        Me.webOrderDiscover = False
        Me.webOrderOtherCreditCard = False
        Me.webOrderAmex = False
        Me.tableForeColor = ""

        ' The six tip suggestion flags, one per order type, start False. tipSuggestionIncludeTax
        ' also starts False.
        Me.barTipSuggestion = False
        Me.dineInTipSuggestion = False
        Me.deliveryTipSuggestion = False
        Me.tipSuggestionText = ""
        Me.stayTipSuggestion = False
        Me.toGoTipSuggestion = False
        Me.pickUpTipSuggestion = False
        Me.tipSuggestionIncludeTax = False

        ' The store web texts email, aboutUs and direction start empty, as do the social links
        ' further down.
        Me.email = ""
        Me.aboutUs = ""
        Me.direction = ""
        Me.creditCardMethod = 0
        Me.webOrderCash = False
        ' The six after-pay kitchen flags, one per order type, all start False.
        Me.togoAfterPaySendKitchen = False
        Me.pickUpAfterPaySendKitchen = False
        Me.deliveryAfterPaySendKitchen = False
        Me.barAfterPaySendKitchen = False
        Me.dineAfterPaySendKitchen = False
        Me.stayAfterPaySendKitchen = False


        ' The three print counts start at 0. Zero here is a starting number, not a value read from
        ' any printer.
        Me.doNotPrintPriceForKitchenReceipt = False
        Me.numOfPrintingForPackingReceipt = 0
        Me.numOfPrintingForRunnerReceipt = 0
        Me.numOfPrintingForReceipt = 0

        Me.doNotShowDetailForDineInBeforeEnterOrder = False

        ' Each doNotShow flag starts False, so all six order types start shown.
        Me.doNotShowOrderTypeDelivery = False
        Me.doNotShowOrderTypePickUp = False
        Me.doNotShowOrderTypeStay = False
        Me.doNotShowOrderTypeToGo = False
        Me.doNotShowOrderTypeDineIn = False
        Me.doNotShowOrderTypeBar = False


        ' chargeProSetupString starts empty, and isUseTerminalSettingForChargeProSetupString
        ' further down starts False.
        Me.chargeProSetupString = ""
        Me.merchantID = ""

        Me.creditCardNoteOnReceipt = ""
        ' nSecondExitingPayment starts at 0; by its name, that count is in seconds.
        Me.nSecondExitingPayment = 0
        Me.isShowAddressInKitchenReceipt = False
        Me.doNotPrintStoreInfo = False
        Me.isPrintBriefCustomerOrderHistory = False
        ' Both keepNDay counts start at 0; by their names, those counts are in days.
        Me.keepNDayForWebOrderCC = 0
        Me.isDisableSelectTimeForWebOrder = False
        Me.keepNDayForOrderCC = 0
        ' These three charge texts start empty, and no key or pin is supplied here.
        Me.chargeItProEFormLink = ""
        Me.webOrderFAQ = ""
        Me.chargeItProSourceKey = ""
        Me.chargeItProPin = ""
        Me.isGroupByDish = False
        Me.useKitchenDisplay = False
        Me.isSkipMostPassword = False
        Me.doNotUseImageForPos = False
        Me.doNotUseImageForWebOrder = False
        Me.doNotIncludedTaxForDeliveryFee = False

        ' systemBackGroundColor starts empty. selfOrderSystemBackgroundColor further down is a
        ' separate field and also starts empty.
        Me.systemBackGroundColor = ""
        Me.use12ButtonFoodType = False
        ' Order-type discounts start off in two layers. enableOrderTypeDisc and the six per-type
        ' flags all start False, and each of the six discount texts below starts empty.
        Me.enableOrderTypeDisc = False
        Me.enableBarOrderTypeDisc = False
        Me.enableDineInOrderTypeDisc = False
        Me.enableToGoOrderTypeDisc = False
        Me.enablePickUpOrderTypeDisc = False
        Me.enableStayOrderTypeDisc = False
        Me.enableDeliveryOrderTypeDisc = False

        Me.barOrderTypeDisc = ""
        Me.dineInOrderTypeDisc = ""
        Me.toGoOrderTypeDisc = ""
        Me.stayOrderTypeDisc = ""
        Me.pickUpOrderTypeDisc = ""
        Me.deliveryOrderTypeDisc = ""

        ' The three credit card print flags start False, so none of invoice number, sequence
        ' number or time starts suppressed by these settings.
        Me.doNotPrintCCInvoiceNo = False
        Me.doNotPrintCCSeqNo = False
        Me.doNotPrintCCTime = False
        Me.doNotStretchLargeImageForSecondDisplay = False
        ' receiptNoteFontSize starts at 0, like most other font sizes here.
        Me.receiptNoteFontSize = 0

        ' Both meal end times start at Date.MinValue, and useAllTimeSession also starts False.
        Me.breakfastEndTime = Date.MinValue
        Me.DinnerEndTime = Date.MinValue
        Me.useAllTimeSession = False

        Me.unlockPCCharge = False
        Me.showSelectAutoSize = False
        ' This flag starts True, unlike most flags here, so order logging starts disabled on a new
        ' record.
        Me.disableAddingOrderLog = True
        Me.doNotShowQuickQuantity = False
        Me.quickDiscountPreSet = ""
        Me.alwayShowQtForSubDish = False
        Me.useDishDisplayNameForButton = False
        Me.switchLeftOrRightOrderInputLayout = False
        ' seperateDishLine is the one-character string "-", while seperateLineAsDishButton further
        ' down is eight asterisks. They are separate fields.
        Me.seperateDishLine = "-"
        Me.printToKitByTableGroupForDineIn = False
        Me.showCCEntry = False
        Me.showRequestButton = False

        Me.autoWithBySize = ""

        Me.printOrderNumberAfterPay = False
        Me.doNotPrintMultiPayReceipt = False

        Me.restoreRequestOrignalSetting = False
        Me.alwayShowFirstPageOfDishOnMenu = False
        Me.showAllSubItemWhenNoItemFound = False

        ' The four order font sizes start at 0, like orderReceiptTotalFontSize further down.
        Me.orderHeaderFontSize = 0
        Me.orderInvoiceNoFontSize = 0
        Me.orderSubtotalFontSize = 0
        Me.orderWebOrderFontSize = 0
        Me.isUseEmailForWebOrder = False

        ' Both quick preset amount texts start empty, as does quickDiscountPreSet above.
        Me.quickDiscountPreAmt = ""
        Me.quickPreAmtForPrice = ""

        ' The food type button count starts at 0, as does the sub food type button count further
        ' down.
        Me.numberOfMenuFoodTypeBotton = 0

        ' The five map address parts start empty and isUseStoreMapAddress starts False. The store
        ' address fields near the end, such as address1, city, state and zipCode, are separate
        ' fields and also start empty.
        Me.mapStreetNumber = ""
        Me.mapStreetName = ""
        Me.mapCity = ""
        Me.mapState = ""
        Me.mapZipCode = ""

        Me.isUseStoreMapAddress = False

        Me.numberOfMenuSubFoodTypeBotton = 0
        Me.isMergeAllSubMenu = False

        ' Another True default, so the serial object starts unused.
        Me.doNotUseSerialObject = True
        Me.doNotShowOpenOrderInMakeANewOrder = False

        ' The domain settings start empty or at zero, and domainEnable starts False. The update
        ' interval starts at 0.0 minutes.
        Me.domainID = ""
        Me.domainPort = ""
        Me.domainAutoUpdateIntervalInMinutes = 0.0
        Me.domainUpdateLink = ""
        Me.domainEnable = False
        Me.isAllowUseCurrentOrderOrderRewardPoint = False
        Me.domainPassword = ""
        Me.allowUserChooseSendToKitchenOrNot = False
        Me.useCashInCashOut = False
        Me.isUseReportMode = False
        Me.systemLabelForeColor = ""
        Me.enableSystemControlSetting = False

        Me.doNotOverwriteCustInfoByPhoneNo = False
        Me.useIngredientInventory = False
        ' CDate parses this text with the current culture. If that culture does not accept this
        ' time text, CDate throws InvalidCastException and construction fails. Only the time of
        ' day carries meaning here, so compare it through TimeOfDay.
        Me.autoGenerateIngredientReportItemTime = CDate("6:00:00 AM")
        Me.enableGenerateIngreditReport = False
        Me.useIngredientReportForCMS = False
        Me.printNLineFeeForKitchenReceiptAtEnd = 0
        Me.doNotGoBackDishEvenAutoWith = False
        Me.seperateLineAsDishButton = "********"
        Me.strDishSendTokitchenColor = ""
        Me.strDishNotSendKitchenColor = ""
        Me.strDishBackgroundColor = ""
        Me.isBoldFontForReceiptPrint = False

        Me.doNotShowIssueCoupon = False
        Me.showWarningIfOrderIsNotSendToKitchen = False
        Me.useOrderDisplayForInputDish = False
        Me.disableAddTipButtonOnAllOrder = False

        Me.tipSuggestionNote = ""
        Me.enableCreditCardServerID = False
        Me.isShowMenuNoOnDisplayButton = False
        Me.isUseDishRelateButton = False
        Me.useNoTaxPayByCash = False
        Me.isNotifyNotCloseOrderForReport = False
        Me.isRequestManageForSignInIfForgotSignOut = False
        Me.isSendCreditCardTipInOneTime = False
        Me.doNotNeedConfimForAddingTip = False
        Me.doNotPrintCustomerCopyReceipt = False
        Me.intReportMethod = 0
        Me.doNotPrintSplitInfoForSubDish = False
        Me.runnerExceptionPrinter = ""
        Me.maxLiqourDiscForPreferedAccount = 0.0
        Me.scheduleDiscountDesription = ""
        Me.disableVipDiscount = False
        Me.liqourDiscountDescription = ""
        Me.doNotShowRequestFtForAutoRequest = False
        Me.disableVoidButton = False

        ' The happy hour discount text and description start empty, and the happy hour button
        ' starts hidden.
        Me.happyHourStrDiscount = ""
        Me.happyHourDiscDescription = ""
        Me.showHappyHourButton = False
        Me.enableRealTimeOutStockWithoutReloadSetting = False
        Me.defaultAreaCode = ""
        Me.useDefaultAreaCode = False
        Me.creditCardReceiptFontSize = 0
        Me.isAllDiscountAfterTax = False

        Me.disableMultiPagePrint = False
        Me.allowChangeDishUpAfterSendToKitchen = False
        ' Starts True, so printing starts single-threaded until saved settings say otherwise.
        Me.doNotUseMultiThreadPrinting = True
        Me.isAfterTaxCouponDisc = False
        Me.intKeyPadMethod = 0

        ' These tip display flags start False, so by these settings the percentage is not hidden
        ' and the original total is neither shown nor used for tip.
        Me.doNotShowPecentageForTip = False
        Me.doNotCapitalDishName = False
        Me.showOriginalTotal = False
        Me.useOriginalTotalCalculateTip = False
        Me.showTotalOrderDiscount = False

        Me.webOrderStrDiscount = ""
        Me.isPrintCopyRunnerToReceipt = False

        ' hideCode starts at 5. It is one of the few plain numbers here that does not start at 0.
        Me.hideCode = 5

        Me.printKitchenMethod = 0
        Me.enableSlideShow = False
        ' selectEmployeeTypeMethod starts at 1, unlike the 0 start of the other method numbers.
        Me.selectEmployeeTypeMethod = 1
        Me.typeMethodPennyRoundOff = 0
        Me.strNumberOfCopySettingForPacking = ""
        ' The three price pop-up flags, for adding, more and on-side sub dishes, all start False.
        Me.isAlwayPopUpEnterPriceForAddingSubDish = False
        Me.isAlwayPopUpEnterPriceForMoreSubDish = False
        Me.isAlwayPopUpEnterPriceForOnSideSubDish = False
        Me.isRequireMgmPasswordForDuplicateCCTran = False

        Me.doNotShowPrintTopLineOnReceipt = False

        Me.isPopUpSelectPrintCheckType = False
        Me.isShowViewOrderLogButton = False
        ' Starts True, so the logo is left off credit card printing by default.
        Me.doNotPrintLogoOnCreditCard = True
        Me.doNotShowSaleReturnButtonForAddEditGiftCard = False
        Me.printSubDishMethod = 0
        Me.enableBeforeSignOutPopUpAskForReportTip = False
        Me.enableAutoSignOutForTimeCard = False
        Me.intTimeCardMethod = 0

        ' Time-card wage values are literal defaults placed in every new record. A store whose
        ' rules differ has to save its own values, because nothing here adjusts them.
        Me.spreadHourRate = 7.25
        Me.useCurrentEmployeeRate = True
        ' If the 40 hours per week act as the threshold their name suggests, a 45-hour week passes
        ' it by 5 hours. spreadHourAfterNHourForADay works on the day instead: a 12-hour day
        ' passes its 10 by 2.
        Me.totalReguarHourPerWeekForTimeCard = 40
        Me.nEmptyLineOnTopReceipt = 0
        Me.spreadHourAfterNHourForADay = 10
        Me.tipCredit = 2.25

        ' The FTP server, user name, password and port start empty, and the FTP flag starts False.
        ' The port is held as text here, not as a number.
        Me.ftpWebOrderServer = ""
        Me.ftpWebOrderPassword = ""
        Me.ftpWebOrderUserName = ""
        Me.ftpWebOrderPort = ""
        Me.isUseFtpServerGetNewWebOrder = False
        Me.reservationReportFontSize = 0

        Me.isShowAllSubDishForOrderDetailList = False
        Me.doNotAllowToChangeOrderType = False
        Me.useOrderTypeInvoiceSeq = False
        Me.doNotAllowToPayZeroOrder = False
        Me.showContinueToPaySplitOrder = False
        Me.doNotShowUpExistingCardNumber = False

        Me.isDisplaySizeNameOnEndOfDish = False

        ' appeDiscountDescription starts empty and maxAppeDiscForPreferedAccount starts at 0.0,
        ' the same starts that liqourDiscountDescription and maxLiqourDiscForPreferedAccount have
        ' above.
        Me.appeDiscountDescription = ""
        Me.maxAppeDiscForPreferedAccount = 0.0

        Me.isPrintTotalCountForLabel = False
        Me.isPrintOrderNumberInOneLine = False
        Me.doNotPrintPackingName = False

        ' Starts True, so lock removal starts restricted to the terminal that opened the order.
        Me.onlyOpenOrderTerminalCanRemoveLock = True
        Me.enableHardRestrictMode = False
        ' lengthOfHibachiPostfix starts at 2 rather than 0.
        Me.lengthOfHibachiPostfix = 2

        Me.doNotShowDineInButtonTakeOutScreen = False

        Me.showAdditionalTipFieldInCreditCardReceipt = False

        ' xmlFoodFamilyGroupOfPercentageForSale holds XML as text and starts empty. The two
        ' percent limits below it start at 0.0.
        Me.xmlFoodFamilyGroupOfPercentageForSale = ""
        Me.maxPercentDiscount = 0.0
        Me.maxPercentCouponDisc = 0.0
        Me.isShowTimeCardTotalByTimeSession = False
        Me.doNotShowTotalWageOnTimeCardReport = False
        Me.firstCategoryPageByOrderTypeSetting = ""
        Me.alertTextForSendToPrinter = ""
        Me.noTipSettingCreditCardTran = False
        Me.doNotCheckTotalForCreditCardCloseBatch = False

        Me.doNotShowCCreditNumberForNewOrder = False
        Me.isPrintSignOutNoteForTimeCard = False
        Me.isEmptySpaceBetweenDishNameForReceipt = False
        Me.isEmptySpaceBetweenDishNameForPacking = False
        Me.isEmptySpaceBetweenDishNameForKitchen = False
        Me.isShowOrderTipForTimeCardReport = False
        Me.isPickUpPrintCallingNo = False
        Me.enableKitchenPrinterExName = False

        ' The six printer ex names start empty. enableKitchenPrinterExName,
        ' enablePackingPrinterExName and enableReceiptPrinterExName all start False.
        Me.printerNameExDelivery = ""
        Me.printerNameExPickUp = ""
        Me.printerNameExToGo = ""
        Me.printerNameExStay = ""
        Me.printerNameExDineIn = ""
        Me.printerNameExBar = ""

        ' Printing and button fonts are set by name. fontNameForPrinting and
        ' titleFontNameForPrinting both start as Terminal but are separate fields, so changing one
        ' leaves the other as it is.
        Me.fontNameForPrinting = "Terminal"
        Me.displayFontNameForButton = "Arial"
        ' The dish button size starts at -0.75 and the category button size at 0.0.
        ' doNotChangeFontSizeForDishButton starts True, while the category flag starts False.
        Me.displayFontSizeForDishButton = -0.75
        Me.displayFontSizeForCategoryButton = 0.0
        Me.doNotChangeFontSizeForDishButton = True
        Me.doNotChangeFontSizeForCategoryButton = False

        Me.isUseAutoSubDishFollowByOrderDishDisplayScreen = False
        Me.isShowPopSelectDiscountForAllDishItem = False
        Me.doNotDoItemDiscountForLiqour = False
        Me.enablePackingPrinterExName = False
        Me.requirePasswordForOpenDrawer = False

        Me.invoiceNoStartWithNNumber = 0

        ' The fourteen group discount texts, numbered 1 to 14, all start empty. Each is set on its
        ' own line rather than through a shared array.
        Me.groupDisc1 = ""
        Me.groupDisc2 = ""
        Me.groupDisc3 = ""
        Me.groupDisc4 = ""
        Me.groupDisc5 = ""
        Me.groupDisc6 = ""
        Me.groupDisc7 = ""
        Me.groupDisc8 = ""
        Me.groupDisc9 = ""
        Me.groupDisc10 = ""
        Me.groupDisc11 = ""
        Me.groupDisc12 = ""
        Me.groupDisc13 = ""
        Me.groupDisc14 = ""
        Me.isShowDeliveyFeeOnOrderScreen = False

        Me.isUseLowestPriceForAutoDiscount = False

        ' With no AM/PM marker, these read as 24-hour times: 07:00 and 11:59. The stop time is
        ' later than the start on the same day, which matches isAppointmentNextDay starting False.
        ' Like the ingredient report time, both depend on the current culture accepting the text.
        Me.appointmentStartTime = CDate("7:00:00")
        Me.appointmentStopTime = CDate("11:59:00")
        Me.isAppointmentNextDay = False
        ' 180 minutes is three hours.
        Me.notifyToClientAppointmentInNMinutes = 180.0

        Me.requirePasswordForOpenPrice = False

        ' cancelGroupDiscountIfUseDiscCoupon starts at 0.0, a number rather than a Boolean.
        Me.cancelGroupDiscountIfUseDiscCoupon = 0.0
        Me.doNotAllowOnlineOrderThisTime = False
        Me.enableExtraTipButton = False

        Me.isUseCookingStylePrice = False
        Me.isShowPayByPaymentTypeButton = False
        Me.dontAllowNegativeInstockForIngredientReport = False
        Me.isAutoRefillStockIn = False
        Me.isUse24HourTimeForIngredientReport = False
        Me.useRunnerKitchenDisplay = False
        ' Both limits, limitCreditCardForPaid here and limitAmountForDelivery below, start at 0.0.
        Me.limitCreditCardForPaid = 0.0

        Me.limitAmountForDelivery = 0.0
        Me.typeTipTimeCardReport = 0
        Me.giftCardMethod = 0

        ' webOrderDeliveryWithinNMiles starts at 0.0. If compared as a distance in miles, only a
        ' distance of 0 falls within it.
        Me.webOrderDeliveryWithinNMiles = 0.0
        Me.isUseWeorderOpenTimeDetail = False

        ' The open time detail text starts empty, and isUseWeorderOpenTimeDetail above starts
        ' False.
        Me.webOrderOpenTimeDetail = ""
        Me.isDeliveryPrintCallingNo = False
        Me.isPrintPaidStatusOnCallingReceipt = False
        Me.enableReceiptPrinterExName = False
        Me.isUseSaveWebOrderInPosSystem = False

        Me.isEnableSynDataFromCMS = False

        ' The web service login, password and address start empty, and isUseWsWebServerGetNewOrder
        ' starts False.
        Me.wsWeborderLoginID = ""
        Me.wsWebOrderPassword = ""
        Me.wsWebOrderWebServicesAddress = ""
        Me.isUseWsWebServerGetNewOrder = False
        Me.isShowTotalDeliveryOnTakeOutScreen = False
        Me.doNotPrintCashierLiabilityReport = False
        Me.useCounterReport = False

        Me.isShowPriceChangeOnReceipt = False
        Me.isPrintEmployeeSaleReportForSignOut = False
        ' The global transport user and password start empty.
        Me.globalTransportUserID = ""
        Me.globalTransportPassword = ""
        ' Unlike the user ID and password above, this endpoint starts with fixed text. A new
        ' record therefore already names that service before saved settings load.
        Me.globalTransportWsUrl = "https://certapia.globalpay.com/GlobalPay/transact.asmx"
        Me.isPrintInvoiceTime = False
        Me.isShowAccountReceived = False
        Me.isPopUpSelectDiscountType = False

        Me.IsOnlyOpenDrawerEmployeeCanOpen = False
        Me.isShowEmployeeSaleReportButtonOnTimeCard = False

        Me.doNotPrintDiscountOnKitchen = False
        Me.isEnableSynchGiftCardTransaction = False
        Me.doNotPrintNumberOfPrint = False
        Me.isUseAutoSendEmail = False
        Me.isShowTipFieldOnReceipt = False
        Me.doNotUseDeliveryForWebOrder = False
        Me.doNotUsePickupForWebOrder = False
        ' nEmptySpaceBetweenDishName starts at 2, while the three isEmptySpaceBetweenDishName
        ' flags above start False.
        Me.nEmptySpaceBetweenDishName = 2
        Me.useTableGroupAdvanceSetting = False
        Me.requirePasswordForMemo = False
        Me.isSetAutoBatchCreditCard = False
        ' The auto batch time starts at Date.MinValue, and isSetAutoBatchCreditCard starts False.
        Me.autoBatchCreditCardTime = Date.MinValue

        Me.isEnableAutoSettingForKitchenPrinterAndDisplayXml = False

        ' The kitchen printer and display XML text starts empty, and its enable flag above starts
        ' False.
        Me.settingForKitchenPrinterAndDisplayXml = ""

        Me.centralKitchenStoreID = ""

        Me.isEnableUpdateIngredientInStockForCMS = False

        Me.isEnableAutoGenerateIngredientReportforAllStore = False

        Me.isPopUpSelectPaymentType = False
        Me.isUseChargeitProWebServicePayment = False
        ' Both empty-line counts start at 0.
        Me.nEmptyLinesAfterDishNameOnReceipt = 0
        Me.lessThanNDishAndPrintEmptyLine = 0

        Me.doNotShowRefundOnLastPayment = False
        Me.isShowEmployeeLoginIDOnTimeCardReport = False

        Me.dailyReportFooter = ""
        Me.doNotAutoAddChangeForTipWhenPayCreditCard = False
        Me.isPopUpSelectAuthCodeForCreditCard = False
        Me.isPopUpSelectAuthCodeForCheck = False
        Me.isShowAddCCTipButton = False
        Me.doNotPrintVoidReceipt = False
        Me.doNotPrintVoidPackingReceipt = False
        Me.doNotPrintVoidKitchenReceipt = False
        Me.orderReceiptTotalFontSize = 0
        Me.isEnableUseTimesessionForMenu = False
        Me.isShowGuestInfoOnDineTableLayout = False
        Me.doNotAllowDeleteScaleItem = False
        Me.displayTableOrderTextType = 0
        Me.isAllowEnterChildrenAgeForGuest = False
        Me.isRequestCertifiedBuffetDish = False
        Me.isCertifiedOrderByTotalItem = False

        ' The four social links start empty.
        Me.googleLink = ""
        Me.faceBookLink = ""
        Me.yelpLink = ""
        Me.twitterLink = ""

        ' The coupon link and image texts start empty, as do the lunch and dinner discount texts.
        Me.frontPageCouponLink = ""
        Me.isUseTimeSessionWebOrderDiscount = False
        Me.webOrderlunchStrDiscount = ""
        Me.webOrderdinnerStrDiscount = ""
        Me.homePageCouponImage = ""
        Me.homePageCouponLink = ""
        Me.doNotUsePaymentMisc = False
        ' The plain misc type and misc types 1 to 4 start available. Types 5 to 9 start hidden,
        ' because True here means the type is not used.
        Me.doNotUsePaymentMisc1 = False
        Me.doNotUsePaymentMisc2 = False
        Me.doNotUsePaymentMisc3 = False
        Me.doNotUsePaymentMisc4 = False
        Me.doNotUsePaymentMisc5 = True
        Me.doNotUsePaymentMisc6 = True
        Me.doNotUsePaymentMisc7 = True
        Me.doNotUsePaymentMisc8 = True
        Me.doNotUsePaymentMisc9 = True

        ' WeChat Pay and Alipay start hidden as payment types, while
        ' isUseWechatAndAliPayProcessingPayment further down starts True. The two settings are
        ' independent and start with opposite values.
        Me.doNotUsePaymentWeChatPay = True
        Me.doNotUsePaymentAliPay = True

        ' These twelve payment types start available, because each doNotUse flag is False. Across
        ' all the doNotUsePayment flags, only misc types 5 to 9, WeChat Pay and AliPay start True.
        Me.doNotUsePaymentAccount = False
        Me.doNotUsePaymentGiftcard = False
        Me.doNotUsePaymentCheck = False
        Me.doNotUsePaymentFoodStamp = False
        Me.doNotUsePaymentEBT = False
        Me.doNotUsePaymentDebit = False
        Me.doNotUsePaymentVisa = False
        Me.doNotUsePaymentMaster = False
        Me.doNotUsePaymentAmex = False
        Me.doNotUsePaymentDiscover = False
        Me.doNotUsePaymentOtherCreditCard = False
        Me.doNotUsePaymentCash = False

        Me.doNotUsePopUpMiscPaymentType = False
        Me.useMorePaymenTypeOnPaymentScreen = False

        Me.isShowDetailForPrintTableName = False
        Me.doNotShowPageDownAndUpForCategoryOnOrderScreen = False
        Me.isOnlyRoundOffCash = False
        Me.isPrintRewardPointCostValueOnReceipt = False
        Me.doNotaskCustomerInfoForPickup = False
        Me.isShowPaidOrderOnTableUntilClearTable = False
        ' Both other links start empty.
        Me.otherTimeCardLink = ""
        Me.otherScheduleLink = ""
        Me.doNotAllowDeleteForIngredientItemForStock = False
        ' The top and bottom line feed counts start at 0. printNLineFeeForKitchenReceiptAtEnd and
        ' nEmptyLineOnTopReceipt above also start at 0.
        Me.printNLineFeeForKitchenReceiptAtTop = 0
        Me.printNLineFeeForReceiptAtBottom = 0
        Me.printNLineFeeForReceiptAtTop = 0

        Me.useAssignDriverDepartAndArrived = False
        Me.printDishNameMethod = 0
        Me.isShowTipReportUnderManageScreen = False
        Me.isShowClearTableButton = False
        Me.backgroundLayoutColorForTable = ""
        Me.isPrintSellByDateInLabel = False
        Me.isUseTerminalSettingForChargeProSetupString = False
        Me.isShowTaxIncludeAmount = False
        ' taxIncludeAmountRate starts at 0.0, and isShowTaxIncludeAmount starts False.
        Me.taxIncludeAmountRate = 0.0
        Me.IsShowShortReportUnderManageScreen = False
        Me.doNotUseSavePasswordFuncton = False
        Me.isPrintCloseInputDishForm = False
        Me.doNotIncludeHosterGuest = False

        ' Each kitchen symbol line starts as one character: "=" for section and "-" for continue.
        ' The "-" is the same character seperateDishLine uses.
        Me.kitchenPrintSectionSymbolLine = "="
        Me.kitchenPrintContinueSymbolLine = "-"
        Me.isShowTotalSaleInTipReport = False
        Me.isEnableFingerPrintForPassword = False
        Me.isShowPayoutInMainScreen = False
        Me.isAllowBreakDownQtyDiscount = False
        Me.isRequirePasswordForReprintEvenAddNewItem = False
        ' lastTimeMaintainSystem starts at Date.MinValue, so time elapsed since it is measured
        ' from the earliest Date value.
        Me.lastTimeMaintainSystem = Date.MinValue
        Me.isMergeSubNameToDishNameForKitchen = False
        Me.isShowCouponIDButtonOnPayment = False
        Me.IsShowTipFieldOnReceiptOnlyWebOrder = False
        Me.isPrintCreditCardReceiptWithSignature = False
        Me.isTipIncludeTaxForPercentage = False
        Me.isMiscChargeIncludeTaxForPercentage = False
        Me.isPrintQtyCountOnPackingReceipt = False
        Me.isShowDeliveryFeeOnTop = False
        Me.isUseStartEndCategory = False
        Me.isUseDoNotPrintForSpecificPrinter = False
        Me.isAllowReturnMode = False
        Me.doNotPopUpSelectDateForReservation = False
        Me.isAllowSelectSendDishByWithoutSelectParentDish = False
        Me.isUseTerminalSettingFromServer = False
        Me.isShowEatInAndTakeOut = False
        Me.isUseCountDishAsGuest = False
        Me.enableAdvanceCreditCardSetting = False
        ' advanceCreditCardReceiptSetting starts empty, and enableAdvanceCreditCardSetting starts
        ' False.
        Me.advanceCreditCardReceiptSetting = ""
        Me.webReququestReportIsEnable = False
        Me.webRequestReportStoreID = ""
        ' Like the global transport endpoint, this report address starts filled in. Its store ID
        ' and token start empty, and webReququestReportIsEnable starts False.
        Me.webRequestReportUrl = "http://reports.example/store/WebServiceReport.asmx"

        Me.webRequestReportTokenID = ""
        Me.isUsePopSelectSendAllForHibachTable = False
        Me.isUseLocalFolderGetNewWebOrder = False
        Me.isRequestCertifiedLiqourDish = False

        Me.isPrintSignInNoteForTimeCard = False
        Me.doNotUseMultiPaymentButton = False
        ' Starts True, so hibachi seat numbers print on a new record.
        Me.isPrintHibachiSeatNo = True
        Me.typeReceiptHibachiReceipt = 0
        Me.nTimeHibachiBoxForReceipt = 0
        ' flipHibachiTable is a string that starts empty, not a Boolean.
        Me.flipHibachiTable = ""
        Me.doNotAllowSignOutIfTheOrderIsNotclosedYet = False
        Me.isUseCalculateOverTimeBySingleWeekForTimeCard = False
        ' doNotOpenCashdrawerIfTotalisUnderAmount starts at 0.0. Under a strict under test, no
        ' total of 0.00 or more is under it.
        Me.doNotOpenCashdrawerIfTotalisUnderAmount = 0.0
        Me.isUseWechatAndAliPayProcessingPayment = True
        ' citconStoreCode starts empty.
        Me.citconStoreCode = ""
        ' This is an IANA zone name, while webOrderTimeZone below holds a Windows zone ID. On .NET
        ' Standard 2.0, TimeZoneInfo.FindSystemTimeZoneById accepts only the host system's ID
        ' format, so a value copied from one field to the other can fail to resolve.
        Me.citonTimeZone = "America/New_York"
        ' menuNoPrintFormat uses square brackets, [menu#], not the brace tokens of the message
        ' formats. A replacement that looks for braced tokens leaves it as it is.
        Me.menuNoPrintFormat = "[menu#]"
        ' The sub order dish name prefix and suffix start empty.
        Me.subOrderDishNamePrefix = ""
        Me.subOrderdishNamePost = ""
        Me.titleFontNameForPrinting = "Terminal"
        Me.nSpaceBetweenQtyAndDishForDishPrinting = 0
        ' A grid of 3 rows by 5 columns, which gives 15 cells.
        Me.myAutoSubItemLayoutNRowItem = 3
        Me.myAutoSubItemLayoutNColumnItem = 5
        ' myAutosubItemLayoutFontSizePlus starts at -3. If it is added to a base size, as its name
        ' suggests, a base of 12 gives 9.
        Me.myAutosubItemLayoutFontSizePlus = -3
        Me.isEnableScaleItemUseFingerprintForNewOrder = False
        ' printLineSymbolForOnTopDish is the one-character string "^".
        Me.printLineSymbolForOnTopDish = "^"
        Me.intTipSuggetionPrintingVersion = 0
        Me.isPrintTipDetailReportForTimeCardSignOut = False
        Me.isDisplayListItemHorizontal = False
        Me.isUseScreenForCallingNo = False
        Me.isUseAutoTipByTotalAmount = False
        ' isUseAutoTipByTotalAmount starts False, and its amount starts at 0.0.
        Me.totalAmountOverCertainAmountAndAutoTipIsEnable = 0.0
        Me.isShowSurchargeButton = False
        Me.isUseCurrentTimeForItemDiscountSchedule = False
        Me.isShowMultiPaymentAmountOnOriginalReceipt = False
        Me.isShowInvoiceNoOnTop = False
        Me.intFontSizeforInvoiceNoOnly = 0
        Me.isShowPriceOnButtonForMenu = False
        Me.selfOrderBackgroundColor = ""
        Me.selfOrderForeColor = ""

        ' The dish grid is 4 by 4, giving 16 cells. The food-type strip is 6 by 1, giving 6 cells.
        Me.selfOrderlayoutNColumnsDish = 4
        Me.selfOrderLayoutNRowsDish = 4
        Me.selfOrderlayoutNColumnsFoodType = 6
        Me.selfOrderLayoutNRowsFoodType = 1
        ' selfOrderOrderQuantityLimitPerItem starts at 100. Read as a cap per item, a quantity of
        ' 100 is the top of the range.
        Me.selfOrderOrderQuantityLimitPerItem = 100
        Me.selfOrderDoNotAllowSelfInputRequest = False
        ' Both mobile menu item heights start at 130, and the order type item height starts at
        ' 150. The column counts start at 4 horizontal and 2 vertical.
        Me.clientMobileMenuDishItemHeight = 130
        Me.clientMobileMenuFoodTypeHeight = 130
        Me.clientMobileMenuColumnCountHorizontal = 4
        Me.clientMobileMenuColumnCountVertical = 2
        Me.clientMobileMenuItemDonotUsebackGroundColor = True
        Me.clientMobileOrderTypeItemHeight = 150
        ' Read as percentages of item width, on a 300-wide item the 60 for vertical gives 180 and
        ' the 30 for horizontal gives 90.
        Me.clientMobileAItemImagePercentageOfWidthVertical = 60
        Me.clientMobileAItemImagePercentageOfWidthHorizontal = 30
        ' The three image size numbers and the layout type all start at 1, and
        ' clientMobileBackgroundImageSize below starts at 2.
        Me.clientMobibeItemImageThumbSize = 1
        Me.clientMobibeOrderTypeImageThumbSize = 1
        Me.clientMobileAItemImageSize = 1
        Me.ClientMobileMenuLayoutType = 1

        ' Both self-order flags start True, against the False start most flags here use.
        Me.selfOrderDoNotShowEnglishNChinese = True
        Me.selfOrderDoNotShowExitButton = True
        Me.clientMobileBackgroundImageSize = 2
        ' If subtracted from the item height, as its name suggests, 130 less 25 gives an image
        ' height of 105.
        Me.clientMobileImageHeightLessThanItemHeight = 25
        Me.clientMobileIsPopupEnterGuestNumber = False
        ' The three mobile font sizes start at 0.
        Me.clientMobileLabelFontSize = 0
        Me.clientMobileTitleLabelFontSize = 0
        Me.clientMobileButtonFontSize = 0
        ' Named tokens in braces would make String.Format throw FormatException, so this message
        ' must be filled by name-based replacement, not by String.Format.
        Me.clientMobileAfterDoneMessage = "{InvoiceNo}{TableNo}"
        Me.clientMobileIsAllowChangeTable = False
        Me.clientMobileSystemButtonIsShowText = False
        Me.clientMobileIsShowCallServerButton = False
        Me.clientMobileIsShowPriceOnEmenu = False
        Me.clientMobileUseEmenuFontSettingForIphoneToo = False
        ' The pop-up text starts filled in while clientMobileIsPopUpMessageAtEnterNewOrder starts
        ' False, so the text exists before its flag is turned on.
        Me.clientMobilePopUpMessageAtEnterNewOrder = "Please take all you eat and eat all you take. Thank You."
        Me.clientMobileIsPopUpMessageAtEnterNewOrder = False
        Me.selfOrderIsShowHistoryButton = False
        ' 30 minutes of history.
        Me.selfOrderLoadNMinutesHistory = 30
        Me.selfOrderMobileAddToCartMethod = 0
        ' Portrait starts at 50 and landscape at 33. Read as percentages, on a 600-pixel screen
        ' these give 300 and 198.
        Me.selfOrderMobileOrderDetailPortraitNPercentage = 50
        Me.selfOrderMobileOrderDetaillandscapeNPercentage = 33
        Me.selfOrderAllowSelectPrintingForReceipt = False
        Me.selfOrderAllowSelectTipAmount = False

        Me.selfOrderShowTapToOrderLabelOnNewOrder = False
        Me.isShowTotalBeforeTipAmountOnReceipt = 0
        Me.isUseReportCountOneCheckForSplitOrder = False
        Me.disableReward = False
        Me.disableGiftCard = False
        Me.disableIssueCoupon = False
        Me.isPopUpSelectTerminalNoForBatchClose = False
        Me.doNotShowCashInReport = False


        ' If a note is broken into lines of this many characters, a 50-character note gives three
        ' lines of 22, 22 and 6.
        Me.numOfCharacterPerLineForModifyNoteForReport = 22
        Me.isSaveSelfOrderForWebOrderBeforePay = False
        Me.onlineOrderStoreID = ""
        Me.appleAppLink = ""
        Me.androidAppLink = ""
        Me.winAppLink = ""
        Me.isAllowModifyTimeCardInTimeCardScreen = False
        Me.selfOrderLoadAllOptionFontSize = 0
        ' The auto surcharge flag starts False, its text starts empty, and the
        ' no-surcharge-for-cash flag starts False.
        Me.isUseAutoSurcharge = False
        Me.autoStrSurcharge = ""
        Me.isAutoNoSurChargeForCashPayment = False
        ' Read as a percentage of width, 40 on a 500-wide area gives 200.
        Me.selfOrderOptionItemWidthPercentage = 40

        ' systemTimeZoneID starts empty, while citonTimeZone and webOrderTimeZone start with zone
        ' names.
        Me.systemTimeZoneID = ""
        ' autoAdjustDaylightSavingTime starts at -1, not 0. Code that reads it sees a value
        ' distinct from the zero start most numbers here use.
        Me.autoAdjustDaylightSavingTime = -1
        ' The five time section ID texts start empty.
        Me.timeSectionIDStr1 = ""
        Me.timeSectionIDStr2 = ""
        Me.timeSectionIDStr3 = ""
        Me.timeSectionIDStr4 = ""
        Me.timeSectionIDStr5 = ""

        ' Three lines joined by vbCrLf. The token here is spelled {Invoice#}, not {InvoiceNo} as
        ' in clientMobileAfterDoneMessage, so a replacement written for one does not fill the
        ' other.
        Me.selfOrderAfterDoneMsg = "Thank You." & vbCrLf & "Please bring the ticket for pick up." & vbCrLf & "Invoice#:{Invoice#}"
        Me.selfOrderHelpMsg = "Someone will come to you for helping"
        Me.isUseTaxIncludedForLiqour = False
        Me.isShowTipDetailReportBeforeSignOut = False
        Me.isAutoSendReportAfterBatchClose = False
        Me.isShowOtherDetailOnTimeCardReport = False
        Me.doNotShowViewMyHourInTimeCard = False
        Me.isPrintAllEmployeeTimeCardReportShort = False
        ' 8 rows by 1 column, which makes a single column of 8 cells.
        Me.myFoodTypeItemLayoutNRowItem = 8
        Me.myFoodTypeItemLayoutNColumnItem = 1

        Me.isUseLargeSummaryReport = False
        Me.disableAddDishForOrderHistory = False
        Me.isAlwayShowSearchAbbrButtonForCookingStyle = False
        Me.isAlwayShowSearchAbbrButtonForAccessory = False
        Me.isAlwayShowSEarchAbbrButtonForRequest = False
        Me.doNotIncludeAutoOptionForSelfOrder = False
        Me.serverAllPhyicalNetworkMacAddress = ""
        Me.isPrintOrderDishByAlphabet = False
        Me.isReportVoidOrderTransactionInMail = False
        Me.isReportVoidDishTransactionInMail = False
        Me.isShowOrderPaymentDetailInReport = False
        Me.doNotIncludedTaxForSurcharge = False

        Me.strDiscountTypeSetting = ""
        Me.doNotUseCouponAmount = False
        ' This starts at -1, like autoAdjustDaylightSavingTime, while
        ' intTipSuggetionPrintingVersion above starts at 0. The two are separate fields with
        ' different starts.
        Me.IntTipSuggetionPrintingVerisionForReceipt = -1
        Me.enableAutoSignInForTimeCard = False

        ' The quick discount type settings all start off: flag False, text empty, and method and
        ' type 0.
        Me.isUseQuickDiscountTypeButton = False
        Me.quickDiscountTypeStrDiscount = ""
        Me.quickDiscountTypeMethod = 0
        Me.quickDiscountType = 0

        ' The auto daily report time starts at Date.MinValue, and isUseAutoDailyReport starts
        ' False.
        Me.autoDailyReportTime = Date.MinValue
        Me.isUseAutoDailyReport = False
        Me.isPrintRewardPointOnReceipt = False
        Me.isShowNetTotalInDeliveryReport = False

        Me.freeCouponItemFoodTypeID = ""

        Me.donotAllowOnlineOrderNote = ""
        ' Latitude and Longitude both start at 0.0. The pair 0.0, 0.0 is itself a coordinate pair,
        ' so a test for zero cannot tell an unset location from that point.
        Me.Latitude = 0.0
        Me.Longitude = 0.0
        Me.isUseMutliStoreLocation = False
        Me.storeWebsite = ""
        ' typeRewardPointHostService starts at 0 and the hero host texts start empty. A second set
        ' with the suffix 2 is set near the end.
        Me.typeRewardPointHostService = 0
        Me.heroHostServiceWebApiUri = ""
        Me.heroHostServiceClientID = ""
        Me.heroHostserviceClientSecret = ""

        ' The self-scan flags start False, and the QR code expiry starts at 0 days.
        Me.isUseCustomerSelfScanForGettingRewardPoint = False
        Me.isOnlyPrintQRCodeRewardPointAfterPaid = False
        Me.storeAppClientID = ""
        Me.storeAppClientSecret = ""
        Me.nDayExpireForCustomerSelfScanQRCodeRewardPoint = 0
        Me.sendToFriendMsg = ""
        Me.typeStoreApp = 0
        Me.doNotAllowPrintOrderBeforePay = False
        Me.isUseRealTimeGetData = False

        ' Payment identifiers, keys and tokens all start empty. No working value is supplied here.
        Me.paymentMerchantID = ""
        Me.paymentGatewateName = ""
        Me.paymentMerchantName = ""
        Me.paymentDirectTokenizationPublicKey = ""

        ' The four payeezy texts start empty.
        Me.payeezyApiKey = ""
        Me.payeezySecretKey = ""
        Me.payeezyMerchantToken = ""
        Me.payeezyTatoken = ""

        Me.applePayMerchantIdentifier = ""

        Me.menuStoreID = ""

        Me.googleApiKey = ""
        Me.isShowAllMultiStoreLocationOnPageLoad = False
        ' This is a Windows zone ID; see the note on citonTimeZone about the two ID formats not
        ' being interchangeable.
        Me.webOrderTimeZone = "Eastern Standard Time"
        Me.googleGeocodingApiKey = ""
        Me.isUseThirdPartyAppForDelivery = False
        Me.thirdPartyDeliveryAppForAndroidLink = ""
        Me.thirdPartyDeliveryAppForAppleLink = ""
        Me.webAnnouncement = ""
        ' The app sizes start at fixed numbers: select item 40, category width 100, list dish and
        ' category heights 60, category image 40 and dish option 50.
        Me.appSelectItemRequestHeight = 40

        Me.isUseCouponWebOrder = False
        ' Read as a percentage of height, 80 on a 500-high area gives 400.
        Me.appSingleDishImageRequestHeightPercentage = 80
        Me.isUseDualName = False
        ' appListItemImageRequestHeight starts at -1, unlike the app sizes around it, which start
        ' positive.
        Me.appListItemImageRequestHeight = -1

        Me.isShowCouponList = False
        ' miniTipReqiure starts at 0, and miniTipPercetageReqiureForDineIn further down also
        ' starts at 0.
        Me.miniTipReqiure = 0
        Me.isUseDeliveryFeeByMile = False
        Me.googleDirectionApiKey = ""
        Me.isUseRewardPointforWebOrder = False

        Me.isUseCashCoupon = False
        ' strCashCouponAmount starts empty, and isUseCashCoupon starts False.
        Me.strCashCouponAmount = ""
        Me.typeListMenuLayout = 0
        Me.appCategoryItemRequestWidth = 100
        Me.appListDishItemRequestHeight = 60
        Me.appCategoryItemRequestHeight = 60
        Me.appCategoryItemImageRequestHeight = 40
        Me.appDishOptionItemRequestHeight = 50
        ' Both start True, so web orders start without the Stay and Dine-In order types.
        Me.doNotUseStayForWebOrder = True
        Me.doNotUseDineInForWebOrder = True

        ' Both select-table flags start False.
        Me.enableStayOrderTypeSelectTable = False
        Me.enablePickUpOrderTypeSelectTable = False
        Me.isUsePickUpOption1 = False
        ' These prompt texts start filled in, while the matching isUse...Option1 flags start
        ' False.
        Me.pickupOptionalName1 = "Please select a Pick Optional 1"
        Me.isUseDeliveryOption1 = False
        Me.deliveryOptionalName1 = "Please select a Delivery Optional 1"
        Me.isUseStayOption1 = False
        Me.stayOptionalName1 = "Please select a Stay Optional 1"

        ' 15 minutes each for delivery and pickup.
        Me.estimateNMinutesOrderReadyForDelivery = 15
        Me.estimateNMinutesOrderReadyForPickup = 15
        ' Unlike every other date here, this one is set from posCommonApi.CDateNothing rather than
        ' Date.MinValue. A test for this field's starting value must use that same member.
        Me.onlineOrderSubscriptionExpireDate = posCommonApi.CDateNothing
        Me.isUseCursidePickUpMessage = False
        ' The cursidePickUpOptionalName prompt starts filled in while isUseCursidePickUpMessage
        ' starts False, the same as the option prompts above.
        Me.cursidePickUpOptionalName = "Please select a curside #"

        Me.enableCriticalLog = False
        Me.disableQuickCashPayButton = False

        Me.heroHostServiceStoreID = ""
        Me.typeGiftCardHostService = 0
        Me.isUseWsWebServerGetNewReservation = False
        Me.msgSelfOrderPleaseEnterCallingNoText = ""
        Me.isUseWsWebServerGetNewClientMessage = False
        ' The self-order look starts with the color Red, font size 12 and the font Arial.
        Me.selfOrderSelectColor = "Red"
        Me.selfOrderFontSize = 12
        Me.selfOrderFontName = "Arial"
        Me.selfOrderIsDisplayAllSelection = False
        ' isShowManualModifyTotalOnReport and selfOrderIsShowRewardFunction start True, unlike the
        ' False start most flags here use.
        Me.isShowManualModifyTotalOnReport = True
        ' The button background and the control button fore color both start as Black. They are
        ' separate fields and change independently.
        Me.selfOrderButtonBackGroundColor = "Black"
        Me.selfOrderControlButtonForeColor = "Black"
        Me.selfOrderIsShowRewardFunction = True
        Me.selfOrderDoNotShowLabel = False
        ' The top and bottom spaces start at 20 each, 40 together.
        Me.selfOrderTopScreenSpace = 20
        Me.selfOrderButtomScreenSpace = 20
        Me.selfOrderDoNotShowPageButtonInItemList = False

        Me.doNotShowCashStatementInReport = False
        Me.doNotAllowChangeQtForScaleItem = False
        Me.stayInTableLayoutEvenInTakeOutMode = False
        Me.rememberLastActionForTableLayout = False

        Me.selfOrderDishLayoutLabelHeight = 58
        Me.tipSuggestionNote2 = ""
        Me.tipSuggestionFontSizePlus = 0.0
        Me.isUsesuggestionNote2AfterSetTipAmount = False
        Me.isUseManuallyEnterCallingNo = False
        Me.manuallyCallingNoFontSizePlus = 0
        Me.isPrintingNameOnKitchenReceipt = False
        Me.selfOrderPopEnterCallingNo = False

        Me.isAllowSaveOrderInOrderTypeBar = False

        ' 5 rows by 6 columns, which gives 30 dish cells.
        Me.myDishItemLayoutNRowItem = 5
        Me.myDishItemLayoutNColumnItem = 6
        Me.myDishItemLayoutFontSizePlus = 0
        Me.posLinkDoNotCheckAuthCodeForAddingTip = False

        ' The five mobile colors start as color names, as does foreTextColorIfHaveBackgroundImage
        ' below.
        Me.mobileOrderControlColor = "LightGreen"
        Me.mobileWarningColor = "Orange"
        Me.mobilePrimaryColor = "LightGray"
        Me.mobileImportantColor = "LightBlue"
        Me.mobileDangerColor = "Red"

        Me.multiSplitPayMethod = 0
        Me.foreTextColorIfHaveBackgroundImage = "Red"
        Me.doNotNeedTaxIDForTaxExemption = False
        Me.isShowEmailButtonAtPrintScreen = False
        Me.typeAdvancePriceMethod = 0
        Me.isUseEGiftCard = False
        Me.isAllowCustomerUseOrderHistory = False
        Me.isFirstOrderUseCouponForNewUser = False
        Me.strFirstOrderCouponPerOrAmt = ""

        Me.isOverideGroupDiscountByAdvanceSetting = False
        Me.isAllowChangePriceBeforeSendToKitchen = False

        Me.shopFoodTypeID = ""
        Me.shopStoreID = ""
        Me.isAllowTransferGiftcardOwner = False
        Me.typeItemDetailLayout = 0
        Me.typeCursidePickupMessage = 0
        Me.storeCursidePhoneNoReceivedMessage = ""
        Me.isUseReservationForWeb = False
        ' reservationFee starts at the Integer literal 0, while other money amounts here use 0.0.
        Me.reservationFee = 0
        Me.requireReservationNoteBeforeReservation = ""
        Me.reservationSchedule = ""
        Me.isAllowVoidReservation = False
        ' isAllowVoidWithinNHourBeforeReservationTime holds 24, which as hours, as its name says,
        ' is one day. isAllowVoidReservation above starts False.
        Me.isAllowVoidWithinNHourBeforeReservationTime = 24
        Me.isShowLockButtonInEmenu = False
        Me.miniTipPercetageReqiureForDineIn = 0

        Me.isScanTableByQrCode = False
        Me.isPrintCustomerRARB = False


        Me.doAutoSaveOrderWhenTheInvoiceNoIsZeroAndFirstItemWasCreated = False

        Me.isAlwaySaveOrderBeforeExitOrderScreen = False
        ' This starts at 0. If a guest count is compared as equal or greater, as the name reads,
        ' every count from 0 up passes.
        Me.printTipSuggestionGuideEqualOrGreaterThanNGuestNo = 0
        Me.isRequirePasswordForDeletingForAnyItem = False
        Me.isUseBlockByCustomerAddress = False

        Me.isUseWebApiForWebRequestReport = False
        Me.isHideQuickCashButton = False
        ' creditCardProcessFeeRate starts at 0, the note starts empty and its print flag starts
        ' False. If a fee is rate times amount, 100.00 at 0 gives 0.00.
        Me.creditCardProcessFeeNote = ""
        Me.isPrintCreditCardProcessFeeNote = False
        Me.creditCardProcessFeeRate = 0

        Me.isRequireSomeDishDoNotSendToPackingReceipt = False
        Me.isRequireCustomerInfoAddressForDeliveryAndPickup = False
        Me.isUseDeliveryFeeByCity = False
        Me.doNotShowWithFtForAutoWith = False
        Me.isPrintEmployeeReportForSignOut = False
        Me.doNotShowEngAndChineseButton = False
        Me.isUsePrinterNameAlternatePrinterByInvoiceNo = False
        Me.printerNameAlternatePrinterByInvoiceNoXml = ""
        Me.isShowNetSaleForTimeCardReport = False
        Me.isShowTipDetailForTimeCardSessionForTimeCardReport = False
        Me.isUseInvoiceTimeForTimeCardReport = False
        Me.selfOrderSingleCategoryExpandFlowLayoutHeightAfterNCounts = 0
        Me.orderLabelHeaderFontSizePlus = 0
        Me.isUseRoundCountForKitchen = False
        Me.doNotShowCustomizeTipOnReceipt = False
        ' The tip fee percentage and the tip pool percentage start at 0, and their order-type
        ' limit flags start False.
        Me.creditCardTipPercentageFeeChargeToServer = 0
        Me.isAutoReductCreditCardTipFees = False
        Me.qrCode1ImagePath = ""
        Me.qrCode1Description = ""
        Me.posWebApiClientID = ""
        Me.posWebApiClientSecret = ""
        Me.isShowCashAndCreditCardTotalIfUseSurcharge = False
        Me.isAllowCombineOrderForSameTableForDineIn = False
        Me.isShowRedeemRewardPointInStoreButtonForClient = False
        Me.doNotShowUpSelectStoreLocationEveryTimePlaceOrderForClient = False
        ' appVersionRequire starts at 0, as posAppVersionRequire further down does.
        Me.appVersionRequire = 0

        ' The six eMenu flags all start False.
        Me.eMenuDoNotGoToPaymentScreen = False
        Me.eMenuIsShowSendOrderButton = False
        Me.eMenuDoNotGoBackFirstScreenAfterSendOrder = False
        Me.eMenuDoNotShowUnitPriceInOrderDetailDisplay = False
        Me.eMenuIsShowPictureInFirstPage = False
        Me.eMenuIsUseRealTimeData = False

        Me.doNotShowViewLogButton = False
        Me.isReportChangeDishPriceTransactionInMail = False
        Me.selfOrderDishFontSizePlus = 0
        Me.selfOrderFoodTypeFontSizePlus = 0

        Me.isSetSelfOrderTakingOrderScheduleTime = False
        Me.sendBeforeNMinuteForAutoSendOrderForWebOrder = 0

        ' These credentials start empty; nothing here supplies a value.
        Me.twilioAccountSid = ""
        Me.twilioAuthToken = ""
        Me.twilioPhoneNoFrom = ""
        ' SMSType starts at 0, and the Twilio texts around it start empty.
        Me.SMSType = 0
        Me.twilioMessagingServiceSID = ""
        Me.isShowTipPoolForTipReport = False
        Me.selfOrderIsPopUpSelectMenu = False
        Me.selfOrderPopUpSelectMenuFoodTypeID = ""
        Me.selfOrderIsRequestPasswordForGoBackToMakeNewOrder = False
        Me.selfOrderIsRequestPasswordForEnterPlaceMenuScreen = False
        Me.selfOrderNMinutePlaceNewOrderAfterPlaceOrder = 0
        ' selfOrderDoNotUseOrderDetailDisplayColor starts True.
        Me.selfOrderDoNotUseOrderDetailDisplayColor = True
        Me.creditCardTipPercentageFeeChargeToServerOnlyForDineIn = False
        Me.creditCardTipPercentageFeeChargeToServerOnlyForBar = False
        Me.useCreditCardTipForTipPool = False
        Me.creditCardTipForTipPoolPercentage = 0

        Me.creditcardTipForTipPoolOnlyForDineIn = False
        Me.creditcardTipForTipPoolOnlyForBar = False
        ' The auto update texts start empty, and enableAppApiAutoUpdateServices starts False.
        Me.enableAppApiAutoUpdateServices = False
        Me.appAutoUpdateStoreID = ""
        Me.appAutoUpdateMultiStoreID = ""
        Me.appAutoUpdateUserID = ""
        Me.appAutoUpdatePassword = ""
        Me.appAutoUpdateServerAddress = ""
        Me.appAutoUpdateLocalServiceAddress = ""
        Me.smsMessageSetting = ""
        Me.askCustomerInfoForStay = False

        Me.isShowSelectPaymentNoteForOrderDelivery = False
        Me.isShowSelectPaymentNoteForOrderPickup = False
        Me.isShowSelectPaymentNoteForOrderStay = False
        ' Read in seconds, as the name says, 180 is three minutes.
        Me.selfOrderNSecondIdleTimeOut = 180
        Me.selfOrderSystemBackgroundColor = ""
        ' The menu API endpoint and authorization texts start empty, and their flag starts False.
        Me.chineseMenuApiIsUseWebRestApiGetNewOrder = False
        Me.chineseMenuApiEndPoint = ""
        Me.chineseMenuApiAuthorization = ""
        Me.posAppVersionRequire = 0
        Me.isOverrideKitchenPrinterSettingForThirdApp = False
        Me.printerToWhereForThirdApp = 0
        Me.isAllowPartialAmountPayment = False
        Me.doNotNeedPrintPackingReceiptIfDoNotHaveKitchenItem = False

        ' These are not String.Format patterns. Named tokens such as {InvoiceNo} make
        ' String.Format throw FormatException, so this text has to go through name-based token
        ' replacement. If each {NewLine} becomes a line break, the dine-in text gives six lines.
        ' If {TableName} is replaced as a token, its outer braces stay as literal text, so table
        ' 12 shows as {12}.
        Me.displayTableTextFormatForDineIn = "#{InvoiceNo}{NewLine}{{TableName}}{NewLine}{ServerName}{NewLine}({GuestNo}){NewLine}[{DurationInMinutes}]{NewLine}Total:{Total}"
        ' Same token rule as the dine-in format above. This text ends in {NewLine}, so if that
        ' token becomes a line break, the last of its six lines is empty.
        Me.displayTabletTextFormatForBar = "{CustomerFName}{NewLine}#{InvoiceNo}{NewLine}{{TableName}}{NewLine}[{DurationInMinutes}]{NewLine}Total:{Total}{NewLine}"
        Me.isSupportApplePayForApp = False
        Me.isSupportGooglePayForApp = False
        Me.isPrintOtherStationDish = False
        Me.intPlusFontSizeOtherStation = 0
        Me.selfOrderIsPrintBarcode = False
        Me.isAllowServerSelectPrintTipSuggestion = False
        Me.selectPrintTipSuggestionList = ""
        Me.eMenuRealTimeDataMode = 0
        ' Both payment type layout counts start at 0. As rows times columns, 0 by 0 gives 0 cells.
        Me.paymentTypeLayoutRowCount = 0
        Me.paymentTypeLayoutColumnCount = 0
        Me.storeWebsite2 = ""
        Me.lockDownOrderInNMins = 0
        ' The second hero host set, with the suffix 2, starts empty like the first.
        Me.heroHostServiceStoreID2 = ""
        Me.heroHostServiceWebApiUri2 = ""
        Me.heroHostServiceClientID2 = ""
        Me.heroHostserviceClientSecret2 = ""
        Me.doNotPrintDishForPrinterDeviceName = ""
        Me.isPopSelectPrintKitchenPrinter = False
        Me.selfOrderIsRequestPasswordForSendOrder = False
        Me.doNotPrintOrderInfoForLabel = False
        Me.doNotPrintSurchargeOnReceipt = False
        Me.isUseTotalToCalculateForSurcharge = False

        ' The store name, address, phone and fax texts all start empty.
        Me.storeName = ""
        Me.address1 = ""
        Me.address2 = ""
        Me.phone1 = ""
        Me.phone2 = ""
        Me.fax1 = ""
        Me.fax2 = ""
        Me.city = ""
        Me.state = ""
        Me.zipCode = ""
        Me.addressNumber = ""
        Me.streetName = ""
        ' openTime and openHours are set to Date.MinValue, and lunchTime below starts at the same
        ' value.
        Me.openTime = Date.MinValue
        Me.openHours = Date.MinValue
        Me.title = ""
        ' Matches the "1" given to ID at the start; keep both the same.
        Me.ID = "1"
        Me.lunchTime = Date.MinValue
        ' The discount and tip percentages, the delivery minimum and the delivery fee all start at
        ' 0.0.
        Me.discountByPercent = 0.0
        Me.tipByPercent = 0.0
        Me.miniDelivery = 0.0
        Me.deliveryFee = 0.0
        ' taxRate and the six per-type taxes start at 0.0. If a tax is rate times subtotal, 40.00
        ' at 0.0 gives 0.00 until saved rates load.
        Me.taxRate = 0.0
        ' Packing and check printing start off for each of the six order types.
        Me.isDeliveryPrintPacking = False
        Me.isPickUpPrintPacking = False
        Me.isStayPrintPacking = False
        Me.isToGoPrintPacking = False
        Me.isDineInPrintPacking = False
        Me.isBarInPrintPacking = False
        Me.isDeliveryPrintCheck = False
        Me.isPickUpPrintCheck = False
        Me.isStayPrintCheck = False
        Me.isToGoPrintCheck = False
        Me.isDineInPrintCheck = False
        Me.isBarInPrintCheck = False
        Me.isPrintAfterPay = False
        Me.taxForStay = 0.0
        Me.taxForToGo = 0.0
        Me.taxForDelivery = 0.0
        Me.taxForPickUp = 0.0
        Me.taxForDineIn = 0.0
        Me.taxForBar = 0.0
        ' Auto tip starts off with a guest count of 0.
        Me.numberOfGuestAutoTip = 0
        Me.isEnableAutoTip = False
        Me.isAutoPrinCoupon = False
        Me.isDoubleRewardPoint = False
        ' The reward and coupon thresholds and rates start at 0.0, and coupon expiry starts at 0
        ' days.
        Me.rewardPointReachAt = 0.0
        Me.couponOrderAmountReachAt = 0.0
        Me.orderAmountConvertCouponAmountByPercentage = 0.0
        Me.rewardConvertRate = 0.0
        Me.numOfDaysCouponExpire = 0
        ' These repeat assignments made near the top of the constructor, with the same values. If
        ' the two places are ever changed apart, the later line is the one that stands.
        Me.receiptNote = ""
        Me.enableFingerPrint = False
        ' Starts True, so menu numbers start shown.
        Me.isShowMenuNo = True
        ' The second-name fonts start larger than the first-name fonts: 14 and 12 against 11 and
        ' 11.
        Me.dishName1FontSize = 11
        Me.subDishName1FontSize = 11
        Me.dishName2FontSize = 14
        Me.subDishName2FontSize = 12
        ' These three repeat the values set near the top. As with the lines above, the later
        ' assignment is the one that stands.
        Me.numOfReceipt = 0
        Me.isPrintSingleDish = 0
        Me.numOfItemPopAlpha = 0

        '----------------------------------------
        'Last Line
        '=========================================
    End Sub

End Class

Imports Newtonsoft.Json
Partial Public Class storeInfo
    ''' <summary>
    ''' Every member of this record is a private field with no initializer. A new instance therefore
    ''' starts with each String as Nothing, each Boolean as False, each Integer and Double as 0, and
    ''' each Date or DateTime as DateTime.MinValue. In Visual Basic, a comparison such as storeName
    ''' = "" is True when storeName is Nothing, but calling a member such as storeName.Length on
    ''' Nothing throws NullReferenceException.
    ''' </summary>
    Private storeName As String
    Private address1 As String
    Private address2 As String
    ''' <summary>
    ''' Phone and fax numbers are kept as text, so spaces, dashes, parentheses and leading zeros
    ''' stay exactly as entered. Two strings that show the same number in different forms, such as
    ''' "555-0100" and "5550100", are not equal under string comparison.
    ''' </summary>
    Private phone1 As String
    Private phone2 As String
    Private fax1 As String
    Private fax2 As String
    ''' <summary>
    ''' city, state and zipCode are plain strings. Under the default Option Compare Binary, =
    ''' compares them character by character with case and spaces counted, so "NY" and "ny " are
    ''' different values.
    ''' </summary>
    Private city As String
    Private state As String
    ''' <summary>
    ''' Because it is a String, a zip code that begins with 0 keeps that digit. Stored as a number,
    ''' 02134 would become 2134 and could not be printed back as entered.
    ''' </summary>
    Private zipCode As String
    ''' <summary>
    ''' addressNumber and streetName are separate fields from address1 and address2, and from the
    ''' map address fields further down. Assigning one set leaves the others unchanged.
    ''' </summary>
    Private addressNumber As String
    Private streetName As String
    ''' <summary>
    ''' openTime and openHours are full DateTime values, not TimeSpan, so each carries a date part
    ''' as well as a time of day. Until assigned, both equal DateTime.MinValue.
    ''' </summary>
    Private openTime As DateTime
    ''' <summary>
    ''' Subtracting one DateTime from another gives a TimeSpan that includes any difference in the
    ''' date part. For example, 17:00 minus 09:00 on the same date is 8 hours, but if the 17:00
    ''' value carries the next day's date the result is 32 hours.
    ''' </summary>
    Private openHours As DateTime

    ''' <summary>
    ''' Comparing DateTime values compares the date part before the time of day. So 11:00 on a later
    ''' date is greater than 14:00 on an earlier date, and a time-of-day test needs matching date
    ''' parts or a comparison of TimeOfDay.
    ''' </summary>
    Private lunchTime As DateTime

    Private title As String
    ''' <summary>
    ''' Visual Basic names ignore case, so no other member of this class, in any of its parts, can
    ''' be named id or Id. This field is separate from storeID and from the other store ID strings
    ''' below.
    ''' </summary>
    Private ID As String
    ''' <summary>
    ''' discountByPercent and tipByPercent are Doubles. Nothing in these declarations fixes whether
    ''' fifteen percent is held as 15 or as 0.15, and both start at 0.
    ''' </summary>
    Private discountByPercent As Double
    Private tipByPercent As Double
    Private miniDelivery As Double
    ''' <summary>
    ''' deliveryFee, like the other amounts, rates and percentages in this record, is a binary
    ''' Double, so decimal cents are stored inexactly. For example, 0.1 + 0.2 evaluates to
    ''' 0.30000000000000004, and an exact equality test between two computed amounts can fail by
    ''' such a remainder.
    ''' </summary>
    Private deliveryFee As Double

    ''' <summary>
    ''' taxRate is one Double, independent of the six per-order-type taxFor fields, the bar-specific
    ''' taxRateIfRequestTaxForBar and taxIncludeAmountRate. Assigning it changes none of them.
    ''' </summary>
    Private taxRate As Double

    ''' <summary>
    ''' The six isXxxPrintPacking flags cover Delivery, PickUp, Stay, ToGo, DineIn and BarIn, and
    ''' each starts False. The same six-way split by order type recurs in the PrintCheck,
    ''' PrintKitchen, AfterPaySendKitchen, doNotShowOrderType, taxFor, TipSuggestion, OrderTypeDisc
    ''' and printerNameEx groups.
    ''' </summary>
    Private isDeliveryPrintPacking As Boolean
    Private isPickUpPrintPacking As Boolean
    Private isStayPrintPacking As Boolean
    Private isToGoPrintPacking As Boolean
    Private isDineInPrintPacking As Boolean
    Private isBarInPrintPacking As Boolean

    ''' <summary>
    ''' These six PrintCheck flags are independent Booleans. Setting the flag for one order type
    ''' does not affect the others, and adding an order type would mean adding a field to each
    ''' six-way group.
    ''' </summary>
    Private isDeliveryPrintCheck As Boolean
    Private isPickUpPrintCheck As Boolean
    Private isStayPrintCheck As Boolean
    Private isToGoPrintCheck As Boolean
    Private isDineInPrintCheck As Boolean
    Private isBarInPrintCheck As Boolean


    Private isPrintAfterPay As Boolean

    ''' <summary>
    ''' taxForStay through taxForBar are six separate Doubles, one per order type. Each starts at 0
    ''' regardless of taxRate, and nothing in these declarations links any of them to taxRate.
    ''' </summary>
    Private taxForStay As Double
    Private taxForToGo As Double
    Private taxForDelivery As Double
    Private taxForPickUp As Double
    Private taxForDineIn As Double
    Private taxForBar As Double


    ''' <summary>
    ''' As an Integer this counts whole guests. It starts at 0 and isEnableAutoTip starts False; the
    ''' two are stored separately, so setting the count leaves the flag unchanged.
    ''' </summary>
    Private numberOfGuestAutoTip As Integer
    Private isEnableAutoTip As Boolean

    Private isAutoPrinCoupon As Boolean


    Private isDoubleRewardPoint As Boolean

    ''' <summary>
    ''' Both thresholds are Doubles that start at 0. Until they are assigned, a test of the form
    ''' amount &gt;= threshold is True for any amount of zero or more.
    ''' </summary>
    Private rewardPointReachAt As Double
    Private couponOrderAmountReachAt As Double

    Private orderAmountConvertCouponAmountByPercentage As Double

    Private rewardConvertRate As Double

    ''' <summary>
    ''' This is a whole number of days. At its default of 0, DateTime.AddDays(0) returns the same
    ''' date, so an expiry computed this way equals its starting date.
    ''' </summary>
    Private numOfDaysCouponExpire As Integer

    Private couponNote As String

    Private receiptNote As String

    Private enableFingerPrint As Boolean

    Private isShowMenuNo As Boolean

    ''' <summary>
    ''' These four font sizes are Integers, so they hold whole points only, while fields such as
    ''' displayFontSizeForDishButton are Doubles and can hold 10.5. Converting such a value with
    ''' CInt rounds half to even: 10.5 becomes 10 and 11.5 becomes 12.
    ''' </summary>
    Private dishName1FontSize As Integer
    Private dishName2FontSize As Integer
    Private subDishName1FontSize As Integer
    Private subDishName2FontSize As Integer

    ''' <summary>
    ''' itemDiscSche and xmlSeting hold their content as raw strings. Nothing in these declarations
    ''' parses them or checks their format, and until assigned each is Nothing rather than an empty
    ''' document.
    ''' </summary>
    Private itemDiscSche As String
    Private xmlSeting As String

    Private isByPosition As Boolean

    ' so name 1 just translate can be put under name  1.
    Private isByPositionForName2Only As Boolean

    ''' <summary>
    ''' This flag and taxRateIfRequestTaxForBar form a bar-specific tax setting next to taxForBar
    ''' and the general taxRate. All three values are separate fields with no link between them
    ''' here.
    ''' </summary>
    Private isRequestTaxIfOrderFoodInBar As Boolean
    Private taxRateIfRequestTaxForBar As Double


    ''' <summary>
    ''' The six PrintKitchen flags follow the same order-type split as the PrintPacking and
    ''' PrintCheck groups. All eighteen flags in these three groups start False.
    ''' </summary>
    Private isDeliveryPrintKitchen As Boolean
    Private isPickUpPrintKitchen As Boolean
    Private isStayPrintKitchen As Boolean
    Private isToGoPrintKitchen As Boolean
    Private isDineInPrintKitchen As Boolean
    Private isBarInPrintKitchen As Boolean

    ''' <summary>
    ''' This is a Double, so it can hold a fractional count such as 0.5, which TimeSpan.FromMinutes
    ''' turns into 30 seconds. The web-order variant, sendBeforeNMinuteForAutoSendOrderForWebOrder,
    ''' is a separate field.
    ''' </summary>
    Private sendBeforeNMinuteForAutoSendOrder As Double


    ' if table status is sent and more than N mins will show alert!
    Private afterNMinutesShowWarningForTable As Double

    Private isRoundOffForTotal As Boolean

    Private isShowTaxIsIncludeIt As Boolean

    ''' <summary>
    ''' A Double minute count that starts at 0. By contrast, selfOrderLoadNMinutesHistory is an
    ''' Integer and can hold whole minutes only.
    ''' </summary>
    Private numOfMinsForScreenSaver As Double

    Private isRequireSignInTimeCardBeforeWorking As Boolean

    ''' <summary>
    ''' numOfReceipt is separate from numOfPrintingForReceipt, numOfPrintingForPackingReceipt and
    ''' numOfPrintingForRunnerReceipt. All four are Integers that start at 0.
    ''' </summary>
    Private numOfReceipt As Integer

    ' 0 = all, 1 only  print single dish, 2 print no single dish
    Private isPrintSingleDish As Integer

    Private numOfItemPopAlpha As Integer

    ''' <summary>
    ''' The machine name or IP, the ports and the server ID are each single Strings. Any list of
    ''' ports in chargeProPorts is plain text that nothing here splits or parses.
    ''' </summary>
    Private chargeProMachineNameOrIP As String
    Private chargeProPorts As String
    Private chargeServerID As String

    Private isUseCreditCardCompany As Boolean

    Private doNotAutoGoBackDish As Boolean

    ''' <summary>
    ''' DBVersion is text, so ordinary string comparison orders it character by character: "10"
    ''' sorts before "9" because '1' comes before '9'. The Double version fields below behave
    ''' differently.
    ''' </summary>
    Private DBVersion As String
    Private storeTitleFontSize As Integer

    Private onlyShowAddressForDelivery As Boolean

    Private isPrintBriefReceipt As Boolean


    ''' <summary>
    ''' The calling-number flags cover only four order types: Stay, ToGo, PickUp
    ''' (isPickUpPrintCallingNo) and Delivery (isDeliveryPrintCallingNo). Unlike the six-way groups,
    ''' there are none for DineIn or Bar.
    ''' </summary>
    Private isStayPrintCallingNo As Boolean
    Private isToGoPrintCallingNo As Boolean

    Private printBarCodeOnTop As Boolean
    Private printBarCodeOnButtom As Boolean

    Private myMailInfo As mailInfo


    ' Sub for Runner
    Private noOrderTableColor As String

    ''' <summary>
    ''' storeID is one of several independent store ID strings, along with menuStoreID,
    ''' onlineOrderStoreID, shopStoreID, centralKitchenStoreID, webRequestReportStoreID,
    ''' appAutoUpdateStoreID and the two heroHostService store IDs. Each starts as Nothing.
    ''' </summary>
    Private storeID As String

    ''' <summary>
    ''' Until it is assigned this holds DateTime.MinValue. Subtracting it from the current time
    ''' gives a TimeSpan of more than 700,000 days, so an elapsed-time check against it always looks
    ''' overdue.
    ''' </summary>
    Private lastUpdateTime As DateTime

    ' 2013-07-13, add this for export data to second POS.
    Private maxInvoiceNo As Double


    ' add at 2013-31-2013.
    Private isUseRestInvoiceNo As Boolean

    ''' <summary>
    ''' Until assigned this is DateTime.MinValue, which compares earlier than any real timestamp.
    ''' </summary>
    Private lastRestInvoiceTime As DateTime
    ' rest at 3 am every day. 

    Private isRoundOffAmount As Boolean

    ' add. 2014-01-07
    Private isAutoMiscCharge As Boolean

    ''' <summary>
    ''' The guest count is an Integer and the rate is a Double. Both start at 0, and any amount
    ''' multiplied by a rate of 0 is 0.
    ''' </summary>
    Private numberOfGuestForAutoMiscCharge As Integer
    Private autoMiscChargeRate As Double

    ' add on 04-03-2014
    Private doNotIncludeTaxforMisCharge As Boolean


    ''' <summary>
    ''' The four sqlSettingFor strings and the four sqlSettingInfo fields below are separate
    ''' storage. Assigning a string does not change its matching object, and the reverse is also
    ''' true.
    ''' </summary>
    Private sqlSettingForCMS As String

    Private sqlSettingForGift As String
    Private sqlSettingForReward As String
    Private sqlSettingForCustomer As String

    ''' <summary>
    ''' Each sqlSettingInfo field holds the default value of its type until it is assigned. This
    ''' happens independently of the matching sqlSettingFor string.
    ''' </summary>
    Private CMSSqlInfo As sqlSettingInfo

    Private giftSqlInfo As sqlSettingInfo

    Private rewardSqlInfo As sqlSettingInfo

    Private customerSqlInfo As sqlSettingInfo

    ''' <summary>
    ''' lastSynTime also starts at DateTime.MinValue, so it compares earlier than every real
    ''' timestamp, including lastUpdateTime once that has been assigned.
    ''' </summary>
    Private lastSynTime As DateTime


    Private cmsSiteKey As String
    Private cmsSiteCode As String


    ' add 2014-12-18
    Private isPrintColorForWith As Boolean
    Private isPrintColorForRequest As Boolean
    Private isPrintColorForIngredia As Boolean

    ''' <summary>
    ''' The three web-order sqlSettingInfo fields and the three strWebOrder strings that follow come
    ''' in pairs by name. Each field is stored independently, so the two forms can differ.
    ''' </summary>
    Private webOrderMenuSqlInfo As sqlSettingInfo
    Private webOrderSqlInfo As sqlSettingInfo
    Private webOrderRemoteSqlInfo As sqlSettingInfo

    Private strWebOrderMenuSqlInfo As String
    Private strWebOrderSqlInfo As String
    Private strWebOrderRemoteSqlInfo As String

    ''' <summary>
    ''' webOrderMethod is an Integer code that starts at 0. The type accepts any Integer from
    ''' -2,147,483,648 to 2,147,483,647, and nothing here limits it to defined choices.
    ''' </summary>
    Private webOrderMethod As Integer

    Private isRealTimeWebOrderPayment As Boolean
    Private isPrintWebOrderReceiptOnly As Boolean
    Private isAutoSendToKitchenWebOrder As Boolean

    ''' <summary>
    ''' This is a Double, so it can hold part of a minute, and it starts at 0.
    ''' </summary>
    Private nMinuteCheckWebOrder As Double

    ' not used anymore
    Private webOrderOpenTime As DateTime
    Private webOrderCloseTime As DateTime
    Private webOrderCloseTimeNextDay As Boolean
    Private rstlogoName As String

    ''' <summary>
    ''' logoWidth and logoHeight both start at 0, so a record that has not been assigned describes a
    ''' logo zero pixels wide and zero high.
    ''' </summary>
    Private logoWidth As Integer
    Private logoHeight As Integer

    ''' <summary>
    ''' This web-order minimum is a separate Double from miniDelivery, and both start at 0.
    ''' </summary>
    Private miniWebOrderForDelivery As Double


    ''' <summary>
    ''' webOrderVisa to webOrderAmex are positive flags that start False. doNotUsePaymentVisa and
    ''' its siblings are negative flags that also start False. The two groups are independent
    ''' fields.
    ''' </summary>
    Private webOrderVisa As Boolean
    Private webOrderMaster As Boolean
    Private webOrderDiscover As Boolean
    Private webOrderOtherCreditCard As Boolean
    Private webOrderAmex As Boolean

    ''' <summary>
    ''' Colors throughout this record, such as tableForeColor, systemBackGroundColor and the mobile
    ''' colors, are Strings. Their text format is not fixed by these declarations, and each starts
    ''' as Nothing.
    ''' </summary>
    Private tableForeColor As String

    Private barTipSuggestion As Boolean
    Private dineInTipSuggestion As Boolean
    Private deliveryTipSuggestion As Boolean


    ''' <summary>
    ''' tipSuggestionText, tipSuggestionNote and tipSuggestionNote2 are three separate strings, each
    ''' Nothing until it is assigned.
    ''' </summary>
    Private tipSuggestionText As String

    Private stayTipSuggestion As Boolean
    Private toGoTipSuggestion As Boolean
    Private pickUpTipSuggestion As Boolean

    ''' <summary>
    ''' tipSuggestionIncludeTax is separate from isTipIncludeTaxForPercentage and
    ''' isMiscChargeIncludeTaxForPercentage. Setting one leaves the others False.
    ''' </summary>
    Private tipSuggestionIncludeTax As Boolean


    Private email As String
    Private aboutUs As String
    Private direction As String

    Private creditCardMethod As Integer

    Private webOrderCash As Boolean

    ''' <summary>
    ''' The six AfterPaySendKitchen flags repeat the order-type split, but they use the short names
    ''' togo, dine and bar.
    ''' </summary>
    Private togoAfterPaySendKitchen As Boolean
    Private pickUpAfterPaySendKitchen As Boolean
    Private deliveryAfterPaySendKitchen As Boolean
    Private barAfterPaySendKitchen As Boolean
    Private dineAfterPaySendKitchen As Boolean
    Private stayAfterPaySendKitchen As Boolean

    Private doNotPrintPriceForKitchenReceipt As Boolean

    ''' <summary>
    ''' These three print counts start at 0. strNumberOfCopySettingForPacking holds a separate text
    ''' setting for packing copies, and it is not derived from numOfPrintingForPackingReceipt.
    ''' </summary>
    Private numOfPrintingForPackingReceipt As Integer
    Private numOfPrintingForRunnerReceipt As Integer
    Private numOfPrintingForReceipt As Integer


    Private doNotShowDetailForDineInBeforeEnterOrder As Boolean

    ''' <summary>
    ''' All six doNotShowOrderType flags start False, so a new record has none of them set.
    ''' </summary>
    Private doNotShowOrderTypeDelivery As Boolean
    Private doNotShowOrderTypePickUp As Boolean
    Private doNotShowOrderTypeStay As Boolean
    Private doNotShowOrderTypeToGo As Boolean
    Private doNotShowOrderTypeDineIn As Boolean
    Private doNotShowOrderTypeBar As Boolean

    ''' <summary>
    ''' This string is separate from isUseTerminalSettingForChargeProSetupString, which is its own
    ''' Boolean that starts False.
    ''' </summary>
    Private chargeProSetupString As String
    Private merchantID As String

    Private creditCardNoteOnReceipt As String

    ' second
    Private nSecondExitingPayment As Integer

    Private isShowAddressInKitchenReceipt As Boolean
    Private doNotPrintStoreInfo As Boolean
    Private isPrintBriefCustomerOrderHistory As Boolean

    ' for online credit cart on 2015-13-15
    Private keepNDayForWebOrderCC As Integer

    Private isDisableSelectTimeForWebOrder As Boolean

    ''' <summary>
    ''' keepNDayForOrderCC and keepNDayForWebOrderCC are separate whole-day Integers, and both start
    ''' at 0.
    ''' </summary>
    Private keepNDayForOrderCC As Integer

    Private chargeItProEFormLink As String
    Private webOrderFAQ As String
    Private chargeItProSourceKey As String
    Private chargeItProPin As String
    Private isGroupByDish As Boolean

    ' new design food order.
    Private useKitchenDisplay As Boolean
    Private isSkipMostPassword As Boolean

    Private doNotUseImageForPos As Boolean
    Private doNotUseImageForWebOrder As Boolean
    Private doNotIncludedTaxForDeliveryFee As Boolean
    Private systemBackGroundColor As String
    Private use12ButtonFoodType As Boolean
    ''' <summary>
    ''' There are seven enable flags here: the general enableOrderTypeDisc plus one per order type.
    ''' Each is independent, so turning on the general flag leaves the six per-type flags False.
    ''' </summary>
    Private enableOrderTypeDisc As Boolean
    Private enableBarOrderTypeDisc As Boolean
    Private enableDineInOrderTypeDisc As Boolean
    Private enableToGoOrderTypeDisc As Boolean
    Private enablePickUpOrderTypeDisc As Boolean
    Private enableStayOrderTypeDisc As Boolean
    Private enableDeliveryOrderTypeDisc As Boolean
    ''' <summary>
    ''' The six OrderTypeDisc values are Strings, not numbers. Any amount or percentage in them is
    ''' text until something parses it.
    ''' </summary>
    Private barOrderTypeDisc As String
    Private dineInOrderTypeDisc As String
    Private toGoOrderTypeDisc As String
    Private stayOrderTypeDisc As String
    Private pickUpOrderTypeDisc As String
    Private deliveryOrderTypeDisc As String

    ' 2017-10-05
    Private doNotPrintCCInvoiceNo As Boolean
    Private doNotPrintCCSeqNo As Boolean
    Private doNotPrintCCTime As Boolean

    Private doNotStretchLargeImageForSecondDisplay As Boolean

    ''' <summary>
    ''' receiptNoteFontSize is a whole-number size for receiptNote. It is separate from the other
    ''' receipt and order font sizes.
    ''' </summary>
    Private receiptNoteFontSize As Integer

    ''' <summary>
    ''' Date is the Visual Basic keyword for System.DateTime, so this field and the other Date
    ''' fields hold exactly the same type as the DateTime fields. They can be assigned to each other
    ''' without conversion.
    ''' </summary>
    Private breakfastEndTime As Date
    Private DinnerEndTime As Date


    Private useAllTimeSession As Boolean
    Private unlockPCCharge As Boolean
    Private showSelectAutoSize As Boolean
    Private disableAddingOrderLog As Boolean
    Private doNotShowQuickQuantity As Boolean

    ''' <summary>
    ''' quickDiscountPreSet, quickDiscountPreAmt and quickPreAmtForPrice are all kept as text, so
    ''' any list of values in them is unparsed here.
    ''' </summary>
    Private quickDiscountPreSet As String

    Private alwayShowQtForSubDish As Boolean
    Private useDishDisplayNameForButton As Boolean

    Private switchLeftOrRightOrderInputLayout As Boolean

    Private seperateDishLine As String
    Private printToKitByTableGroupForDineIn As Boolean

    Private showCCEntry As Boolean
    Private showRequestButton As Boolean

    Private autoWithBySize As String
    Private printOrderNumberAfterPay As Boolean
    Private doNotPrintMultiPayReceipt As Boolean

    Private restoreRequestOrignalSetting As Boolean
    Private alwayShowFirstPageOfDishOnMenu As Boolean
    Private showAllSubItemWhenNoItemFound As Boolean
    ''' <summary>
    ''' These four order font sizes are Integers that start at 0.
    ''' </summary>
    Private orderHeaderFontSize As Integer
    Private orderInvoiceNoFontSize As Integer
    Private orderSubtotalFontSize As Integer
    Private orderWebOrderFontSize As Integer
    ' local isUserEmailForWebOrder
    Private isUseEmailForWebOrder As Boolean

    ' 2019-04-03
    Private quickDiscountPreAmt As String
    ' add on august 2016
    Private quickPreAmtForPrice As String

    ''' <summary>
    ''' Menu button counts start at 0. If such a count is used as a divisor while it is still 0, the
    ''' Integer \ operator throws DivideByZeroException, and / returns a Double Infinity or NaN.
    ''' </summary>
    Private numberOfMenuFoodTypeBotton As Integer


    ''' <summary>
    ''' The five map address strings are separate from addressNumber, streetName, city, state and
    ''' zipCode. isUseStoreMapAddress starts False.
    ''' </summary>
    Private mapStreetNumber As String
    Private mapStreetName As String
    Private mapCity As String
    Private mapState As String
    Private mapZipCode As String
    Private isUseStoreMapAddress As Boolean


    Private numberOfMenuSubFoodTypeBotton As Integer

    Private isMergeAllSubMenu As Boolean
    Private doNotUseSerialObject As Boolean

    Private doNotShowOpenOrderInMakeANewOrder As Boolean

    Private domainID As String
    ''' <summary>
    ''' domainPort is text, so "8080" and " 8080" are different strings. Using it as a number needs
    ''' parsing, and until assigned it is Nothing.
    ''' </summary>
    Private domainPort As String
    ''' <summary>
    ''' This is a Double count of minutes that starts at 0. TimeSpan.FromMinutes(0) is
    ''' TimeSpan.Zero.
    ''' </summary>
    Private domainAutoUpdateIntervalInMinutes As Double
    Private domainUpdateLink As String
    Private domainEnable As Boolean

    ' 2019-07-09 
    Private isAllowUseCurrentOrderOrderRewardPoint As Boolean


    '2019-12-17
    Private domainPassword As String


    '2019-12-17 add
    Private allowUserChooseSendToKitchenOrNot As Boolean

    Private useCashInCashOut As Boolean
    Private isUseReportMode As Boolean
    Private systemLabelForeColor As String
    Private enableSystemControlSetting As Boolean

    Private doNotOverwriteCustInfoByPhoneNo As Boolean

    ' msut turn on all other switch for ingredint. then turn on useIngredientInstock
    Private useIngredientInventory As Boolean
    ''' <summary>
    ''' As a DateTime this carries a date part along with the time of day. Comparisons with the
    ''' current time therefore take the date into account.
    ''' </summary>
    Private autoGenerateIngredientReportItemTime As DateTime
    Private enableGenerateIngreditReport As Boolean
    Private useIngredientReportForCMS As Boolean
    ''' <summary>
    ''' This kitchen end count is one of four line-feed Integers, together with
    ''' printNLineFeeForKitchenReceiptAtTop and the receipt top and bottom counts. All four start at
    ''' 0.
    ''' </summary>
    Private printNLineFeeForKitchenReceiptAtEnd As Integer
    Private doNotGoBackDishEvenAutoWith As Boolean

    Private seperateLineAsDishButton As String

    ''' <summary>
    ''' The three dish colors are strings in whatever form the assigning code uses, and they are not
    ''' checked here.
    ''' </summary>
    Private strDishSendTokitchenColor As String
    Private strDishNotSendKitchenColor As String
    Private strDishBackgroundColor As String

    Private isBoldFontForReceiptPrint As Boolean

    Private doNotShowIssueCoupon As Boolean
    Private showWarningIfOrderIsNotSendToKitchen As Boolean
    Private useOrderDisplayForInputDish As Boolean
    Private disableAddTipButtonOnAllOrder As Boolean

    Private tipSuggestionNote As String

    Private enableCreditCardServerID As Boolean

    Private isShowMenuNoOnDisplayButton As Boolean


    ' 2019-01-26 for closeoutreport
    Private isUseDishRelateButton As Boolean

    Private useNoTaxPayByCash As Boolean

    ' 2019-06-09
    ' this function will tell the manager before goto next-day that the previous day is not close out. that mean there are still open order for last day.
    Private isNotifyNotCloseOrderForReport As Boolean

    Private isRequestManageForSignInIfForgotSignOut As Boolean

    ' 2019-05-09, because some restaurant request to adjust tip from time to time. eventhough tip is added.
    Private isSendCreditCardTipInOneTime As Boolean

    Private doNotNeedConfimForAddingTip As Boolean

    ' 2019-07-04
    Private doNotPrintCustomerCopyReceipt As Boolean

    ' 2019-07-04
    ' 0 seperate , 1 total amount,  2. if we do not have e payment will use total amt
    Private intReportMethod As Integer
    Private doNotPrintSplitInfoForSubDish As Boolean
    ' 2019-08-06

    Private runnerExceptionPrinter As String
    ''' <summary>
    ''' maxLiqourDiscForPreferedAccount and maxAppeDiscForPreferedAccount are separate Doubles, and
    ''' both start at 0.
    ''' </summary>
    Private maxLiqourDiscForPreferedAccount As Double
    Private scheduleDiscountDesription As String
    Private disableVipDiscount As Boolean
    Private liqourDiscountDescription As String

    ' 2019-08-08
    Private doNotShowRequestFtForAutoRequest As Boolean

    ' 2019-07-25
    Private disableVoidButton As Boolean

    ''' <summary>
    ''' Several discount and surcharge settings are held as text, among them happyHourStrDiscount,
    ''' webOrderStrDiscount, autoStrSurcharge, quickDiscountTypeStrDiscount and the lunch and dinner
    ''' web-order discounts.
    ''' </summary>
    Private happyHourStrDiscount As String
    Private happyHourDiscDescription As String
    Private showHappyHourButton As Boolean

    Private enableRealTimeOutStockWithoutReloadSetting As Boolean
    ''' <summary>
    ''' The area code is text, so a leading zero is kept. useDefaultAreaCode is a separate Boolean
    ''' that starts False.
    ''' </summary>
    Private defaultAreaCode As String
    Private useDefaultAreaCode As Boolean

    Private creditCardReceiptFontSize As Integer
    ''' <summary>
    ''' isAllDiscountAfterTax and isAfterTaxCouponDisc are independent flags, so setting either one
    ''' leaves the other False.
    ''' </summary>
    Private isAllDiscountAfterTax As Boolean

    Private disableMultiPagePrint As Boolean
    Private allowChangeDishUpAfterSendToKitchen As Boolean

    ' 2020-01-14
    Private doNotUseMultiThreadPrinting As Boolean
    Private isAfterTaxCouponDisc As Boolean

    ' 0 = key by click, 1 = key by devide,2 = key by *. 3 = key by - 
    Private intKeyPadMethod As Integer
    Private doNotShowPecentageForTip As Boolean
    Private doNotCapitalDishName As Boolean

    ' 2020-02-08
    ' show original and total
    Private showOriginalTotal As Boolean
    Private useOriginalTotalCalculateTip As Boolean
    Private showTotalOrderDiscount As Boolean

    ' 2020-03-06
    Private webOrderStrDiscount As String

    ' 2019-08-08
    Private isPrintCopyRunnerToReceipt As Boolean

    ' 2020-04-09
    Private hideCode As Integer

    ' 0: print by printer in sequence, 1: print by dish's assigned printer
    ' 2020-04-09
    Private printKitchenMethod As Integer

    Private enableSlideShow As Boolean

    Private selectEmployeeTypeMethod As Integer

    ' 2020-07-20
    Private typeMethodPennyRoundOff As Integer

    ''' <summary>
    ''' This is a String, unlike the Integer numOfPrintingForPackingReceipt. The two are not kept in
    ''' step by these declarations.
    ''' </summary>
    Private strNumberOfCopySettingForPacking As String

    Private isAlwayPopUpEnterPriceForAddingSubDish As Boolean
    Private isAlwayPopUpEnterPriceForMoreSubDish As Boolean
    Private isAlwayPopUpEnterPriceForOnSideSubDish As Boolean

    Private isRequireMgmPasswordForDuplicateCCTran As Boolean
    Private doNotShowPrintTopLineOnReceipt As Boolean

    Private isPopUpSelectPrintCheckType As Boolean
    Private isShowViewOrderLogButton As Boolean
    Private doNotPrintLogoOnCreditCard As Boolean
    Private doNotShowSaleReturnButtonForAddEditGiftCard As Boolean

    ' print method
    Private printSubDishMethod As Integer

    Private enableBeforeSignOutPopUpAskForReportTip As Boolean

    ' 2020-09-11
    ' ' 0 for normal ,no restrict, 1 if no-order revenue> x then restrict cash    
    Private enableAutoSignOutForTimeCard As Boolean
    ''' <summary>
    ''' intTimeCardMethod is an Integer code that starts at 0. The numbered-choice comment above
    ''' sits over enableAutoSignOutForTimeCard, which is a Boolean.
    ''' </summary>
    Private intTimeCardMethod As Integer
    Private spreadHourRate As Double
    Private useCurrentEmployeeRate As Boolean
    ''' <summary>
    ''' Weekly hours are a Double, so 40.5 can be stored.
    ''' </summary>
    Private totalReguarHourPerWeekForTimeCard As Double

    ' 2020-080-19
    Private nEmptyLineOnTopReceipt As Integer
    ''' <summary>
    ''' This is an Integer, so it holds whole hours only: 10 can be stored but 10.5 cannot, unlike
    ''' the Double weekly hours above.
    ''' </summary>
    Private spreadHourAfterNHourForADay As Integer

    ' 2020-11-27
    Private tipCredit As Double

    ' 2021-03-05
    Private ftpWebOrderServer As String
    Private ftpWebOrderPassword As String
    Private ftpWebOrderUserName As String
    ''' <summary>
    ''' The FTP port, server, user name and password are all Strings. The port is text and needs
    ''' parsing before it can be used as a number.
    ''' </summary>
    Private ftpWebOrderPort As String
    Private isUseFtpServerGetNewWebOrder As Boolean

    Private reservationReportFontSize As Integer

    '2021-05-23
    ' 2022-09-13
    Private isShowAllSubDishForOrderDetailList As Boolean

    Private doNotAllowToChangeOrderType As Boolean
    Private useOrderTypeInvoiceSeq As Boolean

    Private doNotAllowToPayZeroOrder As Boolean
    Private showContinueToPaySplitOrder As Boolean
    Private doNotShowUpExistingCardNumber As Boolean
    Private isDisplaySizeNameOnEndOfDish As Boolean

    Private appeDiscountDescription As String
    Private maxAppeDiscForPreferedAccount As Double
    Private isPrintTotalCountForLabel As Boolean
    Private isPrintOrderNumberInOneLine As Boolean

    Private doNotPrintPackingName As Boolean


    Private onlyOpenOrderTerminalCanRemoveLock As Boolean
    Private enableHardRestrictMode As Boolean
    Private lengthOfHibachiPostfix As Integer
    Private doNotShowDineInButtonTakeOutScreen As Boolean

    Private showAdditionalTipFieldInCreditCardReceipt As Boolean
    Private xmlFoodFamilyGroupOfPercentageForSale As String

    ''' <summary>
    ''' Both maximums are Doubles that start at 0.
    ''' </summary>
    Private maxPercentDiscount As Double
    Private maxPercentCouponDisc As Double
    Private isShowTimeCardTotalByTimeSession As Boolean
    Private doNotShowTotalWageOnTimeCardReport As Boolean
    Private firstCategoryPageByOrderTypeSetting As String
    Private alertTextForSendToPrinter As String

    Private noTipSettingCreditCardTran As Boolean
    Private doNotCheckTotalForCreditCardCloseBatch As Boolean
    Private doNotShowCCreditNumberForNewOrder As Boolean
    Private isPrintSignOutNoteForTimeCard As Boolean

    Private isEmptySpaceBetweenDishNameForReceipt As Boolean
    Private isEmptySpaceBetweenDishNameForPacking As Boolean
    Private isEmptySpaceBetweenDishNameForKitchen As Boolean
    Private isShowOrderTipForTimeCardReport As Boolean


    Private isPickUpPrintCallingNo As Boolean

    ''' <summary>
    ''' enableKitchenPrinterExName comes first, followed by six printer name strings, one per order
    ''' type. enablePackingPrinterExName and enableReceiptPrinterExName are separate flags.
    ''' </summary>
    Private enableKitchenPrinterExName As Boolean
    Private printerNameExDelivery As String
    Private printerNameExPickUp As String
    Private printerNameExToGo As String
    Private printerNameExStay As String
    Private printerNameExDineIn As String
    Private printerNameExBar As String

    ''' <summary>
    ''' fontNameForPrinting and titleFontNameForPrinting are separate font names, each Nothing until
    ''' it is assigned.
    ''' </summary>
    Private fontNameForPrinting As String

    Private displayFontNameForButton As String
    ''' <summary>
    ''' These button font sizes are Doubles and can hold fractions. The dish-name font sizes further
    ''' up are Integers.
    ''' </summary>
    Private displayFontSizeForDishButton As Double
    Private displayFontSizeForCategoryButton As Double


    Private doNotChangeFontSizeForDishButton As Boolean
    Private doNotChangeFontSizeForCategoryButton As Boolean

    Private isUseAutoSubDishFollowByOrderDishDisplayScreen As Boolean


    Private isShowPopSelectDiscountForAllDishItem As Boolean

    Private doNotDoItemDiscountForLiqour As Boolean

    Private enablePackingPrinterExName As Boolean

    '2021-09-06
    Private requirePasswordForOpenDrawer As Boolean


    '2019-06-07
    Private invoiceNoStartWithNNumber As Double


    '2021-11-29
    ' purpose: for some store , want allow user to make special discount group.
    Private groupDisc1 As String
    ''' <summary>
    ''' groupDisc1 through groupDisc14 are fourteen separate String fields rather than an array.
    ''' There are exactly fourteen slots, each read and written by its own name, and a fifteenth
    ''' needs a new field.
    ''' </summary>
    Private groupDisc2 As String
    Private groupDisc3 As String
    Private groupDisc4 As String
    Private groupDisc5 As String
    Private groupDisc6 As String
    Private groupDisc7 As String
    Private groupDisc8 As String
    Private groupDisc9 As String
    Private groupDisc10 As String
    Private groupDisc11 As String
    Private groupDisc12 As String

    Private groupDisc13 As String
    Private groupDisc14 As String

    Private isShowDeliveyFeeOnOrderScreen As Boolean
    Private isUseLowestPriceForAutoDiscount As Boolean

    ''' <summary>
    ''' Both appointment times start at DateTime.MinValue, so they compare equal until one is
    ''' assigned. isAppointmentNextDay is stored apart from their date parts.
    ''' </summary>
    Private appointmentStartTime As Date
    Private appointmentStopTime As Date
    Private isAppointmentNextDay As Boolean

    ' 2022-04-19
    Private notifyToClientAppointmentInNMinutes As Double

    '2022-07-13
    Private requirePasswordForOpenPrice As Boolean

    ' 08/02/2022
    Private cancelGroupDiscountIfUseDiscCoupon As Double   ' if use coupn and the order amt is less than N then disable group

    ' 09/09/2022
    Private doNotAllowOnlineOrderThisTime As Boolean

    ' 2022-09-28
    Private enableExtraTipButton As Boolean

    Private isUseCookingStylePrice As Boolean

    ' 2022-12-06
    Private isShowPayByPaymentTypeButton As Boolean

    ' 2023-04-12
    Private dontAllowNegativeInstockForIngredientReport As Boolean
    Private isAutoRefillStockIn As Boolean
    Private isUse24HourTimeForIngredientReport As Boolean

    Private useRunnerKitchenDisplay As Boolean

    ' 2023-08-14
    Private limitCreditCardForPaid As Double
    Private limitAmountForDelivery As Double

    ' 2023-09-25
    Private typeTipTimeCardReport As Integer
    Private giftCardMethod As Integer

    ' 2023-11-27 for restrict the delivery mile to avoid abuse use
    Private webOrderDeliveryWithinNMiles As Double

    ''' <summary>
    ''' webOrderOpenTimeDetail holds opening details as text. It is separate from the DateTime
    ''' fields webOrderOpenTime and webOrderCloseTime.
    ''' </summary>
    Private isUseWeorderOpenTimeDetail As Boolean
    Private webOrderOpenTimeDetail As String

    Private isDeliveryPrintCallingNo As Boolean
    Private isPrintPaidStatusOnCallingReceipt As Boolean

    '2024-09.17
    Private enableReceiptPrinterExName As Boolean

    Private isUseSaveWebOrderInPosSystem As Boolean

    Private isEnableSynDataFromCMS As Boolean

    ' 2024-11-30
    Private wsWeborderLoginID As String
    Private wsWebOrderPassword As String
    Private wsWebOrderWebServicesAddress As String
    Private isUseWsWebServerGetNewOrder As Boolean

    Private isShowTotalDeliveryOnTakeOutScreen As Boolean
    Private doNotPrintCashierLiabilityReport As Boolean
    Private useCounterReport As Boolean

    ' 2025-06-03
    Private isShowPriceChangeOnReceipt As Boolean
    Private isPrintEmployeeSaleReportForSignOut As Boolean

    ' 2021-09-03
    Private globalTransportUserID As String
    Private globalTransportPassword As String
    Private globalTransportWsUrl As String

    Private isPrintInvoiceTime As Boolean
    Private isShowAccountReceived As Boolean

    Private isPopUpSelectDiscountType As Boolean
    Private IsOnlyOpenDrawerEmployeeCanOpen As Boolean
    Private isShowEmployeeSaleReportButtonOnTimeCard As Boolean
    Private doNotPrintDiscountOnKitchen As Boolean
    Private isEnableSynchGiftCardTransaction As Boolean
    Private doNotPrintNumberOfPrint As Boolean

    ' 2025-07-27
    Private isUseAutoSendEmail As Boolean
    ''' <summary>
    ''' isShowTipFieldOnReceipt and IsShowTipFieldOnReceiptOnlyWebOrder differ in more than
    ''' capitalization, so they are two fields.
    ''' </summary>
    Private isShowTipFieldOnReceipt As Boolean

    Private doNotUseDeliveryForWebOrder As Boolean
    Private doNotUsePickupForWebOrder As Boolean
    Private nEmptySpaceBetweenDishName As Integer
    Private useTableGroupAdvanceSetting As Boolean
    Private requirePasswordForMemo As Boolean
    Private isSetAutoBatchCreditCard As Boolean
    ''' <summary>
    ''' autoBatchCreditCardTime is a Date, so it carries a date part along with the time of day.
    ''' Until it is assigned it is DateTime.MinValue.
    ''' </summary>
    Private autoBatchCreditCardTime As Date
    Private isEnableAutoSettingForKitchenPrinterAndDisplayXml As Boolean
    ''' <summary>
    ''' The kitchen printer and display setting is raw text. Its enable flag,
    ''' isEnableAutoSettingForKitchenPrinterAndDisplayXml, is a separate Boolean.
    ''' </summary>
    Private settingForKitchenPrinterAndDisplayXml As String
    Private centralKitchenStoreID As String
    Private isEnableUpdateIngredientInStockForCMS As Boolean

    Private isEnableAutoGenerateIngredientReportforAllStore As Boolean

    Private isPopUpSelectPaymentType As Boolean
    Private isUseChargeitProWebServicePayment As Boolean

    Private nEmptyLinesAfterDishNameOnReceipt As Integer
    Private lessThanNDishAndPrintEmptyLine As Integer

    Private doNotShowRefundOnLastPayment As Boolean
    Private isShowEmployeeLoginIDOnTimeCardReport As Boolean
    Private dailyReportFooter As String
    Private doNotAutoAddChangeForTipWhenPayCreditCard As Boolean

    Private isPopUpSelectAuthCodeForCreditCard As Boolean
    Private isPopUpSelectAuthCodeForCheck As Boolean

    Private isShowAddCCTipButton As Boolean
    Private doNotPrintVoidReceipt As Boolean
    Private doNotPrintVoidPackingReceipt As Boolean
    Private doNotPrintVoidKitchenReceipt As Boolean

    Private orderReceiptTotalFontSize As Integer
    Private isEnableUseTimesessionForMenu As Boolean

    Private isShowGuestInfoOnDineTableLayout As Boolean

    Private doNotAllowDeleteScaleItem As Boolean
    Private displayTableOrderTextType As Integer

    Private isAllowEnterChildrenAgeForGuest As Boolean

    Private isRequestCertifiedBuffetDish As Boolean
    Private isCertifiedOrderByTotalItem As Boolean
    Private googleLink As String
    Private faceBookLink As String
    Private yelpLink As String
    Private twitterLink As String
    Private frontPageCouponLink As String

    Private isUseTimeSessionWebOrderDiscount As Boolean

    Private webOrderlunchStrDiscount As String
    Private webOrderdinnerStrDiscount As String


    Private homePageCouponImage As String
    Private homePageCouponLink As String

    ''' <summary>
    ''' doNotUsePaymentMisc and doNotUsePaymentMisc1 to doNotUsePaymentMisc9 are ten independent
    ''' flags. The unnumbered one is a field of its own, separate from doNotUsePaymentMisc1.
    ''' </summary>
    Private doNotUsePaymentMisc As Boolean
    Private doNotUsePaymentMisc1 As Boolean
    Private doNotUsePaymentMisc2 As Boolean
    Private doNotUsePaymentMisc3 As Boolean
    Private doNotUsePaymentMisc4 As Boolean
    Private doNotUsePaymentMisc5 As Boolean
    Private doNotUsePaymentMisc6 As Boolean
    Private doNotUsePaymentMisc7 As Boolean
    Private doNotUsePaymentMisc8 As Boolean
    Private doNotUsePaymentMisc9 As Boolean

    Private doNotUsePaymentWeChatPay As Boolean
    Private doNotUsePaymentAliPay As Boolean


    Private doNotUsePaymentAccount As Boolean
    Private doNotUsePaymentGiftcard As Boolean
    Private doNotUsePaymentCheck As Boolean
    Private doNotUsePaymentFoodStamp As Boolean
    Private doNotUsePaymentEBT As Boolean
    Private doNotUsePaymentDebit As Boolean

    ''' <summary>
    ''' The card-type doNotUsePayment flags, and the flags for cash, check, debit and others, all
    ''' start False, so a fresh record has none of them set.
    ''' </summary>
    Private doNotUsePaymentVisa As Boolean
    Private doNotUsePaymentMaster As Boolean
    Private doNotUsePaymentAmex As Boolean
    Private doNotUsePaymentDiscover As Boolean
    Private doNotUsePaymentOtherCreditCard As Boolean
    Private doNotUsePaymentCash As Boolean
    Private doNotUsePopUpMiscPaymentType As Boolean
    Private useMorePaymenTypeOnPaymentScreen As Boolean
    Private isShowDetailForPrintTableName As Boolean
    Private doNotShowPageDownAndUpForCategoryOnOrderScreen As Boolean

    Private isOnlyRoundOffCash As Boolean
    Private isPrintRewardPointCostValueOnReceipt As Boolean

    Private doNotaskCustomerInfoForPickup As Boolean
    Private isShowPaidOrderOnTableUntilClearTable As Boolean

    Private otherTimeCardLink As String
    Private otherScheduleLink As String

    Private doNotAllowDeleteForIngredientItemForStock As Boolean

    ''' <summary>
    ''' With the kitchen end count, the receipt top count and the receipt bottom count, this makes
    ''' four line-feed Integers that start at 0 independently.
    ''' </summary>
    Private printNLineFeeForKitchenReceiptAtTop As Integer

    Private printNLineFeeForReceiptAtBottom As Integer
    Private printNLineFeeForReceiptAtTop As Integer
    Private useAssignDriverDepartAndArrived As Boolean


    Private printDishNameMethod As Integer
    Private isShowTipReportUnderManageScreen As Boolean
    Private isShowClearTableButton As Boolean
    Private backgroundLayoutColorForTable As String
    Private isPrintSellByDateInLabel As Boolean

    Private isUseTerminalSettingForChargeProSetupString As Boolean

    ' 2024-12-11
    Private isShowTaxIncludeAmount As Boolean
    ''' <summary>
    ''' taxIncludeAmountRate is a Double that is separate from taxRate. isShowTaxIncludeAmount is
    ''' its own Boolean.
    ''' </summary>
    Private taxIncludeAmountRate As Double

    ' 2025-01-20
    Private IsShowShortReportUnderManageScreen As Boolean

    Private doNotUseSavePasswordFuncton As Boolean
    Private isPrintCloseInputDishForm As Boolean

    Private doNotIncludeHosterGuest As Boolean
    Private kitchenPrintSectionSymbolLine As String
    Private kitchenPrintContinueSymbolLine As String
    Private isShowTotalSaleInTipReport As Boolean
    Private isEnableFingerPrintForPassword As Boolean
    Private isShowPayoutInMainScreen As Boolean
    Private isAllowBreakDownQtyDiscount As Boolean
    Private isRequirePasswordForReprintEvenAddNewItem As Boolean

    '2025-04-29
    Private lastTimeMaintainSystem As Date
    Private isMergeSubNameToDishNameForKitchen As Boolean
    Private isShowCouponIDButtonOnPayment As Boolean
    Private IsShowTipFieldOnReceiptOnlyWebOrder As Boolean
    Private isPrintCreditCardReceiptWithSignature As Boolean
    ''' <summary>
    ''' These two include-tax flags are separate from tipSuggestionIncludeTax, so each must be set
    ''' on its own.
    ''' </summary>
    Private isTipIncludeTaxForPercentage As Boolean
    Private isMiscChargeIncludeTaxForPercentage As Boolean
    Private isPrintQtyCountOnPackingReceipt As Boolean
    Private isShowDeliveryFeeOnTop As Boolean
    Private isUseStartEndCategory As Boolean
    Private isUseDoNotPrintForSpecificPrinter As Boolean
    Private isAllowReturnMode As Boolean
    '2025-05-29
    Private doNotPopUpSelectDateForReservation As Boolean
    Private isAllowSelectSendDishByWithoutSelectParentDish As Boolean


    Private isUseTerminalSettingFromServer As Boolean
    Private isShowEatInAndTakeOut As Boolean
    Private isUseCountDishAsGuest As Boolean

    Private enableAdvanceCreditCardSetting As Boolean
    Private advanceCreditCardReceiptSetting As String


    '2025-04-29
    Private webReququestReportIsEnable As Boolean
    Private webRequestReportStoreID As String
    Private webRequestReportUrl As String
    Private webRequestReportTokenID As String

    ' 2025-05-06
    Private isUsePopSelectSendAllForHibachTable As Boolean

    Private isUseLocalFolderGetNewWebOrder As Boolean
    Private isRequestCertifiedLiqourDish As Boolean


    Private isPrintSignInNoteForTimeCard As Boolean
    Private doNotUseMultiPaymentButton As Boolean
    Private isPrintHibachiSeatNo As Boolean
    ''' <summary>
    ''' typeReceiptHibachiReceipt is an Integer code and nTimeHibachiBoxForReceipt is an Integer
    ''' count. Both start at 0, and flipHibachiTable is text.
    ''' </summary>
    Private typeReceiptHibachiReceipt As Integer
    Private nTimeHibachiBoxForReceipt As Integer
    Private flipHibachiTable As String
    Private doNotAllowSignOutIfTheOrderIsNotclosedYet As Boolean
    Private isUseCalculateOverTimeBySingleWeekForTimeCard As Boolean

    ' 2025-08-14
    Private doNotOpenCashdrawerIfTotalisUnderAmount As Double
    Private isUseWechatAndAliPayProcessingPayment As Boolean

    ' 2025-06-19
    Private citconStoreCode As String
    ''' <summary>
    ''' citonTimeZone, systemTimeZoneID and webOrderTimeZone are three separate time-zone strings,
    ''' each Nothing until it is assigned.
    ''' </summary>
    Private citonTimeZone As String


    ' 2025-07-25
    Private menuNoPrintFormat As String
    ''' <summary>
    ''' If the prefix and suffix are still Nothing, joining them with the &amp; operator adds
    ''' nothing: "A" &amp; Nothing gives "A". With +, the result depends on the types involved.
    ''' </summary>
    Private subOrderDishNamePrefix As String
    Private subOrderdishNamePost As String

    ' 2025-09-11
    Private titleFontNameForPrinting As String

    ' 2025-10-02
    Private nSpaceBetweenQtyAndDishForDishPrinting As Integer

    ' 2025-09-17
    Private myAutoSubItemLayoutNRowItem As Integer
    Private myAutoSubItemLayoutNColumnItem As Integer
    ''' <summary>
    ''' This Integer accepts negative values as well as positive ones, and it starts at 0. The row
    ''' and column counts above it also start at 0.
    ''' </summary>
    Private myAutosubItemLayoutFontSizePlus As Integer

    Private isEnableScaleItemUseFingerprintForNewOrder As Boolean
    Private printLineSymbolForOnTopDish As String
    Private intTipSuggetionPrintingVersion As Integer

    Private isPrintTipDetailReportForTimeCardSignOut As Boolean
    Private isDisplayListItemHorizontal As Boolean
    Private isUseScreenForCallingNo As Boolean

    Private isUseAutoTipByTotalAmount As Boolean
    ''' <summary>
    ''' This threshold is a Double that starts at 0. isUseAutoTipByTotalAmount is a separate flag
    ''' that starts False.
    ''' </summary>
    Private totalAmountOverCertainAmountAndAutoTipIsEnable As Double

    Private isShowSurchargeButton As Boolean

    Private isUseCurrentTimeForItemDiscountSchedule As Boolean

    Private isShowMultiPaymentAmountOnOriginalReceipt As Boolean

    Private isShowInvoiceNoOnTop As Boolean

    Private intFontSizeforInvoiceNoOnly As Integer

    Private isShowPriceOnButtonForMenu As Boolean

    '2026-01-30
    Private selfOrderBackgroundColor As String
    Private selfOrderForeColor As String
    ''' <summary>
    ''' With no initializer, these layout counts start at 0. The 5 and 6 in the trailing comments
    ''' are not assigned here.
    ''' </summary>
    Private selfOrderlayoutNColumnsDish As Integer 'default as 5
    Private selfOrderLayoutNRowsDish As Integer ' default as 6
    Private selfOrderlayoutNColumnsFoodType As Integer 'default as 5
    Private selfOrderLayoutNRowsFoodType As Integer ' default as 6
    ''' <summary>
    ''' This limit also starts at 0, not 99, because no initializer sets it.
    ''' </summary>
    Private selfOrderOrderQuantityLimitPerItem As Integer ' default as 99
    Private selfOrderDoNotAllowSelfInputRequest As Boolean

    ''' <summary>
    ''' The dish and food-type heights are Doubles, while clientMobileOrderTypeItemHeight and
    ''' several image sizes are Integers. Fractional heights fit only in the Doubles.
    ''' </summary>
    Private clientMobileMenuDishItemHeight As Double
    Private clientMobileMenuFoodTypeHeight As Double
    Private clientMobileMenuColumnCountHorizontal As Integer
    Private clientMobileMenuColumnCountVertical As Integer
    Private clientMobileMenuItemDonotUsebackGroundColor As Boolean
    ''' <summary>
    ''' Width percentages here are Integers, so 33 can be stored but 33.3 cannot.
    ''' </summary>
    Private clientMobileOrderTypeItemHeight As Integer
    Private clientMobileAItemImagePercentageOfWidthVertical As Integer
    Private clientMobileAItemImagePercentageOfWidthHorizontal As Integer
    Private clientMobibeItemImageThumbSize As Integer
    Private clientMobibeOrderTypeImageThumbSize As Integer
    Private clientMobileAItemImageSize As Integer     ' Added, For Dtail
    ''' <summary>
    ''' ClientMobileMenuLayoutType is an Integer code that starts at 0. The trailing comment names
    ''' two layouts, but the type does not limit the value to two choices.
    ''' </summary>
    Private ClientMobileMenuLayoutType As Integer 'horizontal , vertical
    Private selfOrderDoNotShowEnglishNChinese As Boolean
    Private selfOrderDoNotShowExitButton As Boolean
    Private clientMobileBackgroundImageSize As Integer
    Private clientMobileImageHeightLessThanItemHeight As Integer
    Private clientMobileIsPopupEnterGuestNumber As Boolean
    Private clientMobileLabelFontSize As Double
    Private clientMobileTitleLabelFontSize As Double
    Private clientMobileButtonFontSize As Double
    Private clientMobileAfterDoneMessage As String
    Private clientMobileIsAllowChangeTable As Boolean
    Private clientMobileSystemButtonIsShowText As Boolean
    Private clientMobileIsShowCallServerButton As Boolean
    Private clientMobileIsShowPriceOnEmenu As Boolean
    Private clientMobileUseEmenuFontSettingForIphoneToo As Boolean

    ' 2025-11-19
    Private clientMobilePopUpMessageAtEnterNewOrder As String
    Private clientMobileIsPopUpMessageAtEnterNewOrder As Boolean

    Private selfOrderIsShowHistoryButton As Boolean
    ''' <summary>
    ''' This count of history minutes is an Integer, so it holds whole minutes only, and it starts
    ''' at 0.
    ''' </summary>
    Private selfOrderLoadNMinutesHistory As Integer

    '2025-11-20
    Private selfOrderMobileAddToCartMethod As Integer
    ''' <summary>
    ''' Both fractions start at 0, not at the 0.6 and 0.4 in the trailing comments, because neither
    ''' field has an initializer.
    ''' </summary>
    Private selfOrderMobileOrderDetailPortraitNPercentage As Double ' default as 0.6
    Private selfOrderMobileOrderDetaillandscapeNPercentage As Double ' default as 0.4
    Private selfOrderAllowSelectPrintingForReceipt As Boolean

    ' 2025-11-21
    Private selfOrderAllowSelectTipAmount As Boolean
    Private selfOrderShowTapToOrderLabelOnNewOrder As Boolean

    ' 2025-11-29
    Private isShowTotalBeforeTipAmountOnReceipt As Double

    ' 2025-12-22
    Private isUseReportCountOneCheckForSplitOrder As Boolean

    ' 2026-01-09
    Private disableReward As Boolean
    Private disableGiftCard As Boolean
    Private disableIssueCoupon As Boolean

    Private isPopUpSelectTerminalNoForBatchClose As Boolean
    Private doNotShowCashInReport As Boolean
    ''' <summary>
    ''' This per-line character count starts at 0.
    ''' </summary>
    Private numOfCharacterPerLineForModifyNoteForReport As Integer
    Private isSaveSelfOrderForWebOrderBeforePay As Boolean
    Private onlineOrderStoreID As String
    Private appleAppLink As String
    Private androidAppLink As String
    Private winAppLink As String

    Private isAllowModifyTimeCardInTimeCardScreen As Boolean
    Private selfOrderLoadAllOptionFontSize As Double
    Private isUseAutoSurcharge As Boolean
    Private autoStrSurcharge As String
    Private isAutoNoSurChargeForCashPayment As Boolean
    Private selfOrderOptionItemWidthPercentage As Double
    Private systemTimeZoneID As String
    ''' <summary>
    ''' autoAdjustDaylightSavingTime is an Integer, not a Boolean, so it can hold more than two
    ''' values, and it starts at 0.
    ''' </summary>
    Private autoAdjustDaylightSavingTime As Integer
    ''' <summary>
    ''' These are five separate fields, timeSectionIDStr1 to timeSectionIDStr5, not a list, and each
    ''' starts as Nothing.
    ''' </summary>
    Private timeSectionIDStr1 As String
    Private timeSectionIDStr2 As String
    Private timeSectionIDStr3 As String
    Private timeSectionIDStr4 As String
    Private timeSectionIDStr5 As String
    Private selfOrderAfterDoneMsg As String
    Private selfOrderHelpMsg As String
    Private isUseTaxIncludedForLiqour As Boolean
    Private isShowTipDetailReportBeforeSignOut As Boolean
    Private isAutoSendReportAfterBatchClose As Boolean
    Private isShowOtherDetailOnTimeCardReport As Boolean
    Private doNotShowViewMyHourInTimeCard As Boolean
    Private isPrintAllEmployeeTimeCardReportShort As Boolean
    Private myFoodTypeItemLayoutNRowItem As Integer
    Private myFoodTypeItemLayoutNColumnItem As Integer
    Private isUseLargeSummaryReport As Boolean
    Private disableAddDishForOrderHistory As Boolean
    Private isAlwayShowSearchAbbrButtonForCookingStyle As Boolean
    Private isAlwayShowSearchAbbrButtonForAccessory As Boolean
    Private isAlwayShowSEarchAbbrButtonForRequest As Boolean
    Private doNotIncludeAutoOptionForSelfOrder As Boolean
    Private serverAllPhyicalNetworkMacAddress As String
    Private isPrintOrderDishByAlphabet As Boolean
    Private isReportVoidOrderTransactionInMail As Boolean
    Private isReportVoidDishTransactionInMail As Boolean
    Private isShowOrderPaymentDetailInReport As Boolean
    Private doNotIncludedTaxForSurcharge As Boolean
    Private strDiscountTypeSetting As String
    Private doNotUseCouponAmount As Boolean
    ''' <summary>
    ''' This is a distinct field from intTipSuggetionPrintingVersion, because the spelling differs
    ''' (Verision), not only the capitals. Visual Basic names ignore case, so two fields whose names
    ''' differ only in capitals could not both be declared.
    ''' </summary>
    Private IntTipSuggetionPrintingVerisionForReceipt As Integer
    Private enableAutoSignInForTimeCard As Boolean
    Private isUseQuickDiscountTypeButton As Boolean
    Private quickDiscountTypeStrDiscount As String
    ''' <summary>
    ''' quickDiscountTypeMethod and quickDiscountType are separate Integer codes that both start at
    ''' 0. The discount value itself is held as text in quickDiscountTypeStrDiscount.
    ''' </summary>
    Private quickDiscountTypeMethod As Integer
    Private quickDiscountType As Integer
    ''' <summary>
    ''' The daily report time is a full DateTime with a date part. isUseAutoDailyReport is a
    ''' separate flag.
    ''' </summary>
    Private autoDailyReportTime As DateTime
    Private isUseAutoDailyReport As Boolean
    Private isPrintRewardPointOnReceipt As Boolean
    Private isShowNetTotalInDeliveryReport As Boolean
    Private freeCouponItemFoodTypeID As String
    Private donotAllowOnlineOrderNote As String
    ''' <summary>
    ''' Latitude and Longitude both default to 0, so an unset record reads as the point at 0, 0
    ''' rather than as having no location.
    ''' </summary>
    Private Latitude As Double
    Private Longitude As Double
    Private isUseMutliStoreLocation As Boolean
    Private storeWebsite As String
    Private typeRewardPointHostService As Integer
    ''' <summary>
    ''' The three heroHostService strings here have a second set with the suffix 2 further down. The
    ''' two sets are independent fields.
    ''' </summary>
    Private heroHostServiceWebApiUri As String
    Private heroHostServiceClientID As String
    Private heroHostserviceClientSecret As String
    Private isUseCustomerSelfScanForGettingRewardPoint As Boolean
    Private isOnlyPrintQRCodeRewardPointAfterPaid As Boolean
    Private storeAppClientID As String
    Private storeAppClientSecret As String
    Private nDayExpireForCustomerSelfScanQRCodeRewardPoint As Integer
    Private sendToFriendMsg As String
    Private typeStoreApp As Integer
    Private doNotAllowPrintOrderBeforePay As Boolean
    Private isUseRealTimeGetData As Boolean
    Private paymentMerchantID As String
    Private paymentGatewateName As String
    Private paymentMerchantName As String
    Private paymentDirectTokenizationPublicKey As String
    Private payeezyApiKey As String
    Private payeezySecretKey As String
    Private payeezyMerchantToken As String
    Private payeezyTatoken As String
    Private applePayMerchantIdentifier As String
    Private menuStoreID As String
    ''' <summary>
    ''' googleApiKey, googleGeocodingApiKey and googleDirectionApiKey are three separate strings,
    ''' each Nothing until it is assigned.
    ''' </summary>
    Private googleApiKey As String
    Private isShowAllMultiStoreLocationOnPageLoad As Boolean
    Private webOrderTimeZone As String
    Private googleGeocodingApiKey As String
    Private isUseThirdPartyAppForDelivery As Boolean
    Private thirdPartyDeliveryAppForAndroidLink As String
    Private thirdPartyDeliveryAppForAppleLink As String
    Private webAnnouncement As String
    Private appSelectItemRequestHeight As Double
    Private isUseCouponWebOrder As Boolean
    Private appSingleDishImageRequestHeightPercentage As Double
    Private isUseDualName As Boolean
    Private appListItemImageRequestHeight As Double
    Private isShowCouponList As Boolean
    Private miniTipReqiure As Double
    Private isUseDeliveryFeeByMile As Boolean
    Private googleDirectionApiKey As String
    Private isUseRewardPointforWebOrder As Boolean
    Private isUseCashCoupon As Boolean
    ''' <summary>
    ''' The cash coupon amount is text. If it is parsed with Double.Parse, the current culture
    ''' decides whether "." is read as the decimal separator.
    ''' </summary>
    Private strCashCouponAmount As String
    Private typeListMenuLayout As Integer
    Private appCategoryItemRequestWidth As Double
    Private appListDishItemRequestHeight As Double
    Private appCategoryItemRequestHeight As Double
    Private appCategoryItemImageRequestHeight As Double
    Private appDishOptionItemRequestHeight As Double
    Private doNotUseStayForWebOrder As Boolean
    Private doNotUseDineInForWebOrder As Boolean
    Private enableStayOrderTypeSelectTable As Boolean
    Private enablePickUpOrderTypeSelectTable As Boolean
    Private isUsePickUpOption1 As Boolean
    Private pickupOptionalName1 As String
    Private isUseDeliveryOption1 As Boolean
    Private deliveryOptionalName1 As String
    Private isUseStayOption1 As Boolean
    Private stayOptionalName1 As String
    ''' <summary>
    ''' The delivery and pickup estimates are Doubles that start at 0, so an unassigned estimate is
    ''' zero minutes.
    ''' </summary>
    Private estimateNMinutesOrderReadyForDelivery As Double
    Private estimateNMinutesOrderReadyForPickup As Double
    ''' <summary>
    ''' Until assigned this is DateTime.MinValue, earlier than any real date, so comparing it with
    ''' the current time shows it as already past.
    ''' </summary>
    Private onlineOrderSubscriptionExpireDate As DateTime
    Private isUseCursidePickUpMessage As Boolean
    Private cursidePickUpOptionalName As String
    Private enableCriticalLog As Boolean
    Private disableQuickCashPayButton As Boolean
    Private heroHostServiceStoreID As String
    Private typeGiftCardHostService As Integer
    Private isUseWsWebServerGetNewReservation As Boolean
    Private msgSelfOrderPleaseEnterCallingNoText As String
    Private isUseWsWebServerGetNewClientMessage As Boolean
    Private selfOrderSelectColor As String
    Private selfOrderFontSize As Double
    Private selfOrderFontName As String
    Private selfOrderIsDisplayAllSelection As Boolean
    Private isShowManualModifyTotalOnReport As Boolean
    Private selfOrderButtonBackGroundColor As String
    Private selfOrderControlButtonForeColor As String
    Private selfOrderIsShowRewardFunction As Boolean
    Private selfOrderDoNotShowLabel As Boolean
    Private selfOrderTopScreenSpace As Integer
    Private selfOrderButtomScreenSpace As Integer
    Private selfOrderDoNotShowPageButtonInItemList As Boolean
    Private doNotShowCashStatementInReport As Boolean
    Private doNotAllowChangeQtForScaleItem As Boolean
    Private stayInTableLayoutEvenInTakeOutMode As Boolean
    Private rememberLastActionForTableLayout As Boolean
    Private selfOrderDishLayoutLabelHeight As Integer
    Private tipSuggestionNote2 As String
    Private tipSuggestionFontSizePlus As Double
    Private isUsesuggestionNote2AfterSetTipAmount As Boolean
    Private isUseManuallyEnterCallingNo As Boolean
    Private manuallyCallingNoFontSizePlus As Double
    Private isPrintingNameOnKitchenReceipt As Boolean
    Private selfOrderPopEnterCallingNo As Boolean
    Private isAllowSaveOrderInOrderTypeBar As Boolean
    ''' <summary>
    ''' The dish layout rows, columns and font-size offset follow the same shape as the
    ''' myAutoSubItemLayout fields, and all three start at 0.
    ''' </summary>
    Private myDishItemLayoutNRowItem As Integer
    Private myDishItemLayoutNColumnItem As Integer
    Private myDishItemLayoutFontSizePlus As Integer
    Private posLinkDoNotCheckAuthCodeForAddingTip As Boolean
    Private mobileOrderControlColor As String
    Private mobileWarningColor As String
    Private mobilePrimaryColor As String
    Private mobileImportantColor As String
    Private mobileDangerColor As String
    Private multiSplitPayMethod As Integer
    Private foreTextColorIfHaveBackgroundImage As String
    Private doNotNeedTaxIDForTaxExemption As Boolean
    Private isShowEmailButtonAtPrintScreen As Boolean
    Private typeAdvancePriceMethod As Integer
    Private isUseEGiftCard As Boolean
    Private isAllowCustomerUseOrderHistory As Boolean
    Private isFirstOrderUseCouponForNewUser As Boolean
    Private strFirstOrderCouponPerOrAmt As String
    Private isOverideGroupDiscountByAdvanceSetting As Boolean
    Private isAllowChangePriceBeforeSendToKitchen As Boolean
    Private shopFoodTypeID As String
    Private shopStoreID As String
    Private isAllowTransferGiftcardOwner As Boolean
    Private typeItemDetailLayout As Integer
    Private typeCursidePickupMessage As Integer
    Private storeCursidePhoneNoReceivedMessage As String
    Private isUseReservationForWeb As Boolean
    ''' <summary>
    ''' reservationFee is a Double that starts at 0. The schedule and the required note are Strings.
    ''' </summary>
    Private reservationFee As Double
    Private requireReservationNoteBeforeReservation As String
    Private reservationSchedule As String
    Private isAllowVoidReservation As Boolean
    ''' <summary>
    ''' This is a Double, so it can hold a fractional number of hours such as 1.5, and it starts at
    ''' 0.
    ''' </summary>
    Private isAllowVoidWithinNHourBeforeReservationTime As Double
    Private isShowLockButtonInEmenu As Boolean
    Private miniTipPercetageReqiureForDineIn As Double
    Private isScanTableByQrCode As Boolean
    Private isPrintCustomerRARB As Boolean
    Private doAutoSaveOrderWhenTheInvoiceNoIsZeroAndFirstItemWasCreated As Boolean
    Private isAlwaySaveOrderBeforeExitOrderScreen As Boolean
    Private printTipSuggestionGuideEqualOrGreaterThanNGuestNo As Integer
    Private isRequirePasswordForDeletingForAnyItem As Boolean
    Private isUseBlockByCustomerAddress As Boolean
    Private isUseWebApiForWebRequestReport As Boolean
    Private isHideQuickCashButton As Boolean
    Private creditCardProcessFeeNote As String
    Private isPrintCreditCardProcessFeeNote As Boolean
    ''' <summary>
    ''' The fee rate is a Double that starts at 0. The note text and its print flag are separate
    ''' fields.
    ''' </summary>
    Private creditCardProcessFeeRate As Double
    Private isRequireSomeDishDoNotSendToPackingReceipt As Boolean
    Private isRequireCustomerInfoAddressForDeliveryAndPickup As Boolean
    Private isUseDeliveryFeeByCity As Boolean
    Private doNotShowWithFtForAutoWith As Boolean
    Private isPrintEmployeeReportForSignOut As Boolean
    Private doNotShowEngAndChineseButton As Boolean
    Private isUsePrinterNameAlternatePrinterByInvoiceNo As Boolean
    Private printerNameAlternatePrinterByInvoiceNoXml As String
    Private isShowNetSaleForTimeCardReport As Boolean
    Private isShowTipDetailForTimeCardSessionForTimeCardReport As Boolean
    Private isUseInvoiceTimeForTimeCardReport As Boolean
    Private selfOrderSingleCategoryExpandFlowLayoutHeightAfterNCounts As Integer
    Private orderLabelHeaderFontSizePlus As Double
    Private isUseRoundCountForKitchen As Boolean
    Private doNotShowCustomizeTipOnReceipt As Boolean
    ''' <summary>
    ''' The server fee percentage, the tip-pool percentage and their only-for-DineIn and
    ''' only-for-Bar flags are all independent fields that start at 0 or False.
    ''' </summary>
    Private creditCardTipPercentageFeeChargeToServer As Double
    Private isAutoReductCreditCardTipFees As Boolean
    Private qrCode1ImagePath As String
    Private qrCode1Description As String
    Private posWebApiClientID As String
    Private posWebApiClientSecret As String
    Private isShowCashAndCreditCardTotalIfUseSurcharge As Boolean
    Private isAllowCombineOrderForSameTableForDineIn As Boolean
    Private isShowRedeemRewardPointInStoreButtonForClient As Boolean
    Private doNotShowUpSelectStoreLocationEveryTimePlaceOrderForClient As Boolean
    ''' <summary>
    ''' A version held as a Double keeps only one numeric value. "1.10" and "1.1" become the same
    ''' number, 1.9 compares greater than 1.10, and a version with more than one dot, such as 2.0.1,
    ''' cannot be stored. The default is 0.
    ''' </summary>
    Private appVersionRequire As Double
    Private eMenuDoNotGoToPaymentScreen As Boolean
    Private eMenuIsShowSendOrderButton As Boolean
    Private eMenuDoNotGoBackFirstScreenAfterSendOrder As Boolean
    Private eMenuDoNotShowUnitPriceInOrderDetailDisplay As Boolean
    Private eMenuIsShowPictureInFirstPage As Boolean
    Private eMenuIsUseRealTimeData As Boolean
    Private doNotShowViewLogButton As Boolean
    Private isReportChangeDishPriceTransactionInMail As Boolean
    Private selfOrderDishFontSizePlus As Double
    Private selfOrderFoodTypeFontSizePlus As Double
    Private isSetSelfOrderTakingOrderScheduleTime As Boolean
    Private sendBeforeNMinuteForAutoSendOrderForWebOrder As Double
    Private twilioAccountSid As String
    Private twilioAuthToken As String
    Private twilioPhoneNoFrom As String
    Private SMSType As Integer
    Private twilioMessagingServiceSID As String
    Private isShowTipPoolForTipReport As Boolean
    Private selfOrderIsPopUpSelectMenu As Boolean
    Private selfOrderPopUpSelectMenuFoodTypeID As String
    Private selfOrderIsRequestPasswordForGoBackToMakeNewOrder As Boolean
    Private selfOrderIsRequestPasswordForEnterPlaceMenuScreen As Boolean
    ''' <summary>
    ''' This is a Double minute count that starts at 0.
    ''' </summary>
    Private selfOrderNMinutePlaceNewOrderAfterPlaceOrder As Double
    Private selfOrderDoNotUseOrderDetailDisplayColor As Boolean
    Private creditCardTipPercentageFeeChargeToServerOnlyForDineIn As Boolean
    Private creditCardTipPercentageFeeChargeToServerOnlyForBar As Boolean
    Private useCreditCardTipForTipPool As Boolean
    Private creditCardTipForTipPoolPercentage As Double
    Private creditcardTipForTipPoolOnlyForDineIn As Boolean
    Private creditcardTipForTipPoolOnlyForBar As Boolean
    Private enableAppApiAutoUpdateServices As Boolean
    Private appAutoUpdateStoreID As String
    Private appAutoUpdateMultiStoreID As String
    Private appAutoUpdateUserID As String
    Private appAutoUpdatePassword As String
    Private appAutoUpdateServerAddress As String
    Private appAutoUpdateLocalServiceAddress As String
    Private smsMessageSetting As String
    Private askCustomerInfoForStay As Boolean
    Private isShowSelectPaymentNoteForOrderDelivery As Boolean
    Private isShowSelectPaymentNoteForOrderPickup As Boolean
    Private isShowSelectPaymentNoteForOrderStay As Boolean
    ''' <summary>
    ''' This idle time-out is an Integer count of seconds that starts at 0. TimeSpan.FromSeconds(0)
    ''' is TimeSpan.Zero.
    ''' </summary>
    Private selfOrderNSecondIdleTimeOut As Integer
    Private selfOrderSystemBackgroundColor As String
    Private chineseMenuApiIsUseWebRestApiGetNewOrder As Boolean
    Private chineseMenuApiEndPoint As String
    Private chineseMenuApiAuthorization As String
    ''' <summary>
    ''' This uses the same Double form as appVersionRequire, with the same limits on comparing and
    ''' storing versions.
    ''' </summary>
    Private posAppVersionRequire As Double
    Private isOverrideKitchenPrinterSettingForThirdApp As Boolean
    Private printerToWhereForThirdApp As Integer
    Private isAllowPartialAmountPayment As Boolean
    Private doNotNeedPrintPackingReceiptIfDoNotHaveKitchenItem As Boolean
    Private displayTableTextFormatForDineIn As String
    Private displayTabletTextFormatForBar As String
    Private isSupportApplePayForApp As Boolean
    Private isSupportGooglePayForApp As Boolean
    Private isPrintOtherStationDish As Boolean
    ''' <summary>
    ''' Although its name starts with int, this is a Double, so it can hold a fraction such as 1.5.
    ''' </summary>
    Private intPlusFontSizeOtherStation As Double
    Private selfOrderIsPrintBarcode As Boolean
    Private isAllowServerSelectPrintTipSuggestion As Boolean
    ''' <summary>
    ''' Any list in selectPrintTipSuggestionList is held as a single unparsed String.
    ''' </summary>
    Private selectPrintTipSuggestionList As String
    Private eMenuRealTimeDataMode As Integer
    Private paymentTypeLayoutRowCount As Integer
    Private paymentTypeLayoutColumnCount As Integer
    Private storeWebsite2 As String
    Private lockDownOrderInNMins As Double
    ''' <summary>
    ''' This is the second, independent set of heroHostService strings. Assigning it does not change
    ''' the first set.
    ''' </summary>
    Private heroHostServiceStoreID2 As String
    Private heroHostServiceWebApiUri2 As String
    Private heroHostServiceClientID2 As String
    Private heroHostserviceClientSecret2 As String
    Private doNotPrintDishForPrinterDeviceName As String
    Private isPopSelectPrintKitchenPrinter As Boolean
    Private selfOrderIsRequestPasswordForSendOrder As Boolean
    Private doNotPrintOrderInfoForLabel As Boolean
    Private doNotPrintSurchargeOnReceipt As Boolean
    Private isUseTotalToCalculateForSurcharge As Boolean

End Class

' Holds the program's shared constants and global state: fixed string codes for order types, order
' and transaction statuses and payment methods, plus Shared menu, table, user, printer and
' display-name objects that any code can read or replace. Every Shared field with an initializer
' is set up once, when the class's shared fields initialize, so an exception thrown by one of
' those constructors surfaces as a type initialization failure the first time defineVariable is
' used. The class is partial; enums used here, such as Language, are declared in its other part.
' Three delegate types fix the signatures used for order logging, alerts and printing, and the
' POSLink2 import is compiled in only when either pairing constant equals 1.
#If (USE_POSLINK_PAIRING = 1 Or USE_POSLINK_PHONEPAIRING = 1)
Imports POSLink2
#End If
Imports System.Drawing
Imports System
Imports System.Threading


Partial Public Class defineVariable

#Region "common"
    ''' <summary>
    ''' Order-type codes compared as plain strings; orderTypeEGiftCard has the same text as
    ''' payByEGiftCard, so a string match alone cannot tell an order type from a payment method.
    ''' </summary>
    Public Const orderTypeDelivery As String = "Delivery"
    Public Const orderTypePickUp As String = "PickUp"
    Public Const orderTypeToGo As String = "ToGo"
    Public Const orderTypeStay As String = "Stay"
    Public Const orderTypeDineIn As String = "DineIn"
    Public Const orderTypeBar As String = "Bar"
    Public Const orderTypeEGiftCard As String = "eGiftCard"
    Public Const orderTypeBooking As String = "Booking"
    ''' <summary>
    ''' StatusAdd has the same text as tranActionAdd ("Add"), so a field holding either value
    ''' matches both constants.
    ''' </summary>
    Public Const StatusAdd As String = "Add"
    Public Const StatusModify As String = "Modify"
    Public Const StatusDeleted As String = "Deleted"
    Public Const statusChangeQt As String = "ChangeQt"
    Public Const statusOnHold As String = "OnHold"
    Public Const statusPaid As String = "Paid"
    ''' <summary>
    ''' statusCheck and payByCheck are both "Check"; only the field being compared tells a checked
    ''' order from a check payment.
    ''' </summary>
    Public Const statusCheck As String = "Check"
    Public Const statusSendToKitchen As String = "Sent"
    Public Const statusLock As String = "Lock"
    Public Const statusAppending As String = "Append"
    ''' <summary>
    ''' statusVoid ("Void") equals tranTypeCreditVoid, while tranActionVoid below is "Voided", so a
    ''' void test has to use the constant that belongs to the field it reads.
    ''' </summary>
    Public Const statusVoid As String = "Void"
    Public Const statusSplitOrCombine As String = "Split/Com"
    Public Const statusError As String = "Error"
    Public Const openFormOrderStatus As String = "OrderStatus"
    Public Const actionOpenOrder As String = "OpenOrder"
    Public Const actionPayment As String = "OpenOrderForPay"
    Public Const actionMakeANewOrder As String = "makeANewOrder"
    Public Const actionPaymentSearch As String = "paymentSearch"
    Public Const statusSignIn As String = "SignIn"
    Public Const statusSignOut As String = "SignOut"
    Public Const statusCheckIn As String = "CheckIn"
    Public Const statusWaiting As String = "Waiting"
    Public Const statusNoShow As String = "No Show"
    ''' <summary>
    ''' tranActionSale and tranActionReturn hold the same text as CPCreditSale and CPCreditReturn,
    ''' so these pairs compare equal.
    ''' </summary>
    Public Const tranActionIssue As String = "Issue"
    Public Const tranActionSale As String = "Sale"
    Public Const tranActionVoid As String = "Voided"
    Public Const tranActionReturn As String = "Return"
    Public Const tranActionRedim As String = "Redim"
    Public Const tranActionAdd As String = "Add"
    Public Const statusReceived As String = "Received"

    ''' <summary>
    ''' Payment-method codes are Const, so their text is fixed at compile time and built into each
    ''' caller, unlike the Shared tranType strings further down, which can be reassigned at run
    ''' time.
    ''' </summary>
    Public Const payByCash As String = "Cash"
    Public Const payByGiftCard As String = "GiftCard"
    Public Const payByVisa As String = "Visa"
    Public Const payByMaster As String = "MasterCard"
    Public Const payByDiscover As String = "Discover"
    Public Const payByAmex As String = "Amex"
    Public Const payByOtherCreditCard As String = "OtherCreditCard"
    Public Const payByMisc As String = "Misc"
    Public Const payByNone As String = "Unpaid"
    Public Const payByCheck As String = "Check"
    Public Const payByComplimentary As String = "Complimentary"
    Public Const payByDebit As String = "Debit"
    Public Const payByMisc2 As String = "Misc2"
    Public Const payByMisc3 As String = "Misc3"
    Public Const payByMisc4 As String = "Misc4"
    Public Const payByMisc5 As String = "Misc5"
    Public Const payByMisc6 As String = "Misc6"
    Public Const payByMisc7 As String = "Misc7"
    Public Const payByMisc8 As String = "Misc8"
    Public Const payByMisc9 As String = "Misc9"
    ''' <summary>
    ''' payByWeChatPay and payByAliPay start with the same text as tranTypeWeChat and
    ''' trantypeAliPay.
    ''' </summary>
    Public Const payByWeChatPay As String = "WeChatPay"
    Public Const payByAliPay As String = "AliPay"

    Public Const payByEGiftCard As String = "eGiftCard"

    ''' <summary>
    ''' A new paymentTenderType variable holds 0, which is credit.
    ''' </summary>
    Public Enum paymentTenderType
        credit = 0
        debit = 1
        gift = 2
        EBT = 3
        check = 4
    End Enum

    ''' <summary>
    ''' Declared without New, so it holds its type's default until code assigns it.
    ''' </summary>
    Public Shared rstTerminalInfo As terminalInfo

    ''' <summary>
    ''' A new value defaults to 0, which is unknown.
    ''' </summary>
    Public Enum typeOrderFromPlatform
        unknown = 0
        browser = 1
        allTypeApp = 2
        apple = 3
        android = 4
    End Enum

    Public Const orderTypeTaxID As String = "orderTypeTaxID"
    Public Const CPCreditReturn As String = "Return"
    Public Const CPCreditSale As String = "Sale"

    ''' <summary>
    ''' The Shared menu lists are created empty rather than left as Nothing, so reading them before
    ''' anything loads the menu gives zero items instead of an exception; each list is one instance
    ''' seen by the whole process.
    ''' </summary>
    Public Shared menu As New List(Of menuDish)
    Public Shared menuFoodTypeID As New List(Of menuFoodType)
    Public Shared menuAccessory As New List(Of menuSubDish)
    Public Shared menuRequest As New List(Of menuSubDish)
    Public Shared menuCookingStyle As New List(Of menuSubDish)

    Public Shared menuAllDishFoodTypeID As New List(Of menuFoodType)
    Public Shared menuAccessoryFoodType As New List(Of menuFoodType)
    Public Shared menuCookingStyleFoodType As New List(Of menuFoodType)
    Public Shared menuRequestFoodType As New List(Of menuFoodType)
    ''' <summary>
    ''' Typed as List(Of Object), so items read from it need a cast before use.
    ''' </summary>
    Public Shared menuAuotSubDish As New List(Of Object)

    Public Shared allDishTaxID As New List(Of taxID)

    Public Shared lastSection As New tableSection()
    ''' <summary>
    ''' The string is converted to Date during shared initialization with VB's culture-aware
    ''' conversion; only the time of day (11:00 AM) is set, and the date part is January 1 of year
    ''' 1.
    ''' </summary>
    Public Shared rstOpenTime As Date = "11:00:00 AM"

    ''' <summary>
    ''' Members take the implicit values 0, 1 and 2, the same numbers that Language gives its
    ''' members explicitly, so converting between the two through Integer keeps the meaning.
    ''' </summary>
    Public Enum Lang
        name1
        name2
        name1AndName2
    End Enum

    ''' <summary>
    ''' Numbering differs from paymentTenderType (debit is 6 here and 1 there, check is 7 here and 4
    ''' there), so a value cannot be carried from one enum to the other by its number.
    ''' </summary>
    Public Enum orderPrepaidPaidBy
        cash = 0
        creditCard = 1
        giftCard = 2
        misc = 3
        misc2 = 4
        misc3 = 5
        debit = 6
        check = 7
    End Enum


    ''' <summary>
    ''' Shared rather than Const, so these transaction-type texts can be changed at run time and the
    ''' change is seen by every reader.
    ''' </summary>
    Public Shared tranTypeWeChat As String = "WeChatPay"
    Public Shared trantypeAliPay As String = "AliPay"
    Public Shared tranTypeWeChatRefund As String = "WeChatRefund"
    Public Shared trantypeAliPayRefund As String = "AliRefund"
#End Region

#Region "Information of Restaurant"
    ''' <summary>
    ''' Each payment display name starts as its own separate misc object.
    ''' </summary>
    Public Shared miscNamePayment As New misc
    Public Shared misc2NamePayment As New misc
    Public Shared misc3NamePayment As New misc
    Public Shared debitNamePayment As New misc
    Public Shared checkNamePayment As New misc
    Public Shared misc4NamePayment As New misc
    Public Shared misc5NamePayment As New misc
    Public Shared misc6NamePayment As New misc
    Public Shared misc7NamePayment As New misc
    Public Shared misc8NamePayment As New misc
    Public Shared misc9NamePayment As New misc
    Public Shared weChatPayNamePayment As New misc
    Public Shared aliPayNamePayment As New misc
    Public Shared otherCreditCardPaymentName As New misc
    Public Shared surchargeName As New misc

    Public Shared restaurant As New storeInfo
    ''' <summary>
    ''' rstPrinter and rstAllPrinter are two separate lists, and nothing in this class keeps their
    ''' contents related.
    ''' </summary>
    Public Shared rstPrinter As New List(Of printerInfo)
    Public Shared rstAllPrinter As New List(Of printerInfo)
#End Region

#Region "user information"
    ''' <summary>
    ''' currentUser, tempCurrentUser and saveCurrentUserGloble start as three separate userInfo
    ''' objects.
    ''' </summary>
    Public Shared currentUser As New userInfo
    Public Shared tempCurrentUser As New userInfo
    Public Shared saveCurrentUserGloble As New userInfo

    Public Shared groupUser As New List(Of userInfo)
#End Region

#Region "myRijndael"
    ''' <summary>
    ''' Created once during shared initialization and then reused by every caller through this
    ''' field.
    ''' </summary>
    Public Shared mySecurity As New myRijndael("YOUR_ENCRYPTION_KEY")
#End Region

#Region "mySecurityMobile"
    ''' <summary>
    ''' Created once during shared initialization, in the same way as mySecurity.
    ''' </summary>
    Public Shared mySecurityMobile As New securityMobile(88)
#End Region
#Region "IDCount"
    ''' <summary>
    ''' Shared counter that starts at 0; it is an Integer, so with VB's default overflow checking,
    ''' going past 2,147,483,647 raises an OverflowException.
    ''' </summary>
    Public Shared IDCount As Integer = 0
#End Region

#Region "Frequent Name"
    Public Shared withNameP As New misc
    Public Shared requestNameP As New misc
    Public Shared withNameD As New misc
    Public Shared requestNameD As New misc

    Public Shared cookingStyleNoNameP As New misc
    Public Shared cookingStyleLessNameP As New misc
    Public Shared cookingStyleMoreNameP As New misc
    Public Shared cookingStyleAddNameP As New misc
    Public Shared cookingStyleOnlyNameP As New misc

    Public Shared deliveryNameP As New misc
    Public Shared toGoNameP As New misc
    Public Shared stayNameP As New misc
    Public Shared dineInNameP As New misc
    Public Shared barNameP As New misc
    Public Shared pickUpNameP As New misc

    Public Shared smallP As New misc
    Public Shared mediumP As New misc
    Public Shared largeP As New misc
    Public Shared lunchP As New misc
    Public Shared comboP As New misc
    Public Shared rollP As New misc
    Public Shared hRollP As New misc
    Public Shared sushiP As New misc
    Public Shared sashimiP As New misc
    Public Shared chefP As New misc
    Public Shared packingP As New misc

    Public Shared printNameP As New misc
    Public Shared addRequestD As New misc
    Public Shared orderResentP As New misc
    Public Shared orderAddOnP As New misc
    Public Shared tipNameP As New misc
    Public Shared miscChargeNameP As New misc
    Public Shared tipSuggestionNameP As New misc

    Public Shared eatInNameP As New misc
    Public Shared takeOutNameP As New misc

    Public Shared orderNumberP As New misc
    Public Shared deleteP As New misc
    Public Shared modifyP As New misc

    Public Shared addP As New misc
    Public Shared startP As New misc
    Public Shared endP As New misc
    Public Shared dishP As New misc
    Public Shared sellByP As New misc
    Public Shared cupP As New misc

    Public Shared takeOutNameD As New misc

    Public Shared callingNoName As New misc
    Public Shared floatName As New misc

#End Region

#Region ""
    ''' <summary>
    ''' Numbering starts at 1, so a new, unset value of 0 matches no member.
    ''' </summary>
    Public Enum itemDeductType
        coupon = 1
        discount = 2
        vip = 3
    End Enum

    Public Shared barCodeFontName As String = "C39HrP24DmTt"
    ''' <summary>
    ''' The connection strings start empty and stay empty until code assigns them.
    ''' </summary>
    Public Shared trnConStringForCMS As String = ""
    Public Shared logConStringForCMS As String = ""
    Public Shared empConStringForCMS As String = ""
    Public Shared rstConStringForCMS As String = ""

#End Region

#Region "stripe"
    ''' <summary>
    ''' These are Shared and can be reassigned; tranTypeCreditVoid is "Void", the same text as
    ''' statusVoid.
    ''' </summary>
    Public Shared tranTypeCreditSale As String = "CreditSale"
    Public Shared tranTypeCreditAddTip As String = "CreditAddTip"
    Public Shared tranTypeCreditReturn As String = "CreditReturn"
    Public Shared tranTypeCreditVoid As String = "Void"

    Public Shared tranTypeGiftAddValue As String = "GiftAddValue"
    Public Shared tranTypeGiftRedeem As String = "GiftRedeem"
    Public Shared tranTypeGiftBalance As String = "GiftBalance"

#End Region


#Region "Table Information"
    ''' <summary>
    ''' allDineTable and allTableGloble are separate lists of the same type, and neither is filled
    ''' from the other here.
    ''' </summary>
    Public Shared allDineTable As New List(Of table)
    Public Shared allDineInTableSection As New List(Of tableSection)
    Public Shared allTableStatus As New List(Of tableStatus)
    Public Shared allTableGroupGloble As New List(Of tableGroup)
    Public Shared allTableGloble As New List(Of table)

#End Region

    Public Shared other1DiscountName As New misc
    Public Shared other2DiscountName As New misc
    Public Shared other3DiscountName As New misc
    Public Shared other4DiscountName As New misc

    Public Shared cookingStyteOtherNameP As New misc
    Public Shared cookingStyleRequestNameP As New misc
    Public Shared cookingStyleOnSideNameP As New misc
    Public Shared cookingStyleReplaceNameP As New misc
    Public Shared cookingStyleWellDoneP As New misc
    Public Shared cookingStyleOtherD As New misc

#Region "Delivery"
    Public Shared deliveryFeeP As New misc

#End Region
    Public Shared cookingStyleOnTopNameP As New misc
    Public Shared continueNameP As New misc
    Public Shared listAllReason As New List(Of misc)

    ''' <summary>
    ''' Upper bound 9 gives 10 slots, indices 0 to 9, the same range as the kitchenDisplayKeyPad
    ''' values retrive (0) through recall (9).
    ''' </summary>
    Public Shared allKeyPadKitchenDisplay(9) As Integer
    ''' <summary>
    ''' Same size as allKeyPadKitchenDisplay, so index i in one array lines up with index i in the
    ''' other.
    ''' </summary>
    Public Shared allKeyPadKitchenDisplayName(9) As String

    ''' <summary>
    ''' A single shared text, so the last writer replaces any message that has not yet been read.
    ''' </summary>
    Public Shared globleErrorMessage As String = ""
    Public Shared computerName As String = ""

    ''' <summary>
    ''' Values jump from doCloseOut (9) to doOtherCard (20); no member uses 10 through 19.
    ''' </summary>
    Public Enum userInfoPrevilege
        doRemoveLock = 0
        doCashier = 1
        doMgm = 2
        doViewDailySummary = 3
        doSplit = 4
        doCash = 5
        doGift = 6
        doMiscPayment = 7
        doCreditCard = 8
        doCloseOut = 9
        doOtherCard = 20
        doCreateNewOrder = 21
        doModifyOtherOrder = 22
        doDiscount = 23
        doChangePriceDown = 24
        doVoidOrder = 25
        doOpenCloseOrder = 26
        doBoss = 27
        doViewReport = 28
        doReprint = 29
        doManageEmployee = 30
        doDeleteDish = 31
        doOpenCashDrawer = 32
        doChangeTable = 33
        doBackoffice = 34
        doTipAndServiceCh = 35
        doNotAskReportTip = 36
        doShutOffProgram = 37
        doSystemSetting = 38
        doCombine = 39
    End Enum


    Public Shared floatTableBarID As String = "Float Bar"


    ''' <summary>
    ''' Nothing for a Date is Date.MinValue, so any real time compares as later than this starting
    ''' value.
    ''' </summary>
    Public Shared lastClearOrderSerializeTime As Date = Nothing


    ''' <summary>
    ''' The first three values match typeMerge, but 3 is mergeDishNoDishSizeChange here and
    ''' mergeSubDishPriceToDishPrice there.
    ''' </summary>
    Public Enum typeRequest
        normal = 0
        mergeDish = 1
        mergeDishUseSubDishPrice = 2
        mergeDishNoDishSizeChange = 3
        oneLevel = 4
        subOneLevel = 5
    End Enum


#Region "Pre-Order information"
    ''' <summary>
    ''' Starts as Nothing, so any member call through it throws a NullReferenceException until the
    ''' field is assigned.
    ''' </summary>
    Public Shared globleRewardHostServices As heroWebApiServices = Nothing

#End Region

    ''' <summary>
    ''' Set to the moment shared initialization runs, not to when a menu is loaded.
    ''' </summary>
    Public Shared globleLastLoadMenuTime As Date = Date.Now

#Region "direction and prevent double run program"
    Public Shared strTempPath As String = ""
    ''' <summary>
    ''' Typed as Integer rather than Language, so it accepts any number; it starts at 0, which is
    ''' Language.name1.
    ''' </summary>
    Public Shared defaultLang As Integer = Language.name1
#End Region

    ''' <summary>
    ''' Returns Task(Of Boolean), so a caller has to await the task to read its Boolean result.
    ''' </summary>
    Public Delegate Function addOrderLogDel(ByVal initEmployeeID As String, ByVal initAction As String, ByVal initOrderID As String, ByVal initRemark As String, ByVal initIsAddToLog As Boolean, ByVal initTerminalNo As Integer) As Task(Of Boolean)

    Public Delegate Function displayAlertDelegate(ByVal initTitle As String, ByVal initMessage As String, ByVal initCancel As String) As Task

    ''' <summary>
    ''' Print data is passed as a ready-made byte array, together with either a direct device
    ''' address and port or a remote-printing ID, depending on initIsUseRemotePrinting.
    ''' </summary>
    Public Delegate Function printDataDelegate(ByVal initPrinterName As String, ByVal initConnectionType As String, ByVal initDeviceAddress As String, ByVal initPort As Integer, ByVal initDataInBytes As Byte(), ByVal initIsUseRemotePrinting As Boolean, ByVal initRemotePrintingID As String, ByVal initIsShowErrorMsg As Boolean) As Task

End Class

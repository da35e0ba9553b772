' Carries a wide mix of values between parts of the program: money totals split by payment method,
' by order type and by meal period, stock movement counts, item and order details, discount
' amounts and counts, print routing, selection rules for choices, and display text, plus lists of
' orders and dishes. Every property is a pass-through to one private field with no validation or
' computation, so no total is derived from the others, and whatever fills an instance has to keep
' them consistent. Fields with declared initializers get those values first; the constructor body
' then runs and assigns a further subset.
Option Strict Off
Option Explicit On
Imports System.Collections.Generic
Public Class returnData

    Private nameID As String
    Private description As String
    Private status As String
    Private tip As Double
    ''' <summary>
    ''' Amounts are Double, binary floating point, so a sum of 0.1 and 0.2 comes out as
    ''' 0.30000000000000004, not 0.3; nothing in this class rounds money values.
    ''' </summary>
    Private subtotal As Double
    Private total As Double
    Private tax As Double
    Private count As Integer
    Private time As Date
    Private paidAmount As Double
    Private invoiceNo As Double
    Private paymentType As String
    Private discount As Double
    Private table As String
    Private comment As String
    Private quantity As Double
    Private price As Double
    Private itemID As String
    Private printTime As Date
    Private nameByID As String
    Private orderID As String
    Private orderDishID As String
    Private size As Integer
    Private orderstatus As String
    ''' <summary>
    ''' Three parallel untyped lists; nothing here keeps their lengths equal or ties index i of one
    ''' to index i of another, so code that reads them by a shared index has to add items to all
    ''' three in step. Reads return Object, which Option Strict Off converts implicitly, throwing
    ''' InvalidCastException if an item can't convert to the target type.
    ''' </summary>
    Private dishPrice As New ArrayList
    Private dishQt As New ArrayList
    Private dishSize As New ArrayList
    Private dishName1 As String = ""
    Private dishName2 As String = ""
    ''' <summary>
    ''' Starts at -1 rather than 0, so a fresh instance doesn't compare equal to a zero code;
    ''' onTopIndex, printToWhere, totalNoAssignDriver and terminalNo follow the same pattern, and
    ''' size is set to -1 in the constructor.
    ''' </summary>
    Private type As Integer = -1
    Private guestNo As Integer = 0
    Private vipDiscount As Double = 0
    Private coupon As Double = 0
    ''' <summary>
    ''' Nothing assigned to a Date is DateTime.MinValue, so every Date field here always holds a
    ''' real value, and the unset state is that minimum rather than null.
    ''' </summary>
    Private checkInTime As Date = Nothing
    Private modifyOrderTime As Date = Nothing
    Private modifyOrderBy As String = ""
    Private orderType As String = ""
    Private cash As Double = 0
    Private amex As Double = 0
    Private visa As Double = 0
    Private masterCard As Double = 0
    Private discover As Double = 0
    Private otherCreditCard As Double = 0
    Private misc As Double = 0
    Private strDate As String = ""
    Private giftCard As Double = 0
    Private deliveryTotal As Double = 0
    Private stayTotal As Double = 0
    Private toGoTotal As Double = 0
    Private pickUpTotal As Double = 0
    Private dineInTotal As Double = 0
    Private barTotal As Double = 0
    Private itemDiscount As Double = 0
    Private foodTypeID As String = ""
    Private onTopIndex As Double = -1
    ''' <summary>
    ''' Each instance builds its own empty ArrayList and its own orderDish here, so two returnData
    ''' objects share these only if a setter hands one of them the other's reference.
    ''' </summary>
    Private dishList As New ArrayList
    Private singleDish As New orderDish
    Private isSelect As Boolean = False
    Private paymentTypeID As String = ""
    Private splitStatus As Integer = 0
    Private inStock As Double = 0
    Private reCall As Double = 0
    ''' <summary>
    ''' The only numeric field with neither an initializer nor a constructor assignment; it still
    ''' starts at 0, the language default for Double.
    ''' </summary>
    Private lastRemain As Double
    Private import As Double = 0
    Private sale As Double = 0
    Private void As Double = 0
    Private remain As Double = 0
    Private initialOrderBy As String = ""
    Private lastName As String = ""
    Private firstName As String = ""
    Private name1 As String = ""
    Private check As Double = 0
    Private debit As Double = 0
    Private complimentary As Double = 0
    Private RA As String = ""
    Private RB As String = ""
    Private ID As String = ""
    Private deliveryFee As Double = 0
    Private misc2 As Double = 0
    Private misc3 As Double = 0
    Private assignDeliveryEmpID As String = ""
    Private miscCharge As Double = 0
    Private roundOffMoney As Double = 0
    Private purchaseAmount As Double = 0
    Private langaugage As Integer = 0
    Private isPrint As Boolean = False
    ''' <summary>
    ''' The two lists and the printerInfo are created per instance; their getters return the live
    ''' objects, so adding to vListOrder changes this instance's list, and the setters replace the
    ''' reference, which can leave two instances holding one list.
    ''' </summary>
    Private listOrder As New List(Of order)
    Private listOrderDish As New List(Of orderDish)
    Private printerInfo As New printerInfo
    Private percentageRate As Double = 0
    Private printToWhere As Integer = -1

    Private tipRate As Double = 0
    Private totalTipRate As Double = 0
    Private discountCount As Integer = 0
    Private vipDiscountCount As Integer = 0
    Private itemDiscountCount As Integer = 0
    Private couponCount As Integer = 0
    Private childrenGuestNo As Double = 0
    Private action As String = ""
    Private totalNoAssignDriver As Integer = -1
    Private storeID As String = ""
    Private terminalNo As Integer = -1
    Private lastUpdateTime As Date = Nothing
    Private misc4 As Double = 0
    Private misc5 As Double = 0
    Private misc6 As Double = 0
    Private misc7 As Double = 0
    Private misc8 As Double = 0
    Private misc9 As Double = 0
    Private weChatPay As Double = 0
    Private aliPay As Double = 0
    Private isRequireSelection As Boolean = False
    Private isMultiSelection As Boolean = False
    Private limitedQty As Integer = 0
    Private index As Integer = 0
    Private isDisplayAllSelection As Boolean = False
    Private errorIndex As Integer = 0
    Private surcharge As Double = 0

    ''' <summary>
    ''' isOpen is a plain flag, not computed from startTime and stopTime, so setting the times
    ''' leaves it unchanged.
    ''' </summary>
    Private startTime As Date = Nothing
    Private stopTime As Date = Nothing
    Private isOpen As Boolean = False
    Private msg As String = ""
    ''' <summary>
    ''' A text form of the guest count held apart from guestNo; the two are not synchronized, so
    ''' setting one leaves the other as it was.
    ''' </summary>
    Private strGuestNo As String = ""
    Private color As String = ""

    Private doNotAllowMultiQuantitySelection As Boolean = False

    Private lunchTotal As Double = 0
    Private dinnerTotal As Double = 0
    Private breakFastTotal As Double = 0


    ''' <summary>
    ''' Runs after the field initializers, so these assignments are the final starting values for
    ''' the fields they name. The String fields declared without an initializer, such as nameID,
    ''' table and orderID, would otherwise start as Nothing; here they become empty strings. ID
    ''' already had an initializer and is assigned the same empty string again. Fields not listed
    ''' keep their declared values.
    ''' </summary>
    Sub New()
        invoiceNo = 0
        nameID = ""
        description = ""
        status = ""
        tip = 0
        subtotal = 0
        total = 0
        tax = 0
        count = 0
        time = Nothing
        paidAmount = 0
        paymentType = ""
        discount = 0
        table = ""
        comment = ""
        quantity = 0
        price = 0
        itemID = ""
        printTime = Nothing
        nameByID = ""
        orderID = ""
        orderDishID = ""
        ' size has no initializer, so this is where it gets -1 instead of the language default of
        ' 0; vSize returns -1 until a caller sets it.
        size = -1
        orderstatus = ""
        ID = ""
    End Sub

    ''' <summary>
    ''' The meal-period totals, like the order-type totals, are stored independently; nothing here
    ''' makes them add up to vTotal or vSubtotal.
    ''' </summary>
    Public Property vLunchTotal() As Double
        Get
            Return lunchTotal
        End Get
        Set(ByVal Value As Double)
            lunchTotal = Value
        End Set
    End Property
    Public Property vDinnerTotal() As Double
        Get
            Return dinnerTotal
        End Get
        Set(ByVal Value As Double)
            dinnerTotal = Value
        End Set
    End Property
    Public Property vBreakFastTotal() As Double
        Get
            Return breakFastTotal
        End Get
        Set(ByVal Value As Double)
            breakFastTotal = Value
        End Set
    End Property

    Public Property vDoNotAllowMultiQuantitySelection() As Boolean
        Get
            Return doNotAllowMultiQuantitySelection
        End Get
        Set(ByVal Value As Boolean)
            doNotAllowMultiQuantitySelection = Value
        End Set
    End Property
    Public Property vColor() As String
        Get
            Return color
        End Get
        Set(ByVal Value As String)
            color = Value
        End Set
    End Property

    Public Property vStrGuestNo() As String
        Get
            Return strGuestNo
        End Get
        Set(ByVal Value As String)
            strGuestNo = Value
        End Set
    End Property

    Public Property vStartTime() As Date
        Get
            Return startTime
        End Get
        Set(ByVal Value As Date)
            startTime = Value
        End Set
    End Property

    Public Property vStopTime() As Date
        Get
            Return stopTime
        End Get
        Set(ByVal Value As Date)
            stopTime = Value
        End Set
    End Property

    Public Property vIsOpen() As Boolean
        Get
            Return isOpen
        End Get
        Set(ByVal Value As Boolean)
            isOpen = Value
        End Set
    End Property
    Public Property vMsg() As String
        Get
            Return msg
        End Get
        Set(ByVal Value As String)
            msg = Value
        End Set
    End Property

    ''' <summary>
    ''' Stored as given; vTotal does not include it unless the caller has already added it in.
    ''' </summary>
    Public Property vSurcharge() As Double
        Get
            Return surcharge
        End Get
        Set(ByVal Value As Double)
            surcharge = Value
        End Set
    End Property
    Public Property vErrorIndex() As Integer
        Get
            Return errorIndex
        End Get
        Set(ByVal Value As Integer)
            errorIndex = Value
        End Set
    End Property
    Public Property vIsDisplayAllSelection() As Boolean
        Get
            Return isDisplayAllSelection
        End Get
        Set(ByVal Value As Boolean)
            isDisplayAllSelection = Value
        End Set
    End Property
    Public Property vIndex() As Integer
        Get
            Return index
        End Get
        Set(ByVal Value As Integer)
            index = Value
        End Set
    End Property
    Public Property vLimitedQty() As Integer
        Get
            Return limitedQty
        End Get
        Set(ByVal Value As Integer)
            limitedQty = Value
        End Set
    End Property
    Public Property vIsMultiSelection() As Boolean
        Get
            Return isMultiSelection
        End Get
        Set(ByVal Value As Boolean)
            isMultiSelection = Value
        End Set
    End Property
    Public Property vIsRequireSelection() As Boolean
        Get
            Return isRequireSelection
        End Get
        Set(ByVal Value As Boolean)
            isRequireSelection = Value
        End Set
    End Property
    ''' <summary>
    ''' The numbered misc amounts are separate Doubles; nothing here sums them or relates them to
    ''' vMisc or vMiscCharge.
    ''' </summary>
    Public Property vMisc4() As Double
        Get
            Return misc4
        End Get
        Set(ByVal Value As Double)
            misc4 = Value
        End Set
    End Property
    Public Property vMisc5() As Double
        Get
            Return misc5
        End Get
        Set(ByVal Value As Double)
            misc5 = Value
        End Set
    End Property
    Public Property vMisc6() As Double
        Get
            Return misc6
        End Get
        Set(ByVal Value As Double)
            misc6 = Value
        End Set
    End Property
    Public Property vMisc7() As Double
        Get
            Return misc7
        End Get
        Set(ByVal Value As Double)
            misc7 = Value
        End Set
    End Property
    Public Property vMisc8() As Double
        Get
            Return misc8
        End Get
        Set(ByVal Value As Double)
            misc8 = Value
        End Set
    End Property
    Public Property vMisc9() As Double
        Get
            Return misc9
        End Get
        Set(ByVal Value As Double)
            misc9 = Value
        End Set
    End Property
    Public Property vWeChatPay() As Double
        Get
            Return weChatPay
        End Get
        Set(ByVal Value As Double)
            weChatPay = Value
        End Set
    End Property
    Public Property vAliPay() As Double
        Get
            Return aliPay
        End Get
        Set(ByVal Value As Double)
            aliPay = Value
        End Set
    End Property
    Public Property vStoreID() As String
        Get
            Return storeID
        End Get
        Set(ByVal Value As String)
            storeID = Value
        End Set
    End Property
    ''' <summary>
    ''' Returns -1 until set, so a caller can tell an unassigned terminal from terminal 0.
    ''' </summary>
    Public Property vTerminalNo() As Integer
        Get
            Return terminalNo
        End Get
        Set(ByVal Value As Integer)
            terminalNo = Value
        End Set
    End Property
    Public Property vLastUpdateTime() As Date
        Get
            Return lastUpdateTime
        End Get
        Set(ByVal Value As Date)
            lastUpdateTime = Value
        End Set
    End Property
    ''' <summary>
    ''' Returns -1 until set, unlike the other counts here, which start at 0.
    ''' </summary>
    Public Property vTotalNoAssignDriver() As Integer
        Get
            Return totalNoAssignDriver
        End Get
        Set(ByVal Value As Integer)
            totalNoAssignDriver = Value
        End Set
    End Property
    Public Property vAction() As String
        Get
            Return action
        End Get
        Set(ByVal Value As String)
            action = Value
        End Set
    End Property
    Public Property vChildrenGuestNo() As Double
        Get
            Return childrenGuestNo
        End Get
        Set(ByVal Value As Double)
            childrenGuestNo = Value
        End Set
    End Property
    ''' <summary>
    ''' The counts are Integers kept apart from the matching Double amounts (vDiscount,
    ''' vVipDiscount, vItemDiscount, vCoupon); setting an amount does not change its count, and a
    ''' count of 0 with a non-zero amount is not rejected.
    ''' </summary>
    Public Property vDiscountCount() As Integer
        Get
            Return discountCount
        End Get
        Set(ByVal Value As Integer)
            discountCount = Value
        End Set
    End Property
    Public Property vVipDiscountCount() As Integer
        Get
            Return vipDiscountCount
        End Get
        Set(ByVal Value As Integer)
            vipDiscountCount = Value
        End Set
    End Property
    Public Property vItemDiscountCount() As Integer
        Get
            Return itemDiscountCount
        End Get
        Set(ByVal Value As Integer)
            itemDiscountCount = Value
        End Set
    End Property
    Public Property vCouponCount() As Integer
        Get
            Return couponCount
        End Get
        Set(ByVal Value As Integer)
            couponCount = Value
        End Set
    End Property
    ''' <summary>
    ''' Both rates are stored as given with no scaling; this class doesn't apply either one to vTip
    ''' or vTotal.
    ''' </summary>
    Public Property vTotalTipRate() As Double
        Get
            Return totalTipRate
        End Get
        Set(ByVal Value As Double)
            totalTipRate = Value
        End Set
    End Property
    Public Property vTipRate() As Double
        Get
            Return tipRate
        End Get
        Set(ByVal Value As Double)
            tipRate = Value
        End Set
    End Property
    ''' <summary>
    ''' Returns -1 until set.
    ''' </summary>
    Public Property vPrintToWhere() As Integer
        Get
            Return printToWhere
        End Get
        Set(ByVal Value As Integer)
            printToWhere = Value
        End Set
    End Property
    ''' <summary>
    ''' Stored as given; nothing here fixes whether 15 or 0.15 is meant, so the producer and the
    ''' consumer have to agree on the scale.
    ''' </summary>
    Public Property vPercentageRate() As Double
        Get
            Return percentageRate
        End Get
        Set(ByVal Value As Double)
            percentageRate = Value
        End Set
    End Property
    ''' <summary>
    ''' Returns the live list rather than a copy, so a caller that adds or removes dishes through it
    ''' changes this instance directly.
    ''' </summary>
    Public Property vListOrderDish() As List(Of orderDish)
        Get
            Return listOrderDish
        End Get
        Set(ByVal Value As List(Of orderDish))
            listOrderDish = Value
        End Set
    End Property
    ''' <summary>
    ''' Returns the printerInfo created with the instance unless a setter has replaced it, so
    ''' changes made through the returned object stay with this record.
    ''' </summary>
    Public Property vPrinterInfo() As printerInfo
        Get
            Return printerInfo
        End Get
        Set(ByVal Value As printerInfo)
            printerInfo = Value
        End Set
    End Property
    Public Property vListOrder() As List(Of order)
        Get
            Return listOrder
        End Get
        Set(ByVal Value As List(Of order))
            listOrder = Value
        End Set
    End Property
    Public Property vLangaugage() As Integer
        Get
            Return langaugage
        End Get
        Set(ByVal Value As Integer)
            langaugage = Value
        End Set
    End Property
    Public Property vIsPrint() As Boolean
        Get
            Return isPrint
        End Get
        Set(ByVal Value As Boolean)
            isPrint = Value
        End Set
    End Property
    Public Property vPurchaseAmount() As Double
        Get
            Return purchaseAmount
        End Get
        Set(ByVal Value As Double)
            purchaseAmount = Value
        End Set
    End Property
    Public Property vRoundOffMoney() As Double
        Get
            Return roundOffMoney
        End Get
        Set(ByVal Value As Double)
            roundOffMoney = Value
        End Set
    End Property
    Public Property vMiscCharge() As Double
        Get
            Return miscCharge
        End Get
        Set(ByVal Value As Double)
            miscCharge = Value
        End Set
    End Property
    Public Property vAssignDeliveryEmpID() As String
        Get
            Return assignDeliveryEmpID
        End Get
        Set(ByVal Value As String)
            assignDeliveryEmpID = Value
        End Set
    End Property
    Public Property vMisc2() As Double
        Get
            Return misc2
        End Get
        Set(ByVal Value As Double)
            misc2 = Value
        End Set
    End Property
    Public Property vMisc3() As Double
        Get
            Return misc3
        End Get
        Set(ByVal Value As Double)
            misc3 = Value
        End Set
    End Property
    Public Property vDeliveryFee() As Double
        Get
            Return deliveryFee
        End Get
        Set(ByVal Value As Double)
            deliveryFee = Value
        End Set
    End Property
    ''' <summary>
    ''' The constructor assigns this the same empty string the declaration already gives it.
    ''' </summary>
    Public Property vID() As String
        Get
            Return ID
        End Get
        Set(ByVal Value As String)
            ID = Value
        End Set
    End Property

    Public Property vRB() As String
        Get
            Return RB
        End Get
        Set(ByVal Value As String)
            RB = Value
        End Set
    End Property

    Public Property vRA() As String
        Get
            Return RA
        End Get
        Set(ByVal Value As String)
            RA = Value
        End Set
    End Property
    Public Property vComplimentary() As Double
        Get
            Return complimentary
        End Get
        Set(ByVal Value As Double)
            complimentary = Value
        End Set
    End Property
    Public Property vDebit() As Double
        Get
            Return debit
        End Get
        Set(ByVal Value As Double)
            debit = Value
        End Set
    End Property
    Public Property vCheck() As Double
        Get
            Return check
        End Get
        Set(ByVal Value As Double)
            check = Value
        End Set
    End Property
    Public Property vName1() As String
        Get
            Return name1
        End Get
        Set(ByVal Value As String)
            name1 = Value
        End Set
    End Property
    Public Property vFirstName() As String
        Get
            Return firstName
        End Get
        Set(ByVal Value As String)
            firstName = Value
        End Set
    End Property
    Public Property vLastName() As String
        Get
            Return lastName
        End Get
        Set(ByVal Value As String)
            lastName = Value
        End Set
    End Property
    Public Property vInitialOrderBy() As String
        Get
            Return initialOrderBy
        End Get
        Set(ByVal Value As String)
            initialOrderBy = Value
        End Set
    End Property
    Public Property vRemain() As Double
        Get
            Return remain
        End Get
        Set(ByVal Value As Double)
            remain = Value
        End Set
    End Property
    ''' <summary>
    ''' The stock fields (in stock, recall, last remain, import, sale, void, remain) are stored
    ''' independently; nothing here computes remain from the others, so a caller that needs a
    ''' balance has to compute it and store it.
    ''' </summary>
    Public Property vVoid() As Double
        Get
            Return void
        End Get
        Set(ByVal Value As Double)
            void = Value
        End Set
    End Property
    Public Property vSale() As Double
        Get
            Return sale
        End Get
        Set(ByVal Value As Double)
            sale = Value
        End Set
    End Property
    Public Property vImport() As Double
        Get
            Return import
        End Get
        Set(ByVal Value As Double)
            import = Value
        End Set
    End Property
    Public Property vLastRemain() As Double
        Get
            Return lastRemain
        End Get
        Set(ByVal Value As Double)
            lastRemain = Value
        End Set
    End Property
    Public Property vRecall() As Double
        Get
            Return reCall
        End Get
        Set(ByVal Value As Double)
            reCall = Value
        End Set
    End Property
    Public Property vInStock() As Double
        Get
            Return inStock
        End Get
        Set(ByVal Value As Double)
            inStock = Value
        End Set
    End Property
    Public Property vSplitStatus() As Integer
        Get
            Return splitStatus
        End Get
        Set(ByVal Value As Integer)
            splitStatus = Value
        End Set
    End Property
    Public Property vPaymentTypeID() As String
        Get
            Return paymentTypeID
        End Get
        Set(ByVal Value As String)
            paymentTypeID = Value
        End Set
    End Property
    Public Property vIsSelect() As Boolean
        Get
            Return isSelect
        End Get
        Set(ByVal Value As Boolean)
            isSelect = Value
        End Set
    End Property
    ''' <summary>
    ''' Returns the orderDish created with the instance unless replaced, so two reads hand back the
    ''' same object.
    ''' </summary>
    Public Property vSingleDish() As orderDish
        Get
            Return singleDish
        End Get
        Set(ByVal Value As orderDish)
            singleDish = Value
        End Set
    End Property
    ''' <summary>
    ''' Untyped list: items come back as Object, and nothing here restricts what is added.
    ''' </summary>
    Public Property vDishList() As ArrayList
        Get
            Return dishList
        End Get
        Set(ByVal Value As ArrayList)
            dishList = Value
        End Set
    End Property
    ''' <summary>
    ''' A Double with -1 as its starting value; vOnTopIndex returns -1 until set.
    ''' </summary>
    Public Property vOnTopIndex() As Double
        Get
            Return onTopIndex
        End Get
        Set(ByVal Value As Double)
            onTopIndex = Value
        End Set
    End Property
    Public Property vFoodTypeId() As String
        Get
            Return foodTypeID
        End Get
        Set(ByVal Value As String)
            foodTypeID = Value
        End Set
    End Property
    Public Property vItemDiscount() As Double
        Get
            Return itemDiscount
        End Get
        Set(ByVal Value As Double)
            itemDiscount = Value
        End Set
    End Property
    Public Property vBartotal() As Double
        Get
            Return barTotal
        End Get
        Set(ByVal Value As Double)
            barTotal = Value
        End Set
    End Property
    Public Property vDineInTotal() As Double
        Get
            Return dineInTotal
        End Get
        Set(ByVal Value As Double)
            dineInTotal = Value
        End Set
    End Property
    Public Property vPickUptotal() As Double
        Get
            Return pickUpTotal
        End Get
        Set(ByVal Value As Double)
            pickUpTotal = Value
        End Set
    End Property
    Public Property vToGoTotal() As Double
        Get
            Return toGoTotal
        End Get
        Set(ByVal Value As Double)
            toGoTotal = Value
        End Set
    End Property
    ''' <summary>
    ''' The order-type totals are independent fields; their sum is not checked against vTotal here.
    ''' </summary>
    Public Property vStayTotal() As Double
        Get
            Return stayTotal
        End Get
        Set(ByVal Value As Double)
            stayTotal = Value
        End Set
    End Property
    Public Property vDeliveryTotal() As Double
        Get
            Return deliveryTotal
        End Get
        Set(ByVal Value As Double)
            deliveryTotal = Value
        End Set
    End Property
    Public Property vGiftCard() As Double
        Get
            Return giftCard
        End Get
        Set(ByVal Value As Double)
            giftCard = Value
        End Set
    End Property
    Public Property vOtherCreditCard() As Double
        Get
            Return otherCreditCard
        End Get
        Set(ByVal Value As Double)
            otherCreditCard = Value
        End Set
    End Property
    ''' <summary>
    ''' Text held apart from the Date fields; nothing here parses it into a Date or formats a Date
    ''' into it.
    ''' </summary>
    Public Property vStrDate() As String
        Get
            Return strDate
        End Get
        Set(ByVal Value As String)
            strDate = Value
        End Set
    End Property
    Public Property vMisc() As Double
        Get
            Return misc
        End Get
        Set(ByVal Value As Double)
            misc = Value
        End Set
    End Property
    Public Property vDiscover() As Double
        Get
            Return discover
        End Get
        Set(ByVal Value As Double)
            discover = Value
        End Set
    End Property
    Public Property vMasterCard() As Double
        Get
            Return masterCard
        End Get
        Set(ByVal Value As Double)
            masterCard = Value
        End Set
    End Property
    ''' <summary>
    ''' Cash and the other tender amounts (cards, gift card, check, debit, WeChat Pay, Alipay) are
    ''' independent Doubles; their sum is not checked against vPaidAmount or vTotal.
    ''' </summary>
    Public Property vCash() As Double
        Get
            Return cash
        End Get
        Set(ByVal Value As Double)
            cash = Value
        End Set
    End Property
    Public Property vAmex() As Double
        Get
            Return amex
        End Get
        Set(ByVal Value As Double)
            amex = Value
        End Set
    End Property
    Public Property vVisa() As Double
        Get
            Return visa
        End Get
        Set(ByVal Value As Double)
            visa = Value
        End Set
    End Property
    Public Property vOrderType() As String
        Get
            Return orderType
        End Get
        Set(ByVal Value As String)
            orderType = Value
        End Set
    End Property
    Public Property vModifyOrderBy() As String
        Get
            Return modifyOrderBy
        End Get
        Set(ByVal Value As String)
            modifyOrderBy = Value
        End Set
    End Property
    Public Property vModifyOrderTime() As Date
        Get
            Return modifyOrderTime
        End Get
        Set(ByVal Value As Date)
            modifyOrderTime = Value
        End Set
    End Property
    Public Property vCheckInTime() As Date
        Get
            Return checkInTime
        End Get
        Set(ByVal Value As Date)
            checkInTime = Value
        End Set
    End Property

    Public Property vVipDiscount() As Double
        Get
            Return vipDiscount
        End Get
        Set(ByVal Value As Double)
            vipDiscount = Value
        End Set
    End Property

    Public Property vCoupon() As Double
        Get
            Return coupon
        End Get
        Set(ByVal Value As Double)
            coupon = Value
        End Set
    End Property

    ''' <summary>
    ''' Returns -1 until set.
    ''' </summary>
    Public Property vType() As Integer
        Get
            Return type
        End Get
        Set(ByVal Value As Integer)
            type = Value
        End Set
    End Property

    ''' <summary>
    ''' Integer, unlike reservation's Double guest count; under Option Strict Off a Double assigned
    ''' here is rounded half to even, so 3.5 becomes 4 and 2.5 becomes 2, and a value outside the
    ''' Integer range throws OverflowException.
    ''' </summary>
    Public Property vGuestNo() As Integer
        Get
            Return guestNo
        End Get
        Set(ByVal Value As Integer)
            guestNo = Value
        End Set
    End Property

    ''' <summary>
    ''' Replacing this list does not replace vDishQt or vDishSize, so after a swap the three lists
    ''' can differ in length.
    ''' </summary>
    Public Property vDishPrice() As ArrayList
        Get
            Return dishPrice
        End Get
        Set(ByVal Value As ArrayList)
            dishPrice = Value
        End Set
    End Property

    Public Property vDishSize() As ArrayList
        Get
            Return dishSize
        End Get
        Set(ByVal Value As ArrayList)
            dishSize = Value
        End Set
    End Property

    Public Property vDishQt() As ArrayList
        Get
            Return dishQt
        End Get
        Set(ByVal Value As ArrayList)
            dishQt = Value
        End Set
    End Property

    Public Property vDishName2() As String
        Get
            Return dishName2
        End Get
        Set(ByVal Value As String)
            dishName2 = Value
        End Set
    End Property

    Public Property vDishName1() As String
        Get
            Return dishName1
        End Get
        Set(ByVal Value As String)
            dishName1 = Value
        End Set
    End Property

    ''' <summary>
    ''' A separate field from vStatus; setting one does not change the other.
    ''' </summary>
    Public Property vOrderstatus() As String
        Get
            Return orderstatus
        End Get
        Set(ByVal Value As String)
            orderstatus = Value
        End Set
    End Property

    Public Property vSize() As Integer
        Get
            Return size
        End Get
        Set(ByVal Value As Integer)
            size = Value
        End Set
    End Property

    Public Property vOrderDishID() As String
        Get
            Return orderDishID
        End Get
        Set(ByVal Value As String)
            orderDishID = Value
        End Set
    End Property

    Public Property vOrderID() As String
        Get
            Return orderID
        End Get
        Set(ByVal Value As String)
            orderID = Value
        End Set
    End Property

    Public Property vNameByID() As String
        Get
            Return nameByID
        End Get
        Set(ByVal Value As String)
            nameByID = Value
        End Set
    End Property

    Public Property vPrintTime() As Date
        Get
            Return printTime
        End Get
        Set(ByVal Value As Date)
            printTime = Value
        End Set
    End Property

    Public Property vItemID() As String
        Get
            Return itemID
        End Get
        Set(ByVal Value As String)
            itemID = Value
        End Set
    End Property

    Public Property vPrice() As Double
        Get
            Return price
        End Get
        Set(ByVal Value As Double)
            price = Value
        End Set
    End Property

    Public Property vQuantity() As Double
        Get
            Return quantity
        End Get
        Set(ByVal Value As Double)
            quantity = Value
        End Set
    End Property

    Public Property vComment() As String
        Get
            Return comment
        End Get
        Set(ByVal Value As String)
            comment = Value
        End Set
    End Property

    Public Property vTable() As String
        Get
            Return table
        End Get
        Set(ByVal Value As String)
            table = Value
        End Set
    End Property

    Public Property vDiscount() As Double
        Get
            Return discount
        End Get
        Set(ByVal Value As Double)
            discount = Value
        End Set
    End Property

    Public Property vPaymentType() As String
        Get
            Return paymentType
        End Get
        Set(ByVal Value As String)
            paymentType = Value
        End Set
    End Property

    ''' <summary>
    ''' The invoice number is held as a Double; whole numbers up to 2^53 (9,007,199,254,740,992) are
    ''' exact, and beyond that neighbouring integers can no longer be told apart.
    ''' </summary>
    Public Property vInvoiceNo() As Double
        Get
            Return invoiceNo
        End Get
        Set(ByVal Value As Double)
            invoiceNo = Value
        End Set
    End Property

    Public Property vPaidAmount() As Double
        Get
            Return paidAmount
        End Get
        Set(ByVal Value As Double)
            paidAmount = Value
        End Set
    End Property

    Public Property vNameID() As String
        Get
            Return nameID
        End Get
        Set(ByVal Value As String)
            nameID = Value
        End Set
    End Property

    Public Property vDescription() As String
        Get
            Return description
        End Get
        Set(ByVal Value As String)
            description = Value
        End Set
    End Property

    Public Property vStatus() As String
        Get
            Return status
        End Get
        Set(ByVal Value As String)
            status = Value
        End Set
    End Property

    Public Property vTip() As Double
        Get
            Return tip
        End Get
        Set(ByVal Value As Double)
            tip = Value
        End Set
    End Property

    Public Property vSubtotal() As Double
        Get
            Return subtotal
        End Get
        Set(ByVal Value As Double)
            subtotal = Value
        End Set
    End Property

    Public Property vTotal() As Double
        Get
            Return total
        End Get
        Set(ByVal Value As Double)
            total = Value
        End Set
    End Property

    Public Property vTax() As Double
        Get
            Return tax
        End Get
        Set(ByVal Value As Double)
            tax = Value
        End Set
    End Property

    Public Property vCount() As Integer
        Get
            Return count
        End Get
        Set(ByVal Value As Integer)
            count = Value
        End Set
    End Property

    ''' <summary>
    ''' Returns DateTime.MinValue until set, because the constructor assigns Nothing to a Date.
    ''' </summary>
    Public Property vTime() As Date
        Get
            Return time
        End Get
        Set(ByVal Value As Date)
            time = Value
        End Set
    End Property

End Class

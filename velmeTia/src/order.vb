''' <summary>
''' Holds one restaurant order: header fields, dish lines with their subdishes, payment and delivery
''' data, and xmlNote, an XML string where many extra flags live behind paired get/set methods.
''' calculateOrder is the central routine. It rebuilds preferred-account discounts, walks every dish
''' and subdish to get the subtotal, item discounts and a weighted tax rate, then chains discount,
''' coupon, VIP discount, tip, misc charge, delivery fee, tax, surcharge and penny rounding into
''' total and change. Editing methods change the lists or xmlNote, but apart from
''' cancelReedemPointsForReward they do not recalculate, so callers must run calculateOrder
''' afterwards.
''' </summary>
Public Class order
    Private orderID As String
    Private storeID As String
    Private terminalNo As Integer
    Private customerID As String
    Private customerFName As String
    Private customerLName As String
    Private invoiceNo As Double
    Private guestNo As Integer
    Private tables As String
    Private checkInTime As DateTime
    Private checkOutTime As DateTime
    Private initialOrderBy As String
    Private initialOrderTime As DateTime
    Private modifyOrderBy As String
    Private modifyOrderTime As DateTime
    Private deleteOrderBy As String
    Private deleteOrderTime As DateTime
    Private invoiceOrderBy As String
    Private invoiceOrderTime As DateTime
    Private orderStatus As String
    Private orderType As String
    Private tax As Double
    Private taxRate As Double
    Private discount As Double
    Private discountRate As Double
    Private tip As Double
    Private tipRate As Double
    Private subTotal As Double
    Private total As Double
    Private changeAmount As Double
    Private paidAmount As Double
    Private paymentType As String
    Private paymentTypeID As String
    Private remark As String
    ''' <summary>
    ''' Top-level order lines. calculateOrder, the selection helpers and the move and remove methods
    ''' all work on this list in its stored order. Child dishes added as parts of a parent live here
    ''' too, marked by isSubDish and linked through getParentOrderDishID.
    ''' </summary>
    Private dish As List(Of orderDish) = New List(Of orderDish)
    ''' <summary>
    ''' Receives dishes taken out by removeItemFromOrder and deleteDishAsSubDish. They are marked
    ''' Deleted and kept here rather than discarded.
    ''' </summary>
    Private deletedDish As List(Of orderDish) = New List(Of orderDish)
    ''' <summary>
    ''' Receives preferred-account discount subdishes removed by the discount setters, marked
    ''' Deleted.
    ''' </summary>
    Private deletedSubDish As List(Of orderSubDish) = New List(Of orderSubDish)
    Private customerInfo As customerInfo
    Private currentOpenTime As DateTime = DateTime.MinValue
    Private deliveryFee As Double
    Private splitAmount As Double
    Private splitOrderID As String
    Private splitStatus As Integer
    Private gratuity As Double
    Private isAutoSent As Boolean
    Private isDiscountByPercent As Boolean
    Private isTipByPercent As Boolean
    Private autoSendTime As DateTime
    Private lastUpdateTime As DateTime
    Private lastAddDishTime As DateTime
    Private printNumReceipt As Integer
    Private printNumTakeout As Integer
    Private printNumKitchen As Integer
    Private ticketNo As Double 'delivery
    Private assignDeliveryEmpID As String
    Private miniDeliveryMoney As Double
    Private deliveryChargeFee As Double
    Private isAutoTip As Boolean
    Private numberOfGuestForAutoTip As Integer
    Private autoTipRate As Double
    Private isNoTax As Boolean
    Private coupon As Double
    Private couponRate As Double
    Private couponID As String
    Private rewardID As String
    Private isAutoSendByDish As Boolean
    Private xmlCategory As String
    Private isCouponByPercent As Boolean
    Private discountID As String
    Private vipID As String
    Private vipDiscount As Double
    Private vipDiscountRate As Double
    Private isVipByPercentage As Boolean
    Private authCode As String
    Private errorMsg As String
    Private asOfDay As String
    Private asOfTime As String
    Private tableGroup As String
    Private taxID As String
    Private taxRateIfRequestTaxForBar As Double
    ''' <summary>
    ''' Signed difference between the penny-rounded total and the unrounded total, set on each
    ''' calculateOrder; 0 when rounding is off.
    ''' </summary>
    Private roundOffMoney As Double
    Private isRequestTaxIfOrderFoodInBar As Boolean
    Private kitchenDisplayStatus As Integer = 0
    Private originalOrderID As String = ""
    Private isRoundOffAmount As Boolean = False
    Private isAutoMiscCharge As Boolean = False
    Private numberOfGuestForAutoMiscCharge As Integer = 0
    Private autoMiscChargeRate As Double = 0
    Private doNotIncludeTaxforMisCharge As Boolean = False
    Private miscCharge As Double = 0
    Private miscChargeRate As Double = 0
    Private isMiscChargeByPercent As Boolean = False
    Private typeOrder As Integer = 0
    Private isPayByWebOrder As Boolean = False
    Private webOrderInvoiceNo As Double = 0
    ''' <summary>
    ''' Tag-based store for the settings read and written by the get/set pairs below through
    ''' posCommonApi. Each pair shares one tag name, so renaming a tag in one member and not its
    ''' partner loses the value. calculateOrder reads several of these tags (tip and misc tax
    ''' inclusion, surcharge options, liquor pricing, rounding method) and writes
    ''' isContainReturnItem.
    ''' </summary>
    Private xmlNote As String = ""
    Private webOrderXmlNote As String = ""
    Private doNotIncludedTaxForDeliveryFee As Boolean = False
    Private depositAmount As Double = 0
    Private isClosedOrder As Boolean = False
    Private serializeOrder As String = ""
    Private secondInitialOrderBy As String = ""
    Private preRewardPoint As Double = 0
    ''' <summary>
    ''' Price-weighted average of the line tax rates, written by calculateOrder even when the order
    ''' is not taxed.
    ''' </summary>
    Private averageTaxRate As Double = 0
    Private isAllDiscountAfterTax As Boolean = False
    ''' <summary>
    ''' Sum of the absolute prices of discount subdishes across all dishes, rebuilt on each
    ''' calculateOrder.
    ''' </summary>
    Private totalItemDiscount As Double = 0
    Private isAfterTaxCouponDisc As Boolean = False
    ''' <summary>
    ''' Amount before order-level discounts, rebuilt by calculateOrder in two stages: subtotal plus
    ''' item discounts first, and charges added after tax is known.
    ''' </summary>
    Private originalTotal As Double = 0
    Private useOriginalTotalCalculateTip As Boolean = False
    ''' <summary>
    ''' Discount, coupon, VIP discount and item discounts summed by calculateOrder.
    ''' </summary>
    Private totalOrderDiscount As Double = 0
    Private sychroTime As DateTime = DateTime.MinValue
    Private hostStatus As Integer = 0 '26.09.2019
    Private hostByID As String = "" '26.09.2019
    Private childrenGuestNo As Double = 0 '21.11.2019
    Private deliveryDepartTime As DateTime = DateTime.MinValue '4022020
    Private deliveryArrivedTime As DateTime = DateTime.MinValue '4022020
    Private deliveryStatus As Integer = 0 '9012019
    Private closedOutID As String = "" '22 July 2021
    Private isClosedOut As Boolean = False '22 July 2021
    Private isClearForTable As Boolean = False '5 Aug 2021
    Private surcharge As Double = 0
    Private strSurcharge As String = ""
    ''' <summary>
    ''' Count of top-level items from the last calculateOrder, with a scale item counted once.
    ''' </summary>
    Private totalOrderDishCount As Double = 0
    Private orderCreditCardTran As creditCardTran = Nothing
    ''' <summary>
    ''' Partial payments whose amounts calculatePartialAmountTotal sums into the
    ''' totalPartialPaymentAmount tag.
    ''' </summary>
    Private listPartialPayement As List(Of partialPayment) = New List(Of partialPayment)
    Private hostResponseCodeWebOrder As Integer = 0

    ''' <summary>
    ''' Resets the fields declared without an initializer. Fields with initializers in their
    ''' declarations keep those values, because the constructor does not touch them. A fresh
    ''' customerInfo is created, so vCustomerInfo is not Nothing on a new order.
    ''' </summary>
    Public Sub New()
        orderID = ""
        storeID = ""
        terminalNo = -1
        customerID = ""
        customerFName = ""
        customerLName = ""
        invoiceNo = 0
        guestNo = 0
        tables = ""
        checkInTime = DateTime.MinValue
        checkOutTime = DateTime.MinValue
        initialOrderBy = ""
        initialOrderTime = DateTime.MinValue
        modifyOrderBy = ""
        modifyOrderTime = DateTime.MinValue
        deleteOrderBy = ""
        deleteOrderTime = DateTime.MinValue
        invoiceOrderBy = ""
        invoiceOrderTime = DateTime.MinValue
        orderStatus = ""
        orderType = ""
        tax = 0
        taxRate = 0
        discount = 0
        discountRate = 0
        tip = 0
        tipRate = 0
        subTotal = 0
        total = 0
        changeAmount = 0
        paidAmount = 0
        paymentType = ""
        paymentTypeID = ""
        remark = ""
        Me.customerInfo = New customerInfo
        currentOpenTime = DateTime.MinValue
        deliveryFee = 0
        splitAmount = 0
        splitStatus = 0
        gratuity = 0
        splitOrderID = ""
        isAutoSent = False
        isDiscountByPercent = False
        isTipByPercent = False
        autoSendTime = DateTime.MinValue
        lastUpdateTime = DateTime.MinValue
        lastAddDishTime = DateTime.MinValue
        printNumReceipt = 0
        printNumTakeout = 0
        printNumKitchen = 0
        ticketNo = 0
        assignDeliveryEmpID = ""
        miniDeliveryMoney = 0
        deliveryChargeFee = 0
        isAutoTip = False
        numberOfGuestForAutoTip = 0
        autoTipRate = 0
        isNoTax = False
        coupon = 0
        couponRate = 0
        couponID = ""
        rewardID = ""
        isAutoSendByDish = False
        xmlCategory = ""
        isCouponByPercent = False
        discountID = ""
        vipID = ""
        vipDiscount = 0
        vipDiscountRate = 0
        isVipByPercentage = False
        authCode = ""
        errorMsg = ""
        asOfDay = ""
        asOfTime = ""
        Me.tableGroup = ""
        Me.taxID = ""
        taxRateIfRequestTaxForBar = 0
        roundOffMoney = 0
        isRequestTaxIfOrderFoodInBar = False
    End Sub

    Property vHostResponseCodeWebOrder() As Integer
        Get
            Return hostResponseCodeWebOrder
        End Get
        Set(ByVal value As Integer)
            hostResponseCodeWebOrder = value
        End Set
    End Property
    ''' <summary>
    ''' The setter swaps the whole list. calculatePartialAmountTotal and
    ''' isExistEGiftcardInPartialPayment read whichever list is current.
    ''' </summary>
    Property vListPartialPayement() As List(Of partialPayment)
        Get
            Return listPartialPayement
        End Get
        Set(ByVal value As List(Of partialPayment))
            listPartialPayement = value
        End Set
    End Property
    Property vOrderCreditCardTran() As creditCardTran
        Get
            Return orderCreditCardTran
        End Get
        Set(ByVal value As creditCardTran)
            orderCreditCardTran = value
        End Set
    End Property
    ''' <summary>
    ''' Overwritten at the end of each calculateOrder with the parent-only item count, so a value
    ''' set here lasts only until the next calculation.
    ''' </summary>
    Property vTotalOrderDishCount() As Double
        Get
            Return totalOrderDishCount
        End Get
        Set(ByVal value As Double)
            totalOrderDishCount = value
        End Set
    End Property


    ''' <summary>
    ''' calculateOrder recomputes this from vStrSurcharge on every run. Set vStrSurcharge, not this,
    ''' to change the surcharge that ends up in vTotal.
    ''' </summary>
    Property vSurcharge() As Double
        Get
            Return surcharge
        End Get
        Set(ByVal value As Double)
            surcharge = value
        End Set
    End Property
    ''' <summary>
    ''' Text containing % is read as a percentage by calculateOrder; any other text is parsed as a
    ''' fixed amount.
    ''' </summary>
    Property vStrSurcharge() As String
        Get
            Return strSurcharge
        End Get
        Set(ByVal value As String)
            strSurcharge = value
        End Set
    End Property
    Property vDeliveryDepartTime() As DateTime '4022020
        Get
            Return deliveryDepartTime
        End Get
        Set(ByVal value As DateTime)
            deliveryDepartTime = value
        End Set
    End Property
    Property vDeliveryArrivedTime() As DateTime '4022020
        Get
            Return deliveryArrivedTime
        End Get
        Set(ByVal value As DateTime)
            deliveryArrivedTime = value
        End Set
    End Property
    Property vDeliveryStatus() As Integer '9012019
        Get
            Return deliveryStatus
        End Get
        Set(ByVal value As Integer)
            deliveryStatus = value
        End Set
    End Property
    Property vClosedOutID() As String '22 July 2021
        Get
            Return closedOutID
        End Get
        Set(ByVal value As String)
            closedOutID = value
        End Set
    End Property
    Property vIsClosedOut() As Boolean '22 July 2021
        Get
            Return isClosedOut
        End Get
        Set(ByVal value As Boolean)
            isClosedOut = value
        End Set
    End Property
    Property vIsClearForTable() As Boolean '5 Aug 2021
        Get
            Return isClearForTable
        End Get
        Set(ByVal value As Boolean)
            isClearForTable = value
        End Set
    End Property
    Property vChildrenGuestNo() As Double '21.11.2019
        Get
            Return childrenGuestNo
        End Get
        Set(ByVal value As Double)
            childrenGuestNo = value
        End Set
    End Property
    Property vHostStatus() As Integer '23.09.2019
        Get
            Return hostStatus
        End Get
        Set(ByVal value As Integer)
            hostStatus = value
        End Set
    End Property
    Property vHostByID() As String '23.09.2019
        Get
            Return hostByID
        End Get
        Set(ByVal value As String)
            hostByID = value
        End Set
    End Property
    Property vSychroTime() As DateTime
        Get
            Return sychroTime
        End Get
        Set(ByVal value As DateTime)
            sychroTime = value
        End Set
    End Property
    Property vTotalOrderDiscount() As Double
        Get
            Return totalOrderDiscount
        End Get
        Set(ByVal value As Double)
            totalOrderDiscount = value
        End Set
    End Property
    ''' <summary>
    ''' Recomputed by calculateOrder as subtotal plus item discounts, plus tax, tip, split amount,
    ''' delivery fee, misc charge and surcharge. Order-level discounts are not taken off.
    ''' </summary>
    Property vOriginalTotal() As Double
        Get
            Return originalTotal
        End Get
        Set(ByVal value As Double)
            originalTotal = value
        End Set
    End Property
    ''' <summary>
    ''' When True, a percentage tip is taken on originalTotal. At that point in calculateOrder it is
    ''' subtotal plus item discounts, not the discounted net.
    ''' </summary>
    Property vUseOriginalTotalCalculateTip() As Boolean
        Get
            Return useOriginalTotalCalculateTip
        End Get
        Set(ByVal value As Boolean)
            useOriginalTotalCalculateTip = value
        End Set
    End Property
    ''' <summary>
    ''' When True, the coupon stays in the tax base, so tax is computed as if no coupon were given.
    ''' It has no effect while vIsAllDiscountAfterTax is True.
    ''' </summary>
    Property vIsAfterTaxCouponDisc() As Boolean
        Get
            Return isAfterTaxCouponDisc
        End Get
        Set(ByVal value As Boolean)
            isAfterTaxCouponDisc = value
        End Set
    End Property
    Property vTotalItemDiscount() As Double
        Get
            Return totalItemDiscount
        End Get
        Set(ByVal value As Double)
            totalItemDiscount = value
        End Set
    End Property
    ''' <summary>
    ''' When True, tax is taken on subtotal plus item discounts, so no discount of any kind lowers
    ''' the tax.
    ''' </summary>
    Property vIsAllDiscountAfterTax() As Boolean
        Get
            Return isAllDiscountAfterTax
        End Get
        Set(ByVal value As Boolean)
            isAllDiscountAfterTax = value
        End Set
    End Property
    Property vAverageTaxRate() As Double
        Get
            Return averageTaxRate
        End Get
        Set(ByVal value As Double)
            averageTaxRate = value
        End Set
    End Property
    Property vSecondInitialOrderBy() As String
        Get
            Return secondInitialOrderBy
        End Get
        Set(ByVal value As String)
            secondInitialOrderBy = value
        End Set
    End Property
    Property vPreRewardPoint() As Double
        Get
            Return preRewardPoint
        End Get
        Set(ByVal value As Double)
            preRewardPoint = value
        End Set
    End Property
    Property vDepositAmount() As Double
        Get
            Return depositAmount
        End Get
        Set(ByVal value As Double)
            depositAmount = value
        End Set
    End Property

    Property vIsClosedOrder() As Boolean
        Get
            Return isClosedOrder
        End Get
        Set(ByVal value As Boolean)
            isClosedOrder = value
        End Set
    End Property

    Property vSerializeOrder() As String
        Get
            Return serializeOrder
        End Get
        Set(ByVal value As String)
            serializeOrder = value
        End Set
    End Property

    ''' <summary>
    ''' When True, calculateOrder leaves the delivery fee out of the tax base.
    ''' </summary>
    Property vDoNotIncludedTaxForDeliveryFee() As Boolean
        Get
            Return doNotIncludedTaxForDeliveryFee
        End Get
        Set(ByVal value As Boolean)
            doNotIncludedTaxForDeliveryFee = value
        End Set
    End Property

    Property vWebOrderXmlNote() As String
        Get
            Return Me.webOrderXmlNote
        End Get
        Set(ByVal value As String)
            Me.webOrderXmlNote = value
        End Set
    End Property
    Property vXmlNote() As String
        Get
            Return Me.xmlNote
        End Get
        Set(ByVal value As String)
            Me.xmlNote = value
        End Set
    End Property
    Property vWebOrderInvoiceNo() As Double
        Get
            Return Me.webOrderInvoiceNo
        End Get
        Set(ByVal value As Double)
            Me.webOrderInvoiceNo = value
        End Set
    End Property
    Property vIsPayByWebOrder() As Boolean
        Get
            Return Me.isPayByWebOrder
        End Get
        Set(ByVal value As Boolean)
            Me.isPayByWebOrder = value
        End Set
    End Property
    Property vTypeOrder() As Integer
        Get
            Return Me.typeOrder
        End Get
        Set(ByVal value As Integer)
            Me.typeOrder = value
        End Set
    End Property
    Property vMiscCharge() As Double
        Get
            Return Me.miscCharge
        End Get
        Set(ByVal value As Double)
            Me.miscCharge = value
        End Set
    End Property
    Property vMiscChargeRate() As Double
        Get
            Return Me.miscChargeRate
        End Get
        Set(ByVal value As Double)
            Me.miscChargeRate = value
        End Set
    End Property
    Property vIsMiscChargeByPercent() As Boolean
        Get
            Return Me.isMiscChargeByPercent
        End Get
        Set(ByVal value As Boolean)
            Me.isMiscChargeByPercent = value
        End Set
    End Property

    ''' <summary>
    ''' Together with vNumberOfGuestForAutoMiscCharge, this switches the order to a percentage misc
    ''' charge at vAutoMiscChargeRate once the guest count reaches the threshold. The switch is
    ''' written into the misc charge fields and stays after the guest count drops.
    ''' </summary>
    Property vIsAutoMiscCharge() As Boolean
        Get
            Return Me.isAutoMiscCharge
        End Get
        Set(ByVal value As Boolean)
            Me.isAutoMiscCharge = value
        End Set
    End Property
    Property vNumberOfGuestForAutoMiscCharge() As Integer
        Get
            Return Me.numberOfGuestForAutoMiscCharge
        End Get
        Set(ByVal value As Integer)
            Me.numberOfGuestForAutoMiscCharge = value
        End Set
    End Property
    Property vAutoMiscChargeRate() As Double
        Get
            Return Me.autoMiscChargeRate
        End Get
        Set(ByVal value As Double)
            Me.autoMiscChargeRate = value
        End Set
    End Property
    Property vDoNotIncludeTaxforMisCharge() As Boolean
        Get
            Return Me.doNotIncludeTaxforMisCharge
        End Get
        Set(ByVal value As Boolean)
            Me.doNotIncludeTaxforMisCharge = value
        End Set
    End Property
    ''' <summary>
    ''' Turns on penny rounding in calculateOrder. When False, vRoundOffMoney is reset to 0 on each
    ''' run.
    ''' </summary>
    Property vIsRoundOffAmount() As Boolean
        Get
            Return Me.isRoundOffAmount
        End Get
        Set(ByVal value As Boolean)
            Me.isRoundOffAmount = value
        End Set
    End Property

    Property vOriginalOrderID() As String
        Get
            Return Me.originalOrderID
        End Get
        Set(ByVal value As String)
            Me.originalOrderID = value
        End Set
    End Property
    Property vKitchenDisplayStatus() As Integer
        Get
            Return Me.kitchenDisplayStatus
        End Get
        Set(ByVal value As Integer)
            Me.kitchenDisplayStatus = value
        End Set
    End Property
    ''' <summary>
    ''' Used only for Bar orders that contain food. Liquor lines are then weighted at
    ''' vTaxRateIfRequestTaxForBar in the average tax rate instead of their own rate.
    ''' </summary>
    Property vIsRequestTaxIfOrderFoodInBar() As Boolean
        Get
            Return isRequestTaxIfOrderFoodInBar
        End Get
        Set(ByVal value As Boolean)
            isRequestTaxIfOrderFoodInBar = value
        End Set
    End Property
    Property vRoundOffMoney() As Double
        Get
            Return roundOffMoney
        End Get
        Set(ByVal value As Double)
            roundOffMoney = value
        End Set
    End Property
    Property vTaxRateIfRequestTaxForBar() As Double
        Get
            Return taxRateIfRequestTaxForBar
        End Get
        Set(ByVal value As Double)
            taxRateIfRequestTaxForBar = value
        End Set
    End Property
    Public Property vTaxID() As String
        Get
            Return Me.taxID
        End Get
        Set(ByVal value As String)
            Me.taxID = value
        End Set
    End Property
    Public Property vTableGroup() As String
        Get
            Return Me.tableGroup
        End Get
        Set(ByVal value As String)
            Me.tableGroup = value
        End Set
    End Property
    Property vAsOfTime() As String
        Get
            Return asOfTime
        End Get
        Set(ByVal value As String)
            asOfTime = value
        End Set
    End Property
    Property vAsOfDay() As String
        Get
            Return asOfDay
        End Get
        Set(ByVal value As String)
            asOfDay = value
        End Set
    End Property
    Property vErrorMsg() As String
        Get
            Return errorMsg
        End Get
        Set(ByVal value As String)
            errorMsg = value
        End Set
    End Property
    Property vAuthCode() As String
        Get
            Return authCode
        End Get
        Set(ByVal value As String)
            authCode = value
        End Set
    End Property
    Property vIsVipByPercentage() As Boolean
        Get
            Return isVipByPercentage
        End Get
        Set(ByVal value As Boolean)
            isVipByPercentage = value
        End Set
    End Property
    Property vVipDiscountRate() As Double
        Get
            Return vipDiscountRate
        End Get
        Set(ByVal value As Double)
            vipDiscountRate = value
        End Set
    End Property
    Property vVipDiscount() As Double
        Get
            Return vipDiscount
        End Get
        Set(ByVal value As Double)
            vipDiscount = value
        End Set
    End Property
    Property vVipID() As String
        Get
            Return vipID
        End Get
        Set(ByVal value As String)
            vipID = value
        End Set
    End Property
    Property vDiscountID() As String
        Get
            Return discountID
        End Get
        Set(ByVal value As String)
            discountID = value
        End Set
    End Property

    Property vIsCouponByPercent() As Boolean
        Get
            Return isCouponByPercent
        End Get
        Set(ByVal value As Boolean)
            isCouponByPercent = value
        End Set
    End Property
    Property vXmlCategory() As String
        Get
            Return xmlCategory
        End Get
        Set(ByVal value As String)
            xmlCategory = value
        End Set
    End Property
    Property vIsAutoSendByDish() As Boolean
        Get
            Return isAutoSendByDish
        End Get
        Set(ByVal value As Boolean)
            isAutoSendByDish = value
        End Set
    End Property
    Property vRewardID() As String
        Get
            Return rewardID
        End Get
        Set(ByVal value As String)
            rewardID = value
        End Set
    End Property
    Property vCouponID() As String 'Coupon on POS 10292020
        Get
            Return couponID
        End Get
        Set(ByVal value As String)
            couponID = value
        End Set
    End Property

    Property vCouponRate() As Double
        Get
            Return couponRate
        End Get
        Set(ByVal value As Double)
            couponRate = value
        End Set
    End Property
    Property vCoupon() As Double
        Get
            Return coupon
        End Get
        Set(ByVal value As Double)
            coupon = value
        End Set
    End Property
    Property vIsNoTax() As Boolean
        Get
            Return isNoTax
        End Get
        Set(ByVal value As Boolean)
            isNoTax = value
        End Set
    End Property
    Property vAutoTipRate() As Double
        Get
            Return autoTipRate
        End Get
        Set(ByVal value As Double)
            autoTipRate = value
        End Set
    End Property

    ''' <summary>
    ''' Guest threshold compared with &gt;=. With the default 0, auto tip applies to every order
    ''' once vIsAutoTip is True.
    ''' </summary>
    Property vNumberOfGuestForAutoTip() As Integer
        Get
            Return numberOfGuestForAutoTip
        End Get
        Set(ByVal value As Integer)
            numberOfGuestForAutoTip = value
        End Set
    End Property
    Property vIsAutoTip() As Boolean
        Get
            Return isAutoTip
        End Get
        Set(ByVal value As Boolean)
            isAutoTip = value
        End Set
    End Property
    Property vDeliveryChargeFee() As Double
        Get
            Return deliveryChargeFee
        End Get
        Set(ByVal value As Double)
            deliveryChargeFee = value
        End Set
    End Property
    ''' <summary>
    ''' Delivery minimum. At 0, calculateOrder leaves vDeliveryFee alone; any positive value makes
    ''' calculateOrder manage the fee.
    ''' </summary>
    Property vMiniDeliveryMoney() As Double
        Get
            Return miniDeliveryMoney
        End Get
        Set(ByVal value As Double)
            miniDeliveryMoney = value
        End Set
    End Property
    Property vIsTipByPercent() As Boolean
        Get
            Return isTipByPercent
        End Get
        Set(ByVal value As Boolean)
            isTipByPercent = value
        End Set
    End Property
    Property vAssignDeliveryEmpId() As String
        Get
            Return assignDeliveryEmpID
        End Get
        Set(ByVal value As String)
            assignDeliveryEmpID = value
        End Set
    End Property
    Property vTicketNo() As Double 'Deliver
        Get
            Return ticketNo
        End Get
        Set(ByVal value As Double)
            ticketNo = value
        End Set
    End Property
    Property vPrintNumKitchen() As Integer
        Get
            Return printNumKitchen
        End Get
        Set(ByVal value As Integer)
            printNumKitchen = value
        End Set
    End Property
    Property vPrintNumTakeout() As Integer
        Get
            Return printNumTakeout
        End Get
        Set(ByVal value As Integer)
            printNumTakeout = value
        End Set
    End Property
    Property vPrintNumReceipt() As Integer
        Get
            Return printNumReceipt
        End Get
        Set(ByVal value As Integer)
            printNumReceipt = value
        End Set
    End Property

    Property vLastAddDishTime() As DateTime
        Get
            Return lastAddDishTime
        End Get
        Set(ByVal value As DateTime)
            lastAddDishTime = value
        End Set
    End Property

    Property vLastUpdateTime() As DateTime
        Get
            Return lastUpdateTime
        End Get
        Set(ByVal value As DateTime)
            lastUpdateTime = value
        End Set
    End Property
    Property vAutoSendTime() As DateTime
        Get
            Return autoSendTime
        End Get
        Set(ByVal value As DateTime)
            autoSendTime = value
        End Set
    End Property
    ''' <summary>
    ''' Decides which of vDiscount and vDiscountRate calculateOrder treats as input. True derives
    ''' the amount from the rate; False derives the rate from the amount.
    ''' </summary>
    Property vIsDiscountByPercent() As Boolean
        Get
            Return isDiscountByPercent
        End Get
        Set(ByVal value As Boolean)
            isDiscountByPercent = value
        End Set
    End Property
    Property vIsAutoSent() As Boolean
        Get
            Return isAutoSent
        End Get
        Set(ByVal value As Boolean)
            isAutoSent = value
        End Set
    End Property
    Property vSplitOrderID() As String
        Get
            Return splitOrderID
        End Get
        Set(ByVal value As String)
            splitOrderID = value
        End Set
    End Property
    Property vGratuity() As Double
        Get
            Return gratuity
        End Get
        Set(ByVal value As Double)
            gratuity = value
        End Set
    End Property
    Property vSplitStatus() As Double
        Get
            Return splitStatus
        End Get
        Set(ByVal value As Double)
            splitStatus = value
        End Set
    End Property
    ''' <summary>
    ''' Added to vTotal and vOriginalTotal as it stands; calculateOrder does not derive it.
    ''' </summary>
    Property vSplitAmount() As Double
        Get
            Return splitAmount
        End Get
        Set(ByVal value As Double)
            splitAmount = value
        End Set
    End Property
    ''' <summary>
    ''' Overwritten by calculateOrder only when vMiniDeliveryMoney is above 0. Otherwise the value
    ''' set here is used unchanged.
    ''' </summary>
    Property vDeliveryFee() As Double
        Get
            Return deliveryFee
        End Get
        Set(ByVal value As Double)
            deliveryFee = value
        End Set
    End Property
    Property vOrderID() As String
        Get
            Return orderID
        End Get
        Set(ByVal value As String)
            orderID = value
        End Set
    End Property
    Property vStoreID() As String
        Get
            Return storeID
        End Get
        Set(ByVal value As String)
            storeID = value
        End Set
    End Property
    Property vTerminalNo() As Integer
        Get
            Return terminalNo
        End Get
        Set(ByVal value As Integer)
            terminalNo = value
        End Set
    End Property
    Property vCustomerID() As String
        Get
            Return customerID
        End Get
        Set(ByVal value As String)
            customerID = value
        End Set
    End Property
    Property vCustomerFName() As String
        Get
            Return customerFName
        End Get
        Set(ByVal value As String)
            customerFName = value
        End Set
    End Property
    Property vCustomerLName() As String
        Get
            Return customerLName
        End Get
        Set(ByVal value As String)
            customerLName = value
        End Set
    End Property

    Property vInvoiceNo() As Double
        Get
            Return invoiceNo
        End Get
        Set(ByVal value As Double)
            invoiceNo = value
        End Set
    End Property
    Property vGuestNo() As Integer
        Get
            Return guestNo
        End Get
        Set(ByVal value As Integer)
            guestNo = value
        End Set
    End Property
    Property vTables() As String
        Get
            Return tables
        End Get
        Set(ByVal value As String)
            tables = value
        End Set
    End Property
    Property vCheckInTime() As DateTime
        Get
            Return checkInTime
        End Get
        Set(ByVal value As DateTime)
            checkInTime = value
        End Set
    End Property
    Property vCheckOutTime() As DateTime
        Get
            Return checkOutTime
        End Get
        Set(ByVal value As DateTime)
            checkOutTime = value
        End Set
    End Property
    Property vInitialOrderBy() As String
        Get
            Return initialOrderBy
        End Get
        Set(ByVal value As String)
            initialOrderBy = value
        End Set
    End Property
    Property vInitialOrderTime() As DateTime
        Get
            Return initialOrderTime
        End Get
        Set(ByVal value As DateTime)
            initialOrderTime = value
        End Set
    End Property
    Property vModifyOrderBy() As String
        Get
            Return modifyOrderBy
        End Get
        Set(ByVal value As String)
            modifyOrderBy = value
        End Set
    End Property
    Property vModifyOrderTime() As DateTime
        Get
            Return modifyOrderTime
        End Get
        Set(ByVal value As DateTime)
            modifyOrderTime = value
        End Set
    End Property
    Property vDeleteOrderBy() As String
        Get
            Return deleteOrderBy
        End Get
        Set(ByVal value As String)
            deleteOrderBy = value
        End Set
    End Property
    Property vDeleteOrderTime() As DateTime
        Get
            Return deleteOrderTime
        End Get
        Set(ByVal value As DateTime)
            deleteOrderTime = value
        End Set
    End Property
    Property vInvoiceOrderBy() As String
        Get
            Return invoiceOrderBy
        End Get
        Set(ByVal value As String)
            invoiceOrderBy = value
        End Set
    End Property
    Property vInvoiceOrderTime() As DateTime
        Get
            Return invoiceOrderTime
        End Get
        Set(ByVal value As DateTime)
            invoiceOrderTime = value
        End Set
    End Property

    Property vOrderStatus() As String
        Get
            Return orderStatus
        End Get
        Set(ByVal value As String)
            orderStatus = value
        End Set
    End Property
    Property vOrderType() As String
        Get
            Return orderType
        End Get
        Set(ByVal value As String)
            orderType = value
        End Set
    End Property
    ''' <summary>
    ''' Overwritten by calculateOrder and set to 0 when vIsNoTax is True. The percentage tip and
    ''' misc charge read it before it is recomputed.
    ''' </summary>
    Property vTax() As Double
        Get
            Return tax
        End Get
        Set(ByVal value As Double)
            tax = value
        End Set
    End Property
    Property vTaxRate() As Double
        Get
            Return taxRate
        End Get
        Set(ByVal value As Double)
            taxRate = value
        End Set
    End Property
    ''' <summary>
    ''' Input or output depending on vIsDiscountByPercent. It is recomputed from vDiscountRate when
    ''' True and read as the fixed amount when False.
    ''' </summary>
    Property vDiscount() As Double
        Get
            Return discount
        End Get
        Set(ByVal value As Double)
            discount = value
        End Set
    End Property
    Property vDiscountRate() As Double
        Get
            Return discountRate
        End Get
        Set(ByVal value As Double)
            discountRate = value
        End Set
    End Property
    ''' <summary>
    ''' Recomputed from vTipRate when the tip is a percentage, including after the auto-tip switch;
    ''' otherwise kept, and the rate is derived from it.
    ''' </summary>
    Property vTip() As Double
        Get
            Return tip
        End Get
        Set(ByVal value As Double)
            tip = value
        End Set
    End Property
    Property vTipRate() As Double
        Get
            Return tipRate
        End Get
        Set(ByVal value As Double)
            tipRate = value
        End Set
    End Property
    Property vSubTotal() As Double
        Get
            Return subTotal
        End Get
        Set(ByVal value As Double)
            subTotal = value
        End Set
    End Property
    ''' <summary>
    ''' Written by calculateOrder, so a value set here is replaced on the next run.
    ''' </summary>
    Property vTotal() As Double
        Get
            Return total
        End Get
        Set(ByVal value As Double)
            total = value
        End Set
    End Property
    ''' <summary>
    ''' Paid amount minus total as of the last calculateOrder; negative while money is still owed.
    ''' </summary>
    Property vChangeAmount() As Double
        Get
            Return changeAmount
        End Get
        Set(ByVal value As Double)
            changeAmount = value
        End Set
    End Property
    Property vPaidAmount() As Double
        Get
            Return paidAmount
        End Get
        Set(ByVal value As Double)
            paidAmount = value
        End Set
    End Property
    Property vPaymentType() As String
        Get
            Return paymentType
        End Get
        Set(ByVal value As String)
            paymentType = value
        End Set
    End Property
    Property vPaymentTypeID() As String
        Get
            Return paymentTypeID
        End Get
        Set(ByVal value As String)
            paymentTypeID = value
        End Set
    End Property
    Property vRemark() As String
        Get
            Return remark
        End Get
        Set(ByVal value As String)
            remark = value
        End Set
    End Property
    ''' <summary>
    ''' The getter hands out the live list, so changes made through it affect the order directly;
    ''' the setter replaces the list reference.
    ''' </summary>
    Property vDish() As List(Of orderDish)
        Get
            Return dish
        End Get
        Set(value As List(Of orderDish))
            dish = value
        End Set
    End Property

    Property vDeletedDish() As List(Of orderDish)
        Get
            Return deletedDish
        End Get
        Set(value As List(Of orderDish))
            deletedDish = value
        End Set
    End Property
    Property vDeletedSubDish() As List(Of orderSubDish)
        Get
            Return deletedSubDish
        End Get
        Set(value As List(Of orderSubDish))
            deletedSubDish = value
        End Set
    End Property
    Property vCustomerInfo() As customerInfo
        Get
            Return Me.customerInfo
        End Get
        Set(ByVal value As customerInfo)
            Me.customerInfo = value
        End Set
    End Property

    Property vCurrentOpenTime() As DateTime
        Get
            Return currentOpenTime
        End Get
        Set(value As DateTime)
            currentOpenTime = value
        End Set
    End Property

    ''' <summary>
    ''' Recomputes every derived amount in a fixed order: discount rebuild, liquor repricing,
    ''' per-dish pass, average tax rate, discount, coupon, VIP discount, tip, misc charge, delivery
    ''' fee, tax, total, surcharge, penny rounding and change. Each percentage step uses the amounts
    ''' fixed by the steps before it, so reordering them changes results. Some values are written
    ''' back into the dish objects: discount subdish prices, tax rates, time-tracked quantities and
    ''' liquor prices.
    ''' </summary>
    Public Sub calculateOrder()
        ' Runs first, so the preferred-account discount subdishes are already added or removed
        ' before their prices are summed below.
        preferredAccountDiscCheck()
        Dim initSubTotal As Double
        Dim initAvgTaxRate As Double = 0
        Dim initOrderTaxRate As Double = 0
        Dim initOriginalPrice As Double = 0
        Dim initTaxAmount As Double = 0
        Dim isContainFood As Boolean = False
        Dim roundOffTotal As Double = 0
        Dim initDishTaxRate As Double = 0
        Dim initDishTotalItemDiscount As Double = 0
        Dim initNoCouponEligibleAmount As Double = 0
        Dim isReturnItem As Boolean = False
        Dim initItemCountOnlyhIncludeParent As Double = 0
        ' With tax-included liquor pricing, liquor line prices are reset from their original unit
        ' prices before summing. isContainFood decides whether the tax portion is stripped. The
        ' dish loop below sets the same flag again for any non-liquor dish.
        If getIsUseTaxIncludedForLiqour() = True Then
            '01112022
            isContainFood = isContainFoodForLiqour()
            changeToBeforeTaxPriceForOriginalPriceForLiqour(isContainFood)
        End If
        ' vDish returns the dish field, so the mix of vDish and dish below reads one list.
        For intLoopDish As Integer = 0 To vDish.Count - 1
            '03/01/2023
            vDish(intLoopDish).setTotalItemDiscount(0)
            ' Each dish's item discount is reset to 0 and rebuilt from its discount subdishes. The
            ' running order-wide total is captured here so the dish keeps only its own share.
            ' Example: with 3.00 before this dish, subdishes of -2.00 and -1.00 raise the total to
            ' 5.00 and then 6.00, and the dish ends with 3.00.
            Dim initDishItemDiscountStart As Double = initDishTotalItemDiscount
            ' Time-tracked dishes keep their clock running until the order is Paid or Void. For
            ' those, the stop time is moved to now on every recalculation. The order-level
            ' enableTimeTrack tag is switched on the first time such a dish is seen.
            If vDish(intLoopDish).getEnableTimeTrack = True And orderStatus <> "Paid" And orderStatus <> "Void" Then
                '20/09/2022
                If getEnableTimeTrack() = False Then
                    setEnableTimeTrack(True)
                End If
                vDish(intLoopDish).setStopTimeTimeTrack((DateTime.Now))
                '14/09/2022
                If vDish(intLoopDish).getByPersonTimeTrack = True Then
                    ' Per-person time tracking charges one unit per guest; an order with 0 guests
                    ' is charged as one person.
                    If guestNo = 0 Then
                        vDish(intLoopDish).vQuantity = 1
                    Else
                        vDish(intLoopDish).vQuantity = guestNo
                    End If
                End If
                vDish(intLoopDish).calculateTimeTrack() 'cal qty adn midify vdish(intLoopDish).vQuantity
            End If

            ' initSubTotal collects every dish and subdish price with its sign, so negative return
            ' lines lower it. initOriginalPrice collects only this dish's line, the dish plus its
            ' subdishes, and serves as the weight for the line's tax rate.
            initSubTotal += vDish(intLoopDish).vPrice
            initOriginalPrice = vDish(intLoopDish).vPrice
            ' Only top-level dishes count toward totalOrderDishCount. A scale item counts as one
            ' whatever its quantity, and other types count their quantity. Example: a scale item
            ' with quantity 2.5 and a plain dish with quantity 3 give 4.
            If dish(intLoopDish).isSubDish = False Then
                If dish(intLoopDish).vItemType = defineVariable.itemType.scaleItem Then
                    initItemCountOnlyhIncludeParent += 1
                Else
                    initItemCountOnlyhIncludeParent += vDish(intLoopDish).vQuantity
                End If
            End If

            ' Lines flagged do-not-discount add their price, and their subdishes' prices, to an
            ' amount kept out of the percentage discount, coupon and VIP bases below.
            If vDish(intLoopDish).getDoNotDiscount = True Then
                initNoCouponEligibleAmount += vDish(intLoopDish).vPrice
            End If

            ' A negative price or quantity on any dish or subdish marks the order as containing a
            ' return item; the flag is saved into xmlNote at the end.
            If vDish(intLoopDish).vPrice < 0 Or vDish(intLoopDish).vQuantity < 0 Then
                isReturnItem = True
            End If
            ' Dishes with no tax ID, or the literal orderTypeTaxID, follow the order's vTaxRate;
            ' others keep their own rate. The chosen rate is copied onto every subdish of the dish
            ' in the loop below.
            If vDish(intLoopDish).vTaxID = "" Or vDish(intLoopDish).vTaxID = "orderTypeTaxID" Then
                initDishTaxRate = vTaxRate
            Else
                initDishTaxRate = vDish(intLoopDish).vTaxRate
            End If
            For intLoopSubDish As Integer = 0 To vDish(intLoopDish).vSubDish.Count - 1
                'booking 2888
                If vDish(intLoopDish).vSubDish(intLoopSubDish).vType = defineVariable.subDishType.request Then
                    If takeOrderFunction.isDiscountItem(vDish(intLoopDish).vSubDish(intLoopSubDish).vItemID) = True Then
                        vDish(intLoopDish).vSubDish(intLoopSubDish).vPrice = takeOrderFunction.getItemDiscountPrice(vDish(intLoopDish), vDish(intLoopDish).vSubDish(intLoopSubDish))
                        '14092023
                        initDishTotalItemDiscount = initDishTotalItemDiscount + Math.Abs(vDish(intLoopDish).vSubDish(intLoopSubDish).vPrice)
                        vDish(intLoopDish).setTotalItemDiscount(initDishTotalItemDiscount - initDishItemDiscountStart)
                    End If
                End If

                If vDish(intLoopDish).vSubDish(intLoopSubDish).vQuantity < 0 Then
                    isReturnItem = True
                End If
                vDish(intLoopDish).vSubDish(intLoopSubDish).vTaxRate = initDishTaxRate

                initSubTotal += vDish(intLoopDish).vSubDish(intLoopSubDish).vPrice
                initOriginalPrice += vDish(intLoopDish).vSubDish(intLoopSubDish).vPrice
                If vDish(intLoopDish).getDoNotDiscount = True Then
                    initNoCouponEligibleAmount += vDish(intLoopDish).vSubDish(intLoopSubDish).vPrice
                End If
            Next
            ' One non-liquor dish is enough to mark the order as containing food, which the Bar
            ' tax branch below uses.
            If vDish(intLoopDish).vIsLiquor = False Then
                isContainFood = True
            End If
            ' initTaxAmount and initOrderTaxRate are both sums of rate times line total. They
            ' differ only for liquor lines, which count at the bar rate in the first and at their
            ' normal rate in the second. Dividing either by the subtotal gives a price-weighted
            ' average rate.
            If vDish(intLoopDish).vIsLiquor = True Then
                initTaxAmount += vTaxRateIfRequestTaxForBar * initOriginalPrice
            Else
                If vDish(intLoopDish).vTaxID = "" Or vDish(intLoopDish).vTaxID = "orderTypeTaxID" Then
                    initTaxAmount += vTaxRate * initOriginalPrice
                Else
                    initTaxAmount += vDish(intLoopDish).vTaxRate * initOriginalPrice
                End If
            End If


            ' Example: a 10.00 line at order rate 0.08 adds 0.80, and a 20.00 line with its own
            ' rate 0.05 adds 1.00. With a subtotal of 30.00 the average rate is 1.80 / 30.00 =
            ' 0.06. Lines on the order rate also get vTaxRate written into the dish.
            If vDish(intLoopDish).vTaxID = "" Or vDish(intLoopDish).vTaxID = "orderTypeTaxID" Then
                initOrderTaxRate += vTaxRate * initOriginalPrice
                vDish(intLoopDish).vTaxRate = vTaxRate
            Else
                initOrderTaxRate += vDish(intLoopDish).vTaxRate * initOriginalPrice
            End If
            initOriginalPrice = 0
        Next
        ' A zero subtotal gets rate 0, which avoids dividing by zero. Otherwise, Bar orders with
        ' the bar-tax option use the bar-rate sum only when food is present. An all-liquor bar
        ' order is therefore weighted at the liquor lines' normal rates.
        If initSubTotal = 0 Then
            initAvgTaxRate = 0
        Else
            '20220210
            If vIsRequestTaxIfOrderFoodInBar = True And vOrderType = "Bar" Then
                If isContainFood = True Then
                    initAvgTaxRate = initTaxAmount / initSubTotal
                Else
                    initAvgTaxRate = initOrderTaxRate / initSubTotal
                End If
            Else
                initAvgTaxRate = initOrderTaxRate / initSubTotal
            End If
        End If
        averageTaxRate = initAvgTaxRate 'added on 19072016 to save average tax rate for reprint no tax (no tax case)

        ' The subtotal must be set before the discount steps, since each of them uses vSubTotal as
        ' its base.
        vSubTotal = initSubTotal
        totalItemDiscount = initDishTotalItemDiscount '20230614
        ' Item discounts are added back to the subtotal here. Example: a subtotal of 28.00 with
        ' 2.00 of item discounts gives 30.00. Charges are added further down.
        vOriginalTotal = vSubTotal + vTotalItemDiscount
        initNoCouponEligibleAmount = posCommonApi.myMathRound(initNoCouponEligibleAmount, 2)
        ' A percentage order discount applies to the subtotal minus do-not-discount lines. A fixed
        ' amount instead derives its rate from the full subtotal. Example: subtotal 50.00,
        ' excluded 10.00 and rate 0.10 give 4.00; a fixed 5.00 on 50.00 stores rate 0.10.
        If vIsDiscountByPercent = True Then
            vDiscount = posCommonApi.myMathRound((vSubTotal - initNoCouponEligibleAmount) * vDiscountRate, 2)
        Else
            If initSubTotal = 0 Then
                vDiscountRate = 0
            Else
                vDiscountRate = vDiscount / vSubTotal
            End If
        End If
        ' The coupon works the same way on what remains after the discount. Example: subtotal
        ' 100.00 with no exclusions, discount 10.00 and coupon rate 0.05 give 4.50. A fixed 9.00
        ' coupon there stores rate 0.10.
        If vIsCouponByPercent = True Then
            vCoupon = posCommonApi.myMathRound((vSubTotal - vDiscount - initNoCouponEligibleAmount) * vCouponRate, 2)
        Else
            If vSubTotal - discount = 0 Then
                vCouponRate = 0
            Else
                vCouponRate = vCoupon / (vSubTotal - discount)
            End If
        End If

        ' The VIP discount applies after both discount and coupon. Continuing the example, 100.00
        ' - 10.00 - 4.50 = 85.50 at VIP rate 0.10 gives 8.55. A fixed VIP amount derives its rate
        ' from the same base without the exclusions.
        If vIsVipByPercentage = True Then
            vipDiscount = posCommonApi.myMathRound((vSubTotal - vDiscount - vCoupon - initNoCouponEligibleAmount) * vVipDiscountRate, 2)
        Else
            If vSubTotal - vDiscount - vCoupon = 0 Then
                vVipDiscountRate = 0
            Else
                vVipDiscountRate = vVipDiscount / (vSubTotal - vDiscount - vCoupon)
            End If
        End If

        ' Reaching the guest threshold with auto tip on switches the order to a percentage tip at
        ' the auto rate. The switch is stored in the fields, so later runs stay on that rate even
        ' if the guest count drops.
        If vGuestNo >= numberOfGuestForAutoTip And vIsAutoTip = True Then
            vIsTipByPercent = True
            vTipRate = vAutoTipRate
        End If

        ' A percentage tip is taken either on originalTotal, which here is subtotal plus item
        ' discounts, or on the net after discount, coupon and VIP discount. When the tip includes
        ' tax, vTax still holds the previous calculation's value, because this run's tax is
        ' computed further down.
        If vIsTipByPercent = True Then
            Dim tipAmount As Double = 0
            If vUseOriginalTotalCalculateTip = True Then
                tipAmount = originalTotal
            Else
                tipAmount = (vSubTotal - vDiscount - vCoupon - vVipDiscount)
            End If
            If isTipIncludeTaxForPercentage() = True Then
                tipAmount = tipAmount + vTax
            End If


            vTip = posCommonApi.myMathRound(tipAmount * vTipRate, 2)
        Else
            ' A fixed tip keeps its amount and derives the rate from the net; a zero net gives
            ' rate 0. Example: a 9.00 tip on a net of 60.00 stores 0.15.
            If vSubTotal - vDiscount - vCoupon - vVipDiscount = 0 Then
                vTipRate = 0
            Else
                vTipRate = vTip / (vSubTotal - vDiscount - vCoupon - vVipDiscount)
            End If
        End If

        ' The misc charge follows the tip pattern. The auto rule can switch it to a percentage,
        ' the base is the same net, and when configured it adds vTax as it stands before this
        ' run's tax.
        If vGuestNo >= numberOfGuestForAutoMiscCharge And vIsAutoMiscCharge = True Then
            vIsMiscChargeByPercent = True
            vMiscChargeRate = vAutoMiscChargeRate
        End If
        If vIsMiscChargeByPercent = True Then
            Dim miscChargeAmount As Double = 0
            miscChargeAmount = (vSubTotal - vDiscount - vCoupon - vVipDiscount)
            If isMiscChargeIncludeTaxForPercentage() = True Then
                miscChargeAmount = miscChargeAmount + vTax
            End If
            vMiscCharge = posCommonApi.myMathRound(miscChargeAmount * vMiscChargeRate, 2)
        Else
            ' Unlike the tip, a fixed misc charge is itself set to 0 when the net is zero;
            ' otherwise its rate is derived from the amount.
            If vSubTotal - vDiscount - vCoupon - vVipDiscount = 0 Then
                vMiscCharge = 0
            Else
                vMiscChargeRate = vMiscCharge / (vSubTotal - vDiscount - vCoupon - vVipDiscount)
            End If
        End If
        ' The delivery fee is set here only when a minimum exists. A Delivery order whose subtotal
        ' is below the minimum pays vDeliveryChargeFee; otherwise the fee is 0. Example: minimum
        ' 25.00 and subtotal 20.00 charge the fee; a subtotal of 25.00 or more charges nothing.
        If vMiniDeliveryMoney > 0 Then
            If "Delivery" = vOrderType Then
                If vMiniDeliveryMoney > vSubTotal Then
                    vDeliveryFee = vDeliveryChargeFee
                Else
                    vDeliveryFee = 0
                End If
            Else
                vDeliveryFee = 0
            End If
        End If

        ' With all discounts after tax, the tax base is subtotal plus item discounts. Otherwise it
        ' is the net after discount and VIP discount, minus the coupon unless the coupon is after
        ' tax. Misc charge and delivery fee join the base unless excluded. Example: subtotal
        ' 100.00, discount 10.00, coupon 5.00 and rate 0.08 give base 85.00 and tax 6.80; with the
        ' coupon after tax, 90.00 and 7.20.
        If isNoTax = False Then
            Dim totalTaxAmountcalculateBaseAll As Double = 0
            If isAllDiscountAfterTax = True Then
                totalTaxAmountcalculateBaseAll = vSubTotal + totalItemDiscount
            Else
                totalTaxAmountcalculateBaseAll = vSubTotal - vDiscount - vVipDiscount
                If isAfterTaxCouponDisc = False Then
                    totalTaxAmountcalculateBaseAll = totalTaxAmountcalculateBaseAll - vCoupon
                End If
            End If
            If vDoNotIncludeTaxforMisCharge = False Then

                totalTaxAmountcalculateBaseAll = totalTaxAmountcalculateBaseAll + vMiscCharge
            End If
            '22/04/2023
            If vDoNotIncludedTaxForDeliveryFee = False Then
                totalTaxAmountcalculateBaseAll = totalTaxAmountcalculateBaseAll + vDeliveryFee
            End If

            ' The average rate from the dish pass is applied to the whole base, so per-dish rates
            ' act only through that weighting.
            vTax = posCommonApi.myMathRound(initAvgTaxRate * totalTaxAmountcalculateBaseAll, 2)
        Else
            vTax = 0
        End If
        ' A reported figure. Unlike vTotal, it includes totalItemDiscount.
        vTotalOrderDiscount = vDiscount + vCoupon + vVipDiscount + totalItemDiscount
        ' The total adds tax, tip, split amount, delivery fee and misc charge to the subtotal, and
        ' takes off discount, coupon and VIP discount. totalItemDiscount is not subtracted here.
        ' Example: 100.00 + 6.80 - 10.00 - 5.00 = 91.80 with no other charges.
        vTotal = posCommonApi.myMathRound(vSubTotal + vTax - vDiscount + vTip + splitAmount + vDeliveryFee - vCoupon - vVipDiscount + vMiscCharge, 2)

        ' originalTotal receives the same charges as the total but none of the order-level
        ' discounts.
        vOriginalTotal = posCommonApi.myMathRound(vOriginalTotal + vTax + vTip + vSplitAmount + vDeliveryFee + vMiscCharge, 2)
        ' Surcharge text containing % is a percentage. Its base is the net after all order
        ' discounts plus this run's tax unless excluded, or the total so far when configured. The
        ' parsed percentage is divided by 100, so 3 becomes 0.03, and on a base of 91.80 that
        ' gives 2.754, rounded to two places. Any other text is taken as a fixed amount.
        If vStrSurcharge.Contains("%") Then
            Dim tempTotalCaculateSurcharge As Double = posCommonApi.myMathRound(vSubTotal - vDiscount - vCoupon - vVipDiscount, 5)
            If getDoNotIncludedTaxForSurcharge() = False Then
                tempTotalCaculateSurcharge += tax
            End If

            If getIsUseTotalToCalculateForSurcharge() = True Then
                tempTotalCaculateSurcharge = vTotal
            End If
            vSurcharge = posCommonApi.myMathRound(tempTotalCaculateSurcharge * posCommonApi.myMathRound(posCommonApi.Val(posCommonApi.getPercentageOff(vStrSurcharge)) / 100, 5), 2)
        Else
            vSurcharge = posCommonApi.myMathRound(posCommonApi.Val(vStrSurcharge), 2)
        End If
        ' The surcharge is added to both totals only after the total-based base above was read, so
        ' it is never part of its own base.
        vTotal = posCommonApi.myMathRound(vTotal + vSurcharge, 2)
        vOriginalTotal = posCommonApi.myMathRound(vOriginalTotal + vSurcharge, 2)

        ' When rounding is on, the rounded total replaces vTotal. The roundOffPennyMethod tag
        ' picks the rule: 0 rounds to the nickel or dime, 1 rounds down to the nickel.
        If isRoundOffAmount = True Then
            Dim roundOffPennyMethod As Integer = getRoundPennyMethod()
            If roundOffPennyMethod = 0 Then
                roundOffTotal = getAfterRoundOffPenny(vTotal)
            ElseIf roundOffPennyMethod = 1 Then
                roundOffTotal = getAfterRoundOffPennyMethod1(vTotal)
            End If

            ' The difference is stored signed. Example: 12.34 rounded to 12.35 stores +0.01, and
            ' 12.37 rounded to 12.35 stores −0.02.
            vRoundOffMoney = posCommonApi.myMathRound(roundOffTotal - vTotal, 2)
            vTotal = roundOffTotal

        Else
            vRoundOffMoney = 0.0
        End If
        ' Example: 100.00 paid on a 91.80 total gives 8.20, and 80.00 paid gives -11.80 still
        ' owed.
        vChangeAmount = vPaidAmount - vTotal
        ' The parent-only count and the return flag are stored last; the flag goes into xmlNote,
        ' where isContainReturnItem reads it.
        totalOrderDishCount = initItemCountOnlyhIncludeParent
        setIsContainReturnItem(isReturnItem)
    End Sub
    ''' <summary>
    ''' True when any request subdish of the dish is a discount item, the same test calculateOrder
    ''' uses when repricing discounts; False for a dish without subdishes.
    ''' </summary>
    Public Function isContainDiscountInDish(ByVal initOrderDish As orderDish) As Boolean
        For Each loopItem As orderSubDish In initOrderDish.vSubDish
            If loopItem.vType = defineVariable.subDishType.request Then
                If takeOrderFunction.isDiscountItem(loopItem.vItemID) = True Then
                    Return True
                End If
            End If
        Next
    End Function
    ''' <summary>
    ''' MemberwiseClone copies field values, so the clone shares the dish lists, customerInfo,
    ''' credit card transaction and partial payment list with this order. Editing a dish in one
    ''' shows in the other, while assigning a scalar field in one does not.
    ''' </summary>
    Public Function ShallowClone() As order
        ShallowClone = DirectCast(Me.MemberwiseClone, order)
    End Function
    ''' <summary>
    ''' Copies by serializing this order and deserializing into a new one, so only what the
    ''' serializer writes is carried over. It throws when deserialization yields Nothing rather than
    ''' returning an empty order.
    ''' </summary>
    Public Function DeepClone() As order
        DeepClone = DirectCast(posCommonApi.deSerializeAnObject(posCommonApi.SerializeAnObject(Me), New order), order)
        If DeepClone Is Nothing Then
            Throw New Exception
        End If
    End Function

    ''' <summary>
    ''' moveDish calls this before selecting the moved line, so only that line ends up selected.
    ''' </summary>
    Public Sub clearCurrentSelect()
        For Each loopDish As orderDish In dish
            loopDish.vIsCurrentSelect = False
            For Each loopSubDish As orderSubDish In loopDish.vSubDish
                loopSubDish.vIsCurrentSelect = False
            Next
        Next
    End Sub
    ''' <summary>
    ''' Returns the ID of the first selected line in list order, checking each dish before its
    ''' subdishes. Subdishes of a selected dish are never examined. Returns an empty string when
    ''' nothing is selected.
    ''' </summary>
    Public Function getCurrentSelectID() As String
        getCurrentSelectID = ""
        For Each loopDish As orderDish In dish
            If loopDish.vIsCurrentSelect = True Then
                Return loopDish.vOrderDishID
            Else
                For Each loopSubDish As orderSubDish In loopDish.vSubDish
                    If loopSubDish.vIsCurrentSelect = True Then
                        Return loopSubDish.vOrderSubDishID
                    End If
                Next
            End If
        Next
    End Function
    ''' <summary>
    ''' Selects lines whose ID equals initID and unselects all others. Dish and subdish IDs are
    ''' compared against the same value, so an ID matching nothing clears the selection.
    ''' </summary>
    Public Sub setCurrentSelect(ByVal initID As String)
        For Each loopDish As orderDish In dish
            If loopDish.vOrderDishID = initID Then
                loopDish.vIsCurrentSelect = True
            Else
                loopDish.vIsCurrentSelect = False
            End If
            For Each loopSubDish As orderSubDish In loopDish.vSubDish
                If loopSubDish.vOrderSubDishID = initID Then
                    loopSubDish.vIsCurrentSelect = True
                Else
                    loopSubDish.vIsCurrentSelect = False
                End If
                loopSubDish = Nothing
            Next
        Next
    End Sub
    ''' <summary>
    ''' Each dish counts as one plus its numOfSubDish; an empty order gives 0.
    ''' </summary>
    Public Function numOfDishAndSubDish() As Integer
        numOfDishAndSubDish = 0
        For Each loopDish As orderDish In dish
            numOfDishAndSubDish = numOfDishAndSubDish + 1 + loopDish.numOfSubDish
        Next
    End Function

    ''' <summary>
    ''' Example: 12.38 has penny 0.08 and becomes 12.40, and 12.32 becomes 12.30. For a negative
    ''' total Math.Floor moves away from zero: -12.34 splits into -12.40 with penny 0.06, giving
    ''' -12.35.
    ''' </summary>
    Private Function getAfterRoundOffPenny(ByVal initAmount As Double) As Double
        Dim afterRoundOffPenny As Double = 0
        Dim wholeNumber As Double = 0
        Dim penny As Double = 0
        Try
            ' Math.Floor truncates down to the dime, so penny ranges from 0 to 0.09. Example: 12.34
            ' gives 123.4, then 123, so wholeNumber is 12.30 and penny is 0.04. 12.37 gives 123,
            ' so wholeNumber is 12.30 and penny is 0.07.
            wholeNumber = posCommonApi.myMathRound(Math.Floor(posCommonApi.myMathRound(initAmount * 10, 5)) / 10, 2)
            penny = posCommonApi.myMathRound(initAmount - wholeNumber, 2)

            ' Pennies up to 0.02 keep the dime, 0.03 to 0.07 move to the nickel, and 0.08 or more
            ' move to the next dime. Example: 12.34 has penny 0.04 and becomes 12.35. 12.37 has
            ' penny 0.07 and becomes 12.35.
            If penny <= 0.02 Then
                penny = 0
            ElseIf (penny >= 0.03 And penny <= 0.07) Then
                penny = 0.05
            ElseIf penny >= 0.08 Then
                penny = 0.1
            End If
            afterRoundOffPenny = wholeNumber + penny
        Catch ex As Exception
            ' If the split fails, the amount is returned unrounded.
            afterRoundOffPenny = initAmount
        End Try
        ' The final rounding removes floating-point noise left by adding the dime part and the
        ' penny step.
        Return posCommonApi.myMathRound(afterRoundOffPenny, 2)
    End Function
    ''' <summary>
    ''' For amounts in whole cents this rounds down to the nickel. Example: 12.39 becomes 12.35 and
    ''' 12.34 becomes 12.30.
    ''' </summary>
    Private Function getAfterRoundOffPennyMethod1(ByVal initAmount As Double) As Double
        Dim afterRoundOffPennyMethod1 As Double = 0
        Dim wholeNumber As Double = 0
        Dim penny As Double = 0
        Try
            ' Method 1 splits down to the dime as method 0 does, so penny ranges from 0 to 0.09.
            wholeNumber = posCommonApi.myMathRound(Math.Floor(posCommonApi.myMathRound(initAmount * 10, 5)) / 10, 2)
            penny = posCommonApi.myMathRound(initAmount - wholeNumber, 2)

            ' Pennies of 0.04 or less keep the dime, and 0.05 to 0.09 become 0.05. Example: 12.33
            ' gives 12.30 with penny 0.03 and stays 12.30. 12.37 gives 12.30 with penny 0.07, and
            ' the result is 12.35.
            If penny <= 0.04 Then
                penny = 0
            ElseIf (penny <= 0.09) Then
                penny = 0.05
            End If
            afterRoundOffPennyMethod1 = wholeNumber + penny
        Catch ex As Exception
            afterRoundOffPennyMethod1 = initAmount
        End Try
        Return posCommonApi.myMathRound(afterRoundOffPennyMethod1, 2)
    End Function
    ''' <summary>
    ''' Rebuilds or removes the preferred-account discounts. The enableLiqourDisc and enableAppeDisc
    ''' tags decide, for the priciest liquor and appetizer dish, whether a new discount is added
    ''' after old ones are removed. Each category has its own Try, so a failure in one does not stop
    ''' the other.
    ''' </summary>
    Public Sub preferredAccountDiscCheck()
        Try
            If posCommonApi.getSingleTagXml(xmlNote, "enableLiqourDisc") Then
                setOrderDishDiscountForLiqourItem(getOrderDishIDForMaxLiquorAmount(), False)
            Else
                setOrderDishDiscountForLiqourItem(getOrderDishIDForMaxLiquorAmount(), True)
            End If
        Catch ex As Exception
        End Try
        Try
            If posCommonApi.getSingleTagXml(xmlNote, "enableAppeDisc") Then
                setOrderDishDiscountForAppetizerItem(getOrderDishIDForMaxAppeAmount(), False)
            Else
                setOrderDishDiscountForAppetizerItem(getOrderDishIDForMaxAppeAmount(), True)
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Picks the appetizer with the highest vPrice. Ties keep the earlier dish, and dishes priced 0
    ''' or less are never picked because the comparison starts from 0. An empty result makes the
    ''' discount setter skip all work.
    ''' </summary>
    Public Function getOrderDishIDForMaxAppeAmount() As String
        getOrderDishIDForMaxAppeAmount = ""
        Dim maxAmount As Double = 0
        Dim maxAmountOrderDishID As String = ""

        For Each lp As orderDish In dish
            If lp.isAppetizer() = True Then
                If maxAmount < lp.vPrice Then
                    maxAmount = lp.vPrice
                    maxAmountOrderDishID = lp.vOrderDishID
                End If
            End If
        Next
        getOrderDishIDForMaxAppeAmount = maxAmountOrderDishID
    End Function
    ''' <summary>
    ''' Same selection as the appetizer version, over liquor dishes.
    ''' </summary>
    Public Function getOrderDishIDForMaxLiquorAmount() As String
        getOrderDishIDForMaxLiquorAmount = ""
        Dim maxAmount As Double = 0
        Dim maxAmountOrderDishID As String = ""

        For Each lp As orderDish In dish
            If lp.vIsLiquor = True Then
                If maxAmount < lp.vPrice Then
                    maxAmount = lp.vPrice
                    maxAmountOrderDishID = lp.vOrderDishID
                End If
            End If
        Next
        getOrderDishIDForMaxLiquorAmount = maxAmountOrderDishID
    End Function
    ''' <summary>
    ''' Removes existing preferred-account liquor discounts and, unless initIsRemovePreferAccount is
    ''' True, adds one to the chosen dish. Nothing happens without a dish ID or when the
    ''' maxDiscAmtForPreferAccount cap is 0, so removal also needs a cap. The new amount is the dish
    ''' price held to the cap. Example: cap 5.00 on a 12.00 liquor gives 5.00; on 3.50 it gives
    ''' 3.50.
    ''' </summary>
    Public Sub setOrderDishDiscountForLiqourItem(ByVal initOrderDishID As String, ByVal initIsRemovePreferAccount As Boolean)
        If initOrderDishID <> "" Then
            Dim tmpDishSubDishDisc As New orderSubDish
            Dim tmpSelDish As New orderDish
            Dim maxDiscountAmount As Double = 0
            Dim newDiscAmount As Double = 0
            Try
                maxDiscountAmount = posCommonApi.myMathRound(posCommonApi.Val(posCommonApi.getSingleTagXml(xmlNote, "maxDiscAmtForPreferAccount")), 2)
                '05.05.2022
            Catch ex As Exception

            End Try

            If maxDiscountAmount = 0 Then
                Return
            End If
            For Each selDish As orderDish In dish
                ' A fresh placeholder per dish, replaced only by a matching discount subdish; the
                ' vOrderDishID test below separates a found subdish from the placeholder. When a
                ' dish has several matches, only the last one is removed in this call.
                tmpDishSubDishDisc = New orderSubDish
                'booking 2888
                For Each tmpLp As orderSubDish In selDish.vSubDish
                    If tmpLp.vType = defineVariable.subDishType.request Then
                        If takeOrderFunction.isDiscountItem(tmpLp.vItemID) = True Then
                            If takeOrderFunction.getDiscountType(tmpLp.vComment) = typeDiscount.preferredAccountDisc Then
                                tmpDishSubDishDisc = tmpLp
                            End If
                        End If
                    End If
                Next
                If selDish.vOrderDishID = initOrderDishID Then
                    tmpSelDish = selDish
                End If
                ' Removal waits until the inner loop ends, since changing vSubDish during its For
                ' Each would stop that enumeration with an exception.
                If tmpDishSubDishDisc.vOrderDishID <> "" Then
                    selDish.vSubDish.Remove(tmpDishSubDishDisc)
                    tmpDishSubDishDisc.vStatus = "Deleted"
                    deletedSubDish.Add(tmpDishSubDishDisc)
                End If
            Next
            If initIsRemovePreferAccount = True Then
            Else
                ' The new discount is added after all removals, so the loop above never removes
                ' the one created in this call.
                If tmpSelDish.vOrderDishID <> "" Then
                    If tmpSelDish.vPrice > maxDiscountAmount Then
                        newDiscAmount = maxDiscountAmount
                    Else
                        newDiscAmount = tmpSelDish.vPrice
                    End If
                    '28062023
                    tmpSelDish.vSubDish.Add(takeOrderFunction.buildNewDiscountSubDish(tmpSelDish, CStr(newDiscAmount), "", CStr(typeDiscount.preferredAccountDisc), "", False, ""))
                End If
            End If
        End If

    End Sub
    ''' <summary>
    ''' Appetizer twin of setOrderDishDiscountForLiqourItem, using the
    ''' maxDiscAmtForPreferAccountAppe cap and the preferredAccountDiscAppe discount type.
    ''' </summary>
    Public Sub setOrderDishDiscountForAppetizerItem(ByVal initOrderDishID As String, ByVal initIsRemovePreferAccount As Boolean)
        If initOrderDishID <> "" Then
            Dim tmpDishSubDishDisc As New orderSubDish
            Dim tmpSelDish As New orderDish
            Dim maxDiscountAmount As Double = 0
            Dim newDiscAmount As Double = 0
            Try
                maxDiscountAmount = posCommonApi.myMathRound(posCommonApi.Val(posCommonApi.getSingleTagXml(xmlNote, "maxDiscAmtForPreferAccountAppe")), 2)
                '05.05.2022
            Catch ex As Exception

            End Try

            If maxDiscountAmount = 0 Then
                Return
            End If
            For Each selDish As orderDish In dish
                tmpDishSubDishDisc = New orderSubDish
                'booking 2888
                For Each tmpLp As orderSubDish In selDish.vSubDish
                    If tmpLp.vType = defineVariable.subDishType.request Then
                        If takeOrderFunction.isDiscountItem(tmpLp.vItemID) = True Then
                            If takeOrderFunction.getDiscountType(tmpLp.vComment) = typeDiscount.preferredAccountDiscAppe Then
                                tmpDishSubDishDisc = tmpLp
                            End If
                        End If
                    End If
                Next
                If selDish.vOrderDishID = initOrderDishID Then
                    tmpSelDish = selDish
                End If
                If tmpDishSubDishDisc.vOrderDishID <> "" Then
                    selDish.vSubDish.Remove(tmpDishSubDishDisc)
                    tmpDishSubDishDisc.vStatus = "Deleted"
                    deletedSubDish.Add(tmpDishSubDishDisc)
                End If
            Next
            If initIsRemovePreferAccount = True Then
            Else
                If tmpSelDish.vOrderDishID <> "" Then
                    If tmpSelDish.vPrice > maxDiscountAmount Then
                        newDiscAmount = maxDiscountAmount
                    Else
                        newDiscAmount = tmpSelDish.vPrice
                    End If
                    '28062023
                    tmpSelDish.vSubDish.Add(takeOrderFunction.buildNewDiscountSubDish(tmpSelDish, CStr(newDiscAmount), "", CStr(typeDiscount.preferredAccountDiscAppe), "", False, ""))
                End If
            End If
        End If

    End Sub
    ''' <summary>
    ''' When initOrderDishID is found, the new dish goes right after that dish and takes its
    ''' category. Every dish's click time is then restamped so click times follow list order.
    ''' Otherwise the dish is appended with a click time one minute after the base. Example: three
    ''' dishes after an insert get base + 1 s, + 3 s and + 5 s, where base is now minus 60 minutes.
    ''' </summary>
    Public Sub addDish(ByVal initOrderDish As orderDish, ByVal initOrderDishID As String)
        Dim orderDishIDIndex As Integer = -1
        Dim nowTime As DateTime = DateTime.Now.AddMinutes(-60)
        Dim addDishIncreatement As Integer = 1
        Dim initDishCategory As String = ""
        For intLoop As Integer = 0 To dish.Count - 1
            If dish(intLoop).vOrderDishID = initOrderDishID Then
                orderDishIDIndex = intLoop
                Exit For
            End If
        Next

        If orderDishIDIndex > -1 Then
            initDishCategory = dish(orderDishIDIndex).vCategory
            initOrderDish.vCategory = initDishCategory
            dish.Insert(orderDishIDIndex + 1, initOrderDish)
            For intLoop As Integer = 0 To dish.Count - 1
                dish(intLoop).vClickTime = nowTime.AddSeconds(addDishIncreatement)
                addDishIncreatement += 2
            Next
        Else
            initOrderDish.vClickTime = nowTime.AddMinutes(addDishIncreatement)
            dish.Add(initOrderDish)

        End If


    End Sub
    ''' <summary>
    ''' Falls back to 0, the nickel-or-dime rule, when the tag cannot be read.
    ''' </summary>
    Public Function getRoundPennyMethod() As Integer
        getRoundPennyMethod = 0
        Try
            getRoundPennyMethod = posCommonApi.Val(posCommonApi.getSingleTagXml(xmlNote, "roundOffPennyMethod"))
        Catch ex As Exception

        End Try

    End Function
    Public Sub setRoundOffPennyMethod(ByVal initMethod As Integer)
        posCommonApi.updateAndAddFieldForXml(xmlNote, "roundOffPennyMethod", initMethod, True)
    End Sub
    Public Sub setIsSplitDishOrder(ByVal initIsSplitDishOrder As Boolean)
        posCommonApi.updateAndAddFieldForXml(xmlNote, "isSplitDishOrder", initIsSplitDishOrder, True)
    End Sub
    Public Function getIsSplitDishOrder() As Boolean
        getIsSplitDishOrder = False
        Try
            getIsSplitDishOrder = posCommonApi.getSingleTagXml(xmlNote, "isSplitDishOrder")
        Catch ex As Exception

        End Try

    End Function

    Public Function getIsCancelGroupDiscount() As Boolean
        getIsCancelGroupDiscount = False
        Try
            getIsCancelGroupDiscount = posCommonApi.getSingleTagXml(xmlNote, "isCancelGroupDiscount")
        Catch ex As Exception

        End Try

    End Function
    Public Sub setIsCancelGroupDiscount(ByVal initIsCancelGroupDiscount As Boolean)
        posCommonApi.updateAndAddFieldForXml(xmlNote, "isCancelGroupDiscount", initIsCancelGroupDiscount, True)
    End Sub

    Public Sub setLastPaidOrderAmount(ByVal initTotal As Double)
        posCommonApi.updateAndAddFieldForXml(xmlNote, "lastPaidOrderAmount", initTotal, True)
    End Sub
    Public Function getlastPaidOrderAmount() As Double
        getlastPaidOrderAmount = 0
        Try
            getlastPaidOrderAmount = posCommonApi.myMathRound(posCommonApi.Val(posCommonApi.getSingleTagXml(xmlNote, "lastPaidOrderAmount")), 2)
        Catch ex As Exception
        End Try
    End Function
    ''' <summary>
    ''' Moves every child dish of initParentDishID into deletedDish. The children are collected
    ''' first and removed in a second loop, because removing from dish while iterating it would
    ''' break the For Each.
    ''' </summary>
    Public Sub deleteDishAsSubDish(ByVal initParentDishID As String, ByVal initUserID As String, ByVal initReason As String)
        Dim tmpLst As New List(Of orderDish)
        For Each lp As orderDish In dish
            If lp.isSubDish = True And lp.getParentOrderDishID = initParentDishID Then
                tmpLst.Add(lp)
            End If
        Next
        For Each lp As orderDish In tmpLst
            With lp
                ' Sent and changed lines get a change status of Deleted. ChangeQt and Modify lines
                ' also get back their previous quantity, and their last quantity is cleared to 0.
                ' Add lines and any other status keep their quantities.
                If .vStatus = "ChangeQt" Then
                    .vQuantity = .vLastQuantity
                    .vLastQuantity = 0
                    .vChangeStatus = "Deleted"
                ElseIf .vStatus = "Sent" Then
                    .vChangeStatus = "Deleted"
                ElseIf .vStatus = "Modify" Then
                    .vQuantity = .vLastQuantity
                    .vLastQuantity = 0
                    .vChangeStatus = "Deleted"
                ElseIf .vStatus = "Add" Then
                    'do nothing
                Else
                    'assume all other value is original value
                End If
            End With
            ' The reason is appended to any existing comment rather than replacing it.
            lp.vComment += initReason
            lp.vStatus = "Deleted"
            lp.vDeletedBy = initUserID
            lp.vDeletedStatus = 1
            Me.deletedDish.Add(lp)
            dish.Remove(lp)
        Next
    End Sub
    ''' <summary>
    ''' Stores the age list and refreshes childrenGuestNo from it straight away, so
    ''' isCertifiedBuffetDish sees the new count.
    ''' </summary>
    Public Sub setChildrenAge(ByVal initChildrenAge As String)
        posCommonApi.updateAndAddFieldForXml(xmlNote, "ChildrenAge", initChildrenAge, True)
        childrenGuestNo = getTotalChildrenGuest()
    End Sub
    Public Function getChildrenAge() As String
        getChildrenAge = ""
        Try
            getChildrenAge = posCommonApi.getSingleTagXml(xmlNote, "ChildrenAge")
        Catch ex As Exception
        End Try
    End Function
    Public Function getTotalChildrenGuest() As Double
        ' The child count is the number of entries takeOrderFunction parses out of the ChildrenAge
        ' tag.
        Return takeOrderFunction.getChildrenAgeList(getChildrenAge()).Count
    End Function
    ''' <summary>
    ''' Split orders always pass. Otherwise the order needs one counted unit per adult and child:
    ''' quantities of all dishes when the restaurant certifies by total item count, else only buffet
    ''' dishes. Example: 2 guests and 1 child need 3, so buffet quantities summing to 2 fail and 3
    ''' pass. With no guests or children the requirement is 0 and any order passes.
    ''' </summary>
    Public Function isCertifiedBuffetDish() As Boolean
        Dim requiredItemCount As Double = posCommonApi.myMathRound(guestNo + childrenGuestNo, 2)
        Dim runningTotalDishCount As Double = 0
        isCertifiedBuffetDish = False

        If splitOrderID <> "" Then
            Return True
        End If
        If isSplitOrder() = True Then
            Return True
        End If
        For Each lpDish As orderDish In vDish
            If defineVariable.restaurant.vIsCertifiedOrderByTotalItem = True Then
                runningTotalDishCount = runningTotalDishCount + lpDish.vQuantity
            Else
                If lpDish.isBuffetDish() = True Then
                    runningTotalDishCount = runningTotalDishCount + lpDish.vQuantity
                End If
            End If
        Next
        If runningTotalDishCount >= requiredItemCount Then
            isCertifiedBuffetDish = True
        End If
    End Function
    ''' <summary>
    ''' Besides writing the tag, this refreshes childrenGuestNo from the stored ages, as the tip,
    ''' misc charge and partial payment setters also do.
    ''' </summary>
    Public Sub setIsSplitOrder(ByVal initIsSplitOrder As Boolean)
        posCommonApi.updateAndAddFieldForXml(xmlNote, "isSplitOrder", initIsSplitOrder, True)
        childrenGuestNo = getTotalChildrenGuest()
    End Sub
    Public Function isSplitOrder() As Boolean
        isSplitOrder = False
        Try
            isSplitOrder = posCommonApi.getSingleTagXml(xmlNote, "isSplitOrder")
        Catch ex As Exception
        End Try
    End Function
    Public Sub setIsTipIncludeTaxForPercentage(ByVal initisTipIncludeTaxForPercentage As Boolean)
        posCommonApi.updateAndAddFieldForXml(xmlNote, "isTipIncludeTaxForPercentage", initisTipIncludeTaxForPercentage, True)
        childrenGuestNo = getTotalChildrenGuest()
    End Sub
    ''' <summary>
    ''' Read by calculateOrder for a percentage tip; False when the tag cannot be read.
    ''' </summary>
    Public Function isTipIncludeTaxForPercentage() As Boolean
        isTipIncludeTaxForPercentage = False
        Try
            isTipIncludeTaxForPercentage = posCommonApi.getSingleTagXml(xmlNote, "isTipIncludeTaxForPercentage")
        Catch ex As Exception
        End Try
    End Function
    Public Sub setisMiscChargeIncludeTaxForPercentage(ByVal initisMiscChargeIncludeTaxForPercentage As Boolean)
        posCommonApi.updateAndAddFieldForXml(xmlNote, "isMiscChargeIncludeTaxForPercentage", initisMiscChargeIncludeTaxForPercentage, True)
        childrenGuestNo = getTotalChildrenGuest()
    End Sub
    Public Function isMiscChargeIncludeTaxForPercentage() As Boolean
        isMiscChargeIncludeTaxForPercentage = False
        Try
            isMiscChargeIncludeTaxForPercentage = posCommonApi.getSingleTagXml(xmlNote, "isMiscChargeIncludeTaxForPercentage")
        Catch ex As Exception
        End Try
    End Function
    ''' <summary>
    ''' Moves a line one step up or down. The ID is looked for among dishes first, then among
    ''' subdishes, and a subdish moves only within its parent's list. A line already at the edge
    ''' stays put and nothing else changes. After a move, the affected list's click times are
    ''' restamped in order and the moved line becomes the only selection.
    ''' </summary>
    Public Sub moveDish(ByVal initOrderDishID As String, ByVal initIsUp As Boolean)
        Dim orderDishIDIndex As Integer = -1
        Dim nowTime As DateTime = DateTime.Now.AddMinutes(-60)
        Dim addDishIncreatement As Integer = 1
        Dim orderSubDishIndex1 As Integer = -1
        Dim orderSubDishIndex2 As Integer = -1
        Dim tmpOrderSubDish As New orderSubDish
        For intLoop As Integer = 0 To dish.Count - 1
            If dish(intLoop).vOrderDishID = initOrderDishID Then
                orderDishIDIndex = intLoop
                Exit For
            End If
        Next
        Dim tmpOrderDish As New orderDish
        If orderDishIDIndex <> -1 Then
            If initIsUp = True Then
                If orderDishIDIndex <> 0 Then
                    tmpOrderDish = dish(orderDishIDIndex)
                    dish.RemoveAt(orderDishIDIndex)
                    ' Example: moving the dish at index 2 up removes it and reinserts it at index
                    ' 1, which is the index then selected.
                    dish.Insert(orderDishIDIndex - 1, tmpOrderDish)
                    For intLoop As Integer = 0 To dish.Count - 1
                        dish(intLoop).vClickTime = nowTime.AddSeconds(addDishIncreatement)
                        addDishIncreatement += 2
                    Next
                    clearCurrentSelect()
                    dish(orderDishIDIndex - 1).vIsCurrentSelect = True
                    Return
                End If
            Else
                If orderDishIDIndex < dish.Count - 1 Then
                    tmpOrderDish = dish(orderDishIDIndex)
                    dish.RemoveAt(orderDishIDIndex)
                    dish.Insert(orderDishIDIndex + 1, tmpOrderDish)

                    For intLoop As Integer = 0 To dish.Count - 1
                        dish(intLoop).vClickTime = nowTime.AddSeconds(addDishIncreatement)
                        addDishIncreatement += 2
                    Next
                    clearCurrentSelect()
                    dish(orderDishIDIndex + 1).vIsCurrentSelect = True
                    Return
                End If
            End If
        Else
            orderSubDishIndex1 = -1
            orderSubDishIndex2 = -1
            ' The nested search stops at the first match; orderSubDishIndex1 holds the parent
            ' dish's index and orderSubDishIndex2 the subdish's position within it.
            For intLoop As Integer = 0 To dish.Count - 1
                For intLoop1 As Integer = 0 To dish(intLoop).vSubDish.Count - 1
                    If dish(intLoop).vSubDish(intLoop1).vOrderSubDishID = initOrderDishID Then
                        orderSubDishIndex1 = intLoop
                        orderSubDishIndex2 = intLoop1
                        Exit For
                    End If
                Next
                If orderSubDishIndex1 <> -1 Then
                    Exit For
                End If
            Next
            If orderSubDishIndex2 <> -1 Then
                If initIsUp = True Then
                    If orderSubDishIndex2 <> 0 Then
                        tmpOrderSubDish = dish(orderSubDishIndex1).vSubDish(orderSubDishIndex2)
                        dish(orderSubDishIndex1).vSubDish.RemoveAt(orderSubDishIndex2)
                        dish(orderSubDishIndex1).vSubDish.Insert(orderSubDishIndex2 - 1, tmpOrderSubDish)
                        For intLoop As Integer = 0 To dish(orderSubDishIndex1).vSubDish.Count - 1
                            ' Only this parent's subdishes are restamped; dish click times stay as
                            ' they were.
                            dish(orderSubDishIndex1).vSubDish(intLoop).vClickTime = nowTime.AddSeconds(addDishIncreatement)
                            addDishIncreatement += 2
                        Next
                        clearCurrentSelect()
                        dish(orderSubDishIndex1).vSubDish(orderSubDishIndex2 - 1).vIsCurrentSelect = True
                        Return
                    End If
                Else
                    If orderSubDishIndex2 < dish(orderSubDishIndex1).vSubDish.Count - 1 Then
                        tmpOrderSubDish = dish(orderSubDishIndex1).vSubDish(orderSubDishIndex2)
                        dish(orderSubDishIndex1).vSubDish.RemoveAt(orderSubDishIndex2)
                        dish(orderSubDishIndex1).vSubDish.Insert(orderSubDishIndex2 + 1, tmpOrderSubDish)
                        For intLoop As Integer = 0 To dish(orderSubDishIndex1).vSubDish.Count - 1
                            dish(orderSubDishIndex1).vSubDish(intLoop).vClickTime = nowTime.AddSeconds(addDishIncreatement)
                            addDishIncreatement += 2
                        Next
                        clearCurrentSelect()
                        dish(orderSubDishIndex1).vSubDish(orderSubDishIndex2 + 1).vIsCurrentSelect = True
                        Return
                    End If
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Appends a numbered entry with time, note and operator to a nested block kept under the
    ''' modifyClosedOrderNote tag. Entries are numbered from 1, and modifyCount holds the last
    ''' number. Example: with modifyCount 2 the new entry uses modifyCountDate3, modifyCountNote3
    ''' and modifyCountOperator3, and modifyCount becomes 3. The time comes from
    ''' posCommonApi.getServerTime.
    ''' </summary>
    Public Sub addModifyClosedOrderNote(ByVal initOperatorName As String, ByVal initRemark As String)
        Dim modifyClosedOrderNote As String = ""
        Dim modifyClosedOrderNoteCount As Integer
        Try
            modifyClosedOrderNote = posCommonApi.getSingleTagXml(xmlNote, "modifyClosedOrderNote")
        Catch ex As Exception
        End Try
        modifyClosedOrderNoteCount = posCommonApi.Val(posCommonApi.getSingleTagXml(modifyClosedOrderNote, "modifyCount"))
        modifyClosedOrderNoteCount += 1
        posCommonApi.updateAndAddFieldForXml(modifyClosedOrderNote, "modifyCountDate" & modifyClosedOrderNoteCount, posCommonApi.getServerTime(), True)
        posCommonApi.updateAndAddFieldForXml(modifyClosedOrderNote, "modifyCountNote" & modifyClosedOrderNoteCount, initRemark, True)
        posCommonApi.updateAndAddFieldForXml(modifyClosedOrderNote, "modifyCountOperator" & modifyClosedOrderNoteCount, initOperatorName, True)
        posCommonApi.updateAndAddFieldForXml(modifyClosedOrderNote, "modifyCount", modifyClosedOrderNoteCount, True)
        ' The edits above change only the local block, so it has to be written back into xmlNote.
        posCommonApi.updateAndAddFieldForXml(xmlNote, "modifyClosedOrderNote", modifyClosedOrderNote, True)
    End Sub
    ''' <summary>
    ''' Reads entries 1 to modifyCount in order into returnData objects. A missing block gives count
    ''' 0 and an empty list. An error while reading stops the loop, and the entries read so far are
    ''' returned.
    ''' </summary>
    Public Function getListModifyCloseOrderNote() As List(Of returnData)
        getListModifyCloseOrderNote = New List(Of returnData)
        Try
            Dim modifyClosedOrderNote As String = ""
            Dim modifyClosedOrderNoteCount As Integer
            Try
                modifyClosedOrderNote = posCommonApi.getSingleTagXml(xmlNote, "modifyClosedOrderNote")
            Catch ex As Exception
            End Try
            modifyClosedOrderNoteCount = posCommonApi.Val(posCommonApi.getSingleTagXml(modifyClosedOrderNote, "modifyCount"))
            Dim tmpreturndata As New returnData
            Try
                Dim runningCount As Integer = 0
                For intLoop1 As Integer = 0 To modifyClosedOrderNoteCount - 1
                    runningCount += 1
                    tmpreturndata = New returnData
                    tmpreturndata.vModifyOrderTime = posCommonApi.getSingleTagXml(modifyClosedOrderNote, "modifyCountDate" & runningCount)
                    tmpreturndata.vModifyOrderBy = posCommonApi.getSingleTagXml(modifyClosedOrderNote, "modifyCountOperator" & runningCount)
                    tmpreturndata.vComment = posCommonApi.getSingleTagXml(modifyClosedOrderNote, "modifyCountNote" & runningCount)
                    getListModifyCloseOrderNote.Add(tmpreturndata)
                Next
            Catch ex As Exception
            End Try
        Catch ex As Exception
            Return getListModifyCloseOrderNote
        End Try

    End Function

    Public Sub setIsContainReturnItem(ByVal IsContainReturnItem As Boolean)
        posCommonApi.updateAndAddFieldForXml(xmlNote, "isContainReturnItem", IsContainReturnItem, True)
    End Sub
    Public Function isContainReturnItem() As Boolean
        isContainReturnItem = False
        Try
            isContainReturnItem = posCommonApi.getSingleTagXml(xmlNote, "isContainReturnItem")
        Catch ex As Exception
        End Try
    End Function
    ''' <summary>
    ''' Split orders always pass; otherwise the liquor count found below is compared with
    ''' initRequestTotalItem.
    ''' </summary>
    Public Function isCertifiedLiquorDish(ByVal initRequestTotalItem As Integer) As Boolean
        Dim requiredItemCount As Double = initRequestTotalItem
        Dim runningTotalDishCount As Double = 0
        isCertifiedLiquorDish = False

        If splitOrderID <> "" Then
            Return True
        End If
        If isSplitOrder() = True Then
            Return True
        End If
        For Each loopItem As orderDish In vDish
            If loopItem.vIsLiquor = True Then
                runningTotalDishCount = runningTotalDishCount + 1
                Exit For
            End If
        Next

        If runningTotalDishCount >= requiredItemCount Then
            isCertifiedLiquorDish = True
        End If
    End Function
    Public Sub setCreditCardProcessingTryCount(ByVal initCount As Double)
        posCommonApi.updateAndAddFieldForXml(xmlNote, "creditCardProcessingTryCount", initCount, True)
    End Sub
    Public Function getCreditCardProcessingTryCount() As Double
        getCreditCardProcessingTryCount = 0
        Try
            getCreditCardProcessingTryCount = posCommonApi.myMathRound(posCommonApi.Val(posCommonApi.getSingleTagXml(xmlNote, "creditCardProcessingTryCount")), 2)
        Catch ex As Exception

        End Try
    End Function

    Public Sub setDoNotIncludedTaxForSurcharge(ByVal initDoNotIncludedTaxForSurcharge As Boolean)
        posCommonApi.updateAndAddFieldForXml(xmlNote, "doNotIncludedTaxForSurcharge", initDoNotIncludedTaxForSurcharge, True)
    End Sub
    Public Function getDoNotIncludedTaxForSurcharge() As Boolean
        getDoNotIncludedTaxForSurcharge = False
        Try
            getDoNotIncludedTaxForSurcharge = posCommonApi.getSingleTagXml(xmlNote, "doNotIncludedTaxForSurcharge")
        Catch ex As Exception

        End Try
    End Function
    Public Sub setIsUseTaxIncludedForLiqour(ByVal initIsUseTaxIncludedForLiqour As Boolean)
        posCommonApi.updateAndAddFieldForXml(xmlNote, "isUseTaxIncludedForLiqour", initIsUseTaxIncludedForLiqour, True)
    End Sub
    Public Function getIsUseTaxIncludedForLiqour() As Boolean
        getIsUseTaxIncludedForLiqour = False
        Try
            getIsUseTaxIncludedForLiqour = posCommonApi.getSingleTagXml(xmlNote, "isUseTaxIncludedForLiqour")
        Catch ex As Exception
        End Try
    End Function
    ''' <summary>
    ''' True when any dish is not liquor; an empty order returns False.
    ''' </summary>
    Private Function isContainFoodForLiqour() As Boolean
        isContainFoodForLiqour = False

        For Each loopItem As orderDish In dish
            If loopItem.vIsLiquor = False Then
                isContainFoodForLiqour = True
            End If
        Next
    End Function
    ''' <summary>
    ''' Reprices liquor dishes and their subdishes as original unit price times quantity. When the
    ''' order also has food, the original unit prices are used unchanged. An all-liquor order first
    ''' has the tax taken out of each unit price. Example: unit 11.00, quantity 2 and tax rate 0.10
    ''' give 10.00 per unit and a line of 20.00.
    ''' </summary>
    Public Sub changeToBeforeTaxPriceForOriginalPriceForLiqour(ByVal initIsContainFood As Boolean)
        If initIsContainFood = True Then
            '20220210
            For Each tmpOrderDish As orderDish In dish
                If tmpOrderDish.vIsLiquor = True Then
                    tmpOrderDish.vPrice = posCommonApi.myMathRound(tmpOrderDish.getOriginalUnitPrice() * tmpOrderDish.vQuantity, 2)
                    For Each tmpSubDish As orderSubDish In tmpOrderDish.vSubDish
                        tmpSubDish.vPrice = posCommonApi.myMathRound(tmpSubDish.getOriginalUnitPrice() * tmpSubDish.vQuantity, 2)
                    Next
                End If
            Next
        Else
            For Each tmpOrderDish As orderDish In dish
                If tmpOrderDish.vIsLiquor = True Then
                    tmpOrderDish.vPrice = posCommonApi.myMathRound(getUnitPriceBeforeTaxPriceFromOriginalUnitPrice(tmpOrderDish.getOriginalUnitPrice()) * tmpOrderDish.vQuantity, 2)
                    For Each tmpSubDish As orderSubDish In tmpOrderDish.vSubDish
                        tmpSubDish.vPrice = posCommonApi.myMathRound(getUnitPriceBeforeTaxPriceFromOriginalUnitPrice(tmpSubDish.getOriginalUnitPrice()) * tmpSubDish.vQuantity, 2)
                    Next
                End If
            Next
        End If

    End Sub
    ''' <summary>
    ''' Takes tax out of a tax-included unit price using the order's taxRate. Example: 10.80 at 0.08
    ''' gives 10.00.
    ''' </summary>
    Public Function getUnitPriceBeforeTaxPriceFromOriginalUnitPrice(ByVal initPrice As Double) As Double
        Return posCommonApi.myMathRound(initPrice / (1 + taxRate), 2)
    End Function
    Public Function isUseFreeCouponInfo() As Boolean
        isUseFreeCouponInfo = False
        Try
            isUseFreeCouponInfo = posCommonApi.getSingleTagXml(xmlNote, "isUseFreeCouponInfo")
        Catch ex As Exception
            isUseFreeCouponInfo = False
        End Try
    End Function
    Public Sub setIsUseFreeCouponInfo(ByVal initIsUseFreeCouponInfo As Boolean)
        Try
            posCommonApi.updateAndAddFieldForXml(xmlNote, "isUseFreeCouponInfo", initIsUseFreeCouponInfo, True)
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' If a free coupon is recorded, clears the coupon settings and the stored eligible amount. It
    ''' then removes the first dish flagged as a free-coupon item. Returning right after Remove ends
    ''' the For Each before it continues over the changed list, so one call removes at most one such
    ''' dish. The removed dish does not go to deletedDish.
    ''' </summary>
    Public Sub removeFreeCouponItem()
        If isUseFreeCouponInfo() = True Then
            vIsCouponByPercent = False
            vCouponRate = 0
            vCoupon = 0
            setIsUseFreeCouponInfo(False)
            setFreeItemEligibleAmountForOrder(0)
        End If
        For Each loopItem As orderDish In vDish
            If loopItem.isFreeCouponItem = True Then
                Try
                    vDish.Remove(loopItem)
                    Return
                Catch ex As Exception
                End Try
            End If
        Next
    End Sub
    Public Sub setOrderPrepaidPaidByName(ByVal initOrderPayByCardName As String)
        posCommonApi.updateAndAddFieldForXml(xmlNote, "orderPayByCardName", initOrderPayByCardName, True)
    End Sub
    ''' <summary>
    ''' Unlike most getters here, this has no Try, so an error from getSingleTagXml reaches the
    ''' caller.
    ''' </summary>
    Public Function getOrderPrepaidPaidByName() As String
        getOrderPrepaidPaidByName = posCommonApi.getSingleTagXml(xmlNote, "orderPayByCardName")
    End Function
    Public Sub setOrderPrepaidPaidByValue(ByVal initOrderPayByCardValue As String)
        posCommonApi.updateAndAddFieldForXml(xmlNote, "orderPayByCardValue", initOrderPayByCardValue, True)
    End Sub
    Public Function getOrderPrepaidPaidByValue() As String
        getOrderPrepaidPaidByValue = posCommonApi.getSingleTagXml(xmlNote, "orderPayByCardValue")
    End Function
    Public Sub setIsUseSelectTimeForWebOrder(ByVal initIsUseSelectTimeForWebOrder As Boolean)
        posCommonApi.updateAndAddFieldForXml(xmlNote, "isUseSelectTimeForWebOrder", initIsUseSelectTimeForWebOrder, True)
    End Sub
    Public Function getIsUseSelectTimeForWebOrder() As Boolean
        getIsUseSelectTimeForWebOrder = False
        Try
            getIsUseSelectTimeForWebOrder = posCommonApi.getSingleTagXml(xmlNote, "isUseSelectTimeForWebOrder")
        Catch ex As Exception
            getIsUseSelectTimeForWebOrder = False
        End Try
    End Function
    Public Function getOrderFromPlatform() As Integer
        getOrderFromPlatform = 0
        Try
            getOrderFromPlatform = posCommonApi.Val(posCommonApi.getSingleTagXml(xmlNote, "orderFromPlatform"))
        Catch ex As Exception
            getOrderFromPlatform = 0
        End Try
    End Function
    Public Sub setOrderFromPlatform(ByVal initOrderFromPlatform As Integer)
        Try
            posCommonApi.updateAndAddFieldForXml(xmlNote, "orderFromPlatform", initOrderFromPlatform, True)
        Catch ex As Exception
        End Try
    End Sub

    Public Function getFreeItemEligibleAmountForOrder() As Double
        getFreeItemEligibleAmountForOrder = 0
        Try
            getFreeItemEligibleAmountForOrder = posCommonApi.myMathRound(posCommonApi.Val(posCommonApi.getSingleTagXml(xmlNote, "freeItemEligibleAmountForOrder")), 2)
        Catch ex As Exception
            getFreeItemEligibleAmountForOrder = 0
        End Try
    End Function
    Public Sub setFreeItemEligibleAmountForOrder(ByVal initFreeItemEligibleAmountForOrder As Double)
        Try
            posCommonApi.updateAndAddFieldForXml(xmlNote, "freeItemEligibleAmountForOrder", initFreeItemEligibleAmountForOrder, True)
        Catch ex As Exception
        End Try
    End Sub
    Public Sub setCouponType(ByVal initCouponType As Integer)
        posCommonApi.updateAndAddFieldForXml(xmlNote, "couponType", initCouponType, True)
    End Sub
    Public Function getCouponType() As Integer
        getCouponType = 0
        Try
            getCouponType = posCommonApi.myMathRound(posCommonApi.Val(posCommonApi.getSingleTagXml(xmlNote, "couponType")), 2)
        Catch ex As Exception
        End Try
    End Function

    Public Sub setWebOrderPaymentID(ByVal initWebOrderPaymentID As String)
        posCommonApi.updateAndAddFieldForXml(xmlNote, "webOrderPaymentID", initWebOrderPaymentID, True)
    End Sub
    Public Function getWebOrderPaymentID() As String
        getWebOrderPaymentID = ""
        Try
            getWebOrderPaymentID = posCommonApi.getSingleTagXml(xmlNote, "webOrderPaymentID")
        Catch ex As Exception
        End Try
    End Function
    Public Sub setWebOrderPaymentAmount(ByVal initWebOrderPaymentAmount As Double)
        posCommonApi.updateAndAddFieldForXml(xmlNote, "webOrderPaymentAmount", initWebOrderPaymentAmount, True)
    End Sub
    Public Function getWebOrderPaymentAmount() As Double
        getWebOrderPaymentAmount = 0
        Try
            getWebOrderPaymentAmount = posCommonApi.myMathRound(posCommonApi.Val(posCommonApi.getSingleTagXml(xmlNote, "webOrderPaymentAmount")), 5)
        Catch ex As Exception
        End Try
    End Function
    Public Sub setWebOrderTimeZone(ByVal initWebOrderTimeZone As String)
        posCommonApi.updateAndAddFieldForXml(xmlNote, "webOrderTimeZone", initWebOrderTimeZone, True)
    End Sub
    Public Function getWebOrderTimeZone() As String
        getWebOrderTimeZone = ""
        Try
            getWebOrderTimeZone = posCommonApi.getSingleTagXml(xmlNote, "webOrderTimeZone")
        Catch ex As Exception
        End Try
    End Function
    Public Sub setPickupOptional1(ByVal initPickupOptional1 As String)
        posCommonApi.updateAndAddFieldForXml(xmlNote, "pickupOptional1", initPickupOptional1, True)
    End Sub
    Public Function getPickupOptional1() As String
        getPickupOptional1 = ""
        Try
            getPickupOptional1 = posCommonApi.getSingleTagXml(xmlNote, "pickupOptional1")
        Catch ex As Exception
        End Try
    End Function
    Public Sub setDeliveryOptional1(ByVal initDeliveryOptional1 As String)
        posCommonApi.updateAndAddFieldForXml(xmlNote, "deliveryOptional1", initDeliveryOptional1, True)
    End Sub
    Public Function getDeliveryOptional1() As String
        getDeliveryOptional1 = ""
        Try
            getDeliveryOptional1 = posCommonApi.getSingleTagXml(xmlNote, "deliveryOptional1")
        Catch ex As Exception
        End Try
    End Function
    Public Sub setStayOptional1(ByVal initStayOptional1 As String)
        posCommonApi.updateAndAddFieldForXml(xmlNote, "stayOptional1", initStayOptional1, True)
    End Sub
    Public Function getStayOptional1() As String
        getStayOptional1 = ""
        Try
            getStayOptional1 = posCommonApi.getSingleTagXml(xmlNote, "stayOptional1")
        Catch ex As Exception
        End Try
    End Function
    Public Sub setSurchargeManually(ByVal initIsSurchargeManaully As Boolean)
        posCommonApi.updateAndAddFieldForXml(xmlNote, "isSurchargeManaully", initIsSurchargeManaully, True)
    End Sub
    Public Function getSurchargeManually() As Boolean
        getSurchargeManually = False
        Try
            getSurchargeManually = posCommonApi.getSingleTagXml(xmlNote, "isSurchargeManaully")
        Catch ex As Exception
        End Try
    End Function
    Public Sub setIsUsePartialPayment(ByVal initIsUsePartialPayment As Boolean)
        posCommonApi.updateAndAddFieldForXml(xmlNote, "isUsePartialPayment", initIsUsePartialPayment, True)
        childrenGuestNo = getTotalChildrenGuest()
    End Sub
    Public Function isUsePartialPayment() As Boolean
        isUsePartialPayment = False
        Try
            isUsePartialPayment = posCommonApi.getSingleTagXml(xmlNote, "isUsePartialPayment")
        Catch ex As Exception
        End Try
    End Function
    Public Sub setTotalPartialPaymentAmount(ByVal initTotalPartialPaymentAmount As Double)
        posCommonApi.updateAndAddFieldForXml(xmlNote, "totalPartialPaymentAmount", initTotalPartialPaymentAmount, True)
    End Sub
    Public Function getTotalPartialPaymentAmount() As Double
        getTotalPartialPaymentAmount = 0
        Try
            getTotalPartialPaymentAmount = posCommonApi.myMathRound(posCommonApi.Val(posCommonApi.getSingleTagXml(xmlNote, "totalPartialPaymentAmount")), 5)
        Catch ex As Exception

        End Try
    End Function
    Public Sub setPaymentBalance(ByVal initPaymentBalance As Double)
        posCommonApi.updateAndAddFieldForXml(xmlNote, "paymentBalance", initPaymentBalance, True)
    End Sub
    Public Function getPaymentBalance() As Double
        getPaymentBalance = 0
        Try
            getPaymentBalance = posCommonApi.myMathRound(posCommonApi.Val(posCommonApi.getSingleTagXml(xmlNote, "paymentBalance")), 5)
        Catch ex As Exception
        End Try
    End Function
    ''' <summary>
    ''' Entries are stored as one text joined by CRLF, with no separator before the first.
    ''' getPartialPaymentInfoInList splits on the same separator and drops empty pieces.
    ''' </summary>
    Public Sub addPartialPaymentInfo(ByVal initPartialPaymentInfo As String)
        Dim runningpartialPaymentInfos As String = getPartialPaymentInfos()
        If runningpartialPaymentInfos = "" Then
            runningpartialPaymentInfos = initPartialPaymentInfo
        Else
            runningpartialPaymentInfos += vbCrLf & initPartialPaymentInfo
        End If
        posCommonApi.updateAndAddFieldForXml(xmlNote, "partialPaymentInfos", runningpartialPaymentInfos, True)
    End Sub
    Public Sub setPartialPaymentInfos(ByVal initPartialPaymentInfos As String)
        posCommonApi.updateAndAddFieldForXml(xmlNote, "partialPaymentInfos", initPartialPaymentInfos, True)
    End Sub
    Public Function getPartialPaymentInfos() As String
        getPartialPaymentInfos = ""
        Try
            getPartialPaymentInfos = posCommonApi.getSingleTagXml(xmlNote, "partialPaymentInfos")
        Catch ex As Exception

        End Try
    End Function
    Public Function getPartialPaymentInfoInList() As List(Of String)
        Dim runningpartialPaymentInfos As String = getPartialPaymentInfos()
        getPartialPaymentInfoInList = New List(Of String)
        Try
            getPartialPaymentInfoInList = runningpartialPaymentInfos.Split(New String() {vbCrLf}, StringSplitOptions.RemoveEmptyEntries).ToList()
        Catch ex As Exception

        End Try


    End Function
    ''' <summary>
    ''' Rescales every child dish of a parent when the parent quantity changes, keeping each child's
    ''' unit price and its quantity ratio to the parent. Sent children first record their quantity
    ''' as last quantity and turn to ChangeQt. Example: a child with quantity 2 and price 6.00,
    ''' under a parent going from 1 to 3, gets unit price 3.00, quantity 6 and price 18.00. Both
    ''' quantities used as divisors must be non-zero.
    ''' </summary>
    Public Sub addAndRemoveDishAsSubDish(ByVal initParentDishID As String, ByVal initOriginalParentDishQty As Double, ByVal initNewSubDishQty As Double, ByVal initUserID As String)
        Dim tmpLst As New List(Of orderDish)
        For Each lp As orderDish In dish
            If lp.isSubDish = True And lp.getParentOrderDishID = initParentDishID Then
                tmpLst.Add(lp)
            End If
        Next
        Dim initSubDishPrice As Double = 0
        For Each lp As orderDish In tmpLst
            With lp
                If .vStatus = "Sent" Then
                    .vLastQuantity = .vQuantity
                    .vStatus = "ChangeQt"
                End If
                initSubDishPrice = .vPrice / .vQuantity
                .vQuantity = (.vQuantity / initOriginalParentDishQty) * initNewSubDishQty
                .vPrice = .vQuantity * initSubDishPrice
            End With
        Next
    End Sub
    ''' <summary>
    ''' Counts the child dishes linked to the parent ID, whatever their status.
    ''' </summary>
    Public Function getTotalCountAutoDishForParentDishSelection(ByVal initParentDishID As String) As Integer
        getTotalCountAutoDishForParentDishSelection = 0
        For Each lp As orderDish In dish
            If lp.isSubDish = True And lp.getParentOrderDishID = initParentDishID Then
                getTotalCountAutoDishForParentDishSelection = getTotalCountAutoDishForParentDishSelection + 1
            End If
        Next

    End Function
    ''' <summary>
    ''' Starts from the total of the last calculateOrder and takes off tip, delivery fee, surcharge
    ''' and misc charge. It then subtracts the full price, subdishes included, of dishes flagged as
    ''' not coupon-eligible. Example: total 60.00, tip 5.00, delivery 3.00 and misc 2.00 leave
    ''' 50.00; an excluded 8.00 dish with a 1.00 subdish brings it to 41.00. Run calculateOrder
    ''' first so total is current.
    ''' </summary>
    Public Function getEligibleTotalForCouponAmount() As Double
        Dim eligibleTotalForCouponAmount As Double = total - tip - deliveryFee - surcharge - miscCharge
        Dim excludeCouponTotal As Double = 0
        For Each lp As orderDish In dish
            If lp.getIsNoEligibleCouponForItem = True Then
                excludeCouponTotal += lp.vPrice
                For Each subDishLp As orderSubDish In lp.vSubDish
                    excludeCouponTotal += subDishLp.vPrice
                Next
            End If
        Next
        eligibleTotalForCouponAmount = posCommonApi.myMathRound(eligibleTotalForCouponAmount - excludeCouponTotal, 2)
        Return eligibleTotalForCouponAmount
    End Function
    Public Sub setAppVersion(ByVal initAppVersion As String)
        posCommonApi.updateAndAddFieldForXml(xmlNote, "appVersion", initAppVersion, True)
    End Sub
    Public Function getAppVersion() As String
        getAppVersion = ""
        Try
            getAppVersion = posCommonApi.getSingleTagXml(xmlNote, "appVersion")
        Catch ex As Exception
        End Try
    End Function
    ''' <summary>
    ''' Marks the dish with the given ID as Deleted by the user, moves it to deletedDish and then
    ''' deletes its child dishes. The reason is appended only to the children's comments, not the
    ''' parent's. Any exception is swallowed.
    ''' </summary>
    Public Sub removeItemFromOrder(ByVal initOrderDishID As String, ByVal initUserID As String, ByVal initReason As String)
        Try

            Dim tmpDish As New orderDish
            For Each lp As orderDish In dish
                If lp.vOrderDishID = initOrderDishID Then
                    tmpDish = lp
                    Exit For
                End If
            Next
            tmpDish.vStatus = "Deleted"
            tmpDish.vDeletedBy = initUserID
            tmpDish.vDeletedStatus = 1
            vDeletedDish.Add(tmpDish)
            vDish.Remove(tmpDish)
            deleteDishAsSubDish(tmpDish.vOrderDishID, initUserID, initReason)
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Same steps as the ID overload, but takes the dish object, so no search is needed.
    ''' </summary>
    Public Sub removeItemFromOrder(ByVal initOrderDish As orderDish, ByVal initUserID As String, ByVal initReason As String)
        Try

            Dim tmpDish As New orderDish
            tmpDish = initOrderDish
            tmpDish.vStatus = "Deleted"
            tmpDish.vDeletedBy = initUserID
            tmpDish.vDeletedStatus = 1
            vDeletedDish.Add(tmpDish)
            vDish.Remove(tmpDish)
            deleteDishAsSubDish(tmpDish.vOrderDishID, initUserID, initReason)
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Iterates a copy of the list because each removal changes dish. The Contains check skips
    ''' child dishes that an earlier parent removal already took out. The final Clear empties
    ''' whatever is left, but dishes removed that way are not added to deletedDish.
    ''' </summary>
    Public Sub clearAllDishItems(ByVal initUserID As String, ByVal initReason As String)
        Try

            For Each lp As orderDish In dish.ToList()
                If dish.Contains(lp) Then
                    removeItemFromOrder(lp, initUserID, initReason)
                End If
            Next
        Catch ex As Exception
        End Try
        dish.Clear()
    End Sub
    Public Function isOverideGroupDiscountByAdvanceSetting() As Boolean
        isOverideGroupDiscountByAdvanceSetting = False
        Try
            isOverideGroupDiscountByAdvanceSetting = posCommonApi.getSingleTagXml(xmlNote, "isOverideGroupDiscountByAdvanceSetting")
        Catch ex As Exception
            isOverideGroupDiscountByAdvanceSetting = False
        End Try
    End Function
    Public Sub setIsOverideGroupDiscountByAdvanceSetting(ByVal initIsOverideGroupDiscountByAdvanceSetting As Boolean)
        posCommonApi.updateAndAddFieldForXml(xmlNote, "isOverideGroupDiscountByAdvanceSetting", initIsOverideGroupDiscountByAdvanceSetting, True)
    End Sub
    ''' <summary>
    ''' For each discount request subdish flagged for advance-setting override, looks up the tag
    ''' named by initPrepaidPaidByValue in the subdish's override XML, falling back to
    ''' getOriginalDisc. A non-empty value is written into the P tag of the subdish's vItemID.
    ''' Subdishes without the flag are left untouched.
    ''' </summary>
    Public Sub setOverRideDiscountByPaymentType(ByVal initPrepaidPaidByValue As String)
        Dim tmpPrepaidPaidByValue As String = ""
        For Each lp As orderDish In vDish
            For Each subDishLp As orderSubDish In lp.vSubDish
                If subDishLp.vType = defineVariable.subDishType.request And subDishLp.vItemID.Contains("<Disc>Disc</Disc>") = True Then
                    If subDishLp.isOverideDiscountByAdvanceSetting() = True Then
                        'Jan 21, 2023
                        tmpPrepaidPaidByValue = posCommonApi.getSingleTagXml(subDishLp.getIsOverideDiscountByAdvanceSettingXml, initPrepaidPaidByValue)
                        If tmpPrepaidPaidByValue = "" Then
                            tmpPrepaidPaidByValue = subDishLp.getOriginalDisc()
                        End If
                        If tmpPrepaidPaidByValue <> "" Then
                            posCommonApi.updateAndAddFieldForXml(subDishLp.vItemID, "P", tmpPrepaidPaidByValue, False)
                        End If
                    End If
                End If
            Next
        Next
    End Sub
    Public Sub setCallingNo(ByVal initCallingNo As Double)
        posCommonApi.updateAndAddFieldForXml(xmlNote, "CallingNo", initCallingNo, True)
    End Sub
    Public Function getCallingNo() As Double
        getCallingNo = 0
        Try
            getCallingNo = posCommonApi.myMathRound(posCommonApi.Val(posCommonApi.getSingleTagXml(xmlNote, "CallingNo")), 2)
        Catch ex As Exception
        End Try
    End Function
    Public Sub setLastCreditCardTranID(ByVal initLastCreditCardTranID As String)
        posCommonApi.updateAndAddFieldForXml(xmlNote, "lastCreditCardTranID", initLastCreditCardTranID, True)
    End Sub
    Public Function getLastCreditCardTranID() As String
        getLastCreditCardTranID = ""
        Try
            getLastCreditCardTranID = posCommonApi.getSingleTagXml(xmlNote, "lastCreditCardTranID")
        Catch ex As Exception
        End Try
    End Function
    Public Sub setEnableTimeTrack(ByVal initEnableTimeTrack As Boolean)
        posCommonApi.updateAndAddFieldForXml(xmlNote, "enableTimeTrack", initEnableTimeTrack, True)
    End Sub
    Public Function getEnableTimeTrack() As Boolean
        getEnableTimeTrack = False
        Try
            getEnableTimeTrack = posCommonApi.getSingleTagXml(xmlNote, "enableTimeTrack")
        Catch ex As Exception
        End Try
    End Function
    Public Sub setReedemPointForReward(ByVal initReedemPointForReward As Double)
        posCommonApi.updateAndAddFieldForXml(xmlNote, "reedemPointForReward", initReedemPointForReward, True)
    End Sub
    Public Function getReedemPointForReward() As Double
        getReedemPointForReward = 0
        Try
            getReedemPointForReward = posCommonApi.myMathRound(posCommonApi.getSingleTagXml(xmlNote, "reedemPointForReward"), 2)
        Catch ex As Exception
        End Try
    End Function
    Public Sub setIsReedemPointRewardAlready(ByVal initIsReedemPointRewardAlready As Boolean)
        posCommonApi.updateAndAddFieldForXml(xmlNote, "isReedemPointRewardAlready", initIsReedemPointRewardAlready, True)
    End Sub
    Public Function getIsReedemPointRewardAlready() As Boolean
        getIsReedemPointRewardAlready = False
        Try
            getIsReedemPointRewardAlready = posCommonApi.getSingleTagXml(xmlNote, "isReedemPointRewardAlready")
        Catch ex As Exception
        End Try
    End Function
    Public Sub setListPartialPayementXml(ByVal initListPartialPayementXml As String)
        posCommonApi.updateAndAddFieldForXml(xmlNote, "listPartialPayementXml", initListPartialPayementXml, True)
    End Sub
    Public Function getListPartialPayementXml() As String
        getListPartialPayementXml = ""
        Try
            getListPartialPayementXml = posCommonApi.getSingleTagXml(xmlNote, "listPartialPayementXml")
        Catch ex As Exception
        End Try
    End Function
    ''' <summary>
    ''' Sums vPayAmount over listPartialPayement and stores the result under
    ''' totalPartialPaymentAmount; an empty list stores 0.
    ''' </summary>
    Public Sub calculatePartialAmountTotal()
        Dim initTotal As Double = 0
        For Each lp As partialPayment In listPartialPayement
            initTotal += lp.vPayAmount
        Next
        setTotalPartialPaymentAmount(initTotal)
    End Sub
    ''' <summary>
    ''' Clearing the list before recalculating sets the stored total to 0. The flag is then turned
    ''' off, which also refreshes childrenGuestNo through setIsUsePartialPayment.
    ''' </summary>
    Public Sub restPartialPaymentAmount()
        listPartialPayement.Clear()
        calculatePartialAmountTotal()
        setIsUsePartialPayment(False)
    End Sub

    ''' <summary>
    ''' Matches on payment type ID; the first match returns True.
    ''' </summary>
    Public Function isExistEGiftcardInPartialPayment(initGiftCardID As String) As Boolean
        isExistEGiftcardInPartialPayment = False
        For Each lp As partialPayment In listPartialPayement
            If lp.vPaymentTypeID = initGiftCardID Then
                Return True
            End If
        Next
    End Function
    Public Sub setIsUseOfflinePartialPayment(ByVal initIsUseOfflinePartialPayment As Boolean)
        posCommonApi.updateAndAddFieldForXml(xmlNote, "isUseOfflinePartialPayment", initIsUseOfflinePartialPayment, True)
    End Sub
    Public Function getIsUseOfflinePartialPayment() As Boolean
        getIsUseOfflinePartialPayment = False
        Try
            getIsUseOfflinePartialPayment = posCommonApi.getSingleTagXml(xmlNote, "isUseOfflinePartialPayment")
        Catch ex As Exception
        End Try
    End Function
    ''' <summary>
    ''' Clears the coupon, marks it manual and recalculates, so the totals no longer include the
    ''' reward. The points to redeem are reset only after the recalculation.
    ''' </summary>
    Public Sub cancelReedemPointsForReward()
        vIsCouponByPercent = False
        vCoupon = 0
        vCouponRate = 0
        setCouponType(typeCoupon.manualCoupon)
        calculateOrder()
        setReedemPointForReward(0)
    End Sub

    Public Sub setDoNotSaveOrderInCreditCardTran(ByVal initDoNotSaveOrderInCreditCardTran As Boolean)
        posCommonApi.updateAndAddFieldForXml(xmlNote, "doNotSaveOrderInCreditCardTran", initDoNotSaveOrderInCreditCardTran, True)
    End Sub
    Public Function getDoNotSaveOrderInCreditCardTran() As Boolean
        getDoNotSaveOrderInCreditCardTran = False
        Try
            getDoNotSaveOrderInCreditCardTran = posCommonApi.getSingleTagXml(xmlNote, "doNotSaveOrderInCreditCardTran")
        Catch ex As Exception
        End Try
    End Function
    Public Sub setCurrentSplitPartialCheckCount(ByVal initCurrentSplitPartialCheckCount As Integer)
        posCommonApi.updateAndAddFieldForXml(xmlNote, "currentSplitPartialCheckCount", initCurrentSplitPartialCheckCount, True)
    End Sub
    Public Function getCurrentSplitPartialCheckCount() As Integer
        getCurrentSplitPartialCheckCount = 0
        Try
            getCurrentSplitPartialCheckCount = posCommonApi.myMathRound(posCommonApi.Val(posCommonApi.getSingleTagXml(xmlNote, "currentSplitPartialCheckCount")), 5)
        Catch ex As Exception
        End Try
    End Function
    ''' <summary>
    ''' Builds one entry's fields in an empty string and wraps them in partialPaymentInfo tags, the
    ''' tag removePartialPaymentInfo splits on.
    ''' </summary>
    Public Function buildPartialPaymentInfo(ByVal initOrderID As String, ByVal initInvoiceNo As Double, ByVal initPaymentType As String, ByVal initPaidAmount As Double, ByVal initPaymentTypeID As String) As String
        buildPartialPaymentInfo = ""
        posCommonApi.updateAndAddFieldForXml(buildPartialPaymentInfo, "partialOrderID", initOrderID, True)
        posCommonApi.updateAndAddFieldForXml(buildPartialPaymentInfo, "partialOrderInvoiceNo", initInvoiceNo, True)
        posCommonApi.updateAndAddFieldForXml(buildPartialPaymentInfo, "partialPaymentType", initPaymentType, True)
        posCommonApi.updateAndAddFieldForXml(buildPartialPaymentInfo, "partialPaidAmount", initPaidAmount, True)
        posCommonApi.updateAndAddFieldForXml(buildPartialPaymentInfo, "partialPaymentTypeID", initPaymentTypeID, True)
        buildPartialPaymentInfo = "<partialPaymentInfo>" & buildPartialPaymentInfo & "</partialPaymentInfo>"
    End Function
    ''' <summary>
    ''' Parses all stored entries, drops the first one whose order ID matches, then rebuilds the
    ''' stored text from the rest and recomputes the paid total and balance. Example: an order total
    ''' of 100.00 with 30.00 and 20.00 left gives a paid total of 50.00 and a balance of 50.00. The
    ''' balance uses total from the last calculateOrder.
    ''' </summary>
    Public Function removePartialPaymentInfo(ByVal initOrderID As String) As Boolean
        Dim runningPartialPaymentInfos As String = getPartialPaymentInfos()
        Dim runningPartialPayments As New List(Of partialOrderPayment)
        removePartialPaymentInfo = False
        Dim removeTmp As New partialOrderPayment
        Dim runningTotalPaidAmount As Double
        Try
            Dim runningPartialPaymentInfo As List(Of String) = posCommonApi.getListFromXml(runningPartialPaymentInfos, "partialPaymentInfo")
            For Each loopItem As String In runningPartialPaymentInfo
                removeTmp = New partialOrderPayment
                removeTmp.vOrderID = posCommonApi.getSingleTagXml(loopItem, "partialOrderID")
                removeTmp.vOrderInvoiceNo = posCommonApi.myMathRound(posCommonApi.Val(posCommonApi.getSingleTagXml(loopItem, "partialOrderInvoiceNo")), 5)
                removeTmp.vPaymentType = posCommonApi.getSingleTagXml(loopItem, "partialPaymentType")
                removeTmp.vPaidAmount = posCommonApi.myMathRound(posCommonApi.Val(posCommonApi.getSingleTagXml(loopItem, "partialPaidAmount")), 2)
                removeTmp.vPaymentTypeID = posCommonApi.getSingleTagXml(loopItem, "partialPaymentTypeID")
                runningPartialPayments.Add(removeTmp)
            Next
        Catch ex As Exception

        End Try
        removeTmp = New partialOrderPayment
        For Each loopItem As partialOrderPayment In runningPartialPayments
            If loopItem.vOrderID = initOrderID Then
                removeTmp = loopItem
                Exit For
            End If
        Next
        Try
            runningPartialPayments.Remove(removeTmp)
            removePartialPaymentInfo = True
        Catch ex As Exception
        End Try
        ' The stored text is cleared before each remaining entry is added back, since
        ' addPartialPaymentInfo appends to what is stored.
        setPartialPaymentInfos("")
        runningTotalPaidAmount = 0
        For Each loopItem As partialOrderPayment In runningPartialPayments

            addPartialPaymentInfo(buildPartialPaymentInfo(loopItem.vOrderID, loopItem.vOrderInvoiceNo, loopItem.vPaymentType, loopItem.vPaidAmount, loopItem.vPaymentTypeID))
            runningTotalPaidAmount = runningTotalPaidAmount + loopItem.vPaidAmount
        Next
        setTotalPartialPaymentAmount(posCommonApi.myMathRound(runningTotalPaidAmount, 2))
        setPaymentBalance(posCommonApi.myMathRound(total - runningTotalPaidAmount, 2))
    End Function

    Public Sub setIsReedemPointRewardAfterPay(ByVal initIsReedemPointRewardAfterPay As Boolean)
        posCommonApi.updateAndAddFieldForXml(xmlNote, "isReedemPointRewardAfterPay", initIsReedemPointRewardAfterPay, True)
    End Sub
    Public Function getIsReedemPointRewardAfterPay() As Boolean
        getIsReedemPointRewardAfterPay = False
        Try
            getIsReedemPointRewardAfterPay = posCommonApi.getSingleTagXml(xmlNote, "isReedemPointRewardAfterPay")
        Catch ex As Exception
        End Try
    End Function
    Public Sub setPartialPaymentTotalTip(ByVal initPartialPaymentTotalTip As Double)
        posCommonApi.updateAndAddFieldForXml(xmlNote, "partialPaymentTotalTip", initPartialPaymentTotalTip, True)
    End Sub
    Public Function getPartialPaymentTotalTip() As Double
        getPartialPaymentTotalTip = 0
        Try
            getPartialPaymentTotalTip = posCommonApi.myMathRound(posCommonApi.getSingleTagXml(xmlNote, "partialPaymentTotalTip"), 2)
        Catch ex As Exception
        End Try
    End Function
    Public Sub setIsUseTotalToCalculateForSurcharge(ByVal initIsUseTotalToCalculateForSurcharge As Boolean)
        posCommonApi.updateAndAddFieldForXml(xmlNote, "isUseTotalToCalculateForSurcharge", initIsUseTotalToCalculateForSurcharge, True)
    End Sub
    Public Function getIsUseTotalToCalculateForSurcharge() As Boolean
        getIsUseTotalToCalculateForSurcharge = False
        Try
            getIsUseTotalToCalculateForSurcharge = posCommonApi.getSingleTagXml(xmlNote, "isUseTotalToCalculateForSurcharge")
        Catch ex As Exception
        End Try
    End Function
End Class

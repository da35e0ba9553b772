''' <summary>
''' A purchase order header. The money and quantity fields are stored independently, and no setter
''' recomputes another. After line items change, the caller must set each total, subtotal, balance
''' and quantity itself.
''' </summary>
Public Class PO
    ''' <summary>
    ''' Class-level Dim makes each field Private, so outside code reaches the fields only through
    ''' the v-prefixed properties. Every string field starts as "" rather than Nothing, but the
    ''' setters store whatever is passed, so Nothing can still come back after it has been assigned.
    ''' </summary>
    Dim ID As String = ""
    ''' <summary>
    ''' customerID and vendorID sit on the same order and neither is required. A new PO holds "" in
    ''' both, and nothing here rejects an order that still has either one empty.
    ''' </summary>
    Dim customerID As String = ""
    Dim shipTerm As String = ""
    Dim shipMethod As String = ""
    Dim job As String = ""
    Dim paymentTerm As String = ""
    Dim salePerson As String = ""
    Dim description As String = ""
    Dim orderBy As String = ""
    Dim paymentID As String = ""
    ''' <summary>
    ''' poNum is a Double. Whole numbers up to 9,007,199,254,740,992 (2^53) are exact; above that,
    ''' neighbouring numbers can share one value.
    ''' </summary>
    Dim poNum As Double = 0
    ''' <summary>
    ''' The dates start at DateTime.MinValue to mean "not set". Check for it before doing
    ''' arithmetic, because subtracting any positive span from MinValue throws.
    ''' </summary>
    Dim deliveryDate As DateTime = DateTime.MinValue
    ''' <summary>
    ''' No order is kept among orderDate, expectDate and deliveryDate. A delivery date earlier than
    ''' the order date is stored as given, so any check on that sequence has to run before the
    ''' setters are called.
    ''' </summary>
    Dim orderDate As DateTime = DateTime.MinValue
    Dim expectDate As DateTime = DateTime.MinValue
    Dim status As String = ""
    Dim vendorAccountNo As String = ""
    Dim vendorTel As String = ""
    Dim vendorInvoiceNo As String = ""
    ''' <summary>
    ''' Amounts are Doubles, so decimal cents don't add exactly: 0.1 + 0.2 gives
    ''' 0.30000000000000004. Round before comparing or showing a total.
    ''' </summary>
    Dim totalCost As Double = 0
    ''' <summary>
    ''' creditBottle and creditAmount are separate figures, and neither is subtracted from total or
    ''' balance here. A caller that changes a credit must work out its effect on the other totals
    ''' itself.
    ''' </summary>
    Dim creditBottle As Double = 0
    Dim total As Double = 0
    Dim totalRebate As Double = 0
    Dim balance As Double = 0
    Dim creditAmount As Double = 0
    Dim subtotal As Double = 0
    Dim invoiceDeposit As Double = 0
    ''' <summary>
    ''' Quantities are Doubles, so fractional counts such as 2.5 are kept. totalQty and totalCase
    ''' have no fixed ratio: setting 24 units derives no case count.
    ''' </summary>
    Dim totalQty As Double = 0
    Dim totalCase As Double = 0
    ''' <summary>
    ''' No relation between actualPay, total and balance is enforced. Each keeps whatever was last
    ''' assigned.
    ''' </summary>
    Dim actualPay As Double = 0
    ''' <summary>
    ''' typePO defaults to 0 and status to "", and both accept any value without a check.
    ''' </summary>
    Dim typePO As Integer = 0
    ''' <summary>
    ''' isClosed and closeddate are separate fields. Setting vIsClosed doesn't stamp vCloseddate,
    ''' and clearing it leaves the date as it was.
    ''' </summary>
    Dim isClosed As Boolean = False
    Dim remark As String = ""
    Dim operatorID As String = ""
    Dim operatorName As String = ""
    Dim storeID As String = ""
    Dim tranAction As String = ""
    Dim vendorID As String = ""
    ''' <summary>
    ''' lastUpdateTime and sychroTime start at MinValue and no setter stamps them. After a change to
    ''' any other property, they still show whatever time was last assigned.
    ''' </summary>
    Dim lastUpdateTime As DateTime = DateTime.MinValue
    Dim sychroTime As DateTime = DateTime.MinValue
    Dim closeddate As DateTime = DateTime.MinValue

    ''' <summary>
    ''' strDiscount and discount aren't linked. Text put in vStrDiscount is never parsed into
    ''' vDiscount, and writing vDiscount leaves vStrDiscount unchanged.
    ''' </summary>
    Dim strDiscount As String = ""
    ''' <summary>
    ''' discount has no range check, so a negative value or one above 100 is stored as it is.
    ''' Nothing here says whether it is a rate or an amount.
    ''' </summary>
    Dim discount As Double = 0

    ''' <summary>
    ''' The vendor's company name, phone and account number are kept on the order itself, apart from
    ''' vendorID. Nothing here keeps them matching the vendor that id names.
    ''' </summary>
    Dim vendorCompanyName As String = ""

    ''' <summary>
    ''' Like every property in the class, the getter returns the backing field and the setter
    ''' overwrites it. There is no check, no event and no effect on any other field.
    ''' </summary>
    Public Property vVendorCompanyName() As String
        Get
            Return vendorCompanyName
        End Get
        Set(ByVal Value As String)
            vendorCompanyName = Value
        End Set
    End Property

    Public Property vTotalQty() As Double
        Get
            Return totalQty
        End Get
        Set(ByVal Value As Double)
            totalQty = Value
        End Set
    End Property

    Public Property vTotalCase() As Double
        Get
            Return totalCase
        End Get
        Set(ByVal Value As Double)
            totalCase = Value
        End Set
    End Property

    Public Property vActualPay() As Double
        Get
            Return actualPay
        End Get
        Set(ByVal Value As Double)
            actualPay = Value
        End Set
    End Property
    ''' <summary>
    ''' Any Integer is kept, so a typePO of 0 can't be told apart from an order whose type was never
    ''' set.
    ''' </summary>
    Public Property vTypePO() As Integer
        Get
            Return typePO
        End Get
        Set(ByVal Value As Integer)
            typePO = Value
        End Set
    End Property
    ''' <summary>
    ''' No getter or setter in the class reads isClosed, so a closed order's totals, dates and
    ''' status can still be changed through the properties.
    ''' </summary>
    Public Property vIsClosed() As Boolean
        Get
            Return isClosed
        End Get
        Set(ByVal Value As Boolean)
            isClosed = Value
        End Set
    End Property
    Public Property vRemark() As String
        Get
            Return remark
        End Get
        Set(ByVal Value As String)
            remark = Value
        End Set
    End Property
    Public Property vOperatorID() As String
        Get
            Return operatorID
        End Get
        Set(ByVal Value As String)
            operatorID = Value
        End Set
    End Property
    Public Property vOperatorName() As String
        Get
            Return operatorName
        End Get
        Set(ByVal Value As String)
            operatorName = Value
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
    Public Property vTranAction() As String
        Get
            Return tranAction
        End Get
        Set(ByVal Value As String)
            tranAction = Value
        End Set
    End Property
    Public Property vVendorID() As String
        Get
            Return vendorID
        End Get
        Set(ByVal Value As String)
            vendorID = Value
        End Set
    End Property

    ''' <summary>
    ''' Setting any other property leaves this value alone. To record when an edit happened, the
    ''' caller assigns it after making the edit.
    ''' </summary>
    Public Property vLastUpdateTime() As DateTime
        Get
            Return lastUpdateTime
        End Get
        Set(ByVal Value As DateTime)
            lastUpdateTime = Value
        End Set
    End Property
    Public Property vSychroTime() As DateTime
        Get
            Return sychroTime
        End Get
        Set(ByVal Value As DateTime)
            sychroTime = Value
        End Set
    End Property
    ''' <summary>
    ''' The setter accepts any date, including one before vOrderDate. To mark the close date as
    ''' unset again, assign DateTime.MinValue, the value the field starts with.
    ''' </summary>
    Public Property vCloseddate() As DateTime
        Get
            Return closeddate
        End Get
        Set(ByVal Value As DateTime)
            closeddate = Value
        End Set
    End Property
    Public Property vStrDiscount() As String
        Get
            Return strDiscount
        End Get
        Set(ByVal Value As String)
            strDiscount = Value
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

    Public Property vVendorAccountNo() As String
        Get
            Return vendorAccountNo
        End Get
        Set(ByVal Value As String)
            vendorAccountNo = Value
        End Set
    End Property
    Public Property vVendorTel() As String
        Get
            Return vendorTel
        End Get
        Set(ByVal Value As String)
            vendorTel = Value
        End Set
    End Property
    Public Property vVendorInvoiceNo() As String
        Get
            Return vendorInvoiceNo
        End Get
        Set(ByVal Value As String)
            vendorInvoiceNo = Value
        End Set
    End Property
    ''' <summary>
    ''' totalCost and total are separate fields, so setting one leaves the other unchanged and the
    ''' two can differ by any amount.
    ''' </summary>
    Public Property vTotalCost() As Double
        Get
            Return totalCost
        End Get
        Set(ByVal Value As Double)
            totalCost = Value
        End Set
    End Property
    Public Property vCreditBottle() As Double
        Get
            Return creditBottle
        End Get
        Set(ByVal Value As Double)
            creditBottle = Value
        End Set
    End Property
    ''' <summary>
    ''' When rounding a total for display, note that Math.Round defaults to banker's rounding.
    ''' Math.Round(0.125, 2) gives 0.12, not 0.13, unless MidpointRounding.AwayFromZero is passed.
    ''' </summary>
    Public Property vTotal() As Double
        Get
            Return total
        End Get
        Set(ByVal Value As Double)
            total = Value
        End Set
    End Property
    Public Property vTotalRebate() As Double
        Get
            Return totalRebate
        End Get
        Set(ByVal Value As Double)
            totalRebate = Value
        End Set
    End Property
    ''' <summary>
    ''' The balance may be negative or larger than the total. Nothing compares it with vTotal,
    ''' vActualPay or vInvoiceDeposit.
    ''' </summary>
    Public Property vBalance() As Double
        Get
            Return balance
        End Get
        Set(ByVal Value As Double)
            balance = Value
        End Set
    End Property
    Public Property vCreditAmount() As Double
        Get
            Return creditAmount
        End Get
        Set(ByVal Value As Double)
            creditAmount = Value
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
    Public Property vInvoiceDeposit() As Double
        Get
            Return invoiceDeposit
        End Get
        Set(ByVal Value As Double)
            invoiceDeposit = Value
        End Set
    End Property
    ''' <summary>
    ''' Status text is stored with its case and spaces as given. Under VB's default Option Compare
    ''' Binary, "Closed" and "closed" are not equal when compared with =.
    ''' </summary>
    Public Property vStatus() As String
        Get
            Return status
        End Get
        Set(ByVal Value As String)
            status = Value
        End Set
    End Property
    ''' <summary>
    ''' vID is a string and vPoNum a Double. The two identifiers are stored separately, and nothing
    ''' checks that they refer to the same order.
    ''' </summary>
    Public Property vID() As String
        Get
            Return ID
        End Get
        Set(ByVal Value As String)
            ID = Value
        End Set
    End Property
    Public Property vCustomerID() As String
        Get
            Return customerID
        End Get
        Set(ByVal Value As String)
            customerID = Value
        End Set
    End Property
    Public Property vShipTerm() As String
        Get
            Return shipTerm
        End Get
        Set(ByVal Value As String)
            shipTerm = Value
        End Set
    End Property
    Public Property vShipMethod() As String
        Get
            Return shipMethod
        End Get
        Set(ByVal Value As String)
            shipMethod = Value
        End Set
    End Property
    Public Property vJob() As String
        Get
            Return job
        End Get
        Set(ByVal Value As String)
            job = Value
        End Set
    End Property
    Public Property vPaymentTerm() As String
        Get
            Return paymentTerm
        End Get
        Set(ByVal Value As String)
            paymentTerm = Value
        End Set
    End Property
    Public Property vSalePerson() As String
        Get
            Return salePerson
        End Get
        Set(ByVal Value As String)
            salePerson = Value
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
    Public Property vOrderBy() As String
        Get
            Return orderBy
        End Get
        Set(ByVal Value As String)
            orderBy = Value
        End Set
    End Property
    Public Property vPaymentID() As String
        Get
            Return paymentID
        End Get
        Set(ByVal Value As String)
            paymentID = Value
        End Set
    End Property
    ''' <summary>
    ''' Any Double is stored, including negatives, fractions and NaN. For example, 9007199254740993
    ''' assigned here reads back as 9007199254740992, and any = comparison with a NaN value is
    ''' False.
    ''' </summary>
    Public Property vPoNum() As Double
        Get
            Return poNum
        End Get
        Set(ByVal Value As Double)
            poNum = Value
        End Set
    End Property
    ''' <summary>
    ''' The value is stored unchanged, including its Kind. DateTime comparisons look only at ticks,
    ''' so a Utc date and a Local date with the same clock digits compare equal even though they
    ''' mean different moments.
    ''' </summary>
    Public Property vDeliveryDate() As DateTime
        Get
            Return deliveryDate
        End Get
        Set(ByVal Value As DateTime)
            deliveryDate = Value
        End Set
    End Property
    Public Property vOrderDate() As DateTime
        Get
            Return orderDate
        End Get
        Set(ByVal Value As DateTime)
            orderDate = Value
        End Set
    End Property
    ''' <summary>
    ''' expectDate is not derived from orderDate plus a payment or ship term. A caller that wants a
    ''' default expected date must compute it and then assign it here.
    ''' </summary>
    Public Property vExpectDate() As DateTime
        Get
            Return expectDate
        End Get
        Set(ByVal Value As DateTime)
            expectDate = Value
        End Set
    End Property
End Class

''' <summary>
''' Holds one line of a purchase order or inventory count as plain data: product and vendor
''' references; ordered, received, counted and imported quantities; case packing, prices and costs;
''' dates; and a status string. Every field is a Private class-level Dim behind a v-prefixed
''' property whose setter stores the value unchanged. No total is computed here, so vTotalPrice,
''' vTotalCaseCost and vDifferentQty hold whatever the caller assigned and do not follow later
''' changes to quantities or prices. Callers must keep those related values consistent themselves.
''' </summary>
Public Class poItem
    Dim ID As String = ""
    Dim status As String = ""
    Dim productID As String = ""
    Dim description As String = ""

    ''' <summary>
    ''' Quantities are Doubles, so partial units such as 0.5 are accepted, and nothing here stops
    ''' receivedQty from exceeding qty.
    ''' </summary>
    Dim qty As Double = 0
    ''' <summary>
    ''' Stored as a Double while poID is a String; these are separate fields, and no link between
    ''' them is kept.
    ''' </summary>
    Dim poNum As Double = 0
    Dim receivedQty As Double = 0
    Dim invImportQt As Double = 0

    Dim poID As String = ""
    Dim numOfCase As Double = 0
    Dim rebate As Double = 0
    Dim unitPrice As Double = 0
    Dim unitCost As Double = 0
    Dim originalUnitPrice As Double = 0
    Dim creditBottle As Double = 0
    Dim qtyInCase As Double = 0
    Dim caseCost As Double = 0
    Dim barCode As String = ""
    Dim totalCaseCost As Double = 0
    Dim totalPrice As Double = 0
    ''' <summary>
    ''' The brackets are needed because Type is a reserved keyword in Visual Basic; the field
    ''' defaults to 0, and vType accepts any Integer.
    ''' </summary>
    Dim [type] As Integer = 0
    Dim lastOnHandQty As Double = 0
    Dim orderDate As DateTime = DateTime.MinValue
    Dim countQty As Double = 0
    Dim differentQty As Double = 0
    Dim vendorID As String = ""
    Dim vendorItemID As String = ""
    Dim vendorInvoiceNo As String = ""
    ''' <summary>
    ''' Unlike orderDate and expireDate, which start at DateTime.MinValue, this date is plain text
    ''' with no parsing or format check.
    ''' </summary>
    Dim purchaseDate As String = ""
    Dim expireDate As DateTime = DateTime.MinValue
    ''' <summary>
    ''' Kept separately from expireDate: setting this flag does not clear or change expireDate, so
    ''' an item can hold both a date and the flag at once.
    ''' </summary>
    Dim noExpireDate As Boolean = False
    ''' <summary>
    ''' name(1) declares an array whose upper bound is 1, so it has two slots, index 0 and index 1,
    ''' and both are Nothing until filled.
    ''' </summary>
    Dim name(1) As String
    ''' <summary>
    ''' The getter returns the array object itself, so writing an element of the returned array
    ''' changes this item's data. The setter swaps in the caller's array, which may be of any length
    ''' or Nothing, so two slots are guaranteed only while the default array is still in place.
    ''' </summary>
    Public Property vName() As String()
        Get
            Return name
        End Get
        Set(ByVal Value As String())
            name = Value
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
    Public Property vVendorItemID() As String
        Get
            Return vendorItemID
        End Get
        Set(ByVal Value As String)
            vendorItemID = Value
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
    Public Property vPurchaseDate() As String
        Get
            Return purchaseDate
        End Get
        Set(ByVal Value As String)
            purchaseDate = Value
        End Set
    End Property
    Public Property vExpireDate() As DateTime
        Get
            Return expireDate
        End Get
        Set(ByVal Value As DateTime)
            expireDate = Value
        End Set
    End Property
    Public Property vNoExpireDate() As Boolean
        Get
            Return noExpireDate
        End Get
        Set(ByVal Value As Boolean)
            noExpireDate = Value
        End Set
    End Property

    ''' <summary>
    ''' countQty, differentQty and lastOnHandQty are independent fields, and differentQty is never
    ''' worked out from the other two here, so after a count the caller must set each one.
    ''' </summary>
    Public Property vCountQty() As Double
        Get
            Return countQty
        End Get
        Set(ByVal Value As Double)
            countQty = Value
        End Set
    End Property
    Public Property vDifferentQty() As Double
        Get
            Return differentQty
        End Get
        Set(ByVal Value As Double)
            differentQty = Value
        End Set
    End Property
    Public Property vLastOnHandQty() As Double
        Get
            Return lastOnHandQty
        End Get
        Set(ByVal Value As Double)
            lastOnHandQty = Value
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


    Public Property vType() As Integer
        Get
            Return [type]
        End Get
        Set(ByVal Value As Integer)
            [type] = Value
        End Set
    End Property
    ''' <summary>
    ''' Holds only the value last assigned: if qty is 10 at unitPrice 2.5 and 25 is stored, it still
    ''' reads 25 after qty becomes 12.
    ''' </summary>
    Public Property vTotalPrice() As Double
        Get
            Return totalPrice
        End Get
        Set(ByVal Value As Double)
            totalPrice = Value
        End Set
    End Property
    ''' <summary>
    ''' Not derived from numOfCase and caseCost: 3 cases at 12 gives 36 only if the caller assigns
    ''' 36.
    ''' </summary>
    Public Property vTotalCaseCost() As Double
        Get
            Return totalCaseCost
        End Get
        Set(ByVal Value As Double)
            totalCaseCost = Value
        End Set
    End Property
    Public Property vBarCode() As String
        Get
            Return barCode
        End Get
        Set(ByVal Value As String)
            barCode = Value
        End Set
    End Property

    Public Property vCaseCost() As Double
        Get
            Return caseCost
        End Get
        Set(ByVal Value As Double)
            caseCost = Value
        End Set
    End Property
    Public Property vNumOfCase() As Double
        Get
            Return numOfCase
        End Get
        Set(ByVal Value As Double)
            numOfCase = Value
        End Set
    End Property
    Public Property vRebate() As Double
        Get
            Return rebate
        End Get
        Set(ByVal Value As Double)
            rebate = Value
        End Set
    End Property

    Public Property vUnitPrice() As Double
        Get
            Return unitPrice
        End Get
        Set(ByVal Value As Double)
            unitPrice = Value
        End Set
    End Property
    Public Property vUnitCost() As Double
        Get
            Return unitCost
        End Get
        Set(ByVal Value As Double)
            unitCost = Value
        End Set
    End Property
    Public Property vOriginalUnitPrice() As Double
        Get
            Return originalUnitPrice
        End Get
        Set(ByVal Value As Double)
            originalUnitPrice = Value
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
    ''' qtyInCase and numOfCase are never multiplied together here, and qty is not derived from
    ''' them.
    ''' </summary>
    Public Property vQtyInCase() As Double
        Get
            Return qtyInCase
        End Get
        Set(ByVal Value As Double)
            qtyInCase = Value
        End Set
    End Property

    Public Property vPOID() As String
        Get
            Return poID
        End Get
        Set(ByVal Value As String)
            poID = Value
        End Set
    End Property
    Public Property vID() As String
        Get
            Return ID
        End Get
        Set(ByVal Value As String)
            ID = Value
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
    Public Property vProductID() As String
        Get
            Return productID
        End Get
        Set(ByVal Value As String)
            productID = Value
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
    Public Property vQty() As Double
        Get
            Return qty
        End Get
        Set(ByVal Value As Double)
            qty = Value
        End Set
    End Property
    Public Property vPoNum() As Double
        Get
            Return poNum
        End Get
        Set(ByVal Value As Double)
            poNum = Value
        End Set
    End Property
    Public Property vReceivedQty() As Double
        Get
            Return receivedQty
        End Get
        Set(ByVal Value As Double)
            receivedQty = Value
        End Set
    End Property
    Public Property vInvImportQt() As Double
        Get
            Return invImportQt
        End Get
        Set(ByVal Value As Double)
            invImportQt = Value
        End Set
    End Property

End Class

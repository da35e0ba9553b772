''' <summary>
''' Data holder for a gift card offered for sale: value, discount, total, quantity and stock
''' figures, dates and an active flag behind v-prefixed properties. getTotalAmountPaid derives the
''' total from value, discount and quantity and writes it back into the total field, so vTotal
''' reflects the last call. A remark is kept inside xmlSetting through the shared XML helpers rather
''' than in a field of its own.
''' </summary>
Public Class giftCardSell
    Dim ID As String
    Dim cardValue As Double
    Dim discount As Double
    Dim total As Double
    Dim position As Double
    Dim type As Integer
    Dim xmlSetting As String
    Dim storeID As String
    Dim expireDate As Date
    Dim instock As Double
    Dim currentSellQty As Double
    Dim lastUpdateTime As Date
    Dim sychroTime As Date
    Dim createdDate As Date
    Dim active As Boolean
    Dim qty As Double

    Public Property vQty() As Double
        Get
            Return qty
        End Get
        Set(ByVal value As Double)
            qty = value
        End Set
    End Property

    Public Property vActive() As Boolean
        Get
            Return active
        End Get
        Set(ByVal value As Boolean)
            active = value
        End Set
    End Property
    Public Property vCreatedDate() As Date
        Get
            Return createdDate
        End Get
        Set(ByVal value As Date)
            createdDate = value
        End Set
    End Property

    Public Property vID() As String
        Get
            Return ID
        End Get
        Set(ByVal value As String)
            ID = value
        End Set
    End Property
    Public Property vCardValue() As Double
        Get
            Return cardValue
        End Get
        Set(ByVal value As Double)
            cardValue = value
        End Set
    End Property
    Public Property vDiscount() As Double
        Get
            Return discount
        End Get
        Set(ByVal value As Double)
            discount = value
        End Set
    End Property
    Public Property vTotal() As Double
        Get
            Return total
        End Get
        Set(ByVal value As Double)
            total = value
        End Set
    End Property
    Public Property vPosition() As Double
        Get
            Return position
        End Get
        Set(ByVal value As Double)
            position = value
        End Set
    End Property
    Public Property vType() As Integer
        Get
            Return type
        End Get
        Set(ByVal value As Integer)
            type = value
        End Set
    End Property

    Public Property vXmlSetting() As String
        Get
            Return xmlSetting
        End Get
        Set(ByVal value As String)
            xmlSetting = value
        End Set
    End Property
    Public Property vStoreID() As String
        Get
            Return storeID
        End Get
        Set(ByVal value As String)
            storeID = value
        End Set
    End Property
    Public Property vExpireDate() As Date
        Get
            Return expireDate
        End Get
        Set(ByVal value As Date)
            expireDate = value
        End Set
    End Property
    Public Property vInstock() As Double
        Get
            Return instock
        End Get
        Set(ByVal value As Double)
            instock = value
        End Set
    End Property
    Public Property vCurrentSellQty() As Double
        Get
            Return currentSellQty
        End Get
        Set(ByVal value As Double)
            currentSellQty = value
        End Set
    End Property
    Public Property vLastUpdateTime() As Date
        Get
            Return lastUpdateTime
        End Get
        Set(ByVal value As Date)
            lastUpdateTime = value
        End Set
    End Property
    Public Property vSychroTime() As Date
        Get
            Return sychroTime
        End Get
        Set(ByVal value As Date)
            sychroTime = value
        End Set
    End Property

    ''' <summary>
    ''' Blank values: zero amounts and quantities, inactive, giftSellType.none as the type and
    ''' CDateNothing() for all four dates.
    ''' </summary>
    Public Sub New()
        ID = ""
        cardValue = 0
        discount = 0
        total = 0
        position = 0
        type = giftSellType.none
        xmlSetting = ""
        storeID = ""
        expireDate = CDateNothing()
        instock = 0
        currentSellQty = 0
        lastUpdateTime = CDateNothing()
        sychroTime = CDateNothing()
        createdDate = CDateNothing()
        active = False
        qty = 0
    End Sub

    ''' <summary>
    ''' Charges cardValue minus discount per card, multiplied by qty when qty is positive, and
    ''' rounds through myMathRound with 2 digits; qty of 0 or less counts as one card. Example:
    ''' value 50, discount 5, qty 3 gives 45 × 3 = 135, and with qty 0 it gives 45. Each call
    ''' overwrites total, so a value set earlier through vTotal is replaced.
    ''' </summary>
    Public Function getTotalAmountPaid() As Double
        If qty > 0 Then
            total = myMathRound((cardValue - discount) * qty, 2)
        Else
            total = myMathRound(cardValue - discount, 2)
        End If
        Return total
    End Function
    ''' <summary>
    ''' Writes the remark into xmlSetting under the tag remark, the tag getRemark reads.
    ''' </summary>
    Public Sub setRemark(ByVal initRemark As String)
        updateAndAddFieldForXml(xmlSetting, "remark", initRemark, True)
    End Sub
    ''' <summary>
    ''' Returns the remark tag from xmlSetting, or an empty string if reading it throws.
    ''' </summary>
    Public Function getRemark() As String
        Dim result As String = ""
        Try
            result = getSingleTagXml(xmlSetting, "remark")
        Catch ex As Exception
            Return result
        End Try
        Return result
    End Function
End Class

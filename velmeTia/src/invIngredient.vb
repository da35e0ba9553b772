''' <summary>
''' Holds one ingredient's stock record as plain fields behind read/write properties. It keeps
''' identifiers that link it to a store, an ingredient item, a dish item and a parent ingredient
''' item, along with cost and price figures, box and unit sizes, stock levels, import totals and two
''' timestamps. No member computes or checks anything: every getter returns its field and every
''' setter stores the value as given. Any consistency between related figures, such as case cost
''' against unit cost times quantity per box, has to be kept by the code that fills the object.
''' Fields start as empty strings, zeros, False or Date.MinValue, except the name array.
''' </summary>
Public Class invIngredient
    Private ID As String = ""
    ''' <summary>
    ''' Declared with upper bound 1, so it has two slots (indexes 0 and 1). Both are Nothing until
    ''' assigned, unlike the other string fields, which start as empty strings.
    ''' </summary>
    Private name(1) As String
    Private familyGroup As String = ""
    Private category As String = ""
    Private unitCost As Double = 0
    Private unitSellPrice As Double = 0
    Private quantityPerBox As Double = 0
    Private quantity As Double = 0
    Private minQty As Double = 0
    Private inStock As Double = 0
    Private expectReceivedQt As Double = 0
    Private unitName As String = ""
    ''' <summary>
    ''' Both timestamps start at Date.MinValue; Date and DateTime are the same type in VB, so the
    ''' mix of spellings here and in the properties changes nothing.
    ''' </summary>
    Private lastUpdateTime As DateTime = Date.MinValue
    Private sychroTime As Date = Date.MinValue
    Private markUpPercentageInStock As Double = 0
    Private boxUnitName As String = ""
    Private ingredientItemID As String = ""
    Private dishItemID As String = ""
    Private storeID As String = ""
    ''' <summary>
    ''' Stored on its own: setting unitCost or quantityPerBox never recalculates it, and setting it
    ''' never changes them.
    ''' </summary>
    Private caseCost As Double = 0
    Private maxQty As Double = 0
    ''' <summary>
    ''' Plain Integer code starting at 0; this class defines no allowed values and accepts any
    ''' number.
    ''' </summary>
    Private status As Integer = 0
    Private totalImportQty As Double = 0
    ''' <summary>
    ''' Separate from inStock; writing one never touches the other, so a caller that wants the new
    ''' figure applied must copy it across itself.
    ''' </summary>
    Private newInstock As Double = 0
    ''' <summary>
    ''' Held as Integer while the neighbouring quantity and box figures are Double, so a fractional
    ''' value cannot be stored here.
    ''' </summary>
    Private roundToCaseInt As Integer = 0
    Private totalImportBox As Double = 0
    Private parentIngredientItemID As String = ""
    Private predictedSalesQty As Double = 0
    ''' <summary>
    ''' Starts False; nothing in this class reads it, so choosing between predictedSalesQty and
    ''' other quantities happens wherever the flag is checked.
    ''' </summary>
    Private isUsePredicted As Boolean = False


    Public Property vIsUsePredicted() As Boolean
        Get
            Return isUsePredicted
        End Get
        Set(ByVal value As Boolean)
            isUsePredicted = value
        End Set
    End Property

    Public Property vPredictedSalesQty() As Double
        Get
            Return predictedSalesQty
        End Get
        Set(ByVal value As Double)
            predictedSalesQty = value
        End Set
    End Property

    Public Property vParentIngredientItemID() As String
        Get
            Return parentIngredientItemID
        End Get
        Set(ByVal value As String)
            parentIngredientItemID = value
        End Set
    End Property


    Public Property vTotalImportBox() As Double
        Get
            Return totalImportBox
        End Get
        Set(ByVal value As Double)
            totalImportBox = value
        End Set
    End Property

    Public Property vRoundToCaseInt() As Integer
        Get
            Return roundToCaseInt
        End Get
        Set(ByVal value As Integer)
            roundToCaseInt = value
        End Set
    End Property

    Public Property vNewInstock() As Double
        Get
            Return newInstock
        End Get
        Set(ByVal value As Double)
            newInstock = value
        End Set
    End Property

    Public Property vTotalImportQty() As Double
        Get
            Return totalImportQty
        End Get
        Set(ByVal value As Double)
            totalImportQty = value
        End Set
    End Property

    Public Property vStatus() As Integer
        Get
            Return status
        End Get
        Set(ByVal value As Integer)
            status = value
        End Set
    End Property

    Public Property vMaxQty() As Double
        Get
            Return maxQty
        End Get
        Set(ByVal value As Double)
            maxQty = value
        End Set
    End Property


    Public Property vCaseCost() As Double
        Get
            Return caseCost
        End Get
        Set(ByVal value As Double)
            caseCost = value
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

    Public Property vDishItemID() As String
        Get
            Return dishItemID
        End Get
        Set(ByVal value As String)
            dishItemID = value
        End Set
    End Property

    Public Property vIngredientItemID() As String
        Get
            Return ingredientItemID
        End Get
        Set(ByVal value As String)
            ingredientItemID = value
        End Set
    End Property

    Public Property vBoxUnitName() As String
        Get
            Return boxUnitName
        End Get
        Set(ByVal value As String)
            boxUnitName = value
        End Set
    End Property


    ''' <summary>
    ''' Stored exactly as given with no scaling, so 10 stays 10; the class never applies it to
    ''' unitCost or any other figure.
    ''' </summary>
    Public Property vMarkUpPercentageInStock() As Double
        Get
            Return markUpPercentageInStock
        End Get
        Set(ByVal value As Double)
            markUpPercentageInStock = value
        End Set
    End Property

    Public Property vMinQty() As Double
        Get
            Return minQty
        End Get
        Set(ByVal value As Double)
            minQty = value
        End Set
    End Property
    Public Property vInStock() As Double
        Get
            Return inStock
        End Get
        Set(ByVal value As Double)
            inStock = value
        End Set
    End Property

    Public Property vExpectReceivedQt() As Double
        Get
            Return expectReceivedQt
        End Get
        Set(ByVal value As Double)
            expectReceivedQt = value
        End Set
    End Property


    Public Property vUnitName() As String
        Get
            Return unitName
        End Get
        Set(ByVal value As String)
            unitName = value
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
    Public Property vSychroTime() As DateTime
        Get
            Return sychroTime
        End Get
        Set(ByVal value As DateTime)
            sychroTime = value
        End Set
    End Property


    Public Property vQuantity() As Double
        Get
            Return quantity
        End Get
        Set(ByVal value As Double)
            quantity = value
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
    ''' <summary>
    ''' The getter returns the array itself, not a copy, so assigning to an element of vName changes
    ''' this object. The setter accepts an array of any length or Nothing, so after a set the
    ''' two-slot shape is no longer guaranteed.
    ''' </summary>
    Public Property vName As String()
        Get
            Return name
        End Get
        Set(ByVal value As String())
            name = value
        End Set
    End Property

    Public Property vFamilyGroup() As String
        Get
            Return familyGroup
        End Get
        Set(ByVal value As String)
            familyGroup = value
        End Set
    End Property

    Public Property vCategory() As String
        Get
            Return category
        End Get
        Set(ByVal value As String)
            category = value
        End Set
    End Property

    Public Property vUnitCost() As Double
        Get
            Return unitCost
        End Get
        Set(ByVal value As Double)
            unitCost = value
        End Set
    End Property

    Public Property vUnitSellPrice() As Double
        Get
            Return unitSellPrice
        End Get
        Set(ByVal value As Double)
            unitSellPrice = value
        End Set
    End Property

    Public Property vQuantityPerBox() As Double
        Get
            Return quantityPerBox
        End Get
        Set(ByVal value As Double)
            quantityPerBox = value
        End Set
    End Property

End Class

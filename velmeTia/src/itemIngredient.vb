''' <summary>
''' Links an item to an ingredient item by a type, a size and a quantity, plus a store ID and two
''' timestamps, each exposed as a pass-through property. It carries the same fields as
''' invItemIngredient plus sychroTime, with no checks or derived values.
''' </summary>
Public Class itemIngredient
    Private ID As String = ""
    Private itemID As String = ""
    Private ingredientItemID As String = ""
    Private type As Integer = 0
    Private size As Integer = 0
    ''' <summary>
    ''' Double while size is Integer, so only quantity holds fractions; zero or negative values are
    ''' stored unchecked.
    ''' </summary>
    Private quantity As Double = 0
    Private storeID As String = ""
    ''' <summary>
    ''' Both timestamps have no initializer and start at DateTime's default, which equals
    ''' DateTime.MinValue, the same start value other classes here set explicitly.
    ''' </summary>
    Private lastUpdateTime As DateTime
    Private sychroTime As DateTime
    Public Property vSychroTime() As DateTime
        Get
            Return sychroTime
        End Get
        Set(ByVal value As DateTime)
            sychroTime = value
        End Set
    End Property
    Public Property vLastUpdateTime() As DateTime
        Get
            Return lastUpdateTime
        End Get
        Set(ByVal value As DateTime)
            lastUpdateTime = value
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
    Public Property vID() As String
        Get
            Return ID
        End Get
        Set(ByVal value As String)
            ID = value
        End Set
    End Property
    Public Property vItemID() As String
        Get
            Return itemID
        End Get
        Set(ByVal value As String)
            itemID = value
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

    Public Property vType() As Integer
        Get
            Return type
        End Get
        Set(ByVal value As Integer)
            type = value
        End Set
    End Property

    Public Property vSize() As Integer
        Get
            Return size
        End Get
        Set(ByVal value As Integer)
            size = value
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
End Class

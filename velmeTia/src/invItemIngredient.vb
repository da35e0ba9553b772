''' <summary>
''' Links an item to an ingredient item by a type, a size and a quantity, tagged with a store ID and
''' a last update time. Every property reads or writes its field directly, with no checks or derived
''' values. The string fields start empty, while lastUpdateTime has no initializer and so starts at
''' DateTime's default, which equals DateTime.MinValue.
''' </summary>
Public Class invItemIngredient
    Private ID As String = ""
    Private itemID As String = ""
    Private ingredientItemID As String = ""
    Private type As Integer = 0
    Private quantity As Double = 0
    ''' <summary>
    ''' Integer, while quantity is Double, so only quantity can carry fractions; both accept zero or
    ''' negative values unchecked.
    ''' </summary>
    Private size As Integer = 0
    Private storeID As String = ""
    Private lastUpdateTime As DateTime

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
    Public Property vQuantity() As Double
        Get
            Return quantity
        End Get
        Set(ByVal value As Double)
            quantity = value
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
End Class

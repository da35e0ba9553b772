''' <summary>
''' Carries one inventory item's ID, bar code, description, cost, in-stock amount and recall amount
''' as a plain data holder, and each property passes its field through unchanged. All fields start
''' as empty strings or zero, and nothing links the numbers to each other.
''' </summary>
Public Class inventoryItem
    Private itemID As String = ""
    Private barCode As String = ""
    Private inStock As Double = 0
    ''' <summary>
    ''' Double like inStock, so fractional and negative amounts are stored as given; the property
    ''' exposing it is spelled vRecall.
    ''' </summary>
    Private reCall As Double = 0
    Private description As String = ""
    Private cost As Double = 0
    Public Property vItemID() As String
        Get
            Return itemID
        End Get
        Set(ByVal value As String)
            itemID = value
        End Set
    End Property
    Public Property vBarCode() As String
        Get
            Return barCode
        End Get
        Set(ByVal value As String)
            barCode = value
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
    Public Property vRecall() As Double
        Get
            Return reCall
        End Get
        Set(ByVal value As Double)
            reCall = value
        End Set
    End Property
    Public Property vDescription() As String
        Get
            Return description
        End Get
        Set(ByVal value As String)
            description = value
        End Set
    End Property
    Public Property vCost() As Double
        Get
            Return cost
        End Get
        Set(ByVal value As Double)
            cost = value
        End Set
    End Property

End Class

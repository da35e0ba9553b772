''' <summary>
''' Records one inventory movement: which item, when, how much, what kind, by which employee and for
''' which order. Each of these is exposed as a read/write property with no validation.
''' transactionTime has no initializer, so it starts at DateTime's default, equal to Date.MinValue,
''' while the strings start empty and quantity starts at zero.
''' </summary>
Public Class inventoryTran
    Private itemID As String = ""
    Private transactionTime As Date
    Private quantity As Double = 0
    ''' <summary>
    ''' Free text; no set of allowed movement kinds is enforced here, so any string, including an
    ''' empty one, is accepted.
    ''' </summary>
    Private transactionType As String = ""
    Private byEmpID As String = ""
    Private orderID As String = ""
   
    Public Property vTransactionType() As String
        Get
            Return transactionType
        End Get
        Set(ByVal value As String)
            transactionType = value
        End Set
    End Property
    Public Property vOrderID() As String
        Get
            Return orderID
        End Get
        Set(ByVal value As String)
            orderID = value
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
	 Public Property vTransactionTime() As Date
        Get
			Return transactionTime
        End Get
        Set(ByVal value As Date)
			transactionTime = value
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
	 Public Property vByEmpID() As String
        Get
			Return byEmpID
        End Get
        Set(ByVal value As String)
			byEmpID = value
        End Set
    End Property
End Class

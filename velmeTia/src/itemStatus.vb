''' <summary>
''' Records a status entry for one item: its ID, a two-part name, an in-stock figure, a type code,
''' the operator, a transaction time, a remark, an XML settings string, the store and two
''' timestamps. Every property hands its field through unchanged, and nothing is computed or
''' validated.
''' </summary>
Public Class itemStatus
    Private ID As String = ""
    Private itemID As String = ""
    ''' <summary>
    ''' Starts as a two-element array of empty strings, so indexes 0 and 1 can be read at once. The
    ''' property returns this same array, so element writes through it change the object, and its
    ''' setter may replace the array with one of any length or Nothing.
    ''' </summary>
    Private itemName() As String = {"", ""}
    Private inStock As Double = 0
    ''' <summary>
    ''' The only field without an initializer; as an Integer it still starts at 0.
    ''' </summary>
    Private type As Integer
    Private operatorID As String = ""
    Private operatorName As String = ""
    ''' <summary>
    ''' Starts at DateTime.MinValue, so an unset time compares equal to DateTime.MinValue.
    ''' </summary>
    Private transactionTime As DateTime = DateTime.MinValue
    Private remark As String = ""
    ''' <summary>
    ''' Kept as a raw string; nothing here parses or validates it as XML, so empty or malformed text
    ''' is stored as is.
    ''' </summary>
    Private xmlSetting As String = ""
    Private storeID As String = ""
    Private lastUpdateTime As DateTime = DateTime.MinValue
    Private sychroTime As DateTime = DateTime.MinValue
   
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
    Public Property vItemName() As String()
        Get
            Return itemName
        End Get
        Set(ByVal value As String())
            itemName = value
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
    Public Property vType() As Integer
        Get
            Return type
        End Get
        Set(ByVal value As Integer)
            type = value
        End Set
    End Property

    Public Property vOperatorID() As String
        Get
            Return operatorID
        End Get
        Set(ByVal value As String)
            operatorID = value
        End Set
    End Property
    Public Property vOperatorName() As String
        Get
            Return operatorName
        End Get
        Set(ByVal value As String)
            operatorName = value
        End Set
    End Property
    Public Property vTransactionTime() As DateTime
        Get
            Return transactionTime
        End Get
        Set(ByVal value As DateTime)
            transactionTime = value
        End Set
    End Property
    Public Property vRemark() As String
        Get
            Return remark
        End Get
        Set(ByVal value As String)
            remark = value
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
    Public Property vLastUpdateTime() As DateTime
        Get
            Return lastUpdateTime
        End Get
        Set(ByVal value As DateTime)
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
End Class

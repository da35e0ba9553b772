''' <summary>
''' Data holder for an extra tip recorded against an order, with payment type, amount, employee,
''' store, invoice, terminal and timestamps. Every field is private and exposed unchanged through a
''' matching v-prefixed property; there is no validation or calculation. The constructor gives every
''' field a blank value, so an instance can be filled one property at a time.
''' </summary>
Public Class extraTip
    Dim ID As String
    Dim paymentType As String
    Dim tip As Double
    Dim orderID As String
    Dim tipByEmployeeID As String
    Dim storeID As String
    ''' <summary>
    ''' The invoice number is held as a Double, not an integer type.
    ''' </summary>
    Dim orderInvoiceNo As Double
    Dim transactionTime As Date
    Dim lastUpdateTime As Date
    Dim sychroTime As Date
    Dim terminalNo As Integer
    Dim addByEmpID As String
    Dim remark As String
    Dim xmlSetting As String
    Dim status As String
    Dim count As Double
    Public Property vCount() As Double
        Get
            Return count
        End Get
        Set(ByVal value As Double)
            count = value
        End Set
    End Property
    Public Property vStatus() As String
        Get
            Return status
        End Get
        Set(ByVal value As String)
            status = value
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

    Public Property vPaymentType() As String
        Get
            Return paymentType
        End Get
        Set(ByVal value As String)
            paymentType = value
        End Set
    End Property

    Public Property vTip() As Double
        Get
            Return tip
        End Get
        Set(ByVal value As Double)
            tip = value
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

    Public Property vTipByEmployeeID() As String
        Get
            Return tipByEmployeeID
        End Get
        Set(ByVal value As String)
            tipByEmployeeID = value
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

    Public Property vOrderInvoiceNo() As Double
        Get
            Return orderInvoiceNo
        End Get
        Set(ByVal value As Double)
            orderInvoiceNo = value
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

    Public Property vTerminalNo() As Integer
        Get
            Return terminalNo
        End Get
        Set(ByVal value As Integer)
            terminalNo = value
        End Set
    End Property

    Public Property vAddByEmpID() As String
        Get
            Return addByEmpID
        End Get
        Set(ByVal value As String)
            addByEmpID = value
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

    ''' <summary>
    ''' Sets every field to an unset value: empty strings, zero amounts and count, Date.MinValue for
    ''' the three timestamps and -1 for the terminal, so no string property returns Nothing on a
    ''' fresh instance.
    ''' </summary>
    Public Sub New()
        ID = ""
        paymentType = ""
        tip = 0
        orderID = ""
        tipByEmployeeID = ""
        storeID = ""
        orderInvoiceNo = 0
        ' Date.MinValue stands for a timestamp that has not been filled in.
        transactionTime = Date.MinValue
        lastUpdateTime = Date.MinValue
        sychroTime = Date.MinValue
        ' Starting at -1 keeps a fresh instance from reading as terminal 0.
        terminalNo = -1
        addByEmpID = ""
        remark = ""
        xmlSetting = ""
        status = ""
        count = 0
    End Sub
End Class

''' <summary>
''' Holds one message exchanged with a client about an order: who sent it (customer, login, IP,
''' phone, name, title), the request and response text, invoice numbers, status codes, a review
''' rating and timestamps. Apart from getTextMessage, which formats a readable summary, every member
''' only stores and returns a value. Both timestamps start from posCommonApi.CDateNothing rather
''' than from the language's own Nothing, so comparisons against an unset time should use that same
''' shared value.
''' </summary>
Public Class clientMessage
    Private ID As String = ""
    Public Property vID() As String
        Get
            Return ID
        End Get
        Set(ByVal value As String)
            ID = value
        End Set
    End Property

    Private orderID As String = ""
    Public Property vOrderID() As String
        Get
            Return orderID
        End Get
        Set(ByVal value As String)
            orderID = value
        End Set
    End Property

    Private customerID As String = ""
    Public Property vCustomerID() As String
        Get
            Return customerID
        End Get
        Set(ByVal value As String)
            customerID = value
        End Set
    End Property

    Private loginID As String = ""
    Public Property vLoginID() As String
        Get
            Return loginID
        End Get
        Set(ByVal value As String)
            loginID = value
        End Set
    End Property

    Private clientIp As String = ""
    Public Property vClientIp() As String
        Get
            Return clientIp
        End Get
        Set(ByVal value As String)
            clientIp = value
        End Set
    End Property

    ''' <summary>
    ''' Integer starting at 0; no member here changes it, so it holds only what callers set.
    ''' </summary>
    Private requestNTime As Integer = 0
    Public Property vRequestNTime() As Integer
        Get
            Return requestNTime
        End Get
        Set(ByVal value As Integer)
            requestNTime = value
        End Set
    End Property
    Private requestMessage As String = ""
    Public Property vRequestMessage() As String
        Get
            Return requestMessage
        End Get
        Set(ByVal value As String)
            requestMessage = value
        End Set
    End Property

    Private responseMessage As String = ""
    Public Property vResponseMessage() As String
        Get
            Return responseMessage
        End Get
        Set(ByVal value As String)
            responseMessage = value
        End Set
    End Property

    Private phoneNo As String = ""
    Public Property vPhoneNo() As String
        Get
            Return phoneNo
        End Get
        Set(ByVal value As String)
            phoneNo = value
        End Set
    End Property

    Private firstName As String = ""
    Public Property vFirstName() As String
        Get
            Return firstName
        End Get
        Set(ByVal value As String)
            firstName = value
        End Set
    End Property

    Private lastName As String = ""
    Public Property vLastName() As String
        Get
            Return lastName
        End Get
        Set(ByVal value As String)
            lastName = value
        End Set
    End Property

    Private title As String = ""
    Public Property vTitle() As String
        Get
            Return title
        End Get
        Set(ByVal value As String)
            title = value
        End Set
    End Property

    ''' <summary>
    ''' Both the in-store and web invoice numbers are held as Doubles starting at 0, so they compare
    ''' and format as floating-point values rather than as integers.
    ''' </summary>
    Private orderInvoiceNo As Double = 0
    Public Property vOrderInvoiceNo() As Double
        Get
            Return orderInvoiceNo
        End Get
        Set(ByVal value As Double)
            orderInvoiceNo = value
        End Set
    End Property

    Private webOrderInvoiceNo As Double = 0
    Public Property vWebOrderInvoiceNo() As Double
        Get
            Return webOrderInvoiceNo
        End Get
        Set(ByVal value As Double)
            webOrderInvoiceNo = value
        End Set
    End Property

    ''' <summary>
    ''' The web order status, client status and review rate are Integers starting at 0 with no range
    ''' check, so any value, including negatives, is stored.
    ''' </summary>
    Private webOrderStatus As Integer = 0
    Public Property vWebOrderStatus() As Integer
        Get
            Return webOrderStatus
        End Get
        Set(ByVal value As Integer)
            webOrderStatus = value
        End Set
    End Property


    Private clientStatus As Integer = 0
    Public Property vClientStatus() As Integer
        Get
            Return clientStatus
        End Get
        Set(ByVal value As Integer)
            clientStatus = value
        End Set
    End Property


    Private reviewRate As Integer = 0
    Public Property vReviewRate() As Integer
        Get
            Return reviewRate
        End Get
        Set(ByVal value As Integer)
            reviewRate = value
        End Set
    End Property

    Private xmlSetting As String = ""
    Public Property vXmlSetting() As String
        Get
            Return xmlSetting
        End Get
        Set(ByVal value As String)
            xmlSetting = value
        End Set
    End Property

    ''' <summary>
    ''' Evaluated for each new instance, so every message starts with the shared value
    ''' posCommonApi.CDateNothing until a real time is set.
    ''' </summary>
    Private createdTime As DateTime = posCommonApi.CDateNothing
    Public Property vCreatedTime() As DateTime
        Get
            Return createdTime
        End Get
        Set(ByVal value As DateTime)
            createdTime = value
        End Set
    End Property

    Private lastUpdateTime As DateTime = posCommonApi.CDateNothing
    Public Property vLastUpdateTime() As DateTime
        Get
            Return lastUpdateTime
        End Get
        Set(ByVal value As DateTime)
            lastUpdateTime = value
        End Set
    End Property
    Private storeID As String = ""
    Public Property vStoreID() As String
        Get
            Return storeID
        End Get
        Set(ByVal value As String)
            storeID = value
        End Set
    End Property

    ''' <summary>
    ''' Builds four lines joined by vbNewLine (carriage return plus line feed): title, first and
    ''' last name with one space between them, phone number, then the request text. For example,
    ''' title "Pickup", names "A" and "B", phone "123" and request "Ready?" give "Pickup", "A B",
    ''' "123" and "Ready?" on separate lines. Empty fields still keep their line, so a missing title
    ''' starts the text with a blank line and missing names leave a lone space.
    ''' </summary>
    Function getTextMessage() As String
        getTextMessage = title & vbNewLine & firstName & " " & lastName & vbNewLine & phoneNo & vbNewLine & requestMessage
    End Function
End Class

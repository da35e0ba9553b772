''' <summary>
''' Holds the settings attached to one city, state and zip entry within a store: location fields,
''' charge and fee amounts kept as text, a minimum order, a message and raw XML settings. Nothing
''' here parses the text amounts or checks them against the minimum order; the class only stores
''' what it is given.
''' </summary>
Public Class city
    Private ID As String = ""
    Public Property vID() As String
        Get
            Return ID
        End Get
        Set(ByVal value As String)
            ID = value
        End Set
    End Property

    ''' <summary>
    ''' The field shares the class's name; inside members the bare name city refers to this field,
    ''' so the property reads and writes the string, not the type.
    ''' </summary>
    Private city As String = ""
    Public Property vCity() As String
        Get
            Return city
        End Get
        Set(ByVal value As String)
            city = value
        End Set
    End Property


    Private state As String = ""
    Public Property vState() As String
        Get
            Return state
        End Get
        Set(ByVal value As String)
            state = value
        End Set
    End Property


    Private zip As String = ""
    Public Property vZip() As String
        Get
            Return zip
        End Get
        Set(ByVal value As String)
            zip = value
        End Set
    End Property


    ''' <summary>
    ''' The misc charge, tip, surcharge and delivery fee are all strings, so each may hold a plain
    ''' amount or any other text; converting them to numbers is left to the caller.
    ''' </summary>
    Private strMisCharge As String = ""
    Public Property vStrMisCharge() As String
        Get
            Return strMisCharge
        End Get
        Set(ByVal value As String)
            strMisCharge = value
        End Set
    End Property


    Private strTip As String = ""
    Public Property vStrTip() As String
        Get
            Return strTip
        End Get
        Set(ByVal value As String)
            strTip = value
        End Set
    End Property

    Private strSurCharge As String = ""
    Public Property vStrSurCharge() As String
        Get
            Return strSurCharge
        End Get
        Set(ByVal value As String)
            strSurCharge = value
        End Set
    End Property

    Private strDeliveryFee As String = ""
    Public Property vStrDeliveryFee() As String
        Get
            Return strDeliveryFee
        End Get
        Set(ByVal value As String)
            strDeliveryFee = value
        End Set
    End Property


    Private message As String = ""
    Public Property vMessage() As String
        Get
            Return message
        End Get
        Set(ByVal value As String)
            message = value
        End Set
    End Property


    ''' <summary>
    ''' The minimum order is a Double starting at 0; the class compares it with nothing.
    ''' </summary>
    Private miniOrder As Double = 0
    Public Property vMiniOrder() As Double
        Get
            Return miniOrder
        End Get
        Set(ByVal value As Double)
            miniOrder = value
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
    Private storeID As String = ""
    Public Property vStoreID() As String
        Get
            Return storeID
        End Get
        Set(ByVal value As String)
            storeID = value
        End Set
    End Property
End Class

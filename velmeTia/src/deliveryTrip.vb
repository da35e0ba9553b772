''' <summary>
''' Carries one delivery trip: its driver, terminal, departure and arrival times, order count, trip
''' length in minutes, status and sync times. Each property only stores and returns its field.
''' Nothing here derives NMinutesTrip from the two times or orderCount from a list of orders, so the
''' code that fills a trip has to keep these values consistent.
''' </summary>
Public Class deliveryTrip

    Private ID As String = ""
    ''' <summary>
    ''' Starts at -1, unlike the other numeric fields, which start at 0.
    ''' </summary>
    Private terminalNo As Integer = -1
    Private assignDriverID As String = ""
    ''' <summary>
    ''' Both trip times start as Date.MinValue until they are set.
    ''' </summary>
    Private deliveryDepartTime As Date = Nothing
    Private deliveryArrivedTime As Date = Nothing
    Private orderCount As Integer = 0
    ''' <summary>
    ''' A Double, so fractional minutes are kept exactly as given.
    ''' </summary>
    Private NMinutesTrip As Double = 0
    Private remark As String = ""
    ''' <summary>
    ''' Kept as raw text; this class does not parse or check it.
    ''' </summary>
    Private xmlSetting As String = ""
    ''' <summary>
    ''' Free text with no check against the status codes in defineVariable.
    ''' </summary>
    Private status As String = ""
    Private storeID As String = ""
    Private lastUpdateTime As Date = Nothing
    Private sychroTime As Date = Nothing

    Public Property vID() As String
        Get
            Return ID
        End Get
        Set(ByVal value As String)
            ID = value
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

    Public Property vAssignDriverID() As String
        Get
            Return assignDriverID
        End Get
        Set(ByVal value As String)
            assignDriverID = value
        End Set
    End Property
    Public Property vDeliveryDepartTime() As Date
        Get
            Return deliveryDepartTime
        End Get
        Set(ByVal value As Date)
            deliveryDepartTime = value
        End Set
    End Property
    Public Property vDeliveryArrivedTime() As Date
        Get
            Return deliveryArrivedTime
        End Get
        Set(ByVal value As Date)
            deliveryArrivedTime = value
        End Set
    End Property
    Public Property vOrderCount() As Integer
        Get
            Return orderCount
        End Get
        Set(ByVal value As Integer)
            orderCount = value
        End Set
    End Property

    Public Property vNMinutesTrip() As Double
        Get
            Return NMinutesTrip
        End Get
        Set(ByVal value As Double)
            NMinutesTrip = value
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
    Public Property vStatus() As String
        Get
            Return status
        End Get
        Set(ByVal value As String)
            status = value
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
End Class

''' <summary>
''' Holds one received-payment record as plain fields behind v-prefixed properties, with no logic
''' beyond storing and returning values, so the code that fills it decides what each value means.
''' Most fields start empty or zero. The three Date fields start as Nothing, which for Date is
''' MinValue, so an unset time reads back as that minimum rather than as a missing value.
''' </summary>
Public Class accountReceived
    Private ID As String = ""
    Public Property vID() As String
        Get
            Return ID
        End Get
        Set(ByVal value As String)
            ID = value
        End Set
    End Property
    Private category As String = ""
    Public Property vCategory() As String
        Get
            Return category
        End Get
        Set(ByVal value As String)
            category = value
        End Set
    End Property

    Private ItemDescription As String = ""
    Public Property vItemDescription() As String
        Get
            Return ItemDescription
        End Get
        Set(ByVal value As String)
            ItemDescription = value
        End Set
    End Property

    Private receivedFrom As String = ""
    Public Property vReceivedFrom() As String
        Get
            Return receivedFrom
        End Get
        Set(ByVal value As String)
            receivedFrom = value
        End Set
    End Property

    ''' <summary>
    ''' Amount is a Double, so sums over many records carry binary floating-point rounding; nothing
    ''' here rounds the value or checks its sign.
    ''' </summary>
    Private receivedAmount As Double = 0
    Public Property vReceivedAmount() As Double
        Get
            Return receivedAmount
        End Get
        Set(ByVal value As Double)
            receivedAmount = value
        End Set
    End Property

    Private receivedTime As Date = Nothing
    ''' <summary>
    ''' Exposed as String over a Date field, so each get turns the date into text in the current
    ''' culture and each set turns text back into a Date; a string that cannot be read as a date
    ''' raises an exception when it is set.
    ''' </summary>
    Public Property vReceivedTime() As String
        Get
            Return receivedTime
        End Get
        Set(ByVal value As String)
            receivedTime = value
        End Set
    End Property

    Private receivedBy As String = ""
    Public Property vReceivedBy() As String
        Get
            Return receivedBy
        End Get
        Set(ByVal value As String)
            receivedBy = value
        End Set
    End Property

    Private terminal As Integer = -1
    ''' <summary>
    ''' The Integer field is exposed as String: it starts as -1 and reads back as "-1", and setting
    ''' a non-numeric string raises an exception during conversion.
    ''' </summary>
    Public Property vTerminal() As String
        Get
            Return terminal
        End Get
        Set(ByVal value As String)
            terminal = value
        End Set
    End Property

    Private paymentType As String = ""
    Public Property vPaymentType() As String
        Get
            Return paymentType
        End Get
        Set(ByVal value As String)
            paymentType = value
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


    Private lastUpdateTime As Date = Nothing
    Public Property vLastUpdateTime() As Date
        Get
            Return lastUpdateTime
        End Get
        Set(ByVal value As Date)
            lastUpdateTime = value
        End Set
    End Property

    Private sychroTime As Date = Nothing
    Public Property vSychroTime() As Date
        Get
            Return sychroTime
        End Get
        Set(ByVal value As Date)
            sychroTime = value
        End Set
    End Property

End Class

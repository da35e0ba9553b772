''' <summary>
''' Records one caller-ID event: the phone line, the number and name reported, a status text, the
''' time, and the customer ID and address matched to the caller. Every field except the time is a
''' plain string, and nothing here validates the fields or links them to each other.
''' </summary>
Public Class callerIDLog
    Private phoneLineNo As String = ""
    Public Property vPhoneLineNo() As String
        Get
            Return phoneLineNo
        End Get
        Set(ByVal value As String)
            phoneLineNo = value
        End Set
    End Property

    ''' <summary>
    ''' The number is kept as text, so leading zeros and any formatting characters are preserved.
    ''' </summary>
    Private phoneNo As String = ""
    Public Property vPhoneNo() As String
        Get
            Return phoneNo
        End Get
        Set(ByVal value As String)
            phoneNo = value
        End Set
    End Property

    Private phoneName As String = ""
    Public Property vPhoneName() As String
        Get
            Return phoneName
        End Get
        Set(ByVal value As String)
            phoneName = value
        End Set
    End Property

    Private phoneStatus As String = ""
    Public Property vPhoneStatus() As String
        Get
            Return phoneStatus
        End Get
        Set(ByVal value As String)
            phoneStatus = value
        End Set
    End Property


    ''' <summary>
    ''' Nothing for DateTime is MinValue, so an event whose time was never set reads as that
    ''' minimum, not as the moment the object was made.
    ''' </summary>
    Private phoneTime As DateTime = Nothing
    Public Property vPhoneTime() As DateTime
        Get
            Return phoneTime
        End Get
        Set(ByVal value As DateTime)
            phoneTime = value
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
    Private address As String = ""
    Public Property vAddress() As String
        Get
            Return address
        End Get
        Set(ByVal value As String)
            address = value
        End Set
    End Property


End Class

''' <summary>
''' Holds one web login user's data in private fields behind read/write properties whose names start
''' with v, with no validation or other logic of its own. The login ID, the current and previous
''' passwords, an action string, an error message, name and phone text, several Date values and two
''' Double counters all travel together in one instance. Callers set and read them in any order.
''' </summary>
Public Class webLoginUser

    ''' <summary>
    ''' All String fields start as "", so unset text reads back empty rather than as Nothing.
    ''' </summary>
    Private LoginID As String = ""
    Private password As String = ""
    Private xmlAction As String = ""
    ''' <summary>
    ''' Nothing here becomes Date.MinValue, the default for Date. The Date properties return that
    ''' value until they are set.
    ''' </summary>
    Private lastLoginTime As Date = Nothing
    Private lastProhibitTime As Date = Nothing
    Private active As Boolean = False
    Private errorMsg As String = ""
    Private firstName As String = ""
    Private lastName As String = ""
    Private oldPassword As String = ""
    Private firstComingDate As Date = Nothing
    Private lastShowingUpDate As Date = Nothing
    ''' <summary>
    ''' The numeric fields start at 0, so an unset value looks the same as a real zero.
    ''' </summary>
    Private amountYTD As Double = 0
    Private numOfComing As Double = 0
    Private strDiscount As String = ""
    Private phoneNo As String = ""
    Private phoneNoExtension As String = ""

    Public Property vFirstComingDate() As Date
        Get
            Return firstComingDate
        End Get
        Set(value As Date)
            firstComingDate = value
        End Set
    End Property

    Public Property vLastShowingUpDate() As Date
        Get
            Return lastShowingUpDate
        End Get
        Set(value As Date)
            lastShowingUpDate = value
        End Set
    End Property

    Public Property vAmountYTD() As Double
        Get
            Return amountYTD
        End Get
        Set(value As Double)
            amountYTD = value
        End Set
    End Property

    Public Property vNumOfComing() As Double
        Get
            Return numOfComing
        End Get
        Set(value As Double)
            numOfComing = value
        End Set
    End Property

    Public Property vStrDiscount() As String
        Get
            Return strDiscount
        End Get
        Set(value As String)
            strDiscount = value
        End Set
    End Property

    Public Property vPhoneNo() As String
        Get
            Return phoneNo
        End Get
        Set(value As String)
            phoneNo = value
        End Set
    End Property

    Public Property vPhoneNoExtension() As String
        Get
            Return phoneNoExtension
        End Get
        Set(value As String)
            phoneNoExtension = value
        End Set
    End Property

    ''' <summary>
    ''' This value is stored separately from vPassword, and the class itself never compares the two.
    ''' It returns whatever string was last assigned.
    ''' </summary>
    Public Property vOldPassword() As String
        Get
            Return oldPassword
        End Get
        Set(value As String)
            oldPassword = value
        End Set
    End Property

    Public Property vFirstName() As String
        Get
            Return firstName
        End Get
        Set(value As String)
            firstName = value
        End Set
    End Property

    Public Property vLastName() As String
        Get
            Return lastName
        End Get
        Set(value As String)
            lastName = value
        End Set
    End Property

    ''' <summary>
    ''' Nothing in this class writes this field. It starts empty and carries only whatever message a
    ''' caller assigns.
    ''' </summary>
    Public Property vErrorMsg() As String
        Get
            Return errorMsg
        End Get
        Set(value As String)
            errorMsg = value
        End Set
    End Property

    Public Property vLoginID() As String
        Get
            Return LoginID
        End Get
        Set(value As String)
            LoginID = value
        End Set
    End Property

    Public Property vPassword() As String
        Get
            Return password
        End Get
        Set(value As String)
            password = value
        End Set
    End Property


    Public Property vXmlAction() As String
        Get
            Return xmlAction
        End Get
        Set(value As String)
            xmlAction = value
        End Set
    End Property

    ''' <summary>
    ''' Returns Date.MinValue until it is set. The same applies to vLastProhibitTime below.
    ''' </summary>
    Public Property vLastLoginTime() As Date
        Get
            Return lastLoginTime
        End Get
        Set(value As Date)
            lastLoginTime = value
        End Set
    End Property

    Public Property vLastProhibitTime() As Date
        Get
            Return lastProhibitTime
        End Get
        Set(value As Date)
            lastProhibitTime = value
        End Set
    End Property

    ''' <summary>
    ''' Starts False, so a new login user reads as inactive until a caller sets it.
    ''' </summary>
    Public Property vActive() As Boolean
        Get
            Return active
        End Get
        Set(value As Boolean)
            active = value
        End Set
    End Property

End Class  'end of the webLoginUser class

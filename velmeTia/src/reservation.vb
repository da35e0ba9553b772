' Holds the data of one reservation as a mutable record: private fields, each exposed through a
' v-prefixed property whose getter returns the field and whose setter stores the value unchanged.
' The constructor puts every field into a known starting state, so until a setter stores Nothing,
' String fields read as empty strings rather than Nothing. No member validates, converts or links
' values to each other, so the properties can be set in any order, and any rule about the values
' (names present, guest count positive, times in sequence) has to be kept by the code that fills
' the record.
Option Strict Off
Option Explicit On

''' <summary>
''' Because Option Strict is Off, callers may assign a value of another type to these properties and
''' Visual Basic converts it at run time; for example vGuestNo = "3" stores 3.0, while a string that
''' isn't a number throws InvalidCastException at the assignment.
''' </summary>
Public Class reservation

    Private ID As String
    Private firstName As String
    Private lastName As String
    Private type As String
    Private tableID As String
    Private phoneNo As String
    Private remark As String
    Private checkInTime As Date
    Private assignTime As Date
    ''' <summary>
    ''' The guest count is a Double, so a fractional value such as 2.5 is stored as given;
    ''' returnData keeps its guest count as an Integer, and moving this value there under Option
    ''' Strict Off rounds half to even, so 2.5 becomes 2 and 3.5 becomes 4.
    ''' </summary>
    Private guestNo As Double
    Private seq As Integer
    Private createdBy As String
    Private status As String
    Private arriveTime As Date
    Private webOrderStatus As Integer
    Private reservationFee As Double
    Private paymentType As String
    Private xmlSetting As String
    Private tranID As String
    Private transactionTime As Date
    Private storeID As String
    Private lastUpdateTime As Date
    Private errorMsg As String

    ''' <summary>
    ''' Assigns each field explicitly; the numbers and Dates end up where the language defaults
    ''' would put them anyway, but the String fields become empty strings instead of Nothing, so
    ''' callers can concatenate or compare them without a null check.
    ''' </summary>
    Sub New()
        ID = ""
        firstName = ""
        lastName = ""
        type = ""
        tableID = ""
        phoneNo = ""
        remark = ""
        ' Assigning Nothing to a Date gives its default, DateTime.MinValue, not a null; these
        ' fields can't hold null, so code that needs to know whether a time was ever recorded has
        ' to compare against that minimum value.
        checkInTime = Nothing
        assignTime = Nothing
        guestNo = 0
        seq = 0
        createdBy = ""
        status = ""
        arriveTime = Nothing
        webOrderStatus = 0
        reservationFee = 0
        paymentType = ""
        xmlSetting = ""
        tranID = ""
        transactionTime = Nothing
        storeID = ""
        lastUpdateTime = Nothing
        errorMsg = ""
    End Sub

    ''' <summary>
    ''' Holds whatever a caller last stored, or an empty string; no other member of this class reads
    ''' or writes it.
    ''' </summary>
    Public Property vErrorMsg() As String
        Get
            Return errorMsg
        End Get
        Set(ByVal Value As String)
            errorMsg = Value
        End Set
    End Property

    Public Property vStoreID() As String
        Get
            Return storeID
        End Get
        Set(ByVal Value As String)
            storeID = Value
        End Set
    End Property

    Public Property vLastUpdateTime() As Date
        Get
            Return lastUpdateTime
        End Get
        Set(ByVal Value As Date)
            lastUpdateTime = Value
        End Set
    End Property

    Public Property vXmlSetting() As String
        Get
            Return xmlSetting
        End Get
        Set(ByVal Value As String)
            xmlSetting = Value
        End Set
    End Property

    Public Property vTranID() As String
        Get
            Return tranID
        End Get
        Set(ByVal Value As String)
            tranID = Value
        End Set
    End Property

    Public Property vTransactionTime() As Date
        Get
            Return transactionTime
        End Get
        Set(ByVal Value As Date)
            transactionTime = Value
        End Set
    End Property

    Public Property vWebOrderStatus() As Integer
        Get
            Return webOrderStatus
        End Get
        Set(ByVal Value As Integer)
            webOrderStatus = Value
        End Set
    End Property

    Public Property vReservationFee() As Double
        Get
            Return reservationFee
        End Get
        Set(ByVal Value As Double)
            reservationFee = Value
        End Set
    End Property

    Public Property vPaymentType() As String
        Get
            Return paymentType
        End Get
        Set(ByVal Value As String)
            paymentType = Value
        End Set
    End Property

    Public Property vStatus() As String
        Get
            Return status
        End Get
        Set(ByVal Value As String)
            status = Value
        End Set
    End Property

    Public Property vCreatedBy() As String
        Get
            Return createdBy
        End Get
        Set(ByVal Value As String)
            createdBy = Value
        End Set
    End Property

    Public Property vID() As String
        Get
            Return ID
        End Get
        Set(ByVal Value As String)
            ID = Value
        End Set
    End Property

    Public Property vFirstName() As String
        Get
            Return firstName
        End Get
        Set(ByVal Value As String)
            firstName = Value
        End Set
    End Property

    Public Property vLastName() As String
        Get
            Return lastName
        End Get
        Set(ByVal Value As String)
            lastName = Value
        End Set
    End Property


    Public Property vType() As String
        Get
            Return type
        End Get
        Set(ByVal Value As String)
            type = Value
        End Set
    End Property


    Public Property vTableID() As String
        Get
            Return tableID
        End Get
        Set(ByVal Value As String)
            tableID = Value
        End Set
    End Property


    Public Property vPhoneNo() As String
        Get
            Return phoneNo
        End Get
        Set(ByVal Value As String)
            phoneNo = Value
        End Set
    End Property


    Public Property vRemark() As String
        Get
            Return remark
        End Get
        Set(ByVal Value As String)
            remark = Value
        End Set
    End Property


    ''' <summary>
    ''' Check-in, assign and arrive times are three independent fields; nothing here orders them or
    ''' fills one from another, so any one can be set while the others stay at DateTime.MinValue.
    ''' </summary>
    Public Property vCheckInTime() As Date
        Get
            Return checkInTime
        End Get
        Set(ByVal Value As Date)
            checkInTime = Value
        End Set
    End Property

    Public Property vAssignTime() As Date
        Get
            Return assignTime
        End Get
        Set(ByVal Value As Date)
            assignTime = Value
        End Set
    End Property

    Public Property vArriveTime() As Date
        Get
            Return arriveTime
        End Get
        Set(ByVal Value As Date)
            arriveTime = Value
        End Set
    End Property


    Public Property vGuestNo() As Double
        Get
            Return guestNo
        End Get
        Set(ByVal Value As Double)
            guestNo = Value
        End Set
    End Property

    ''' <summary>
    ''' Integer, so under Option Strict Off a Double assigned here is rounded half to even, and a
    ''' value beyond the Integer range throws OverflowException instead of being stored.
    ''' </summary>
    Public Property vSeq() As Integer
        Get
            Return seq
        End Get
        Set(ByVal Value As Integer)
            seq = Value
        End Set
    End Property

End Class

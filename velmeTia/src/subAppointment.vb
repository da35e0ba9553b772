' Holds the data for one appointment: its time span, assigned employee, customer contact details,
' status and type text, notes, grouping and index values, and store and synchronisation
' timestamps. Each field has a matching v-prefixed property that reads or writes it directly with
' no checks. Calls can therefore come in any order, and each property returns whatever value was
' last stored. All state belongs to the single instance.
Imports Newtonsoft.Json

Public Class subAppointment
    Private ID As String = ""
    ''' <summary>
    ''' startTime and endTime each read Date.Now when the object is constructed, in two separate
    ''' calls. A new appointment therefore starts as a span of zero or a few ticks at creation time,
    ''' until both properties are set.
    ''' </summary>
    Private startTime As Date = Date.Now
    Private endTime As Date = Date.Now
    Private employeeID As String = ""
    Private notes As String = ""
    Private subject As String = ""
    Private status As String = "" 'SAL,PEN,POS,UNP,REV,PAI
    Private type As String = ""
    Private phoneNo As String = ""
    ''' <summary>
    ''' Unlike the other string fields, firstName has no initializer, so it is Nothing rather than
    ''' an empty string until vFirstName is set. Code that calls string methods on vFirstName of a
    ''' fresh object has to allow for that.
    ''' </summary>
    Private firstName As String 'ho ten khach hang
    Private lastName As String = "" 'ho ten khach hang
    Private email As String = ""
    Private customerID As String = ""
    Private notificationStatus As Integer = 0 'notifyByEmail or notifyByPhoneCode :0->notif by phone code 1-> notif by email
    Private xmlNote As String = ""
    Private mainGroupID As String = ""
    Private index As Integer = 0
    Private autoNote As String = ""
    Private numOfEmployee As Integer = 0
    Private isManuallySetTime As Boolean = False
    ''' <summary>
    ''' Three fields share this declaration. lastUpdateTime and sychroTime are initialized to
    ''' Nothing, which for the Date value type is Date.MinValue and not a null. An unset time has to
    ''' be tested against Date.MinValue.
    ''' </summary>
    Private storeID As String = "", lastUpdateTime As Date = Nothing, sychroTime As Date = Nothing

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

    Public Property vSychroTime() As Date
        Get
            Return sychroTime
        End Get
        Set(ByVal Value As Date)
            sychroTime = Value
        End Set
    End Property


    Public Property vIsManuallySetTime() As Boolean
        Get
            Return isManuallySetTime
        End Get
        Set(ByVal Value As Boolean)
            isManuallySetTime = Value
        End Set
    End Property

    Public Property vNumOfEmployee() As Integer
        Get
            Return numOfEmployee
        End Get
        Set(ByVal Value As Integer)
            numOfEmployee = Value
        End Set
    End Property

    Public Property vAutoNote() As String
        Get
            Return autoNote
        End Get
        Set(ByVal Value As String)
            autoNote = Value
        End Set
    End Property

    Public Property vIndex() As Integer
        Get
            Return index
        End Get
        Set(ByVal Value As Integer)
            index = Value
        End Set
    End Property

    Public Property vMainGroupID() As String
        Get
            Return mainGroupID
        End Get
        Set(ByVal Value As String)
            mainGroupID = Value
        End Set
    End Property

    Public Property vXmlNote() As String
        Get
            Return xmlNote
        End Get
        Set(ByVal Value As String)
            xmlNote = Value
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

    Public Property vEmail() As String
        Get
            Return email
        End Get
        Set(ByVal Value As String)
            email = Value
        End Set
    End Property

    Public Property vCustomerID() As String
        Get
            Return customerID
        End Get
        Set(ByVal Value As String)
            customerID = Value
        End Set
    End Property

    ''' <summary>
    ''' Accepts any Integer. Nothing here limits the value to the two listed on the field, so any
    ''' other number is stored and returned unchanged.
    ''' </summary>
    Public Property vNotificationStatus() As Integer
        Get
            Return notificationStatus
        End Get
        Set(ByVal Value As Integer)
            notificationStatus = Value
        End Set
    End Property

    Public Property vEmployeeID() As String
        Get
            Return employeeID
        End Get
        Set(ByVal Value As String)
            employeeID = Value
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

    ''' <summary>
    ''' Start and end are set independently. No check keeps endTime at or after startTime, so a
    ''' caller that changes one must keep the pair consistent.
    ''' </summary>
    Public Property vStartTime() As Date
        Get
            Return startTime
        End Get
        Set(ByVal Value As Date)
            startTime = Value
        End Set
    End Property

    Public Property vEndTime() As Date
        Get
            Return endTime
        End Get
        Set(ByVal Value As Date)
            endTime = Value
        End Set
    End Property

    Public Property vNotes() As String
        Get
            Return notes
        End Get
        Set(ByVal Value As String)
            notes = Value
        End Set
    End Property

    Public Property vSubject() As String
        Get
            Return subject
        End Get
        Set(ByVal Value As String)
            subject = Value
        End Set
    End Property

    ''' <summary>
    ''' Stores any text exactly as given. The code list on the status field is not enforced here,
    ''' and no trimming or case change is applied.
    ''' </summary>
    Public Property vStatus() As String
        Get
            Return status
        End Get
        Set(ByVal Value As String)
            status = Value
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

End Class

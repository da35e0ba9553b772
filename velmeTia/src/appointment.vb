''' <summary>
''' Holds one appointment: customer contact, assigned employee, start and end times, note text and
''' sync times, plus a fixed pair of subAppointment objects created in the constructor. Every
''' property is a simple get/set pair, so the class keeps no rules between fields; for example,
''' nothing ties the end time to the start time or the employee count to the sub-appointments.
''' Callers that replace the sub-appointment array take over its length and contents.
''' </summary>
Public Class appointment
    Private storeID As String = ""
    ''' <summary>
    ''' Nothing for DateTime is its MinValue, so an unset update time or sync time holds that
    ''' minimum.
    ''' </summary>
    Private lastUpdateTime As DateTime = Nothing
    Private sychroTime As DateTime = Nothing
    Private isManuallySetTime As Boolean = False
    Private numOfEmployee As Integer = 0
    Private autoNote As String = ""
    ''' <summary>
    ''' New Integer yields an Integer set to 0, the same as a plain declaration.
    ''' </summary>
    Private index As New Integer

    Public Property vIndex() As Integer
        Get
            Return index
        End Get
        Set(ByVal value As Integer)
            index = value
        End Set
    End Property

#Region "Init"

    ''' <summary>
    ''' Field initializers run before this body, so the two-slot array declared further down already
    ''' exists here; filling both slots lets callers read vListAppointment(0) and (1) on a fresh
    ''' instance without a null check.
    ''' </summary>
    Sub New()

        listAppointment(0) = New subAppointment
        listAppointment(1) = New subAppointment


    End Sub

#End Region

    Private listAppointment(1) As subAppointment
    ''' <summary>
    ''' The getter hands out the live array, so callers change these sub-appointments in place; the
    ''' setter accepts any array, of any length and possibly holding Nothing, and the objects made
    ''' by the constructor are then dropped.
    ''' </summary>
    Public Property vListAppointment() As subAppointment()
        Get
            Return listAppointment
        End Get
        Set(ByVal value As subAppointment())
            listAppointment = value
        End Set
    End Property

    Private mainGroupID As String = ""
    Public Property vMainGroupID() As String
        Get
            Return mainGroupID
        End Get
        Set(ByVal value As String)
            mainGroupID = value
        End Set
    End Property


    Private xmlNote As String = ""
    Public Property vXmlNote() As String
        Get
            Return xmlNote
        End Get
        Set(ByVal value As String)
            xmlNote = value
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


    ''' <summary>
    ''' No initializer, so this stays Nothing until it is set, while the other strings in the class
    ''' start as empty strings; code that concatenates it or calls methods on it should allow for
    ''' that.
    ''' </summary>
    Private firstName As String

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


    Private email As String = ""
    Public Property vEmail() As String
        Get
            Return email
        End Get
        Set(ByVal value As String)
            email = value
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


    ''' <summary>
    ''' Integer code starting at 0; the class gives its values no meaning and accepts any Integer.
    ''' </summary>
    Private notificationStatus As Integer = 0
    Public Property vNotificationStatus() As Integer
        Get
            Return notificationStatus
        End Get
        Set(ByVal value As Integer)
            notificationStatus = value
        End Set
    End Property


    Private employeeID As String = ""
    Public Property vEmployeeID() As String
        Get
            Return employeeID
        End Get
        Set(ByVal value As String)
            employeeID = value
        End Set
    End Property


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
    ''' Now is read as each instance is built, so a fresh appointment starts and ends at its
    ''' creation moment until a caller sets real times; the two reads may differ by a few ticks.
    ''' </summary>
    Private startTime As DateTime = Now
    Public Property vStartTime() As DateTime
        Get
            Return startTime
        End Get
        Set(ByVal value As DateTime)
            startTime = value
        End Set
    End Property


    Private endTime As DateTime = Now
    Public Property vEndTime() As DateTime
        Get
            Return endTime
        End Get
        Set(ByVal value As DateTime)
            endTime = value
        End Set
    End Property


    Private notes As String = ""
    Public Property vNotes() As String
        Get
            Return notes
        End Get
        Set(ByVal value As String)
            notes = value
        End Set
    End Property


    Private subject As String = ""
    Public Property vSubject() As String
        Get
            Return subject
        End Get
        Set(ByVal value As String)
            subject = value
        End Set
    End Property


    Private status As String = ""
    Public Property vStatus() As String
        Get
            Return status
        End Get
        Set(ByVal value As String)
            status = value
        End Set
    End Property


    Private type As String = ""
    Public Property vType() As String
        Get
            Return type
        End Get
        Set(ByVal value As String)
            type = value
        End Set
    End Property

    Public Property vAutoNote() As String
        Get
            Return autoNote
        End Get
        Set(ByVal value As String)
            autoNote = value
        End Set
    End Property

    Public Property vNumOfEmployee() As Integer
        Get
            Return numOfEmployee
        End Get
        Set(ByVal value As Integer)
            numOfEmployee = value
        End Set
    End Property
    Public Property vIsManuallySetTime() As Boolean
        Get
            Return isManuallySetTime
        End Get
        Set(ByVal value As Boolean)
            isManuallySetTime = value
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

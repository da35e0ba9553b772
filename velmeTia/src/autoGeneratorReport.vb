''' <summary>
''' Carries one stored report: its HTML body, when it was created, an email address and subject to
''' go with it, integer type and status codes, and store and sync times. No member here builds or
''' sends anything; each property only stores and returns its value.
''' </summary>
Public Class autoGeneratorReport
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
    ''' The markup is kept as one string; nothing here checks or escapes it.
    ''' </summary>
    Private htmlReport As String = ""
    Public Property vHtmlReport() As String
        Get
            Return htmlReport
        End Get
        Set(ByVal value As String)
            htmlReport = value
        End Set
    End Property

    ''' <summary>
    ''' Nothing for Date is MinValue, so the created, last-update and sync times read as that
    ''' minimum until they are set.
    ''' </summary>
    Private createdTime As Date = Nothing
    Public Property vCreatedTime() As Date
        Get
            Return createdTime
        End Get
        Set(ByVal value As Date)
            createdTime = value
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


    ''' <summary>
    ''' Type and status default to 0; the class attaches no meaning to the numbers and accepts any
    ''' Integer.
    ''' </summary>
    Private type As Integer = 0
    Public Property vType() As Integer
        Get
            Return type
        End Get
        Set(ByVal value As Integer)
            type = value
        End Set
    End Property

    Private status As Integer = 0
    Public Property vStatus() As Integer
        Get
            Return status
        End Get
        Set(ByVal value As Integer)
            status = value
        End Set
    End Property

    ''' <summary>
    ''' Stored as given; nothing here checks whether the text holds one address, several or none.
    ''' </summary>
    Private sendEmailAddress As String = ""
    Public Property vSendEmailAddress() As String
        Get
            Return sendEmailAddress
        End Get
        Set(ByVal value As String)
            sendEmailAddress = value
        End Set
    End Property

    Private emailSubject As String = ""
    Public Property vEmailSubject() As String
        Get
            Return emailSubject
        End Get
        Set(ByVal value As String)
            emailSubject = value
        End Set
    End Property

End Class

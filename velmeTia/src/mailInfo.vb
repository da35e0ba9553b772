''' <summary>
''' Holds the mail notification settings for one configuration: SMTP server and login details,
''' message addressing, the timing window, check and delete request links and a few on/off switches.
''' Each value sits in a private field with a default, and a public property prefixed with "v" reads
''' or replaces that field directly. Nothing is validated, converted or cross-checked, so any
''' setting can be assigned in any order.
''' </summary>
Public Class mailInfo
    Private smtpServerHost As String = ""
    ''' <summary>
    ''' The port is kept as text, so empty or non-numeric input is stored as given and turning it
    ''' into a number is left to whoever reads vSmtpServerPort.
    ''' </summary>
    Private smtpServerPort As String = ""
    Private isSmtpSupportAuthtication As Boolean = False

    Private smtpUser As String = ""
    Private smtpPassword As String = ""
    Private smtpMailAddress As String = ""
    Private smtpFrom As String = ""
    Private smtpTo As String = ""
    Private smtpCC As String = ""
    Private smtpSubject As String = ""

    ''' <summary>
    ''' Starts at 0, and the setter accepts any Double, including zero or negative values; no unit
    ''' is fixed by this class.
    ''' </summary>
    Private Interval As Double = 0
    ''' <summary>
    ''' Assigning Nothing to a Date gives Date.MinValue rather than a null, so an unset start time
    ''' can only be recognised by comparing with Date.MinValue.
    ''' </summary>
    Private startTime As Date = Nothing
    ''' <summary>
    ''' Defaults to Date.MinValue like startTime, and nothing here requires it to fall after
    ''' startTime.
    ''' </summary>
    Private stopTime As Date = Nothing
    Private isEnableMailNotification As Boolean = False

    ''' <summary>
    ''' Both request links are stored as plain strings with no format check.
    ''' </summary>
    Private checkEmailRequestLink As String = ""
    Private deleteEmailReqiestLink As String = ""

    Private requestEmailByUser As Boolean = False
    Private mailNotificationID As String = ""

    Private useBriefReport As Boolean = False

    Private isEnableSSL As Boolean = False

    ''' <summary>
    ''' Every property below follows this same pattern: the getter returns the field and the setter
    ''' overwrites it, with no events or side effects.
    ''' </summary>
    Public Property vIsEnableSSL As Boolean
        Get
            Return isEnableSSL
        End Get
        Set(value As Boolean)
            isEnableSSL = value
        End Set
    End Property


    Public Property vUseBriefReport As Boolean
        Get
            Return useBriefReport
        End Get
        Set(value As Boolean)
            useBriefReport = value
        End Set
    End Property

    Public Property vMailNotificationID As String
        Get
            Return mailNotificationID
        End Get
        Set(value As String)
            mailNotificationID = value
        End Set
    End Property

    Public Property vRequestEmailByUser As Boolean
        Get
            Return requestEmailByUser
        End Get
        Set(value As Boolean)
            requestEmailByUser = value
        End Set
    End Property

    Public Property vDeleteEmailReqiestLink As String
        Get
            Return deleteEmailReqiestLink
        End Get
        Set(value As String)
            deleteEmailReqiestLink = value
        End Set
    End Property

    Public Property vCheckEMailRequestLink As String
        Get
            Return checkEmailRequestLink
        End Get
        Set(value As String)
            checkEmailRequestLink = value
        End Set
    End Property

    Public Property vSmtpServerHost As String
        Get
            Return smtpServerHost
        End Get
        Set(value As String)
            smtpServerHost = value
        End Set
    End Property

    Public Property vSmtpServerPort As String
        Get
            Return smtpServerPort
        End Get
        Set(value As String)
            smtpServerPort = value
        End Set
    End Property

    ''' <summary>
    ''' This flag is stored independently of vSmtpUser and vSmtpPassword, so turning it on does not
    ''' require the credentials to be set.
    ''' </summary>
    Public Property vIsSmtpSupportAuthtication As Boolean
        Get
            Return isSmtpSupportAuthtication
        End Get
        Set(value As Boolean)
            isSmtpSupportAuthtication = value
        End Set
    End Property

    Public Property vSmtpUser As String
        Get
            Return smtpUser
        End Get
        Set(value As String)
            smtpUser = value
        End Set
    End Property

    Public Property vSmtpPassword As String
        Get
            Return smtpPassword
        End Get
        Set(value As String)
            smtpPassword = value
        End Set
    End Property

    Public Property vSmtpMailAddress As String
        Get
            Return smtpMailAddress
        End Get
        Set(value As String)
            smtpMailAddress = value
        End Set
    End Property

    Public Property vSmtpFrom As String
        Get
            Return smtpFrom
        End Get
        Set(value As String)
            smtpFrom = value
        End Set
    End Property

    ''' <summary>
    ''' Kept as one string, and this class neither splits it into separate addresses nor checks it;
    ''' the same holds for vSmtpCC.
    ''' </summary>
    Public Property vSmtpTo As String
        Get
            Return smtpTo
        End Get
        Set(value As String)
            smtpTo = value
        End Set
    End Property

    Public Property vSmtpCC As String
        Get
            Return smtpCC
        End Get
        Set(value As String)
            smtpCC = value
        End Set
    End Property

    Public Property vSmtpSubject As String
        Get
            Return smtpSubject
        End Get
        Set(value As String)
            smtpSubject = value
        End Set
    End Property

    Public Property vInterval As Double
        Get
            Return Interval
        End Get
        Set(value As Double)
            Interval = value
        End Set
    End Property

    ''' <summary>
    ''' Returns Date.MinValue until a start time has been assigned.
    ''' </summary>
    Public Property vStartTime As Date
        Get
            Return startTime
        End Get
        Set(value As Date)
            startTime = value
        End Set
    End Property

    Public Property vStopTime As Date
        Get
            Return stopTime
        End Get
        Set(value As Date)
            stopTime = value
        End Set
    End Property

    ''' <summary>
    ''' Setting this flag does not check that the interval, start time or stop time have been filled
    ''' in.
    ''' </summary>
    Public Property vIsEnableMailNotification As Boolean
        Get
            Return isEnableMailNotification
        End Get
        Set(value As Boolean)
            isEnableMailNotification = value
        End Set
    End Property

End Class

''' <summary>
''' Holds database connection and synchronisation settings: server address, user name, password and
''' database name, an enable flag, an end-of-day delete flag, an auto-update interval, a
''' synchronisation start time and an optional time period with its own flag. Every property stores
''' and returns its field unchanged, so nothing here checks the address, builds a connection string
''' or compares the period's start and stop; that is left to the code that reads these values.
''' </summary>
Public Class sqlSettingInfo
    Private sqlAddress As String = ""
    Private sqlUserName As String = ""
    Private sqlUserPassword As String = ""
    ''' <summary>
    ''' Both flags start False, so a new instance reports vIsEnable and vIsDeleteAllTranAtEndOfDay
    ''' as False until they are set.
    ''' </summary>
    Private isEnable As Boolean = False
    Private isDeleteAllTranAtEndOfDay As Boolean = False
    Private autoUpdateInteval As Double = 0
    ''' <summary>
    ''' Nothing assigned to a DateTime yields DateTime.MinValue, so the sync start and both period
    ''' bounds begin at 1 January 0001 rather than null.
    ''' </summary>
    Private startTimeSynchro As DateTime = Nothing
    Private databaseName As String = ""
    Private startTimePeriod As DateTime = Nothing
    Private stopTimePeriod As DateTime = Nothing
    Private isUseTimePeriod As Boolean = False

    Public Property vStartTimePeriod As Date
        Set(value As Date)
            startTimePeriod = value
        End Set
        Get
            Return startTimePeriod
        End Get
    End Property

    Public Property vStopTimePeriod As Date
        Set(value As Date)
            stopTimePeriod = value
        End Set
        Get
            Return stopTimePeriod
        End Get
    End Property

    Public Property vIsUseTimePeriod As Boolean
        Set(value As Boolean)
            isUseTimePeriod = value
        End Set
        Get
            Return isUseTimePeriod
        End Get
    End Property

    Public Property vDataBaseName As String
        Set(value As String)
            databaseName = value
        End Set
        Get
            Return databaseName
        End Get
    End Property

    Public Property vStartTimeSynchro As Date
        Set(value As Date)
            startTimeSynchro = value
        End Set
        Get
            Return startTimeSynchro
        End Get
    End Property

    Public Property vSqlAddress As String
        Set(value As String)
            sqlAddress = value
        End Set
        Get
            Return sqlAddress
        End Get
    End Property

    Public Property vSqlUserName As String
        Set(value As String)
            sqlUserName = value
        End Set
        Get
            Return sqlUserName
        End Get
    End Property

    Public Property vSqlUserPassword As String
        Set(value As String)
            sqlUserPassword = value
        End Set
        Get
            Return sqlUserPassword
        End Get
    End Property

    Public Property vIsEnable As Boolean
        Set(value As Boolean)
            isEnable = value
        End Set
        Get
            Return isEnable
        End Get
    End Property

    Public Property vIsDeleteAllTranAtEndOfDay As Boolean
        Set(value As Boolean)
            isDeleteAllTranAtEndOfDay = value
        End Set
        Get
            Return isDeleteAllTranAtEndOfDay
        End Get
    End Property

    ''' <summary>
    ''' The interval starts at 0 and is kept as any Double, with no unit or lower bound enforced
    ''' here.
    ''' </summary>
    Public Property vAutoUpdateInteval As Double
        Set(value As Double)
            autoUpdateInteval = value
        End Set
        Get
            Return autoUpdateInteval
        End Get
    End Property
End Class

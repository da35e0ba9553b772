''' <summary>
''' Holds the settings of one shift: an ID, an enabled flag, start and stop times, a break window
''' with its own flag, limits on minutes and working hours, next-day and force-in-range flags, and
''' an XML setting string. Each field is exposed through a read-write property that stores and
''' returns the value as given. The class does not compare start with stop, place the break inside
''' the shift or relate the limits to the times, so any such rules belong to the code that uses it.
''' </summary>
Public Class shiftTime
    Private ID As String = ""
    Private enable As Boolean = False
    ''' <summary>
    ''' Passing Nothing to the DateTime constructor picks its single ticks overload with zero ticks,
    ''' so all four times start at DateTime.MinValue.
    ''' </summary>
    Private startTime As New DateTime(Nothing)
    Private stopTime As New DateTime(Nothing)
    Private startTimeBreak As New DateTime(Nothing)
    Private stopTimeBreak As New DateTime(Nothing)
    Private enableBreak As Boolean = False
    Private forceInTimeRange As Boolean = False
    Private xmlSetting As String = ""
    ''' <summary>
    ''' This flag is only stored here; nothing in this class moves the stop time to the following
    ''' day when it is set.
    ''' </summary>
    Private nextDay As Boolean = False
    ''' <summary>
    ''' The three limits start at zero and accept any Double, including negative values.
    ''' </summary>
    Private maxMinutes As Double = 0
    Private maxBreakMinutes As Double = 0
    Private maxWorkingHour As Double = 0

    Public Property vMaxWorkingHour As Double
        Get
            Return maxWorkingHour
        End Get
        Set(value As Double)
            maxWorkingHour = value
        End Set
    End Property

    Public Property vMaxMinutes As Double
        Set(value As Double)
            maxMinutes = value
        End Set
        Get
            Return maxMinutes
        End Get
    End Property

    Public Property vMaxBreakMinutes As Double
        Get
            Return maxBreakMinutes
        End Get
        Set(value As Double)
            maxBreakMinutes = value
        End Set
    End Property

    Public Property vNextDay As Boolean
        Set(value As Boolean)
            nextDay = value
        End Set
        Get
            Return nextDay
        End Get
    End Property

    Public Property vXmlSetting As String
        Set(value As String)
            xmlSetting = value
        End Set
        Get
            Return xmlSetting
        End Get
    End Property

    Public Property vID As String
        Set(value As String)
            ID = value
        End Set
        Get
            Return ID
        End Get
    End Property

    Public Property vEnable As Boolean
        Set(value As Boolean)
            enable = value
        End Set
        Get
            Return enable
        End Get
    End Property

    Public Property vStartTime As Date
        Set(value As Date)
            startTime = value
        End Set
        Get
            Return startTime
        End Get
    End Property

    Public Property vStopTime As Date
        Set(value As Date)
            stopTime = value
        End Set
        Get
            Return stopTime
        End Get
    End Property

    Public Property vStartTimeBreak As Date
        Set(value As Date)
            startTimeBreak = value
        End Set
        Get
            Return startTimeBreak
        End Get
    End Property

    Public Property vStopTimeBreak As Date
        Set(value As Date)
            stopTimeBreak = value
        End Set
        Get
            Return stopTimeBreak
        End Get
    End Property

    Public Property vEnableBreak As Boolean
        Set(value As Boolean)
            enableBreak = value
        End Set
        Get
            Return enableBreak
        End Get
    End Property

    Public Property vForceInTimeRange As Boolean
        Set(value As Boolean)
            forceInTimeRange = value
        End Set
        Get
            Return forceInTimeRange
        End Get
    End Property
End Class

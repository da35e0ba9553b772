''' <summary>
''' Describes one time window: start and stop times, an on/off flag and the weekday it belongs to,
''' each exposed unchanged through a v-prefixed property.
''' </summary>
Public Class timeSection
    Private ID As String = ""
    Private starTime As DateTime = DateTime.MinValue
    Private stopTime As DateTime = DateTime.MinValue
    Private enable As Boolean = False
    ''' <summary>
    ''' Left uninitialized, so a new section reports DayOfWeek.Sunday, the enum's zero value, until
    ''' a caller sets it; enable likewise starts False.
    ''' </summary>
    Private dayOfWeekValue As System.DayOfWeek
    Public Property vID() As String
        Get
            Return ID
        End Get
        Set(ByVal Value As String)
            ID = Value
        End Set
    End Property
    Public Property vStartTime() As DateTime
        Get
            Return (starTime)
        End Get
        Set(ByVal Value As DateTime)
            starTime = Value
        End Set
    End Property
    Public Property vStopTime() As DateTime
        Get
            Return (stopTime)
        End Get
        Set(ByVal Value As DateTime)
            stopTime = Value
        End Set
    End Property
    Public Property vEnable() As Boolean
        Get
            Return enable
        End Get
        Set(ByVal Value As Boolean)
            enable = Value
        End Set
    End Property
    Public Property vDayOfWeek() As System.DayOfWeek
        Get
            Return dayOfWeekValue
        End Get
        Set(ByVal Value As System.DayOfWeek)
            dayOfWeekValue = Value
        End Set
    End Property

End Class

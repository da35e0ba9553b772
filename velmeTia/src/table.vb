' Describes one table in a layout: its ID and name, the section, sub-section, room and floor it
' belongs to, seat count, position and size, shape, image, font size, type, group, order type and
' a hide flag. Each property reads or writes its field directly. The only conversion is in
' vFontSize, which exposes the Integer font size as a String.
Imports Newtonsoft.Json

Public Class table


    Private shape As Integer = 0

    Private ID As String = ""
    Private name As String = ""
    Private section As String = ""
    Private room As String = ""
    Private numSeat As Integer = 0
    Private floor As String = ""
    ''' <summary>
    ''' Position and size are stored as Long and never checked, so negative or very large values
    ''' pass through unchanged.
    ''' </summary>
    Private positionTop As Long = 0
    Private positionLeft As Long = 0
    Private width As Long = 0
    Private height As Long = 0
    Private imagePath As String = ""
    Private fontSize As Integer = 12
    Private type As Integer = 0
    Private tableGroup As String = "" ''0: indoor; 1 :outdoor
    ''' <summary>
    ''' hide starts as False, and only vHide changes it.
    ''' </summary>
    Private hide As Boolean = False
    Private subSection As String = ""
    Private orderType As String = ""

    Public Property vShape() As Integer
        Get
            Return shape
        End Get
        Set(ByVal Value As Integer)
            shape = Value
        End Set
    End Property

    Public Property vOrderType() As String
        Get
            Return orderType
        End Get
        Set(ByVal Value As String)
            orderType = Value
        End Set
    End Property

    Public Property vSubSection() As String
        Get
            Return subSection
        End Get
        Set(ByVal Value As String)
            subSection = Value
        End Set
    End Property

    Public Property vHide() As Boolean
        Get
            Return hide
        End Get
        Set(ByVal Value As Boolean)
            hide = Value
        End Set
    End Property

    Public Property vTableGroup() As String
        Get
            Return tableGroup
        End Get
        Set(ByVal Value As String)
            tableGroup = Value
        End Set
    End Property


    Public Property vType() As Integer
        Get
            Return type
        End Get
        Set(ByVal Value As Integer)
            type = Value
        End Set
    End Property

    ''' <summary>
    ''' The getter turns the Integer field into text, so the default reads back as "12". The setter
    ''' converts the given text by VB's string-to-Integer rules, so "14" stores 14 and "12.5" is
    ''' rounded to the even neighbour 12. Text that is not numeric throws an InvalidCastException
    ''' out of the setter.
    ''' </summary>
    Public Property vFontSize() As String
        Get
            Return fontSize
        End Get
        Set(ByVal Value As String)
            fontSize = Value
        End Set
    End Property

    Public Property vImagePath() As String
        Get
            Return imagePath
        End Get
        Set(ByVal Value As String)
            imagePath = Value
        End Set
    End Property

    Public Property vHeight() As Long
        Get
            Return height
        End Get
        Set(ByVal Value As Long)
            height = Value
        End Set
    End Property

    Public Property vWidth() As Long
        Get
            Return width
        End Get
        Set(ByVal Value As Long)
            width = Value
        End Set
    End Property

    Public Property vPositionLeft() As Long
        Get
            Return positionLeft
        End Get
        Set(ByVal Value As Long)
            positionLeft = Value
        End Set
    End Property

    Public Property vPositionTop() As Long
        Get
            Return positionTop
        End Get
        Set(ByVal Value As Long)
            positionTop = Value
        End Set
    End Property

    Public Property vFloor() As String
        Get
            Return floor
        End Get
        Set(ByVal Value As String)
            floor = Value
        End Set
    End Property

    ''' <summary>
    ''' vNumSeats, with a plural name, reads and writes numSeat. No check keeps the count above
    ''' zero.
    ''' </summary>
    Public Property vNumSeats() As Integer
        Get
            Return numSeat
        End Get
        Set(ByVal Value As Integer)
            numSeat = Value
        End Set
    End Property

    Public Property vRoom() As String
        Get
            Return room
        End Get
        Set(ByVal Value As String)
            room = Value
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

    Public Property vName() As String
        Get
            Return name
        End Get
        Set(ByVal Value As String)
            name = Value
        End Set
    End Property

    Public Property vSection() As String
        Get
            Return section
        End Get
        Set(ByVal Value As String)
            section = Value
        End Set
    End Property

End Class

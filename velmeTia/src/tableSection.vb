' Holds one table section's ID, two names, image path, colour text and order type, each exposed
' through a pass-through property.
Imports Newtonsoft.Json

Public Class tableSection
    Private sectionID As String = ""
    Private name1 As String = ""
    Private name2 As String = ""
    Private imagePath As String = ""
    Private color As String = ""
    Private orderType As String = ""

    Public Property vOrderType() As String
        Get
            Return orderType
        End Get
        Set(ByVal Value As String)
            orderType = Value
        End Set
    End Property

    Public Property vSectionID() As String
        Get
            Return sectionID
        End Get
        Set(ByVal Value As String)
            sectionID = Value
        End Set
    End Property

    Public Property vName1() As String
        Get
            Return name1
        End Get
        Set(ByVal Value As String)
            name1 = Value
        End Set
    End Property

    Public Property vName2() As String
        Get
            Return name2
        End Get
        Set(ByVal Value As String)
            name2 = Value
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

    Public Property vColor() As String
        Get
            Return color
        End Get
        Set(ByVal Value As String)
            color = Value
        End Set
    End Property


    ''' <summary>
    ''' The constructor repeats the initializers for the ID, names and image path, but sets color to
    ''' "Control" instead of the empty initializer value. Every new section therefore starts with
    ''' that colour text. orderType is not touched here and stays empty.
    ''' </summary>
    Public Sub New()
        sectionID = ""
        name1 = ""
        name2 = ""
        imagePath = ""
        color = "Control"
    End Sub
End Class

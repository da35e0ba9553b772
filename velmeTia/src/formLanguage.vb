''' <summary>
''' Data holder pairing an ID, a key and a form name with two text values, name1 and name2, each
''' exposed unchanged through a v-prefixed property.
''' </summary>
Public Class formLanguage
    Dim ID As String
    Dim nameKey As String
    Dim name1 As String
    Dim name2 As String
    Dim formName As String
    Public Property vFormName() As String
        Get
            Return formName
        End Get
        Set(ByVal value As String)
            formName = value
        End Set
    End Property

    Public Property vID() As String
        Get
            Return ID
        End Get
        Set(ByVal value As String)
            ID = value
        End Set
    End Property

    Public Property vNameKey() As String
        Get
            Return nameKey
        End Get
        Set(ByVal value As String)
            nameKey = value
        End Set
    End Property

    Public Property vName1() As String
        Get
            Return name1
        End Get
        Set(ByVal value As String)
            name1 = value
        End Set
    End Property

    Public Property vName2() As String
        Get
            Return name2
        End Get
        Set(ByVal value As String)
            name2 = value
        End Set
    End Property

    ''' <summary>
    ''' Every field starts as an empty string, so no property returns Nothing on a new instance.
    ''' </summary>
    Public Sub New()
        ID = ""
        nameKey = ""
        name1 = ""
        name2 = ""
        formName = ""
    End Sub

End Class

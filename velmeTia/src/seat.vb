''' <summary>
''' Holds a seat's ID, image and status as strings, each starting empty and exposed by a read-write
''' property that stores and returns the value unchanged, with no checking of its content.
''' </summary>
Public Class seat
    Private tableID As String = ""
    Private ID As String = ""
    Private image As String = ""
    Private status As String = ""
    Public Property vID() As String
        Get
            Return ID
        End Get
        Set(ByVal value As String)
            ID = value
        End Set
    End Property
    Public Property vImage() As String
        Get
            Return image
        End Get
        Set(ByVal value As String)
            image = value
        End Set
    End Property
    Public Property vStatus() As String
        Get
            Return status
        End Get
        Set(ByVal value As String)
            status = value
        End Set
    End Property
End Class

''' <summary>
''' Links a dish ID to a sub-dish ID, together with a list of sub-dish names and an integer type
''' code that starts at -1.
''' </summary>
Public Class dishRelate
    Private dishID As String = ""
    Private subDishID As String = ""
    ''' <summary>
    ''' Each instance gets its own ArrayList; the getter returns that same list, so a caller adding
    ''' to it changes this object, and the setter can replace it with another list or with Nothing.
    ''' </summary>
    Private subDishName As New ArrayList
    Private type As Integer = -1

    Public Property vDishID() As String
        Get
            Return dishID
        End Get
        Set(ByVal value As String)
            dishID = value
        End Set
    End Property

    Public Property vSubDishID() As String
        Get
            Return subDishID
        End Get
        Set(ByVal value As String)
            subDishID = value
        End Set
    End Property

    Public Property vSubDishName() As ArrayList
        Get
            Return subDishName
        End Get
        Set(ByVal value As ArrayList)
            subDishName = value
        End Set
    End Property

    Public Property vType() As Integer
        Get
            Return type
        End Get
        Set(ByVal value As Integer)
            type = value
        End Set
    End Property
End Class

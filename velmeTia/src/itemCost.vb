''' <summary>
''' Holds an item's ID, a two-entry name list, a per-unit cost and a count per box as pass-through
''' properties.
''' </summary>
Public Class itemCost
    Private ID As String = ""
    Private name As ArrayList = New ArrayList()
    Private perCost As Double = 0
    Private numberOfPerBox As Double = 0

    ''' <summary>
    ''' Replaces the list made by the field initializer with a new one holding two empty strings.
    ''' Indexes 0 and 1 can then be read right after construction without an out-of-range error.
    ''' </summary>
    Public Sub New()
        name = New ArrayList()
        name.Add("")
        name.Add("")
    End Sub
    Public Property vID() As String
        Get
            Return ID
        End Get
        Set(ByVal value As String)
            ID = value
        End Set
    End Property
    ''' <summary>
    ''' Returns the live ArrayList, so Add or element writes through it alter this object. The
    ''' setter can swap in a list of any size, or Nothing, which removes the two-entry guarantee.
    ''' </summary>
    Public Property vName As ArrayList
        Get
            Return name
        End Get
        Set(ByVal value As ArrayList)
            name = value
        End Set
    End Property
    Public Property vPerCost() As Double
        Get
            Return perCost
        End Get
        Set(ByVal value As Double)
            perCost = value
        End Set
    End Property
    Public Property vNumberOfPerBox() As Double
        Get
            Return numberOfPerBox
        End Get
        Set(ByVal value As Double)
            numberOfPerBox = value
        End Set
    End Property
End Class

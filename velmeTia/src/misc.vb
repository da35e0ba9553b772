''' <summary>
''' Holds a miscellaneous charge record: an amount, a type code, an ID, store and timing stamps, and
''' a list of names. The constructor seeds two empty names, and reading vName trims a four-entry
''' list back to its last two entries.
''' </summary>
Public Class misc
    Private name As New List(Of String)
    Private amount As Double
    Private type As Integer
    Private ID As String
    Sub New()
        amount = 0

        ' Two empty entries so vName always returns at least two names on a fresh object.
        name.Add("")
        name.Add("")

        type = 0

        ID = ""
    End Sub
    Private storeID As String = ""
    Private lastUpdateTime As DateTime = Nothing
    Private SychroTime As DateTime = Nothing
    Property vStoreID() As String
        Set(ByVal Value As String)
            storeID = Value
        End Set
        Get
            Return storeID
        End Get
    End Property

    Property vLastUpdateTime() As DateTime
        Set(ByVal Value As DateTime)
            lastUpdateTime = Value
        End Set
        Get
            Return lastUpdateTime
        End Get
    End Property

    Property vSychroTime() As DateTime
        Set(ByVal Value As DateTime)
            SychroTime = Value
        End Set
        Get
            Return SychroTime
        End Get
    End Property


    Property vID() As String
        Set(ByVal Value As String)
            ID = Value
        End Set
        Get
            Return ID
        End Get
    End Property


    Property vName() As List(Of String)
        Set(ByVal Value As List(Of String))
            name = Value
        End Set
        Get

            ' The getter changes the stored list: with exactly four entries it drops the first
            ' two, so ["a","b","c","d"] becomes ["c","d"] and stays that way. Lists of any other
            ' length are returned unchanged.
            If name.Count = 4 Then
                name.RemoveAt(0)
                name.RemoveAt(0)
            End If
            Return name
        End Get
    End Property

    Property vAmount() As Double
        Set(ByVal Value As Double)
            amount = Value
        End Set
        Get
            Return amount
        End Get
    End Property


    Property vType() As Integer
        Set(ByVal Value As Integer)
            type = Value
        End Set
        Get
            Return type
        End Get
    End Property
End Class

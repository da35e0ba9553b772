''' <summary>
''' Holds one pay-out record as plain data: who was paid, how much, by whom, at which terminal and
''' store, when, how it was paid, plus an XML note and ID strings linking it to other records. Every
''' field is a class-level Dim, which Visual Basic makes Private, so the v-prefixed properties are
''' the only way in or out. Each setter stores its value unchanged with no checks, so zero, negative
''' or empty values pass straight through. No method ties the fields together, and callers may fill
''' and read them in any order.
''' </summary>
Public Class payOut
    Dim ID As String = ""
    Dim category As String = ""
    Dim itemDescription As String = ""
    Dim payTo As String = ""
    Dim payAmount As Double = 0
    Dim payOutTime As DateTime = DateTime.MinValue
    Dim payBy As String = ""
    Dim terminal As Integer = 0
    Dim paymentType As String = ""
    Dim storeID As String = ""
    ''' <summary>
    ''' Unlike its neighbours it has no initializer, but a DateTime field still starts at its
    ''' structure default, which equals DateTime.MinValue, so an unset vLastUpdateTime and an unset
    ''' vPayOutTime compare equal.
    ''' </summary>
    Dim lastUpdateTime As DateTime
    Dim POID As String = ""
    Dim xmlNote As String = ""
    Dim paymentID As String = ""
    ''' <summary>
    ''' A Double rather than an Integer, so a fractional count such as 2.5 is kept as given; nothing
    ''' in this class relates it to payAmount.
    ''' </summary>
    Dim count As Double = 0
    Public Property vCount() As Double
        Get
            Return count
        End Get
        Set(ByVal Value As Double)
            count = Value
        End Set
    End Property
    Public Property vPOID() As String
        Get
            Return POID
        End Get
        Set(ByVal Value As String)
            POID = Value
        End Set
    End Property
    Public Property vXmlNote() As String
        Get
            Return xmlNote
        End Get
        Set(ByVal Value As String)
            xmlNote = Value
        End Set
    End Property
    Public Property vPaymentID() As String
        Get
            Return paymentID
        End Get
        Set(ByVal Value As String)
            paymentID = Value
        End Set
    End Property
    Public Property vLastUpdateTime() As DateTime
        Get
            Return lastUpdateTime
        End Get
        Set(ByVal Value As DateTime)
            lastUpdateTime = Value
        End Set
    End Property
    Public Property vStoreID() As String
        Get
            Return storeID
        End Get
        Set(ByVal Value As String)
            storeID = Value
        End Set
    End Property
    Public Property vPaymentType() As String
        Get
            Return paymentType
        End Get
        Set(ByVal Value As String)
            paymentType = Value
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
    Public Property vCategory() As String
        Get
            Return category
        End Get
        Set(ByVal Value As String)
            category = Value
        End Set
    End Property
    Public Property vItemDescription() As String
        Get
            Return itemDescription
        End Get
        Set(ByVal Value As String)
            itemDescription = Value
        End Set
    End Property
    Public Property vPayTo() As String
        Get
            Return payTo
        End Get
        Set(ByVal Value As String)
            payTo = Value
        End Set
    End Property
    ''' <summary>
    ''' The amount is stored exactly as assigned, with no rounding to cents, so 12.345 reads back as
    ''' 12.345.
    ''' </summary>
    Public Property vPayAmount() As Double
        Get
            Return payAmount
        End Get
        Set(ByVal Value As Double)
            payAmount = Value
        End Set
    End Property
    Public Property vPayOutTime() As DateTime
        Get
            Return payOutTime
        End Get
        Set(ByVal Value As DateTime)
            payOutTime = Value
        End Set
    End Property
    Public Property vPayBy() As String
        Get
            Return payBy
        End Get
        Set(ByVal Value As String)
            payBy = Value
        End Set
    End Property

    Public Property vTerminal() As Integer
        Get
            Return terminal
        End Get
        Set(ByVal Value As Integer)
            terminal = Value
        End Set
    End Property
End Class

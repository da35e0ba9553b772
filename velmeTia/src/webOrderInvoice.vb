''' <summary>
''' Holds one web order invoice record in private fields behind read/write properties whose names
''' start with v, with no logic between them. The identifiers and the two xml-named text fields are
''' Strings, the amounts are Doubles and the two times are Dates.
''' </summary>
Public Class webOrderInvoice

    Private ID As String = ""
    Private orderID As String = ""
    Private invoiceAmount As Double = 0
    Private total As Double = 0
    ''' <summary>
    ''' These fields have no initializer, so they hold Date.MinValue until set, the same as an
    ''' explicit Nothing would give.
    ''' </summary>
    Private checkInTime As Date
    Private createdTime As Date
    Private customerID As String = ""
    Private xmlOrder As String = ""
    Private xmlNote As String = ""

    Public Property vID() As String
        Get
            Return ID
        End Get
        Set(value As String)
            ID = value
        End Set
    End Property

    Public Property vOrderID() As String
        Get
            Return orderID
        End Get
        Set(value As String)
            orderID = value
        End Set
    End Property

    ''' <summary>
    ''' Despite its name, this property reads and writes invoiceAmount, which is separate from the
    ''' total field behind vTotal. Neither value is derived from the other here.
    ''' </summary>
    Public Property vWebOrderInvoice() As Double
        Get
            Return invoiceAmount
        End Get
        Set(value As Double)
            invoiceAmount = value
        End Set
    End Property

    Public Property vTotal() As Double
        Get
            Return total
        End Get
        Set(value As Double)
            total = value
        End Set
    End Property

    Public Property vCheckInTime() As Date
        Get
            Return checkInTime
        End Get
        Set(value As Date)
            checkInTime = value
        End Set
    End Property

    Public Property vCreatedTime() As Date
        Get
            Return createdTime
        End Get
        Set(value As Date)
            createdTime = value
        End Set
    End Property

    Public Property vCustomerID() As String
        Get
            Return customerID
        End Get
        Set(value As String)
            customerID = value
        End Set
    End Property

    ''' <summary>
    ''' Stores the string as given; nothing in this class parses or checks its content.
    ''' </summary>
    Public Property vXmlOrder() As String
        Get
            Return xmlOrder
        End Get
        Set(value As String)
            xmlOrder = value
        End Set
    End Property


    Public Property vXmlNote() As String
        Get
            Return xmlNote
        End Get
        Set(value As String)
            xmlNote = value
        End Set
    End Property

End Class  'end of the webOrderInvoice class

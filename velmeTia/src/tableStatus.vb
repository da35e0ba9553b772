' Holds the current state of an order at a table: table and order IDs, guest counts, invoice
' number, who opened it and when, status and total, customer names, a second server, host status,
' type, section and the list of tables involved. Properties read and write their fields directly
' without checks. vListTable hands out the ArrayList itself, so its contents are shared with
' whoever holds the reference.
Imports Newtonsoft.Json

Public Class tableStatus

    ''' <summary>
    ''' tableID is a String initialized with the number 0, which VB converts to the text "0", so a
    ''' new status holds "0" and not an empty string. initByWho gets the same "0" default.
    ''' </summary>
    Private tableID As String = 0
    Private orderID As String = ""
    Private guest As Integer = 0
    Private invoiceNo As Double = 0
    Private initByWho As String = 0
    Private orderCheckInTime As Date = Nothing
    Private orderStatus As String = ""
    ''' <summary>
    ''' totalAmount is set to Nothing, which for a Double is 0. orderCheckInTime and createDate
    ''' start at Date.MinValue for the same reason.
    ''' </summary>
    Private totalAmount As Double = Nothing
    Private name As String = ""
    ''' <summary>
    ''' Each instance creates its own empty ArrayList, so two statuses share a list only if the same
    ''' one is assigned to both through vListTable.
    ''' </summary>
    Private listTable As ArrayList = New ArrayList
    Private customerFName As String = ""
    Private customerLName As String = ""
    Private secondServer As String = ""
    Private hostStatus As Integer = 0 ''0: not use host; 1: wait; 2: seated; 3: assigned table.
    Private type As Integer = 0
    ''' <summary>
    ''' childrenGuestNo is a Double while guest is an Integer. The two counts are kept separately,
    ''' and nothing here adds them together.
    ''' </summary>
    Private childrenGuestNo As Double = 0
    Private sectionID As String = ""
    Private createDate As Date = Nothing

    Public Property vSectionID() As String
        Get
            Return sectionID
        End Get
        Set(ByVal Value As String)
            sectionID = Value
        End Set
    End Property

    Public Property vCreateDate() As Date
        Get
            Return createDate
        End Get
        Set(ByVal Value As Date)
            createDate = Value
        End Set
    End Property

    Public Property vChildrenGuestNo() As Double
        Get
            Return childrenGuestNo
        End Get
        Set(ByVal Value As Double)
            childrenGuestNo = Value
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
    Public Property vHostStatus() As Integer
        Get
            Return hostStatus
        End Get
        Set(ByVal Value As Integer)
            hostStatus = Value
        End Set
    End Property
    Public Property vSecondServer() As String
        Get
            Return secondServer
        End Get
        Set(ByVal Value As String)
            secondServer = Value
        End Set
    End Property
    Public Property vCustomerLName() As String
        Get
            Return customerLName
        End Get
        Set(ByVal Value As String)
            customerLName = Value
        End Set
    End Property
    Public Property vCustomerFName() As String
        Get
            Return customerFName
        End Get
        Set(ByVal Value As String)
            customerFName = Value
        End Set
    End Property
    ''' <summary>
    ''' The getter returns the same ArrayList reference, so adding or removing items on the result
    ''' changes this status. The setter stores the given reference as it is, including Nothing,
    ''' after which the getter returns Nothing.
    ''' </summary>
    Public Property vListTable() As ArrayList
        Get
            Return listTable
        End Get
        Set(ByVal Value As ArrayList)
            listTable = Value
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

    Public Property vInvoiceNo() As Double
        Get
            Return invoiceNo
        End Get
        Set(ByVal Value As Double)
            invoiceNo = Value
        End Set
    End Property

    Public Property vOrderID() As String
        Get
            Return orderID
        End Get
        Set(ByVal Value As String)
            orderID = Value
        End Set
    End Property


    Public Property vTotalAmount() As Double
        Get
            Return totalAmount
        End Get
        Set(ByVal Value As Double)
            totalAmount = Value
        End Set
    End Property

    Public Property vOrderStatus() As String
        Get
            Return orderStatus
        End Get
        Set(ByVal Value As String)
            orderStatus = Value
        End Set
    End Property

    Public Property vOrderCheckInTime() As Date
        Get
            Return orderCheckInTime
        End Get
        Set(ByVal Value As Date)
            orderCheckInTime = Value
        End Set
    End Property

    Public Property vTableID() As String
        Get
            Return tableID
        End Get
        Set(ByVal Value As String)
            tableID = Value
        End Set
    End Property


    Public Property vGuest() As Integer
        Get
            Return guest
        End Get
        Set(ByVal Value As Integer)
            guest = Value
        End Set
    End Property


    Public Property vInitByWho() As String
        Get
            Return initByWho
        End Get
        Set(ByVal Value As String)
            initByWho = Value
        End Set
    End Property

End Class

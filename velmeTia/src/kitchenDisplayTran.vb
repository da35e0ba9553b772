''' <summary>
''' Tracks one order's entry on a kitchen display, keeping the order ID and invoice number, a
''' printer name, a check-in time, a bump time and a minutes figure. It also keeps a terminal
''' number, employee, order type, store and two timestamps. Every property is a direct read or write
''' of its field, and none derives one value from another. As a result, nMinutes is not computed
''' from checkInTime and bumpTime here and must be set by the caller.
''' </summary>
Public Class kitchenDisplayTran
    Private ID As String = ""
    Private orderID As String = ""
    ''' <summary>
    ''' Stored as a Double, so the type allows fractional values; nothing here rounds or checks it.
    ''' </summary>
    Private orderInvoiceNo As Double = 0
    Private checkInTime As DateTime = DateTime.MinValue
    Private printerName As String = ""
    ''' <summary>
    ''' Starts at DateTime.MinValue like checkInTime, so an unset time compares equal to
    ''' DateTime.MinValue.
    ''' </summary>
    Private bumpTime As DateTime = DateTime.MinValue
    ''' <summary>
    ''' Double, so fractional minutes can be held; it is not kept in step with the two times above.
    ''' </summary>
    Private nMinutes As Double = 0
    Private storeID As String = ""
    Private lastUpdateTime As DateTime = DateTime.MinValue
    Private sychroTime As DateTime = DateTime.MinValue
    ''' <summary>
    ''' Starts at -1, as in itemDeduct, so an unset terminal differs from terminal 0.
    ''' </summary>
    Private terminalNo As Integer = -1
    Private employeeID As String = ""
    ''' <summary>
    ''' Free text with no allowed set of order types enforced; it starts as an empty string.
    ''' </summary>
    Private orderType As String = ""

    Public Property vOrderType() As String
        Get
            Return orderType
        End Get
        Set(ByVal value As String)
            orderType = value
        End Set
    End Property

    Public Property vStoreID() As String
        Get
            Return storeID
        End Get
        Set(ByVal value As String)
            storeID = value
        End Set
    End Property
    Public Property vLastUpdateTime() As DateTime
        Get
            Return lastUpdateTime
        End Get
        Set(ByVal value As DateTime)
            lastUpdateTime = value
        End Set
    End Property
    Public Property vSychroTime() As DateTime
        Get
            Return sychroTime
        End Get
        Set(ByVal value As DateTime)
            sychroTime = value
        End Set
    End Property


    Public Property vTerminalNo() As Integer
        Get
            Return terminalNo
        End Get
        Set(ByVal value As Integer)
            terminalNo = value
        End Set
    End Property


    Public Property vEmployeeID() As String
        Get
            Return employeeID
        End Get
        Set(ByVal value As String)
            employeeID = value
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
    Public Property vOrderID() As String
        Get
            Return orderID
        End Get
        Set(ByVal value As String)
            orderID = value
        End Set
    End Property
    Public Property vOrderInvoiceNo() As Double
        Get
            Return orderInvoiceNo
        End Get
        Set(ByVal value As Double)
            orderInvoiceNo = value
        End Set
    End Property
    Public Property vCheckInTime() As DateTime
        Get
            Return checkInTime
        End Get
        Set(ByVal value As DateTime)
            checkInTime = value
        End Set
    End Property
    Public Property vPrinterName() As String
        Get
            Return printerName
        End Get
        Set(ByVal value As String)
            printerName = value
        End Set
    End Property
    Public Property vBumpTime() As DateTime
        Get
            Return bumpTime
        End Get
        Set(ByVal value As DateTime)
            bumpTime = value
        End Set
    End Property
    Public Property vNMinutes() As Double
        Get
            Return nMinutes
        End Get
        Set(ByVal value As Double)
            nMinutes = value
        End Set
    End Property
End Class

' Holds one call record: the table and order type it concerns, the operator, invoice number, start
' and completion times, a processed flag, terminal number, a call count and a call type. Every
' property is a plain read and write of its private field with no validation, so the object
' carries whatever the caller last stored.
Imports Newtonsoft.Json

Public Class systemCall
    Private ID As String = ""
    Private remark As String = ""
    Private tableNo As String = ""
    Private orderType As String = ""
    Private operatorID As String = ""
    ''' <summary>
    ''' operatorName has no initializer, so vOperatorName returns Nothing, not an empty string,
    ''' until it is set.
    ''' </summary>
    Private operatorName As String
    ''' <summary>
    ''' Both transaction times start as Nothing, which for Date is Date.MinValue. A record whose
    ''' doneTransactionTime still equals Date.MinValue has had no completion time stored.
    ''' </summary>
    Private transactionTime As Date = Nothing
    Private doneTransactionTime As Date = Nothing
    ''' <summary>
    ''' invoiceNo is a Double, so invoice numbers are stored and compared as floating point values
    ''' rather than as text.
    ''' </summary>
    Private invoiceNo As Double = 0
    Private status As Integer = 0 '0 là chưa xử lý ; 1 là đã xử lý
    ''' <summary>
    ''' terminalNo starts at -1, while every other numeric field here starts at 0, so a fresh record
    ''' differs from one that was assigned terminal 0.
    ''' </summary>
    Private terminalNo As Integer = -1
    Private nTimeCall As Integer = 0
    Private typeCall As Integer = 0
    Public Property vID() As String
        Get
            Return ID
        End Get
        Set(ByVal Value As String)
            ID = Value
        End Set
    End Property

    Public Property vRemark() As String
        Get
            Return remark
        End Get
        Set(ByVal Value As String)
            remark = Value
        End Set
    End Property

    Public Property vTableNo() As String
        Get
            Return tableNo
        End Get
        Set(ByVal Value As String)
            tableNo = Value
        End Set
    End Property

    Public Property vOrderType() As String
        Get
            Return orderType
        End Get
        Set(ByVal Value As String)
            orderType = Value
        End Set
    End Property

    Public Property vOperatorID() As String
        Get
            Return operatorID
        End Get
        Set(ByVal Value As String)
            operatorID = Value
        End Set
    End Property

    Public Property vOperatorName() As String
        Get
            Return operatorName
        End Get
        Set(ByVal Value As String)
            operatorName = Value
        End Set
    End Property

    Public Property vTransactionTime() As Date
        Get
            Return transactionTime
        End Get
        Set(ByVal Value As Date)
            transactionTime = Value
        End Set
    End Property

    Public Property vDoneTransactionTime() As Date
        Get
            Return doneTransactionTime
        End Get
        Set(ByVal Value As Date)
            doneTransactionTime = Value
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

    Public Property vStatus() As Integer
        Get
            Return status
        End Get
        Set(ByVal Value As Integer)
            status = Value
        End Set
    End Property

    Public Property vTerminalNo() As Integer
        Get
            Return terminalNo
        End Get
        Set(ByVal Value As Integer)
            terminalNo = Value
        End Set
    End Property

    Public Property vNTimeCall() As Integer
        Get
            Return nTimeCall
        End Get
        Set(ByVal Value As Integer)
            nTimeCall = Value
        End Set
    End Property

    Public Property vTypeCall() As Integer
        Get
            Return typeCall
        End Get
        Set(ByVal Value As Integer)
            typeCall = Value
        End Set
    End Property


End Class

''' <summary>
''' Describes a single payment on an order: amount, tip and service charge as separate Doubles, the
''' payment type as name and ID, an approval code, transaction time, paid flag, order ID, invoice
''' number and the isUseOriginalOrderPaymentType flag. Each v-prefixed property reads or writes its
''' field unchanged, and nothing here adds the amounts together or checks them against each other.
''' </summary>
Public Class partialPayment
    Private ID As String = ""
    Private paymentType As String = ""
    Private payAmount As Double = 0.0
    ''' <summary>
    ''' Nothing for a DateTime is DateTime.MinValue, so an unset transaction time reads as that
    ''' value rather than as null.
    ''' </summary>
    Private transactionTime As DateTime = Nothing
    Private paymentTypeID As String = ""
    ''' <summary>
    ''' Stays False until set; no member here changes it when an amount is assigned.
    ''' </summary>
    Private isPaid As Boolean = False
    Private orderID As String = ""
    ''' <summary>
    ''' The invoice number is a Double, as in partialOrderPayment, not an integer type.
    ''' </summary>
    Private invoiceNo As Double = 0
    Private approvedCode As String = ""
    Private tipAmount As Double = 0
    Private serviceCharge As Double = 0

    ''' <summary>
    ''' Defaults to False and changes only through its property.
    ''' </summary>
    Private isUseOriginalOrderPaymentType As Boolean = False

    Property vIsUseOriginalOrderPaymentType() As Boolean
        Get
            Return isUseOriginalOrderPaymentType
        End Get
        Set(ByVal Value As Boolean)
            isUseOriginalOrderPaymentType = Value
        End Set
    End Property

    Property vTipAmount() As Double
        Get
            Return tipAmount
        End Get
        Set(ByVal Value As Double)
            tipAmount = Value
        End Set
    End Property

    Property vServiceCharge() As Double
        Get
            Return serviceCharge
        End Get
        Set(ByVal Value As Double)
            serviceCharge = Value
        End Set
    End Property

    Property vID() As String
        Get
            Return ID
        End Get
        Set(ByVal Value As String)
            ID = Value
        End Set
    End Property
    Property vPaymentType() As String
        Get
            Return paymentType
        End Get
        Set(ByVal Value As String)
            paymentType = Value
        End Set
    End Property

    Property vPayAmount() As Double
        Get
            Return payAmount
        End Get
        Set(ByVal Value As Double)
            payAmount = Value
        End Set
    End Property

    Property vTransactionTime() As DateTime
        Get
            Return transactionTime
        End Get
        Set(ByVal Value As DateTime)
            transactionTime = Value
        End Set
    End Property
    Property vPaymentTypeID() As String
        Get
            Return paymentTypeID
        End Get
        Set(ByVal Value As String)
            paymentTypeID = Value
        End Set
    End Property
    Property vIsPaid() As Boolean
        Get
            Return isPaid
        End Get
        Set(ByVal Value As Boolean)
            isPaid = Value
        End Set
    End Property
    Property vOrderID() As String
        Get
            Return orderID
        End Get
        Set(ByVal Value As String)
            orderID = Value
        End Set
    End Property
    Property vInvoiceNo() As Double
        Get
            Return invoiceNo
        End Get
        Set(ByVal Value As Double)
            invoiceNo = Value
        End Set
    End Property

    Property vApprovedCode() As String
        Get
            Return approvedCode
        End Get
        Set(ByVal Value As String)
            approvedCode = Value
        End Set
    End Property

End Class

''' <summary>
''' Records one payment amount against an order: the order ID, the payment type as both a name and
''' an ID, the amount paid and the order's invoice number. Each v-prefixed property stores or
''' returns its field with no checks. Strings start empty and numbers at 0, and the invoice number
''' is held as a Double.
''' </summary>
Public Class partialOrderPayment

    Private orderID As String = ""
    Private paymentType As String = ""
    Private paymentTypeID As String = ""
    Private paidAmount As Double = 0#
    Private orderInvoiceNo As Double = 0

    Property vOrderID() As String
        Get
            Return orderID
        End Get
        Set(ByVal Value As String)
            orderID = Value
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

    Property vPaymentTypeID() As String
        Get
            Return paymentTypeID
        End Get
        Set(ByVal Value As String)
            paymentTypeID = Value
        End Set
    End Property

    Property vPaidAmount() As Double
        Get
            Return paidAmount
        End Get
        Set(ByVal Value As Double)
            paidAmount = Value
        End Set
    End Property


    Property vOrderInvoiceNo() As Double
        Get
            Return orderInvoiceNo
        End Get
        Set(ByVal Value As Double)
            orderInvoiceNo = Value
        End Set
    End Property

End Class

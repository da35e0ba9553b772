''' <summary>
''' Holds one gift card transaction as a plain data record: identifiers for the transaction, card
''' and order, money amounts, invoice numbers and times, operator, store, terminal and client
''' address. Each private field has a matching public property whose name adds a v prefix, and each
''' getter and setter only reads or writes that field. No member validates, converts or computes
''' anything, so values are kept exactly as callers assign them and no order of calls is required.
''' Fields without initializers keep their .NET defaults until a setter runs.
''' </summary>
Public Class giftCardTran
    ''' <summary>
    ''' String fields that start as an empty string make their getters return "" rather than Nothing
    ''' before any setter is called.
    ''' </summary>
    Private ID As String = ""
    Private giftCardID As String = ""
    Private orderID As String = ""
    Private purchaseAmount As Double = 0
    Private invoiceTime As DateTime
    Private remark As String = ""
    Private tranAction As String = ""
    Private operatorByName As String = ""
    Private operatorById As String = ""
    ''' <summary>
    ''' Starts at -1 rather than 0, so vTerminal returns -1 until a value is assigned.
    ''' </summary>
    Private terminal As Integer = -1
    Private storeID As String = ""
    Private ip As String = ""
    ''' <summary>
    ''' Neither invoice number has an initializer, so both read as 0 until set; they are stored as
    ''' Double, not as an integer type.
    ''' </summary>
    Private giftInvoiceNo As Double
    Private orderInvoiceNo As Double
    ''' <summary>
    ''' The brackets escape the reserved word Type so it can be used as a field name; vType reads
    ''' and writes it.
    ''' </summary>
    Private [type] As Integer
    ''' <summary>
    ''' Unlike the other string fields, paymentType has no initializer, so vPaymentType returns
    ''' Nothing until it is assigned.
    ''' </summary>
    Private paymentType As String
    ''' <summary>
    ''' Like invoiceTime, this DateTime is never initialized and holds the default DateTime value
    ''' until it is set.
    ''' </summary>
    Private lastUpdateTime As DateTime
    ''' <summary>
    ''' Every amount starts at 0 and is independent of the others; no member derives one amount from
    ''' another, so callers must keep tip, discount, paid, change and final received amounts
    ''' consistent themselves.
    ''' </summary>
    Private tipAmount As Double = 0
    Private discountAmount As Double = 0
    Private finalReceivedAmount As Double = 0
    Private changeAmount As Double = 0
    Private paidAmount As Double = 0

    Public Property vDiscountAmount As Double
        Get
            Return discountAmount
        End Get
        Set(value As Double)
            discountAmount = value
        End Set
    End Property

    Public Property vFinalReceivedAmount As Double
        Get
            Return finalReceivedAmount
        End Get
        Set(value As Double)
            finalReceivedAmount = value
        End Set
    End Property

    Public Property vChangeAmount As Double
        Get
            Return changeAmount
        End Get
        Set(value As Double)
            changeAmount = value
        End Set
    End Property

    Public Property vPaidAmount As Double
        Get
            Return paidAmount
        End Get
        Set(value As Double)
            paidAmount = value
        End Set
    End Property

    Public Property vTipAmount As Double
        Get
            Return tipAmount
        End Get
        Set(value As Double)
            tipAmount = value
        End Set
    End Property

    Public Property vLastUpdateTime As DateTime
        Get
            Return lastUpdateTime
        End Get
        Set(value As DateTime)
            lastUpdateTime = value
        End Set
    End Property

    Public Property vPaymentType As String
        Get
            Return paymentType
        End Get
        Set(value As String)
            paymentType = value
        End Set
    End Property

    Public Property vType As Integer
        Get
            Return [type]
        End Get
        Set(value As Integer)
            [type] = value
        End Set
    End Property

    Public Property vOrderInvoiceNo As Double
        Get
            Return orderInvoiceNo
        End Get
        Set(value As Double)
            orderInvoiceNo = value
        End Set
    End Property

    Public Property vGiftInvoiceNo As Double
        Get
            Return giftInvoiceNo
        End Get
        Set(value As Double)
            giftInvoiceNo = value
        End Set
    End Property

    Public Property vIp As String
        Get
            Return ip
        End Get
        Set(value As String)
            ip = value
        End Set
    End Property

    Public Property vStoreID As String
        Get
            Return storeID
        End Get
        Set(value As String)
            storeID = value
        End Set
    End Property

    Public Property vTerminal As Integer
        Get
            Return terminal
        End Get
        Set(value As Integer)
            terminal = value
        End Set
    End Property

    Public Property vOperatorById As String
        Get
            Return operatorById
        End Get
        Set(value As String)
            operatorById = value
        End Set
    End Property

    Public Property vOperatorByName As String
        Get
            Return operatorByName
        End Get
        Set(value As String)
            operatorByName = value
        End Set
    End Property

    Public Property vTranAction As String
        Get
            Return tranAction
        End Get
        Set(value As String)
            tranAction = value
        End Set
    End Property

    Public Property vRemark As String
        Get
            Return remark
        End Get
        Set(value As String)
            remark = value
        End Set
    End Property

    Public Property vInvoiceTime As DateTime
        Get
            Return invoiceTime
        End Get
        Set(value As DateTime)
            invoiceTime = value
        End Set
    End Property

    ''' <summary>
    ''' vID maps to the field ID, not to giftCardID or orderID; the three identifiers are stored and
    ''' set separately.
    ''' </summary>
    Public Property vID As String
        Get
            Return ID
        End Get
        Set(value As String)
            ID = value
        End Set
    End Property

    Public Property vGiftCardID As String
        Get
            Return giftCardID
        End Get
        Set(value As String)
            giftCardID = value
        End Set
    End Property

    Public Property vOrderID As String
        Get
            Return orderID
        End Get
        Set(value As String)
            orderID = value
        End Set
    End Property

    Public Property vPurchaseAmount As Double
        Get
            Return purchaseAmount
        End Get
        Set(value As Double)
            purchaseAmount = value
        End Set
    End Property
End Class

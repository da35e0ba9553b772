' Carries the results of one batch close as plain get/set properties with no logic of its own. For
' credit, debit, gift and EBT it keeps submitted, settled and count figures, and for net only
' count and settled. It keeps result messages for credit, debit and net, plus the batch number, a
' closed flag, a type code, an error text and two timestamps. Every figure is a String, so a
' caller must format numbers before storing them and parse them before doing arithmetic. Nothing
' here checks that the text is numeric.
Imports System.Data.SqlClient

Public Class closeBatchData
    ''' <summary>
    ''' All figure fields start as empty strings, so an unset figure and one set to empty text look
    ''' the same to a reader. A numeric conversion such as CDbl throws on an empty string, so
    ''' readers should test for empty first.
    ''' </summary>
    Private creditResultMessage As String = ""
    Private creditSubmitted As String = ""
    Private creditSettled As String = ""
    Private creditCount As String = ""

    Private debitResultMessage As String = ""
    Private debitSubmitted As String = ""
    Private debitSettled As String = ""
    Private debitCount As String = ""

    ''' <summary>
    ''' The gift and EBT groups have no result-message field, so only the credit, debit and net
    ''' messages can be reported.
    ''' </summary>
    Private giftSubmitted As String = ""
    Private giftSettled As String = ""
    Private giftCount As String = ""
    ''' <summary>
    ''' Starts False and changes only through vIsClosed. Setting it does not fill batchNo or either
    ''' timestamp.
    ''' </summary>
    Private isClosed As Boolean = False
    Private batchNo As String = ""

    Private netCount As String = ""
    Private netSettled As String = ""
    Private netResultMessage As String = ""
    Private EBTCount As String = ""
    Private EBTSubmitted As String = ""
    Private EBTSettled As String = ""
    ''' <summary>
    ''' Assigning Nothing to a DateTime stores DateTime.MinValue, not a null, so a close time that
    ''' was never set reads as that minimum value and must be compared against it.
    ''' </summary>
    Private closeBatchTime As DateTime = Nothing
    ''' <summary>
    ''' Unlike closeBatchTime, this is stamped from the local clock when the object is built, so it
    ''' holds a real time even if never assigned. It is not refreshed later: an object reused for a
    ''' second close keeps the first stamp unless the caller sets it.
    ''' </summary>
    Private closeBatchTimePosTime As DateTime = Date.Now
    ''' <summary>
    ''' Starts at -1 until a caller assigns a type. The class gives no meaning to any value and
    ''' rejects none.
    ''' </summary>
    Private type As Integer = -1
    ''' <summary>
    ''' Stays empty until a caller stores an error text, since nothing in this class sets it.
    ''' </summary>
    Private errorMsg As String = ""
    Public Property vErrorMsg() As String
        Get
            Return errorMsg
        End Get
        Set(ByVal value As String)
            errorMsg = value
        End Set
    End Property

    Public Property vType() As Integer
        Get
            Return type
        End Get
        Set(ByVal value As Integer)
            type = value
        End Set
    End Property

    Public Property vCloseBatchTimePosTime() As DateTime
        Get
            Return closeBatchTimePosTime
        End Get
        Set(ByVal value As DateTime)
            closeBatchTimePosTime = value
        End Set
    End Property

    Public Property vCloseBatchTime() As DateTime
        Get
            Return closeBatchTime
        End Get
        Set(ByVal value As DateTime)
            closeBatchTime = value
        End Set
    End Property

    Public Property vEBTSettled() As String
        Get
            Return EBTSettled
        End Get
        Set(ByVal value As String)
            EBTSettled = value
        End Set
    End Property

    Public Property vEBTCount() As String
        Get
            Return EBTCount
        End Get
        Set(ByVal value As String)
            EBTCount = value
        End Set
    End Property

    Public Property vEBTSubmitted() As String
        Get
            Return EBTSubmitted
        End Get
        Set(ByVal value As String)
            EBTSubmitted = value
        End Set
    End Property

    Public Property vNetCount() As String
        Get
            Return netCount
        End Get
        Set(ByVal value As String)
            netCount = value
        End Set
    End Property

    Public Property vNetSettled() As String
        Get
            Return netSettled
        End Get
        Set(ByVal value As String)
            netSettled = value
        End Set
    End Property

    Public Property vNetResultMessage() As String
        Get
            Return netResultMessage
        End Get
        Set(ByVal value As String)
            netResultMessage = value
        End Set
    End Property

    Public Property vBatchNo() As String
        Get
            Return batchNo
        End Get
        Set(ByVal value As String)
            batchNo = value
        End Set
    End Property

    Public Property vIsClosed() As Boolean
        Get
            Return isClosed
        End Get
        Set(ByVal value As Boolean)
            isClosed = value
        End Set
    End Property

    Public Property vDebitSubmitted() As String
        Get
            Return debitSubmitted
        End Get
        Set(ByVal value As String)
            debitSubmitted = value
        End Set
    End Property

    Public Property vGiftCount() As String
        Get
            Return giftCount
        End Get
        Set(ByVal value As String)
            giftCount = value
        End Set
    End Property

    Public Property vGiftSettled() As String
        Get
            Return giftSettled
        End Get
        Set(ByVal value As String)
            giftSettled = value
        End Set
    End Property

    Public Property vGiftSubmitted() As String
        Get
            Return giftSubmitted
        End Get
        Set(ByVal value As String)
            giftSubmitted = value
        End Set
    End Property

    Public Property vDebitCount() As String
        Get
            Return debitCount
        End Get
        Set(ByVal value As String)
            debitCount = value
        End Set
    End Property

    Public Property vDebitSettled() As String
        Get
            Return debitSettled
        End Get
        Set(ByVal value As String)
            debitSettled = value
        End Set
    End Property

    Public Property vDebitResultMessage() As String
        Get
            Return debitResultMessage
        End Get
        Set(ByVal value As String)
            debitResultMessage = value
        End Set
    End Property

    Public Property vCreditCount() As String
        Get
            Return creditCount
        End Get
        Set(ByVal value As String)
            creditCount = value
        End Set
    End Property

    Public Property vCreditSettled() As String
        Get
            Return creditSettled
        End Get
        Set(ByVal value As String)
            creditSettled = value
        End Set
    End Property

    Public Property vCreditSubmitted() As String
        Get
            Return creditSubmitted
        End Get
        Set(ByVal value As String)
            creditSubmitted = value
        End Set
    End Property

    Public Property vCreditResultMessage() As String
        Get
            Return creditResultMessage
        End Get
        Set(ByVal value As String)
            creditResultMessage = value
        End Set
    End Property
End Class

' Carries one close-out record as plain get/set properties. It holds start and stop times, the
' terminal, the closer and the cashier, and cash-in and cash-out amounts with their cash, check
' and credit-card breakdowns, along with who did each and when. It also holds a net amount, a bank
' number, a remark and several report texts kept as XML strings. No property computes, validates
' or cross-checks anything, and every value is returned exactly as last assigned.
Option Explicit On

Imports System.Data.SqlClient
Public Class closedOut
    Private ID As String = ""
    ''' <summary>
    ''' Assigning Nothing to a DateTime stores DateTime.MinValue. Unset start, stop, cash-in and
    ''' cash-out times therefore all read as that minimum value rather than as null.
    ''' </summary>
    Private startTime As DateTime = Nothing
    Private stopTime As DateTime = Nothing
    ''' <summary>
    ''' Starts at -1, so a record never given a terminal can be told apart from terminal 0.
    ''' </summary>
    Private terminalNo As Integer = -1
    ''' <summary>
    ''' closeByID and isClosed are independent: marking the record closed neither requires nor fills
    ''' a closer id.
    ''' </summary>
    Private closeByID As String = ""
    Private isClosed As Boolean = False
    ''' <summary>
    ''' Amounts are Double, a binary floating-point type, so cent values such as 0.10 are not held
    ''' exactly. Sums of many amounts can differ from the expected total by a tiny fraction, so
    ''' round before display or equality checks.
    ''' </summary>
    Private cashInAmount As Double = 0
    Private cashOutAmount As Double = 0
    ''' <summary>
    ''' The net amount is stored, not derived. It reads 0 until a caller assigns a value, even when
    ''' cash-in is set to 200 and cash-out to 150.
    ''' </summary>
    Private cashNetAmount As Double = 0
    ''' <summary>
    ''' The XML fields hold raw text that nothing here parses or checks for being well-formed. A
    ''' reader must handle the default empty string before loading one as XML.
    ''' </summary>
    Private cashInXml As String = ""
    Private cashOutXml As String = ""
    Private closeOutReportXml As String = ""
    Private cashInByWho As String = ""
    Private cashOutByWho As String = ""
    Private remark As String = ""
    Private cashierID As String = ""
    Private cashInTime As DateTime = Nothing
    Private cashOutTime As DateTime = Nothing
    ''' <summary>
    ''' isCashIn and isCashOut are independent of the matching time and by-who fields. Setting
    ''' vIsCashIn does not stamp cashInTime or record cashInByWho, so each must be set separately.
    ''' </summary>
    Private isCashIn As Boolean = False
    Private isCashOut As Boolean = False
    Private cashierClosingReportXml As String = ""
    ''' <summary>
    ''' bankNo is a Double, so a caller that uses it as a whole number must round or convert it
    ''' explicitly.
    ''' </summary>
    Private bankNo As Double = 0
    ''' <summary>
    ''' The cash-in breakdown is kept apart from cashInAmount and is not summed into it. For
    ''' example, 100 cash, 20 check and 30 card make 150, but cashInAmount keeps whatever the caller
    ''' assigned.
    ''' </summary>
    Private cashInTotalCash As Double = 0
    Private cashInTotalCheck As Double = 0
    Private cashInTotalCreditCard As Double = 0

    ''' <summary>
    ''' The cash-out breakdown follows the same rule and is not tied to cashOutAmount.
    ''' </summary>
    Private cashOutTotalCash As Double = 0
    Private cashOutTotalCheck As Double = 0
    Private cashOutTotalCreditCard As Double = 0

    Private cashierLiabilityReportXml As String = ""
    Public Property vCashierLiabilityReportXml() As String
        Get
            Return cashierLiabilityReportXml
        End Get
        Set(ByVal value As String)
            cashierLiabilityReportXml = value
        End Set
    End Property
    Public Property vCashierClosingReportXml() As String
        Get
            Return cashierClosingReportXml
        End Get
        Set(ByVal value As String)
            cashierClosingReportXml = value
        End Set
    End Property

    Public Property vBankNo() As Double
        Get
            Return bankNo
        End Get
        Set(ByVal value As Double)
            bankNo = value
        End Set
    End Property

    Public Property vCashInTotalCash() As Double
        Get
            Return cashInTotalCash
        End Get
        Set(ByVal value As Double)
            cashInTotalCash = value
        End Set
    End Property

    Public Property vCashInTotalCheck() As Double
        Get
            Return cashInTotalCheck
        End Get
        Set(ByVal value As Double)
            cashInTotalCheck = value
        End Set
    End Property

    Public Property vCashInTotalCreditCard() As Double
        Get
            Return cashInTotalCreditCard
        End Get
        Set(ByVal value As Double)
            cashInTotalCreditCard = value
        End Set
    End Property

    Public Property vCashOutTotalCash() As Double
        Get
            Return cashOutTotalCash
        End Get
        Set(ByVal value As Double)
            cashOutTotalCash = value
        End Set
    End Property

    Public Property vCashOutTotalCheck() As Double
        Get
            Return cashOutTotalCheck
        End Get
        Set(ByVal value As Double)
            cashOutTotalCheck = value
        End Set
    End Property

    Public Property vCashOutTotalCreditCard() As Double
        Get
            Return cashOutTotalCreditCard
        End Get
        Set(ByVal value As Double)
            cashOutTotalCreditCard = value
        End Set
    End Property

    Public Property vCashierID() As String
        Get
            Return cashierID
        End Get
        Set(ByVal value As String)
            cashierID = value
        End Set
    End Property
    Public Property vIsCashIn() As Boolean
        Get
            Return isCashIn
        End Get
        Set(ByVal value As Boolean)
            isCashIn = value
        End Set
    End Property
    Public Property vIsCashOut() As Boolean
        Get
            Return isCashOut
        End Get
        Set(ByVal value As Boolean)
            isCashOut = value
        End Set
    End Property
    Public Property vRemark() As String
        Get
            Return remark
        End Get
        Set(ByVal value As String)
            remark = value
        End Set
    End Property
    Public Property vCashInByWho() As String
        Get
            Return cashInByWho
        End Get
        Set(ByVal value As String)
            cashInByWho = value
        End Set
    End Property
    Public Property vCashOutByWho() As String
        Get
            Return cashOutByWho
        End Get
        Set(ByVal value As String)
            cashOutByWho = value
        End Set
    End Property
    Public Property vCashInTime() As DateTime
        Get
            Return cashInTime
        End Get
        Set(ByVal value As DateTime)
            cashInTime = value
        End Set
    End Property
    Public Property vCashOutTime() As DateTime
        Get
            Return cashOutTime
        End Get
        Set(ByVal value As DateTime)
            cashOutTime = value
        End Set
    End Property
    Public Property vCashNetAmount() As Double
        Get
            Return cashNetAmount
        End Get
        Set(ByVal value As Double)
            cashNetAmount = value
        End Set
    End Property
    Public Property vCashInAmount() As Double
        Get
            Return cashInAmount
        End Get
        Set(ByVal value As Double)
            cashInAmount = value
        End Set
    End Property
    Public Property vCashOutAmount() As Double
        Get
            Return cashOutAmount
        End Get
        Set(ByVal value As Double)
            cashOutAmount = value
        End Set
    End Property

    Public Property vCashInXml() As String
        Get
            Return cashInXml
        End Get
        Set(ByVal value As String)
            cashInXml = value
        End Set
    End Property
    Public Property vCashOutXml() As String
        Get
            Return cashOutXml
        End Get
        Set(ByVal value As String)
            cashOutXml = value
        End Set
    End Property
    Public Property vCloseOutReportXml() As String
        Get
            Return closeOutReportXml
        End Get
        Set(ByVal value As String)
            closeOutReportXml = value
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
    Public Property vStartTime() As DateTime
        Get
            Return startTime
        End Get
        Set(ByVal value As DateTime)
            startTime = value
        End Set
    End Property
    Public Property vStopTime() As DateTime
        Get
            Return stopTime
        End Get
        Set(ByVal value As DateTime)
            stopTime = value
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
    Public Property vCloseByID() As String
        Get
            Return closeByID
        End Get
        Set(ByVal value As String)
            closeByID = value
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
End Class

''' <summary>
''' Holds one reward transaction record as plain state: identifiers for the reward, order, store and
''' operator, a remark and action string, point and count amounts, a terminal number and several
''' timestamps. Each field is reached through a matching v-prefixed read-write property whose getter
''' returns the field and whose setter stores the value unchanged, so the class enforces no call
''' order, validation or link between fields. The function region is empty, so any computation on
''' these values happens in the code that fills or reads the object.
''' </summary>
Public Class rewardTran
#Region "variable"
    ''' <summary>
    ''' String fields start as empty strings rather than Nothing, so a new object reads back "" for
    ''' every text property until a setter replaces it; a setter given Nothing stores Nothing.
    ''' </summary>
    Private ID As String = ""
    Private rewardID As String = ""
    Private orderID As String = ""
    Private remark As String = ""
    Private tranAction As String = ""
    Private operatorByName As String = ""
    Private storeID As String = ""
    ''' <summary>
    ''' Amounts are Doubles and are stored exactly as set, with no rounding or sign check, so
    ''' negative, fractional or NaN values pass straight through.
    ''' </summary>
    Private point As Double = 0
    Private terminal As Integer = 0
    ''' <summary>
    ''' Assigning Nothing to a DateTime gives its default value, 1 January 0001 at midnight, not a
    ''' null, so an unset time cannot be told apart from that date.
    ''' </summary>
    Private invoiceTime As DateTime = Nothing


    Private operatorByID As String = ""
    ''' <summary>
    ''' Without an initializer this field still starts at the same DateTime default.
    ''' </summary>
    Private lastUpdateTime As DateTime
    Private sychroTime As DateTime = Nothing
    Private intStatus As Integer = 0
    Private expireDate As DateTime = Nothing
    Private count As Double = 0

    Public Property vCount() As Double
        Get
            Return count
        End Get
        Set(ByVal value As Double)
            count = value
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
    Public Property vIntStatus() As Integer
        Get
            Return intStatus
        End Get
        Set(ByVal value As Integer)
            intStatus = value
        End Set
    End Property
    Public Property vExpireDate() As DateTime
        Get
            Return expireDate
        End Get
        Set(ByVal value As DateTime)
            expireDate = value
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
    Public Property vOperatorByID() As String
        Get
            Return operatorByID
        End Get
        Set(ByVal value As String)
            operatorByID = value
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
    Public Property vRewardID() As String
        Get
            Return rewardID
        End Get
        Set(ByVal value As String)
            rewardID = value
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
    Public Property vRemark() As String
        Get
            Return remark
        End Get
        Set(ByVal value As String)
            remark = value
        End Set
    End Property
    Public Property vTranAction() As String
        Get
            Return tranAction
        End Get
        Set(ByVal value As String)
            tranAction = value
        End Set
    End Property
    Public Property vOperatorByName() As String
        Get
            Return operatorByName
        End Get
        Set(ByVal value As String)
            operatorByName = value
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
    Public Property vPoint() As Double
        Get
            Return point
        End Get
        Set(ByVal value As Double)
            point = value
        End Set
    End Property
    Public Property vTerminal() As Integer
        Get
            Return terminal
        End Get
        Set(ByVal value As Integer)
            terminal = value
        End Set
    End Property
    Public Property vInvoiceTime() As DateTime
        Get
            Return invoiceTime
        End Get
        Set(ByVal value As DateTime)
            invoiceTime = value
        End Set
    End Property
#End Region

#Region "function"
#End Region
End Class

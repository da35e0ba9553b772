''' <summary>
''' Data holder for a gift card: amounts and balances, issue and expiry times, issuer, store,
''' terminal, address, status, type and a free-form xmlSetting string, each behind a v-prefixed
''' property. The constructor fills every field with a blank value and attaches a fresh
''' giftCardTran. The only behaviour is one Boolean option, written into and read from xmlSetting
''' through the shared XML helpers. That option therefore has no field of its own and travels with
''' the xmlSetting text.
''' </summary>
Public Class giftCard
    Dim ID As String
    Dim purchaseAmount As Double
    Dim balance As Double
    Dim issueTime As Date
    Dim issueByName As String
    Dim issueByID As String
    Dim expireTime As Date
    Dim storeID As String
    Dim remark As String
    Dim terminal As Integer
    Dim ip As String
    Dim status As String
    ''' <summary>
    ''' Kept separately from balance, so both the current and the previous balance can be held at
    ''' once.
    ''' </summary>
    Dim lastBalance As Double
    Dim type As Integer
    Dim xmlSetting As String
    Dim errorMsg As String
    ''' <summary>
    ''' Transaction attached to the card; the constructor creates one, so it is not Nothing unless a
    ''' caller sets it to Nothing.
    ''' </summary>
    Dim currentGiftCarddTran As giftCardTran

    Public Property vType() As Integer
        Get
            Return type
        End Get
        Set(ByVal value As Integer)
            type = value
        End Set
    End Property

    Public Property vXmlSetting() As String
        Get
            Return xmlSetting
        End Get
        Set(ByVal value As String)
            xmlSetting = value
        End Set
    End Property


    Public Property vErrorMsg() As String
        Get
            Return errorMsg
        End Get
        Set(ByVal value As String)
            errorMsg = value
        End Set
    End Property

    Public Property vCurrentGiftCarddTran() As giftCardTran
        Get
            Return currentGiftCarddTran
        End Get
        Set(ByVal value As giftCardTran)
            currentGiftCarddTran = value
        End Set
    End Property
    Public Property vLastBalance() As Double
        Get
            Return lastBalance
        End Get
        Set(ByVal value As Double)
            lastBalance = value
        End Set
    End Property
    Public Property vStatus() As String
        Get
            Return status
        End Get
        Set(ByVal value As String)
            status = value
        End Set
    End Property
    Public Property vIp() As String
        Get
            Return ip
        End Get
        Set(ByVal value As String)
            ip = value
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
    Public Property vRemark() As String
        Get
            Return remark
        End Get
        Set(ByVal value As String)
            remark = value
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
    Public Property vExpireTime() As Date
        Get
            Return expireTime
        End Get
        Set(ByVal value As Date)
            expireTime = value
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

    Public Property vPurchaseAmount() As Double
        Get
            Return purchaseAmount
        End Get
        Set(ByVal value As Double)
            purchaseAmount = value
        End Set
    End Property
    Public Property vBalance() As Double
        Get
            Return balance
        End Get
        Set(ByVal value As Double)
            balance = value
        End Set
    End Property

    Public Property vIssueTime() As Date
        Get
            Return issueTime
        End Get
        Set(ByVal value As Date)
            issueTime = value
        End Set
    End Property

    Public Property vIssueByName() As String
        Get
            Return issueByName
        End Get
        Set(ByVal value As String)
            issueByName = value
        End Set
    End Property

    Public Property vIssueByID() As String
        Get
            Return issueByID
        End Get
        Set(ByVal value As String)
            issueByID = value
        End Set
    End Property

    ''' <summary>
    ''' Blank values: empty strings, zero amounts, Date.MinValue for issue and expiry, -1 for the
    ''' terminal and giftCardType.oldVersion as the type.
    ''' </summary>
    Public Sub New()
        ID = ""
        purchaseAmount = 0
        balance = 0
        issueTime = Date.MinValue
        issueByName = ""
        issueByID = ""
        expireTime = Date.MinValue
        storeID = ""
        remark = ""
        terminal = -1
        ip = ""
        status = ""
        lastBalance = 0
        type = giftCardType.oldVersion
        xmlSetting = ""
        errorMsg = ""
        ' Each card gets its own giftCardTran, so two cards never share a transaction object
        ' through construction.
        currentGiftCarddTran = New giftCardTran
    End Sub
    ''' <summary>
    ''' Writes the flag into xmlSetting under the tag isAllowChangeNewOwner, the same tag
    ''' getIsAllowChangeNewOwner reads.
    ''' </summary>
    Public Sub setIsAllowChangeNewOwner(ByVal initIsAllowChangeNewOwner As Boolean)
        updateAndAddFieldForXml(xmlSetting, "isAllowChangeNewOwner", initIsAllowChangeNewOwner, True)
    End Sub
    ''' <summary>
    ''' Reads the isAllowChangeNewOwner tag from xmlSetting and converts it implicitly to Boolean.
    ''' If the read or the conversion throws, for example on text that is not a Boolean, the result
    ''' is False.
    ''' </summary>
    Public Function getIsAllowChangeNewOwner() As Boolean
        Dim result As Boolean = False
        Try
            result = getSingleTagXml(xmlSetting, "isAllowChangeNewOwner")
        Catch ex As Exception
            result = False
            Return result
        End Try
        Return result
    End Function
End Class

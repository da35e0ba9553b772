' Holds one reward account record: identifiers, current and previous point balances, issue, expiry
' and sync times, an active flag and level, discount switches and text, contact and address
' details, and the reward transaction currently attached. Each property passes straight to one
' private field with no checks or derived values. The constructor puts every field into a known
' starting state: strings empty, Booleans False, numbers 0, Dates at DateTime.MinValue, and a new
' rewardTran, so a freshly built record has no Nothing fields.
Option Strict Off
Option Explicit On
Public Class reward

    Private rewardID As String
    Private ID As String
    ''' <summary>
    ''' Two separate balances: setting the current points does not move the old value into
    ''' previousPoint, so a caller that wants the prior balance kept has to store it through
    ''' vPreviousPoint itself. Both are Doubles, so fractional points are stored as given.
    ''' </summary>
    Private currentPoint As Double
    Private previousPoint As Double
    Private password As String
    Private issueBy As String
    Private issueTime As Date
    Private remark As String
    Private storeID As String
    Private xmlSetting As String
    Private lastUpdateTime As Date
    ''' <summary>
    ''' Nothing here compares expireTime with the current time or sets unActive from it; an expired
    ''' record stays active until a caller clears the flag.
    ''' </summary>
    Private expireTime As Date
    Private unActive As Boolean
    Private level As Integer
    ''' <summary>
    ''' Assigning Nothing in the constructor leaves the birthday at DateTime.MinValue, so that
    ''' value, not null, means no birthday is recorded.
    ''' </summary>
    Private birthday As Date
    Private strDiscount As String
    Private sychroTime As Date
    ''' <summary>
    ''' The three discount switches are independent Booleans, all False on a new record; nothing
    ''' here ties them to level or strDiscount.
    ''' </summary>
    Private enableVipDisc As Boolean
    Private enableLiqourDisc As Boolean
    Private enableAppeDisc As Boolean
    Private firstName As String
    Private lastName As String
    Private businessName As String
    Private streetNumber As String
    Private streetName As String
    Private aptNo As String
    Private address As String
    Private city As String
    Private state As String
    Private zip As String
    Private phoneNo As String
    Private mobilePhoneNo As String
    Private phoneNoExtension As String
    Private email As String
    Private companyName As String
    Private currentRewardTran As rewardTran

    ''' <summary>
    ''' Assigns every field, including a fresh rewardTran, so vCurrentRewardTran is not Nothing on a
    ''' new instance unless a caller sets it to Nothing.
    ''' </summary>
    Sub New()
        rewardID = ""
        ID = ""
        currentPoint = 0
        previousPoint = 0
        password = ""
        issueBy = ""
        issueTime = Nothing
        remark = ""
        storeID = ""
        xmlSetting = ""
        lastUpdateTime = Nothing
        expireTime = Nothing
        unActive = False
        level = 0
        birthday = Nothing
        strDiscount = ""
        sychroTime = Nothing
        enableVipDisc = False
        enableLiqourDisc = False
        enableAppeDisc = False
        ' Each record gets its own rewardTran here, so two new records never share one transaction
        ' object.
        currentRewardTran = New rewardTran
        firstName = ""
        lastName = ""
        businessName = ""
        streetNumber = ""
        streetName = ""
        aptNo = ""
        address = ""
        city = ""
        state = ""
        zip = ""
        phoneNo = ""
        mobilePhoneNo = ""
        phoneNoExtension = ""
        email = ""
        companyName = ""
    End Sub

    ''' <summary>
    ''' Returns the held rewardTran itself, so changes made through the returned object show up in
    ''' this record; the setter replaces it outright.
    ''' </summary>
    Public Property vCurrentRewardTran() As rewardTran
        Get
            Return currentRewardTran
        End Get
        Set(ByVal Value As rewardTran)
            currentRewardTran = Value
        End Set
    End Property

    Public Property vBirthday() As Date
        Get
            Return birthday
        End Get
        Set(ByVal Value As Date)
            birthday = Value
        End Set
    End Property

    Public Property vCompanyName() As String
        Get
            Return companyName
        End Get
        Set(ByVal Value As String)
            companyName = Value
        End Set
    End Property

    Public Property vEmail() As String
        Get
            Return email
        End Get
        Set(ByVal Value As String)
            email = Value
        End Set
    End Property

    Public Property vFirstName() As String
        Get
            Return firstName
        End Get
        Set(ByVal Value As String)
            firstName = Value
        End Set
    End Property

    Public Property vLastName() As String
        Get
            Return lastName
        End Get
        Set(ByVal Value As String)
            lastName = Value
        End Set
    End Property

    ''' <summary>
    ''' The property is spelled vBussinessName while it reads and writes businessName; callers have
    ''' to use the property's spelling.
    ''' </summary>
    Public Property vBussinessName() As String
        Get
            Return businessName
        End Get
        Set(ByVal Value As String)
            businessName = Value
        End Set
    End Property

    Public Property vStreetNumber() As String
        Get
            Return streetNumber
        End Get
        Set(ByVal Value As String)
            streetNumber = Value
        End Set
    End Property

    Public Property vStreetName() As String
        Get
            Return streetName
        End Get
        Set(ByVal Value As String)
            streetName = Value
        End Set
    End Property

    Public Property vAptNo() As String
        Get
            Return aptNo
        End Get
        Set(ByVal Value As String)
            aptNo = Value
        End Set
    End Property

    ''' <summary>
    ''' address is stored apart from streetNumber, streetName and aptNo; nothing here builds it from
    ''' those parts or splits it into them, so the two forms can disagree.
    ''' </summary>
    Public Property vAddress() As String
        Get
            Return address
        End Get
        Set(ByVal Value As String)
            address = Value
        End Set
    End Property


    Public Property vCity() As String
        Get
            Return city
        End Get
        Set(ByVal Value As String)
            city = Value
        End Set
    End Property

    Public Property vState() As String
        Get
            Return state
        End Get
        Set(ByVal Value As String)
            state = Value
        End Set
    End Property

    Public Property vZip() As String
        Get
            Return zip
        End Get
        Set(ByVal Value As String)
            zip = Value
        End Set
    End Property

    ''' <summary>
    ''' The phone number, mobile number and extension are separate strings with no format checks;
    ''' the extension is not appended to either number.
    ''' </summary>
    Public Property vPhoneNo() As String
        Get
            Return phoneNo
        End Get
        Set(ByVal Value As String)
            phoneNo = Value
        End Set
    End Property

    Public Property vMobilePhoneNo() As String
        Get
            Return mobilePhoneNo
        End Get
        Set(ByVal Value As String)
            mobilePhoneNo = Value
        End Set
    End Property

    Public Property vPhoneNoExtension() As String
        Get
            Return phoneNoExtension
        End Get
        Set(ByVal Value As String)
            phoneNoExtension = Value
        End Set
    End Property

    Public Property vEnableAppeDisc() As Boolean
        Get
            Return enableAppeDisc
        End Get
        Set(ByVal Value As Boolean)
            enableAppeDisc = Value
        End Set
    End Property

    Public Property vEnableVipDisc() As Boolean
        Get
            Return enableVipDisc
        End Get
        Set(ByVal Value As Boolean)
            enableVipDisc = Value
        End Set
    End Property

    Public Property vEnableLiqourDisc() As Boolean
        Get
            Return enableLiqourDisc
        End Get
        Set(ByVal Value As Boolean)
            enableLiqourDisc = Value
        End Set
    End Property

    Public Property vStoreID() As String
        Get
            Return storeID
        End Get
        Set(ByVal Value As String)
            storeID = Value
        End Set
    End Property
    Public Property vXmlSetting() As String
        Get
            Return xmlSetting
        End Get
        Set(ByVal Value As String)
            xmlSetting = Value
        End Set
    End Property
    ''' <summary>
    ''' Text held as given; this class does not parse it into a rate or an amount.
    ''' </summary>
    Public Property vStrDiscount() As String
        Get
            Return strDiscount
        End Get
        Set(ByVal Value As String)
            strDiscount = Value
        End Set
    End Property

    Public Property vLastUpdateTime() As Date
        Get
            Return lastUpdateTime
        End Get
        Set(ByVal Value As Date)
            lastUpdateTime = Value
        End Set
    End Property

    Public Property vExpireTime() As Date
        Get
            Return expireTime
        End Get
        Set(ByVal Value As Date)
            expireTime = Value
        End Set
    End Property

    Public Property vUnActive() As Boolean
        Get
            Return unActive
        End Get
        Set(ByVal Value As Boolean)
            unActive = Value
        End Set
    End Property

    ''' <summary>
    ''' An Integer starting at 0; no range is enforced, so negative levels are stored as given.
    ''' </summary>
    Public Property vLevel() As Integer
        Get
            Return level
        End Get
        Set(ByVal Value As Integer)
            level = Value
        End Set
    End Property
    ''' <summary>
    ''' Returns DateTime.MinValue until set; nothing here updates it when other fields change.
    ''' </summary>
    Public Property vSychroTime() As Date
        Get
            Return sychroTime
        End Get
        Set(ByVal Value As Date)
            sychroTime = Value
        End Set
    End Property

    Public Property vID() As String
        Get
            Return ID
        End Get
        Set(ByVal Value As String)
            ID = Value
        End Set
    End Property

    Public Property vRewardID() As String
        Get
            Return rewardID
        End Get
        Set(ByVal Value As String)
            rewardID = Value
        End Set
    End Property

    Public Property vCurrentPoint() As Double
        Get
            Return currentPoint
        End Get
        Set(ByVal Value As Double)
            currentPoint = Value
        End Set
    End Property

    Public Property vPreviousPoint() As Double
        Get
            Return previousPoint
        End Get
        Set(ByVal Value As Double)
            previousPoint = Value
        End Set
    End Property

    Public Property vPassword() As String
        Get
            Return password
        End Get
        Set(ByVal Value As String)
            password = Value
        End Set
    End Property

    Public Property vIssueBy() As String
        Get
            Return issueBy
        End Get
        Set(ByVal Value As String)
            issueBy = Value
        End Set
    End Property

    Public Property vIssueTime() As Date
        Get
            ' Like the other Date fields, this returns DateTime.MinValue when it was never set,
            ' because the constructor assigns Nothing.
            Return issueTime
        End Get
        Set(ByVal Value As Date)
            issueTime = Value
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

End Class

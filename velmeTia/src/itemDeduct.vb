' Other info can copy from inventory items
Public Class itemDeduct
    Private ID As String = ""
    Private itemID As String = ""
    Private itemDescription As String = ""
    Private amount As Double = 0
    Private amountRate As Double = 0
    ''' <summary>
    ''' amount, amountRate and isPercentage are kept independently: nothing here uses the flag to
    ''' pick between the two amounts or converts one into the other.
    ''' </summary>
    Private isPercentage As Boolean = False
    Private totalUse As Integer = 0
    ''' <summary>
    ''' Both use counters start at 0, and the class never compares them, so numOfUse may exceed
    ''' totalUse unless callers prevent it.
    ''' </summary>
    Private numOfUse As Integer = 0
    ''' <summary>
    ''' The constructor assigns its initType argument here after this initializer runs, so the value
    ''' seen after New is whatever was passed, 0 if omitted.
    ''' </summary>
    Private type As Integer = 0
    ''' <summary>
    ''' The three times start at Date.MinValue, and no order between issue, invoice and expire time
    ''' is enforced.
    ''' </summary>
    Private expireTime As Date = Date.MinValue
    Private issueTime As Date = Date.MinValue
    Private invoiceTime As Date = Date.MinValue
    Private operatorByID As String = ""
    Private operatorByName As String = ""
    ''' <summary>
    ''' Starts at -1 rather than 0, so an unassigned terminal differs from terminal 0.
    ''' </summary>
    Private terminalNo As Integer = -1
    Private storeID As String = ""
    Private remark As String = ""
    ''' <summary>
    ''' The contact fields from here on have no initializer. The constructor sets each string to ""
    ''' and birthday to Date.MinValue, so none of the strings is Nothing after New.
    ''' </summary>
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
    Private birthday As DateTime
    Private phoneNoExtension As String
    Private email As String
    Private companyName As String
    ''' <summary>
    ''' Starts empty and is only stored text; no member of this class writes it except its own
    ''' setter.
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

    Public Property vTerminalNo() As Integer
        Get
            Return terminalNo
        End Get
        Set(ByVal value As Integer)
            terminalNo = value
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

    Public Property vOperatorByID() As String
        Get
            Return operatorByID
        End Get
        Set(ByVal value As String)
            operatorByID = value
        End Set
    End Property

    Public Property vInvoiceTime() As Date
        Get
            Return invoiceTime
        End Get
        Set(ByVal value As Date)
            invoiceTime = value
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

    Public Property vExpireTime() As Date
        Get
            Return expireTime
        End Get
        Set(ByVal value As Date)
            expireTime = value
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

    Public Property vNumOfUse() As Integer
        Get
            Return numOfUse
        End Get
        Set(ByVal value As Integer)
            numOfUse = value
        End Set
    End Property
    Public Property vTotalUse() As Integer
        Get
            Return totalUse
        End Get
        Set(ByVal value As Integer)
            totalUse = value
        End Set
    End Property
    Public Property vIsPercentage() As Boolean
        Get
            Return isPercentage
        End Get
        Set(ByVal value As Boolean)
            isPercentage = value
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
    Public Property vItemID() As String
        Get
            Return itemID
        End Get
        Set(ByVal value As String)
            itemID = value
        End Set
    End Property
    Public Property vItemDescription() As String
        Get
            Return itemDescription
        End Get
        Set(ByVal value As String)
            itemDescription = value
        End Set
    End Property
    Public Property vAmount() As Double
        Get
            Return amount
        End Get
        Set(ByVal value As Double)
            amount = value
        End Set
    End Property
    Public Property vAmountRate() As Double
        Get
            Return amountRate
        End Get
        Set(ByVal value As Double)
            amountRate = value
        End Set
    End Property


    Public Property vCompanyName() As String
        Get
            Return companyName
        End Get
        Set(ByVal value As String)
            companyName = value
        End Set
    End Property
    Public Property vEmail() As String
        Get
            Return email
        End Get
        Set(ByVal value As String)
            email = value
        End Set
    End Property
    Public Property vFirstName() As String
        Get
            Return firstName
        End Get
        Set(ByVal value As String)
            firstName = value
        End Set
    End Property
    Public Property vLastName() As String
        Get
            Return lastName
        End Get
        Set(ByVal value As String)
            lastName = value
        End Set
    End Property
    ''' <summary>
    ''' The property is spelled vBussinessName while the field is businessName, and callers must use
    ''' the property's spelling.
    ''' </summary>
    Public Property vBussinessName() As String
        Get
            Return businessName
        End Get
        Set(ByVal value As String)
            businessName = value
        End Set
    End Property
    Public Property vStreetNumber() As String
        Get
            Return streetNumber
        End Get
        Set(ByVal value As String)
            streetNumber = value
        End Set
    End Property
    Public Property vStreetName() As String
        Get
            Return streetName
        End Get
        Set(ByVal value As String)
            streetName = value
        End Set
    End Property
    Public Property vAptNo() As String
        Get
            Return aptNo
        End Get
        Set(ByVal value As String)
            aptNo = value
        End Set
    End Property
    Public Property vAddress() As String
        Get
            Return address
        End Get
        Set(ByVal value As String)
            address = value
        End Set
    End Property
    Public Property vCity() As String
        Get
            Return city
        End Get
        Set(ByVal value As String)
            city = value
        End Set
    End Property
    Public Property vState() As String
        Get
            Return state
        End Get
        Set(ByVal value As String)
            state = value
        End Set
    End Property
    Public Property vZip() As String
        Get
            Return zip
        End Get
        Set(ByVal value As String)
            zip = value
        End Set
    End Property
    Public Property vPhoneNo() As String
        Get
            Return phoneNo
        End Get
        Set(ByVal value As String)
            phoneNo = value
        End Set
    End Property
    Public Property vMobilePhoneNo() As String
        Get
            Return mobilePhoneNo
        End Get
        Set(ByVal value As String)
            mobilePhoneNo = value
        End Set
    End Property


    Public Property vBirthday() As DateTime
        Get
            Return birthday
        End Get
        Set(ByVal value As DateTime)
            birthday = value
        End Set
    End Property


    Public Property vPhoneNoExtension() As String
        Get
            Return phoneNoExtension
        End Get
        Set(ByVal value As String)
            phoneNoExtension = value
        End Set
    End Property


    ''' <summary>
    ''' initType is optional and defaults to 0. The body then resets every contact field, which
    ''' matters because those string fields have no initializers and would otherwise be Nothing.
    ''' Amount, use, time and operator fields keep their declared defaults.
    ''' </summary>
    Public Sub New(Optional initType As Integer = 0)
        type = initType
        ' for comsumer(client info updated with order tran update process, service has no necessary to update them here).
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
        ' birthday is a value type, so it would already be DateTime.MinValue; the assignment just
        ' states that start value alongside the strings.
        birthday = Date.MinValue
        email = ""
        companyName = ""
    End Sub

End Class

Public Class userInfo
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
    Private birthday As Date
    Private phoneNoExtension As String
    Private email As String
    Private companyName As String
    Private ID As String = ""
    Private loginID As String = ""
    Private password As String = ""
    ''' <summary>
    ''' Permission flags declared here without initializers default to False, and the constructor
    ''' sets each of them to False again.
    ''' </summary>
    Private doRemoveLock As Boolean
    Private doMgm As Boolean
    Private doViewDailySummary As Boolean
    Private doSplit As Boolean
    Private doCashier As Boolean
    Private doCash As Boolean
    Private doGift As Boolean
    Private doCreditCard As Boolean
    Private doCloseOut As Boolean
    Private doOtherCard As Boolean
    Private doCreatedNewOrder As Boolean
    Private doModifyOtherOrder As Boolean
    Private doDiscount As Boolean
    Private doChangePriceDown As Boolean
    Private doVoidOrder As Boolean
    Private doOpenCloseOrder As Boolean
    ''' <summary>
    ''' Account and employment dates start at DateTime.MinValue from the constructor; nothing here
    ''' checks that endDate follows startDate.
    ''' </summary>
    Private createdAccountTime As DateTime
    Private doMiscPayment As Boolean
    Private startDate As DateTime
    Private endDate As DateTime
    Private jobTitle As String
    ''' <summary>
    ''' Default hourly and overtime rates, both zero on a new object; the lunch rates are kept in
    ''' separate fields further down.
    ''' </summary>
    Private hourRate As Double
    Private overTimeHourRate As Double
    Private shiftID As String
    ''' <summary>
    ''' Text that starts empty; this class does not interpret its content.
    ''' </summary>
    Private fingerPrint As String
    Private doViewReport As Boolean
    Private doBoss As Boolean
    Private doReprint As Boolean
    Private lastUpdateTime As DateTime
    Private storeID As String = ""
    Private doManageEmployee As Boolean = False
    Private doDeleteDish As Boolean = False
    Private doOpenCashDrawer As Boolean = False
    Private doChangeTable As Boolean = False
    Private xmlInfo As String = ""
    Private doBackOffice As Boolean = False
    ''' <summary>
    ''' The only Boolean field that starts True; the constructor does not reset it, so a new user
    ''' has this enabled unless a caller clears it.
    ''' </summary>
    Private doTipAndServiceCharge As Boolean = True
    ''' <summary>
    ''' unActive and doNotShowOnTimeCard are plain flags starting False; this class applies neither
    ''' of them.
    ''' </summary>
    Private doNotShowOnTimeCard As Boolean = False
    Private unActive As Boolean = False
    Private autoSignInSignOut As Boolean = False
    Private isUseTipCredit As Boolean = False
    Private doNotAskReportTip As Boolean = False
    Private doShutOffProgram As Boolean = False
    Private doSystemSetting As Boolean = False
    Private lunchHourRate As Double = 0.00
    Private lunchOTHourRate As Double = 0.00
    Private lunchTipRate As Double = 0.00
    Private dinnerTipRate As Double = 0.00
    Private doManageTimeCardReport As Boolean = False


    ''' <summary>
    ''' Plain integer with no range checking; a new user starts at 0.
    ''' </summary>
    Private typeUser As Integer = 0

    Private doHost As Boolean = False

    ''' <summary>
    ''' Field initializers run before this body, so the values here override them. Fields the body
    ''' does not touch keep their declared defaults, such as storeID, xmlInfo, lastUpdateTime
    ''' (DateTime.MinValue) and the permission flags declared after doReprint.
    ''' </summary>
    Public Sub New()
        ID = ""
        loginID = ""
        password = ""
        firstName = ""
        lastName = ""
        doRemoveLock = False
        doMgm = False
        doViewDailySummary = False
        doSplit = False
        doCashier = False
        doCash = False
        doGift = False
        doCreditCard = False
        doCloseOut = False
        doOtherCard = False
        doCreatedNewOrder = False
        doModifyOtherOrder = False
        doDiscount = False
        doChangePriceDown = False
        doVoidOrder = False
        doOpenCloseOrder = False
        createdAccountTime = DateTime.MinValue
        doMiscPayment = False
        endDate = DateTime.MinValue
        startDate = DateTime.MinValue
        ' jobTitle is the one text field set to Nothing instead of an empty string, so vJobTitle
        ' on a fresh object returns Nothing and callers using string methods on it must check
        ' first.
        jobTitle = Nothing
        hourRate = 0
        overTimeHourRate = 0
        shiftID = ""
        fingerPrint = ""
        doViewReport = False
        doBoss = False
        doReprint = False
        ' firstName and lastName were already cleared at the top of the body; assigning them again
        ' changes nothing.
        firstName = ""
        lastName = ""
        businessName = ""
        streetNumber = ""
        streetName = ""
        aptNo = ""
        address = ""
        Me.city = ""
        state = ""
        zip = ""
        phoneNo = ""
        mobilePhoneNo = ""
        phoneNoExtension = ""
        birthday = DateTime.MinValue
        email = ""
        companyName = ""
    End Sub

    ''' <summary>
    ''' Reads and writes the doEditMenu field, not the doEditMenu tag in xmlInfo that getDoEditMenu
    ''' reads.
    ''' </summary>
    Public Property vDoEditMenu() As Boolean

        Get
            Return doEditMenu
        End Get
        Set(ByVal Value As Boolean)
            doEditMenu = Value
        End Set
    End Property
    ''' <summary>
    ''' Field-backed; getDoNotPrintSaleReportAfterSignOut reads the xmlInfo tag instead, so the two
    ''' values are kept apart.
    ''' </summary>
    Public Property vDoNotPrintSaleReportAfterSignOut() As Boolean

        Get
            Return doNotPrintSaleReportAfterSignOut
        End Get
        Set(ByVal Value As Boolean)
            doNotPrintSaleReportAfterSignOut = Value
        End Set
    End Property
    Private doNotPrintSaleReportAfterSignOut As Boolean = False

    ''' <summary>
    ''' Despite the do prefix this holds text, and its property is separate from the
    ''' doNotAllowUseTerminalNo tag handled by setDoNotAllowUseTerminalNo.
    ''' </summary>
    Private DoNotAllowUseTerminalNo As String = ""
    Private doCombine As Boolean = False
    Private doScaleItem As Boolean = False
    Public Property vDoNotAllowUseTerminalNo() As String
        Get
            Return DoNotAllowUseTerminalNo
        End Get
        Set(ByVal Value As String)
            DoNotAllowUseTerminalNo = Value
        End Set
    End Property

    Public Property vDoCombine() As Boolean

        Get
            Return doCombine
        End Get
        Set(ByVal Value As Boolean)
            doCombine = Value
        End Set
    End Property
    Public Property vDoScaleItem() As Boolean

        Get
            Return doScaleItem
        End Get
        Set(ByVal Value As Boolean)
            doScaleItem = Value
        End Set
    End Property
    ''' <summary>
    ''' Stores the doHost field; setDoHost and getDoHost use the DoHost tag in xmlInfo instead, so a
    ''' value set one way is not seen the other way.
    ''' </summary>
    Public Property vDoHost() As Boolean
        Get
            Return doHost
        End Get
        Set(ByVal Value As Boolean)
            doHost = Value
        End Set
    End Property
    Public Property vTypeUser() As Integer
        Get
            Return typeUser
        End Get
        Set(ByVal Value As Integer)
            typeUser = Value
        End Set
    End Property

    Public Property vDoManageTimeCardReport() As Boolean
        Get
            Return doManageTimeCardReport
        End Get
        Set(ByVal Value As Boolean)
            doManageTimeCardReport = Value
        End Set
    End Property

    ''' <summary>
    ''' Lunch and dinner tip rates are stored as given; no code here relates them to lunchHourRate
    ''' or hourRate.
    ''' </summary>
    Public Property vLunchTipRate() As Double
        Get
            Return lunchTipRate
        End Get
        Set(ByVal Value As Double)
            lunchTipRate = Value
        End Set
    End Property
    Public Property vDinnerTipRate() As Double
        Get
            Return dinnerTipRate
        End Get
        Set(ByVal Value As Double)
            dinnerTipRate = Value
        End Set
    End Property


    Public Property vLunchHourRate() As Double
        Get
            Return lunchHourRate
        End Get
        Set(ByVal Value As Double)
            lunchHourRate = Value
        End Set
    End Property
    Public Property vLunchOTHourRate() As Double
        Get
            Return lunchOTHourRate
        End Get
        Set(ByVal Value As Double)
            lunchOTHourRate = Value
        End Set
    End Property
    Public Property vDoSystemSetting() As Boolean
        Get
            Return doSystemSetting
        End Get
        Set(ByVal Value As Boolean)
            doSystemSetting = Value
        End Set
    End Property
    Public Property vDoShutOffProgram() As Boolean
        Get
            Return doShutOffProgram
        End Get
        Set(ByVal Value As Boolean)
            doShutOffProgram = Value
        End Set
    End Property
    Public Property vDoNotAskReportTip() As Boolean
        Get
            Return doNotAskReportTip
        End Get
        Set(ByVal Value As Boolean)
            doNotAskReportTip = Value
        End Set
    End Property
    Public Property vIsUseTipCredit() As Boolean
        Get
            Return isUseTipCredit
        End Get
        Set(ByVal Value As Boolean)
            isUseTipCredit = Value
        End Set
    End Property
    Public Property vAutoSignInSignOut() As Boolean
        Get
            Return autoSignInSignOut
        End Get
        Set(ByVal Value As Boolean)
            autoSignInSignOut = Value
        End Set
    End Property
    Public Property vDoNotShowOnTimeCard() As Boolean
        Get
            Return doNotShowOnTimeCard
        End Get
        Set(ByVal Value As Boolean)
            doNotShowOnTimeCard = Value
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
    Public Property vDoTipAndServiceCharge() As Boolean
        Get
            Return doTipAndServiceCharge
        End Get
        Set(ByVal Value As Boolean)
            doTipAndServiceCharge = Value
        End Set
    End Property
    Public Property vDoBackOffice() As Boolean
        Get
            Return doBackOffice
        End Get
        Set(ByVal Value As Boolean)
            doBackOffice = Value
        End Set
    End Property
    Public Property vDoOpenCashDrawer() As Boolean
        Get
            Return doOpenCashDrawer
        End Get
        Set(ByVal Value As Boolean)
            doOpenCashDrawer = Value
        End Set
    End Property
    Public Property vDoChangeTable() As Boolean
        Get
            Return doChangeTable
        End Get
        Set(ByVal Value As Boolean)
            doChangeTable = Value
        End Set
    End Property
    Public Property vXmlInfo() As String
        Get
            Return xmlInfo
        End Get
        Set(ByVal Value As String)
            xmlInfo = Value
        End Set
    End Property
    Public Property vDoManageEmployee() As Boolean
        Get
            Return doManageEmployee
        End Get
        Set(ByVal Value As Boolean)
            doManageEmployee = Value
        End Set
    End Property
    Public Property vDoDeleteDish() As Boolean
        Get
            Return doDeleteDish
        End Get
        Set(ByVal Value As Boolean)
            doDeleteDish = Value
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
    Public Property vLastUpdateTime() As DateTime
        Get
            Return lastUpdateTime
        End Get
        Set(ByVal Value As DateTime)
            lastUpdateTime = Value
        End Set
    End Property

    Public Property vDoRePrint() As Boolean
        Get
            Return doReprint
        End Get
        Set(ByVal Value As Boolean)
            doReprint = Value
        End Set
    End Property
    Public Property vDoBoss() As Boolean
        Get
            Return doBoss
        End Get
        Set(ByVal Value As Boolean)
            doBoss = Value
        End Set
    End Property
    Public Property vDoViewReport() As Boolean
        Get
            Return doViewReport
        End Get
        Set(ByVal Value As Boolean)
            doViewReport = Value
        End Set
    End Property
    Public Property vFingerPrint() As String
        Get
            Return fingerPrint
        End Get
        Set(ByVal Value As String)
            fingerPrint = Value
        End Set
    End Property

    Public Property vShiftID() As String
        Get
            Return shiftID
        End Get
        Set(ByVal Value As String)
            shiftID = Value
        End Set
    End Property

    Public Property vOverTimeHourRate() As Double
        Get
            Return overTimeHourRate
        End Get
        Set(ByVal Value As Double)
            overTimeHourRate = Value
        End Set
    End Property
    Public Property vHourRate() As Double
        Get
            Return hourRate
        End Get
        Set(ByVal Value As Double)
            hourRate = Value
        End Set
    End Property

    Public Property vJobTitle() As String
        Get
            Return jobTitle
        End Get
        Set(ByVal Value As String)
            jobTitle = Value
        End Set
    End Property
    Public Property vEndDate() As DateTime
        Get
            Return endDate
        End Get
        Set(ByVal Value As DateTime)
            endDate = Value
        End Set
    End Property
    Public Property vStartDate() As DateTime
        Get
            Return startDate
        End Get
        Set(ByVal Value As DateTime)
            startDate = Value
        End Set
    End Property
    Public Property vDoMiscPayment() As Boolean
        Get
            Return doMiscPayment
        End Get
        Set(ByVal Value As Boolean)
            doMiscPayment = Value
        End Set
    End Property

    Public Property vCreatedAccountTime() As DateTime
        Get
            Return createdAccountTime
        End Get
        Set(ByVal Value As DateTime)
            createdAccountTime = Value
        End Set
    End Property
    Public Property vDoOpenCloseOrder() As Boolean
        Get
            Return doOpenCloseOrder
        End Get
        Set(ByVal Value As Boolean)
            doOpenCloseOrder = Value
        End Set
    End Property

    Public Property vDoVoidOrder() As Boolean
        Get
            Return doVoidOrder
        End Get
        Set(ByVal Value As Boolean)
            doVoidOrder = Value
        End Set
    End Property
    Public Property vDoChangePriceDown() As Boolean
        Get
            Return doChangePriceDown
        End Get
        Set(ByVal Value As Boolean)
            doChangePriceDown = Value
        End Set
    End Property
    Public Property vDoDiscount() As Boolean
        Get
            Return doDiscount
        End Get
        Set(ByVal Value As Boolean)
            doDiscount = Value
        End Set
    End Property
    Public Property vDoModifyOtherOrder() As Boolean
        Get
            Return doModifyOtherOrder
        End Get
        Set(ByVal Value As Boolean)
            doModifyOtherOrder = Value
        End Set
    End Property
    Public Property vDoCreatedNewOrder() As Boolean
        Get
            Return doCreatedNewOrder
        End Get
        Set(ByVal Value As Boolean)
            doCreatedNewOrder = Value
        End Set
    End Property

    Public Property vDoOtherCard() As Boolean
        Get
            Return doOtherCard
        End Get
        Set(ByVal Value As Boolean)
            doOtherCard = Value
        End Set
    End Property
    Public Property vDoCloseOut() As Boolean
        Get
            Return doCloseOut
        End Get
        Set(ByVal Value As Boolean)
            doCloseOut = Value
        End Set
    End Property
    Public Property vDoCreditCard() As Boolean
        Get
            Return doCreditCard
        End Get
        Set(ByVal Value As Boolean)
            doCreditCard = Value
        End Set
    End Property
    Public Property vDoGift() As Boolean
        Get
            Return doGift
        End Get
        Set(ByVal Value As Boolean)
            doGift = Value
        End Set
    End Property
    Public Property vDoCash() As Boolean
        Get
            Return doCash
        End Get
        Set(ByVal Value As Boolean)
            doCash = Value
        End Set
    End Property
    Public Property vDoCashier() As Boolean
        Get
            Return doCashier
        End Get
        Set(ByVal Value As Boolean)
            doCashier = Value
        End Set
    End Property

    Public Property vDoSplit() As Boolean
        Get
            Return doSplit
        End Get
        Set(ByVal Value As Boolean)
            doSplit = Value
        End Set
    End Property

    Public Property vDoViewDailySummary() As Boolean
        Get
            Return doViewDailySummary
        End Get
        Set(ByVal Value As Boolean)
            doViewDailySummary = Value
        End Set
    End Property

    Public Property vDoMgm() As Boolean
        Get
            Return doMgm
        End Get
        Set(ByVal Value As Boolean)
            doMgm = Value
        End Set
    End Property

    Public Property vDoRemoveLock() As Boolean
        Get
            Return doRemoveLock
        End Get
        Set(ByVal Value As Boolean)
            doRemoveLock = Value
        End Set
    End Property
    ''' <summary>
    ''' Login ID and ID are separate strings, both empty on a new user.
    ''' </summary>
    Public Property vLoginID() As String
        Get
            Return loginID
        End Get
        Set(ByVal Value As String)
            loginID = Value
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
    ''' <summary>
    ''' Stores and returns the text exactly as given; this class does not transform it.
    ''' </summary>
    Public Property vPassword() As String
        Get
            Return password
        End Get
        Set(ByVal Value As String)
            password = Value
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
    ''' The property is spelled vBussinessName while its field is businessName; callers must use the
    ''' property name as written.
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
    ''' <summary>
    ''' Typed Date, which in VB is the same type as DateTime, and set to DateTime.MinValue by the
    ''' constructor.
    ''' </summary>
    Public Property vBirthday() As Date
        Get
            Return birthday
        End Get
        Set(ByVal Value As Date)
            birthday = Value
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

    ''' <summary>
    ''' CType turns the flag into the text True or False, stored under the tag DoHost. The tag has a
    ''' capital D unlike the other tags, and getDoHost must use the same spelling because tag
    ''' matching is case-sensitive.
    ''' </summary>
    Sub setDoHost(ByVal initDoHost As Boolean)
        updateAndAddFieldForXml(xmlInfo, "DoHost", CType(initDoHost, String), True)
    End Sub

    ''' <summary>
    ''' A missing DoHost tag makes getSingleTagXml return an empty string, CType of that to Boolean
    ''' throws, and the Catch leaves myValue False, so absence and unreadable text both read as
    ''' False.
    ''' </summary>
    Function getDoHost() As Boolean
        Dim myValue As Boolean = False
        Try
            myValue = CType(getSingleTagXml(xmlInfo, "DoHost"), Boolean)
        Catch ex As Exception
        End Try
        Return myValue
    End Function


    ''' <summary>
    ''' Writes True or False text under the doCombine tag; the doCombine field behind vDoCombine
    ''' stays unchanged.
    ''' </summary>
    Sub setDoCombine(ByVal initDoCombine As Boolean)
        updateAndAddFieldForXml(xmlInfo, "doCombine", CType(initDoCombine, String), True)
    End Sub

    ''' <summary>
    ''' Same pattern as getDoHost: only tag text that converts to True yields True, and everything
    ''' else ends as False.
    ''' </summary>
    Function getDoCombine() As Boolean
        Dim myValue As Boolean = False
        Try
            myValue = CType(getSingleTagXml(xmlInfo, "doCombine"), Boolean)
        Catch ex As Exception
        End Try
        Return myValue
    End Function



    ''' <summary>
    ''' Writes the doScaleItem tag; vDoScaleItem is not updated.
    ''' </summary>
    Sub setDoScaleItem(ByVal initDoScaleItem As Boolean)
        updateAndAddFieldForXml(xmlInfo, "doScaleItem", CType(initDoScaleItem, String), True)
    End Sub

    ''' <summary>
    ''' A missing or unconvertible doScaleItem tag reads as False.
    ''' </summary>
    Function getDoScaleItem() As Boolean
        Dim myValue As Boolean = False
        Try
            myValue = CType(getSingleTagXml(xmlInfo, "doScaleItem"), Boolean)
        Catch ex As Exception
        End Try
        Return myValue
    End Function

    ''' <summary>
    ''' Writes the flag as True or False text under the doNotPrintSaleReportAfterSignOut tag.
    ''' </summary>
    Sub setDoNotPrintSaleReportAfterSignOut(ByVal initDoNotPrintSaleReportAfterSignOut As Boolean)
        updateAndAddFieldForXml(xmlInfo, "doNotPrintSaleReportAfterSignOut", CType(initDoNotPrintSaleReportAfterSignOut, String), True)
    End Sub

    ''' <summary>
    ''' A missing or unconvertible tag reads as False.
    ''' </summary>
    Function getDoNotPrintSaleReportAfterSignOut() As Boolean
        Dim myValue As Boolean = False
        Try
            myValue = CType(getSingleTagXml(xmlInfo, "doNotPrintSaleReportAfterSignOut"), Boolean)
        Catch ex As Exception
        End Try
        Return myValue
    End Function


    ''' <summary>
    ''' Stores the string as given under its tag, with no Boolean conversion.
    ''' </summary>
    Sub setDoNotAllowUseTerminalNo(ByVal initDoNotAllowUseTerminalNo As String)
        updateAndAddFieldForXml(xmlInfo, "doNotAllowUseTerminalNo", initDoNotAllowUseTerminalNo, True)
    End Sub

    Function getDoNotAllowUseTerminalNo() As String
        ' getSingleTagXml returns an empty string for a missing tag, so this False default
        ' survives only when the call throws. One example is xmlInfo being Nothing, where Contains
        ' fails before the helper's Try.
        Dim myValue As String = CStr(False)
        Try
            myValue = getSingleTagXml(xmlInfo, "doNotAllowUseTerminalNo")
        Catch ex As Exception
        End Try
        Return myValue
    End Function
    ''' <summary>
    ''' Returns the text between the first &lt;tag&gt; and the first &lt;/tag&gt;: it starts after
    ''' the opening tag (its index plus the name length plus 2 for the brackets) and runs up to the
    ''' closing tag. Example: for &lt;doCombine&gt;True&lt;/doCombine&gt;, the open tag is at 1,
    ''' lengthTargetTag is 11, the text starts at 12, the close tag is at 16, and the length is (16
    ''' - 11) - 1 = 4, giving True.
    ''' </summary>
    Public Function getSingleTagXml(ByVal initXML As String, ByVal initTagName As String) As String
        Dim myResult As String
        Dim lengthTargetTag As Integer = initTagName.Length + 2
        ' Contains is case-sensitive and matches the bare name anywhere, including inside other
        ' tag names or values, so passing this check does not prove that <tag> exists.
        If initXML.Contains(initTagName) Then
            Try
                ' If the name appears but neither tag does, both InStr calls return 0, the length
                ' becomes -lengthTargetTag, Mid raises an argument error and the Catch returns an
                ' empty string.
                myResult = Mid(initXML, InStr(initXML, "<" & initTagName & ">") + lengthTargetTag, (InStr(initXML, "</" & initTagName & ">") - lengthTargetTag) - InStr(initXML, "<" & initTagName & ">"))
            Catch ex As Exception
                myResult = ""
            End Try
        Else
            ' When the name does not occur at all, the tags are never searched and the result is
            ' empty.
            myResult = ""
        End If
        Return myResult
    End Function
    Private doEditMenu As Boolean = False
    ''' <summary>
    ''' Reads the doEditMenu tag from xmlInfo, falling back to False like the other Boolean getters.
    ''' </summary>
    Function getDoEditMenu() As Boolean
        Dim myValue As Boolean = False
        Try
            myValue = CType(getSingleTagXml(xmlInfo, "doEditMenu"), Boolean)
        Catch ex As Exception
        End Try
        Return myValue
    End Function
    ''' <summary>
    ''' Stores the flag under the doMiscCharge tag; the field-backed vDoMiscPayment is a separate
    ''' setting.
    ''' </summary>
    Sub setDoMiscCharge(ByVal initDoMiscCharge As Boolean)
        updateAndAddFieldForXml(xmlInfo, "doMiscCharge", CType(initDoMiscCharge, String), True)
    End Sub

    Function getDoMiscCharge() As Boolean
        Dim myValue As Boolean = False
        Try
            myValue = CType(getSingleTagXml(xmlInfo, "doMiscCharge"), Boolean)
        Catch ex As Exception
        End Try
        Return myValue
    End Function
    ''' <summary>
    ''' Stores the string unchanged under the maxStrDiscount tag; nothing here checks that it holds
    ''' a number.
    ''' </summary>
    Sub setMaxStrDiscount(ByVal initMaxStrDiscount As String)
        updateAndAddFieldForXml(xmlInfo, "maxStrDiscount", initMaxStrDiscount, True)
    End Sub

    ''' <summary>
    ''' Returns an empty string when the tag is absent, since getSingleTagXml gives empty in that
    ''' case and the default here is also empty.
    ''' </summary>
    Function getMaxStrDiscount() As String
        Dim myValue As String = ""
        Try
            myValue = getSingleTagXml(xmlInfo, "maxStrDiscount")
        Catch ex As Exception
        End Try
        Return myValue
    End Function
    ''' <summary>
    ''' Writes the doSuperManager tag only; it does not touch doBoss, doMgm or any other permission
    ''' field.
    ''' </summary>
    Sub setDoSuperManager(ByVal initDoSuperManager As Boolean)
        updateAndAddFieldForXml(xmlInfo, "doSuperManager", CType(initDoSuperManager, String), True)
    End Sub

    ''' <summary>
    ''' Falls back to False when the tag is missing or its text does not convert to Boolean.
    ''' </summary>
    Function getDoSuperManager() As Boolean
        Dim myValue As Boolean = False
        Try
            myValue = CType(getSingleTagXml(xmlInfo, "doSuperManager"), Boolean)
        Catch ex As Exception
        End Try
        Return myValue
    End Function
End Class

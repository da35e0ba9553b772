' Holds one customer's profile for the rest of the program, with each value kept in a private
' field and exposed through a v-prefixed property that stores and returns it unchanged. New gives
' every profile field a starting value. getCustomerInfo and getStoreMapAddress build display text
' from the properties rather than from the raw fields. Many get/set pairs keep extra values, such
' as card details, gateway profile ids, payment tokens and remarks, as named tags inside the
' comment string through getSingleTagXml and updateAndAddFieldForXml, so comment doubles as a
' keyed store shared by all of those pairs. customerNote and customerRemark are plain property
' bags for records tied to a customer by customerID.
Imports System.Xml.Serialization

Public Class customerInfo
    Dim firstName As String
    Dim lastName As String
    Dim businessName As String
    Dim streetNumber As String
    Dim streetName As String
    Dim aptNo As String
    Dim address As String
    Dim city As String
    Dim state As String
    Dim zip As String
    Dim phoneNo As String
    Dim mobilePhoneNo As String
    Dim birthday As Date
    Dim phoneNoExtension As String
    Dim email As String
    Dim companyName As String
    ''' <summary>
    ''' getCustomerInfo reads this field directly rather than through vCustomerID, and shows it as
    ''' the first line of its summary.
    ''' </summary>
    Dim customerID As String
    Dim amountYTD As Double
    Dim firstComingDate As Date
    Dim lastShowingUpDate As Date
    ''' <summary>
    ''' Besides free text, this is the string that every tag-based getter below reads and every
    ''' tag-based setter passes to updateAndAddFieldForXml. Assigning vComment replaces it whole, so
    ''' all the tagged values change with it: card data, profile ids, tokens, remarks and the
    ''' delivery fee flags.
    ''' </summary>
    Dim comment As String
    Dim points As Double
    Dim discountRate As Double

    ''' <summary>
    ''' New resets vipID and rewardID to "", but never touches numOfComing, so it starts at the
    ''' language default of 0.
    ''' </summary>
    Dim vipID As String
    Dim rewardID As String
    Dim numOfComing As Double

    ''' <summary>
    ''' These fields take their starting values from their declarations, so New does not set them
    ''' again.
    ''' </summary>
    Dim strDiscount As String = ""
    Dim deliveryRemark As String = ""
    Dim secondPhoneNo As String = ""
    ''' <summary>
    ''' vType stores any integer without checking it against these three codes.
    ''' </summary>
    Dim type As Integer = 0 'commercial :1; residential at home: 0; remote 2
    Dim strMisCharge As String = ""
    Dim strTip As String = ""
    Dim strSurCharge As String = ""
    Dim strDeliveryFee As String = ""
    Dim message As String = ""
    Dim miniOrder As Double = 0.0
    Dim xmlSetting As String = ""
    Dim storeID As String = ""
    ''' <summary>
    ''' Builds a labelled, multi-line summary joined by vbCrLf, reading through the properties. It
    ''' leaves out the mobile phone, the company name and the tagged comment values. Empty parts
    ''' still keep their separators, so street number "12", street "Main St" and apt "" give the
    ''' line "12 Main St " with a trailing space.
    ''' </summary>
    Public Function getCustomerInfo() As String
        Dim returnMsg As String = ""
        returnMsg &= "ID:" & customerID
        returnMsg &= vbCrLf & "Bussiness Name:" + vBussinessName
        returnMsg &= vbCrLf & "First Name:" + vFirstName
        returnMsg &= vbCrLf & "Last Name:" + vLastName

        returnMsg &= vbCrLf & "Address:"
        returnMsg &= vbCrLf & vStreetNumber + " " + vStreetName + " " + vAptNo
        returnMsg &= vbCrLf & vCity + " " + vState + " " + vZip

        returnMsg &= vbCrLf & "PhoneNo: " + vPhoneNo
        returnMsg &= vbCrLf & "PhoneNoExtension: " + vPhoneNoExtension
        returnMsg &= vbCrLf & "Email: " + vEmail
        ' Dates are joined with &, which converts them to text. A date that was never set keeps
        ' Date.MinValue from New and prints as that minimum date, not as a blank.
        returnMsg &= vbCrLf & "Birthday: " & vBirthday
        returnMsg &= vbCrLf & "FirstComingDate: " & vFirstComingDate
        returnMsg &= vbCrLf & "LastShowingUpDate:" & vLastShowingUpDate


        Return returnMsg
    End Function
    ''' <summary>
    ''' Gives each profile field a defined start: strings become "" and dates become Date.MinValue.
    ''' That is the same value a Date has by default, so an unset date can be recognised as
    ''' Date.MinValue.
    ''' </summary>
    Public Sub New()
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
        birthday = Date.MinValue
        email = ""
        companyName = ""
        customerID = ""
        amountYTD = 0.0
        firstComingDate = Date.MinValue
        lastShowingUpDate = Date.MinValue
        comment = ""
        points = 0.0
        discountRate = 0.0
        vipID = ""
        rewardID = ""
    End Sub
    ''' <summary>
    ''' This and the following properties are pass-throughs with no validation or conversion. The
    ''' str-prefixed charge, tip, surcharge, delivery fee and discount values are kept as text, so
    ''' turning them into numbers is left to the caller.
    ''' </summary>
    Public Property vXmlSetting As String
        Get
            Return xmlSetting
        End Get
        Set(value As String)
            xmlSetting = value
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
    Public Property vStrMisCharge As String
        Get
            Return strMisCharge
        End Get
        Set(value As String)
            strMisCharge = value
        End Set
    End Property
    Public Property vStrTip As String
        Get
            Return strTip
        End Get
        Set(value As String)
            strTip = value
        End Set
    End Property
    Public Property vStrSurCharge As String
        Get
            Return strSurCharge
        End Get
        Set(value As String)
            strSurCharge = value
        End Set
    End Property

    Public Property vStrDeliveryFee As String
        Get
            Return strDeliveryFee
        End Get
        Set(value As String)
            strDeliveryFee = value
        End Set
    End Property

    Public Property vMessage As String
        Get
            Return message
        End Get
        Set(value As String)
            message = value
        End Set
    End Property

    ''' <summary>
    ''' Kept as a Double that starts at 0.0 from its declaration and is stored exactly as given.
    ''' </summary>
    Public Property vMiniOrder As Double
        Get
            Return miniOrder
        End Get
        Set(value As Double)
            miniOrder = value
        End Set
    End Property

    Public Property vStrDiscount As String
        Get
            Return strDiscount
        End Get
        Set(value As String)
            strDiscount = value
        End Set
    End Property
    Public Property vDeliveryRemark As String
        Get
            Return deliveryRemark
        End Get
        Set(value As String)
            deliveryRemark = value
        End Set
    End Property
    Public Property vSecondPhoneNo As String
        Get
            Return secondPhoneNo
        End Get
        Set(value As String)
            secondPhoneNo = value
        End Set
    End Property
    Public Property vType As Integer
        Get
            Return type
        End Get
        Set(value As Integer)
            type = value
        End Set
    End Property
    Public Property vNumOfComing As Double
        Get
            Return numOfComing
        End Get
        Set(value As Double)
            numOfComing = value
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
    Public Property vVipID() As String
        Get
            Return vipID
        End Get
        Set(ByVal value As String)
            vipID = value
        End Set
    End Property
    Public Property vCustomerID() As String
        Get
            Return customerID
        End Get
        Set(ByVal value As String)
            customerID = value
        End Set
    End Property
    Public Property vAmountYTD() As Double
        Get
            Return amountYTD
        End Get
        Set(ByVal value As Double)
            amountYTD = value
        End Set
    End Property
    Public Property vFirstComingDate() As Date
        Get
            Return firstComingDate
        End Get
        Set(ByVal value As Date)
            firstComingDate = value
        End Set
    End Property
    Public Property vLastShowingUpDate() As Date
        Get
            Return lastShowingUpDate
        End Get
        Set(ByVal value As Date)
            lastShowingUpDate = value
        End Set
    End Property
    Public Property vComment() As String
        Get
            Return comment
        End Get
        Set(ByVal value As String)
            comment = value
        End Set
    End Property
    Public Property vPoints() As Double
        Get
            Return points
        End Get
        Set(ByVal value As Double)
            points = value
        End Set
    End Property
    Public Property vDiscountRate() As Double
        Get
            Return discountRate
        End Get
        Set(ByVal value As Double)
            discountRate = value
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
    ''' The property is spelled vBussinessName while the field is businessName; getCustomerInfo
    ''' reads the value under the property name.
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
    ''' <summary>
    ''' Separate from the street number and street name fields; getStoreMapAddress adds it as an
    ''' extra line only when it is not empty.
    ''' </summary>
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
        Set(value As String)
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
    Public Property vBirthday() As Date
        Get
            Return birthday
        End Get
        Set(ByVal value As Date)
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
    ''' Reads the isAlwayDeliveryFee tag from comment and converts it with CBool, so "True" and
    ''' "False" map directly and numeric text maps to True when it is nonzero. Any text CBool cannot
    ''' convert, such as an empty string, raises an exception that is caught, and the result falls
    ''' back to False.
    ''' </summary>
    Public Function isAlwayDeliveryFee() As Boolean
        Dim alwayDeliveryFee As Boolean = False
        Try
            alwayDeliveryFee = CBool(getSingleTagXml(comment, "isAlwayDeliveryFee"))
        Catch ex As Exception
            alwayDeliveryFee = False
        End Try
        Return alwayDeliveryFee
    End Function
    ''' <summary>
    ''' Val parses only the leading number of the tag text and stops at the first character it
    ''' cannot read. So "4.50" gives 4.5, "4.50 flat" also gives 4.5, and "" or "$4" gives 0. Val
    ''' always uses "." as the decimal point, whatever the culture. The Catch handles errors from
    ''' the tag lookup itself and returns 0.
    ''' </summary>
    Public Function getDeliveryFee() As Double
        Dim deliveryFee As Double = 0.0
        Try
            deliveryFee = Val(getSingleTagXml(comment, "deliveryFee"))
        Catch ex As Exception
            deliveryFee = 0
        End Try
        Return deliveryFee
    End Function
    ''' <summary>
    ''' These plain getters have no Try, so an exception from getSingleTagXml reaches the caller.
    ''' getCustomerProfileId and the other profile-id getters differ: they return "" on failure.
    ''' </summary>
    Public Function getCCAccountNo() As String
        Return getSingleTagXml(comment, "cc")
    End Function
    Public Function getCCExpireDate() As String
        Return getSingleTagXml(comment, "ccExpDate")
    End Function
    Public Function getCCBillingZipCode() As String
        Return getSingleTagXml(comment, "billingZipCode")
    End Function
    ''' <summary>
    ''' Each of these setters passes comment, a tag name and the new value to
    ''' updateAndAddFieldForXml, and swallows any exception, so a failed write is silent. Reading
    ''' the value back with the matching getter shows whether it took effect.
    ''' </summary>
    Public Sub setCCAccountNo(ByVal initCCAccount As String)
        Try
            updateAndAddFieldForXml(comment, "cc", initCCAccount, True)
        Catch ex As Exception

        End Try
    End Sub
    Public Sub setCCExpireDate(ByVal initCCExpireDate As String)
        Try
            updateAndAddFieldForXml(comment, "ccExpDate", initCCExpireDate, True)
        Catch ex As Exception

        End Try
    End Sub
    Public Sub setCCBillingZipCode(ByVal initCCBillingZipCode As String)
        Try
            updateAndAddFieldForXml(comment, "billingZipCode", initCCBillingZipCode, True)
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' The tag name "ccCardyType" is spelled the same way in getCCCardType, and the pair only match
    ''' on that exact spelling. It is also a different tag from "cardType", which setPaymentCardType
    ''' uses, so the two card types are stored apart.
    ''' </summary>
    Public Sub setCCCardType(ByVal initCCCardType As String)
        Try
            updateAndAddFieldForXml(comment, "ccCardyType", initCCCardType, True)
        Catch ex As Exception

        End Try
    End Sub
    Public Function getCCCardType() As String
        Return getSingleTagXml(comment, "ccCardyType")
    End Function
    Public Sub setCCBillingName(ByVal initCCBillingName As String)
        Try
            updateAndAddFieldForXml(comment, "ccBillingName", initCCBillingName, True)
        Catch ex As Exception

        End Try
    End Sub
    Public Function getCCBillingName() As String
        Return getSingleTagXml(comment, "ccBillingName")
    End Function

    ''' <summary>
    ''' Payment tokens are kept as tags in comment, like the card fields, so they are replaced
    ''' whenever vComment is assigned.
    ''' </summary>
    Public Sub setGooglePayPaymentToken(ByVal initGooglePayPaymentToken As String)
        Try
            updateAndAddFieldForXml(comment, "googlePayPaymentToken", initGooglePayPaymentToken, True)
        Catch ex As Exception

        End Try
    End Sub

    Public Function getGooglePayPaymentToken() As String
        Return getSingleTagXml(comment, "googlePayPaymentToken")
    End Function

    Public Sub setApplePayPaymentToken(ByVal initApplePayPaymentToken As String)
        Try
            updateAndAddFieldForXml(comment, "applePayPaymentToken", initApplePayPaymentToken, True)
        Catch ex As Exception

        End Try
    End Sub

    Public Function getApplePayPaymentToken() As String
        Return getSingleTagXml(comment, "applePayPaymentToken")
    End Function

    Public Sub setRemark1(ByVal initRemark1 As String)
        Try
            updateAndAddFieldForXml(comment, "Remark1", initRemark1, True)
        Catch ex As Exception

        End Try
    End Sub
    Public Function getRemark1() As String
        Return getSingleTagXml(comment, "Remark1")
    End Function
    ''' <summary>
    ''' The tag name here is "kitchenRemark", while setRemark1 uses "Remark1"; each getter reads
    ''' only its own tag.
    ''' </summary>
    Public Sub setKitchenRemark(ByVal initKitcenRemark As String)
        Try
            updateAndAddFieldForXml(comment, "kitchenRemark", initKitcenRemark, True)
        Catch ex As Exception

        End Try
    End Sub
    Public Function getKitchenRemark() As String
        Return getSingleTagXml(comment, "kitchenRemark")
    End Function
    Public Sub setPaymentCardType(ByVal initCardType As String)
        Try
            updateAndAddFieldForXml(comment, "cardType", initCardType, True)
        Catch ex As Exception

        End Try
    End Sub
    Public Function getPaymentCardType() As String
        Return getSingleTagXml(comment, "cardType")
    End Function
    ''' <summary>
    ''' Joins the street number and name, adds vAddress on a new line only when it is not empty,
    ''' then appends city, state and zip separated by commas. With street "12"/"Main St", an empty
    ''' address, city "Springfield", state "IL" and zip "62701", the result is "12 Main
    ''' St,Springfield,IL 62701". With address "Suite 5" it becomes "12 Main St", a line break, then
    ''' "Suite 5,Springfield,IL 62701". Unlike getCustomerInfo, it leaves out aptNo.
    ''' </summary>
    Public Function getStoreMapAddress() As String
        Dim storeMapAddress As String = ""

        storeMapAddress = vStreetNumber + " " + vStreetName
        If vAddress <> "" Then
            storeMapAddress = storeMapAddress + vbNewLine + vAddress
        End If
        storeMapAddress = storeMapAddress + "," + vCity + "," + vState + " " + vZip
        Return storeMapAddress
    End Function
    ''' <summary>
    ''' Unlike the card setters, this setter and the two after it have no Try, so any exception from
    ''' updateAndAddFieldForXml reaches the caller. Their getters, by contrast, swallow errors and
    ''' return "".
    ''' </summary>
    Public Sub setCustomerProfileId(ByVal initCcustomerProfileId As String)
        updateAndAddFieldForXml(comment, "customerProfileId", initCcustomerProfileId, True)
    End Sub
    ''' <summary>
    ''' Starts from "" so that a failure inside getSingleTagXml, caught below, yields an empty id
    ''' rather than an exception.
    ''' </summary>
    Public Function getCustomerProfileId() As String
        Dim customerProfileId As String = ""
        Try
            customerProfileId = getSingleTagXml(comment, "customerProfileId")
        Catch ex As Exception

        End Try
        Return customerProfileId
    End Function
    Public Sub setCustomerPaymentProfileId(ByVal initCustomerPaymentProfileId As String)
        updateAndAddFieldForXml(comment, "customerPaymentProfileId", initCustomerPaymentProfileId, True)
    End Sub
    Public Function getCustomerPaymentProfileId() As String
        Dim customerPaymentProfileId As String = ""
        Try
            customerPaymentProfileId = getSingleTagXml(comment, "customerPaymentProfileId")
        Catch ex As Exception

        End Try
        Return customerPaymentProfileId
    End Function
    Public Sub setCustomerShippingAddressId(ByVal initCustomerShippingAddressId As String)
        updateAndAddFieldForXml(comment, "customerShippingAddressId", initCustomerShippingAddressId, True)
    End Sub
    Public Function getCustomerShippingAddressId() As String
        Dim customerShippingAddressId As String = ""
        Try
            customerShippingAddressId = getSingleTagXml(comment, "customerShippingAddressId")
        Catch ex As Exception

        End Try
        Return customerShippingAddressId
    End Function
    ''' <summary>
    ''' Stored as text through CStr, so 3 becomes the tag value "3", which getTypeGatewayPayment
    ''' must convert back.
    ''' </summary>
    Public Sub setTypeGatewayPayment(ByVal initTypeGatewayPayment As Integer)
        updateAndAddFieldForXml(comment, "typeGatewayPayment", CStr(initTypeGatewayPayment), True)
    End Sub
    ''' <summary>
    ''' Converts the tag text with CDbl, passes it through myMathRound with 2, then applies CInt,
    ''' which rounds to the nearest integer and sends halves to the even one. A stored "3" returns
    ''' 3. Empty or non-numeric text makes the conversion raise an exception, which is caught,
    ''' leaving the default 0.
    ''' </summary>
    Public Function getTypeGatewayPayment() As Integer
        Dim typeGatewayPayment As Integer = 0
        Try
            typeGatewayPayment = CInt(myMathRound(CDbl(getSingleTagXml(comment, "typeGatewayPayment")), 2))
        Catch ex As Exception

        End Try
        Return typeGatewayPayment
    End Function
End Class
''' <summary>
''' Holds one note attached to a customer through customerID, exposed through pass-through
''' properties with no checks. The date fields start at CDate(Nothing), which is the default Date
''' and equals Date.MinValue, the same unset-date marker customerInfo uses.
''' </summary>
Public Class customerNote
    Dim ID As String = ""
    Dim customerID As String = ""
    Dim note As String = ""
    Dim remark As String = ""
    ''' <summary>
    ''' status and type are bare integers stored as given; this class defines no codes for them.
    ''' </summary>
    Dim status As Integer = 0
    Dim type As Integer = 0
    Dim createdDate As Date = CDate(Nothing)
    Dim createdByID As String = ""
    Dim createdByName As String = ""
    Dim storeID As String = ""
    Dim lastUpdateTime As Date = CDate(Nothing)
    Dim sychroTime As Date = CDate(Nothing)

    Public Property vID() As String
        Get
            Return ID
        End Get
        Set(ByVal value As String)
            ID = value
        End Set
    End Property
    Public Property vCustomerID() As String
        Get
            Return customerID
        End Get
        Set(ByVal value As String)
            customerID = value
        End Set
    End Property
    Public Property vNote() As String
        Get
            Return note
        End Get
        Set(ByVal value As String)
            note = value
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
    Public Property vStatus() As Integer
        Get
            Return status
        End Get
        Set(ByVal value As Integer)
            status = value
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
    Public Property vCreatedDate() As Date
        Get
            Return createdDate
        End Get
        Set(ByVal value As Date)
            createdDate = value
        End Set
    End Property
    Public Property vCreatedByID() As String
        Get
            Return createdByID
        End Get
        Set(ByVal value As String)
            createdByID = value
        End Set
    End Property
    Public Property vCreatedByName() As String
        Get
            Return createdByName
        End Get
        Set(ByVal value As String)
            createdByName = value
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
    Public Property vLastUpdateTime() As Date
        Get
            Return lastUpdateTime
        End Get
        Set(ByVal value As Date)
            lastUpdateTime = value
        End Set
    End Property
    Public Property vSychroTime() As Date
        Get
            Return sychroTime
        End Get
        Set(ByVal value As Date)
            sychroTime = value
        End Set
    End Property
End Class
''' <summary>
''' Holds a customer's five r-fields plus ID, customerID, two timestamps and type, each behind a
''' pass-through property. Dates start at CDate(Nothing), which is Date.MinValue, and strings start
''' at "".
''' </summary>
Public Class customerRemark
    Dim ID As String = ""
    Dim customerID As String = ""
    Dim rA As String = ""
    Dim rB As String = ""
    Dim rC As String = ""
    Dim rD As String = ""
    Dim rE As String = ""
    Dim createdTime As Date = CDate(Nothing)
    Dim updateTime As Date = CDate(Nothing)
    Dim type As Integer = 0
    Public Property vID() As String
        Get
            Return ID
        End Get
        Set(ByVal value As String)
            ID = value
        End Set
    End Property
    Public Property vCustomerID() As String
        Get
            Return customerID
        End Get
        Set(ByVal value As String)
            customerID = value
        End Set
    End Property
    Public Property vRA() As String
        Get
            Return rA
        End Get
        Set(ByVal value As String)
            rA = value
        End Set
    End Property
    Public Property vRB() As String
        Get
            Return rB
        End Get
        Set(ByVal value As String)
            rB = value
        End Set
    End Property
    Public Property vRC() As String
        Get
            Return rC
        End Get
        Set(ByVal value As String)
            rC = value
        End Set
    End Property
    Public Property vRD() As String
        Get
            Return rD
        End Get
        Set(ByVal value As String)
            rD = value
        End Set
    End Property
    Public Property vRE() As String
        Get
            Return rE
        End Get
        Set(ByVal value As String)
            rE = value
        End Set
    End Property
    Public Property vCreatedTime() As Date
        Get
            Return createdTime
        End Get
        Set(ByVal value As Date)
            createdTime = value
        End Set
    End Property
    Public Property vUpdateTime() As Date
        Get
            Return updateTime
        End Get
        Set(ByVal value As Date)
            updateTime = value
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

End Class

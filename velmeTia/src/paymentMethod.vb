' Holds one stored payment method for a customer and store: masked and full account text, card
' details, token, expiry, gateway and method type codes, and three timestamps, all kept in Private
' class-level fields behind v-prefixed properties that store values unchanged. Four further values
' (customer profile, payment profile, shipping address, phone number) have no fields of their own.
' Each setter passes xmlSetting, a tag name and the value to posCommonApi.updateAndAddFieldForXml,
' and each getter reads that tag back from xmlSetting with getSingleTagXml. Because all four
' getters read the same string, assigning vXmlSetting changes what every one of them returns.
Imports System
Imports POSLink2
Public Class paymentMethod
    Dim ID As String = ""
    Dim maskAccount As String = ""
    Dim Account As String = ""
    Dim CVV As String = ""
    Dim zipCode As String = ""
    Dim CardName As String = ""
    Dim xmlSetting As String = ""
    Dim customerID As String = ""
    Dim storeID As String = ""
    ''' <summary>
    ''' An Integer code with no named values in this class; this setter and the one for typeGateway
    ''' accept any Integer, and both fields read 0 until set.
    ''' </summary>
    Dim typeMethod As Integer = 0
    ''' <summary>
    ''' The three DateTime fields start at DateTime.MinValue, so a time that was never assigned
    ''' reads back as that value, not Nothing.
    ''' </summary>
    Dim lastUpdateTime As DateTime = DateTime.MinValue
    Dim createdDateTime As DateTime = DateTime.MinValue
    Dim sychroTime As DateTime = DateTime.MinValue
    Dim isUseDefault As Boolean = False
    Dim token As String = ""
    ''' <summary>
    ''' Expiry is kept as text, not a DateTime, so its format is whatever the caller assigns;
    ''' nothing here parses or checks it.
    ''' </summary>
    Dim expireDate As String = ""
    Dim cardType As String = ""
    Dim typeGateway As Integer = 0


    Public Property vTypeGateway() As Integer
        Get
            Return typeGateway
        End Get
        Set(value As Integer)
            typeGateway = value
        End Set
    End Property
    Public Property vCardType() As String
        Get
            Return cardType
        End Get
        Set(value As String)
            cardType = value
        End Set
    End Property
    Public Property vExpireDate() As String
        Get
            Return expireDate
        End Get
        Set(value As String)
            expireDate = value
        End Set
    End Property
    Public Property vToken() As String
        Get
            Return token
        End Get
        Set(value As String)
            token = value
        End Set
    End Property
    Public Property vIsUseDefault() As Boolean
        Get
            Return isUseDefault
        End Get
        Set(value As Boolean)
            isUseDefault = value
        End Set
    End Property
    Public Property vLastUpdateTime() As DateTime
        Get
            Return lastUpdateTime
        End Get
        Set(value As DateTime)
            lastUpdateTime = value
        End Set
    End Property
    Public Property vCreatedDateTime() As DateTime
        Get
            Return createdDateTime
        End Get
        Set(value As DateTime)
            createdDateTime = value
        End Set
    End Property
    Public Property vSychroTime() As DateTime
        Get
            Return sychroTime
        End Get
        Set(value As DateTime)
            sychroTime = value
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
    Public Property vMaskAccount() As String
        Get
            Return maskAccount
        End Get
        Set(ByVal Value As String)
            maskAccount = Value
        End Set
    End Property
    Public Property vAccount() As String
        Get
            Return Account
        End Get
        Set(ByVal Value As String)
            Account = Value
        End Set
    End Property

    Public Property vCVV() As String
        Get
            Return CVV
        End Get
        Set(ByVal Value As String)
            CVV = Value
        End Set
    End Property
    Public Property vZipCode() As String
        Get
            Return zipCode
        End Get
        Set(ByVal Value As String)
            zipCode = Value
        End Set
    End Property
    Public Property vCardName() As String
        Get
            Return CardName
        End Get
        Set(ByVal Value As String)
            CardName = Value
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
    Public Property vCustomerID() As String
        Get
            Return customerID
        End Get
        Set(ByVal Value As String)
            customerID = Value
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
    Public Property vTypeMethod() As Integer
        Get
            Return typeMethod
        End Get
        Set(ByVal Value As Integer)
            typeMethod = Value
        End Set
    End Property

    ''' <summary>
    ''' Writes under the customerProfileId tag by passing xmlSetting, the tag name, the value and
    ''' True to posCommonApi; unlike the getter, this call has no Try, so any exception it raises
    ''' reaches the caller.
    ''' </summary>
    Public Sub setCustomerProfileId(ByVal initCcustomerProfileId As String)
        posCommonApi.updateAndAddFieldForXml(xmlSetting, "customerProfileId", initCcustomerProfileId, True)
    End Sub
    Public Function getCustomerProfileId() As String
        Dim result As String = ""
        ' result starts as "" and the empty Catch swallows any exception from the lookup, so a
        ' failed read and a stored empty value both come back as "".
        Try
            result = posCommonApi.getSingleTagXml(xmlSetting, "customerProfileId")
        Catch ex As Exception

        End Try

        Return result
    End Function
    ''' <summary>
    ''' Same pattern as setCustomerProfileId, writing the customerPaymentProfileId tag into the same
    ''' xmlSetting string.
    ''' </summary>
    Public Sub setCustomerPaymentProfileId(ByVal initCustomerPaymentProfileId As String)
        posCommonApi.updateAndAddFieldForXml(xmlSetting, "customerPaymentProfileId", initCustomerPaymentProfileId, True)
    End Sub
    Public Function getCustomerPaymentProfileId() As String
        Dim result As String = ""
        Try
            result = posCommonApi.getSingleTagXml(xmlSetting, "customerPaymentProfileId")
        Catch ex As Exception

        End Try

        Return result
    End Function
    ''' <summary>
    ''' The tag name here must match the literal in getCustomerShippingAddressId exactly, since the
    ''' getter looks up only the string it passes.
    ''' </summary>
    Public Sub setCustomerShippingAddressId(ByVal initCustomerShippingAddressId As String)
        posCommonApi.updateAndAddFieldForXml(xmlSetting, "customerShippingAddressId", initCustomerShippingAddressId, True)
    End Sub
    Public Function getCustomerShippingAddressId() As String
        Dim result As String = ""
        Try
            result = posCommonApi.getSingleTagXml(xmlSetting, "customerShippingAddressId")
        Catch ex As Exception

        End Try

        Return result
    End Function
    ''' <summary>
    ''' The phone number has no field of its own; getPhoneNo reads it back only from xmlSetting, so
    ''' it travels with that string.
    ''' </summary>
    Public Sub setPhoneNo(ByVal initPhoneNo As String)
        posCommonApi.updateAndAddFieldForXml(xmlSetting, "phoneNo", initPhoneNo, True)
    End Sub
    ''' <summary>
    ''' Returns "" whenever getSingleTagXml throws, using the same swallow-and-default pattern as
    ''' the other three getters.
    ''' </summary>
    Public Function getPhoneNo() As String
        Dim result As String = ""
        Try
            result = posCommonApi.getSingleTagXml(xmlSetting, "phoneNo")
        Catch ex As Exception

        End Try

        Return result
    End Function

End Class

''' <summary>
''' Holds one delivery address with its contact and sync fields, and builds two display strings from
''' it. Every field starts as an empty string, False or Date.MinValue, and each property stores and
''' returns its value with no checks. ToString gives a single line separated by spaces;
''' getMapAddress gives a comma-separated form that adds a second line only when vAddress is not
''' empty.
''' </summary>
Public Class deliveryAddress
    ''' <summary>
    ''' String fields start as "" rather than Nothing, so reading them before they are set gives
    ''' empty text.
    ''' </summary>
    Private ID As String = ""
    Private firstName As String = ""
    Private lastName As String = ""
    Private businessName As String = ""
    Private streetNumber As String = ""
    Private streetName As String = ""
    Private aptNo As String = ""
    Private address As String = ""
    Private city As String = ""
    Private state As String = ""
    Private zip As String = ""
    Private phoneNo As String = ""
    Private mobilePhoneNo As String = ""
    ''' <summary>
    ''' Stored as given; nothing in this class clears the flag on other addresses when one is set.
    ''' </summary>
    Private isUseDefault As Boolean = False
    Private storeID As String = ""
    ''' <summary>
    ''' Nothing for a Date is Date.MinValue, and the other Date fields here start the same way.
    ''' </summary>
    Private lastUpdateTime As Date = Nothing
    Private createdDateTime As Date = Nothing
    Private sychroTime As Date = Nothing
    ''' <summary>
    ''' apartmentNo and aptNo are separate fields, and neither string builder below uses either of
    ''' them.
    ''' </summary>
    Private apartmentNo As String = ""
    Private phoneNoExtension As String = ""
    Private customerID As String = ""

    Public Property vCustomerID() As String
        Get
            Return customerID
        End Get
        Set(ByVal value As String)
            customerID = value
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
    Public Property vApartmentNo() As String
        Get
            Return apartmentNo
        End Get
        Set(ByVal value As String)
            apartmentNo = value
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

    Public Property vCreatedDateTime() As Date
        Get
            Return createdDateTime
        End Get
        Set(ByVal value As Date)
            createdDateTime = value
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

    Public Property vID() As String
        Get
            Return ID
        End Get
        Set(ByVal value As String)
            ID = value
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

    Public Property vBusinessName() As String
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

    Public Property vIsUseDefault() As Boolean
        Get
            Return isUseDefault
        End Get
        Set(ByVal value As Boolean)
            isUseDefault = value
        End Set
    End Property

    ''' <summary>
    ''' Joins street number, street name, address, city, state and zip with single spaces and does
    ''' not check for empty parts, so "12", "Oak St", "", "Town", "ST", "12345" becomes "12 Oak St
    ''' Town ST 12345" with a double space; names, business name and phone numbers are left out.
    ''' </summary>
    Public Overrides Function ToString() As String
        Dim line As String = ""
        line = vStreetNumber & " " & vStreetName & " " & vAddress
        line = line & " " & vCity & " " & vState & " " & vZip
        Return line
    End Function

    Public Function getMapAddress() As String
        Dim line As String = ""
        line = vStreetNumber & " " & vStreetName
        ' VB's <> treats Nothing as "", so a vAddress of Nothing also skips the second line.
        If vAddress <> "" Then
            line = line & vbCrLf & vAddress
        End If
        ' Commas are added with no spaces after them, so the example above gives "12 Oak
        ' St,Town,ST 12345".
        line = line & "," & vCity & "," & vState & " " & vZip
        Return line
    End Function
End Class

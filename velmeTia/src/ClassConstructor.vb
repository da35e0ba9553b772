Imports System.Text
Imports System.IO
Imports System.Security.Cryptography
''' <summary>
''' Plain holder for a client name, a server name, two directory paths and a station number. Each
''' property reads or writes its backing field directly with no validation, so the empty strings and
''' zero stay in place until a caller assigns values.
''' </summary>
Public Class my911Cfg
    Private clientName As String = ""
    Private serverName As String = ""
    Private journalDir As String = ""
    Private messageDir As String = ""
    ''' <summary>
    ''' Starts at zero, so an instance read before configuration reports station 0 rather than
    ''' failing.
    ''' </summary>
    Private stationID As Integer = 0
    Public Property vClientName() As String
        Get
            Return clientName
        End Get
        Set(ByVal value As String)
            clientName = value
        End Set
    End Property
    Public Property vServerName() As String
        Get
            Return serverName
        End Get
        Set(ByVal value As String)
            serverName = value
        End Set
    End Property
    Public Property vJournalDir() As String
        Get
            Return journalDir
        End Get
        Set(ByVal value As String)
            journalDir = value
        End Set
    End Property
    Public Property vMessageDir() As String
        Get
            Return messageDir
        End Get
        Set(ByVal value As String)
            messageDir = value
        End Set
    End Property
    Public Property vStationID() As Integer
        Get
            Return stationID
        End Get
        Set(ByVal value As Integer)
            stationID = value
        End Set
    End Property

End Class
''' <summary>
''' Gathers the parts of a table command: a table name, a set of key columns described by name,
''' value and type, and a set of ordinary columns described the same way. Nothing here builds
''' command text or checks that the name, value and type lists have equal lengths. Any pairing by
''' index is left to the code that reads them.
''' </summary>
Public Class mySqlCommandText
    ''' <summary>
    ''' Starts as Nothing, unlike the list fields, so readers must handle a table name that was
    ''' never set.
    ''' </summary>
    Private tableName As String = Nothing
    Private IDName As New List(Of String)
    ''' <summary>
    ''' Values and types are held as Object, so any boxed value or type marker fits; no conversion
    ''' happens here.
    ''' </summary>
    Private IDValue As New List(Of Object)
    Private IDType As New List(Of Object)
    Private fieldName As New List(Of String)
    Private fieldValue As New List(Of Object)
    Private fieldType As New List(Of Object)
    Public Property vTableName() As String
        Get
            Return tableName
        End Get
        Set(ByVal value As String)
            tableName = value
        End Set
    End Property
    ''' <summary>
    ''' The getter returns the stored list itself, so Add calls on the result change this instance
    ''' directly. The setter stores the caller's list object, after which both share it.
    ''' </summary>
    Public Property vIDName() As List(Of String)
        Get
            Return IDName
        End Get
        Set(ByVal value As List(Of String))
            IDName = value
        End Set
    End Property
    Public Property vIDValue() As List(Of Object)
        Get
            Return IDValue
        End Get
        Set(ByVal value As List(Of Object))
            IDValue = value
        End Set
    End Property
    Public Property vIDType() As List(Of Object)
        Get
            Return IDType
        End Get
        Set(ByVal value As List(Of Object))
            IDType = value
        End Set
    End Property
    ''' <summary>
    ''' Same sharing rule as the key lists: the returned list is the stored one, not a copy.
    ''' </summary>
    Public Property vFieldName() As List(Of String)
        Get
            Return fieldName
        End Get
        Set(ByVal value As List(Of String))
            fieldName = value
        End Set
    End Property
    Public Property vFieldValue() As List(Of Object)
        Get
            Return fieldValue
        End Get
        Set(ByVal value As List(Of Object))
            fieldValue = value
        End Set
    End Property
    Public Property vFieldType() As List(Of Object)
        Get
            Return fieldType
        End Get
        Set(ByVal value As List(Of Object))
            fieldType = value
        End Set
    End Property
End Class
''' <summary>
''' Describes a button by an identifier, a pair of name strings and an integer type; values pass
''' straight through the properties.
''' </summary>
Public Class myControlButton
    Private ID As String = ""
    ''' <summary>
    ''' Defaults to a two-element array of empty strings, so indexes 0 and 1 are readable on a new
    ''' instance. The setter accepts an array of any length, including Nothing.
    ''' </summary>
    Private Name() As String = {"", ""}
    Private type As Integer = 0
    Public Property vID() As String
        Get
            Return ID
        End Get
        Set(ByVal value As String)
            ID = value
        End Set
    End Property
    ''' <summary>
    ''' Returns the stored array itself, so writing an element through the result changes this
    ''' object.
    ''' </summary>
    Public Property vName() As String()
        Get
            Return Name
        End Get
        Set(ByVal value As String())
            Name = value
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
''' <summary>
''' Wraps Rijndael encryption in CBC mode behind two string methods: Encrypt turns text into Base64
''' and Decrypt reverses it. The constructor fixes every parameter except the pass phrase. Two
''' instances built with the same initKey therefore derive the same key and IV and can read each
''' other's output.
''' </summary>
Public Class myRijndael
    Private passPhrase As String
    Private saltValue As String
    Private hashAlgorithm As String
    Private passwordIterations As Integer
    Private initVector As String
    Private keySize As Integer
    ''' <summary>
    ''' The salt, iteration count, IV and key size set here must stay the same for data already
    ''' encrypted to remain readable. Changing any of them makes existing ciphertext fail to
    ''' decrypt.
    ''' </summary>
    Sub New(ByVal initKey As String)
        passPhrase = initKey
        saltValue = "*dorleRel*"
        hashAlgorithm = "SHA1"
        passwordIterations = 2
        ' Converted with ASCII in both private methods. It must produce exactly 16 bytes to match
        ' the default 128-bit block size, or CreateEncryptor and CreateDecryptor throw.
        initVector = "@1B2c3D4e5F6g7H8"
        ' Given in bits; divided by 8 below to request 32 key bytes from the derivation.
        keySize = 256
    End Sub
    ''' <summary>
    ''' Any exception on the encryption path is caught, and the method then returns an empty string.
    ''' Even an empty plain text encrypts to one padded 16-byte block, which is 24 Base64
    ''' characters. An empty result here therefore always means the call failed, for example on a
    ''' Nothing argument.
    ''' </summary>
    Public Function Encrypt(ByVal initPlainText As String) As String
        Dim cipherText As String = ""
        Try
            ' The instance fields are passed as arguments, so the private method uses exactly the
            ' values fixed in the constructor.
            cipherText = EncryptRijndae(initPlainText, passPhrase, saltValue, hashAlgorithm, passwordIterations, initVector, keySize)
        Catch ex As Exception
            Dim myError = ex
        End Try
        Return cipherText
    End Function
    ''' <summary>
    ''' Bad Base64, a different pass phrase or truncated data raise an exception inside
    ''' DecryptRijndael, which is caught here so an empty string comes back. An empty result is
    ''' ambiguous, because it also appears when the original plain text was empty.
    ''' </summary>
    Public Function Decrypt(ByVal initCipherText As String) As String
        Dim plainText As String = ""
        Try
            plainText = DecryptRijndael(initCipherText, passPhrase, saltValue, hashAlgorithm, passwordIterations, initVector, keySize)
        Catch ex As Exception
            Dim myError = ex
        End Try
        Return plainText
    End Function
    ''' <summary>
    ''' Derives a fresh key on each call from the pass phrase and salt. It then encrypts the UTF-8
    ''' bytes of the text through a CryptoStream into memory and returns the bytes as Base64.
    ''' </summary>
    Private Function EncryptRijndae(ByVal plainText As String, ByVal passPhrase As String, ByVal saltValue As String, ByVal hashAlgorithm As String, ByVal passwordIterations As Integer, ByVal initVector As String, ByVal keySize As Integer) As String
        Dim cipherText As String = ""
        Dim initVectorBytes As Byte()
        initVectorBytes = Encoding.ASCII.GetBytes(initVector)
        Dim saltValueBytes As Byte()
        saltValueBytes = Encoding.ASCII.GetBytes(saltValue)
        Dim plainTextBytes As Byte()
        ' UTF-8 here and in DecryptRijndael must match so that non-ASCII text survives the round
        ' trip.
        plainTextBytes = Encoding.UTF8.GetBytes(plainText)

        ' Derivation is deterministic: the same pass phrase, salt bytes and iteration count always
        ' yield the same key bytes. This is how decryption recovers the key without it being
        ' stored.
        Dim derivePassword As New Rfc2898DeriveBytes(passPhrase, saltValueBytes, passwordIterations)
        Dim keyBytes As Byte()
        ' keySize 256 / 8 = 32, so 32 bytes are derived and a 256-bit key is selected. CInt
        ' converts the Double result of the division.
        keyBytes = derivePassword.GetBytes(CInt(keySize / 8))

        ' Padding is left at the class default, PKCS7. That lets plain text of any length be
        ' encrypted, and DecryptRijndael relies on it when stripping padding.
        Dim symmectricAlgoritm As New RijndaelManaged
        symmectricAlgoritm.Mode = CipherMode.CBC

        Dim encryption As ICryptoTransform
        encryption = symmectricAlgoritm.CreateEncryptor(keyBytes, initVectorBytes)

        Dim memoryStream As New MemoryStream
        ' In Write mode, bytes written to cryptoStream are encrypted and pushed into memoryStream.
        Dim cryptoStream As New CryptoStream(memoryStream, encryption, CryptoStreamMode.Write)

        cryptoStream.Write(plainTextBytes, 0, plainTextBytes.Length)
        ' Emits the last, padded block; without this call the final block would never reach
        ' memoryStream. Example: 5 bytes of UTF-8 become one 16-byte block, which is 24 Base64
        ' characters. Exactly 16 bytes become 32 bytes, because PKCS7 then adds a whole block.
        cryptoStream.FlushFinalBlock()

        Dim cipherTextBytes As Byte()
        ' Read after FlushFinalBlock so the array includes the final block.
        cipherTextBytes = memoryStream.ToArray

        memoryStream.Close()
        cryptoStream.Close()
        cipherText = Convert.ToBase64String(cipherTextBytes)
        Return cipherText
    End Function
    ''' <summary>
    ''' Mirrors EncryptRijndae step for step: same ASCII salt and IV bytes, same derivation and key
    ''' length, and CBC mode. It then reads the plain bytes back out of a CryptoStream laid over the
    ''' decoded Base64.
    ''' </summary>
    Private Function DecryptRijndael(ByVal cipherText As String, ByVal passPhrase As String, ByVal saltValue As String, ByVal hashAlgorithm As String, ByVal passwordIterations As Integer, ByVal initVector As String, ByVal keySize As Integer) As String
        Dim plainText As String = ""
        Dim initVectorBytes As Byte()
        initVectorBytes = Encoding.ASCII.GetBytes(initVector)
        Dim saltValueBytes As Byte()
        saltValueBytes = Encoding.ASCII.GetBytes(saltValue)

        Dim cipherTextBytes As Byte()
        ' Throws FormatException on text that is not valid Base64; Decrypt turns that into an
        ' empty result.
        cipherTextBytes = Convert.FromBase64String(cipherText)
        Dim derivePassword As New Rfc2898DeriveBytes(passPhrase, saltValueBytes, passwordIterations)
        Dim keyBytes As Byte()
        ' Must request the same 32 bytes from the same pass phrase, salt and iteration count as
        ' encryption. Otherwise the key differs and padding removal throws.
        keyBytes = derivePassword.GetBytes(CInt(keySize / 8))

        Dim symmectricAlgoritm As New RijndaelManaged
        symmectricAlgoritm.Mode = CipherMode.CBC

        Dim decryption As ICryptoTransform
        decryption = symmectricAlgoritm.CreateDecryptor(keyBytes, initVectorBytes)

        ' In Read mode, reading from cryptoStream pulls ciphertext from memoryStream and returns
        ' decrypted bytes.
        Dim memoryStream As New MemoryStream(cipherTextBytes)
        Dim cryptoStream As New CryptoStream(memoryStream, decryption, CryptoStreamMode.Read)

        ' VB array bounds are upper indexes, so this buffer holds cipherTextBytes.Length + 1
        ' bytes. Decrypted output is never longer than the ciphertext, so the buffer is large
        ' enough.
        Dim plainTextBytes(cipherTextBytes.Length) As Byte
        ' decryptLength is the number of bytes actually placed in the buffer after padding is
        ' removed; only that many are decoded below.
        Dim decryptLength As Integer = cryptoStream.Read(plainTextBytes, 0, plainTextBytes.Length)

        memoryStream.Close()
        cryptoStream.Close()
        ' Decodes only the first decryptLength bytes, so the zero-filled tail of the buffer never
        ' appears in the result.
        plainText = Encoding.UTF8.GetString(plainTextBytes, 0, decryptLength)
        Return plainText
    End Function
End Class
''' <summary>
''' Orders menu objects by ascending vPosition when both arguments are menuFoodType, both are
''' menuDish, or both are menuSubDish. Any other pairing, including Nothing or two different types,
''' falls through to the initial value and returns 1.
''' </summary>
Public Class mySortMenuPosition
    Implements IComparer(Of Object)

    Private lngCompType As Integer
    Sub New(ByVal xlngCompType As Integer)
        lngCompType = xlngCompType
    End Sub
    ''' <summary>
    ''' Declared for IComparer(Of Object), so it can sort a List(Of Object) holding items of any of
    ''' the three menu kinds.
    ''' </summary>
    Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer(Of Object).Compare
        Dim result As Integer = 1
        ' Uses And, not AndAlso, so both TypeOf tests always run. TypeOf has no side effects and
        ' is False for Nothing, so this changes no result.
        If TypeOf x Is menuFoodType And TypeOf y Is menuFoodType Then
            Dim xItem As menuFoodType = CType(x, menuFoodType)
            Dim yItem As menuFoodType = CType(y, menuFoodType)
            ' Example: positions 2 and 7 give -1, positions 7 and 2 give 1, and equal positions
            ' give 0. List.Sort therefore places lower positions first.
            result = If(xItem.vPosition < yItem.vPosition, -1, If(xItem.vPosition > yItem.vPosition, 1, 0))
        ElseIf TypeOf x Is menuDish And TypeOf y Is menuDish Then
            Dim xItem As menuDish = CType(x, menuDish)
            Dim yItem As menuDish = CType(y, menuDish)
            result = If(xItem.vPosition < yItem.vPosition, -1, If(xItem.vPosition > yItem.vPosition, 1, 0))
        ElseIf TypeOf x Is menuSubDish And TypeOf y Is menuSubDish Then
            Dim xItem As menuSubDish = CType(x, menuSubDish)
            Dim yItem As menuSubDish = CType(y, menuSubDish)
            result = If(xItem.vPosition < yItem.vPosition, -1, If(xItem.vPosition > yItem.vPosition, 1, 0))

        End If
        Return result
    End Function
End Class
''' <summary>
''' Typed comparer that sorts menuFoodType items in ascending vPosition order. It needs no type
''' checks because the interface fixes the argument type.
''' </summary>
Public Class mySortMenuFoodTypePosition
    Implements IComparer(Of menuFoodType)

    Private lngCompType As Integer
    Sub New(ByVal xlngCompType As Integer)
        lngCompType = xlngCompType
    End Sub
    Public Function Compare(x As menuFoodType, y As menuFoodType) As Integer Implements IComparer(Of menuFoodType).Compare
        Dim myCompare As menuFoodType = x
        Dim myCompareTo As menuFoodType = y
        ' Returns -1, 1 or 0 from two comparisons. For example, positions 4 and 1 give 1, which
        ' moves the item at position 4 after the other one.
        Return If(myCompare.vPosition < myCompareTo.vPosition, -1, If(myCompare.vPosition > myCompareTo.vPosition, 1, 0))
    End Function
End Class
''' <summary>
''' Carries one store's settings: identity, address and contact lines, web ordering hours and order
''' types, tax rates per order type, map coordinates, and print and inventory flags. Every property
''' reads and writes its backing field directly, so a new instance reports the defaults below until
''' they are set. ToString is the only member that combines fields.
''' </summary>
Public Class multiStoreInfo
    Private storeID As String = ""
    Private xmlSetting As String = ""
    Private isOpenToNextDay As Boolean = False
    ''' <summary>
    ''' Date.MinValue defaults mean an unassigned date compares earlier than any real date.
    ''' </summary>
    Private lastUpdatetime As Date = Date.MinValue
    Private storeOpenTime As Date = Date.MinValue
    Private lastStoreInfoUpdateTime As Date = Date.MinValue
    Private storeName As String = ""
    Private packingName As String = ""
    Private receiptName As String = ""
    Private isUseStoreForInventory As Boolean = False
    Private isRemotePrint As Boolean = False
    Private autoGenerateIngredientReportItemTime As Date = Date.MinValue


    ''' <summary>
    ''' Contact and address strings all default to empty. ToString on a new instance therefore
    ''' yields a single space, a line break, then a comma and a space.
    ''' </summary>
    Private emailAddress As String = ""
    Private address1 As String = ""
    Private address2 As String = ""
    Private phone1 As String = ""
    Private phone2 As String = ""
    Private fax1 As String = ""
    Private fax2 As String = ""
    Private city As String = ""
    Private state As String = ""
    Private zipCode As String = ""
    Private addressNumber As String = ""
    Private streetName As String = ""
    ''' <summary>
    ''' openTime and openHours are both Date values; nothing here restricts either one to a time of
    ''' day.
    ''' </summary>
    Private openTime As Date = Date.MinValue
    Private openHours As Date = Date.MinValue
    Private title As String = ""
    Private webOrderOpenTime As Date = Date.MinValue
    Private webOrderCloseTime As Date = Date.MinValue
    Private webOrderCloseTimeNextDay As Boolean = False
    Private webOrderOpenTimeDetail As String = ""
    Private isUseWeorderOpenTimeDetail As Boolean = False
    Private httpLink As String = ""

    ''' <summary>
    ''' Each order type has its own rate field. Nothing here links them to taxRate or to each other,
    ''' so each must be set on its own.
    ''' </summary>
    Private taxRate As Double = 0
    Private taxForStay As Double = 0
    Private taxForToGo As Double = 0
    Private taxForDelivery As Double = 0
    Private taxForPickUp As Double = 0
    Private taxForDineIn As Double = 0
    Private taxForBar As Double = 0


    ''' <summary>
    ''' Plain doubles with no range checks; all three default to zero.
    ''' </summary>
    Private Latitude As Double = 0
    Private Longitude As Double = 0
    Private distance As Double = 0

    ''' <summary>
    ''' Paired with the note field below. Both are stored as given, and no link between them is
    ''' enforced here.
    ''' </summary>
    Private doNotAllowOnlineOrderThisTime As Boolean = False
    Private donotAllowOnlineOrderNote As String = ""
    ''' <summary>
    ''' Kept as plain text; no URI parsing happens in this class.
    ''' </summary>
    Private hostBaseUri As String = ""
    Private menuStoreID As String = ""
    Private googleApiKey As String = ""
    Private isShowAllMultiStoreLocationOnPageLoad As Boolean = False
    ''' <summary>
    ''' Holds a Windows time zone ID as text. It is only stored here and is never converted to a
    ''' TimeZoneInfo in this class.
    ''' </summary>
    Private webOrderTimeZone As String = "Eastern Standard Time"
    Private doNotUseDeliveryForWebOrder As Boolean = False
    Private doNotUsePickupForWebOrder As Boolean = False
    Private isUseThirdPartyAppForDelivery As Boolean = False
    Private isUseTimeSessionWebOrderDiscount As Boolean = False
    Private webOrderlunchStrDiscount As String = ""
    Private webOrderdinnerStrDiscount As String = ""
    Private webOrderStrDiscount As String = ""
    ''' <summary>
    ''' This flag and the dine-in flag below start True, while the delivery and pickup flags start
    ''' False. A new instance therefore excludes stay and dine-in until a caller clears these flags.
    ''' </summary>
    Private doNotUseStayForWebOrder As Boolean = True

    Private doNotUseDineInForWebOrder As Boolean = True

    Private enableStayOrderTypeSelectTable As Boolean = False
    Private enablePickUpOrderTypeSelectTable As Boolean = False
    Private isDisableSelectTimeForWebOrder As Boolean = False
    Private isUsePickUpOption1 As Boolean = False
    ''' <summary>
    ''' Unlike the other strings, the three option names start with prompt text rather than empty
    ''' strings.
    ''' </summary>
    Private pickupOptionalName1 As String = "Please select a Pick Optional 1"
    Private isUseDeliveryOption1 As Boolean = False
    Private deliveryOptionalName1 As String = "Please select a Delivery Optional 1"
    Private isUseStayOption1 As Boolean = False
    Private stayOptionalName1 As String = "Please select a Stay Optional 1"

    Private isUseCursidePickUpMessage As Boolean = False
    ''' <summary>
    ''' Integer code with no meaning defined in this class; it defaults to 0.
    ''' </summary>
    Private typeCursidePickupMessage As Integer = 0
    Private storeCursidePhoneNoReceivedMessage As String = ""

    Public Property vIsUseCursidePickUpMessage() As Boolean
        Get
            Return isUseCursidePickUpMessage
        End Get
        Set(ByVal value As Boolean)
            isUseCursidePickUpMessage = value
        End Set
    End Property
    Public Property vTypeCursidePickupMessage() As Integer
        Get
            Return typeCursidePickupMessage
        End Get
        Set(ByVal value As Integer)
            typeCursidePickupMessage = value
        End Set
    End Property

    Public Property vStoreCursidePhoneNoReceivedMessage() As String
        Get
            Return storeCursidePhoneNoReceivedMessage
        End Get
        Set(ByVal value As String)
            storeCursidePhoneNoReceivedMessage = value
        End Set
    End Property
    Public Property vIsUseStayOption1() As Boolean
        Get
            Return isUseStayOption1
        End Get
        Set(ByVal value As Boolean)
            isUseStayOption1 = value
        End Set
    End Property

    Public Property vStayOptionalName1() As String
        Get
            Return stayOptionalName1
        End Get
        Set(ByVal value As String)
            stayOptionalName1 = value
        End Set
    End Property
    Public Property vIsUseDeliveryOption1() As Boolean
        Get
            Return isUseDeliveryOption1
        End Get
        Set(ByVal value As Boolean)
            isUseDeliveryOption1 = value
        End Set
    End Property

    Public Property vDeliveryOptionalName1() As String
        Get
            Return deliveryOptionalName1
        End Get
        Set(ByVal value As String)
            deliveryOptionalName1 = value
        End Set
    End Property
    Public Property vIsUsePickUpOption1() As Boolean
        Get
            Return isUsePickUpOption1
        End Get
        Set(ByVal value As Boolean)
            isUsePickUpOption1 = value
        End Set
    End Property

    Public Property vPickupOptionalName1() As String
        Get
            Return pickupOptionalName1
        End Get
        Set(ByVal value As String)
            pickupOptionalName1 = value
        End Set
    End Property
    Public Property vIsDisableSelectTimeForWebOrder() As Boolean
        Get
            Return isDisableSelectTimeForWebOrder
        End Get
        Set(ByVal value As Boolean)
            isDisableSelectTimeForWebOrder = value
        End Set
    End Property
    Public Property vEnableStayOrderTypeSelectTable() As Boolean
        Get
            Return enableStayOrderTypeSelectTable
        End Get
        Set(ByVal value As Boolean)
            enableStayOrderTypeSelectTable = value
        End Set
    End Property
    Public Property vEnablePickUpOrderTypeSelectTable() As Boolean
        Get
            Return enablePickUpOrderTypeSelectTable
        End Get
        Set(ByVal value As Boolean)
            enablePickUpOrderTypeSelectTable = value
        End Set
    End Property
    Public Property vDoNotUseStayForWebOrder() As Boolean
        Get
            Return doNotUseStayForWebOrder
        End Get
        Set(ByVal value As Boolean)
            doNotUseStayForWebOrder = value
        End Set
    End Property
    Public Property vDoNotUseDineInForWebOrder() As Boolean
        Get
            Return doNotUseDineInForWebOrder
        End Get
        Set(ByVal value As Boolean)
            doNotUseDineInForWebOrder = value
        End Set
    End Property
    Public Property vIsUseTimeSessionWebOrderDiscount() As Boolean
        Get
            Return isUseTimeSessionWebOrderDiscount
        End Get
        Set(ByVal value As Boolean)
            isUseTimeSessionWebOrderDiscount = value
        End Set
    End Property
    Public Property vWebOrderlunchStrDiscount() As String
        Get
            Return webOrderlunchStrDiscount
        End Get
        Set(ByVal value As String)
            webOrderlunchStrDiscount = value
        End Set
    End Property
    Public Property vWebOrderdinnerStrDiscount() As String
        Get
            Return webOrderdinnerStrDiscount
        End Get
        Set(ByVal value As String)
            webOrderdinnerStrDiscount = value
        End Set
    End Property
    Public Property vWebOrderStrDiscount() As String
        Get
            Return webOrderStrDiscount
        End Get
        Set(ByVal value As String)
            webOrderStrDiscount = value
        End Set
    End Property
    Public Property vIsUseThirdPartyAppForDelivery() As Boolean
        Get
            Return isUseThirdPartyAppForDelivery
        End Get
        Set(ByVal value As Boolean)
            isUseThirdPartyAppForDelivery = value
        End Set
    End Property
    Public Property vDoNotUseDeliveryForWebOrder() As Boolean
        Get
            Return doNotUseDeliveryForWebOrder
        End Get
        Set(ByVal value As Boolean)
            doNotUseDeliveryForWebOrder = value
        End Set
    End Property
    Public Property vDoNotUsePickupForWebOrder() As Boolean
        Get
            Return doNotUsePickupForWebOrder
        End Get
        Set(ByVal value As Boolean)
            doNotUsePickupForWebOrder = value
        End Set
    End Property
    Public Property vWebOrderTimeZone() As String
        Get
            Return webOrderTimeZone
        End Get
        Set(ByVal value As String)
            webOrderTimeZone = value
        End Set
    End Property
    Public Property vIsShowAllMultiStoreLocationOnPageLoad() As Boolean
        Get
            Return isShowAllMultiStoreLocationOnPageLoad
        End Get
        Set(ByVal value As Boolean)
            isShowAllMultiStoreLocationOnPageLoad = value
        End Set
    End Property
    Public Property vGoogleApiKey() As String
        Get
            Return googleApiKey
        End Get
        Set(ByVal value As String)
            googleApiKey = value
        End Set
    End Property
    Public Property vMenuStoreID() As String
        Get
            Return menuStoreID
        End Get
        Set(ByVal value As String)
            menuStoreID = value
        End Set
    End Property
    Public Property vHostBaseUri() As String
        Get
            Return hostBaseUri
        End Get
        Set(ByVal value As String)
            hostBaseUri = value
        End Set
    End Property

    Public Property vDoNotAllowOnlineOrderThisTime() As Boolean
        Get
            Return doNotAllowOnlineOrderThisTime
        End Get
        Set(ByVal value As Boolean)
            doNotAllowOnlineOrderThisTime = value
        End Set
    End Property
    Public Property vDonotAllowOnlineOrderNote() As String
        Get
            Return donotAllowOnlineOrderNote
        End Get
        Set(ByVal value As String)
            donotAllowOnlineOrderNote = value
        End Set
    End Property
    Public Property vDistance() As Double
        Get
            Return distance
        End Get
        Set(ByVal value As Double)
            distance = value
        End Set
    End Property
    Public Property vLatitude() As Double
        Get
            Return Latitude
        End Get
        Set(ByVal value As Double)
            Latitude = value
        End Set
    End Property
    Public Property vLongitude() As Double
        Get
            Return Longitude
        End Get
        Set(ByVal value As Double)
            Longitude = value
        End Set
    End Property
    Public Property vEmailAddress() As String
        Get
            Return emailAddress
        End Get
        Set(ByVal value As String)
            emailAddress = value
        End Set
    End Property
    Public Property vAddress1() As String
        Get
            Return address1
        End Get
        Set(ByVal value As String)
            address1 = value
        End Set
    End Property
    Public Property vAddress2() As String
        Get
            Return address2
        End Get
        Set(ByVal value As String)
            address2 = value
        End Set
    End Property
    Public Property vPhone1() As String
        Get
            Return phone1
        End Get
        Set(ByVal value As String)
            phone1 = value
        End Set
    End Property
    Public Property vPhone2() As String
        Get
            Return phone2
        End Get
        Set(ByVal value As String)
            phone2 = value
        End Set
    End Property
    Public Property vFax1() As String
        Get
            Return fax1
        End Get
        Set(ByVal value As String)
            fax1 = value
        End Set
    End Property
    Public Property vFax2() As String
        Get
            Return fax2
        End Get
        Set(ByVal value As String)
            fax2 = value
        End Set
    End Property
    Public Property vCity() As String
        Get
            Return Me.city
        End Get
        Set(ByVal value As String)
            Me.city = value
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
    Public Property vZipCode() As String
        Get
            Return zipCode
        End Get
        Set(ByVal value As String)
            zipCode = value
        End Set
    End Property
    Public Property vAddressNumber() As String
        Get
            Return addressNumber
        End Get
        Set(ByVal value As String)
            addressNumber = value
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
    Public Property vOpenTime() As Date
        Get
            Return openTime
        End Get
        Set(ByVal value As Date)
            openTime = value
        End Set
    End Property
    Public Property vOpenHours() As Date
        Get
            Return openHours
        End Get
        Set(ByVal value As Date)
            openHours = value
        End Set
    End Property
    Public Property vTitle() As String
        Get
            Return title
        End Get
        Set(ByVal value As String)
            title = value
        End Set
    End Property
    Public Property vWebOrderOpenTime() As Date
        Get
            Return webOrderOpenTime
        End Get
        Set(ByVal value As Date)
            webOrderOpenTime = value
        End Set
    End Property
    Public Property vWebOrderCloseTime() As Date
        Get
            Return webOrderCloseTime
        End Get
        Set(ByVal value As Date)
            webOrderCloseTime = value
        End Set
    End Property
    Public Property vWebOrderCloseTimeNextDay() As Boolean
        Get
            Return webOrderCloseTimeNextDay
        End Get
        Set(ByVal value As Boolean)
            webOrderCloseTimeNextDay = value
        End Set
    End Property

    Public Property vWebOrderOpenTimeDetail() As String
        Get
            Return webOrderOpenTimeDetail
        End Get
        Set(ByVal value As String)
            webOrderOpenTimeDetail = value
        End Set
    End Property
    Public Property vIsUseWeorderOpenTimeDetail() As Boolean
        Get
            Return isUseWeorderOpenTimeDetail
        End Get
        Set(ByVal value As Boolean)
            isUseWeorderOpenTimeDetail = value
        End Set
    End Property

    Public Property vHttpLink() As String
        Get
            Return httpLink
        End Get
        Set(ByVal value As String)
            httpLink = value
        End Set
    End Property

    Public Property vTaxRate() As Double
        Get
            Return taxRate
        End Get
        Set(ByVal value As Double)
            taxRate = value
        End Set
    End Property
    Public Property vTaxForStay() As Double
        Get
            Return taxForStay
        End Get
        Set(ByVal value As Double)
            taxForStay = value
        End Set
    End Property
    Public Property vTaxForToGo() As Double
        Get
            Return taxForToGo
        End Get
        Set(ByVal value As Double)
            taxForToGo = value
        End Set
    End Property
    Public Property vTaxForDelivery() As Double
        Get
            Return taxForDelivery
        End Get
        Set(ByVal value As Double)
            taxForDelivery = value
        End Set
    End Property
    Public Property vTaxForPickUp() As Double
        Get
            Return taxForPickUp
        End Get
        Set(ByVal value As Double)
            taxForPickUp = value
        End Set
    End Property
    Public Property vTaxForDineIn() As Double
        Get
            Return taxForDineIn
        End Get
        Set(ByVal value As Double)
            taxForDineIn = value
        End Set
    End Property
    Public Property vTaxForBar() As Double
        Get
            Return taxForBar
        End Get
        Set(ByVal value As Double)
            taxForBar = value
        End Set
    End Property
    Public Property vAutoGenerateIngredientReportItemTime() As Date
        Get
            Return autoGenerateIngredientReportItemTime
        End Get
        Set(ByVal value As Date)
            autoGenerateIngredientReportItemTime = value
        End Set
    End Property
    Public Property vIsRemotePrint() As Boolean
        Get
            Return isRemotePrint
        End Get
        Set(ByVal value As Boolean)
            isRemotePrint = value
        End Set
    End Property
    Public Property vStoreName() As String
        Get
            Return storeName
        End Get
        Set(ByVal value As String)
            storeName = value
        End Set
    End Property
    Public Property vPackingName() As String
        Get
            Return packingName
        End Get
        Set(ByVal value As String)
            packingName = value
        End Set
    End Property
    Public Property vReceiptName() As String
        Get
            Return receiptName
        End Get
        Set(ByVal value As String)
            receiptName = value
        End Set
    End Property
    Public Property vIsUseStoreForInventory() As Boolean
        Get
            Return isUseStoreForInventory
        End Get
        Set(ByVal value As Boolean)
            isUseStoreForInventory = value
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
    Public Property vXmlSetting() As String
        Get
            Return xmlSetting
        End Get
        Set(ByVal value As String)
            xmlSetting = value
        End Set
    End Property
    Public Property vIsOpenToNextDay() As Boolean
        Get
            Return isOpenToNextDay
        End Get
        Set(ByVal value As Boolean)
            isOpenToNextDay = value
        End Set
    End Property
    Public Property vLastUpdatetime() As Date
        Get
            Return lastUpdatetime
        End Get
        Set(ByVal value As Date)
            lastUpdatetime = value
        End Set
    End Property
    Public Property vStoreOpenTime() As Date
        Get
            Return storeOpenTime
        End Get
        Set(ByVal value As Date)
            storeOpenTime = value
        End Set
    End Property
    Public Property vLastStoreInfoUpdateTime() As Date
        Get
            Return lastStoreInfoUpdateTime
        End Get
        Set(ByVal value As Date)
            lastStoreInfoUpdateTime = value
        End Set
    End Property
    ''' <summary>
    ''' Builds a mailing-style address: number and street on the first line, then address1 on its
    ''' own line only when it is not empty, then city, state and zip. address2 and the phone fields
    ''' are not used. Example: number N, street S, empty address1, city C, state T and zip Z give "N
    ''' S", a CRLF, then "C,T Z".
    ''' </summary>
    Public Overrides Function ToString() As String
        Dim myAddress As String = ""
        myAddress = addressNumber & " " & streetName
        ' VB treats Nothing as equal to "", so both empty and Nothing values of address1 are
        ' skipped. A value made only of spaces still adds a blank-looking line.
        If address1 <> "" Then
            myAddress = myAddress & vbCrLf & address1
        End If
        ' No space follows the comma, and empty parts still leave their separators in place. For
        ' example, a store with no city shows ",T Z".
        myAddress = myAddress & vbCrLf & Me.city & "," & state & " " & zipCode
        Return myAddress
    End Function
End Class

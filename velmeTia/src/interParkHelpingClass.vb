''' <summary>
''' Provides two IComparer(Of Object) sorters for menu lists and one card-transaction record. Both
''' sorters order menuFoodType pairs by the first element of vFoodTypeName and menuDish pairs by the
''' first element of vDishName. When defineVariable.Restaurant.vIsShowMenuNoOnDisplayButton is on,
''' the dish key is prefixed with posCommonApi.getMenuNoInFormat output and a space. Pairs matching
''' no branch compare as equal. CMySort uses VB's &lt; operator and lets exceptions escape.
''' CMyItemSort uses String.Compare, gives menuSubDish pairs their own branch and turns any
''' exception into 0. creditCardTran is a plain get/set holder for one card transaction.
''' </summary>
Public Class CMySort
    Implements IComparer(Of Object)
    Private lngCompType As Integer
    Sub New(ByVal xlngCompType As Integer)
        lngCompType = xlngCompType
    End Sub
    ''' <summary>
    ''' The result comes from two Booleans converted to Integer, where True becomes -1 and False
    ''' becomes 0. So it returns -1 when x's name comes before y's, 1 when it comes after, and 0
    ''' otherwise. Example: x "Apple" with y "Beef" gives -1, and x "Beef" with y "Apple" gives 1.
    ''' </summary>
    Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer(Of Object).Compare
        ' Stays 0 when x and y match neither branch, so such pairs are reported as equal.
        ' List.Sort is not stable, so their final order is not guaranteed.
        Dim result As Integer = 0
        ' VB's And does not short-circuit, so both TypeOf tests always run; with Boolean operands
        ' it still gives the logical and.
        If TypeOf x Is menuFoodType And TypeOf y Is menuFoodType Then
            Dim xItem As menuFoodType = x
            Dim yItem As menuFoodType = y

            ' The < operator on strings follows the Option Compare setting in effect (Binary by
            ' default) and treats Nothing as an empty string, so a missing name sorts before any
            ' non-empty one. Under Binary, uppercase comes before lowercase, so "Beef" sorts ahead
            ' of "apple". If element 0 cannot be read, there is no handler here, so the sort fails
            ' with that exception wrapped in an InvalidOperationException.
            result = CInt(xItem.vFoodTypeName(0) < yItem.vFoodTypeName(0)) - CInt(yItem.vFoodTypeName(0) < xItem.vFoodTypeName(0))
        ElseIf TypeOf x Is menuDish And TypeOf y Is menuDish Or TypeOf x Is menuSubDish And TypeOf y Is menuSubDish Then
            Dim xItem As menuDish = x
            Dim yItem As menuDish = y

            Dim blnRes = 0
            ' The restaurant setting is read on every comparison, and getMenuNoInFormat runs four
            ' times per call on the line below. The repeated TypeOf test keeps the prefixed key to
            ' menuDish pairs.
            If defineVariable.Restaurant.vIsShowMenuNoOnDisplayButton And TypeOf x Is menuDish And TypeOf y Is menuDish Then
                ' The key is the formatted number, a space, then the first dish name. The number
                ' text decides first and the name only breaks ties, so two dishes whose formatted
                ' numbers are equal are ordered by name, as in the else branch.
                blnRes = CInt(posCommonApi.getMenuNoInFormat(xItem.vMenuNo) + " " + xItem.vDishName(0) < posCommonApi.getMenuNoInFormat(yItem.vMenuNo) + " " + yItem.vDishName(0)) - CInt(posCommonApi.getMenuNoInFormat(yItem.vMenuNo) + " " + yItem.vDishName(0) < posCommonApi.getMenuNoInFormat(xItem.vMenuNo) + " " + xItem.vDishName(0))
            Else
                ' Used when the setting is off and for pairs that fail the menuDish test, so only
                ' the first dish name decides.
                blnRes = CInt(xItem.vDishName(0) < yItem.vDishName(0)) - CInt(yItem.vDishName(0) < xItem.vDishName(0))
            End If
            result = blnRes
        End If


        Return result
    End Function

End Class

Public Class CMyItemSort
    Implements IComparer(Of Object)
    Private lngCompType As Integer
    Sub New(ByVal xlngCompType As Integer)
        lngCompType = xlngCompType
    End Sub
    Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer(Of Object).Compare
        ' Each branch assigns result only as its last step, so an exception anywhere in a branch
        ' leaves it at 0 and the pair is returned as equal.
        Dim result As Integer = 0
        ' Any exception, for example from indexing a name with no element 0 or from
        ' getMenuNoInFormat, is caught and discarded. One bad item never aborts the sort; it is
        ' simply treated as equal to the item it was compared with.
        Try
            If TypeOf x Is menuFoodType And TypeOf y Is menuFoodType Then
                Dim xItem As menuFoodType = x
                Dim yItem As menuFoodType = y
                ' String.Compare uses the current culture and is case-sensitive. It can return any
                ' negative or positive number, not only -1 or 1, and sorts Nothing before any
                ' string. Under an English culture "apple" comes before "Beef", the reverse of the
                ' binary < order, so the two sorters can order the same list differently.
                result = String.Compare(xItem.vFoodTypeName(0), yItem.vFoodTypeName(0))
            ElseIf TypeOf x Is menuDish And TypeOf y Is menuDish Then
                Dim xItem As menuDish = x
                Dim yItem As menuDish = y

                Dim blnRes = 0
                ' The TypeOf test matches the branch condition, so only the setting decides the
                ' key. With it on, the key is the formatted menu number, a space and the first
                ' dish name, so equal formatted numbers fall back to comparing names.
                If defineVariable.Restaurant.vIsShowMenuNoOnDisplayButton And TypeOf x Is menuDish And TypeOf y Is menuDish Then
                    blnRes = String.Compare(posCommonApi.getMenuNoInFormat(xItem.vMenuNo) + " " + xItem.vDishName(0), posCommonApi.getMenuNoInFormat(yItem.vMenuNo) + " " + yItem.vDishName(0))
                Else
                    blnRes = String.Compare(xItem.vDishName(0), yItem.vDishName(0))
                End If

                result = blnRes
            ElseIf TypeOf x Is menuSubDish And TypeOf y Is menuSubDish Then
                Dim xItem As menuSubDish = x
                Dim yItem As menuSubDish = y

                result = String.Compare(xItem.vDishName(0), yItem.vDishName(0))
            End If
        Catch ex As System.Exception

        End Try


        Return result
    End Function

End Class


''' <summary>
''' Each property stores and returns its value unchanged. For example, vAmountTotal is not
''' recomputed from vAmountTip, vAmountBalance or vDiscount, so callers that change one amount must
''' update any related one themselves.
''' </summary>
Public Class creditCardTran
    Private ID As String = ""
    Private orderID As String = ""
    ''' <summary>
    ''' creditSeq and orderInvoiceNo are Doubles. They hold whole numbers exactly only up to 2^53,
    ''' and callers needing an Integer must convert explicitly.
    ''' </summary>
    Private creditSeq As Double = 0
    Private orderInvoiceNo As Double = 0
    Private maskAccount As String = "" 'sheet tran
    ''' <summary>
    ''' approvedNum has no initializer, so it starts as Nothing, unlike the other string fields,
    ''' which start empty. Calling an instance method such as Length on vApprovedNum before it is
    ''' set throws a NullReferenceException.
    ''' </summary>
    Private approvedNum As String
    Private uniqueTranSID As String = ""
    Private accountCardType As String = ""
    Private billName As String = ""
    Private amountBalance As Double = 0
    Private operatorName As String = ""
    Private transactionType As String = ""
    Private amountTotal As Double = 0
    Private transactionReference As String = ""
    Private resultMessage As String = ""
    Private account As String = "" 'sheet tran
    Private expDate As String = "" 'sheet tran
    Private amountTip As Double = 0 'sheet tran
    ''' <summary>
    ''' transactionTime, closeBatchDate, lastUpdateTime and sychroTime default to DateTime.MinValue,
    ''' not null, so an unset time must be detected by comparing against that value.
    ''' </summary>
    Private transactionTime As DateTime = Nothing
    Private errorMessage As String = ""
    Private initialOrderByID As String = ""
    Private initialOrderByName As String = ""
    Private typeGroup As String = ""
    Private tableName As String = ""
    Private xmlTran As String = "" 'sheet tran
    Private closeBatchDate As DateTime = Nothing
    Private isSwipe As Boolean = False
    Private tableGroupName As String = ""
    Private tableGroupID As String = ""
    Private serverID As String = ""
    Private tenderType As Integer = 0
    Private remark As String = ""
    Private resultResponse As String = ""
    Private paymentType As String = ""
    Private discount As Double = 0
    Private giftCardTranID As String = ""
    Private lastUpdateTime As DateTime = Nothing
    Private sychroTime As DateTime = Nothing
    Private storeID As String = "" 'this coloumn for input from Server primary

    ''' <summary>
    ''' The EMV fields start empty and are stored as text exactly as given; nothing here parses or
    ''' checks their format.
    ''' </summary>
    Private AuthorizationMode As String = "" 'this coloumn for input from EMV
    Private AID As String = "" 'this coloumn for input from EMV
    Private TVR As String = "" 'this coloumn for input from EMV
    Private IAD As String = "" 'this coloumn for input from EMV
    Private TSI As String = "" 'this coloumn for input from EMV
    Private ARC As String = "" 'this coloumn for input from EMV
    Private CardHolderVerificationMethod As String = "" 'this coloumn for input from EMV
    Private signature As String = "" 'this coloumn for input from EMV

    ''' <summary>
    ''' Starts at -1, so a transaction never given a terminal differs from terminal 0.
    ''' </summary>
    Private terminalNo As Integer = -1

    Private TC As String = "" 'This coloumn for input from User , this transaction had reset for 1 batch
    Private ATC As String = "" 'This coloumn for input from User , this transaction had reset for 1 batch
    Private APPLAB As String = ""   'coloumn  for show on receipt credit


    Private hostCode As String = "" 'UPC
    Private resultCode As String = "" 'UPC


    ''' <summary>
    ''' isFound, isApproved and isPrintReceipt start False and are independent; setting vIsApproved
    ''' does not set isFound or decide printing.
    ''' </summary>
    Private isFound As Boolean = False
    Private isApproved As Boolean = False
    Private isPrintReceipt As Boolean = False

    ''' <summary>
    ''' Nothing until assigned. The property returns the array itself, not a copy, so writing into
    ''' the returned bytes changes this record. A caller must test for Nothing before reading its
    ''' length.
    ''' </summary>
    Private signatureESCPOSData() As Byte = Nothing

    ''' <summary>
    ''' Both temp flags start False and are stored as given; the class does not link one to the
    ''' other.
    ''' </summary>
    Private tempIsOffline As Boolean = False 'Nếu false:thẻ thường hoặc thẻ maglpla khi swipe. true:


    Private tempIsSaveOffline As Boolean = False 'true: thẻ Maglpla sẽ thực hiện isSaveOffline=True lần từ ô submit amount


    Private isBatchClose As Boolean = False '' thêm vào 1 column Creditcard Tracking check record isBatchClose
    Public Property vSignatureESCPOSData() As Byte()
        Get
            Return signatureESCPOSData
        End Get
        Set(ByVal value As Byte())
            signatureESCPOSData = value
        End Set
    End Property

    Public Property vIsBatchClose() As Boolean
        Get
            Return isBatchClose
        End Get
        Set(ByVal value As Boolean)
            isBatchClose = value
        End Set
    End Property

    Public Property vTempIsSaveOffline() As Boolean
        Get
            Return tempIsSaveOffline
        End Get
        Set(ByVal value As Boolean)
            tempIsSaveOffline = value
        End Set
    End Property

    Public Property vTempIsOffline() As Boolean
        Get
            Return tempIsOffline
        End Get
        Set(ByVal value As Boolean)
            tempIsOffline = value
        End Set
    End Property
    Public Property vIsApproved() As Boolean
        Get
            Return isApproved
        End Get
        Set(ByVal value As Boolean)
            isApproved = value
        End Set
    End Property
    Public Property vIsPrintReceipt() As Boolean
        Get
            Return isPrintReceipt
        End Get
        Set(ByVal value As Boolean)
            isPrintReceipt = value
        End Set
    End Property

    Public Property vIsFound() As Boolean
        Get
            Return isFound
        End Get
        Set(ByVal value As Boolean)
            isFound = value
        End Set
    End Property

    Public Property vTC() As String
        Get
            Return TC
        End Get
        Set(ByVal value As String)
            TC = value
        End Set
    End Property
    Public Property vATC() As String
        Get
            Return ATC
        End Get
        Set(ByVal value As String)
            ATC = value
        End Set
    End Property
    Public Property vAPPLAB() As String
        Get
            Return APPLAB
        End Get
        Set(ByVal value As String)
            APPLAB = value
        End Set
    End Property

    Public Property vHostCode() As String
        Get
            Return hostCode
        End Get
        Set(ByVal value As String)
            hostCode = value
        End Set
    End Property
    Public Property vResultCode() As String
        Get
            Return resultCode
        End Get
        Set(ByVal value As String)
            resultCode = value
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

    Public Property vAuthorizationMode() As String
        Get
            Return AuthorizationMode
        End Get
        Set(ByVal value As String)
            AuthorizationMode = value
        End Set
    End Property
    Public Property vAID() As String
        Get
            Return AID
        End Get
        Set(ByVal value As String)
            AID = value
        End Set
    End Property

    Public Property vTVR() As String
        Get
            Return TVR
        End Get
        Set(ByVal value As String)
            TVR = value
        End Set
    End Property

    Public Property vIAD() As String
        Get
            Return IAD
        End Get
        Set(ByVal value As String)
            IAD = value
        End Set
    End Property

    Public Property vTSI() As String
        Get
            Return TSI
        End Get
        Set(ByVal value As String)
            TSI = value
        End Set
    End Property

    Public Property vARC() As String
        Get
            Return ARC
        End Get
        Set(ByVal value As String)
            ARC = value
        End Set
    End Property

    Public Property vCardHolderVerificationMethod() As String
        Get
            Return CardHolderVerificationMethod
        End Get
        Set(ByVal value As String)
            CardHolderVerificationMethod = value
        End Set
    End Property

    Public Property vSignature() As String
        Get
            Return signature
        End Get
        Set(ByVal value As String)
            signature = value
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
    Public Property vSychroTime() As DateTime
        Get
            Return sychroTime
        End Get
        Set(ByVal value As DateTime)
            sychroTime = value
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
    '' Thêm giá trị discount và giftCardTranID
    Public Property vDiscount() As Double
        Get
            Return discount
        End Get
        Set(ByVal value As Double)
            discount = value
        End Set
    End Property
    ''' <summary>
    ''' Written without parentheses and with a setter lacking ByVal, this property behaves the same
    ''' as the others, since VB passes setter values by value by default.
    ''' </summary>
    Public Property vGiftCardTranID As String
        Get
            Return giftCardTranID
        End Get
        Set(value As String)
            giftCardTranID = value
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
    Public Property vResultResponse() As String
        Get
            Return resultResponse
        End Get
        Set(ByVal value As String)
            resultResponse = value
        End Set
    End Property
    Public Property vPaymentType() As String
        Get
            Return paymentType
        End Get
        Set(ByVal value As String)
            paymentType = value
        End Set
    End Property
    Public Property vTenderType() As Integer
        Get
            Return tenderType
        End Get
        Set(ByVal value As Integer)
            tenderType = value
        End Set
    End Property
    Public Property vServerID() As String
        Get
            Return serverID
        End Get
        Set(ByVal value As String)
            serverID = value
        End Set
    End Property
    Public Property vTableGroupID() As String
        Get
            Return tableGroupID
        End Get
        Set(ByVal value As String)
            tableGroupID = value
        End Set
    End Property
    Public Property vTableGroupName() As String
        Get
            Return tableGroupName
        End Get
        Set(ByVal value As String)
            tableGroupName = value
        End Set
    End Property
    Public Property vIsSwipe() As Boolean
        Get
            Return isSwipe
        End Get
        Set(ByVal value As Boolean)
            isSwipe = value
        End Set
    End Property
    ''' <summary>
    ''' VB names are case-insensitive, so callers can also write this property as vCloseBatchDate.
    ''' </summary>
    Public Property vcloseBatchDate() As DateTime
        Get
            Return closeBatchDate
        End Get
        Set(ByVal value As DateTime)
            closeBatchDate = value
        End Set
    End Property
    Public Property vInitialOrderByID() As String
        Get
            Return initialOrderByID
        End Get
        Set(ByVal value As String)
            initialOrderByID = value
        End Set
    End Property
    Public Property vInitialOrderByName() As String
        Get
            Return initialOrderByName
        End Get
        Set(ByVal value As String)
            initialOrderByName = value
        End Set
    End Property
    Public Property vTypeGroup() As String
        Get
            Return typeGroup
        End Get
        Set(ByVal value As String)
            typeGroup = value
        End Set
    End Property
    Public Property vTableName() As String
        Get
            Return tableName
        End Get
        Set(ByVal value As String)
            tableName = value
        End Set
    End Property
    Public Property vXmlTran() As String
        Get
            Return xmlTran
        End Get
        Set(ByVal value As String)
            xmlTran = value
        End Set
    End Property

    Public Property vErrorMessage() As String
        Get
            Return errorMessage
        End Get
        Set(ByVal value As String)
            errorMessage = value
        End Set
    End Property

    Public Property vTransactionTime() As DateTime
        Get
            Return transactionTime
        End Get
        Set(ByVal value As DateTime)
            transactionTime = value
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
    Public Property vAmountTip() As Double
        Get
            Return amountTip
        End Get
        Set(ByVal value As Double)
            amountTip = value
        End Set
    End Property
    Public Property vExpDate() As String
        Get
            Return expDate
        End Get
        Set(ByVal value As String)
            expDate = value
        End Set
    End Property
    Public Property vAccount() As String
        Get
            Return account
        End Get
        Set(ByVal value As String)
            account = value
        End Set
    End Property
    Public Property vResultMessage() As String
        Get
            Return resultMessage
        End Get
        Set(ByVal value As String)
            resultMessage = value
        End Set
    End Property
    Public Property vTransactionReference() As String
        Get
            Return transactionReference
        End Get
        Set(ByVal value As String)
            transactionReference = value
        End Set
    End Property
    Public Property vTransactionType() As String
        Get
            Return transactionType
        End Get
        Set(ByVal value As String)
            transactionType = value
        End Set
    End Property
    Public Property vAmountTotal() As Double
        Get
            Return amountTotal
        End Get
        Set(ByVal value As Double)
            amountTotal = value
        End Set
    End Property
    Public Property vOperatorName() As String
        Get
            Return operatorName
        End Get
        Set(ByVal value As String)
            operatorName = value
        End Set
    End Property
    Public Property vAmountBalance() As Double
        Get
            Return amountBalance
        End Get
        Set(ByVal value As Double)
            amountBalance = value
        End Set
    End Property
    Public Property vBillName() As String
        Get
            Return billName
        End Get
        Set(ByVal value As String)
            billName = value
        End Set
    End Property
    Public Property vAccountCardType() As String
        Get
            Return accountCardType
        End Get
        Set(ByVal value As String)
            accountCardType = value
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
    Public Property vCreditSeq() As Double
        Get
            Return creditSeq
        End Get
        Set(ByVal value As Double)
            creditSeq = value
        End Set
    End Property
    Public Property vOrderInvoiceNo() As Double
        Get
            Return orderInvoiceNo
        End Get
        Set(ByVal value As Double)
            orderInvoiceNo = value
        End Set
    End Property
    Public Property vMaskAccount() As String
        Get
            Return maskAccount
        End Get
        Set(ByVal value As String)
            maskAccount = value
        End Set
    End Property
    Public Property vApprovedNum() As String
        Get
            Return approvedNum
        End Get
        Set(ByVal value As String)
            approvedNum = value
        End Set
    End Property
    Public Property vUniqueTranSID() As String
        Get
            Return uniqueTranSID
        End Get
        Set(ByVal value As String)
            uniqueTranSID = value
        End Set
    End Property

End Class

''' <summary>
''' Holds the settings of one menu category: two name slots, parent and department links, display
''' options, discount and special-price setup, coupon and reward rules, mixed-and-match grouping,
''' and image data. Every property simply stores and returns its field, so rules between fields,
''' such as the discount dates versus the enable flag, are applied by whatever code reads the
''' object. The constructor only guarantees that both name slots hold empty strings rather than
''' Nothing.
''' </summary>
Public Class category

    Private categoryID As String = ""
    ''' <summary>
    ''' Two-slot name array, indices 0 and 1, filled with empty strings by the constructor.
    ''' </summary>
    Private name(1) As String
    ''' <summary>
    ''' The parent ID defaults to empty; this class does not check that the ID refers to another
    ''' category or that parent links form no loop.
    ''' </summary>
    Private parentID As String = ""
    Private isOverRideProperty As Boolean = False
    Private doNotShowButton As Boolean = False
    Private familyGroup As String = ""

    ''' <summary>
    ''' Raw XML kept as text; nothing here parses or validates it, so malformed XML is stored as
    ''' given.
    ''' </summary>
    Private xmlCategory As String = ""
    Public Property vXmlCategory() As String
        Get
            Return xmlCategory
        End Get
        Set(ByVal value As String)
            xmlCategory = value
        End Set
    End Property

    Private isEnableDisc As Boolean = False
    Public Property vIsEnableDisc() As Boolean
        Get
            Return isEnableDisc
        End Get
        Set(ByVal value As Boolean)
            isEnableDisc = value
        End Set
    End Property

    ''' <summary>
    ''' Nothing for DateTime is MinValue, so both ends of the discount range start at that minimum;
    ''' no member checks that the start comes before the end.
    ''' </summary>
    Private discDateFrom As DateTime = Nothing
    Public Property vDiscDateFrom() As DateTime
        Get
            Return discDateFrom
        End Get
        Set(ByVal value As DateTime)
            discDateFrom = value
        End Set
    End Property

    Private discDateTo As DateTime = Nothing
    Public Property vDiscDateTo() As DateTime
        Get
            Return discDateTo
        End Get
        Set(ByVal value As DateTime)
            discDateTo = value
        End Set
    End Property


    ''' <summary>
    ''' Bound 6 gives seven flags, indices 0 to 6, all False at first; the getter returns the live
    ''' array, and the setter takes an array of any length.
    ''' </summary>
    Private disc(6) As Boolean
    Public Property vDisc() As Boolean()
        Get
            Return disc
        End Get
        Set(ByVal value As Boolean())
            disc = value
        End Set
    End Property

    ''' <summary>
    ''' The discount is stored as text rather than as a number; no parsing or format check happens
    ''' here.
    ''' </summary>
    Private strDiscount As String = ""
    Public Property vStrDiscount() As String
        Get
            Return strDiscount
        End Get
        Set(ByVal value As String)
            strDiscount = value
        End Set
    End Property

    Private isEnableSpecialPrice As Boolean = False
    Public Property vIsEnableSpecialPrice() As Boolean
        Get
            Return isEnableSpecialPrice
        End Get
        Set(ByVal value As Boolean)
            isEnableSpecialPrice = value
        End Set
    End Property

    Private xmlSpecialPrice As String = ""
    Public Property vXmlSpecialPrice() As String
        Get
            Return xmlSpecialPrice
        End Get
        Set(ByVal value As String)
            xmlSpecialPrice = value
        End Set
    End Property
    Private isNoRewardPoint As Boolean = False
    Private position As Integer = 0
    Private isStorePayTax As Boolean = False
    Private isNoCoupon As Boolean = False
    Private isProductCoupon As Boolean = False
    Private strCouponAmount As String = ""
    Private isOkUseCoupon As Boolean = False
    Private isSpecialPriceForCoupon As Boolean = False
    ''' <summary>
    ''' The coupon special price is a Double starting at 0 and is kept apart from its enable flag,
    ''' so a value can sit here while the flag is False.
    ''' </summary>
    Private specialPriceForCoupon As Double = 0
    Private mixedAndMatchID As String = ""
    Private mixedAndMatchName As String = ""
    Private mixedAndMatchName2 As String = ""
    ''' <summary>
    ''' image holds a string while tempImage holds any Object; the two are stored separately, and
    ''' neither is filled from the other here.
    ''' </summary>
    Private image As String = ""
    Private tempImage As Object = Nothing
    Private limitSpecialPrice As Boolean = False
    Private departmentID As String = ""
    ''' <summary>
    ''' Held as a Double with default 0, not as a Boolean, so the property passes any numeric value
    ''' through unchanged; the detail field below works the same way.
    ''' </summary>
    Private isPrintCategoryTotalOnSummary As Double = 0

    Private isPrintCategoryDetailOnSummary As Double = 0
    Private doNotAcceptCreditCard As Boolean = False
    Private doNotOverrideDepartmentProperty As Boolean = False

    Public Property vDoNotOverrideDepartmentProperty() As Boolean
        Get
            Return doNotOverrideDepartmentProperty
        End Get
        Set(ByVal value As Boolean)
            doNotOverrideDepartmentProperty = value
        End Set
    End Property



    Public Property vDoNotAcceptCreditCard() As Boolean
        Get
            Return doNotAcceptCreditCard
        End Get
        Set(ByVal value As Boolean)
            doNotAcceptCreditCard = value
        End Set
    End Property

    Public Property vIsPrintCategoryTotalOnSummary() As Double
        Get
            Return isPrintCategoryTotalOnSummary
        End Get
        Set(ByVal value As Double)
            isPrintCategoryTotalOnSummary = value
        End Set
    End Property
    Public Property vIsPrintCategoryDetailOnSummary() As Double
        Get
            Return isPrintCategoryDetailOnSummary
        End Get
        Set(ByVal value As Double)
            isPrintCategoryDetailOnSummary = value
        End Set
    End Property
    Public Property vDepartmentID() As String
        Get
            Return departmentID
        End Get
        Set(ByVal value As String)
            departmentID = value
        End Set
    End Property


    Public Property vLimitSpecialPrice() As Boolean
        Get
            Return limitSpecialPrice
        End Get
        Set(ByVal value As Boolean)
            limitSpecialPrice = value
        End Set
    End Property

    Public Property vImage() As String
        Get
            Return image
        End Get
        Set(ByVal value As String)
            image = value
        End Set
    End Property
    Public Property vTempImage() As Object
        Get
            Return tempImage
        End Get
        Set(ByVal value As Object)
            tempImage = value
        End Set
    End Property

    ''' <summary>
    ''' The mixed-and-match ID and its two names are stored independently; nothing here looks the
    ''' names up from the ID.
    ''' </summary>
    Public Property vMixedAndMatchID() As String
        Get
            Return mixedAndMatchID
        End Get
        Set(ByVal value As String)
            mixedAndMatchID = value
        End Set
    End Property
    Public Property vMixedAndMatchName() As String
        Get
            Return mixedAndMatchName
        End Get
        Set(ByVal value As String)
            mixedAndMatchName = value
        End Set
    End Property
    Public Property vMixedAndMatchName2() As String
        Get
            Return mixedAndMatchName2
        End Get
        Set(ByVal value As String)
            mixedAndMatchName2 = value
        End Set
    End Property

    Public Property vIsSpecialPriceForCoupon() As Boolean
        Get
            Return isSpecialPriceForCoupon
        End Get
        Set(ByVal value As Boolean)
            isSpecialPriceForCoupon = value
        End Set
    End Property
    Public Property vSpecialPriceForCoupon() As Double
        Get
            Return specialPriceForCoupon
        End Get
        Set(ByVal value As Double)
            specialPriceForCoupon = value
        End Set
    End Property
    Public Property vIsOkUseCoupon() As Boolean
        Get
            Return isOkUseCoupon
        End Get
        Set(ByVal value As Boolean)
            isOkUseCoupon = value
        End Set
    End Property

    Public Property vIsProductCoupon() As Boolean
        Get
            Return isProductCoupon
        End Get
        Set(ByVal value As Boolean)
            isProductCoupon = value
        End Set
    End Property
    Public Property vStrCouponAmount() As String
        Get
            Return strCouponAmount
        End Get
        Set(ByVal value As String)
            strCouponAmount = value
        End Set
    End Property
    Public Property vIsNoCoupon() As Boolean
        Get
            Return isNoCoupon
        End Get
        Set(ByVal value As Boolean)
            isNoCoupon = value
        End Set
    End Property


    Public Property vIsStorePayTax() As Boolean
        Get
            Return isStorePayTax
        End Get
        Set(ByVal value As Boolean)
            isStorePayTax = value
        End Set
    End Property

    ''' <summary>
    ''' Position is an Integer starting at 0; nothing here keeps positions unique across categories.
    ''' </summary>
    Public Property vPosition() As Integer
        Get
            Return position
        End Get
        Set(ByVal value As Integer)
            position = value
        End Set
    End Property

    Public Property vIsNoRewardPoint() As Boolean
        Get
            Return isNoRewardPoint
        End Get
        Set(ByVal value As Boolean)
            isNoRewardPoint = value
        End Set
    End Property


    ''' <summary>
    ''' The property name keeps the field's lower-case spelling; VB name lookup ignores case, so
    ''' vFamilyGroup resolves here too.
    ''' </summary>
    Public Property vfamilyGroup() As String
        Get
            Return familyGroup
        End Get
        Set(ByVal value As String)
            familyGroup = value
        End Set
    End Property

    Public Property vdoNotShowButton() As Boolean
        Get
            Return doNotShowButton
        End Get
        Set(ByVal value As Boolean)
            doNotShowButton = value
        End Set
    End Property

    Public Property vIsOverRideProperty() As Boolean
        Get
            Return isOverRideProperty
        End Get
        Set(ByVal value As Boolean)
            isOverRideProperty = value
        End Set
    End Property

    Public Property vParentID() As String
        Get
            Return parentID
        End Get
        Set(ByVal value As String)
            parentID = value
        End Set
    End Property

    ''' <summary>
    ''' categoryID is set to the same empty string its initializer already gives it; the name slots,
    ''' which would otherwise start as Nothing, become empty strings.
    ''' </summary>
    Sub New()
        Me.categoryID = ""
        name(0) = ""
        name(1) = ""
    End Sub

    Public Property vCategoryID() As String
        Get
            Return categoryID
        End Get
        Set(ByVal value As String)
            categoryID = value
        End Set
    End Property


    ''' <summary>
    ''' Returns the array itself, so assigning vName(0) writes straight into this category;
    ''' assigning a new array replaces it, and the constructor's empty-string guarantee then holds
    ''' only if the new array provides it.
    ''' </summary>
    Public Property vName() As String()
        Get
            Return name
        End Get
        Set(ByVal value As String())
            name = value
        End Set
    End Property

End Class

''' <summary>
''' Describes one on-screen button and the item it stands for: text in two slots, a price held both
''' as a number and as text, sizes, colors, an image source, selection options, and the dish and
''' order objects tied to it. Each property just stores and returns a value, so every link between
''' fields, such as price versus strPrice or width versus UISizeWidth, is kept by the code that
''' fills the object. Reference members (arrays, lists, the dish and the order) are returned live,
''' so changes made through a getter reach this instance directly.
''' </summary>
Public Class buttonLayout
    Private ID As String = ""
    Public Property vID() As String
        Get
            Return ID
        End Get
        Set(ByVal value As String)
            ID = value
        End Set
    End Property
    ''' <summary>
    ''' Declared with Dim and no type, which at class level makes a private Object field that can
    ''' hold any value, including Nothing.
    ''' </summary>
    Dim obj = Nothing
    Public Property vObj As Object
        Get
            Return obj
        End Get
        Set(ByVal value As Object)
            obj = value
        End Set
    End Property

    Private price As Double = 0
    Public Property vPrice() As Double
        Get
            Return price
        End Get
        Set(ByVal value As Double)
            price = value
        End Set
    End Property
    Private menuNo As String = ""
    Public Property vMenuNo() As String
        Get
            Return menuNo
        End Get
        Set(ByVal value As String)
            menuNo = value
        End Set
    End Property

    Private imagePath As String = ""
    Public Property vImagePath() As String
        Get
            Return imagePath
        End Get
        Set(ByVal value As String)
            imagePath = value
        End Set
    End Property

    ''' <summary>
    ''' Two-slot array, indices 0 and 1, whose elements start as Nothing rather than as empty
    ''' strings; the getter returns the array itself, so writing vName(0) changes this button's
    ''' text, and the setter accepts an array of any length.
    ''' </summary>
    Private name(1) As String
    Public Property vName() As String()
        Get
            Return name
        End Get
        Set(ByVal value As String())
            name = value
        End Set
    End Property


    ''' <summary>
    ''' Same shape and rules as the name array: two slots that start as Nothing, returned live, and
    ''' replaceable by an array of any length.
    ''' </summary>
    Private subName(1) As String
    Public Property vSubName() As String()
        Get
            Return subName
        End Get
        Set(ByVal value As String())
            subName = value
        End Set
    End Property


    Private color As String = ""
    Public Property vColor() As String
        Get
            Return color
        End Get
        Set(ByVal value As String)
            color = value
        End Set
    End Property

    ''' <summary>
    ''' Position is a Double, so fractional values are kept exactly as given.
    ''' </summary>
    Private position As Double = 0
    Public Property vPosition() As Double
        Get
            Return position
        End Get
        Set(ByVal value As Double)
            position = value
        End Set
    End Property

    Private xmlData As String = ""
    Public Property vXmlData() As String
        Get
            Return xmlData
        End Get
        Set(ByVal value As String)
            xmlData = value
        End Set
    End Property

    Private type As Integer = 0
    Public Property vType() As Integer
        Get
            Return type
        End Get
        Set(ByVal value As Integer)
            type = value
        End Set
    End Property


    Private sizeImage As Integer = 0
    Public Property vSizeImage() As Integer
        Get
            Return sizeImage
        End Get
        Set(ByVal value As Integer)
            sizeImage = value
        End Set
    End Property


    ''' <summary>
    ''' Flag only; this class loads no image itself, neither from imagePath nor from anywhere else.
    ''' </summary>
    Private isGetImageFromSql As Boolean = False
    Public Property vIsGetImageFromSql() As Boolean
        Get
            Return isGetImageFromSql
        End Get
        Set(ByVal value As Boolean)
            isGetImageFromSql = value
        End Set
    End Property

    ''' <summary>
    ''' Starts at -1, which lies outside every zero-based index, so code can tell an index that was
    ''' never assigned apart from index 0.
    ''' </summary>
    Private itemIndex As Integer = -1
    Public Property vItemIndex() As Integer
        Get
            Return itemIndex
        End Get
        Set(ByVal value As Integer)
            itemIndex = value
        End Set
    End Property

    Private isRequireSelection As Boolean = False
    Public Property vIsRequireSelection() As Boolean
        Get
            Return isRequireSelection
        End Get
        Set(ByVal value As Boolean)
            isRequireSelection = value
        End Set
    End Property
    ''' <summary>
    ''' Each instance builds its own empty ArrayList, so two buttons share a selection list only if
    ''' a caller assigns the same list to both; ArrayList holds untyped items.
    ''' </summary>
    Private selectListItem As ArrayList = New ArrayList
    Public Property vSelectListItem() As ArrayList
        Get
            Return selectListItem
        End Get
        Set(ByVal value As ArrayList)
            selectListItem = value
        End Set
    End Property

    ''' <summary>
    ''' Works like the selection list: a separate, initially empty ArrayList for each instance,
    ''' returned live by the getter.
    ''' </summary>
    Private comboList As ArrayList = New ArrayList
    Public Property vComboList() As ArrayList
        Get
            Return comboList
        End Get
        Set(ByVal value As ArrayList)
            comboList = value
        End Set
    End Property

    Private currentButtonIndex As Integer = -1
    Public Property vCurrentButtonIndex() As Integer
        Get
            Return currentButtonIndex
        End Get
        Set(ByVal value As Integer)
            currentButtonIndex = value
        End Set
    End Property

    Private width As Integer = 0
    Public Property vWidth() As Integer
        Get
            Return width
        End Get
        Set(ByVal value As Integer)
            width = value
        End Set
    End Property

    Private height As Integer = 0
    Public Property vHeight() As Integer
        Get
            Return height
        End Get
        Set(ByVal value As Integer)
            height = value
        End Set
    End Property

    ''' <summary>
    ''' The dish size for the item and the one for its sub-dishes both start at 5 and are stored
    ''' independently.
    ''' </summary>
    Private dishSize As Integer = 5
    Public Property vDishSize() As Integer
        Get
            Return dishSize
        End Get
        Set(ByVal value As Integer)
            dishSize = value
        End Set
    End Property

    ''' <summary>
    ''' Quantity is a Double starting at 1, so fractional quantities are allowed; limitedQty beside
    ''' it is a whole number starting at 0.
    ''' </summary>
    Private qty As Double = 1
    Public Property vQty() As Double
        Get
            Return qty
        End Get
        Set(ByVal value As Double)
            qty = value
        End Set
    End Property

    Private limitedQty As Integer = 0
    Public Property vLimitedQty() As Integer
        Get
            Return limitedQty
        End Get
        Set(ByVal value As Integer)
            limitedQty = value
        End Set
    End Property

    Private description As String = ""
    Public Property vDescription() As String
        Get
            Return description
        End Get
        Set(ByVal value As String)
            description = value
        End Set
    End Property

    ''' <summary>
    ''' No initializer, but a Boolean field defaults to False anyway.
    ''' </summary>
    Private isPopUpSelectSizeWithRequest As Boolean
    Public Property vIsPopUpSelectSizeWithRequest() As Boolean
        Get
            Return isPopUpSelectSizeWithRequest
        End Get
        Set(ByVal value As Boolean)
            isPopUpSelectSizeWithRequest = value
        End Set
    End Property

    Private isMultiSelection As Boolean = False
    Public Property vIsMultiSelection() As Boolean
        Get
            Return isMultiSelection
        End Get
        Set(ByVal value As Boolean)
            isMultiSelection = value
        End Set
    End Property


    ''' <summary>
    ''' Creating a buttonLayout also constructs a new menuDish and a new order, so each button owns
    ''' its own pair and any work those constructors do runs once per button.
    ''' </summary>
    Private menuDish As New menuDish
    Public Property vMenuDish() As menuDish
        Get
            Return menuDish
        End Get
        Set(ByVal value As menuDish)
            menuDish = value
        End Set
    End Property

    Private localOrder As New order
    Public Property vLocalOrder() As order
        Get
            Return localOrder
        End Get
        Set(ByVal value As order)
            localOrder = value
        End Set
    End Property
    Private dishSizeForSubDish As Integer = 5
    Public Property vDishSizeForSubDish() As Integer
        Get
            Return dishSizeForSubDish
        End Get
        Set(ByVal value As Integer)
            dishSizeForSubDish = value
        End Set
    End Property

    ''' <summary>
    ''' The total price is a separately stored value; no member here computes it from price and
    ''' quantity.
    ''' </summary>
    Private totalPrice As Double = 0
    Public Property vTotalPrice() As Double
        Get
            Return totalPrice
        End Get
        Set(ByVal value As Double)
            totalPrice = value
        End Set
    End Property

    ''' <summary>
    ''' Text form of a price, stored on its own; setting vPrice does not update it, and setting it
    ''' does not update vPrice.
    ''' </summary>
    Private strPrice As String = ""
    Public Property vStrPrice() As String
        Get
            Return strPrice
        End Get
        Set(ByVal value As String)
            strPrice = value
        End Set
    End Property

    ''' <summary>
    ''' Both colors are untyped Object fields starting as Nothing, so any color type, or none, can
    ''' be stored, and callers must cast when reading.
    ''' </summary>
    Private backGroundColor = Nothing
    Public Property vBackGroundColor As Object
        Get
            Return backGroundColor
        End Get
        Set(ByVal value As Object)
            backGroundColor = value
        End Set
    End Property

    Private foreColor = Nothing
    Public Property vForeColor As Object
        Get
            Return foreColor
        End Get
        Set(ByVal value As Object)
            foreColor = value
        End Set
    End Property

    ''' <summary>
    ''' The UI width and height are stored apart from vWidth and vHeight; the class does not keep
    ''' the pairs equal.
    ''' </summary>
    Private UISizeWidth As Integer = 0
    Public Property vUISizeWidth() As Integer
        Get
            Return UISizeWidth
        End Get
        Set(ByVal value As Integer)
            UISizeWidth = value
        End Set
    End Property

    Private UISizeHeight As Integer = 0
    Public Property vUISizeHeight() As Integer
        Get
            Return UISizeHeight
        End Get
        Set(ByVal value As Integer)
            UISizeHeight = value
        End Set
    End Property
    Private isDisplayAllSelection As Boolean = False
    Public Property vIsDisplayAllSelection() As Boolean
        Get
            Return isDisplayAllSelection
        End Get
        Set(ByVal value As Boolean)
            isDisplayAllSelection = value
        End Set
    End Property

    ''' <summary>
    ''' Integer action code starting at 0; the class gives the values no meaning.
    ''' </summary>
    Private takeAction As Integer = 0

    Public Property vTakeAction() As Integer
        Get
            Return takeAction
        End Get
        Set(ByVal value As Integer)
            takeAction = value
        End Set
    End Property

    Private itemID As String = ""
    Public Property vItemID() As String
        Get
            Return itemID
        End Get
        Set(ByVal value As String)
            itemID = value
        End Set
    End Property
    Private strTip As String = ""
    Public Property vStrTip() As String
        Get
            Return strTip
        End Get
        Set(ByVal value As String)
            strTip = value
        End Set
    End Property

End Class

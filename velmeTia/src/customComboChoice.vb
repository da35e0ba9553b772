''' <summary>
''' Holds the state of one combo choice as plain get/set properties. It keeps the candidate items
''' and chosen items as untyped Object lists, the current button index, layout width and height,
''' dish and sub-dish sizes, quantity, limit, a running group quantity, a total price, and the dish
''' and order it belongs to. Nothing here enforces the flags or limits. Code that selects items must
''' check vLimitedQty, vIsMultiSelection, vDoNotAllowMultiQuantitySelection and vTypeButton itself.
''' </summary>
Public Class customComboChoice
    Private isRequireSelection As Boolean = False
    ''' <summary>
    ''' Each instance starts with its own empty lists. The getters hand out the list objects
    ''' themselves, so adding to or clearing vSelectListItem changes this object's state. The
    ''' setters replace the reference, which lets two choices share one list.
    ''' </summary>
    Private selectListItem As New List(Of Object)
    Private comboList As New List(Of Object)
    ''' <summary>
    ''' Starts at -1, which is not a valid list index, so a reader must check it before indexing
    ''' into vComboList.
    ''' </summary>
    Private currentButtonIndex As Integer = -1

    Private width As Integer = 0
    Private height As Integer = 0
    ''' <summary>
    ''' Both size fields start at 5 and are set independently, so changing one never changes the
    ''' other.
    ''' </summary>
    Private dishSize As Integer = 5
    ''' <summary>
    ''' qty is a Double starting at 1 while limitedQty is an Integer starting at 0, so comparing
    ''' them widens the limit to Double.
    ''' </summary>
    Private qty As Double = 1
    Private limitedQty As Integer = 0
    Private description As String = ""
    Private isPopUpSelectSizeWithRequest As Boolean
    Private isMultiSelection As Boolean = False
    ''' <summary>
    ''' A new menuDish and a new order are built with every instance, even when a caller replaces
    ''' them through the setters straight away.
    ''' </summary>
    Private menuDish As New menuDish
    Private localOrder As New order
    Private dishSizeForSubDish As Integer = 5

    Private totalPrice As Double = 0
    ''' <summary>
    ''' New String(1) {} declares an upper bound of 1, which gives two elements, both Nothing. So
    ''' vName(0) and vName(1) exist but hold no text until set.
    ''' </summary>
    Private name() As String = New String(1) {}
    Private obj As Object = Nothing

    Private currentTotalGroupQty As Double = 0

    Public Property vCurrentTotalGroupQty() As Double
        Get
            Return currentTotalGroupQty
        End Get
        Set(ByVal value As Double)
            currentTotalGroupQty = value
        End Set
    End Property
    Public Property vObj() As Object
        Get
            Return obj
        End Get
        Set(ByVal value As Object)
            obj = value
        End Set
    End Property
    Public Property vName() As String()
        Get
            Return name
        End Get
        Set(ByVal value As String())
            name = value
        End Set
    End Property
    Public Property vIsRequireSelection() As Boolean
        Get
            Return isRequireSelection
        End Get
        Set(ByVal value As Boolean)
            isRequireSelection = value
        End Set
    End Property
    Public Property vSelectListItem() As List(Of Object)
        Get
            Return selectListItem
        End Get
        Set(ByVal value As List(Of Object))
            selectListItem = value
        End Set
    End Property
    Public Property vComboList() As List(Of Object)
        Get
            Return comboList
        End Get
        Set(ByVal value As List(Of Object))
            comboList = value
        End Set
    End Property
    Public Property vCurrentButtonIndex() As Integer
        Get
            Return currentButtonIndex
        End Get
        Set(ByVal value As Integer)
            currentButtonIndex = value
        End Set
    End Property


    Public Property vWidth() As Integer
        Get
            Return width
        End Get
        Set(ByVal value As Integer)
            width = value
        End Set
    End Property
    Public Property vHeight() As Integer
        Get
            Return height
        End Get
        Set(ByVal value As Integer)
            height = value
        End Set
    End Property
    Public Property vDishSize() As Integer
        Get
            Return dishSize
        End Get
        Set(ByVal value As Integer)
            dishSize = value
        End Set
    End Property
    Public Property vQty() As Double
        Get
            Return qty
        End Get
        Set(ByVal value As Double)
            qty = value
        End Set
    End Property
    Public Property vLimitedQty() As Integer
        Get
            Return limitedQty
        End Get
        Set(ByVal value As Integer)
            limitedQty = value
        End Set
    End Property
    ''' <summary>
    ''' VB names are case-insensitive, so Description here is the description field declared above.
    ''' </summary>
    Public Property vDescription() As String
        Get
            Return Description
        End Get
        Set(ByVal value As String)
            Description = value
        End Set
    End Property
    Public Property vIsPopUpSelectSizeWithRequest() As Boolean
        Get
            Return isPopUpSelectSizeWithRequest
        End Get
        Set(ByVal value As Boolean)
            isPopUpSelectSizeWithRequest = value
        End Set
    End Property
    Public Property vIsMultiSelection() As Boolean
        Get
            Return isMultiSelection
        End Get
        Set(ByVal value As Boolean)
            isMultiSelection = value
        End Set
    End Property
    Public Property vMenuDish() As menuDish
        Get
            Return menuDish
        End Get
        Set(ByVal value As menuDish)
            menuDish = value
        End Set
    End Property
    Public Property vLocalOrder() As order
        Get
            Return localOrder
        End Get
        Set(ByVal value As order)
            localOrder = value
        End Set
    End Property
    Public Property vDishSizeForSubDish() As Integer
        Get
            Return dishSizeForSubDish
        End Get
        Set(ByVal value As Integer)
            dishSizeForSubDish = value
        End Set
    End Property
    Public Property vTotalPrice() As Double
        Get
            Return totalPrice
        End Get
        Set(ByVal value As Double)
            totalPrice = value
        End Set
    End Property

    Private doNotAllowMultiQuantitySelection As Boolean = False
    Public Property vDoNotAllowMultiQuantitySelection() As Boolean
        Get
            Return doNotAllowMultiQuantitySelection
        End Get
        Set(ByVal value As Boolean)
            doNotAllowMultiQuantitySelection = value
        End Set
    End Property

    ''' <summary>
    ''' No property rejects values outside the three listed, so any integer can be stored.
    ''' </summary>
    Private typeButton As Integer = 0 '0: đang show combo, 1 : cho phép chọn tối đa 1 món,2 : cho phép chọn nhiều món
    Public Property vTypeButton() As Integer
        Get
            Return typeButton
        End Get
        Set(ByVal value As Integer)
            typeButton = value
        End Set
    End Property
End Class

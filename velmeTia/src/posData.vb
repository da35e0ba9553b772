''' <summary>
''' Holds one in-memory set of point-of-sale reference data: store and terminal records, menu dishes
''' with their sub-dish and food-type lists, printers, users, table groups, sections and tables, tax
''' IDs, two misc lists and a server time value. Every field starts as a new empty list or new
''' object, and each public property is a plain getter and setter over one field, with no copying or
''' validation. Callers therefore share the stored references. Items added to a list obtained
''' through a getter are seen by every other reader of this instance, while assigning through a
''' setter swaps in a new list that earlier holders of the old reference will not see. Nothing here
''' loads the data or needs a call order, so filling it is up to the code that uses the class.
''' </summary>
Public Class posData

    ''' <summary>
    ''' Created up front so vLocalStoreInfo returns an object, not Nothing, before any setter runs;
    ''' the same holds for the terminal and for every list below.
    ''' </summary>
    Private localStoreInfo As New storeInfo
    Private localTerminal As New terminalInfo
    ''' <summary>
    ''' The four menuFoodType lists are kept apart by category: all dishes, accessory, request and
    ''' cooking style. Nothing here links them to the matching sub-dish lists.
    ''' </summary>
    Private locallistMenuAllDishFoodTypeID As New List(Of menuFoodType)
    Private locallistMenuAccessoryFoodType As New List(Of menuFoodType)
    Private locallistMenuRequestFoodType As New List(Of menuFoodType)
    Private locallistMenuCookingStyleFoodType As New List(Of menuFoodType)
    Private locallistMenu As New List(Of menuDish)
    Private locallistMenuAccessory As New List(Of menuSubDish)
    Private locallistMenuRequest As New List(Of menuSubDish)
    Private locallistMenuCookingStyle As New List(Of menuSubDish)
    ''' <summary>
    ''' locallistRstAllPrinter and localListAllRstPrinter are two independent lists with separate
    ''' properties, so filling one leaves the other unchanged.
    ''' </summary>
    Private locallistRstAllPrinter As New List(Of printerInfo)
    Private localListAllRstPrinter As New List(Of printerInfo)
    Private locallistGroupUser As New List(Of userInfo)
    Private localAllTableGroupGloble As New List(Of tableGroup)
    Private locallistAllTableSection As New List(Of tableSection)
    Private locallistAllTableGloble As New List(Of table)
    Private locallistMenuAuotSubDish As New List(Of menuSubDish)
    Private locallistAllDishTaxID As New List(Of taxID)
    Private localListAllReason As New List(Of misc)
    Private localListAllSystemAndPrintName As New List(Of misc)
    ''' <summary>
    ''' Set from the local clock when the object is built, so until vLocalServerTime is assigned it
    ''' holds the construction time and no value from anywhere else.
    ''' </summary>
    Private localServerTime As DateTime = DateTime.Now
    ''' <summary>
    ''' Kept separate from the accessory, request, cooking-style and locallistMenuAuotSubDish lists;
    ''' nothing in this class merges them into it.
    ''' </summary>
    Private localListMenuSubDish As New List(Of menuSubDish)

    ''' <summary>
    ''' Returns the live list, not a copy, so Add or Clear on the result changes this object's state
    ''' directly.
    ''' </summary>
    Public Property vLocalListMenuSubDish As List(Of menuSubDish)
        Get
            Return localListMenuSubDish
        End Get
        Set(ByVal value As List(Of menuSubDish))
            ' Stores whatever is passed, Nothing included, and the getter then returns that same
            ' value.
            localListMenuSubDish = value
        End Set
    End Property

    ''' <summary>
    ''' DateTime is a value type, so unlike the list properties, reading this gives a copy and a
    ''' change must go back through the setter.
    ''' </summary>
    Public Property vLocalServerTime As DateTime
        Get
            Return localServerTime
        End Get
        Set(ByVal value As DateTime)
            localServerTime = value
        End Set
    End Property

    Public Property vLocalListAllRstPrinter As List(Of printerInfo)
        Get
            Return localListAllRstPrinter
        End Get
        Set(ByVal value As List(Of printerInfo))
            localListAllRstPrinter = value
        End Set
    End Property

    Public Property vLocalStoreInfo As storeInfo
        Get
            Return localStoreInfo
        End Get
        Set(ByVal value As storeInfo)
            localStoreInfo = value
        End Set
    End Property

    Public Property vLocalTerminal As terminalInfo
        Get
            Return localTerminal
        End Get
        Set(ByVal value As terminalInfo)
            localTerminal = value
        End Set
    End Property

    Public Property vLocallistMenuAllDishFoodTypeID As List(Of menuFoodType)
        Get
            Return locallistMenuAllDishFoodTypeID
        End Get
        Set(ByVal value As List(Of menuFoodType))
            locallistMenuAllDishFoodTypeID = value
        End Set
    End Property

    Public Property vLocallistMenuAccessoryFoodType As List(Of menuFoodType)
        Get
            Return locallistMenuAccessoryFoodType
        End Get
        Set(ByVal value As List(Of menuFoodType))
            locallistMenuAccessoryFoodType = value
        End Set
    End Property

    Public Property vLocallistMenuRequestFoodType As List(Of menuFoodType)
        Get
            Return locallistMenuRequestFoodType
        End Get
        Set(ByVal value As List(Of menuFoodType))
            locallistMenuRequestFoodType = value
        End Set
    End Property

    Public Property vLocallistMenuCookingStyleFoodType As List(Of menuFoodType)
        Get
            Return locallistMenuCookingStyleFoodType
        End Get
        Set(ByVal value As List(Of menuFoodType))
            locallistMenuCookingStyleFoodType = value
        End Set
    End Property

    ''' <summary>
    ''' Holds menuDish items, while the accessory, request and cooking-style properties below hold
    ''' menuSubDish items, so code that walks a dish and its options reads more than one list.
    ''' </summary>
    Public Property vLocallistMenu As List(Of menuDish)
        Get
            Return locallistMenu
        End Get
        Set(ByVal value As List(Of menuDish))
            locallistMenu = value
        End Set
    End Property

    Public Property vLocallistMenuAccessory As List(Of menuSubDish)
        Get
            Return locallistMenuAccessory
        End Get
        Set(ByVal value As List(Of menuSubDish))
            locallistMenuAccessory = value
        End Set
    End Property

    Public Property vLocallistMenuRequest As List(Of menuSubDish)
        Get
            Return locallistMenuRequest
        End Get
        Set(ByVal value As List(Of menuSubDish))
            locallistMenuRequest = value
        End Set
    End Property

    Public Property vLocallistMenuCookingStyle As List(Of menuSubDish)
        Get
            Return locallistMenuCookingStyle
        End Get
        Set(ByVal value As List(Of menuSubDish))
            locallistMenuCookingStyle = value
        End Set
    End Property

    Public Property vLocallistRstAllPrinter As List(Of printerInfo)
        Get
            Return locallistRstAllPrinter
        End Get
        Set(ByVal value As List(Of printerInfo))
            locallistRstAllPrinter = value
        End Set
    End Property

    Public Property vLocallistGroupUser As List(Of userInfo)
        Get
            Return locallistGroupUser
        End Get
        Set(ByVal value As List(Of userInfo))
            locallistGroupUser = value
        End Set
    End Property

    ''' <summary>
    ''' Table data is spread over three unrelated lists for groups, sections and tables; any link
    ''' between them has to come from the element types, since this class keeps none.
    ''' </summary>
    Public Property vLocalAllTableGroupGloble As List(Of tableGroup)
        Get
            Return localAllTableGroupGloble
        End Get
        Set(ByVal value As List(Of tableGroup))
            localAllTableGroupGloble = value
        End Set
    End Property

    Public Property vLocallistAllTableSection As List(Of tableSection)
        Get
            Return locallistAllTableSection
        End Get
        Set(ByVal value As List(Of tableSection))
            locallistAllTableSection = value
        End Set
    End Property

    Public Property vLocallistAllTableGloble As List(Of table)
        Get
            Return locallistAllTableGloble
        End Get
        Set(ByVal value As List(Of table))
            locallistAllTableGloble = value
        End Set
    End Property

    Public Property vLocallistMenuAuotSubDish As List(Of menuSubDish)
        Get
            Return locallistMenuAuotSubDish
        End Get
        Set(ByVal value As List(Of menuSubDish))
            locallistMenuAuotSubDish = value
        End Set
    End Property

    Public Property vLocallistAllDishTaxID As List(Of taxID)
        Get
            Return locallistAllDishTaxID
        End Get
        Set(ByVal value As List(Of taxID))
            locallistAllDishTaxID = value
        End Set
    End Property

    ''' <summary>
    ''' vLocalListAllReason and vLocalListAllSystemAndPrintName both hold misc items, so the list a
    ''' caller reads from, not the element type, tells which kind of entry it is.
    ''' </summary>
    Public Property vLocalListAllReason As List(Of misc)
        Get
            Return localListAllReason
        End Get
        Set(ByVal value As List(Of misc))
            localListAllReason = value
        End Set
    End Property

    Public Property vLocalListAllSystemAndPrintName As List(Of misc)
        Get
            Return localListAllSystemAndPrintName
        End Get
        Set(ByVal value As List(Of misc))
            localListAllSystemAndPrintName = value
        End Set
    End Property

End Class

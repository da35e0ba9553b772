''' <summary>
''' Holds one menu item for the point-of-sale. Plain properties mirror typed fields such as prices
''' per size, names, sub-dishes, ingredients, inventory, discount and tax settings. Many further
''' options live as tags inside the vXmlDish string and are read and written through
''' posCommonApi.getSingleTagXml and updateAndAddFieldForXml. Most tag readers wrap the lookup in
''' Try and fall back to a fixed default (False, 0, "" or -1) when the lookup or conversion throws;
''' several setters have no Try and let errors reach the caller. The counting methods combine the
''' auto accessory, auto request and auto dish settings with per-size command blocks in the XML to
''' tell how many selections an item needs. Replacing vXmlDish wholesale replaces every XML-backed
''' value at once, including what vTimeSectionID returns.
''' </summary>
Public Class menuDish
    Private itemID As String = ""
    Private menuNo As String = ""
    Private abbr As String = ""
    ''' <summary>
    ''' Starts as an empty list, as do subDish, dishName, ingredient and comboSubDish, so reads
    ''' through their properties never see Nothing unless a caller assigns Nothing through the
    ''' setter.
    ''' </summary>
    Private dishPrice As New List(Of Double)
    Private introduction As String = ""
    Private foodTypeID As String = ""
    Private image As String = ""
    ''' <summary>
    ''' Defaults to "Control", a .NET known system colour name, rather than an empty string, so a
    ''' colour lookup on a fresh dish has a real name to work with.
    ''' </summary>
    Private color As String = "Control"
    Private foodType As String = ""
    ''' <summary>
    ''' Starts at -1 rather than 0, as do printToWhere, inStock, reOrder and defaultAccessorySize,
    ''' so a fresh dish never reports 0 for these until a caller sets it.
    ''' </summary>
    Private defaultSize As Integer = -1
    Private printToWhere As Integer = -1
    Private position As Integer = 0
    Private subDish As New List(Of menuSubDish)
    Private dishName As New List(Of String)
    Private ingredient As New List(Of dishRelate)
    Private isAutoAccessory As Boolean = False
    Private isSelectAccessorySize As Boolean = False
    Private numberOfAccessory As Integer = 0
    Private isAutoRequest As Boolean = False
    Private isSelectRequestSize As Boolean = False
    Private numberOfRequest As Integer = 0
    Private isOpenPrice As Boolean = False
    Private isScaleItem As Boolean = False
    Private defaultAccessorySize As Integer = -1
    Private strItemDiscount As String = ""
    Private enableItemDiscount As Boolean = False
    Private enableItemScheduleDiscount As Boolean = False
    Private taxID As String = ""
    Private accessoryFT As String = ""
    Private requestFT As String = ""
    Private isInventory As Boolean = False
    ''' <summary>
    ''' inStock and reOrder are Double, so stock levels and reorder points may be fractional
    ''' quantities as well as whole counts.
    ''' </summary>
    Private inStock As Double = -1
    Private reOrder As Double = -1
    Private cookingStyleFt As String = ""
    Private comboSubDish As New List(Of menuSubDish)
    Private isUseAdvancePrice As Boolean = False
    Private strAdvancePrice As String = ""
    Private storeID As String = ""
    ''' <summary>
    ''' Assigning Nothing to a Date gives Date.MinValue, so a dish whose update time was never set
    ''' reports that minimum date rather than a null.
    ''' </summary>
    Private lastUpdateTime As Date = Nothing
    Private isWebOrder As Boolean = False
    Private isSpicy As Boolean = False
    Private isAutoDish As Boolean = False
    Private autoDishFtID As String = ""
    Private numOfAutoDish As Integer = 0
    ''' <summary>
    ''' Backing string for every tag-based setting further down; the get methods read tags out of it
    ''' and the set methods pass it, with a tag name and value, to updateAndAddFieldForXml.
    ''' </summary>
    Private xmlDish As String = ""
    Private typeDish As Integer = 0
    Private typeDishGroup As Integer = 0
    Private displayName As String = ""
    Private isUseDefaultPrice As Boolean = False
    Private linkToAnotherFoodType As String = ""
    Private netWeight As Double = 0
    Private unitForItem As String = ""
    Private displayName2 As String = ""
    Private isOutOfStock As Boolean = False
    Private groupDisc As Integer = 0
    Private inActive As Boolean = False
    Private doNotShowOnReceipt As Boolean = False
    Private doNotDiscount As Boolean = False
    Private code As String = ""
    ''' <summary>
    ''' Written by the vTimeSectionID setter, but that property's getter ignores this field and
    ''' reads the timeSectionID tag from the XML instead.
    ''' </summary>
    Private timeSectionID As String = ""

    ''' <summary>
    ''' Backed by the XML rather than the field: the getter goes through getTimeSectionID, so
    ''' replacing vXmlDish afterwards changes what this returns even though the field keeps the old
    ''' value.
    ''' </summary>
    Public Property vTimeSectionID() As String
        Get
            Return getTimeSectionID()
        End Get
        Set(ByVal Value As String)
            ' The XML tag is written first, then the field; only the tag is read back by the
            ' getter.
            setTimeSectionID(Value)
            timeSectionID = Value
        End Set
    End Property
    Public Property vCode() As String
        Get
            Return code
        End Get
        Set(ByVal Value As String)
            code = Value
        End Set
    End Property


    ''' <summary>
    ''' Plain field, separate from getDoNotDiscount, which reads a doNotDiscount tag from the XML;
    ''' setting one does not change the other.
    ''' </summary>
    Public Property vDoNotDiscount() As Boolean
        Get
            Return doNotDiscount
        End Get
        Set(ByVal Value As Boolean)
            doNotDiscount = Value
        End Set
    End Property

    Public Property vDoNotShowOnReceipt() As Boolean
        Get
            Return doNotShowOnReceipt
        End Get
        Set(ByVal Value As Boolean)
            doNotShowOnReceipt = Value
        End Set
    End Property

    Public Property vInActive() As Boolean
        Get
            Return inActive
        End Get
        Set(ByVal Value As Boolean)
            inActive = Value
        End Set
    End Property

    Public Property vGroupDisc() As Integer
        Get
            Return groupDisc
        End Get
        Set(ByVal Value As Integer)
            groupDisc = Value
        End Set
    End Property

    Public Property vIsOutOfStock() As Boolean
        Get
            Return isOutOfStock
        End Get
        Set(ByVal Value As Boolean)
            isOutOfStock = Value
        End Set
    End Property

    Public Property vNetWeight() As Double
        Get
            Return netWeight
        End Get
        Set(ByVal Value As Double)
            netWeight = Value
        End Set
    End Property

    Public Property vUnitForItem() As String
        Get
            Return unitForItem
        End Get
        Set(ByVal Value As String)
            unitForItem = Value
        End Set
    End Property

    Public Property vDisplayName2() As String
        Get
            Return displayName2
        End Get
        Set(ByVal Value As String)
            displayName2 = Value
        End Set
    End Property

    Public Property vLinkToAnotherFoodType() As String
        Get
            Return linkToAnotherFoodType
        End Get
        Set(ByVal Value As String)
            linkToAnotherFoodType = Value
        End Set
    End Property

    Public Property vIsUseDefaultPrice() As Boolean
        Get
            Return isUseDefaultPrice
        End Get
        Set(ByVal Value As Boolean)
            isUseDefaultPrice = Value
        End Set
    End Property


    Public Property vTypeDishGroup() As Integer
        Get
            Return typeDishGroup
        End Get
        Set(ByVal Value As Integer)
            typeDishGroup = Value
        End Set
    End Property

    Public Property vDisplayName() As String
        Get
            Return displayName
        End Get
        Set(ByVal Value As String)
            displayName = Value
        End Set
    End Property

    Public Property vTypeDish() As Integer
        Get
            Return typeDish
        End Get
        Set(ByVal Value As Integer)
            typeDish = Value
        End Set
    End Property

    Public Property vXmlDish() As String
        Get
            Return xmlDish
        End Get
        Set(ByVal Value As String)
            xmlDish = Value
        End Set
    End Property

    Public Property vIsAutoDish() As Boolean
        Get
            Return isAutoDish
        End Get
        Set(ByVal Value As Boolean)
            isAutoDish = Value
        End Set
    End Property

    Public Property vAutoDishFtID() As String
        Get
            Return autoDishFtID
        End Get
        Set(ByVal Value As String)
            autoDishFtID = Value
        End Set
    End Property

    Public Property vNumOfAutoDish() As Integer
        Get
            Return numOfAutoDish
        End Get
        Set(ByVal Value As Integer)
            numOfAutoDish = Value
        End Set
    End Property

    Public Property vIsWebOrder() As Boolean
        Get
            Return isWebOrder
        End Get
        Set(ByVal Value As Boolean)
            isWebOrder = Value
        End Set
    End Property

    Public Property vIsSpicy() As Boolean
        Get
            Return isSpicy
        End Get
        Set(ByVal Value As Boolean)
            isSpicy = Value
        End Set
    End Property
    Public Property vLastUpdateTime() As Date
        Get
            Return lastUpdateTime
        End Get
        Set(ByVal Value As Date)
            lastUpdateTime = Value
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

    Public Property vStrAdvancePrice() As String
        Get
            Return strAdvancePrice
        End Get
        Set(ByVal Value As String)
            strAdvancePrice = Value
        End Set
    End Property

    Public Property vIsUseAdvancePrice() As Boolean
        Get
            Return isUseAdvancePrice
        End Get
        Set(ByVal Value As Boolean)
            isUseAdvancePrice = Value
        End Set
    End Property

    ''' <summary>
    ''' Returns the stored list itself, not a copy, so adding or removing entries through this
    ''' property changes the dish's combo sub-dishes directly.
    ''' </summary>
    Public Property vComboSubDish() As List(Of menuSubDish)
        Get
            Return comboSubDish
        End Get
        Set(ByVal Value As List(Of menuSubDish))
            comboSubDish = Value
        End Set
    End Property
    Public Property vCookingStyleFt() As String
        Get
            Return cookingStyleFt
        End Get
        Set(ByVal Value As String)
            cookingStyleFt = Value
        End Set
    End Property
    Public Property vReOrder() As Double
        Get
            Return reOrder
        End Get
        Set(ByVal Value As Double)
            reOrder = Value
        End Set
    End Property
    Public Property vInStock() As Double
        Get
            Return inStock
        End Get
        Set(ByVal Value As Double)
            inStock = Value
        End Set
    End Property
    Public Property vIsInventory() As Boolean
        Get
            Return isInventory
        End Get
        Set(ByVal Value As Boolean)
            isInventory = Value
        End Set
    End Property

    Public Property vRequestFT() As String
        Get
            Return requestFT
        End Get
        Set(ByVal Value As String)
            requestFT = Value
        End Set
    End Property
    Public Property vAccessoryFT() As String
        Get
            Return accessoryFT
        End Get
        Set(ByVal Value As String)
            accessoryFT = Value
        End Set
    End Property
    Public Property vTaxID() As String
        Get
            Return Me.taxID
        End Get
        Set(ByVal Value As String)
            Me.taxID = Value
        End Set
    End Property
    Public Property vEnableItemScheduleDiscount() As Boolean
        Get
            Return enableItemScheduleDiscount
        End Get
        Set(ByVal Value As Boolean)
            enableItemScheduleDiscount = Value
        End Set
    End Property

    Public Property vEnableItemDiscount() As Boolean
        Get
            Return enableItemDiscount
        End Get
        Set(ByVal Value As Boolean)
            enableItemDiscount = Value
        End Set
    End Property

    Public Property vStrItemDiscount() As String
        Get
            Return strItemDiscount
        End Get
        Set(ByVal Value As String)
            strItemDiscount = Value
        End Set
    End Property

    Public Property vDefaultAccessorySize() As Integer
        Get
            Return defaultAccessorySize
        End Get
        Set(ByVal Value As Integer)
            defaultAccessorySize = Value
        End Set
    End Property
    Public Property vIsScaleItem() As Boolean
        Get
            Return isScaleItem
        End Get
        Set(ByVal Value As Boolean)
            isScaleItem = Value
        End Set
    End Property
    Public Property vIsOpenPrice() As Boolean
        Get
            Return isOpenPrice
        End Get
        Set(ByVal Value As Boolean)
            isOpenPrice = Value
        End Set
    End Property
    Public Property vNumberOfRequest() As Integer
        Get
            Return numberOfRequest
        End Get
        Set(ByVal Value As Integer)
            numberOfRequest = Value
        End Set
    End Property

    Public Property vIsSelectRequestSize() As Boolean
        Get
            Return isSelectRequestSize
        End Get
        Set(ByVal Value As Boolean)
            isSelectRequestSize = Value
        End Set
    End Property
    Public Property vIsAutoRequest() As Boolean
        Get
            Return isAutoRequest
        End Get
        Set(ByVal Value As Boolean)
            isAutoRequest = Value
        End Set
    End Property

    Public Property vNumberOfAccessory() As Integer
        Get
            Return numberOfAccessory
        End Get
        Set(ByVal Value As Integer)
            numberOfAccessory = Value
        End Set
    End Property

    Public Property vIsSelectAccessorySize() As Boolean
        Get
            Return isSelectAccessorySize
        End Get
        Set(ByVal Value As Boolean)
            isSelectAccessorySize = Value
        End Set
    End Property

    Public Property vIsAutoAccessory() As Boolean
        Get
            Return isAutoAccessory
        End Get
        Set(ByVal Value As Boolean)
            isAutoAccessory = Value
        End Set
    End Property

    Public Property vItemID() As String
        Get
            Return itemID
        End Get
        Set(ByVal Value As String)
            itemID = Value
        End Set
    End Property

    Public Property vMenuNo() As String
        Get
            Return menuNo
        End Get
        Set(ByVal Value As String)
            menuNo = Value
        End Set
    End Property

    Public Property vAbbr() As String
        Get
            Return abbr
        End Get
        Set(ByVal Value As String)
            abbr = Value
        End Set
    End Property

    Public Property vIntroduction() As String
        Get
            Return introduction
        End Get
        Set(ByVal Value As String)
            introduction = Value
        End Set
    End Property

    Public Property vFoodTypeID() As String
        Get
            Return foodTypeID
        End Get
        Set(ByVal Value As String)
            foodTypeID = Value
        End Set
    End Property

    Public Property vImage() As String
        Get
            Return image
        End Get
        Set(ByVal Value As String)
            image = Value
        End Set
    End Property

    Public Property vColor() As String
        Get
            Return color
        End Get
        Set(ByVal Value As String)
            color = Value
        End Set
    End Property

    Public Property vFoodType() As String
        Get
            Return foodType
        End Get
        Set(ByVal Value As String)
            foodType = Value
        End Set
    End Property

    Public Property vDefaultSize() As Integer
        Get
            Return defaultSize
        End Get
        Set(ByVal Value As Integer)
            defaultSize = Value
        End Set
    End Property

    Public Property vPrintToWhere() As Integer
        Get
            Return printToWhere
        End Get
        Set(ByVal Value As Integer)
            printToWhere = Value
        End Set
    End Property

    Public Property vPosition() As Integer
        Get
            Return position
        End Get
        Set(ByVal Value As Integer)
            position = Value
        End Set
    End Property

    ''' <summary>
    ''' Returns the stored list itself, so callers that modify it alter this dish's sub-dishes; the
    ''' same holds for vDishName, vIngredient and vDishPrice.
    ''' </summary>
    Public Property vSubDish() As List(Of menuSubDish)
        Get
            Return subDish
        End Get
        Set(ByVal Value As List(Of menuSubDish))
            subDish = Value
        End Set
    End Property

    Public Property vDishName() As List(Of String)
        Get
            Return dishName
        End Get
        Set(ByVal Value As List(Of String))
            dishName = Value
        End Set
    End Property
    Public Property vIngredient() As List(Of dishRelate)
        Get
            Return ingredient
        End Get
        Set(ByVal Value As List(Of dishRelate))
            ingredient = Value
        End Set
    End Property

    Public Property vDishPrice() As List(Of Double)
        Get
            Return dishPrice
        End Get
        Set(ByVal Value As List(Of Double))
            dishPrice = Value
        End Set
    End Property

    Public Function linkToSubFoodType() As String
        ' Set before the Try so that an exception inside getSingleTagXml leaves the result as ""
        ' without needing an assignment in the Catch.
        linkToSubFoodType = ""
        Try
            linkToSubFoodType = posCommonApi.getSingleTagXml(vXmlDish, "linkToSubFoodType")
        Catch ex As Exception
        End Try
    End Function
    Public Function getPopUpSelectSizeWithRequestName() As String
        getPopUpSelectSizeWithRequestName = ""
        Try
            getPopUpSelectSizeWithRequestName = posCommonApi.getSingleTagXml(vXmlDish, "PopUpSelectSizeWithRequestName")
        Catch ex As Exception
            getPopUpSelectSizeWithRequestName = ""
        End Try
    End Function
    ''' <summary>
    ''' Only a tag whose numeric value equals 1 sets True; any other value, or an exception, leaves
    ''' the function result at its Boolean default of False.
    ''' </summary>
    Public Function isSubDish() As Boolean
        Try
            If posCommonApi.Val(posCommonApi.getSingleTagXml(vXmlDish, "isSubDish")) = 1 Then
                isSubDish = True
            End If
        Catch ex As Exception
        End Try
    End Function
    ''' <summary>
    ''' The tag name is built from the argument, so initActionCookingStyle 2 looks up the tag
    ''' "cookingStyleFt2"; a missing tag or an exception yields "".
    ''' </summary>
    Public Function getCookingStyleFt(ByVal initActionCookingStyle As Integer) As String
        getCookingStyleFt = ""
        Try
            getCookingStyleFt = POSCommonApi.getSingleTagXml(vXmlDish, "cookingStyleFt" & initActionCookingStyle)
        Catch ex As Exception
            getCookingStyleFt = ""
        End Try
    End Function
    ''' <summary>
    ''' Writes the isBuffetDish tag that getIsBuffetDish reads back; any exception is swallowed, so
    ''' a failed write gives no signal to the caller.
    ''' </summary>
    Public Sub setIsBuffetDish(ByVal initIsBuffetDish As Boolean)
        Try
            POSCommonApi.updateAndAddFieldForXml(vXmlDish, "isBuffetDish", initIsBuffetDish, True)
        Catch ex As Exception
        End Try
    End Sub
    Public Function getIsBuffetDish() As Boolean
        getIsBuffetDish = False
        Try
            ' The tag text is converted to Boolean implicitly; text that cannot convert throws,
            ' and the Catch turns that into False.
            getIsBuffetDish = POSCommonApi.getSingleTagXml(vXmlDish, "isBuffetDish")
        Catch ex As Exception
            getIsBuffetDish = False
        End Try
    End Function
    ''' <summary>
    ''' Reads the doNotDiscount tag from the XML, not the vDoNotDiscount field; with no initial
    ''' assignment the result is the Boolean default False unless the conversion succeeds.
    ''' </summary>
    Public Function getDoNotDiscount() As Boolean
        Try
            getDoNotDiscount = POSCommonApi.getSingleTagXml(vXmlDish, "doNotDiscount")
        Catch ex As Exception
            getDoNotDiscount = False
        End Try
    End Function

    ''' <summary>
    ''' Returns the limitSubdish tag text as stored, without parsing it; "" when the lookup throws.
    ''' </summary>
    Public Function getLimitSubdish() As String
        getLimitSubdish = ""
        Try
            getLimitSubdish = POSCommonApi.getSingleTagXml(Me.vXmlDish, "limitSubdish")
        Catch ex As Exception
            getLimitSubdish = ""
        End Try
    End Function

#Region "Count As Guest"
    ''' <summary>
    ''' Reads the isPrintQtyCount tag and converts it to Boolean; a missing or unconvertible value
    ''' ends in False through the Catch.
    ''' </summary>
    Public Function isPrintQtyCount() As Boolean
        isPrintQtyCount = False
        Try
            isPrintQtyCount = POSCommonApi.getSingleTagXml(Me.vXmlDish, "isPrintQtyCount")
        Catch ex As Exception
            isPrintQtyCount = False
        End Try
    End Function
    ''' <summary>
    ''' Returns whether the tag was written; a failure gives False.
    ''' </summary>
    Public Function setIsPrintQtyCount(initIsPrintQtyCount As Boolean) As Boolean
        Try
            Return POSCommonApi.updateAndAddFieldForXml(Me.vXmlDish, "isPrintQtyCount", initIsPrintQtyCount, True)
        Catch ex As Exception
        End Try
    End Function

    ''' <summary>
    ''' Returns the raw doNotPrint text rather than a Boolean, since setDoNotPrint stores a String
    ''' value under the same tag.
    ''' </summary>
    Public Function getDoNotPrint() As String
        Try
            getDoNotPrint = POSCommonApi.getSingleTagXml(Me.vXmlDish, "doNotPrint")
        Catch ex As Exception
            getDoNotPrint = ""
        End Try
    End Function

    ''' <summary>
    ''' Returns the result of updateAndAddFieldForXml; if that throws, the Catch falls through and
    ''' the function returns its Boolean default, False.
    ''' </summary>
    Public Function setDoNotPrint(initDoNotPrint As String) As Boolean
        Try
            Return POSCommonApi.updateAndAddFieldForXml(Me.vXmlDish, "doNotPrint", initDoNotPrint, True)
        Catch ex As Exception
        End Try
    End Function

    ''' <summary>
    ''' Uses the tag name "CountAsGuest", which setCountAsGuest writes with the same spelling; both
    ''' must change together if the tag is renamed.
    ''' </summary>
    Public Function isCountAsGuest() As Boolean
        isCountAsGuest = False
        Try
            isCountAsGuest = POSCommonApi.getSingleTagXml(Me.vXmlDish, "CountAsGuest")
        Catch ex As Exception
            isCountAsGuest = False
        End Try
    End Function
    Public Function setCountAsGuest(initIsCountAsGuest As Boolean) As Boolean
        Try
            Return POSCommonApi.updateAndAddFieldForXml(Me.vXmlDish, "CountAsGuest", initIsCountAsGuest, True)
        Catch ex As Exception
        End Try
    End Function
#End Region

#Region "Additional Options"
    ''' <summary>
    ''' Returns the whole additionalOptions block as text; callers such as
    ''' getTotalListAddtionOptionsRequireSelectopmCount parse the option entries out of it.
    ''' </summary>
    Public Function getAdditionalOptions() As String
        getAdditionalOptions = ""
        Try
            getAdditionalOptions = POSCommonApi.getSingleTagXml(Me.vXmlDish, "additionalOptions")
        Catch ex As Exception
            getAdditionalOptions = ""
        End Try
    End Function
#End Region
#Region "Additional Related Dish FT"
    Public Function getAdditionalRelatedDishFt() As String
        getAdditionalRelatedDishFt = ""
        Try
            getAdditionalRelatedDishFt = POSCommonApi.getSingleTagXml(Me.vXmlDish, "additionalRelatedDishFt")
        Catch ex As Exception
            getAdditionalRelatedDishFt = ""
        End Try
    End Function
#End Region

#Region "Time Section Allow Dish Order For Dine-in"

    ''' <summary>
    ''' Source of truth for vTimeSectionID; returns "" when the lookup throws.
    ''' </summary>
    Public Function getTimeSectionID() As String
        getTimeSectionID = ""
        Try
            getTimeSectionID = posCommonApi.getSingleTagXml(Me.vXmlDish, "timeSectionID")
        Catch ex As Exception
            getTimeSectionID = ""
        End Try
    End Function
    ''' <summary>
    ''' Paired with getTimeSectionID; exceptions are swallowed, so a failed write leaves
    ''' vTimeSectionID's field updated but the tag unchanged.
    ''' </summary>
    Public Sub setTimeSectionID(ByVal initTimeSectionID As String)
        Try
            posCommonApi.updateAndAddFieldForXml(Me.vXmlDish, "timeSectionID", initTimeSectionID, True)
        Catch ex As Exception

        End Try
    End Sub
#End Region

#Region "Is Self Order Ads Item"
    ''' <summary>
    ''' Converts the isSelfOrderAds tag to Boolean, falling back to False on any exception.
    ''' </summary>
    Public Function getIsSelfOrderAds() As Boolean
        getIsSelfOrderAds = False
        Try
            getIsSelfOrderAds = POSCommonApi.getSingleTagXml(Me.vXmlDish, "isSelfOrderAds")
        Catch ex As Exception
            getIsSelfOrderAds = False
        End Try
    End Function
#End Region
#Region "Free Item For Order Total"
    ''' <summary>
    ''' The tag text goes through posCommonApi.Val and is then rounded to two decimals by
    ''' myMathRound; any exception gives 0.
    ''' </summary>
    Public Function getfreeItemForOrderTotal() As Double
        getfreeItemForOrderTotal = 0
        Try
            getfreeItemForOrderTotal = posCommonApi.myMathRound(posCommonApi.Val(posCommonApi.getSingleTagXml(Me.vXmlDish, "freeItemForOrderTotal")), 2)
        Catch ex As Exception
            getfreeItemForOrderTotal = 0
        End Try
    End Function

    ''' <summary>
    ''' Stores the Double as given; rounding happens only when getfreeItemForOrderTotal reads it
    ''' back.
    ''' </summary>
    Public Sub setFreeItemForOrderTotal(initfreeItemForOrderTotal As Double)
        Try
            POSCommonApi.updateAndAddFieldForXml(Me.vXmlDish, "freeItemForOrderTotal", initfreeItemForOrderTotal, True)
        Catch ex As Exception

        End Try
    End Sub
#End Region
    Public Sub setCalories(initCalories As Double)
        Try
            POSCommonApi.updateAndAddFieldForXml(Me.vXmlDish, "calories", initCalories, True)
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Returns -1 when the calories tag is empty; if the text cannot convert to Double the
    ''' assignment throws and the result also stays -1.
    ''' </summary>
    Public Function getCalories() As Double
        getCalories = -1
        Try
            ' The tag is looked up twice, once to test for empty text and once to convert it.
            If POSCommonApi.getSingleTagXml(Me.vXmlDish, "calories") <> "" Then
                getCalories = POSCommonApi.getSingleTagXml(Me.vXmlDish, "calories")
            End If
        Catch ex As Exception
        End Try
    End Function
#Region "No Reward Point"
    ''' <summary>
    ''' Unlike the Try-wrapped setters, any exception from updateAndAddFieldForXml here reaches the
    ''' caller; setNoRedeemRewardPoint and the later set methods in the xml region behave the same.
    ''' </summary>
    Public Sub setNoRewardPoint(ByVal initIsNoRewardPoint As Boolean)
        posCommonApi.updateAndAddFieldForXml(Me.vXmlDish, "noRewardPoint", initIsNoRewardPoint, True)
    End Sub

    Public Function isNoRewardPoint() As Boolean
        isNoRewardPoint = False
        Try
            isNoRewardPoint = posCommonApi.getSingleTagXml(Me.vXmlDish, "noRewardPoint")
        Catch ex As Exception
            isNoRewardPoint = False
        End Try
    End Function
#End Region

#Region "Not Redeem Reward Point"
    Public Sub setNoRedeemRewardPoint(ByVal initIsNoRedeemRewardPoint As Boolean)
        posCommonApi.updateAndAddFieldForXml(Me.vXmlDish, "noRedeemRewardPoint", initIsNoRedeemRewardPoint, True)
    End Sub

    ''' <summary>
    ''' Reads the noRedeemRewardPoint tag written by setNoRedeemRewardPoint; returns False when the
    ''' tag is missing or will not convert.
    ''' </summary>
    Public Function isNoRedemmRewardPoint() As Boolean
        isNoRedemmRewardPoint = False
        Try
            isNoRedemmRewardPoint = posCommonApi.getSingleTagXml(Me.vXmlDish, "noRedeemRewardPoint")
        Catch ex As Exception
            isNoRedemmRewardPoint = False
        End Try
    End Function
#End Region

    ''' <summary>
    ''' Counts option blocks whose isRequireSelection value is non-zero. Example: text holding two
    ''' option blocks, the first with isRequireSelection 1 and the second with 0, makes one pass per
    ''' block and returns 1.
    ''' </summary>
    Public Function getTotalListAddtionOptionsRequireSelectopmCount(ByVal initAdditionalOptions As String) As Integer
        Dim strTempAdditionalOptions As String
        strTempAdditionalOptions = initAdditionalOptions
        getTotalListAddtionOptionsRequireSelectopmCount = 0

        Try
            Do While strTempAdditionalOptions.Trim <> ""
                Try
                    ' getSingleTagXml on "option" takes the first remaining option block, so each
                    ' pass looks only at the block now at the front of the string.
                    If posCommonApi.Val(posCommonApi.getSingleTagXml(posCommonApi.getSingleTagXml(strTempAdditionalOptions, "option"), "isRequireSelection")) <> 0 Then
                        getTotalListAddtionOptionsRequireSelectopmCount = getTotalListAddtionOptionsRequireSelectopmCount + 1
                    End If
                    ' Cuts the string just past the first "</option>" so the next pass sees the
                    ' following block. If no closing tag is left, IndexOf gives -1 and the cut
                    ' starts at index 8, shrinking the string until Substring throws and the inner
                    ' Catch ends the loop.
                    strTempAdditionalOptions = strTempAdditionalOptions.Substring(strTempAdditionalOptions.IndexOf("</option>") + "</option>".Length)
                Catch ex As Exception
                    ' Clearing the string is what stops the Do While after a parse failure,
                    ' keeping the count gathered so far.
                    strTempAdditionalOptions = ""
                End Try
            Loop

        Catch ex As Exception

        End Try
    End Function
    ''' <summary>
    ''' Counts non-empty comma-separated entries in vAutoDishFtID, only when vIsAutoDish is set.
    ''' Example: "4,,9," splits into "4", "", "9", "" and returns 2; an empty string returns 0.
    ''' </summary>
    Public Function getTotalAutoDishRequireSelectionCount() As Integer
        getTotalAutoDishRequireSelectionCount = 0
        If vIsAutoDish Then
            Dim arrAutoDishFtID() = vAutoDishFtID.Split(",")
            For i = 0 To arrAutoDishFtID.Count - 1
                If arrAutoDishFtID(i) <> "" Then
                    getTotalAutoDishRequireSelectionCount = getTotalAutoDishRequireSelectionCount + 1
                End If
            Next
        End If
    End Function

    ''' <summary>
    ''' Counts the selections needed on the request side for the given size: one for an auto
    ''' request, plus every additional option marked as requiring a selection.
    ''' </summary>
    Public Function getTotalRequestCountForRequireSelection(ByVal initSize As Integer) As Integer
        getTotalRequestCountForRequireSelection = 0

        Dim isProcessForRequest As Boolean = False
        Dim isAutoSubDishReq As Boolean = False
        ' Type 1 selects the request block of the size's command line.
        isAutoSubDishReq = isAutoSubDishBySize(vXmlDish, initSize, 1)
        Dim strSelectedRequestId As String = ""

        ' Either the item-wide auto request flag or a size-specific auto request in the XML
        ' enables the request step.
        If vIsAutoRequest Or isAutoSubDishReq Then
            isProcessForRequest = True
            If isAutoSubDishReq Then
                strSelectedRequestId = getSubFtBySizeForMenuDish(vXmlDish, initSize, 1)
            Else
                strSelectedRequestId = vRequestFT
            End If
        End If
        ' The auto request adds exactly one to the count however many request entries it lists.
        If isProcessForRequest Then
            getTotalRequestCountForRequireSelection = getTotalRequestCountForRequireSelection + 1
        End If
        ' Passes the whole dish XML to the option counter, so every option block found anywhere in
        ' vXmlDish is scanned. Example: an auto request plus two required options gives 1 + 2 = 3.
        getTotalRequestCountForRequireSelection = getTotalRequestCountForRequireSelection + getTotalListAddtionOptionsRequireSelectopmCount(Me.vXmlDish)
    End Function

    ''' <summary>
    ''' Looks up the block tagged "size" &amp; initSize, then the sub-block for the type, then its
    ''' auto tag; True only when that tag's numeric value is 1. Example: size 2, type 1 reads the
    ''' auto tag inside request inside size2.
    ''' </summary>
    Public Shared Function isAutoSubDishBySize(ByVal initXml As String, ByVal initSize As Integer, ByVal initSubDishType As Integer) As Boolean
        isAutoSubDishBySize = False
        Try
            Dim strCommandLine As String = ""
            strCommandLine = posCommonApi.getSingleTagXml(initXml, "CommandLine")
            strCommandLine = posCommonApi.getSingleTagXml(initXml, "size" & initSize)
            ' Type 0 uses the with block, 1 the request block and 2 the cookingStyle block; any
            ' other type skips this step and the auto tag is looked up directly inside the size
            ' block.
            Select Case initSubDishType
                Case 0
                    strCommandLine = posCommonApi.getSingleTagXml(strCommandLine, "with")
                Case 2
                    strCommandLine = posCommonApi.getSingleTagXml(strCommandLine, "cookingStyle")
                Case 1
                    strCommandLine = posCommonApi.getSingleTagXml(strCommandLine, "request")
            End Select
            strCommandLine = posCommonApi.getSingleTagXml(strCommandLine, "auto")
            If posCommonApi.Val(strCommandLine) = 1 Then
                isAutoSubDishBySize = True
            End If

        Catch ex As Exception

        End Try
    End Function

    ''' <summary>
    ''' Follows the same size and type path as isAutoSubDishBySize but returns the text of the ft
    ''' tag, the comma-separated list used for that size; "" when the path throws.
    ''' </summary>
    Public Shared Function getSubFtBySizeForMenuDish(ByVal initXml As String, ByVal initSize As Integer, ByVal initSubDishType As Integer) As String
        getSubFtBySizeForMenuDish = ""
        Try
            Dim strCommandLine As String = ""
            strCommandLine = posCommonApi.getSingleTagXml(initXml, "CommandLine")
            strCommandLine = posCommonApi.getSingleTagXml(initXml, "size" & initSize)
            Select Case initSubDishType
                Case 0
                    strCommandLine = posCommonApi.getSingleTagXml(strCommandLine, "with")
                Case 2
                    strCommandLine = posCommonApi.getSingleTagXml(strCommandLine, "cookingStyle")
                Case 1
                    strCommandLine = posCommonApi.getSingleTagXml(strCommandLine, "request")
            End Select

            ' The ft tag is read from whichever block the Select Case left in strCommandLine, so
            ' an unknown type reads ft straight from the size block.
            strCommandLine = posCommonApi.getSingleTagXml(strCommandLine, "ft")
            getSubFtBySizeForMenuDish = strCommandLine
        Catch ex As Exception

        End Try
    End Function

    ''' <summary>
    ''' Counts auto accessories for the given size: when either vIsAutoAccessory or the size's with
    ''' block marks auto, it counts non-empty entries in the chosen comma list.
    ''' </summary>
    Public Function getTotalAutoWithSelectionCount(ByVal initSize As Integer) As Integer
        getTotalAutoWithSelectionCount = 0
        Dim tmpAccessoryFTCursize As String = ""
        Dim isProcessForAccessory As Boolean = False
        Dim isAutoSubDishAcc As Boolean = False
        isAutoSubDishAcc = isAutoSubDishBySize(vXmlDish, initSize, 0)
        If vIsAutoAccessory Or isAutoSubDishAcc Then
            isProcessForAccessory = True
            ' A size-specific auto setting wins: its ft list replaces vAccessoryFT for this size.
            If isAutoSubDishAcc Then
                tmpAccessoryFTCursize = getSubFtBySizeForMenuDish(vXmlDish, initSize, 0)
            Else
                tmpAccessoryFTCursize = vAccessoryFT
            End If
        End If
        If isProcessForAccessory Then
            ' Empty entries from doubled or trailing commas are skipped, so "5,7," counts 2 and an
            ' empty list counts 0.
            Dim arrItemAutoSubDish() As String = tmpAccessoryFTCursize.Split(",")
            For i = 0 To arrItemAutoSubDish.Count - 1
                If arrItemAutoSubDish(i) <> "" Then
                    getTotalAutoWithSelectionCount = getTotalAutoWithSelectionCount + 1
                End If
            Next
        End If
    End Function
#Region "xml"

    Public Sub setIsNoEligibleCouponForItem(initIsNoEligibleCouponForItem As Boolean)
        posCommonApi.updateAndAddFieldForXml(Me.vXmlDish, "isNoEligibleCouponForItem", initIsNoEligibleCouponForItem, True)
    End Sub

    ''' <summary>
    ''' Converts the isNoEligibleCouponForItem tag to Boolean, falling back to False when the lookup
    ''' or conversion throws.
    ''' </summary>
    Public Function getIsNoEligibleCouponForItem() As Boolean
        getIsNoEligibleCouponForItem = False
        Try
            getIsNoEligibleCouponForItem = posCommonApi.getSingleTagXml(Me.vXmlDish, "isNoEligibleCouponForItem")
        Catch ex As Exception
            getIsNoEligibleCouponForItem = False
        End Try
    End Function
    ''' <summary>
    ''' The tag text goes through posCommonApi.Val; a failure gives 0.
    ''' </summary>
    Public Function getMiniRequireAmountForItem() As Double
        getMiniRequireAmountForItem = 0
        Try
            getMiniRequireAmountForItem = posCommonApi.Val(posCommonApi.getSingleTagXml(Me.vXmlDish, "miniRequireAmountForItem"))
        Catch ex As Exception
            getMiniRequireAmountForItem = 0
        End Try
        ' Rounding to two decimals sits outside the Try, so it applies to the parsed value and to
        ' the 0 fallback alike.
        getMiniRequireAmountForItem = posCommonApi.myMathRound(getMiniRequireAmountForItem, 2)
    End Function

    Public Function getIsUsePopUpForAutoChoice() As Boolean
        getIsUsePopUpForAutoChoice = False
        Try
            getIsUsePopUpForAutoChoice = posCommonApi.getSingleTagXml(Me.vXmlDish, "isUsePopUpForAutoChoice")
        Catch ex As Exception

        End Try
    End Function


    ''' <summary>
    ''' The tag name includes the order type, so initOrderType "2" looks up
    ''' "doNotAllowDishForOrderType2"; a missing or unconvertible tag leaves False.
    ''' </summary>
    Public Function getDoNotAllowDishForOrderType(ByVal initOrderType As String) As Boolean
        getDoNotAllowDishForOrderType = False
        Try
            getDoNotAllowDishForOrderType = posCommonApi.getSingleTagXml(Me.vXmlDish, "doNotAllowDishForOrderType" & initOrderType)
        Catch ex As Exception

        End Try
    End Function
    Public Function getIsPopUpForSelfOrderChoiceOption() As Boolean
        getIsPopUpForSelfOrderChoiceOption = False
        Try
            getIsPopUpForSelfOrderChoiceOption = posCommonApi.getSingleTagXml(Me.vXmlDish, "isPopUpForSelfOrderChoiceOption")
        Catch ex As Exception

        End Try
    End Function

    Public Function getIsUseFollowUpParentItemPrintToWhere() As Boolean
        getIsUseFollowUpParentItemPrintToWhere = False
        Try
            getIsUseFollowUpParentItemPrintToWhere = posCommonApi.getSingleTagXml(Me.vXmlDish, "isUseFollowUpParentItemPrintToWhere")
        Catch ex As Exception

        End Try
    End Function

    Public Function getIsPopUpDescriptionForOpenPrice() As Boolean
        getIsPopUpDescriptionForOpenPrice = False
        Try
            getIsPopUpDescriptionForOpenPrice = posCommonApi.getSingleTagXml(Me.vXmlDish, "isPopUpDescriptionForOpenPrice")
        Catch ex As Exception

        End Try
    End Function
    ''' <summary>
    ''' Pairs with getDoNotPrintPackingReceipt, which reads the same tag back as a Boolean.
    ''' </summary>
    Public Sub setDoNotPrintPackingReceipt(ByVal initDoNotPrintPackingReceipt As Boolean)
        posCommonApi.updateAndAddFieldForXml(Me.vXmlDish, "doNotPrintPackingReceipt", initDoNotPrintPackingReceipt, True)
    End Sub
    Public Function getDoNotPrintPackingReceipt() As Boolean
        getDoNotPrintPackingReceipt = False
        Try
            getDoNotPrintPackingReceipt = posCommonApi.getSingleTagXml(Me.vXmlDish, "doNotPrintPackingReceipt")
        Catch ex As Exception

        End Try
    End Function
    Public Sub setIsUseRoundCount(ByVal initIsUseRoundCount As Boolean)
        posCommonApi.updateAndAddFieldForXml(Me.vXmlDish, "isUseRoundCount", initIsUseRoundCount, True)
    End Sub
    Public Function getIsUseRoundCount() As Boolean
        getIsUseRoundCount = False
        Try
            getIsUseRoundCount = posCommonApi.getSingleTagXml(Me.vXmlDish, "isUseRoundCount")
        Catch ex As Exception

        End Try
    End Function

#Region "Enable Time Track"
    Public Sub setEnableTimeTrack(ByVal initEnableTimeTrack As Boolean)
        posCommonApi.updateAndAddFieldForXml(Me.vXmlDish, "enableTimeTrack", initEnableTimeTrack, True)
    End Sub
    Public Function getEnableTimeTrack() As Boolean
        getEnableTimeTrack = False
        Try
            getEnableTimeTrack = posCommonApi.getSingleTagXml(Me.vXmlDish, "enableTimeTrack")
        Catch ex As Exception

        End Try
    End Function
    Public Sub setHourRateTimeTrack(ByVal initHourRateTimeTrack As Double)
        posCommonApi.updateAndAddFieldForXml(Me.vXmlDish, "hourRateTimeTrack", initHourRateTimeTrack, True)
    End Sub
    ''' <summary>
    ''' The tag text is rounded to two decimals by myMathRound; a failed lookup or conversion leaves
    ''' 0.
    ''' </summary>
    Public Function getHourRateTimeTrack() As Double
        getHourRateTimeTrack = 0
        Try
            getHourRateTimeTrack = posCommonApi.myMathRound(posCommonApi.getSingleTagXml(Me.vXmlDish, "hourRateTimeTrack"), 2)
        Catch ex As Exception

        End Try
        Return getHourRateTimeTrack
    End Function
    Public Sub setByPersonTimeTrack(ByVal initByPersonTimeTrack As Boolean)
        posCommonApi.updateAndAddFieldForXml(Me.vXmlDish, "byPersonTimeTrack", initByPersonTimeTrack, True)
    End Sub
    Public Function getByPersonTimeTrack() As Boolean
        getByPersonTimeTrack = False
        Try
            getByPersonTimeTrack = posCommonApi.getSingleTagXml(Me.vXmlDish, "byPersonTimeTrack")
        Catch ex As Exception

        End Try
    End Function
    Public Sub setTypeTimeTrack(ByVal initTypeTimeTrack As Integer)
        posCommonApi.updateAndAddFieldForXml(Me.vXmlDish, "typeTimeTrack", initTypeTimeTrack, True)
    End Sub
    ''' <summary>
    ''' The value is rounded by myMathRound and then implicitly converted to Integer, which rounds
    ''' any remaining fraction; the same happens in getTypeRateTimeTrack.
    ''' </summary>
    Public Function getTypeTimeTrack() As Integer
        getTypeTimeTrack = 0
        Try
            getTypeTimeTrack = posCommonApi.myMathRound(posCommonApi.getSingleTagXml(Me.vXmlDish, "typeTimeTrack"), 2)
        Catch ex As Exception

        End Try
    End Function
    Public Sub setTypeRateTimeTrack(ByVal initTypeRateTimeTrack As Integer)
        posCommonApi.updateAndAddFieldForXml(Me.vXmlDish, "typeRateTimeTrack", initTypeRateTimeTrack, True)
    End Sub
    Public Function getTypeRateTimeTrack() As Integer
        getTypeRateTimeTrack = 0
        Try
            getTypeRateTimeTrack = posCommonApi.myMathRound(posCommonApi.getSingleTagXml(Me.vXmlDish, "typeRateTimeTrack"), 2)
        Catch ex As Exception

        End Try
    End Function
    Public Sub setNoChargeAfterNMinuteTimeTrack(ByVal initNoChargeAfterNMinuteTimeTrack As Double)
        posCommonApi.updateAndAddFieldForXml(Me.vXmlDish, "noChargeAfterNMinuteTimeTrack", initNoChargeAfterNMinuteTimeTrack, True)
    End Sub
    ''' <summary>
    ''' Rounded to two decimals like the hourly rate; 0 when the tag is missing or does not convert.
    ''' </summary>
    Public Function getNoChargeAfterNMinuteTimeTrack() As Double
        getNoChargeAfterNMinuteTimeTrack = 0
        Try
            getNoChargeAfterNMinuteTimeTrack = posCommonApi.myMathRound(posCommonApi.getSingleTagXml(Me.vXmlDish, "noChargeAfterNMinuteTimeTrack"), 2)
        Catch ex As Exception

        End Try
    End Function
#End Region

    Public Sub setDoNotShowSizeIcon(ByVal initDoNotShowSizeIcon As Boolean)
        posCommonApi.updateAndAddFieldForXml(Me.vXmlDish, "doNotShowSizeIcon", initDoNotShowSizeIcon, True)
    End Sub
    ''' <summary>
    ''' Converts the doNotShowSizeIcon tag to Boolean; False on any exception.
    ''' </summary>
    Public Function getDoNotShowSizeIcon() As Boolean
        getDoNotShowSizeIcon = False
        Try
            getDoNotShowSizeIcon = posCommonApi.getSingleTagXml(Me.vXmlDish, "doNotShowSizeIcon")
        Catch ex As Exception

        End Try
    End Function

    ''' <summary>
    ''' The special-price XML is stored as the text of a single tag inside vXmlDish, and
    ''' getXmlSpecialPrice returns that text unparsed.
    ''' </summary>
    Public Sub setXmlSpecialPrice(ByVal initXmlSpecialPrice As String)
        posCommonApi.updateAndAddFieldForXml(Me.vXmlDish, "xmlSpecialPrice", initXmlSpecialPrice, True)
    End Sub
    Public Function getXmlSpecialPrice() As String
        getXmlSpecialPrice = ""
        Try
            getXmlSpecialPrice = posCommonApi.getSingleTagXml(Me.vXmlDish, "xmlSpecialPrice")
        Catch ex As Exception
        End Try
    End Function

    Public Sub setIsEnableSpecialPrice(ByVal initIsEnableSpecialPrice As Boolean)
        posCommonApi.updateAndAddFieldForXml(Me.vXmlDish, "isEnableSpecialPrice", initIsEnableSpecialPrice, True)
    End Sub
    ''' <summary>
    ''' Converts the isEnableSpecialPrice tag to Boolean, falling back to False; it is read
    ''' independently of whether getXmlSpecialPrice has any content.
    ''' </summary>
    Public Function getIsEnableSpecialPrice() As Boolean
        getIsEnableSpecialPrice = False
        Try
            getIsEnableSpecialPrice = posCommonApi.getSingleTagXml(Me.vXmlDish, "isEnableSpecialPrice")
        Catch ex As Exception
        End Try
    End Function
#End Region
End Class

''' <summary>
''' A dish entry under a food type. It holds prices, names and print settings, and further options
''' are stored as tags in xmlData.
''' </summary>
Public Class menuSubDish
    ''' <summary>
    ''' itemID and the other string fields below start as empty strings in the constructor, so
    ''' callers that never set them read "" rather than Nothing.
    ''' </summary>
    Private itemID As String
    Private abbr As String
    ''' <summary>
    ''' Both list fields also get new lists from their initializers, but the constructor assigns
    ''' fresh lists again, so each instance starts with its own two empty lists.
    ''' </summary>
    Private dishPrice As New List(Of Double)
    Private introduction As String
    Private foodTypeID As String
    Private image As String
    Private color As String
    Private foodType As String
    ''' <summary>
    ''' defaultSize, printToWhere and position start at 0. Nothing in this class checks their range,
    ''' so any Integer a caller sets is kept.
    ''' </summary>
    Private defaultSize As Integer
    Private printToWhere As Integer
    Private position As Integer
    Private dishName As New List(Of String)
    Private type As Integer
    Private category As String
    Private subMenuNo As String
    Private cookingStyleAction As Integer
    ''' <summary>
    ''' sizeShow, isUseAdvancePrice and strAdvancePrice are set only by their initializers; the
    ''' constructor does not touch them.
    ''' </summary>
    Private sizeShow As String = ""
    Private isUseAdvancePrice As Boolean = False
    Private strAdvancePrice As String = ""
    ''' <summary>
    ''' Field initializers run before this body, including the ones declared after it, so every
    ''' field has a value by the time the constructor returns.
    ''' </summary>
    Sub New()
        itemID = ""

        abbr = ""
        introduction = ""
        foodTypeID = ""
        image = ""
        ' Color starts as the text "Control" rather than "", so a new dish does not read back an
        ' empty color.
        color = "Control"
        foodType = ""
        defaultSize = 0
        printToWhere = 0
        position = 0
        dishName = New List(Of String)
        dishPrice = New List(Of Double)
        ' Type and cookingStyleAction start at -1, while the other numeric fields start at 0.
        type = -1
        category = ""
        subMenuNo = ""
        cookingStyleAction = -1
    End Sub

    ''' <summary>
    ''' These fields are declared after Sub New, but their initializers still run before the
    ''' constructor body.
    ''' </summary>
    Private storeID As String = ""
    ''' <summary>
    ''' Assigning Nothing to a DateTime gives DateTime.MinValue, so an unset time reads as that
    ''' value, not as a null.
    ''' </summary>
    Private lastUpdateTime As DateTime = Nothing
    Private isWebOrder As Boolean = False

    Private isSpicy As Boolean = False
    Private isSelectSize As Boolean = False
    Private linkToAnotherFoodType As String = ""
    Private isOpenPrice As Boolean = False
    ''' <summary>
    ''' xmlData holds the tag text that the get and set methods below read and write through
    ''' posCommonApi. It starts empty, so every getter returns its fallback value until tags are
    ''' present.
    ''' </summary>
    Private xmlData As String = ""

    Private inActive As Boolean = False

    ''' <summary>
    ''' The properties from here on only store and return their field, with no checks or conversion.
    ''' </summary>
    Property vInActive() As Boolean
        Set(ByVal Value As Boolean)
            inActive = Value
        End Set
        Get
            Return inActive
        End Get
    End Property

    Property vIsOpenPrice() As Boolean
        Set(ByVal Value As Boolean)
            isOpenPrice = Value
        End Set
        Get
            Return isOpenPrice
        End Get
    End Property

    ''' <summary>
    ''' Setting vXmlData replaces the whole tag text, so tags written earlier through setTypeMerge,
    ''' setCalories and the other setters are lost unless the new text contains them.
    ''' </summary>
    Property vXmlData() As String
        Set(ByVal Value As String)
            xmlData = Value
        End Set
        Get
            Return xmlData
        End Get
    End Property

    Property vLinkToAnotherFoodType() As String
        Set(ByVal Value As String)
            linkToAnotherFoodType = Value
        End Set
        Get
            Return linkToAnotherFoodType
        End Get
    End Property

    Property vIsSelectSize() As Boolean
        Set(ByVal Value As Boolean)
            isSelectSize = Value
        End Set
        Get
            Return isSelectSize
        End Get
    End Property

    Property vIsWebOrder() As Boolean
        Set(ByVal Value As Boolean)
            isWebOrder = Value
        End Set
        Get
            Return isWebOrder
        End Get
    End Property

    Property vIsSpicy() As Boolean
        Set(ByVal Value As Boolean)
            isSpicy = Value
        End Set
        Get
            Return isSpicy
        End Get
    End Property

    Property vLastUpdateTime() As DateTime
        Set(ByVal Value As DateTime)
            lastUpdateTime = Value
        End Set
        Get
            Return lastUpdateTime
        End Get
    End Property

    Property vStoreID() As String
        Set(ByVal Value As String)
            storeID = Value
        End Set
        Get
            Return storeID
        End Get
    End Property

    Property vStrAdvancePrice() As String
        Set(ByVal Value As String)
            strAdvancePrice = Value
        End Set
        Get
            Return strAdvancePrice
        End Get
    End Property


    Property vIsUseAdvancePrice() As Boolean
        Set(ByVal Value As Boolean)
            isUseAdvancePrice = Value
        End Set
        Get
            Return isUseAdvancePrice
        End Get
    End Property

    Property vSizeShow() As String
        Set(ByVal Value As String)
            sizeShow = Value
        End Set
        Get
            Return sizeShow
        End Get
    End Property

    ''' <summary>
    ''' cookingStyleAction reads -1 until set, because the constructor starts it there.
    ''' </summary>
    Property vCookingStyleAction() As Integer
        Set(ByVal Value As Integer)
            cookingStyleAction = Value
        End Set
        Get
            Return cookingStyleAction
        End Get
    End Property

    Property vSubMenuNo() As String
        Set(ByVal Value As String)
            subMenuNo = Value
        End Set
        Get
            Return subMenuNo
        End Get
    End Property

    Property vCategory() As String
        Set(ByVal Value As String)
            category = Value
        End Set
        Get
            Return category
        End Get
    End Property

    ''' <summary>
    ''' vType returns -1 for a dish whose type was never assigned.
    ''' </summary>
    Property vType() As Integer
        Set(ByVal Value As Integer)
            type = Value
        End Set
        Get
            Return type
        End Get
    End Property


    Property vItemID() As String
        Set(ByVal Value As String)
            itemID = Value
        End Set
        Get
            Return itemID
        End Get
    End Property

    Property vAbbr() As String
        Set(ByVal Value As String)
            abbr = Value
        End Set
        Get
            Return abbr
        End Get
    End Property
    Property vIntroduction() As String
        Set(ByVal Value As String)
            introduction = Value
        End Set
        Get
            Return introduction
        End Get
    End Property
    Property vFoodTypeID() As String
        Set(ByVal Value As String)
            foodTypeID = Value
        End Set
        Get
            Return foodTypeID
        End Get
    End Property
    Property vImage() As String
        Set(ByVal Value As String)
            image = Value
        End Set
        Get
            Return image
        End Get
    End Property
    Property vColor() As String
        Set(ByVal Value As String)
            color = Value
        End Set
        Get
            Return color
        End Get
    End Property
    Property vFoodType() As String
        Set(ByVal Value As String)
            foodType = Value
        End Set
        Get
            Return foodType
        End Get
    End Property
    Property vDefaultSize() As Integer
        Set(ByVal Value As Integer)
            defaultSize = Value
        End Set
        Get
            Return defaultSize
        End Get
    End Property
    Property vPrintToWhere() As Integer
        Set(ByVal Value As Integer)
            printToWhere = Value
        End Set
        Get
            Return printToWhere
        End Get
    End Property
    Property vPosition() As Integer
        Set(ByVal Value As Integer)
            position = Value
        End Set
        Get
            Return position
        End Get
    End Property

    ''' <summary>
    ''' The setter keeps the caller's list object, so dishName shares it with whoever passed it in.
    ''' dishPrice below behaves the same way.
    ''' </summary>
    Property vDishName() As List(Of String)
        Set(ByVal Value As List(Of String))
            dishName = Value
        End Set
        Get
            Return dishName
        End Get
    End Property
    ''' <summary>
    ''' The getter returns the stored list itself, so adding to or removing from the result changes
    ''' this dish's prices.
    ''' </summary>
    Property vDishPrice() As List(Of Double)
        Set(ByVal Value As List(Of Double))
            dishPrice = Value
        End Set
        Get
            Return dishPrice
        End Get
    End Property


    ''' <summary>
    ''' The catch is empty, so any failure leaves the initial 0.
    ''' </summary>
    Public Function getTypeRequest() As Integer

        Dim retValue As Integer = 0
        Try
            ' The tag value is converted implicitly to Integer. Text that cannot convert, such as
            ' an empty tag, throws and is swallowed, so the result stays 0.
            retValue = posCommonApi.getSingleTagXml(xmlData, "typeRequest")
        Catch ex As Exception

        End Try
        Return retValue
    End Function

    Public Function getTypeMerge() As Integer

        Dim retValue As Integer = 0
        Try
            ' The same conversion as in getTypeRequest applies, and a failed lookup or conversion
            ' resets the result to 0.
            retValue = posCommonApi.getSingleTagXml(xmlData, "typeMerge")
        Catch ex As Exception
            retValue = 0
        End Try
        Return retValue
    End Function

    ''' <summary>
    ''' Like the other setters here, errors are ignored, so the caller gets no sign that the tag was
    ''' not written.
    ''' </summary>
    Public Sub setTypeMerge(ByVal initTypeMerge As Integer)

        Try
            ' CStr of an Integer has no decimal separator, so the text reads back the same under
            ' any culture. For example, 3 is stored as "3".
            posCommonApi.updateAndAddFieldForXml(xmlData, "typeMerge", CStr(initTypeMerge), True)
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Rounding to 2 places happens on read. The stored text keeps whatever precision setMergePrice
    ''' wrote. A missing or unreadable tag gives 0.
    ''' </summary>
    Public Function getMergePrice() As Double

        Dim retValue As Double = 0
        Try
            ' The raw tag value goes straight into myMathRound. An empty or non-numeric tag makes
            ' the call throw, and the catch returns 0.
            retValue = posCommonApi.myMathRound(posCommonApi.getSingleTagXml(xmlData, "mergePrice"), 2)
        Catch ex As Exception
            retValue = 0
        End Try
        Return retValue
    End Function

    ''' <summary>
    ''' CStr formats the Double with the current culture's decimal separator. Text written under one
    ''' culture may not read back the same under another.
    ''' </summary>
    Public Sub setMergePrice(ByVal initMergePrice As Double)
        Try
            ' The Double is written as CStr produces it. Only getMergePrice applies the two-place
            ' rounding.
            posCommonApi.updateAndAddFieldForXml(xmlData, "mergePrice", CStr(initMergePrice), True)
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' The value is an Integer, not a Boolean. Its setter also takes an Integer, and failures read
    ''' as 0.
    ''' </summary>
    Public Function getIsPrintPackingCount() As Integer
        Dim retValue As Integer = 0
        Try
            ' The stored text is converted to Integer. A tag that setIsPrintPackingCount wrote as
            ' "2" reads back as 2.
            retValue = posCommonApi.getSingleTagXml(xmlData, "isPrintPackingCount")
        Catch ex As Exception
            retValue = 0
        End Try
        Return retValue
    End Function

    Sub setCalories(ByVal initCalories As Double)
        Try
            ' Writing -1 stores "-1", which getCalories cannot tell apart from having no calories.
            posCommonApi.updateAndAddFieldForXml(xmlData, "calories", CStr(initCalories), True)
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' -1 means no calories are recorded. This keeps an empty tag separate from a real value of 0.
    ''' </summary>
    Function getCalories() As Double
        Dim retValue As Double = -1
        Try
            ' An empty tag is checked first, so it is never converted to Double and the -1 stays.
            If posCommonApi.getSingleTagXml(xmlData, "calories") <> "" Then
                ' The tag is looked up a second time and converted to Double. Text such as "abc"
                ' throws here, so the -1 set before is returned.
                retValue = posCommonApi.getSingleTagXml(xmlData, "calories")
            End If
        Catch ex As Exception

        End Try
        Return retValue
    End Function
    Public Sub setIsPrintPackingCount(ByVal isPrintPackingCount As Integer)
        Try
            ' The Integer is stored with CStr and read back by getIsPrintPackingCount with an
            ' implicit Integer conversion.
            posCommonApi.updateAndAddFieldForXml(xmlData, "isPrintPackingCount", CStr(isPrintPackingCount), True)
        Catch ex As Exception

        End Try
    End Sub

    Public Function getGroupID() As String

        Dim retValue As String = ""
        Try
            ' The tag text comes back without conversion, so only a thrown lookup replaces it with
            ' "".
            retValue = posCommonApi.getSingleTagXml(xmlData, "groupID")
        Catch ex As Exception
            retValue = ""
        End Try
        Return retValue
    End Function

    Public Function isPrintQtyCount() As Boolean
        Dim retValue As Boolean = False
        Try
            ' The setter writes CStr(Boolean), which is "True" or "False", and both convert back.
            ' Text that is not a Boolean word or a number throws, and the result stays False.
            retValue = posCommonApi.getSingleTagXml(xmlData, "isPrintQtyCount")
        Catch ex As Exception
            retValue = False
        End Try
        Return retValue
    End Function

    Public Function setIsPrintQtyCount(ByVal initIsPrintQtyCount As Boolean) As Boolean
        Try
            ' The result of the update call is returned. If that call throws, the function reaches
            ' End Function without a Return and gives False, the Boolean default.
            Return posCommonApi.updateAndAddFieldForXml(xmlData, "isPrintQtyCount", CStr(initIsPrintQtyCount), True)
        Catch ex As Exception
        End Try
    End Function
    ''' <summary>
    ''' Returns the tag text unchanged, or an empty string if the lookup throws.
    ''' </summary>
    Public Function getDoNotPrint() As String

        Try
            ' Unlike the Boolean getters, no conversion is applied here, so any stored text,
            ' including "", reaches the caller as it is.
            Return posCommonApi.getSingleTagXml(xmlData, "doNotPrint")
        Catch ex As Exception
            Return ""
        End Try
    End Function

    Public Function setDoNotPrint(ByVal initDoNotPrint As String) As Boolean
        Try
            ' The string is passed on unchanged with no CStr. If the call throws, the function
            ' returns False, as setIsPrintQtyCount does.
            Return posCommonApi.updateAndAddFieldForXml(xmlData, "doNotPrint", initDoNotPrint, True)
        Catch ex As Exception
        End Try
    End Function

    Public Function isSkipItemChoice() As Boolean
        Dim retValue As Boolean = False
        Try
            ' The same Boolean read as isPrintQtyCount: "True" converts to True, and an empty or
            ' unreadable tag leaves False.
            retValue = posCommonApi.getSingleTagXml(xmlData, "isSkipItemChoice")
        Catch ex As Exception
            retValue = False
        End Try
        Return retValue
    End Function

    Public Function setIsSkipItemChoice(ByVal initisSkipItemChoice As Boolean) As Boolean
        Try
            ' CStr(True) stores "True", which isSkipItemChoice converts back. If the update
            ' throws, False is returned.
            Return posCommonApi.updateAndAddFieldForXml(xmlData, "isSkipItemChoice", CStr(initisSkipItemChoice), True)
        Catch ex As Exception
        End Try
    End Function

    Public Function isOverRidePrintOnTopIndexForDish() As Boolean
        Dim retValue As Boolean = False
        Try
            ' An override flag is read the same way as the other Boolean tags. It is False unless
            ' the tag text converts to True.
            retValue = posCommonApi.getSingleTagXml(xmlData, "isOverRidePrintOnTopIndexForDish")
        Catch ex As Exception
            retValue = False
        End Try
        Return retValue
    End Function

    Public Function setIsOverRidePrintOnTopIndexForDish(ByVal initIsOverRidePrintOnTopIndexForDish As Boolean) As Boolean
        Try
            ' The call's result is returned. An exception gives False by falling off the end of
            ' the function.
            Return posCommonApi.updateAndAddFieldForXml(xmlData, "isOverRidePrintOnTopIndexForDish", CStr(initIsOverRidePrintOnTopIndexForDish), True)
        Catch ex As Exception
        End Try
    End Function
    ''' <summary>
    ''' Rounded to 2 places on read. A missing tag and a stored 0 both give 0.
    ''' </summary>
    Public Function getPrintOnTopIndex() As Double
        Dim retValue As Double = 0
        Try
            ' The raw tag value goes to myMathRound just as in getMergePrice, so an empty tag
            ' throws inside the try and reads as 0.
            retValue = posCommonApi.myMathRound(posCommonApi.getSingleTagXml(xmlData, "printOnTopIndex"), 2)
        Catch ex As Exception
            retValue = 0
        End Try
        Return retValue
    End Function
    ''' <summary>
    ''' The value is written without rounding, and CStr uses the current culture as in
    ''' setMergePrice.
    ''' </summary>
    Public Sub setPrintOnTopIndex(ByVal initPrintOnTopIndex As Double)
        Try
            ' getPrintOnTopIndex reads back the same tag name, "printOnTopIndex". Changing the
            ' name in only one of the two methods would make reads fall back to 0.
            posCommonApi.updateAndAddFieldForXml(xmlData, "printOnTopIndex", CStr(initPrintOnTopIndex), True)
        Catch ex As Exception
        End Try
    End Sub

    Public Function getAutoRequestFTID() As String
        Dim retValue As String = ""
        Try
            ' The tag text is returned as stored. An empty result can mean either a missing tag or
            ' a lookup that threw.
            retValue = posCommonApi.getSingleTagXml(xmlData, "autoRequestFTID")
        Catch ex As Exception
            retValue = ""
        End Try
        Return retValue
    End Function
End Class

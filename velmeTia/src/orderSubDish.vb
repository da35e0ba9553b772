''' <summary>
''' Represents one sub-line of an order, tied to its parent dish line by orderDishID, as plain
''' fields behind v-prefixed properties plus extra attributes kept as tags inside the comment
''' string. Tag readers call posCommonApi.getSingleTagXml on comment. Tag writers pass comment, a
''' tag name and the value to posCommonApi.updateAndAddFieldForXml, and where both exist for an
''' attribute they use the same tag name. Apart from getOrderSubDishName, every tag reader catches
''' exceptions and returns False, 0 or an empty string instead, and most writers swallow exceptions
''' too. orderSubSubDish, declared in the same file, carries a reduced field set with properties
''' only.
''' </summary>
Public Class orderSubDish

    ''' <summary>
    ''' Both IDs start as empty strings in the constructor. orderDishID names the parent dish line,
    ''' and orderSubSubDish points back to a record like this through its own orderSubDishID.
    ''' </summary>
    Private orderSubDishID As String
    Private orderDishID As String
    Private itemID As String
    ''' <summary>
    ''' Quantity and lastQuantity are Doubles, so fractional amounts are kept as given; nothing in
    ''' this class derives one from the other.
    ''' </summary>
    Private quantity As Double
    Private status As String
    Private price As Double
    Private taxRate As Double
    Private clickTime As DateTime
    ''' <summary>
    ''' Plain text that every tag getter below also searches, so replacing it through vComment
    ''' changes what they return; getOrderSubDishName also checks it for the &lt;*wo*&gt; marker.
    ''' </summary>
    Private comment As String
    Private printToWhere As Integer
    Private type As Integer
    ''' <summary>
    ''' Created empty in the constructor and typed List(Of Object), so its elements carry no static
    ''' type.
    ''' </summary>
    Private subSubDish As List(Of Object)
    ''' <summary>
    ''' Starts as an empty string here, while orderSubSubDish starts its color at "0".
    ''' </summary>
    Private color As String = ""

    Private prefixComment As String
    ''' <summary>
    ''' Set to -1 by the constructor, as is size, so a stored 0 is distinct from the starting value.
    ''' </summary>
    Private cookingStyleAction As Integer

    Private isChangePrice As Boolean
    Private lastQuantity As Double
    Private size As Integer

    Private priceChange As Integer
    Private deletedStatus As Integer

    ''' <summary>
    ''' These selection flags are set only by their initializers and properties; the constructor
    ''' leaves them False.
    ''' </summary>
    Private isDisplaySelect As Boolean = False
    Private isCurrentSelect As Boolean = False

    Private itemType As Integer = 0

    ''' <summary>
    ''' Empty by initializer; the constructor does not touch taxID, color, itemType, isChangePrice
    ''' or the flags.
    ''' </summary>
    Private taxID As String = ""

    Private isSavedInDB As Boolean = False

    ''' <summary>
    ''' Together with the field initializers, this makes every String field start empty rather than
    ''' Nothing, so Contains on itemID and comment can run on a new object without a null check.
    ''' </summary>
    Public Sub New()
        orderSubDishID = ""
        orderDishID = ""
        itemID = ""
        quantity = 0
        status = ""
        price = 0
        taxRate = 0
        ' Nothing for a DateTime is DateTime.MinValue, not a null, so an unset click time reads as
        ' DateTime.MinValue.
        clickTime = Nothing
        comment = ""
        printToWhere = 0
        type = 0
        subSubDish = New List(Of Object)
        cookingStyleAction = -1
        prefixComment = ""
        lastQuantity = 0
        size = -1
        priceChange = 0
        deletedStatus = 0
    End Sub

    Property vIsSavedInDB() As Boolean
        Get
            Return isSavedInDB
        End Get
        Set(ByVal Value As Boolean)
            isSavedInDB = Value
        End Set
    End Property

    Property vItemType() As Integer
        Get
            Return itemType
        End Get
        Set(ByVal Value As Integer)
            itemType = Value
        End Set
    End Property

    Property vTaxID() As String
        Get
            Return taxID
        End Get
        Set(ByVal Value As String)
            taxID = Value
        End Set
    End Property
    Property vIsCurrentSelect() As Boolean
        Get
            Return isCurrentSelect
        End Get
        Set(ByVal Value As Boolean)
            isCurrentSelect = Value
        End Set
    End Property
    Property vIsDisplaySelect() As Boolean
        Get
            Return isDisplaySelect
        End Get
        Set(ByVal Value As Boolean)
            isDisplaySelect = Value
        End Set
    End Property

    Property vDeletedStatus() As Integer
        Get
            Return deletedStatus
        End Get
        Set(ByVal Value As Integer)
            deletedStatus = Value
        End Set
    End Property

    Property vPriceChange() As Integer
        Get
            Return priceChange
        End Get
        Set(ByVal Value As Integer)
            priceChange = Value
        End Set
    End Property

    Property vSize() As Integer
        Get
            Return size
        End Get
        Set(ByVal Value As Integer)
            size = Value
        End Set
    End Property
    Property vLastQuantity() As Double
        Get
            Return lastQuantity
        End Get
        Set(ByVal Value As Double)
            lastQuantity = Value
        End Set
    End Property
    Property vOrderSubDishID() As String
        Get
            Return orderSubDishID
        End Get
        Set(ByVal Value As String)
            orderSubDishID = Value
        End Set
    End Property
    Property vOrderDishID() As String
        Get
            Return orderDishID
        End Get
        Set(ByVal Value As String)
            orderDishID = Value
        End Set
    End Property
    Property vItemID() As String
        Get
            Return itemID
        End Get
        Set(ByVal Value As String)
            itemID = Value
        End Set
    End Property
    Property vQuantity() As Double
        Get
            Return quantity
        End Get
        Set(ByVal Value As Double)
            quantity = Value
        End Set
    End Property
    Property vStatus() As String
        Get
            Return status
        End Get
        Set(ByVal Value As String)
            status = Value
        End Set
    End Property

    Property vPrice() As Double
        Get
            Return price
        End Get
        Set(ByVal Value As Double)
            price = Value
        End Set
    End Property

    Property vTaxRate() As Double
        Get
            Return taxRate
        End Get
        Set(ByVal Value As Double)
            taxRate = Value
        End Set
    End Property

    Property vClickTime() As DateTime
        Get
            Return clickTime
        End Get
        Set(ByVal Value As DateTime)
            clickTime = Value
        End Set
    End Property
    Property vComment() As String
        Get
            Return comment
        End Get
        Set(ByVal Value As String)
            comment = Value
        End Set
    End Property
    Property vPrintToWhere() As Integer
        Get
            Return printToWhere
        End Get
        Set(ByVal Value As Integer)
            printToWhere = Value
        End Set
    End Property
    ''' <summary>
    ''' changeDiscountAmtPercentage acts only when this is 1.
    ''' </summary>
    Property vType() As Integer
        Get
            Return type
        End Get
        Set(ByVal Value As Integer)
            type = Value
        End Set
    End Property
    Property vColor() As String
        Get
            Return color
        End Get
        Set(ByVal Value As String)
            color = Value
        End Set
    End Property

    Property vPrefixComment() As String
        Get
            Return prefixComment
        End Get
        Set(ByVal Value As String)
            prefixComment = Value
        End Set
    End Property

    Property vCookingStyleAction() As Integer
        Get
            Return cookingStyleAction
        End Get
        Set(ByVal Value As Integer)
            cookingStyleAction = Value
        End Set
    End Property

    ''' <summary>
    ''' Writes the value under tag buyNGetNOffID by handing comment to updateAndAddFieldForXml.
    ''' Every write to comment in this class passes True as the last argument, while
    ''' changeDiscountAmtPercentage passes False for its itemID write. Exceptions are swallowed, so
    ''' the caller cannot tell that a write failed.
    ''' </summary>
    Public Sub setBuyNGetNOffID(ByVal initBuyNGetOffID As String)
        Try
            posCommonApi.updateAndAddFieldForXml(comment, "buyNGetNOffID", initBuyNGetOffID, True)
        Catch ex As Exception

        End Try
    End Sub
    Public Function getBuyNGetNOffID() As String
        ' Preset to an empty string, so that result also stands when the read throws.
        getBuyNGetNOffID = ""
        Try
            getBuyNGetNOffID = posCommonApi.getSingleTagXml(comment, "buyNGetNOffID")
        Catch ex As Exception
            getBuyNGetNOffID = ""
        End Try
    End Function
    Public Sub setGroupDisc(ByVal initGroupDisc As String)
        Try
            posCommonApi.updateAndAddFieldForXml(comment, "groupDisc", initGroupDisc, True)
        Catch ex As Exception

        End Try
    End Sub
    Public Function getGroupDisc() As String
        getGroupDisc = ""
        Try
            getGroupDisc = posCommonApi.getSingleTagXml(comment, "groupDisc")
        Catch ex As Exception
            getGroupDisc = ""
        End Try
    End Function

    ''' <summary>
    ''' Copies by serializing Me with posCommonApi.SerializeAnObject and deserializing into a fresh
    ''' orderSubDish. A Nothing result raises a bare Exception, so callers get either a clone or an
    ''' exception, never Nothing.
    ''' </summary>
    Public Function DeepClone() As orderSubDish
        DeepClone = posCommonApi.deSerializeAnObject(posCommonApi.SerializeAnObject(Me), New orderSubDish)
        If DeepClone Is Nothing Then
            Throw New Exception()
        End If
    End Function
    Public Function isOpenPrice() As Boolean
        isOpenPrice = False
        Try
            ' Assigning the tag value to the Boolean result converts it; if the read or that
            ' conversion throws, the Catch returns False.
            isOpenPrice = posCommonApi.getSingleTagXml(comment, "isOpenPrice")
        Catch ex As Exception
            isOpenPrice = False
        End Try
    End Function
    Public Sub setIsOpenPrice(ByVal initIsOpenPrice As Boolean)
        Try
            posCommonApi.updateAndAddFieldForXml(comment, "isOpenPrice", initIsOpenPrice, True)
        Catch ex As Exception

        End Try
    End Sub


    Public Function getTypeMerge() As Integer
        getTypeMerge = 0
        Try
            ' The value is converted to Integer on assignment, and a thrown read or conversion
            ' yields 0.
            getTypeMerge = posCommonApi.getSingleTagXml(comment, "typeMerge")
        Catch ex As Exception
            getTypeMerge = 0
        End Try
    End Function
    Public Sub setTypeMerge(ByVal initTypeMerge As Integer)
        Try
            posCommonApi.updateAndAddFieldForXml(comment, "typeMerge", initTypeMerge, True)
        Catch ex As Exception

        End Try
    End Sub
    Public Function getMergePrice() As Double
        getMergePrice = 0
        Try
            ' The stored value goes through myMathRound with 2 as the digit count before it is
            ' returned, and any failure gives 0.
            getMergePrice = posCommonApi.myMathRound(posCommonApi.getSingleTagXml(comment, "mergePrice"), 2)
        Catch ex As Exception
            getMergePrice = 0
        End Try
    End Function
    Public Sub setMergePrice(ByVal initMergePrice As Double)
        Try
            posCommonApi.updateAndAddFieldForXml(comment, "mergePrice", initMergePrice, True)
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Returns an Integer although the tag name starts with "is", unlike isPrintQtyCount, which is
    ''' read as a Boolean.
    ''' </summary>
    Public Function getIsPrintPackingCount() As Integer
        getIsPrintPackingCount = 0
        Try
            getIsPrintPackingCount = posCommonApi.getSingleTagXml(comment, "isPrintPackingCount")
        Catch ex As Exception
            getIsPrintPackingCount = 0
        End Try
    End Function
    Public Sub setIsPrintPackingCount(ByVal isPrintPackingCount As Integer)
        Try
            posCommonApi.updateAndAddFieldForXml(comment, "isPrintPackingCount", isPrintPackingCount, True)
        Catch ex As Exception

        End Try
    End Sub
    Public Sub setGroupID(ByVal initGroupID As String)
        Try
            posCommonApi.updateAndAddFieldForXml(comment, "groupID", initGroupID, True)
        Catch ex As Exception

        End Try
    End Sub
    Public Function getGroupID() As String
        getGroupID = ""
        Try
            getGroupID = posCommonApi.getSingleTagXml(comment, "groupID")
        Catch ex As Exception
            getGroupID = ""
        End Try
    End Function
    Public Function isPrintQtyCount() As Boolean
        isPrintQtyCount = False
        Try
            isPrintQtyCount = posCommonApi.getSingleTagXml(comment, "isPrintQtyCount")
        Catch ex As Exception
            isPrintQtyCount = False
        End Try
    End Function
    Public Sub setIsPrintQtyCount(ByVal initIsPrintQtyCount As Boolean)
        Try
            posCommonApi.updateAndAddFieldForXml(comment, "isPrintQtyCount", initIsPrintQtyCount, True)
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' There is no preset value: the result is set either from the tag or, when the read throws, to
    ''' an empty string.
    ''' </summary>
    Public Function getDoNotPrint() As String
        Try
            getDoNotPrint = posCommonApi.getSingleTagXml(comment, "doNotPrint")
        Catch ex As Exception
            getDoNotPrint = ""
        End Try
    End Function
    ''' <summary>
    ''' Returns whether the tag was written.
    ''' </summary>
    Public Function setDoNotPrint(ByVal initDoNotPrint As String) As Boolean
        ' If updateAndAddFieldForXml throws, the empty Catch falls through to End Function, so the
        ' function returns False, the default Boolean.
        Try
            Return posCommonApi.updateAndAddFieldForXml(comment, "doNotPrint", initDoNotPrint, True)
        Catch ex As Exception

        End Try
    End Function

    ''' <summary>
    ''' Reads a tag whose name is the device name itself, for example tag Bar1 for device Bar1, and
    ''' converts it to Boolean. The returned value comes only from that device-named tag, and any
    ''' failure gives False.
    ''' </summary>
    Public Function doNotPrintForDeviceName(ByVal initDeviceName As String) As Boolean
        getDoNotPrint()
        doNotPrintForDeviceName = False
        Try
            doNotPrintForDeviceName = posCommonApi.getSingleTagXml(comment, initDeviceName)
        Catch ex As Exception
            doNotPrintForDeviceName = False
        End Try
    End Function

    Public Sub setOriginalUnitPrice(ByVal initOriginalUnitPrice As Double)
        ' Unlike most setters here, this one has no Try, so an exception from
        ' updateAndAddFieldForXml reaches the caller.
        posCommonApi.updateAndAddFieldForXml(comment, "originalUnitPrice", initOriginalUnitPrice, True)
    End Sub
    Public Function getOriginalUnitPrice() As Double
        getOriginalUnitPrice = 0
        Try
            ' Rounded to 2 digits by myMathRound. The Catch is empty, so a failure leaves the
            ' preset 0.
            getOriginalUnitPrice = posCommonApi.myMathRound(posCommonApi.getSingleTagXml(comment, "originalUnitPrice"), 2)
        Catch ex As Exception
        End Try
    End Function
    ''' <summary>
    ''' Chooses the display name in one of three ways, with no exception handling. An itemID
    ''' containing *: is returned uppercased. Otherwise, if comment holds the &lt;*wo*&gt; marker,
    ''' the stored DishName1 or DishName2 is used. Otherwise the result is "ID: " plus the
    ''' uppercased itemID. A Nothing itemID or comment throws NullReferenceException.
    ''' </summary>
    Public Function getOrderSubDishName(ByVal initlang As Integer) As String
        getOrderSubDishName = ""
        If itemID.Contains("*:") Then
            ' For example, itemID ab*:c gives AB*:C.
            getOrderSubDishName = itemID.ToUpper
        Else
            If comment.Contains("<*wo*>") Then
                ' initlang 0 selects DishName1 and 1 selects DishName2. Any other value leaves the
                ' result empty, which then triggers the Substring fallback below.
                If initlang = 0 Then
                    getOrderSubDishName = posCommonApi.getSingleTagXml(comment, "DishName1")
                ElseIf initlang = 1 Then
                    getOrderSubDishName = posCommonApi.getSingleTagXml(comment, "DishName2")
                End If

                If getOrderSubDishName = "" Then
                    ' Drops the first four characters, so itemID ABCDcola gives cola. An itemID
                    ' shorter than four characters makes Substring throw
                    ' ArgumentOutOfRangeException, which is not caught.
                    getOrderSubDishName = itemID.Substring(4)
                End If
            Else
                ' For example, itemID d12 with no marker in comment gives "ID: D12".
                getOrderSubDishName = "ID: " + itemID.ToUpper
            End If
        End If
    End Function
    ''' <summary>
    ''' Writes both names and then a *wo* tag with value 1; getOrderSubDishName reads the names only
    ''' when comment contains &lt;*wo*&gt;. There is no Try, so a failing write stops the method
    ''' before the later tags are written.
    ''' </summary>
    Public Sub setOrderSubDishName(ByVal initDishName1 As String, initDishName2 As String)
        posCommonApi.updateAndAddFieldForXml(comment, "DishName1", initDishName1, True)
        posCommonApi.updateAndAddFieldForXml(comment, "DishName2", initDishName2, True)
        posCommonApi.updateAndAddFieldForXml(comment, "*wo*", 1, True)
    End Sub
    Public Function getIsRequireSelectionItem() As Boolean
        getIsRequireSelectionItem = False
        Try
            getIsRequireSelectionItem = posCommonApi.getSingleTagXml(comment, "isRequireSelectionItem")
        Catch ex As Exception
            getIsRequireSelectionItem = False
        End Try
    End Function

    Public Sub setIsRequireSelectionItem(ByVal initIsRequireSelectionItem As Boolean)
        Try
            posCommonApi.updateAndAddFieldForXml(comment, "isRequireSelectionItem", initIsRequireSelectionItem, True)
        Catch ex As Exception

        End Try
    End Sub

    Public Function isOverideDiscountByAdvanceSetting() As Boolean
        isOverideDiscountByAdvanceSetting = False
        Try
            isOverideDiscountByAdvanceSetting = posCommonApi.getSingleTagXml(comment, "isOverideDiscountByAdvanceSetting")
        Catch ex As Exception
            isOverideDiscountByAdvanceSetting = False
        End Try
    End Function

    Public Function getIsOverideDiscountByAdvanceSettingXml() As String
        Try
            ' Read as text rather than Boolean, from a separate tag whose name adds Xml to the
            ' flag tag read by isOverideDiscountByAdvanceSetting.
            getIsOverideDiscountByAdvanceSettingXml = posCommonApi.getSingleTagXml(comment, "isOverideDiscountByAdvanceSettingXml")
        Catch ex As Exception
            getIsOverideDiscountByAdvanceSettingXml = ""
        End Try
    End Function


    Public Function getOriginalDisc() As String
        Try
            getOriginalDisc = posCommonApi.getSingleTagXml(comment, "originalDisc")
        Catch ex As Exception
            getOriginalDisc = ""
        End Try
    End Function

    ''' <summary>
    ''' Does nothing unless type is 1 and takeOrderFunction.isDiscountItem accepts itemID. In that
    ''' case the value is written under tag P into itemID rather than comment, with False as the
    ''' last argument. Exceptions are not caught.
    ''' </summary>
    Public Sub changeDiscountAmtPercentage(ByVal initAmtPercentage As String)
        If type = 1 Then
            If takeOrderFunction.isDiscountItem(itemID) Then
                posCommonApi.updateAndAddFieldForXml(itemID, "P", initAmtPercentage, False)
            End If
        End If
    End Sub

    Public Function isOverRidePrintOnTopIndexForDish() As Boolean
        isOverRidePrintOnTopIndexForDish = False
        Try
            isOverRidePrintOnTopIndexForDish = posCommonApi.getSingleTagXml(comment, "isOverRidePrintOnTopIndexForDish")
        Catch ex As Exception
            isOverRidePrintOnTopIndexForDish = False
        End Try
    End Function
    ''' <summary>
    ''' Returns whether the tag was written.
    ''' </summary>
    Public Function setIsOverRidePrintOnTopIndexForDish(ByVal initIsOverRidePrintOnTopIndexForDish As Boolean) As Boolean
        Try
            ' As in setDoNotPrint, a thrown write falls through the empty Catch and the function
            ' returns False.
            Return posCommonApi.updateAndAddFieldForXml(comment, "isOverRidePrintOnTopIndexForDish", initIsOverRidePrintOnTopIndexForDish, True)
        Catch ex As Exception

        End Try
    End Function
    Public Function getPrintOnTopIndex() As Double
        getPrintOnTopIndex = 0
        Try
            ' Returned as a Double rounded to 2 digits by myMathRound, or 0 when the read, the
            ' rounding or the conversion throws.
            getPrintOnTopIndex = posCommonApi.myMathRound(posCommonApi.getSingleTagXml(comment, "printOnTopIndex"), 2)
        Catch ex As Exception
            getPrintOnTopIndex = 0
        End Try
    End Function
    Public Sub setPrintOnTopIndex(ByVal initPrintOnTopIndex As Double)
        Try
            posCommonApi.updateAndAddFieldForXml(comment, "printOnTopIndex", initPrintOnTopIndex, True)
        Catch ex As Exception

        End Try
    End Sub
End Class
''' <summary>
''' Reduced line record keyed by orderSubSubDishID that points to its sub-line through
''' orderSubDishID, with properties only and no tag helpers or constructor. Its String fields start
''' as Nothing, so calling a string method on one before it is set throws NullReferenceException.
''' </summary>
Public Class orderSubSubDish
    Private orderSubSubDishID As String = Nothing
    Private orderSubDishID As String = Nothing
    Private itemID As String = Nothing


    Private quantity As Double = 0#
    Private status As String = Nothing


    Private price As Double = 0#
    Private taxRate As Double = 0#
    Private clickTime As DateTime = Nothing
    Private comment As String = Nothing


    Private printToWhere As Integer = 0


    Private type As Integer = 0


    ''' <summary>
    ''' Starts at the text "0", unlike orderSubDish, where color starts empty.
    ''' </summary>
    Private color As String = "0"

    Property vOrderSubSubDishID() As String
        Get
            Return orderSubSubDishID
        End Get
        Set(ByVal Value As String)
            orderSubSubDishID = Value
        End Set
    End Property
    Property vOrderSubDishID() As String
        Get
            Return orderSubDishID
        End Get
        Set(ByVal Value As String)
            orderSubDishID = Value
        End Set
    End Property
    Property vItemID() As String
        Get
            Return itemID
        End Get
        Set(ByVal Value As String)
            itemID = Value
        End Set
    End Property
    Property vQuantity() As Double
        Get
            Return quantity
        End Get
        Set(ByVal Value As Double)
            quantity = Value
        End Set
    End Property
    Property vStatus() As String
        Get
            Return status
        End Get
        Set(ByVal Value As String)
            status = Value
        End Set
    End Property

    Property vPrice() As Double
        Get
            Return price
        End Get
        Set(ByVal Value As Double)
            price = Value
        End Set
    End Property

    Property vTaxRate() As Double
        Get
            Return taxRate
        End Get
        Set(ByVal Value As Double)
            taxRate = Value
        End Set
    End Property

    Property vClickTime() As DateTime
        Get
            Return clickTime
        End Get
        Set(ByVal Value As DateTime)
            clickTime = Value
        End Set
    End Property
    Property vComment() As String
        Get
            Return comment
        End Get
        Set(ByVal Value As String)
            comment = Value
        End Set
    End Property
    Property vPrintToWhere() As Integer
        Get
            Return printToWhere
        End Get
        Set(ByVal Value As Integer)
            printToWhere = Value
        End Set
    End Property
    Property vType() As Integer
        Get
            Return type
        End Get
        Set(ByVal Value As Integer)
            type = Value
        End Set
    End Property
    Property vColor() As String
        Get
            Return color
        End Get
        Set(ByVal Value As String)
            color = Value
        End Set
    End Property
End Class

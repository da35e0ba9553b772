''' <summary>
''' Holds one ordered dish line: identifiers, quantity, price, tax, print and status fields, and a
''' list of orderSubDish modifiers, each exposed through a plain v-prefixed property. Most feature
''' flags and settings are not fields but tagged values packed into the comment string. Each setX
''' writes a tag through posCommonApi.updateAndAddFieldForXml, and the matching getX or isX reads it
''' back with getSingleTagXml, so both halves of a pair must use exactly the same tag text. The flag
''' and value readers wrap their conversion in Try and fall back to False, zero or an empty string.
''' addSubDish keeps the modifier list ordered and restamps click times to match it, and
''' isAllowToAddSubDish checks per-group modifier limits stored in nested tags. calculateTimeTrack
''' turns stored start and stop times, rates and caps into the line price and rewrites the display
''' names.
''' </summary>
Public Class orderDish
    Private orderDishID As String
    Private orderID As String
    Private itemID As String
    Private quantity As Double
    Private tables As String
    ''' <summary>
    ''' Starts at -1 from the constructor; getMergeSizeUseForPrice falls back to this value whenever
    ''' its own tag is empty.
    ''' </summary>
    Private size As Integer
    Private changeStatus As String
    Private status As String
    Private price As Double
    Private taxRate As Double
    Private printTime As Date
    Private clickTime As Date
    Private modifyBy As String
    Private addBy As String
    Private deletedBy As String
    ''' <summary>
    ''' Besides free text, this carries the tagged settings that most get and set methods below read
    ''' and write, so assigning a new string through vComment replaces every flag stored in it.
    ''' </summary>
    Private comment As String
    Private printToWhere As Integer
    Private type As Integer
    Private color As String = ""
    Private lastQuantity As Double
    Private category As String
    Private priceChange As Integer
    Private deletedStatus As Integer
    Private taxID As String = ""
    Private itemType As Integer = 0 '0 = Normal Dish, 1 = Coupon Free Item, 2 = Discount qty as dish ,3 = discount amt per/item dish
    Private isLiquor As Boolean = False
    Private isDisplaySelect As Boolean = False
    Private isCurrentSelect As Boolean = False
    Private isSelectSent As Boolean = False
    ''' <summary>
    ''' Modifier lines for this dish; addSubDish orders it, and the counting, limit, discount and
    ''' minimum-amount methods iterate it, so it must not be Nothing when they run.
    ''' </summary>
    Private subDish As New List(Of orderSubDish)
    Private requestItemID As String = ""
    Private kitchenDisplayStatus As Integer = 0
    Private Id As String = ""
    Private isSavedInDB As Boolean = False
    Private originalOrderDishID As String = ""
    ''' <summary>
    ''' Created when the instance is built and not touched again by New; vLocalOrderItemInfo reads
    ''' and replaces it directly.
    ''' </summary>
    Private localOrderItemInfo As New orderItemInfo
    ''' <summary>
    ''' Resets scalars only: numbers assigned Nothing become 0 and dates become Date.MinValue, while
    ''' size, printToWhere and type get -1; subDish, localOrderItemInfo, color, Id and the selection
    ''' flags keep their declaration initializers.
    ''' </summary>
    Public Sub New()
        orderDishID = ""
        orderID = ""
        itemID = ""
        quantity = Nothing
        tables = ""
        size = -1
        changeStatus = ""
        status = ""
        price = Nothing
        taxRate = Nothing
        printTime = Nothing
        clickTime = Nothing
        modifyBy = ""
        addBy = ""
        deletedBy = ""
        comment = ""
        printToWhere = -1
        type = -1
        lastQuantity = Nothing
        category = ""
        priceChange = 0
        deletedStatus = 0
        taxID = ""
        itemType = 0
    End Sub
    Public Property vLocalOrderItemInfo() As orderItemInfo
        Get
            Return localOrderItemInfo
        End Get
        Set(ByVal Value As orderItemInfo)
            localOrderItemInfo = Value
        End Set
    End Property
    Public Property vOriginalOrderDishID() As String
        Get
            Return originalOrderDishID
        End Get
        Set(ByVal Value As String)
            originalOrderDishID = Value
        End Set
    End Property

    Public Property vIsSavedInDB() As Boolean
        Get
            Return isSavedInDB
        End Get
        Set(ByVal Value As Boolean)
            isSavedInDB = Value
        End Set
    End Property
    Public Property vID() As String
        Get
            Return Id
        End Get
        Set(ByVal Value As String)
            Id = Value
        End Set
    End Property
    Public Property vKitchenDisplayStatus() As Integer
        Get
            Return kitchenDisplayStatus
        End Get
        Set(ByVal Value As Integer)
            kitchenDisplayStatus = Value
        End Set
    End Property
    Public Property vRequestItemID() As String
        Get
            Return requestItemID
        End Get
        Set(ByVal Value As String)
            requestItemID = Value
        End Set
    End Property
    ''' <summary>
    ''' The setter installs the caller's list object, so later addSubDish calls and the counting
    ''' methods work on that same list.
    ''' </summary>
    Public Property vSubDish() As List(Of orderSubDish)
        Get
            Return subDish
        End Get
        Set(ByVal Value As List(Of orderSubDish))
            subDish = Value
        End Set
    End Property
    Public Property vIsLiquor() As Boolean
        Get
            Return isLiquor
        End Get
        Set(ByVal Value As Boolean)
            isLiquor = Value
        End Set
    End Property
    Public Property vItemType() As Integer
        Get
            Return itemType
        End Get
        Set(ByVal Value As Integer)
            itemType = Value
        End Set
    End Property
    Public Property vTaxID() As String
        Get
            Return taxID
        End Get
        Set(ByVal Value As String)
            taxID = Value
        End Set
    End Property
    Public Property vIsSelectSent() As Boolean
        Get
            Return isSelectSent
        End Get
        Set(ByVal Value As Boolean)
            isSelectSent = Value
        End Set
    End Property
    Public Property vIsCurrentSelect() As Boolean
        Get
            Return isCurrentSelect
        End Get
        Set(ByVal Value As Boolean)
            isCurrentSelect = Value
        End Set
    End Property
    Public Property vIsDisplaySelect() As Boolean
        Get
            Return isDisplaySelect
        End Get
        Set(ByVal Value As Boolean)
            isDisplaySelect = Value
        End Set
    End Property
    Public Property vDeletedStatus() As Integer
        Get
            Return deletedStatus
        End Get
        Set(ByVal Value As Integer)
            deletedStatus = Value
        End Set
    End Property
    Public Property vPriceChange() As Integer
        Get
            Return priceChange
        End Get
        Set(ByVal Value As Integer)
            priceChange = Value
        End Set
    End Property
    Public Property vCategory() As String
        Get
            Return category
        End Get
        Set(ByVal Value As String)
            category = Value
        End Set
    End Property
    Public Property vOrderDishID() As String
        Get
            Return orderDishID
        End Get
        Set(ByVal Value As String)
            orderDishID = Value
        End Set
    End Property
    Public Property vOrderID() As String
        Get
            Return orderID
        End Get
        Set(ByVal Value As String)
            orderID = Value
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
    ''' <summary>
    ''' This quantity multiplies into the group limit in isAllowToAddSubDish, the flat discount in
    ''' setDiscountQtyAsOrderItem, the minimum in isValidForMiniRequireAmountForItem and the charge
    ''' in calculateTimeTrack.
    ''' </summary>
    Public Property vQuantity() As Double
        Get
            Return quantity
        End Get
        Set(ByVal Value As Double)
            quantity = Value
        End Set
    End Property
    Public Property vTables() As String
        Get
            Return tables
        End Get
        Set(ByVal Value As String)
            tables = Value
        End Set
    End Property
    Public Property vSize() As Integer
        Get
            Return size
        End Get
        Set(ByVal Value As Integer)
            size = Value
        End Set
    End Property
    Public Property vChangeStatus() As String
        Get
            Return changeStatus
        End Get
        Set(ByVal Value As String)
            changeStatus = Value
        End Set
    End Property
    Public Property vStatus() As String
        Get
            Return status
        End Get
        Set(ByVal Value As String)
            status = Value
        End Set
    End Property
    ''' <summary>
    ''' calculateTimeTrack overwrites this with quantity times the time charge, and
    ''' isValidForMiniRequireAmountForItem adds modifier prices to it before comparing against a
    ''' per-unit minimum times quantity.
    ''' </summary>
    Public Property vPrice() As Double
        Get
            Return price
        End Get
        Set(ByVal Value As Double)
            price = Value
        End Set
    End Property
    Public Property vTaxRate() As Double
        Get
            Return taxRate
        End Get
        Set(ByVal Value As Double)
            taxRate = Value
        End Set
    End Property
    Public Property vPrintTime() As Date
        Get
            Return printTime
        End Get
        Set(ByVal Value As Date)
            printTime = Value
        End Set
    End Property
    Public Property vClickTime() As Date
        Get
            Return clickTime
        End Get
        Set(ByVal Value As Date)
            clickTime = Value
        End Set
    End Property
    Public Property vModifyBy() As String
        Get
            Return modifyBy
        End Get
        Set(ByVal Value As String)
            modifyBy = Value
        End Set
    End Property
    Public Property vAddBy() As String
        Get
            Return addBy
        End Get
        Set(ByVal Value As String)
            addBy = Value
        End Set
    End Property
    Public Property vDeletedBy() As String
        Get
            Return deletedBy
        End Get
        Set(ByVal Value As String)
            deletedBy = Value
        End Set
    End Property
    Public Property vComment() As String
        Get
            Return comment
        End Get
        Set(ByVal Value As String)
            comment = Value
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
    Public Property vType() As Integer
        Get
            Return type
        End Get
        Set(ByVal Value As Integer)
            type = Value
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
    Public Property vLastQuantity() As Double
        Get
            Return lastQuantity
        End Get
        Set(ByVal Value As Double)
            lastQuantity = Value
        End Set
    End Property
    ''' <summary>
    ''' Builds the copy by serializing this instance and deserializing the text back, with p_This
    ''' handed to the deserializer; a Nothing result raises a bare Exception, so callers never
    ''' receive Nothing.
    ''' </summary>
    Public Function DeepClone() As orderDish
        Dim p_This As New orderDish
        p_This = posCommonApi.deSerializeAnObject(posCommonApi.SerializeAnObject(Me), p_This)
        If p_This Is Nothing Then
            Throw New Exception
        End If
        Return p_This
    End Function

    ''' <summary>
    ''' Same filter as getAccessoryQuantityCount, but the running sum is an Integer, so each
    ''' fractional accessory quantity is rounded as it is added; use the Double version where
    ''' fractions matter.
    ''' </summary>
    Public Function getAccessoryCount() As Integer
        Dim initAccessoryCount As Integer = 0
        For Each orderSubDish As orderSubDish In subDish
            If orderSubDish.vType = defineVariable.subDishType.accessory Then
                initAccessoryCount = initAccessoryCount + orderSubDish.vQuantity
            End If
        Next
        Return initAccessoryCount
    End Function
    ''' <summary>
    ''' Sums vQuantity of accessory-type modifiers as a Double; accessories of 1 and 0.5 give 1.5.
    ''' </summary>
    Public Function getAccessoryQuantityCount() As Double
        Dim initAccessoryQuantityCount As Double = 0
        For Each orderSubDish As orderSubDish In subDish
            If orderSubDish.vType = defineVariable.subDishType.accessory Then
                initAccessoryQuantityCount = initAccessoryQuantityCount + orderSubDish.vQuantity
            End If
        Next
        Return initAccessoryQuantityCount
    End Function
    ''' <summary>
    ''' Same summing rule as the accessory count, restricted to cookingStyle-type modifiers.
    ''' </summary>
    Public Function getCookingStyleQuantityCount() As Double
        Dim initCookingStyleQuantityCount As Double = 0
        For Each orderSubDish As orderSubDish In subDish
            If orderSubDish.vType = defineVariable.subDishType.cookingStyle Then
                initCookingStyleQuantityCount = initCookingStyleQuantityCount + orderSubDish.vQuantity
            End If
        Next
        Return initCookingStyleQuantityCount
    End Function
    Public Function numOfSubDish() As Integer
        Return subDish.Count
    End Function
    ''' <summary>
    ''' Places a modifier and then restamps click times so their order matches list order: each
    ''' modifier gets setupDate, one hour before now, plus 1, 3, 5 and so on seconds by position, so
    ''' three modifiers get +1s, +3s and +5s.
    ''' </summary>
    Public Sub addSubDish(ByVal initOrderSubDish As orderSubDish, ByVal initOrderSubDishID As String, Optional ByVal initIsAddToLast As Boolean = False)
        ' Index of the modifier whose ID equals initOrderSubDishID; it is the anchor that the new
        ' modifier is placed after.
        Dim foundPosition As Integer = -1
        Dim setupDate As Date = Date.Now.AddMinutes(-60)
        Dim addSecond As Integer = 1
        For j As Integer = 0 To subDish.Count - 1
            If subDish(j).vOrderSubDishID = initOrderSubDishID Then
                foundPosition = j
                Exit For
            End If
        Next
        ' Append mode ignores the anchor, puts the new modifier at the end, and then restamps
        ' every modifier's time, not only the new one.
        If initIsAddToLast = True Then
            subDish.Add(initOrderSubDish)
            For j As Integer = 0 To subDish.Count - 1
                subDish(j).vClickTime = posCommonApi.DateAdd(posCommonApi.DateInterval.Second, addSecond, setupDate)
                addSecond = addSecond + 2
            Next
            Exit Sub
        End If

        If foundPosition > -2 Then
            ' Inserts right after the anchor, so an anchor at index 1 puts the new modifier at
            ' index 2 and shifts later ones down by one before the times are restamped.
            subDish.Insert(foundPosition + 1, initOrderSubDish)

            ' setup clicktime for all subdish
            For j As Integer = 0 To subDish.Count - 1
                subDish(j).vClickTime = setupDate.AddSeconds(addSecond)
                addSecond = addSecond + 2
            Next
        Else
            subDish.Add(initOrderSubDish)
        End If


    End Sub
    ''' <summary>
    ''' True only when the isSubDish tag evaluates to 1 through posCommonApi.Val; any other value,
    ''' or an exception, gives False.
    ''' </summary>
    Public Function isSubDish() As Boolean
        Try
            If posCommonApi.Val(posCommonApi.getSingleTagXml(Me.comment, "isSubDish")) = 1 Then
                Return True
            End If
        Catch ex As Exception

        End Try
        Return False
    End Function
    ''' <summary>
    ''' The DNPONR tag text is converted to Boolean implicitly; text that does not convert throws
    ''' inside the Try, and the method returns False.
    ''' </summary>
    Public Function doNotPrintOnReceipt() As Boolean
        Dim retB As Boolean = False
        Try
            retB = posCommonApi.getSingleTagXml(comment, "DNPONR")
            Return retB

        Catch ex As Exception

        End Try
        Return False
    End Function
    ''' <summary>
    ''' Stores CStr of the flag, which is "True" or "False", under the DNPONR tag that
    ''' doNotPrintOnReceipt reads; helper exceptions are swallowed, so a failed write is silent.
    ''' </summary>
    Public Sub setDoNotPrintOnReceipt(ByVal initDoNotPrintOnReceipt As Boolean)
        Try
            posCommonApi.updateAndAddFieldForXml(comment, "DNPONR", CStr(initDoNotPrintOnReceipt), True)

        Catch ex As Exception

        End Try
    End Sub


    ''' <summary>
    ''' Returns the parentOrderDishID tag as raw text with no conversion, or an empty string if the
    ''' read throws.
    ''' </summary>
    Public Function getParentOrderDishID() As String
        Dim parentOrderDishID As String = ""

        Try


            parentOrderDishID = posCommonApi.getSingleTagXml(comment, "parentOrderDishID")

        Catch ex As Exception
            parentOrderDishID = ""
        End Try
        Return parentOrderDishID
    End Function
    ''' <summary>
    ''' Reads the isAppetizer tag that setAppetizer writes; unconvertible text gives False.
    ''' </summary>
    Public Function isAppetizer() As Boolean
        Dim retB As Boolean = False
        Try
            retB = posCommonApi.getSingleTagXml(comment, "isAppetizer")
            Return retB

        Catch ex As Exception
            retB = False
        End Try
        Return False
    End Function
    Public Sub setAppetizer(ByVal initIsAppetizer As Boolean)
        Try
            posCommonApi.updateAndAddFieldForXml(comment, "isAppetizer", CStr(initIsAppetizer), True)

        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Reads the isOpenPrice tag written by setIsOpenPrice; a failed Boolean conversion gives
    ''' False.
    ''' </summary>
    Public Function isOpenPrice() As Boolean
        Dim retB As Boolean = False
        Try
            retB = posCommonApi.getSingleTagXml(comment, "isOpenPrice")
            Return retB

        Catch ex As Exception
            retB = False
        End Try
        Return False
    End Function
    Public Sub setIsOpenPrice(ByVal initIsOpenPrice As Boolean)
        Try
            posCommonApi.updateAndAddFieldForXml(comment, "isOpenPrice", CStr(initIsOpenPrice), True)

        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Stores the caller's string unchanged under groupDisc; getGroupDisc returns it as is, or an
    ''' empty string on error.
    ''' </summary>
    Public Sub setGroupDisc(ByVal initGroupDisc As String)
        Try
            posCommonApi.updateAndAddFieldForXml(comment, "groupDisc", initGroupDisc, True)

        Catch ex As Exception

        End Try
    End Sub
    Public Function getGroupDisc() As String
        Dim retS As String = ""
        Try
            retS = posCommonApi.getSingleTagXml(comment, "groupDisc")
            Return retS
        Catch ex As Exception
            retS = ""
        End Try
        Return ""
    End Function
    ''' <summary>
    ''' The tag buyNGetNOffID is shared by this setter and getBuyNGetNOffID, and the value passes
    ''' through as plain text.
    ''' </summary>
    Public Sub setBuyNGetNOffID(ByVal initBuyNGetOffID As String)
        Try
            posCommonApi.updateAndAddFieldForXml(comment, "buyNGetNOffID", initBuyNGetOffID, True)

        Catch ex As Exception

        End Try
    End Sub
    Public Function getBuyNGetNOffID() As String
        Dim retS As String = ""
        Try
            retS = posCommonApi.getSingleTagXml(comment, "buyNGetNOffID")
            Return retS
        Catch ex As Exception
            retS = ""
        End Try
        Return ""
    End Function
    Public Sub setIsScaleItem(ByVal initIsScaleItem As Boolean)
        Try
            posCommonApi.updateAndAddFieldForXml(comment, "isScaleItem", CStr(initIsScaleItem), True)

        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Reads the isScaleItem tag from setIsScaleItem and converts it implicitly to Boolean.
    ''' </summary>
    Public Function isScaleItem() As Boolean
        Dim retB As Boolean = False
        Try
            retB = posCommonApi.getSingleTagXml(comment, "isScaleItem")
            Return retB

        Catch ex As Exception
            retB = False
        End Try
        Return False
    End Function
    Public Sub setTotalItemDiscount(ByVal initTotalItemDiscount As Double)
        Try
            posCommonApi.updateAndAddFieldForXml(comment, "totalItemDiscount", CStr(initTotalItemDiscount), True)

        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' The stored text is parsed with posCommonApi.Val and passed through myMathRound to two
    ''' decimals; a failed read gives 0.
    ''' </summary>
    Public Function getTotalItemDiscount() As Double
        Dim retD As Double = 0
        Try
            retD = posCommonApi.Val(posCommonApi.getSingleTagXml(comment, "totalItemDiscount"))
        Catch ex As Exception
            retD = 0
        End Try
        Return posCommonApi.myMathRound(retD, 2)
    End Function
    Public Sub setIsBuffetDish(ByVal initIsBuffetDish As Boolean)
        Try
            posCommonApi.updateAndAddFieldForXml(comment, "isBuffetDish", CStr(initIsBuffetDish), True)

        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Reads the isBuffetDish tag; errors in conversion fall back to False.
    ''' </summary>
    Public Function isBuffetDish() As Boolean
        Dim retB As Boolean = False
        Try
            retB = posCommonApi.getSingleTagXml(comment, "isBuffetDish")
            Return retB

        Catch ex As Exception
            retB = False
        End Try
        Return False
    End Function
    Public Sub setDoNotDiscount(ByVal initDoNotDiscount As Boolean)
        Try
            posCommonApi.updateAndAddFieldForXml(comment, "doNotDiscount", CStr(initDoNotDiscount), True)

        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Reads the doNotDiscount tag that setDoNotDiscount writes; unconvertible text returns False.
    ''' </summary>
    Public Function getDoNotDiscount() As Boolean
        Dim retB As Boolean = False
        Try
            retB = posCommonApi.getSingleTagXml(comment, "doNotDiscount")
            Return retB

        Catch ex As Exception
            retB = False
        End Try
        Return False
    End Function
    ''' <summary>
    ''' The value is itself a tagged string; getLimitSubdishQtyByGroupID and its two siblings read
    ''' per-group entries nested inside it.
    ''' </summary>
    Public Sub setlimitSubdish(ByVal initLimitSubdish As String)
        Try
            posCommonApi.updateAndAddFieldForXml(comment, "limitSubdish", initLimitSubdish, True)

        Catch ex As Exception

        End Try
    End Sub
    Public Function getLimitSubdish() As String
        Dim retS As String = ""
        Try
            retS = posCommonApi.getSingleTagXml(comment, "limitSubdish")
            Return retS
        Catch ex As Exception
            retS = ""
        End Try
        Return ""
    End Function
    ''' <summary>
    ''' Reads the groupIDQty entry for the group from inside the limitSubdish tag, so group 7 reads
    ''' groupIDQty7; an exception gives 0.
    ''' </summary>
    Public Function getLimitSubdishQtyByGroupID(ByVal initGroupID As String) As Integer
        Dim retInt As Integer = 0
        Try
            retInt = posCommonApi.Val(posCommonApi.getSingleTagXml(posCommonApi.getSingleTagXml(Me.comment, "limitSubdish"), "groupIDQty" & initGroupID))
            Return retInt
        Catch ex As Exception

        End Try
        Return 0
    End Function
    ''' <summary>
    ''' Reads groupIDAddition plus the group ID; isAllowToAddSubDish treats 1 as permission to go
    ''' past the limit at an extra charge.
    ''' </summary>
    Public Function getLimitSubdishAddtionByGroupID(ByVal initGroupID As String) As Integer
        Dim retInt As Integer = 0
        Try
            retInt = posCommonApi.Val(posCommonApi.getSingleTagXml(posCommonApi.getSingleTagXml(Me.comment, "limitSubdish"), "groupIDAddition" & initGroupID))
            Return retInt
        Catch ex As Exception

        End Try
        Return 0
    End Function
    ''' <summary>
    ''' Per-unit charge for modifiers beyond the group limit, read from groupIDAdditionalQtyPrice
    ''' plus the group ID and rounded to two decimals.
    ''' </summary>
    Public Function getLimitSubdishAddtionQtyPriceByGroupID(ByVal initGroupID As String) As Double
        Dim retD As Double = 0
        Try
            retD = posCommonApi.Val(posCommonApi.getSingleTagXml(posCommonApi.getSingleTagXml(Me.comment, "limitSubdish"), "groupIDAdditionalQtyPrice" & initGroupID))
            Return posCommonApi.myMathRound(retD, 2)
        Catch ex As Exception

        End Try
        Return 0
    End Function
    ''' <summary>
    ''' Decides whether a modifier of the given group fits under that group's limit and prices it
    ''' when the limit is exceeded but additions are allowed.
    ''' </summary>
    Public Function isAllowToAddSubDish(ByVal initGroupID As String, ByRef initAddingOrderSubDish As orderSubDish) As Boolean
        ' The group limit scales with dish quantity and is held in an Integer, so fractional
        ' products are rounded; a limit of 2 with quantity 2 allows 4.
        Dim limitQty As Integer = Me.getLimitSubdishQtyByGroupID(initGroupID) * Me.quantity
        ' Counting starts from the adding modifier's own quantity, so that modifier must not
        ' already be in subDish, or it would be counted twice.
        Dim orderSubDishQty As Integer = initAddingOrderSubDish.vQuantity
        Dim retB As Boolean = False
        Dim addtionIsExceedOrNot As Integer = Me.getLimitSubdishAddtionByGroupID(initGroupID)
        For Each xOrderSubDish As orderSubDish In subDish
            If xOrderSubDish.getGroupID = initGroupID Then
                orderSubDishQty = orderSubDishQty + xOrderSubDish.vQuantity
            End If
        Next
        ' With 3 existing plus 1 adding, the total is 4, which is within a limit of 4; adding 2
        ' instead makes 5 and falls to the addition rule.
        If limitQty >= orderSubDishQty Then
            retB = True
        Else
            If addtionIsExceedOrNot = 1 Then
                ' Charges the whole adding quantity at the extra rate, not only the part over the
                ' limit; quantity 2 at 1.50 sets the price to 3.00 on the caller's modifier.
                initAddingOrderSubDish.vPrice = initAddingOrderSubDish.vQuantity * getLimitSubdishAddtionQtyPriceByGroupID(initGroupID)
                retB = True
            Else
                retB = False
            End If
        End If
        Return retB
    End Function
    ''' <summary>
    ''' Reads the isPrintQtyCount tag and converts it implicitly to Boolean, falling back to False.
    ''' </summary>
    Public Function isPrintQtyCount() As Boolean
        Dim retB As Boolean = False
        Try
            retB = posCommonApi.getSingleTagXml(comment, "isPrintQtyCount")
            Return retB

        Catch ex As Exception
            retB = False
        End Try
        Return False
    End Function
    ''' <summary>
    ''' Returns whatever updateAndAddFieldForXml returns; if it throws, the function reaches its end
    ''' without a Return, and VB supplies False.
    ''' </summary>
    Public Function setIsPrintQtyCount(ByVal initIsPrintQtyCount As Boolean) As Boolean
        Try
            Return posCommonApi.updateAndAddFieldForXml(comment, "isPrintQtyCount", CStr(initIsPrintQtyCount), True)
        Catch ex As Exception

        End Try
    End Function
    ''' <summary>
    ''' Returns the doNotPrint tag as raw text; setDoNotPrint stores whatever string it is given.
    ''' </summary>
    Public Function getDoNotPrint() As String
        Dim retS As String = ""
        Try
            retS = posCommonApi.getSingleTagXml(comment, "doNotPrint")
            Return retS
        Catch ex As Exception
            Return ""
        End Try
        Return ""
    End Function
    Public Function setDoNotPrint(ByVal initDoNotPrint As String) As Boolean
        Try
            Return posCommonApi.updateAndAddFieldForXml(comment, "doNotPrint", initDoNotPrint, True)
        Catch ex As Exception

        End Try
    End Function
    ''' <summary>
    ''' Looks up a tag named by the device name itself at the top level of comment, not inside the
    ''' doNotPrint value, and returns True only when that tag converts to True.
    ''' </summary>
    Public Function doNotPrintForDeviceName(ByVal initDeviceName As String) As Boolean
        Dim retBool As Boolean = False
        Me.getDoNotPrint()
        retBool = False
        Try
            retBool = posCommonApi.getSingleTagXml(comment, initDeviceName)
            Return retBool
        Catch ex As Exception
            Return False
        End Try

        Return False
    End Function
    ''' <summary>
    ''' Reads the CountAsGuest tag; note the capital C, which setCountAsGuest must match.
    ''' </summary>
    Public Function isCountAsGuest() As Boolean
        Dim retB As Boolean = False
        Try
            retB = posCommonApi.getSingleTagXml(comment, "CountAsGuest")
            Return retB

        Catch ex As Exception
            retB = False
        End Try
        Return False
    End Function
    Public Function setCountAsGuest(ByVal initIsCountAsGuest As Boolean) As Boolean
        Try
            Return posCommonApi.updateAndAddFieldForXml(comment, "CountAsGuest", CStr(initIsCountAsGuest), True)
        Catch ex As Exception

        End Try
    End Function
    ''' <summary>
    ''' Unlike the guarded setters, this one has no Try, so an exception from the helper reaches the
    ''' caller.
    ''' </summary>
    Public Sub setOriginalUnitPrice(ByVal initOriginalUnitPrice As Double)

        posCommonApi.updateAndAddFieldForXml(comment, "originalUnitPrice", CStr(initOriginalUnitPrice), True)

    End Sub
    ''' <summary>
    ''' Rounds the stored text to two decimals via myMathRound; a failed conversion leaves 0.
    ''' </summary>
    Public Function getOriginalUnitPrice() As Double
        Dim retD As Double = 0
        Try
            retD = posCommonApi.myMathRound(posCommonApi.getSingleTagXml(comment, "originalUnitPrice"), 2)

        Catch ex As Exception

        End Try
        Return retD
    End Function
    ''' <summary>
    ''' Chooses the display name by precedence: an itemID containing *: is shown uppercased;
    ''' otherwise, once setOrderDishName has added the *wo* marker, the DishName1 or DishName2 tag
    ''' for language 0 or 1 is used; otherwise the result is ID: plus the uppercased itemID.
    ''' </summary>
    Public Function getOrderDishName(ByVal initlang As Integer) As String
        Dim retS As String = ""
        If Me.itemID.Contains("*:") Then
            retS = Me.itemID.ToUpper()
        ElseIf Me.comment.Contains("<*wo*>") Then
            If initlang = 0 Then
                retS = posCommonApi.getSingleTagXml(comment, "DishName1")
            ElseIf initlang = 1 Then
                retS = posCommonApi.getSingleTagXml(comment, "DishName2")
            End If
            ' An empty name tag, or a language other than 0 or 1, falls back to itemID without its
            ' first four characters; itemID must then be at least four characters long, because
            ' Substring runs here outside any Try.
            If retS = "" Then
                retS = Me.itemID.Substring(4)
            End If
        Else
            retS = "ID: " & Me.itemID.ToUpper()
        End If
        Return retS
    End Function
    ''' <summary>
    ''' Writes both names plus the *wo* marker, so getOrderDishName returns the stored names from
    ''' then on; no Try here, so helper errors propagate.
    ''' </summary>
    Public Sub setOrderDishName(ByVal initDishName1 As String, ByVal initDishName2 As String)

        posCommonApi.updateAndAddFieldForXml(comment, "DishName1", initDishName1, True)
        posCommonApi.updateAndAddFieldForXml(comment, "DishName2", initDishName2, True)
        posCommonApi.updateAndAddFieldForXml(comment, "*wo*", CStr(1), True)

    End Sub
    ''' <summary>
    ''' Same precedence as getOrderDishName but using the requestItemDishName tags; initlang is a
    ''' String compared numerically with 0 and 1, so "0" and "1" select the tags.
    ''' </summary>
    Public Function getOrderDishRequestItemDishName(ByVal initlang As String) As String
        Dim retS As String = ""

        If Me.itemID.Contains("*:") Then
            retS = Me.itemID.ToUpper()
        ElseIf Me.comment.Contains("<*wo*>") Then
            If initlang = 0 Then
                retS = posCommonApi.getSingleTagXml(comment, "requestItemDishName1")
            ElseIf initlang = 1 Then
                retS = posCommonApi.getSingleTagXml(comment, "requestItemDishName2")
            End If
            If retS = "" Then
                retS = Me.itemID.Substring(4)
            End If
        Else
            retS = "ID: " & Me.itemID.ToUpper()
        End If

        Return retS
    End Function
    ''' <summary>
    ''' Also sets *wo*, which switches getOrderDishName to its DishName tags as well, falling back
    ''' to the trimmed itemID when those are empty.
    ''' </summary>
    Public Sub setOrderDishRequestItemDishName(ByVal initDishName1 As String, ByVal initDishName2 As String)


        posCommonApi.updateAndAddFieldForXml(comment, "requestItemDishName1", initDishName1, True)
        posCommonApi.updateAndAddFieldForXml(comment, "requestItemDishName2", initDishName2, True)
        posCommonApi.updateAndAddFieldForXml(comment, "*wo*", CStr(1), True)

    End Sub

    ''' <summary>
    ''' The tag text is isFreeCouponIte in both this getter and setIsFreeCouponItem; changing one
    ''' spelling without the other breaks the pair.
    ''' </summary>
    Public Function isFreeCouponItem() As Boolean
        Dim retB As Boolean = False
        Try
            retB = CBool(posCommonApi.getSingleTagXml(Me.comment, "isFreeCouponIte"))
            Return retB
        Catch ex As Exception
            retB = False
        End Try
        Return False
    End Function
    Public Sub setIsFreeCouponItem(ByVal initIsFreeCouponItem As Boolean)
        Try


            posCommonApi.updateAndAddFieldForXml(comment, "isFreeCouponIte", CStr(initIsFreeCouponItem), True)
        Catch ex As Exception

        End Try
    End Sub
    Public Sub setNoRewardPoint(ByVal initIsNoRewardPoint As Boolean)


        posCommonApi.updateAndAddFieldForXml(comment, "noRewardPoint", CStr(initIsNoRewardPoint), True)

    End Sub
    ''' <summary>
    ''' Uses an explicit CBool on the noRewardPoint tag, so text that is not a Boolean throws and
    ''' returns False.
    ''' </summary>
    Public Function isNoRewardPoint() As Boolean
        Dim retB As Boolean = False
        Try
            retB = CBool(posCommonApi.getSingleTagXml(Me.comment, "noRewardPoint"))
            Return retB
        Catch ex As Exception
            retB = False
        End Try
        Return False
    End Function
    Public Sub setNoRedeemRewardPoint(ByVal initIsNoRedeemRewardPoint As Boolean)


        posCommonApi.updateAndAddFieldForXml(comment, "noRedeemRewardPoint", CStr(initIsNoRedeemRewardPoint), True)

    End Sub
    ''' <summary>
    ''' Reads the noRedeemRewardPoint tag written by setNoRedeemRewardPoint, with the same CBool
    ''' fallback.
    ''' </summary>
    Public Function isNoRedemmRewardPoint() As Boolean
        Dim retB As Boolean = False
        Try
            retB = CBool(posCommonApi.getSingleTagXml(Me.comment, "noRedeemRewardPoint"))
            Return retB
        Catch ex As Exception
            retB = False
        End Try
        Return False
    End Function
    Public Sub setIsNoEligibleCouponForItem(ByVal initIsNoEligibleCouponForItem As Boolean)
        posCommonApi.updateAndAddFieldForXml(comment, "isNoEligibleCouponForItem", CStr(initIsNoEligibleCouponForItem), True)
    End Sub
    ''' <summary>
    ''' Reads isNoEligibleCouponForItem; the setter has no Try, but this reader does.
    ''' </summary>
    Public Function getIsNoEligibleCouponForItem() As Boolean
        Dim retB As Boolean = False
        Try
            retB = posCommonApi.getSingleTagXml(comment, "isNoEligibleCouponForItem")
            Return retB
        Catch ex As Exception
            retB = False
        End Try
        Return False
    End Function
    ''' <summary>
    ''' Scales a flat discount modifier by the dish quantity: it finds the first request-type
    ''' modifier that takeOrderFunction.isDiscountItem accepts and stops after that one, whether or
    ''' not it changes it.
    ''' </summary>
    Public Sub setDiscountQtyAsOrderItem()
        For Each xOrderSubDish As orderSubDish In subDish
            If xOrderSubDish.vType = defineVariable.subDishType.request Then
                If takeOrderFunction.isDiscountItem(xOrderSubDish.vItemID) = True Then
                    Dim discInfo As String = xOrderSubDish.getOriginalDisc()
                    ' Percentage or empty discount text is left unchanged, and the loop stops.
                    If discInfo.Contains("%") = True OrElse discInfo = "" Then
                        Exit For
                    End If
                    ' An original discount of 1.5 with dish quantity 3 becomes 4.5, rounded to two
                    ' decimals and passed to changeDiscountAmtPercentage.
                    Dim discValue As Double = posCommonApi.myMathRound(posCommonApi.Val(discInfo) * Me.quantity, 2)
                    xOrderSubDish.changeDiscountAmtPercentage(discValue)
                    Exit For
                End If
            End If
        Next
    End Sub
    Public Sub setMiniRequireAmountForItem(ByVal initMiniRequireAmountForItem As Double)

        Try
            posCommonApi.updateAndAddFieldForXml(comment, "miniRequireAmountForItem", CStr(initMiniRequireAmountForItem), True)

        Catch ex As Exception

        End Try
    End Sub
    Public Function getMiniRequireAmountForItem() As Double
        Dim retD As Double = 0
        Try
            retD = posCommonApi.Val(posCommonApi.getSingleTagXml(comment, "miniRequireAmountForItem"))

        Catch ex As Exception
            retD = 0
        End Try
        Return posCommonApi.myMathRound(retD, 2)
    End Function
    ''' <summary>
    ''' Dish price plus every modifier price must reach the per-unit minimum times quantity; price
    ''' 10 with modifiers of 2 and 1 gives 13, which passes a minimum of 6 at quantity 2 (12).
    ''' </summary>
    Public Function isValidForMiniRequireAmountForItem(ByVal initMiniRequireAmountForItem As Double) As Boolean
        Dim totalPrice As Double = 0
        Dim retB As Boolean = False
        totalPrice = Me.vPrice
        For Each xOrderSubDish As orderSubDish In subDish
            totalPrice = totalPrice + xOrderSubDish.vPrice
        Next
        If posCommonApi.myMathRound(totalPrice, 2) >= posCommonApi.myMathRound(initMiniRequireAmountForItem * Me.vQuantity, 2) Then
            retB = True
        End If
        Return retB
    End Function
    Public Sub setDoNotPrintPackingReceipt(ByVal initDoNotPrintPackingReceipt As Boolean)
        posCommonApi.updateAndAddFieldForXml(comment, "doNotPrintPackingReceipt", CStr(initDoNotPrintPackingReceipt), True)
    End Sub
    ''' <summary>
    ''' Reads the doNotPrintPackingReceipt tag; an error leaves the False default.
    ''' </summary>
    Public Function getDoNotPrintPackingReceipt() As Boolean
        Dim retB As Boolean = False
        Try
            retB = posCommonApi.getSingleTagXml(comment, "doNotPrintPackingReceipt")

        Catch ex As Exception
        End Try
        Return retB
    End Function
    Public Sub setIsUseRoundCount(ByVal initIsUseRoundCount As Boolean)
        posCommonApi.updateAndAddFieldForXml(comment, "isUseRoundCount", CStr(initIsUseRoundCount), True)
    End Sub
    ''' <summary>
    ''' Reads isUseRoundCount written by setIsUseRoundCount; an error leaves False.
    ''' </summary>
    Public Function getIsUseRoundCount() As Boolean
        Dim retB As Boolean = False
        Try
            retB = posCommonApi.getSingleTagXml(comment, "isUseRoundCount")

        Catch ex As Exception
        End Try
        Return retB
    End Function
    Public Sub setMergeSizeUseForPrice(ByVal initMergeSizeUseForPrice As Integer)
        posCommonApi.updateAndAddFieldForXml(comment, "mergeSizeUseForPrice", CStr(initMergeSizeUseForPrice), True)
    End Sub
    ''' <summary>
    ''' Falls back to vSize when the tag is empty; otherwise the stored text passes through
    ''' myMathRound and is narrowed to Integer, and errors keep the vSize default.
    ''' </summary>
    Public Function getMergeSizeUseForPrice() As Integer
        Dim retint As Integer = Me.vSize
        Try
            Dim tempCheck As String = posCommonApi.getSingleTagXml(comment, "mergeSizeUseForPrice")
            If tempCheck = "" Then
                retint = Me.vSize
            Else
                retint = posCommonApi.myMathRound(tempCheck, 2)
            End If
        Catch ex As Exception
        End Try
        Return retint
    End Function
    Public Sub setEnableTimeTrack(ByVal initEnableTimeTrack As Boolean)
        posCommonApi.updateAndAddFieldForXml(comment, "enableTimeTrack", CStr(initEnableTimeTrack), True)
    End Sub
    ''' <summary>
    ''' calculateTimeTrack does nothing unless this tag converts to True.
    ''' </summary>
    Public Function getEnableTimeTrack() As Boolean
        Dim retB As Boolean = False
        Try
            retB = posCommonApi.getSingleTagXml(comment, "enableTimeTrack")
        Catch ex As Exception
        End Try
        Return retB
    End Function
    Public Sub setHourRateTimeTrack(ByVal initHourRateTimeTrack As Double)
        posCommonApi.updateAndAddFieldForXml(comment, "hourRateTimeTrack", CStr(initHourRateTimeTrack), True)
    End Sub
    ''' <summary>
    ''' Base hourly rate, rounded to two decimals; getHourRateTimeTrackForCalculation may replace it
    ''' with a quantity price.
    ''' </summary>
    Public Function getHourRateTimeTrack() As Double
        Dim retD As Double = 0
        Try
            retD = posCommonApi.myMathRound(posCommonApi.getSingleTagXml(comment, "hourRateTimeTrack"), 2)
        Catch ex As Exception
        End Try
        Return retD
    End Function
    ''' <summary>
    ''' Last duration stored by calculateTimeTrack; Nothing for a Double is 0, which is returned
    ''' when the read fails.
    ''' </summary>
    Public Function getDurationInMinutesTimeTrack() As Double
        Dim retDouble As Double = Nothing
        Try
            retDouble = posCommonApi.myMathRound(posCommonApi.getSingleTagXml(comment, "durationInMinutesTimeTrack"), 2)
        Catch ex As Exception
        End Try
        Return retDouble
    End Function
    Public Sub setDurationInMinutesTimeTrack(ByVal initDurationInMinutesTimeTrack As Double)
        posCommonApi.updateAndAddFieldForXml(comment, "durationInMinutesTimeTrack", CStr(initDurationInMinutesTimeTrack), True)
    End Sub
    ''' <summary>
    ''' CStr of a Date and the implicit Date conversion in getStartTimeTimeTrack both follow the
    ''' current culture, so the stored text reads back reliably when written and read under the same
    ''' culture settings.
    ''' </summary>
    Public Sub setStartTimeTimeTrack(ByVal initStartTimeTimeTrack As Date)
        posCommonApi.updateAndAddFieldForXml(comment, "startTimeTimeTrack", CStr(initStartTimeTimeTrack), True)
    End Sub
    ''' <summary>
    ''' Returns Date.MinValue when the tag cannot be converted to a Date.
    ''' </summary>
    Public Function getStartTimeTimeTrack() As Date
        Dim retDate As Date = Nothing
        Try
            retDate = posCommonApi.getSingleTagXml(comment, "startTimeTimeTrack")
        Catch ex As Exception
        End Try
        Return retDate
    End Function
    Public Sub setStopTimeTimeTrack(ByVal initStopTimeTimeTrack As Date)
        posCommonApi.updateAndAddFieldForXml(comment, "stopTimeTimeTrack", CStr(initStopTimeTimeTrack), True)
    End Sub
    ''' <summary>
    ''' Same culture-dependent round trip as the start time; a failed conversion gives
    ''' Date.MinValue.
    ''' </summary>
    Public Function getStopTimeTimeTrack() As Date
        Dim retDate As Date = Nothing
        Try
            retDate = posCommonApi.getSingleTagXml(comment, "stopTimeTimeTrack")
        Catch ex As Exception
        End Try
        Return retDate
    End Function
    Public Sub setByPersonTimeTrack(ByVal initByPersonTimeTrack As Boolean)
        posCommonApi.updateAndAddFieldForXml(comment, "byPersonTimeTrack", CStr(initByPersonTimeTrack), True)
    End Sub
    ''' <summary>
    ''' Together with getIsEnableSpecialPrice, this switches getHourRateTimeTrackForCalculation to
    ''' the quantity price table.
    ''' </summary>
    Public Function getByPersonTimeTrack() As Boolean
        Dim retB As Boolean = False
        Try
            retB = posCommonApi.getSingleTagXml(comment, "byPersonTimeTrack")
        Catch ex As Exception
        End Try
        Return retB
    End Function
    ''' <summary>
    ''' Recomputes the time-tracked charge: it stores the duration, converts minutes to billable
    ''' hours by rate type and cap, sets price, and rewrites both display names with the period and
    ''' charge; any error inside is swallowed, leaving whatever was already set.
    ''' </summary>
    Public Sub calculateTimeTrack()
        If getEnableTimeTrack() = False Then
            Exit Sub
        End If
        Dim timeMinutesTimeTrack As Double = 0
        Try
            ' Whole minutes between the stored start and stop; a stop earlier than the start is
            ' clamped to 0 below.
            timeMinutesTimeTrack = posCommonApi.DateDiff(posCommonApi.DateInterval.Minute, Me.getStartTimeTimeTrack(), Me.getStopTimeTimeTrack())
            If timeMinutesTimeTrack < 0 Then
                timeMinutesTimeTrack = 0
            End If
            ' The duration is saved before pricing, so it is kept even if a later step throws into
            ' the outer Catch.
            Me.setDurationInMinutesTimeTrack(timeMinutesTimeTrack)

            Dim roundedHours As Double = posCommonApi.myMathRound(timeMinutesTimeTrack / 60, 2)
            Dim totalPrice As Double = 0

            ' Rate type 1 bills by started hour: 75 minutes becomes 2 hours, exactly 120 minutes
            ' stays 2, and 0 minutes is billed as 1 hour; other types bill fractional hours, so 75
            ' minutes is 1.25.
            If Me.getTypeRateTimeTrack = 1 Then
                If timeMinutesTimeTrack Mod 60 > 0 Then
                    roundedHours = Math.Floor(roundedHours) + 1
                ElseIf timeMinutesTimeTrack = 0 Then
                    roundedHours = 1
                End If
            Else
                'calculate
                roundedHours = posCommonApi.myMathRound(timeMinutesTimeTrack / 60, 2)
            End If
            ' A positive cap replaces the hours when exceeded, so a cap of 90 with 150 minutes
            ' bills 1.5 hours; this runs after rounding, so the capped figure is not rounded up to
            ' a whole hour.
            If Me.getNoChargeAfterNMinuteTimeTrack > 0 And timeMinutesTimeTrack > Me.getNoChargeAfterNMinuteTimeTrack Then
                roundedHours = posCommonApi.myMathRound(Me.getNoChargeAfterNMinuteTimeTrack / 60, 2)
            End If
            ' 2 hours at a rate of 12.50 gives 25.00, and with quantity 3 the price becomes 75.00.
            totalPrice = posCommonApi.myMathRound(roundedHours * Me.getHourRateTimeTrackForCalculation, 2)
            price = Me.quantity * totalPrice
            'set orderDishName
            Dim timePeriod As String = posCommonApi.FormatDateTime(Me.getStartTimeTimeTrack(), posCommonApi.DateFormat.ShortTime) & "-" & posCommonApi.FormatDateTime(Me.getStopTimeTimeTrack(), posCommonApi.DateFormat.ShortTime)
            Dim orderDishName1 As String = getOrderDishName(0)
            Dim orderDishName2 As String = getOrderDishName(1)
            Try
                ' Strips any earlier suffix starting at " - [", so recalculation replaces it
                ' instead of stacking; with no suffix, IndexOf gives -1, Substring throws and the
                ' name is kept whole, and if only the second name lacks the marker, the first has
                ' already been trimmed.
                orderDishName1 = orderDishName1.Substring(0, orderDishName1.IndexOf(" - ["))
                orderDishName2 = orderDishName2.Substring(0, orderDishName2.IndexOf(" - ["))
            Catch ex As Exception
            End Try
            ' The suffix takes the form " - [start-stop=NMin] = " plus the formatted charge, with
            ' times in the culture's short time format.
            Dim timeExtendString As String = " - [" & timePeriod & "=" & timeMinutesTimeTrack & "Min]"
            timeExtendString += " = " & posCommonApi.FormatCurrency(totalPrice)
            ' Saving through setOrderDishName also sets *wo*, so getOrderDishName returns these
            ' timed names afterwards.
            Me.setOrderDishName(orderDishName1 & timeExtendString, orderDishName2 & timeExtendString)
            'end set orderDishName
        Catch ex As Exception
        End Try
    End Sub
    '0 = day (time)
    '1 = hours(2 hours)
    Public Sub setTypeTimeTrack(ByVal initTypeTimeTrack As Integer)
        posCommonApi.updateAndAddFieldForXml(comment, "typeTimeTrack", CStr(initTypeTimeTrack), True)
    End Sub

    ''' <summary>
    ''' The stored text is rounded and then narrowed to Integer; errors give 0.
    ''' </summary>
    Public Function getTypeTimeTrack() As Integer
        Dim retInt As Integer = 0
        Try
            retInt = posCommonApi.myMathRound(posCommonApi.getSingleTagXml(comment, "typeTimeTrack"), 2)
        Catch ex As Exception
        End Try
        Return retInt
    End Function
    Public Sub setTypeRateTimeTrack(ByVal initTypeRateTimeTrack As Integer)
        posCommonApi.updateAndAddFieldForXml(comment, "typeRateTimeTrack", CStr(initTypeRateTimeTrack), True)
    End Sub
    ''' <summary>
    ''' calculateTimeTrack treats 1 as whole-hour billing and anything else, including the 0
    ''' returned on failure, as fractional hours.
    ''' </summary>
    Public Function getTypeRateTimeTrack() As Integer
        Dim retInt As Integer = 0
        Try
            retInt = posCommonApi.myMathRound(posCommonApi.getSingleTagXml(comment, "typeRateTimeTrack"), 2)
        Catch ex As Exception
        End Try
        Return retInt
    End Function
    Public Sub setNoChargeAfterNMinuteTimeTrack(ByVal initNoChargeAfterNMinuteTimeTrack As Double)
        posCommonApi.updateAndAddFieldForXml(comment, "noChargeAfterNMinuteTimeTrack", CStr(initNoChargeAfterNMinuteTimeTrack), True)
    End Sub
    ''' <summary>
    ''' A value of 0, which is also returned on failure, disables the cap in calculateTimeTrack.
    ''' </summary>
    Public Function getNoChargeAfterNMinuteTimeTrack() As Double
        Dim retD As Double = 0
        Try
            retD = posCommonApi.myMathRound(posCommonApi.getSingleTagXml(comment, "noChargeAfterNMinuteTimeTrack"), 2)
        Catch ex As Exception
        End Try
        Return retD
    End Function
    Public Sub setXmlSpecialPrice(ByVal initXmlSpecialPrice As String)
        posCommonApi.updateAndAddFieldForXml(comment, "xmlSpecialPrice", initXmlSpecialPrice, True)
    End Sub
    ''' <summary>
    ''' Raw special-price text that takeOrderFunction.getListQtyPriceForProduct parses into quantity
    ''' and price entries.
    ''' </summary>
    Public Function getXmlSpecialPrice() As String
        Dim retS As String = ""
        Try
            retS = posCommonApi.getSingleTagXml(Me.comment, "xmlSpecialPrice")
        Catch ex As Exception
        End Try
        Return retS
    End Function
    Public Sub setIsEnableSpecialPrice(ByVal initIsEnableSpecialPrice As Boolean)
        posCommonApi.updateAndAddFieldForXml(comment, "isEnableSpecialPrice", CStr(initIsEnableSpecialPrice), True)
    End Sub
    Public Function getIsEnableSpecialPrice() As Boolean
        Dim retB As Boolean = False
        Try
            retB = posCommonApi.getSingleTagXml(Me.comment, "isEnableSpecialPrice")
        Catch ex As Exception
        End Try
        Return retB
    End Function
    ''' <summary>
    ''' Picks the hourly rate used by calculateTimeTrack, preferring a price from the special-price
    ''' table when it applies.
    ''' </summary>
    Public Function getHourRateTimeTrackForCalculation() As Double
        Dim retD As Double = Me.getHourRateTimeTrack
        ' The plain hourly rate is used unless both by-person tracking and special prices are on.
        If Me.getByPersonTimeTrack = False Or Me.getIsEnableSpecialPrice = False Then
            Return retD
        Else
            'Next check xmlSpecialPrice
            Dim foundPriceQty As Boolean = False
            Dim initListQtyPriceForProduct As List(Of qtyPriceForProduct) = takeOrderFunction.getListQtyPriceForProduct(Me.getXmlSpecialPrice)
            For Each xqtyPriceForProduct As qtyPriceForProduct In initListQtyPriceForProduct
                ' An entry for exactly this quantity wins, so quantity 2 in a table of 1, 2 and 4
                ' uses the price listed for 2.
                If xqtyPriceForProduct.vQuantity = Me.quantity Then
                    retD = xqtyPriceForProduct.vPrice
                    foundPriceQty = True
                    Exit For
                End If
            Next
            If foundPriceQty = False Then
                Dim approrQtyPriceForProduct As New qtyPriceForProduct
                Dim tempQty As Double = 0
                ' Without an exact match, the entry with the largest quantity is taken, with later
                ' entries winning ties because of >=; quantity 3 in that table uses the price for
                ' 4, as would quantity 5.
                For Each xqtyPriceForProduct As qtyPriceForProduct In initListQtyPriceForProduct
                    If xqtyPriceForProduct.vQuantity >= tempQty Then
                        approrQtyPriceForProduct = xqtyPriceForProduct
                        tempQty = xqtyPriceForProduct.vQuantity
                    End If
                Next
                ' If no entry has a positive quantity, the plain hourly rate stays.
                If approrQtyPriceForProduct.vQuantity > 0 Then
                    retD = approrQtyPriceForProduct.vPrice
                    foundPriceQty = True
                End If
            End If
        End If
        Return retD
    End Function
#Region "restaurant menu settings"
    ''' <summary>
    ''' Menu image name stored as plain text under imageFileName and read back by getImageFileName.
    ''' </summary>
    Public Sub setImageFileName(ByVal initImageFileName As String)
        posCommonApi.updateAndAddFieldForXml(comment, "imageFileName", initImageFileName, True)
    End Sub
    Public Function getImageFileName() As String
        Dim retS As String = ""
        Try
            retS = posCommonApi.getSingleTagXml(comment, "imageFileName")
        Catch ex As Exception
        End Try
        Return retS
    End Function
    ''' <summary>
    ''' Menu number kept as text, not parsed, under the menuNo tag.
    ''' </summary>
    Public Sub setMenuNo(ByVal initMenuNo As String)
        posCommonApi.updateAndAddFieldForXml(comment, "menuNo", initMenuNo, True)
    End Sub
    Public Function getMenuNo() As String
        Dim retS As String = ""
        Try
            retS = posCommonApi.getSingleTagXml(comment, "menuNo")
        Catch ex As Exception
        End Try
        Return retS
    End Function
#End Region
    Public Sub setEnableItemScheduleDiscount(ByVal initEnableItemScheduleDiscount As Boolean)
        posCommonApi.updateAndAddFieldForXml(comment, "enableItemScheduleDiscount", CStr(initEnableItemScheduleDiscount), True)
    End Sub
    ''' <summary>
    ''' Reads enableItemScheduleDiscount; text that does not convert leaves False.
    ''' </summary>
    Public Function getEnableItemScheduleDiscount() As Boolean
        Dim retB As Boolean = False
        Try
            retB = posCommonApi.getSingleTagXml(comment, "enableItemScheduleDiscount")
        Catch ex As Exception
        End Try
        Return retB
    End Function
    Public Sub setIsUseScheduleDisc(ByVal initIsUseScheduleDisc As Boolean)
        posCommonApi.updateAndAddFieldForXml(comment, "isUseScheduleDisc", CStr(initIsUseScheduleDisc), True)
    End Sub
    ''' <summary>
    ''' Reads the isUseScheduleDisc tag written by setIsUseScheduleDisc; conversion errors give
    ''' False.
    ''' </summary>
    Public Function getIsUseScheduleDisc() As Boolean
        Dim retB As Boolean = False
        Try
            retB = posCommonApi.getSingleTagXml(comment, "isUseScheduleDisc")
        Catch ex As Exception
        End Try
        Return retB
    End Function
End Class

' Builds the printable text for ordered dishes and their sub-items, and holds the lookups and
' small order edits that surround that work. getOrderDishNameForPrint and
' getSubDishQtAndNameForPrint assemble a line from three sources: the shared menu lists, the
' restaurant settings, and XML-like tags stored in an item's comment. They call getDish,
' getRequestName, getAccessoryName, getCookingStyleName and the label helpers to turn IDs into
' names in the chosen language, where most lookups treat 0 and 1 as the two languages. Every
' method reads shared defineVariable state, so the menu and label lists must be loaded before any
' call. The two remove methods change the passed order in place.
Partial Public Class takeOrderFunction
    Public Shared Function getOrderDishNameForPrint(ByVal OrderDish As orderDish, ByVal initLang As Integer, Optional ByRef initDishSepLine As Boolean = False, Optional ByVal initQuantity As Double = 0, Optional ByVal initDoNotPrintQtyForSubDish As Boolean = False, Optional ByVal initIsAlwayShowQtForSubDish As Boolean = False, Optional ByVal initIsNoTableName As Boolean = False, Optional ByVal initIsDisplayOnDgRowScreen As Boolean = False) As String
        ' getDish returns an object even for an unknown ID. In that case it is a new menuDish
        ' whose vItemID is tested below to choose between the fallback branch and the menu branch.
        Dim initMenuDish As menuDish = takeOrderFunction.getDish(OrderDish.vItemID)
        Dim strResult As String = ""
        Dim strSizeName As String = ""
        Dim strRequestName As String = ""
        Dim strQuantity As String = ""
        Dim isAlwayShowQtForSubDish As Boolean = initIsAlwayShowQtForSubDish

        ' The restaurant setting can only switch the always-show flag on. A caller's True is never
        ' turned back to False here.
        If defineVariable.restaurant.vAlwayShowQtForSubDish Then
            isAlwayShowQtForSubDish = defineVariable.restaurant.vAlwayShowQtForSubDish
        End If

        ' This sets the ByRef flag when the first-language menu name contains the configured
        ' separator text. It is never reset to False here, so the caller must initialize it.
        If initMenuDish.vDishName(0).ToString.Contains(defineVariable.restaurant.vSeperateLineAsDishButton) Then
            initDishSepLine = True
        End If

        ' Items not found in the menu take their name from the ID itself or from tags stored in
        ' the comment.
        If initMenuDish.vItemID = "" Then
            strSizeName = getDishSizeName(OrderDish.vSize, initLang).Trim()

            ' The size goes in front unless the setting moves it to the end. This branch has no
            ' end-of-name size step, so with that setting on, the size is not printed at all.
            If strSizeName <> "" And Not defineVariable.restaurant.vIsDisplaySizeNameOnEndOfDish Then
                strResult += strSizeName.Trim + " "
            End If

            ' An ID containing "*:" is printed verbatim, unless the comment carries the <*wo*>
            ' marker, in which case the name tags take priority.
            If OrderDish.vItemID.Contains("*:") And Not OrderDish.vComment.Contains("<*wo*>") Then
                strResult += OrderDish.vItemID
            Else
                If OrderDish.vComment.Contains("<*wo*>") Then
                    ' Only languages 0 and 1 read a tag. Any other language adds nothing and
                    ' relies on the fallback below.
                    If initLang = 0 Then
                        strResult += posCommonApi.getSingleTagXml(OrderDish.vComment, "DishName1")
                    ElseIf initLang = 1 Then
                        strResult += posCommonApi.getSingleTagXml(OrderDish.vComment, "DishName2")
                    End If

                    ' When no tag text was produced, the ID is used from its fifth character on.
                    ' Substring(4) requires the ID to have at least four characters.
                    If strResult = "" Then
                        strResult += OrderDish.vItemID.Substring(4)
                    End If
                Else
                    strResult += "ID: " & OrderDish.vItemID
                End If
            End If
            ' Request names stored as tags in the comment win over a lookup by vRequestItemID.
            ' Unlike the menu branch, the tags are read here even when vRequestItemID is empty.
            If OrderDish.vComment.Contains("<requestItemDishName1>") Then
                If initLang = 0 Then
                    strRequestName = posCommonApi.getSingleTagXml(OrderDish.vComment, "requestItemDishName1")
                ElseIf initLang = 1 Then
                    strRequestName = posCommonApi.getSingleTagXml(OrderDish.vComment, "requestItemDishName2")
                End If
            Else
                If OrderDish.vRequestItemID <> "" Then
                    strRequestName = takeOrderFunction.getRequestName(OrderDish.vRequestItemID, initLang, Nothing)
                End If
            End If

            If strRequestName <> "" Then
                strResult += " " + strRequestName
            End If

            ' For sub dishes, an initQuantity of 0 means "use the dish's own quantity". The
            ' greater-than-one test below still reads vQuantity, so with vQuantity 1, initQuantity
            ' 3 and both flags off, no quantity is printed.
            If OrderDish.isSubDish() Then
                If initQuantity = 0 Then
                    strQuantity = CStr(OrderDish.vQuantity)
                Else
                    strQuantity = CStr(initQuantity)
                End If
                ' initDoNotPrintQtyForSubDish overrides both the always-show flag and the
                ' greater-than-one rule.
                If isAlwayShowQtForSubDish And Not initDoNotPrintQtyForSubDish Then
                    strResult = strQuantity + " " + strResult
                Else
                    If OrderDish.vQuantity > 1 And Not initDoNotPrintQtyForSubDish Then
                        strResult = strQuantity + " " + strResult
                    Else
                        strResult = strResult
                    End If
                End If

                ' The prefix and suffix wrap the quantity and name, and the indent is added after
                ' them. For example, "2 Cheese" with no prefix becomes eight spaces plus "2
                ' Cheese" on the row screen, and seven spaces plus the text otherwise.
                If defineVariable.restaurant.vSubOrderDishNamePrefix <> "" Then
                    strResult = defineVariable.restaurant.vSubOrderDishNamePrefix + strResult
                End If
                If defineVariable.restaurant.vSubOrderdishNamePost <> "" Then
                    strResult = strResult + defineVariable.restaurant.vSubOrderdishNamePost
                End If

                If initIsDisplayOnDgRowScreen Then
                    strResult = " ".PadLeft(8, " ") + strResult
                Else
                    strResult = " ".PadLeft(7, " ") + strResult
                End If
            Else
                ' Only top-level dishes are uppercased, and this happens after the request name is
                ' appended, so the request text is uppercased too.
                If Not defineVariable.restaurant.vDoNotCapitalDishName Then
                    strResult = strResult.ToUpper
                End If
            End If
        Else
            ' Items found in the menu: the name comes from the menu entry or the wo tags, with
            ' optional menu number, size, request and table decorations.
            With initMenuDish
                strSizeName = getDishSizeName(OrderDish.vSize, initLang).Trim()
                ' "menu#" in the configured format is replaced by the trimmed menu number. For
                ' example, format "[menu#]" with number 12 gives "[12] " at the start.
                If defineVariable.restaurant.vIsShowMenuNo AndAlso .vMenuNo.Trim() <> "" Then strResult = defineVariable.restaurant.vMenuNoPrintFormat.Replace("menu#", .vMenuNo.Trim()) + " "
                If strSizeName <> "" And Not defineVariable.restaurant.vIsDisplaySizeNameOnEndOfDish Then
                    strResult += strSizeName.Trim + " "
                End If
                ' For marked items, a language other than 0 or 1 adds no name at all. Otherwise
                ' the menu name at index initLang is used, so that index must exist in vDishName.
                If OrderDish.vComment.Contains("<*wo*>") Then
                    If initLang = 0 Then
                        strResult += posCommonApi.getSingleTagXml(OrderDish.vComment, "DishName1")
                    ElseIf initLang = 1 Then
                        strResult += posCommonApi.getSingleTagXml(OrderDish.vComment, "DishName2")
                    End If
                Else
                    strResult += .vDishName(initLang)
                End If

                ' Here a request is looked at only when vRequestItemID is set. The stored tags are
                ' still preferred over the lookup.
                If OrderDish.vRequestItemID <> "" Then
                    If OrderDish.vComment.Contains("<requestItemDishName1>") Then

                        If initLang = 0 Then
                            strRequestName = posCommonApi.getSingleTagXml(OrderDish.vComment, "requestItemDishName1")
                        ElseIf initLang = 1 Then
                            strRequestName = posCommonApi.getSingleTagXml(OrderDish.vComment, "requestItemDishName2")
                        End If
                    Else
                        If OrderDish.vRequestItemID <> "" Then
                            strRequestName = takeOrderFunction.getRequestName(OrderDish.vRequestItemID, initLang, Nothing)
                        End If
                    End If

                    If strRequestName <> "" Then
                        strResult += " " + strRequestName
                    End If
                End If

                ' The end-of-name size is added after the request name and keeps a trailing space,
                ' e.g. "Soup Large ".
                If strSizeName <> "" And defineVariable.restaurant.vIsDisplaySizeNameOnEndOfDish Then
                    strResult += " " + strSizeName.Trim + " "
                End If

                ' Table names are appended in braces, e.g. vTables "5" adds " {5}". They come
                ' before the quantity prefix and before uppercasing, so they are uppercased with
                ' the rest.
                If OrderDish.vTables <> "" And Not initIsNoTableName Then
                    strResult += " {" & OrderDish.vTables & "}"
                End If
                ' The sub dish formatting matches the fallback branch: the quantity rule, then the
                ' prefix and suffix, then the 7- or 8-space indent.
                If OrderDish.isSubDish() Then
                    If initQuantity = 0 Then
                        strQuantity = CStr(OrderDish.vQuantity)
                    Else
                        strQuantity = CStr(initQuantity)
                    End If
                    If isAlwayShowQtForSubDish And Not initDoNotPrintQtyForSubDish Then
                        strResult = strQuantity + " " + strResult
                    Else
                        If OrderDish.vQuantity > 1 And Not initDoNotPrintQtyForSubDish Then
                            strResult = strQuantity + " " + strResult
                        Else
                            strResult = strResult
                        End If
                    End If

                    If defineVariable.restaurant.vSubOrderDishNamePrefix <> "" Then
                        strResult = defineVariable.restaurant.vSubOrderDishNamePrefix + strResult
                    End If
                    If defineVariable.restaurant.vSubOrderdishNamePost <> "" Then
                        strResult = strResult + defineVariable.restaurant.vSubOrderdishNamePost
                    End If

                    If initIsDisplayOnDgRowScreen Then
                        strResult = " ".PadLeft(8, " ") + strResult
                    Else
                        strResult = " ".PadLeft(7, " ") + strResult
                    End If
                Else
                    If Not defineVariable.restaurant.vDoNotCapitalDishName Then
                        strResult = strResult.ToUpper
                    End If
                End If
            End With
        End If

        Return strResult

    End Function

    ''' <summary>
    ''' This is a linear search where the first menu entry with the same vItemID wins.
    ''' </summary>
    Public Shared Function getDish(ByVal initID As String) As menuDish
        Dim result As menuDish = New menuDish
        For i As Integer = 0 To defineVariable.menu.Count - 1
            If defineVariable.menu(i).vItemID = initID Then
                result = defineVariable.menu(i)
                Exit For
            End If
        Next

        ' If the found or new entry has an empty name list, it gets two empty names, so index 0
        ' and index 1 can be read without going out of range.
        If result.vDishName.Count = 0 Then
            result.vDishName = New List(Of String)
            result.vDishName.Add("")
            result.vDishName.Add("")
        End If
        Return result
    End Function

    ''' <summary>
    ''' Resolves a request ID to display text. initOrderSubDish supplies the comment from which a
    ''' discount entry's type is read, and Nothing is replaced by an empty sub dish.
    ''' </summary>
    Public Shared Function getRequestName(ByVal initID As String, ByVal initLang As Integer, ByVal initOrderSubDish As orderSubDish) As String
        Dim result As String

        If initOrderSubDish Is Nothing Then
            initOrderSubDish = New orderSubDish
        End If
        ' A discount entry builds its text from the discount type. When the P tag contains "%",
        ' that tag is placed in front. For example, P "10%" with a type that resolves to 4 gives
        ' "10% Discount [Manual]".
        If initID.Contains("<Disc>Disc</Disc>") Then
            Dim strPercentage As String = posCommonApi.getSingleTagXml(initID, "P")

            If strPercentage.Contains("%") Then
                result = strPercentage & " " & takeOrderFunction.getDiscountName(initLang, takeOrderFunction.getDiscountType(initOrderSubDish.vComment))
            Else
                result = takeOrderFunction.getDiscountName(initLang, takeOrderFunction.getDiscountType(initOrderSubDish.vComment))
            End If
        Else
            ' IDs containing "*:" are shown as they are. Otherwise the first menuRequest entry
            ' with a matching ID supplies its name in the chosen language, and an unmatched ID
            ' prints as "ID: " plus the ID.
            If initID.Contains("*:") Then
                result = initID
            Else
                For i As Integer = 0 To defineVariable.menuRequest.Count - 1
                    If defineVariable.menuRequest(i).vItemID = initID Then
                        result = defineVariable.menuRequest(i).vDishName(initLang)
                        Return result
                    End If
                Next
                result = "ID: " & initID
            End If
        End If
        Return result
    End Function

    ''' <summary>
    ''' The base label is "折扣" for language 1 and "Discount" for every other language. A non-empty
    ''' type name is added in brackets, e.g. type 9 gives "Discount [Stamp]".
    ''' </summary>
    Public Shared Function getDiscountName(ByVal initLange As Integer, ByVal initDiscountType As Integer) As String
        Dim result As String = ""
        Dim kind As String = ""
        Dim tempKind As String = ""

        result = getTypeDiscountName("", initDiscountType)

        kind = "Discount"
        If initLange = 0 Then
            kind = "Discount"
        ElseIf initLange = 1 Then
            kind = "折扣"
        End If
        ' Whether vIsPopUpSelectDiscountType is set or not, a non-empty type name produces the
        ' same text.
        If result <> "" And defineVariable.restaurant.vIsPopUpSelectDiscountType Then
            tempKind = kind & " [" & result & "]"
        ElseIf result <> "" Then
            tempKind = kind & " [" & result & "]"
        Else
            tempKind = kind
        End If

        Return tempKind
    End Function

    ''' <summary>
    ''' Maps a discount type code to a name. A caller-given type other than -1 is used directly;
    ''' otherwise the code is parsed from the DiscType tag. Any exception, including a tag that CInt
    ''' cannot convert, is swallowed and yields "".
    ''' </summary>
    Public Shared Function getTypeDiscountName(ByVal initComment As String, Optional ByVal initType As Integer = -1) As String
        Dim result As String = ""
        Dim discountType As Integer = -1
        Try
            If initType <> -1 Then
                discountType = initType
            Else
                discountType = CInt(posCommonApi.getSingleTagXml(initComment, "DiscType"))
            End If


            ' Some codes give fixed English text and others give restaurant-configured
            ' descriptions. Codes 10 to 13 use the first-language entry of the extra discount
            ' names whatever the language. Codes 14, 15 and any unlisted code give "".
            Select Case discountType
                Case 0
                    result = "Regular"
                Case 1
                    result = "System"
                Case 2
                    result = defineVariable.restaurant.vLiqourDiscountDescription
                Case 3
                    result = defineVariable.restaurant.vScheduleDiscountDesription
                Case 4
                    result = "Manual"
                Case 5
                    result = defineVariable.restaurant.vHappyHourDiscDescription
                Case 6
                    result = "Item discount from original order"
                Case 7
                    result = defineVariable.restaurant.vAppeDiscountDescription
                Case 8
                    result = "Employee"
                Case 9
                    result = "Stamp"
                Case 10
                    result = defineVariable.other1DiscountName.vName(0)
                Case 11
                    result = defineVariable.other2DiscountName.vName(0)
                Case 12
                    result = defineVariable.other3DiscountName.vName(0)
                Case 13
                    result = defineVariable.other4DiscountName.vName(0)
                Case 16
                    result = "Vip"
                Case 17
                    result = "Coupon"
            End Select
        Catch ex As Exception

        End Try

        Return result
    End Function

    Public Shared Function getQuantityForDishPrint(ByVal initQuantity As Double, ByVal initOrderDish As orderDish, initLang As Integer, Optional ByVal isPrintQtyForSubDish As Boolean = False) As String
        Dim result As String = ""
        ' CStr keeps decimals as they are, so 2.5 becomes "2.5" and 3 becomes "3".
        result = CStr(initQuantity)
        ' Scale items get the scale unit appended; both languages use the first unit entry.
        If initOrderDish.vItemType = defineVariable.itemType.scaleItem Then
            If initLang = 0 Then
                result += defineVariable.rstTerminalInfo.vScaleMeasureUnit(0)
            ElseIf initLang = 1 Then
                result += defineVariable.rstTerminalInfo.vScaleMeasureUnit(0)
            End If
        End If

        ' For one or two characters PadRight fills the text out to two characters: "3" becomes
        ' "3 ".
        If result.ToString.Length > 2 Then

            result = result.ToString
        Else
            result = result.ToString.PadRight(2, " ")
        End If
        ' For sub dishes, the padded text is thrown away and "" is returned unless the caller asks
        ' for sub-dish quantities.
        If initOrderDish.isSubDish And Not isPrintQtyForSubDish Then
            result = ""
        End If
        Return result
    End Function

    ''' <summary>
    ''' Sub dishes print a price only when it is above zero. Top-level dishes always print it with
    ''' two decimals, so a free dish shows "0.00".
    ''' </summary>
    Public Shared Function getPriceForDishPrint(ByVal initOrderDish As orderDish) As String
        Dim result As String = ""
        If initOrderDish.isSubDish Then
            If initOrderDish.vPrice > 0 Then
                result = String.Format("{0:0.00}", initOrderDish.vPrice)
            End If
        Else
            result = String.Format("{0:0.00}", initOrderDish.vPrice)
        End If
        ' A leading "*" marks a price change or a non-zero item discount when the receipt setting
        ' is on. For example, 3.5 with a discount gives "*3.50", and a zero-price sub dish with a
        ' discount gives just "*".
        If (initOrderDish.vPriceChange > 0 Or initOrderDish.getTotalItemDiscount() <> 0) And defineVariable.restaurant.vIsShowPriceChangeOnReceipt Then
            result = "*" & result
        End If
        Return result
    End Function

    ''' <summary>
    ''' Builds an indented line for one sub item: an 8-space indent, then a label or action, then
    ''' the quantity and the name. The name comes either from wo tags or from the lookup that
    ''' matches the sub item's type.
    ''' </summary>
    Public Shared Function getSubDishQtAndNameForPrint(ByVal initSubDish As orderSubDish, ByVal initLang As Integer, Optional ByVal donotShowOnlyOneQt As Boolean = False, Optional ByVal initQuantity As Double = 0) As String
        Dim result As String = ""
        Dim orderSubDish As orderSubDish = Nothing
        Dim subQuantity As Double = 0
        Dim subName As String = ""

        ' The always-show setting cancels the caller's request to hide a quantity of one.
        If defineVariable.restaurant.vAlwayShowQtForSubDish Then
            donotShowOnlyOneQt = False
        End If
        orderSubDish = initSubDish
        ' As in getOrderDishNameForPrint, 0 means "use the sub item's own quantity".
        If initQuantity = 0 Then
            subQuantity = orderSubDish.vQuantity
        Else
            subQuantity = initQuantity
        End If


        ' Only the <*wo*> marker fills subName here. An empty result sends the code to the lookup
        ' branches below.
        If initSubDish.vComment.Contains("<*wo*>") Then
            If initLang = 0 Then
                subName = posCommonApi.getSingleTagXml(orderSubDish.vComment, "DishName1")
            ElseIf initLang = 1 Then
                subName = posCommonApi.getSingleTagXml(orderSubDish.vComment, "DishName2")
            End If
        End If
        ' The quantity is shown unless hiding is requested and its absolute value is at most 1.
        ' For example, -2 with hiding on still prints "-2", because Math.Abs gives 2.
        If Not donotShowOnlyOneQt Or Math.Abs(subQuantity) > 1 Then


            If subName <> "" Then
                ' Each type orders its parts differently: accessories put the with-label, then the
                ' quantity, the size and the name; requests put the request label, then the
                ' quantity and the name; cooking styles put the quantity, then the action and the
                ' name. The action name brings its own trailing space. Any other type leaves the
                ' result empty.
                Select Case orderSubDish.vType
                    Case defineVariable.subDishType.accessory
                        result = " ".PadLeft(8, " ") + getWithName(initLang) + " " + subQuantity.ToString + " " + getDishSizeName(orderSubDish.vSize, initLang).Trim() + subName
                    Case defineVariable.subDishType.request
                        result = " ".PadLeft(8, " ") + getRequestName(initLang) + " " + subQuantity.ToString + " " + subName
                    Case defineVariable.subDishType.cookingStyle
                        result = " ".PadLeft(8, " ") + subQuantity.ToString + " " + getCookingStyleActionName(orderSubDish.vCookingStyleAction, initLang) + subName
                End Select

            Else

                Select Case orderSubDish.vType
                    Case defineVariable.subDishType.accessory
                        subName = getAccessoryName(orderSubDish.vItemID.ToString, initLang)
                        result = " ".PadLeft(8, " ") + getWithName(initLang) + " " + subQuantity.ToString + " " + getDishSizeName(orderSubDish.vSize, initLang).Trim() + subName
                    Case defineVariable.subDishType.request
                        ' The sub item itself is passed so that a discount request can read its
                        ' type from the sub item's comment.
                        subName = getRequestName(orderSubDish.vItemID.ToString, initLang, initSubDish)
                        result = " ".PadLeft(8, " ") + getRequestName(initLang) + " " + subQuantity.ToString + " " + subName
                    Case defineVariable.subDishType.cookingStyle
                        subName = getCookingStyleName(orderSubDish.vItemID.ToString, initLang)
                        result = " ".PadLeft(8, " ") + subQuantity.ToString + " " + getCookingStyleActionName(orderSubDish.vCookingStyleAction, initLang) + subName
                End Select
            End If
        Else
            ' The Else above is reached only when hiding is on and the absolute quantity is at
            ' most 1, so this test always passes and the lines below simply omit the quantity.
            If donotShowOnlyOneQt Then
                If subName <> "" Then
                    Select Case orderSubDish.vType
                        Case defineVariable.subDishType.accessory
                            result = " ".PadLeft(8, " ") + getWithName(initLang) + " " + getDishSizeName(orderSubDish.vSize, initLang).Trim() + subName
                        Case defineVariable.subDishType.request
                            result = " ".PadLeft(8, " ") + getRequestName(initLang) + " " + subName
                        Case defineVariable.subDishType.cookingStyle
                            result = " ".PadLeft(8, " ") + getCookingStyleActionName(orderSubDish.vCookingStyleAction, initLang) + subName
                    End Select

                Else
                    Select Case orderSubDish.vType
                        Case defineVariable.subDishType.accessory
                            subName = getAccessoryName(orderSubDish.vItemID.ToString, initLang)
                            result = " ".PadLeft(8, " ") + getWithName(initLang) + " " + getDishSizeName(orderSubDish.vSize, initLang).Trim() + subName
                        Case defineVariable.subDishType.request
                            subName = getRequestName(orderSubDish.vItemID.ToString, initLang, initSubDish)
                            result = " ".PadLeft(8, " ") + getRequestName(initLang) + " " + subName
                        Case defineVariable.subDishType.cookingStyle
                            subName = getCookingStyleName(orderSubDish.vItemID.ToString, initLang)
                            result = " ".PadLeft(8, " ") + getCookingStyleActionName(orderSubDish.vCookingStyleAction, initLang) + subName
                    End Select
                End If
            End If

        End If
        orderSubDish = Nothing
        Return result
    End Function

    ''' <summary>
    ''' Both label helpers return the configured name for languages 0 and 1, and a fixed English
    ''' default for any other language.
    ''' </summary>
    Public Shared Function getWithName(ByVal initLang As Integer) As String
        Dim result As String = "With"
        If initLang = 0 Then
            result = defineVariable.withNameP.vName(0)
        ElseIf 1 = initLang Then
            result = defineVariable.withNameP.vName(1)
        End If
        Return result
    End Function

    ''' <summary>
    ''' This overload takes only a language and returns the request label. It is different from the
    ''' three-argument overload, which resolves a request ID.
    ''' </summary>
    Public Shared Function getRequestName(ByVal initLang As Integer) As String
        Dim result As String = "Request"
        If initLang = 0 Then
            result = defineVariable.requestNameP.vName(0)
        ElseIf 1 = initLang Then
            result = defineVariable.requestNameP.vName(1)
        End If
        Return result
    End Function

    ''' <summary>
    ''' Starts from the "ID: " fallback. IDs containing "*:" are shown verbatim, and otherwise the
    ''' first matching accessory's name in the chosen language replaces the fallback.
    ''' </summary>
    Public Shared Function getAccessoryName(ByVal initID As String, ByVal initLang As Integer) As String
        Dim result As String = "ID: " & initID
        If initID.Contains("*:") Then
            result = initID
        Else
            For i As Integer = 0 To defineVariable.menuAccessory.Count - 1
                If defineVariable.menuAccessory(i).vItemID = initID Then
                    result = defineVariable.menuAccessory(i).vDishName(initLang)
                    Exit For
                End If
            Next
        End If
        Return result
    End Function

    ''' <summary>
    ''' Follows the same lookup rules as getAccessoryName, but an unmatched ID prints as "Item ID: "
    ''' plus the ID.
    ''' </summary>
    Public Shared Function getCookingStyleName(ByVal initID As String, ByVal initLang As Integer) As String
        Dim result As String
        If initID.Contains("*:") Then
            result = initID
        Else
            For i As Integer = 0 To defineVariable.menuCookingStyle.Count - 1
                If defineVariable.menuCookingStyle(i).vItemID = initID Then
                    result = defineVariable.menuCookingStyle(i).vDishName(initLang)
                    Return result
                End If
            Next
            result = "Item ID: " & initID
        End If
        Return result
    End Function

    Public Shared Function getStringForPrice(ByVal initDouble As Double) As String
        Dim result As String = ""
        ' Zero prints as an empty string. Other values keep their sign with two decimals, e.g.
        ' -1.5 gives "-1.50".
        If initDouble <> 0 Then
            result = String.Format("{0:0.00}", initDouble)
        End If
        Return result
    End Function

    ''' <summary>
    ''' Action codes 0 to 10 each select a label pair. Language 1 takes the second entry and any
    ''' other language takes the first. A trailing space lets callers join the name directly, while
    ''' unlisted codes return "" with no space.
    ''' </summary>
    Public Shared Function getCookingStyleActionName(ByVal initAction As Integer, ByVal initLang As Integer) As String
        Dim result As String
        If initAction = 0 Then
            If initLang = 1 Then
                result = defineVariable.cookingStyleLessNameP.vName(1)
            Else
                result = defineVariable.cookingStyleLessNameP.vName(0)
            End If
            result += " "
        ElseIf 1 = initAction Then
            If initLang = 1 Then
                result = defineVariable.cookingStyleMoreNameP.vName(1)
            Else

                result = defineVariable.cookingStyleMoreNameP.vName(0)
            End If
            result += " "
        ElseIf 3 = initAction Then
            If initLang = 1 Then
                result = defineVariable.cookingStyleNoNameP.vName(1)
            Else

                result = defineVariable.cookingStyleNoNameP.vName(0)
            End If
            result += " "
        ElseIf 2 = initAction Then
            If initLang = 1 Then
                result = defineVariable.cookingStyleOnlyNameP.vName(1)
            Else

                result = defineVariable.cookingStyleOnlyNameP.vName(0)
            End If
            result += " "
        ElseIf 4 = initAction Then
            If initLang = 1 Then
                result = defineVariable.cookingStyleAddNameP.vName(1)
            Else

                result = defineVariable.cookingStyleAddNameP.vName(0)
            End If
            result += " "
        ElseIf 5 = initAction Then
            If initLang = 1 Then
                result = defineVariable.cookingStyleRequestNameP.vName(1)
            Else

                result = defineVariable.cookingStyleRequestNameP.vName(0)
            End If
            result += " "
        ElseIf 6 = initAction Then
            If initLang = 1 Then
                result = defineVariable.cookingStyleOnSideNameP.vName(1)
            Else

                result = defineVariable.cookingStyleOnSideNameP.vName(0)
            End If
            result += " "
        ElseIf 7 = initAction Then
            If initLang = 1 Then
                result = defineVariable.cookingStyteOtherNameP.vName(1)
            Else

                result = defineVariable.cookingStyteOtherNameP.vName(0)
            End If
            result += " "
        ElseIf 8 = initAction Then
            If initLang = 1 Then
                result = defineVariable.cookingStyleReplaceNameP.vName(1)
            Else

                result = defineVariable.cookingStyleReplaceNameP.vName(0)
            End If
            result += " "
        ElseIf 9 = initAction Then
            If initLang = 1 Then
                result = defineVariable.cookingStyleWellDoneP.vName(1)
            Else

                result = defineVariable.cookingStyleWellDoneP.vName(0)
            End If
            result += " "
        ElseIf 10 = initAction Then
            If initLang = 1 Then
                result = defineVariable.cookingStyleOnTopNameP.vName(1)
            Else

                result = defineVariable.cookingStyleOnTopNameP.vName(0)
            End If
            result += " "
        Else
            result = ""
        End If
        Return result
    End Function

    ''' <summary>
    ''' Returns the ID itself when no user in groupUser matches or the name action is not listed.
    ''' The first matching user wins.
    ''' </summary>
    Public Shared Function getEmployeeName(ByVal initID As String, ByVal initNameAction As defineVariable.nameAction) As String
        Dim result As String = initID
        For Each userInfo As userInfo In defineVariable.groupUser
            If userInfo.vID = initID Then
                Select Case initNameAction
                    Case defineVariable.nameAction.fLName
                        result = userInfo.vFirstName + " " + userInfo.vLastName
                    Case defineVariable.nameAction.firstName
                        result = userInfo.vFirstName
                    Case defineVariable.nameAction.lastName
                        result = userInfo.vLastName
                    ' Gives the first name plus the uppercased first letter of the last name, so a
                    ' last name starting with "k" adds " K". An empty last name leaves only the
                    ' first name.
                    Case defineVariable.nameAction.firstAndInitalLastName
                        If userInfo.vLastName.Length > 0 Then
                            result = userInfo.vFirstName + " " + userInfo.vLastName(0).ToString.ToUpper
                        Else
                            result = userInfo.vFirstName
                        End If
                End Select
                Exit For
            End If
        Next
        Return result
    End Function

    ''' <summary>
    ''' Collects the active request items whose vFoodTypeID equals the argument. If sortMenuItem
    ''' throws, the unsorted list is returned.
    ''' </summary>
    Public Shared Function getRequestItemListByFT(ByVal initRequestFT As String) As List(Of Object)
        Dim result As New List(Of Object)
        For Each requestItem As menuSubDish In defineVariable.menuRequest
            If initRequestFT = requestItem.vFoodTypeID AndAlso requestItem.vInActive = False Then
                result.Add(requestItem)
            End If
        Next
        Try
            result = sortMenuItem(result)

        Catch ex As Exception

        End Try

        Return result
    End Function

    ''' <summary>
    ''' In hard restrict mode, only orders whose status is exactly "Append" are allowed. Without
    ''' that mode, every order is allowed.
    ''' </summary>
    Public Shared Function isAllowActionForTakeOrder(ByVal initOrder As order) As Boolean
        Dim result As Boolean = False
        If defineVariable.restaurant.vEnableHardRestrictMode Then
            If initOrder.vOrderStatus = "Append" Then
                result = True
            Else
                result = False
            End If
        Else
            result = True
        End If
        Return result
    End Function

    ''' <summary>
    ''' Reads the "size" block for the given size, e.g. "size2", then the "with", "request" or
    ''' "cookingStyle" block for sub types 0, 1 and 2, then "auto". The result is True only when
    ''' that value is 1. Any other type reads "auto" straight from the size block, and errors give
    ''' False.
    ''' </summary>
    Public Shared Function isAutoSubDishBySize(ByVal initXml As String, ByVal initSize As Integer, initSubDishType As Integer) As Boolean
        Dim result As Boolean
        Try

            Dim tempS As String = posCommonApi.getSingleTagXml(initXml, "CommandLine")
            tempS = posCommonApi.getSingleTagXml(initXml, "size" & CStr(initSize))
            Select Case initSubDishType
                Case 0
                    tempS = posCommonApi.getSingleTagXml(tempS, "with")
                Case 2
                    tempS = posCommonApi.getSingleTagXml(tempS, "cookingStyle")
                Case 1
                    tempS = posCommonApi.getSingleTagXml(tempS, "request")
            End Select
            tempS = posCommonApi.getSingleTagXml(tempS, "auto")
            If posCommonApi.Val(tempS) = 1 Then
                result = True
            End If
        Catch ex As Exception

        End Try
        Return result
    End Function

    ''' <summary>
    ''' Accepts either a dish ID or a sub dish ID. A sub dish match returns its parent dish's item
    ''' ID, and no match returns "".
    ''' </summary>
    Public Shared Function getDishItemID(ByVal initOrderDishID As String, ByVal initOrder As order) As String
        For Each orderDishItem As orderDish In initOrder.vDish
            If initOrderDishID = orderDishItem.vOrderDishID Then
                Return orderDishItem.vItemID
            Else
                For Each orderSubdishItem As orderSubDish In orderDishItem.vSubDish
                    If initOrderDishID = orderSubdishItem.vOrderSubDishID Then
                        Return orderDishItem.vItemID
                    End If
                Next
            End If
        Next
        Return ""
    End Function

    ''' <summary>
    ''' Walks the same size and type path as isAutoSubDishBySize but returns the "ft" tag text, or
    ''' "" on any error.
    ''' </summary>
    Public Shared Function getSubFtBySizeForMenuDish(ByVal initXml As String, ByVal initSize As Integer, initSubDishType As Integer) As String
        Dim result As String = ""
        Try

            Dim tempS As String = posCommonApi.getSingleTagXml(initXml, "CommandLine")
            tempS = posCommonApi.getSingleTagXml(initXml, "size" & CStr(initSize))
            Select Case initSubDishType
                Case 0
                    tempS = posCommonApi.getSingleTagXml(tempS, "with")
                Case 2
                    tempS = posCommonApi.getSingleTagXml(tempS, "cookingStyle")
                Case 1
                    tempS = posCommonApi.getSingleTagXml(tempS, "request")
            End Select
            tempS = posCommonApi.getSingleTagXml(tempS, "ft")
            result = tempS
        Catch ex As Exception

        End Try
        Return result
    End Function

    ''' <summary>
    ''' Detaches every dish and sub dish carrying the given buy-N-get-N-off ID. Sub dishes are
    ''' checked only inside dishes whose own ID matches.
    ''' </summary>
    Public Shared Sub removeBuyNQtyGetNOff(ByRef initOrder As order, ByVal initBuyNQtyGetNOffID As String)
        Try
            Dim initDeletedSubDish As orderSubDish = New orderSubDish()
            For Each tmpDish As orderDish In initOrder.vDish
                If tmpDish.getBuyNGetNOffID() = initBuyNQtyGetNOffID Then
                    tmpDish.setBuyNGetNOffID("")
                    ' The loop runs backwards so that RemoveAt does not shift the items that are
                    ' still to be visited.
                    For index As Integer = tmpDish.vSubDish.Count - 1 To 0 Step -1
                        If tmpDish.vSubDish(index).getBuyNGetNOffID() = initBuyNQtyGetNOffID Then
                            tmpDish.vSubDish(index).setBuyNGetNOffID("")
                            initDeletedSubDish = tmpDish.vSubDish(index)
                            ' Each removed sub dish is marked Deleted, tagged in its comment as
                            ' removed by the system for this offer, and kept in vDeletedSubDish.
                            ' An exception part-way leaves the changes made so far in place.
                            initDeletedSubDish.vStatus = "Deleted"
                            initDeletedSubDish.vComment = initDeletedSubDish.vComment + "<deletedDish>BuyNGetNOff</deletedDish>" + "<deletedByID>" + "System" + "</deletedByID>"
                            initOrder.vDeletedSubDish.Add(initDeletedSubDish)
                            tmpDish.vSubDish.RemoveAt(index)
                        End If
                    Next
                End If
            Next
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Makes the same removal as removeBuyNQtyGetNOff, but matches on the group discount value
    ''' instead of the offer ID. It does nothing at all for split-dish orders or when the order's
    ''' cancel-group-discount flag is set.
    ''' </summary>
    Public Shared Sub removeBuyNQtyGetNOffByGroup(ByRef initOrder As order, ByVal initGroupDisc As String)
        If Not initOrder.getIsSplitDishOrder() Then
            If Not initOrder.getIsCancelGroupDiscount() Then
                Try
                    Dim initDeletedSubDish As orderSubDish = New orderSubDish()
                    For Each tmpDish As orderDish In initOrder.vDish
                        ' Matching dishes lose their offer ID, but they stay in the order. Only
                        ' their sub dishes with the same group discount value are moved to
                        ' vDeletedSubDish.
                        If tmpDish.getGroupDisc() = initGroupDisc Then
                            tmpDish.setBuyNGetNOffID("")
                            For index As Integer = tmpDish.vSubDish.Count - 1 To 0 Step -1
                                If tmpDish.vSubDish(index).getGroupDisc() = initGroupDisc Then
                                    tmpDish.vSubDish(index).setBuyNGetNOffID("")
                                    initDeletedSubDish = tmpDish.vSubDish(index)
                                    initDeletedSubDish.vStatus = "Deleted"
                                    initDeletedSubDish.vComment = initDeletedSubDish.vComment + "<deletedDish>BuyNGetNOff</deletedDish>" + "<deletedByID>" + "System" + "</deletedByID>"
                                    initOrder.vDeletedSubDish.Add(initDeletedSubDish)
                                    tmpDish.vSubDish.RemoveAt(index)
                                End If
                            Next
                        End If
                    Next
                Catch ex As Exception

                End Try
            End If
        End If
    End Sub
End Class

' Shared helpers that turn XML option text, the in-memory menu lists and caller-ID device strings
' into menu, order and caller records. The two XML readers split the text into repeated blocks and
' build returnData entries. The menu readers filter the shared defineVariable lists by food type,
' put food types ahead of dishes and sort each part. addAllOptionToOrder takes a selected option
' list and merges it into an existing order dish and order, and the builders create new sub
' dishes, custom dishes and kitchen display records. The caller-ID parsers read fixed-layout or
' key=value port strings; on a parse failure they mostly return an empty callerIDLog instead of
' raising.
Partial Public Class takeOrderFunction
    ''' <summary>
    ''' Reads repeated option blocks into returnData entries. Each pass takes the first option
    ''' block, fills an entry from its child tags and then cuts the text after the first
    ''' "&lt;/option&gt;" until only whitespace is left.
    ''' </summary>
    Public Shared Function getListAddtionOptional(ByVal initAdditionalOptions As String) As List(Of returnData)
        Dim vResultString As String = initAdditionalOptions
        Dim vTmpString As String = ""
        Dim vReturnData As New List(Of returnData)
        Dim vNewReturnData As New returnData
        ' The loop needs the text to shrink on every pass; the only other way out is the catch
        ' below, which empties the text.
        While vResultString.Trim <> ""
            Try
                ' getSingleTagXml is handed the whole remaining text, so each pass reads the first
                ' block still left in it.
                vTmpString = getSingleTagXml(vResultString, "option")
                vNewReturnData = New returnData
                vNewReturnData.vFoodTypeId = getSingleTagXml(vTmpString, "requestFtOption")
                vNewReturnData.vDescription = getSingleTagXml(vTmpString, "descriptionOption")
                ' Flags are numeric text: Val gives 0 for "0", an empty string or a non-numeric
                ' value, and those become False, while any nonzero number such as "1" or "2"
                ' becomes True.
                vNewReturnData.vIsRequireSelection = Not (Val(getSingleTagXml(vTmpString, "isRequireSelection")) = 0)
                vNewReturnData.vIsMultiSelection = Not (Val(getSingleTagXml(vTmpString, "isMultiSelectionOption")) = 0)
                vNewReturnData.vLimitedQty = Val(getSingleTagXml(vTmpString, "limitedQtyOption"))
                vNewReturnData.vDoNotAllowMultiQuantitySelection = Not (Val(getSingleTagXml(vTmpString, "doNotAllowMultiQuantitySelection")) = 0)
                ' A block with no requestFtOption value is read and then dropped, so the result
                ' can have fewer entries than the text has blocks.
                If vNewReturnData.vFoodTypeId <> "" Then
                    vReturnData.Add(vNewReturnData)
                End If
                ' IndexOf finds the first closing tag, and adding its length moves the cut past
                ' it, so the next pass starts at the following block.
                vResultString = vResultString.Substring(vResultString.IndexOf("</option>") + "</option>".Length)
            Catch ex As Exception
                vResultString = ""
            End Try
        End While
        Return vReturnData
    End Function
    ''' <summary>
    ''' Same parsing as getListAddtionOptional, but for relatedDishFt blocks and their "Related"
    ''' child tags; blank dishFtRelated entries are dropped and an exception ends the loop with the
    ''' entries found so far.
    ''' </summary>
    Public Shared Function getListAddtionRelatedDish(ByVal initAdditionalOptions As String) As List(Of returnData)
        Dim vResultString As String = initAdditionalOptions
        Dim vTmpString As String = ""
        Dim vReturnData As New List(Of returnData)
        Dim vNewReturnData As New returnData
        While vResultString.Trim <> ""
            Try
                vTmpString = getSingleTagXml(vResultString, "relatedDishFt")
                vNewReturnData = New returnData
                vNewReturnData.vFoodTypeId = getSingleTagXml(vTmpString, "dishFtRelated")
                vNewReturnData.vDescription = getSingleTagXml(vTmpString, "descriptionRelated")
                vNewReturnData.vIsRequireSelection = Not (Val(getSingleTagXml(vTmpString, "isRequireSelectionRelated")) = 0)
                vNewReturnData.vIsMultiSelection = Not (Val(getSingleTagXml(vTmpString, "isMultiSelectionRelated")) = 0)
                vNewReturnData.vLimitedQty = Val(getSingleTagXml(vTmpString, "limitedQtyRelated"))
                vNewReturnData.vDoNotAllowMultiQuantitySelection = Not (Val(getSingleTagXml(vTmpString, "doNotAllowMultiQuantitySelectionRelated")) = 0)
                If vNewReturnData.vFoodTypeId <> "" Then
                    vReturnData.Add(vNewReturnData)
                End If
                vResultString = vResultString.Substring(vResultString.IndexOf("</relatedDishFt>") + "</relatedDishFt>".Length)
            Catch ex As Exception
                vResultString = ""
            End Try
        End While
        Return vReturnData
    End Function

    ''' <summary>
    ''' Builds the web menu page for a food type group: the web-orderable food types in that group
    ''' come first, followed by the active, web-orderable dishes of that food type. Each part is
    ''' sorted on its own, by sortMenuItem when initIsByPosition is True and by CMyItemSort(1)
    ''' otherwise.
    ''' </summary>
    Public Shared Function getMenuDishItemByFoodTypeForWeb(ByVal initFoodTypeID As String, Optional ByVal initIsByPosition As Boolean = True) As List(Of Object)
        Dim i As Integer
        Dim vReturnValue As New List(Of Object)
        Dim vMenuItems As New List(Of Object)

        Dim vFoodType As New menuFoodType
        vReturnValue.Clear()

        ' A food type is kept only when its group equals the requested id and it is marked for web
        ' orders.
        For Each vFoodType In defineVariable.menuAllDishFoodTypeID
            If initFoodTypeID = vFoodType.vFoodTypeGroup And vFoodType.vIsWebOrder = True Then
                vReturnValue.Add(vFoodType)
            End If
        Next

        ' A failed sort is ignored, so the list is returned in its unsorted order instead of
        ' failing.
        Try
            If initIsByPosition Then
                vReturnValue = sortMenuItem(vReturnValue)
            Else
                vReturnValue.Sort(New CMyItemSort(1))
            End If
        Catch ex As Exception
        End Try

        ' Dishes are matched on their own food type id, not on a group, and inactive or non-web
        ' dishes are skipped.
        For i = 0 To defineVariable.menu.Count - 1
            If defineVariable.menu(i).vFoodTypeID = initFoodTypeID And defineVariable.menu(i).vInActive = False And defineVariable.menu(i).vIsWebOrder Then
                vMenuItems.Add(defineVariable.menu(i))
            End If
        Next
        Try
            If initIsByPosition Then
                vMenuItems = sortMenuItem(vMenuItems)
            Else
                vMenuItems.Sort(New CMyItemSort(1))
            End If
        Catch ex As Exception
        End Try
        ' Every object from the menu list is cast to menuDish here, and these dishes are appended
        ' after the food types.
        For Each vTMPmenuDish As menuDish In vMenuItems
            vReturnValue.Add(vTMPmenuDish)
        Next
        Return vReturnValue
    End Function
    ''' <summary>
    ''' Same layout as getMenuDishItemByFoodTypeForWeb, but the web-order flag is not checked, and
    ''' initDoNotIncludeFoodType = True leaves out the food type part so that only the active dishes
    ''' are returned.
    ''' </summary>
    Public Shared Function getMenuDishItemByFoodType(ByVal initFoodTypeID As String, Optional ByVal initIsByPosition As Boolean = True, Optional ByVal initDoNotIncludeFoodType As Boolean = False) As List(Of Object)
        Dim i As Integer
        Dim vReturnValue As New List(Of Object)
        Dim vMenuItems As New List(Of Object)

        Dim vFoodType As New menuFoodType
        vReturnValue.Clear()

        ' With the food types left out, vReturnValue stays empty until the dishes are appended
        ' below.
        If initDoNotIncludeFoodType = False Then
            For Each vFoodType In defineVariable.menuAllDishFoodTypeID
                If initFoodTypeID = vFoodType.vFoodTypeGroup Then
                    vReturnValue.Add(vFoodType)
                End If
            Next

            Try
                If initIsByPosition Then
                    vReturnValue = sortMenuItem(vReturnValue)
                Else
                    vReturnValue.Sort(New CMyItemSort(1))
                End If
            Catch ex As Exception
            End Try
        End If

        ' Only inactive dishes are excluded here; web-only dishes are included too.
        For i = 0 To defineVariable.menu.Count - 1
            If defineVariable.menu(i).vFoodTypeID = initFoodTypeID And defineVariable.menu(i).vInActive = False Then
                vMenuItems.Add(defineVariable.menu(i))
            End If
        Next
        Try
            If initIsByPosition Then
                vMenuItems = sortMenuItem(vMenuItems)
            Else
                vMenuItems.Sort(New CMyItemSort(1))
            End If
        Catch ex As Exception
        End Try
        For Each vTMPmenuDish As menuDish In vMenuItems
            vReturnValue.Add(vTMPmenuDish)
        Next
        Return vReturnValue
    End Function

    ''' <summary>
    ''' Returns the active, web-orderable accessories linked to a food type, sorted by sortMenuItem;
    ''' if the sort fails the filtered order is kept.
    ''' </summary>
    Public Shared Function getAccessoryItemByFoodTypeForWeb(ByVal initLinkFoodTypeID As String) As List(Of Object)
        Dim vReturnValue As New List(Of Object)

        For Each vCheckDish As menuSubDish In defineVariable.menuAccessory
            ' Both ids are trimmed before comparing, so padded ids still match;
            ' getRequestItemByFoodTypeForWeb compares its ids without trimming.
            If initLinkFoodTypeID.Trim = vCheckDish.vFoodTypeID.Trim And vCheckDish.vInActive = False And vCheckDish.vIsWebOrder Then
                vReturnValue.Add(vCheckDish)
            End If
        Next
        Try
            vReturnValue = sortMenuItem(vReturnValue)
        Catch ex As Exception
        End Try
        Return vReturnValue
    End Function
    ''' <summary>
    ''' Returns the active, web-orderable request items for a food type, sorted by sortMenuItem; the
    ''' ids must match exactly, including spaces.
    ''' </summary>
    Public Shared Function getRequestItemByFoodTypeForWeb(ByVal initFoodTypeID As String) As List(Of Object)
        Dim vReturnValue As New List(Of Object)

        For Each vCheckDish As menuSubDish In defineVariable.menuRequest
            If initFoodTypeID = vCheckDish.vFoodTypeID And vCheckDish.vInActive = False And vCheckDish.vIsWebOrder Then
                vReturnValue.Add(vCheckDish)
            End If
        Next
        Try
            vReturnValue = sortMenuItem(vReturnValue)
        Catch ex As Exception
        End Try
        Return vReturnValue
    End Function


    ''' <summary>
    ''' Adds every selected option in initListAllItemOption to an existing order dish. Sub dish
    ''' entries become sub dishes or merged requests on initOrderDish, and menuDish entries become
    ''' new order dishes linked to it. initQty is the quantity for each added item, and initSize is
    ''' the starting size. It returns False, adding nothing, when the order dish has no id.
    ''' </summary>
    Public Shared Function addAllOptionToOrder(ByRef initOrder As order, ByRef initOrderDish As orderDish, ByVal initMenuDish As menuDish, ByVal initQty As Integer, ByVal initSize As Integer, ByVal initListAllItemOption As List(Of Object)) As Boolean
        Dim vSubTotal As Double = initQty
        Dim vPrice As Double
        Dim vItemSize As Integer = initSize
        Dim vNewOrderSubDish As New orderSubDish
        Dim vMenuSubDish As New menuSubDish
        Dim vMenuDish As New menuDish
        Dim vItemPrice As Integer = -1
        Dim vNewOrderDish As New orderDish
        Dim vAllDish As List(Of Object) = initListAllItemOption
        ' The dish id is needed because new sub dishes and linked dishes point back to it.
        If initOrderDish.vOrderDishID <> "" Then
            ' The list is walked from last to first, so the size carried over by the first branch
            ' reaches the items earlier in the list, not the later ones.
            For j = vAllDish.Count - 1 To 0 Step -1
                If TypeOf vAllDish(j) Is menuSubDish Then
                    vMenuSubDish = vAllDish(j)
                    ' Sub dish entries with an empty item id are skipped.
                    If vMenuSubDish.vItemID <> "" Then
                        ' vType 1 entries go through the request rules below; every other type is
                        ' added as a plain sub dish of its own type.
                        If vMenuSubDish.vType = 1 Then
                            ' When the dish has a pop-up size-with-request name, the request's
                            ' default size is used, with normal (5) when the default is -1. vItemSize is
                            ' not reset per item, so this size carries over to every item
                            ' processed after it.
                            If initMenuDish.getPopUpSelectSizeWithRequestName().Trim <> "" Then
                                If vMenuSubDish.vDefaultSize = -1 Then
                                    vItemSize = defineVariable.ItemPrice.normal
                                Else
                                    vItemSize = vMenuSubDish.vDefaultSize
                                End If
                                If Not addNewRequestToMergeToOrderDish(initOrder, initOrderDish, initMenuDish, vMenuSubDish, vItemSize) Then
                                End If
                            ElseIf vMenuSubDish.getTypeRequest = defineVariable.typeRequest.oneLevel Or vMenuSubDish.getTypeRequest = defineVariable.typeRequest.subOneLevel Then
                                If Not addNewRequestToMergeToOrderDish(initOrder, initOrderDish, initMenuDish, vMenuSubDish, vItemSize) Then
                                End If
                            Else
                                ' Other requests are priced for the current size and order type
                                ' and added directly as request sub dishes.
                                vPrice = getMenuSubItemPrice(vMenuSubDish, vItemSize, initOrder.vOrderType, -1)
                                vNewOrderSubDish = buildNewSubDish(initOrderDish, vMenuSubDish, vSubTotal, vPrice, defineVariable.subDishType.request, "", -1, vItemSize, False)
                                ' The size is used for pricing and then cleared to -1 on the
                                ' stored sub dish.
                                vNewOrderSubDish.vSize = -1
                                initOrderDish.addSubDish(vNewOrderSubDish, "", False)
                            End If
                        Else
                            ' Non-request sub dishes keep their own vType and follow the same
                            ' price-then-clear-size steps.
                            vPrice = getMenuSubItemPrice(vMenuSubDish, vItemSize, initOrder.vOrderType, -1)
                            vNewOrderSubDish = buildNewSubDish(initOrderDish, vMenuSubDish, vSubTotal, vPrice, vMenuSubDish.vType, "", -1, vItemSize, False)
                            vNewOrderSubDish.vSize = -1
                            initOrderDish.addSubDish(vNewOrderSubDish, "", False)
                        End If
                    End If
                ElseIf TypeOf vAllDish(j) Is menuDish Then
                    ' A menuDish entry becomes a separate order dish, priced at the current size,
                    ' with the current user as the one who added it.
                    vMenuDish = vAllDish(j)
                    ' vItemPrice holds the size here. When the size is -1 it becomes normal (5) before
                    ' the cast to ItemPrice.
                    vItemPrice = vItemSize
                    If vItemPrice = -1 Then vItemPrice = defineVariable.ItemPrice.normal
                    vNewOrderDish = buildNewOrderDish(vMenuDish, vSubTotal, CType(vItemPrice, defineVariable.ItemPrice), vItemPrice, "", "", initOrder, defineVariable.currentUser.vID, False)
                    ' Linked sub dishes get a parentOrderDishID in their comment XML. When
                    ' initOrderDish is itself a sub dish, its own parent id is written instead, so
                    ' that every link points at the top-level dish.
                    If vNewOrderDish.isSubDish Then
                        If initOrderDish.isSubDish = False Then
                            updateAndAddFieldForXml(vNewOrderDish.vComment, "parentOrderDishID", initOrderDish.vOrderDishID, True)
                        Else
                            updateAndAddFieldForXml(vNewOrderDish.vComment, "parentOrderDishID", initOrderDish.getParentOrderDishID, True)
                        End If
                        If vMenuDish.getIsUseFollowUpParentItemPrintToWhere Then
                            vNewOrderDish.vPrintToWhere = initOrderDish.vPrintToWhere
                        End If
                    End If
                    ' The new dish is added to the order with initOrderDish's id as the second
                    ' argument of addDish.
                    initOrder.addDish(vNewOrderDish, initOrderDish.vOrderDishID)
                End If
            Next
            ' True is returned when the loop has run, even if some merges inside it did not
            ' succeed.
            Return True
        End If
        Return False
    End Function
    ''' <summary>
    ''' Builds a free-text memo sub dish for an order dish, with a new "s" id, status "Add", the
    ''' current time and both select flags set.
    ''' </summary>
    Public Shared Function buildNewSubDishMemo(ByVal initOrderDish As orderDish, ByVal initItemID As String, ByVal initQuantity As Double, ByVal initPrice As Double, ByVal initType As Integer, ByVal initPrefixComment As String, Optional ByVal initCookingStyleAction As Integer = -1) As orderSubDish
        Dim vNewOrderSubDish As New orderSubDish
        ' The text is cut to 27 characters so that, with the 3-character "*: " prefix, the stored
        ' id is at most 30; for example a 40-character text is stored as 30 characters.
        If initItemID.Length > 27 Then initItemID = initItemID.Substring(0, 27)
        vNewOrderSubDish.vOrderDishID = initOrderDish.vOrderDishID
        vNewOrderSubDish.vOrderSubDishID = buildNewID("s", "")
        vNewOrderSubDish.vItemID = "*: " + initItemID
        vNewOrderSubDish.vQuantity = initQuantity
        vNewOrderSubDish.vPrice = initPrice
        vNewOrderSubDish.vClickTime = Date.Now
        vNewOrderSubDish.vType = initType
        vNewOrderSubDish.vPrefixComment = initPrefixComment
        vNewOrderSubDish.vStatus = "Add"
        vNewOrderSubDish.vIsDisplaySelect = True
        vNewOrderSubDish.vIsCurrentSelect = True
        Return vNewOrderSubDish
    End Function
    ''' <summary>
    ''' Builds a free-form order dish whose id and names carry the "*:" prefix. Its size is always
    ''' normal (5).
    ''' </summary>
    Public Shared Function buildCustomizeOrderDish(ByVal initOrder As order, ByVal initItemID As String, ByVal initQuantity As Double, ByVal initPrice As Double, ByVal initType As Integer, ByVal initPrefixComment As String, ByVal initPrintToWhere As Integer, ByVal initDishName1 As String, ByVal initDishName2 As String, ByVal initUserID As String) As orderDish
        ' The item id is cut to 30 characters before the "*:" prefix is added, so the stored id is
        ' at most 32 characters.
        Dim vNewOrderDish As New orderDish
        Dim vTmpItemID As String = initItemID
        If vTmpItemID.Length > 30 Then vTmpItemID = vTmpItemID.Substring(0, 30)
        With vNewOrderDish
            .vOrderID = initOrder.vOrderID
            .vOrderDishID = buildNewID("d", "")
            .vQuantity = initQuantity
            ' vPrice holds the line total, not the unit price: for example, 2.50 at quantity 3
            ' stores 7.50.
            .vPrice = initPrice * .vQuantity
            .vItemID = "*:" + vTmpItemID
            .vChangeStatus = ""
            .vStatus = "Add"
            .vClickTime = Date.Now
            .vModifyBy = ""
            .vAddBy = initUserID
            .vDeletedBy = ""
            .vSize = defineVariable.ItemPrice.normal
            .vPrintToWhere = initPrintToWhere
            .vIsDisplaySelect = True
            .vIsCurrentSelect = True
            ' A tax id that is empty or already "orderTypeTaxID" is kept. Any other tax id whose
            ' rate is -1 is switched to "orderTypeTaxID" with rate 0.
            If .vTaxID = "" Or .vTaxID = "orderTypeTaxID" Then
            Else
                If .vTaxRate = -1 Then
                    .vTaxID = "orderTypeTaxID"
                    .vTaxRate = 0
                End If
            End If
            ' The unit price is recovered from the line total and rounded to 2 places, so 7.50 at
            ' quantity 3 gives 2.50 again.
            .setOriginalUnitPrice(myMathRound(.vPrice / .vQuantity, 2))
            .setOrderDishName("*:" + initDishName1, "*:" + initDishName2)
        End With
        Return vNewOrderDish
    End Function
    ''' <summary>
    ''' Parses a single caller-ID line in a fixed column layout into a callerIDLog. Fields are read
    ''' at fixed offsets counted back from the end of the line, and the layout is chosen by where
    ''' the last ':' or '/' falls. A record is filled only for lines whose statuses are "S" and "I";
    ''' any other line returns an empty callerIDLog.
    ''' </summary>
    Public Shared Function getWhoCalllerIDdata(ByVal initData As String) As callerIDLog
        Dim vNewCallerID As New callerIDLog
        Try
            Dim vData As String = ""
            Dim vNumBerOfDigit As Integer
            Dim vResultStr As String = ""
            Dim vPortData As String = ""
            Dim vNAC As String = ""
            Dim vPhoneStatus As String = ""
            Dim vPhoneLineNo As String = ""
            Dim vTemp As String = ""
            Dim vMainNumberStatus As String = ""
            Dim vPhoneNo As String = ""
            Dim vDate As String = ""
            Dim vTime As String = ""
            Dim vPhoneName As String = ""

            vData = initData
            ' vPortData starts empty on each call, so only initData is parsed; nothing is kept
            ' between calls.
            vPortData = vPortData + vData

            ' A line that does not end in CRLF is not parsed at all.
            If Right(vPortData, 2) = vbCrLf Then

                vResultStr = Left(vPortData, Len(vPortData) - 2)
                ' The trailing CRLF and every '$', '?' and '#' are removed before the offsets are
                ' measured, so the offsets count only the remaining characters.
                vResultStr = Replace(vResultStr, "$", "")
                vResultStr = Replace(vResultStr, "?", "")
                vResultStr = Replace(vResultStr, "#", "")

                ' Every Mid below counts from this length. A line too short for its layout gives a
                ' Mid start below 1, which throws, and the catch then returns the record as filled
                ' so far.
                vNumBerOfDigit = Len(vResultStr)

                ' The layout is chosen by the distance from the last ':' to the end. For example,
                ' a 60-character line whose last ':' is at position 58 gives 2 and takes this
                ' branch, which sets the main status to "V", so no record is filled.
                If vNumBerOfDigit - InStrRev(vResultStr, ":") = 2 Then
                    vPhoneLineNo = Mid(vResultStr, vNumBerOfDigit - 16, 2)
                    vMainNumberStatus = "V"
                    vPhoneStatus = ""
                    vTemp = Mid(vResultStr, vNumBerOfDigit - 34, 3)
                    vDate = Mid(vResultStr, vNumBerOfDigit - 13, 5)
                    vTime = Mid(vResultStr, vNumBerOfDigit - 7, 5)
                    vNAC = Mid(vResultStr, vNumBerOfDigit - 1, 2)
                    vPhoneNo = Mid(vResultStr, vNumBerOfDigit - 30, 11)
                    vPhoneName = Right(vResultStr, 20)
                ElseIf vNumBerOfDigit - InStrRev(vResultStr, "/") = 42 Then
                    vPhoneLineNo = Mid(vResultStr, vNumBerOfDigit - 61, 2)
                    vMainNumberStatus = Mid(vResultStr, vNumBerOfDigit - 58, 1)
                    vPhoneStatus = Mid(vResultStr, vNumBerOfDigit - 56, 1)
                    vTemp = Mid(vResultStr, vNumBerOfDigit - 54, 4)
                    vTemp = Mid(vResultStr, vNumBerOfDigit - 49, 1)
                    vTemp = Mid(vResultStr, vNumBerOfDigit - 47, 2)
                    vDate = Mid(vResultStr, vNumBerOfDigit - 44, 5)
                    vTime = Mid(vResultStr, vNumBerOfDigit - 38, 5)
                    vNAC = Mid(vResultStr, vNumBerOfDigit - 32, 2)
                    vPhoneNo = Mid(vResultStr, vNumBerOfDigit - 29, 15)
                    vPhoneName = Mid(vResultStr, vNumBerOfDigit - 14, 15)
                ElseIf vNumBerOfDigit - InStrRev(vResultStr, "/") = 38 And Right(vResultStr, 11) = "OUT-OF-AREA" Then
                    vPhoneLineNo = Mid(vResultStr, vNumBerOfDigit - 57, 2)
                    vMainNumberStatus = Mid(vResultStr, vNumBerOfDigit - 54, 1)
                    vPhoneStatus = Mid(vResultStr, vNumBerOfDigit - 52, 1)
                    vTemp = Mid(vResultStr, vNumBerOfDigit - 50, 4)
                    vTemp = Mid(vResultStr, vNumBerOfDigit - 45, 1)
                    vTemp = Mid(vResultStr, vNumBerOfDigit - 43, 2)
                    vDate = Mid(vResultStr, vNumBerOfDigit - 40, 5)
                    vTime = Mid(vResultStr, vNumBerOfDigit - 34, 5)
                    vNAC = Mid(vResultStr, vNumBerOfDigit - 28, 2)
                    vPhoneNo = Mid(vResultStr, vNumBerOfDigit - 25, 15)
                    vPhoneName = Mid(vResultStr, vNumBerOfDigit - 13, 15)
                ElseIf vNumBerOfDigit - InStrRev(vResultStr, "/") = 34 And Right(vResultStr, 7) = "PRIVATE" Then
                    vPhoneLineNo = Mid(vResultStr, vNumBerOfDigit - 53, 2)
                    vMainNumberStatus = Mid(vResultStr, vNumBerOfDigit - 50, 1)
                    vPhoneStatus = Mid(vResultStr, vNumBerOfDigit - 48, 1)
                    vTemp = Mid(vResultStr, vNumBerOfDigit - 46, 4)
                    vTemp = Mid(vResultStr, vNumBerOfDigit - 41, 1)
                    vTemp = Mid(vResultStr, vNumBerOfDigit - 39, 2)
                    vDate = Mid(vResultStr, vNumBerOfDigit - 36, 5)
                    vTime = Mid(vResultStr, vNumBerOfDigit - 30, 5)
                    vNAC = Mid(vResultStr, vNumBerOfDigit - 24, 2)
                    vPhoneNo = Mid(vResultStr, vNumBerOfDigit - 21, 15)
                    vPhoneName = Mid(vResultStr, vNumBerOfDigit - 9, 15)
                ElseIf vNumBerOfDigit - InStrRev(vResultStr, ":") = 50 Then
                    vPhoneLineNo = Mid(vResultStr, vNumBerOfDigit - 69, 2)
                    vMainNumberStatus = Mid(vResultStr, vNumBerOfDigit - 20, 1)
                    vPhoneStatus = ""
                    vDate = Mid(vResultStr, vNumBerOfDigit - 62, 5)
                    vTime = Mid(vResultStr, vNumBerOfDigit - 52, 5)
                    vNAC = Mid(vResultStr, vNumBerOfDigit - 46, 2)
                    vPhoneNo = Mid(vResultStr, vNumBerOfDigit - 37, 15)
                    vPhoneName = Mid(vResultStr, vNumBerOfDigit - 15, 15)
                End If
                vPhoneNo = Trim(vPhoneNo)
                vPhoneName = Trim(vPhoneName)

                ' A line that matches none of the layouts leaves both statuses empty and also
                ' produces no record.
                If vMainNumberStatus <> "V" Then
                    If (vPhoneStatus = "S") And (vMainNumberStatus = "I") Then
                        vNewCallerID.vPhoneTime = Date.Now
                        vNewCallerID.vPhoneName = vPhoneName
                        vNewCallerID.vPhoneLineNo = vPhoneLineNo
                        ' vPhoneStatus stores the date and time read from the line, joined, with
                        ' every '/' and space removed.
                        vNewCallerID.vPhoneStatus = (vDate + vTime).Replace("/", "").Replace(" ", "")
                        If vResultStr.Contains("PRIVATE") Then
                            vNewCallerID.vPhoneNo = "000-000-0000"
                        Else
                            vNewCallerID.vPhoneNo = vPhoneNo
                        End If
                    End If
                End If

                ' A parsed line clears vPortData; since the buffer is local, this has no effect on
                ' the next call.
                vPortData = ""
            End If
            ' An 11-character number has its first character dropped, leaving 10.
            If vNewCallerID.vPhoneNo.Length = 11 Then vNewCallerID.vPhoneNo = vNewCallerID.vPhoneNo.Substring(1, 10)
        Catch ex As Exception
        End Try
        Return vNewCallerID
    End Function
    ''' <summary>
    ''' Parses a comma-separated caller-ID message whose first field gives the message type. Type 1
    ''' carries the number, name and line; type 4 with a "P" in the second field is a private call.
    ''' Any other type returns a record with the current time and empty fields.
    ''' </summary>
    Public Shared Function getYesCalllerIDdata(ByVal initData As String) As callerIDLog
        Dim vNewCallerID As New callerIDLog
        Dim vType As Integer = 0
        Dim vPhoneName As String = ""
        Dim vLineNo As String = ""
        Dim vPhoneNo As String = ""
        Try
            ' A missing field or a non-numeric first field throws here or below, and the catch
            ' returns an empty callerIDLog.
            Dim vData() As String = initData.Split(",")
            vType = CInt(vData(0))
            Select Case vType
                Case 1
                    vPhoneNo = vData(1)
                    vPhoneName = vData(2)
                    ' Val turns the line field into a number, so leading zeros and trailing text
                    ' are dropped when it is stored as a string; for example "02" becomes "2".
                    vLineNo = Val(vData(3))
                    If vPhoneNo.Length = 11 Then vPhoneNo = vPhoneNo.Substring(1, 10)
                    ' An 11-digit number is first cut to 10, then dashed: "1234567890" becomes
                    ' "123-456-7890". A number shorter than 3 characters makes Insert throw, and
                    ' the empty record is returned.
                    vPhoneNo = vPhoneNo.Insert(3, "-").Insert(7, "-")
                ' In a type 4 message without "P", every field stays empty.
                Case 4
                    If vData(1).Contains("P") Then
                        vPhoneName = "Private"
                        vPhoneNo = "000-000-0000"
                        vLineNo = Val(vData(2))
                    End If
            End Select
            vNewCallerID.vPhoneTime = Date.Now
            vNewCallerID.vPhoneName = vPhoneName
            vNewCallerID.vPhoneLineNo = vLineNo
            vNewCallerID.vPhoneNo = vPhoneNo
        Catch ex As Exception
            vNewCallerID = New callerIDLog
        End Try

        If vNewCallerID.vPhoneNo.Length = 11 Then vNewCallerID.vPhoneNo = vNewCallerID.vPhoneNo.Substring(1, 10)

        Return vNewCallerID
    End Function
    ''' <summary>
    ''' Reads the phone number that starts at a 1-based position in a modem string. It takes 11
    ''' characters, keeps only the digits and drops the first digit when 11 remain, so "11234567890"
    ''' becomes "1234567890".
    ''' </summary>
    Public Shared Function getParseModemCallerIDPhoneNo(ByVal initPortData As String, ByVal initStartIndex As Integer) As String
        Dim vReturnPhoneNumver As String = ""
        Try
            ' Mid needs a start of at least 1. When "NMBR=" was not found, the caller passes 5, so
            ' the read starts at the fifth character instead.
            vReturnPhoneNumver = Mid(initPortData, initStartIndex, 11)
            vReturnPhoneNumver = getOnlyNumeric(vReturnPhoneNumver)
            If vReturnPhoneNumver.Length = 11 Then
                vReturnPhoneNumver = vReturnPhoneNumver.Substring(1)
            End If
        Catch ex As Exception
            ' If digit filtering fails, the raw 10 characters are returned unfiltered. A bad start
            ' makes this Mid throw too, and then the result is "".
            Try
                vReturnPhoneNumver = Mid(initPortData, initStartIndex, 10)
            Catch ex1 As Exception

            End Try
        End Try

        Return vReturnPhoneNumver
    End Function
    ''' <summary>
    ''' Parses a key=value modem caller-ID message into a callerIDLog. How much is read depends on
    ''' initType: the normal type reads the name and number, the private type sets fixed values, and
    ''' the number-only type reads just the number. Any failure returns an empty callerIDLog.
    ''' </summary>
    Public Shared Function getCallerData(ByVal initPortData As String, ByVal initType As Integer) As callerIDLog
        Dim vNACPosition, vTimePosition, vDatePosition, vPhonePosition As Integer
        Dim vNAC, vTemp, vPhoneNo As String
        Dim vNewCallerID As New callerIDLog

        Try
            ' Spaces around '=' are removed first, so "NMBR = 123" and "NMBR=123" are found by the
            ' same key search.
            initPortData = initPortData.Replace(" = ", "=")
            If initType = defineVariable.CallerID.normal Then
                ' InStr gives 1-based positions and 0 for a missing key, so each "+ 5" points at
                ' the first character after its key.
                vDatePosition = InStr(initPortData, "DATE=")
                vTimePosition = InStr(initPortData, "TIME=")
                vPhonePosition = InStr(initPortData, "NMBR=")
                vNACPosition = InStr(initPortData, "NAME=")
                vTemp = Mid(initPortData, vDatePosition + 5, 4)
                vTemp = Mid(initPortData, vTimePosition + 5, 4)
                ' The name runs from after "NAME=" to the end of the message; Mid accepts a length
                ' past the end.
                vNAC = Trim(Mid(initPortData, vNACPosition + 5, initPortData.Length - vNACPosition))
                vPhoneNo = getParseModemCallerIDPhoneNo(initPortData, vPhonePosition + 5)
                vNewCallerID.vPhoneTime = Date.Now
                Try
                    ' The last two characters of the name text, such as a line ending, are
                    ' dropped. A name shorter than two characters makes Remove throw, and the
                    ' untrimmed text is kept.
                    vNewCallerID.vPhoneName = vNAC.Remove(vNAC.Length - 2).Trim
                Catch ex As Exception
                    vNewCallerID.vPhoneName = vNAC
                End Try
                ' The number is dashed after 3 and 6 digits. A number shorter than 3 characters
                ' makes Insert throw, and the outer catch returns an empty record.
                vNewCallerID.vPhoneNo = vPhoneNo.Insert(3, "-").Insert(7, "-")
            ElseIf initType = defineVariable.CallerID.privated Then
                vNewCallerID.vPhoneTime = Date.Now
                vNewCallerID.vPhoneNo = "000-000-0000"
                vNewCallerID.vPhoneName = "Private"

            ElseIf initType = defineVariable.CallerID.onlyPhoneNumberField Then
                vPhonePosition = InStr(initPortData, "NMBR=")
                vPhoneNo = getParseModemCallerIDPhoneNo(initPortData, vPhonePosition + 5)
                Try
                    If Not IsNumeric(vPhoneNo) Then
                        vPhonePosition = InStr(initPortData, "NMBR=")
                        ' Right keeps Len - pos - 4 characters, which is the text from the
                        ' character right after the first "NMBR=" to the end.
                        initPortData = Right(initPortData, Len(initPortData) - vPhonePosition - 5 + 1)
                        vPhonePosition = InStr(initPortData, "NMBR=")
                        vPhoneNo = getParseModemCallerIDPhoneNo(initPortData, vPhonePosition + 5)
                    End If
                Catch ex As Exception
                    vPhoneNo = ""
                End Try
                vNewCallerID.vPhoneTime = Date.Now
                vNewCallerID.vPhoneNo = vPhoneNo.Insert(3, "-").Insert(7, "-")
                vNewCallerID.vPhoneName = ""
            End If
        Catch exOuter As Exception
            vNewCallerID = New callerIDLog
        End Try
        Return vNewCallerID
    End Function


    ''' <summary>
    ''' Returns the 10 characters after "NMBR=" without filtering out non-digits, so the result can
    ''' contain dashes or spaces; failures give "".
    ''' </summary>
    Public Shared Function getCallerIDPhone(ByVal initPortData As String) As String
        Dim vPhonePosition As Integer = -1
        Dim vResultStr As String = ""
        Try
            vPhonePosition = InStr(initPortData, "NMBR=")
            vResultStr = Mid(initPortData, vPhonePosition + 5, 10)
        Catch ex As Exception
            vResultStr = ""
        End Try
        Try
            ' If the first 10 characters are not numeric, the text is cut after the first "NMBR="
            ' and the next occurrence is read, the same retry used in getCallerData.
            If Not IsNumeric(vResultStr) Then
                vPhonePosition = InStr(initPortData, "NMBR=")
                initPortData = Right(initPortData, Len(initPortData) - vPhonePosition - 5 + 1)
                vPhonePosition = InStr(initPortData, "NMBR=")
                vResultStr = Mid(initPortData, vPhonePosition + 5, 10)
            End If
        Catch ex As Exception
            vResultStr = ""
        End Try
        Return vResultStr
    End Function

    ''' <summary>
    ''' Builds a kitchen display record for a bumped order from explicit values, with a new "k" id
    ''' and the current time as its last update.
    ''' </summary>
    Public Shared Function buildKitchenDisplayTran(ByVal initOrderID As String, ByVal initInvoiceNo As Double, ByVal initCheckInTime As DateTime, ByVal initBumpTime As DateTime, ByVal initPrinterName As String, ByVal initTerminalNo As Integer, ByVal initEmployeeID As String, ByVal initOrderType As String) As kitchenDisplayTran
        Dim vNewKitchenDisplayTran As New kitchenDisplayTran
        With vNewKitchenDisplayTran
            .vID = buildNewID("k", "")
            .vCheckInTime = initCheckInTime
            .vOrderID = initOrderID
            .vOrderInvoiceNo = initInvoiceNo
            .vBumpTime = initBumpTime
            ' vNMinutes is the number of whole minutes from check-in to bump; it is negative when
            ' the bump time is earlier than the check-in.
            .vNMinutes = DateDiff(DateInterval.Minute, .vCheckInTime, initBumpTime)
            .vPrinterName = initPrinterName
            .vTerminalNo = initTerminalNo
            .vEmployeeID = initEmployeeID
            .vLastUpdateTime = Date.Now
            .vOrderType = initOrderType
        End With
        Return vNewKitchenDisplayTran
    End Function
    ''' <summary>
    ''' Same record as the other overload, but the check-in time, invoice number and order type are
    ''' read from initOrder; the order id still comes from initOrderID, not from the order.
    ''' </summary>
    Public Shared Function buildKitchenDisplayTran(ByVal initOrderID As String, ByVal initOrder As order, ByVal initBumpTime As DateTime, ByVal initPrinterName As String, ByVal initTerminalNo As Integer, ByVal initEmployeeID As String) As kitchenDisplayTran
        Dim vNewKitchenDisplayTran As New kitchenDisplayTran
        With vNewKitchenDisplayTran
            .vID = buildNewID("k", "")
            .vCheckInTime = initOrder.vCheckInTime
            .vOrderID = initOrderID
            .vOrderInvoiceNo = initOrder.vInvoiceNo
            .vBumpTime = initBumpTime
            .vNMinutes = DateDiff(DateInterval.Minute, .vCheckInTime, initBumpTime)
            .vPrinterName = initPrinterName
            .vTerminalNo = initTerminalNo
            .vEmployeeID = initEmployeeID
            .vLastUpdateTime = Date.Now
            .vOrderType = initOrder.vOrderType
        End With
        Return vNewKitchenDisplayTran
    End Function

End Class

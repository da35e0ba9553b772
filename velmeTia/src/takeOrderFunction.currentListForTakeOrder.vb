' Builds the item lists a take-order screen shows from the shared menu collections: cooking styles
' for a dish, food-type groups followed by their dishes and auto items, and accessories and
' requests by food type. It also edits an order in place by merging a repeated dish or sub dish
' into an existing line, grouping dishes under a new category ID and folding one category line
' into the next. Lookups that find nothing return a new blank object, and food types with no names
' get two empty names added. getCurrentListFoodTypeForTakeOrderBy writes the shared
' menuAuotSubDish when the restaurant auto-sub-dish flag is off, and
' getCurrentListMenuDishForTakeOrderBy later reads that value, so their call order matters.
Imports velmeTia.posLinkCommand
Imports velmeTia.posLinkView
Imports velmeTia.posLinkOrder
Partial Public Class takeOrderFunction

    ''' <summary>
    ''' There are three routes. A dish with more than one ingredient takes, for each ingredient, the
    ''' first cooking style whose item ID equals the ingredient's vSubDishID, provided
    ''' isAllowToAddCookingStyleActionList allows it for the action. If that finds nothing, or the
    ''' dish has fewer ingredients, the styles come from the dish's cooking-style food type. If that
    ''' food type is blank, the result is every allowed style when vShowAllSubItemWhenNoItemFound is
    ''' set, and an empty list otherwise.
    ''' </summary>
    Public Shared Function getCurrentListCookingStyleForTakeOrderBy(ByVal initMenuDish As menuDish, ByVal initIntCookingStyleAction As Integer) As List(Of Object)
        Dim vListCookingStyle As New List(Of Object)
        Dim vSelectCookingStyleFoodTypeID As String = ""
        vListCookingStyle.Clear()

        If initMenuDish.vIngredient.Count > 1 Then
            For Each loopItem In initMenuDish.vIngredient
                For Idx = 0 To menuCookingStyle.Count - 1
                    If loopItem.vSubDishID = menuCookingStyle(Idx).vItemID Then
                        If isAllowToAddCookingStyleActionList(menuCookingStyle(Idx).vXmlData, initIntCookingStyleAction) = False Then
                            ' This leaves only the inner loop, so a disallowed match ends the
                            ' search for that ingredient and later styles with the same item ID
                            ' are not tried.
                            Exit For
                        End If

                        vListCookingStyle.Add(menuCookingStyle(Idx))
                        Exit For
                    End If
                Next
            Next
            ' For example, two ingredients with no allowed match and vCookingStyleFt "FT1" fall
            ' through to the food-type lookup below, while a blank vCookingStyleFt jumps to the
            ' show-all branch.
            If vListCookingStyle.Count = 0 Then
                If initMenuDish.vCookingStyleFt.Trim = "" Then
                    GoTo GetReqIngredientFoodTypeID
                End If
            Else
                GoTo GetListItemAfter
            End If
        Else
            If initMenuDish.vCookingStyleFt.Trim = "" Then
                GoTo GetReqIngredientFoodTypeID
            End If
        End If
        ' The food type for this action wins, and an empty answer falls back to the dish's general
        ' cooking-style food type.
        vSelectCookingStyleFoodTypeID = initMenuDish.getCookingStyleFt(initIntCookingStyleAction)
        If vSelectCookingStyleFoodTypeID = "" Then
            vSelectCookingStyleFoodTypeID = initMenuDish.vCookingStyleFt
        End If

        For Each loopItem In menuCookingStyle
            If vSelectCookingStyleFoodTypeID = loopItem.vFoodTypeID Then
                If isAllowToAddCookingStyleActionList(loopItem.vXmlData, initIntCookingStyleAction) = True Then
                    vListCookingStyle.Add(loopItem)
                End If
            End If
        Next
        GoTo GetListItemAfter

GetReqIngredientFoodTypeID:
        If restaurant.vShowAllSubItemWhenNoItemFound Then
            For idxCS = 0 To menuCookingStyle.Count - 1
                If isAllowToAddCookingStyleActionList(menuCookingStyle(idxCS).vXmlData, initIntCookingStyleAction) = True Then
                    vListCookingStyle.Add(menuCookingStyle(idxCS))
                End If
            Next
        End If

GetListItemAfter:
        ' A failing sort is swallowed, so the list is returned in collection order instead of
        ' raising.
        Try
            vListCookingStyle = sortMenuItem(vListCookingStyle)
        Catch ex As Exception

        End Try
        Return vListCookingStyle

    End Function
    ''' <summary>
    ''' The returned list holds the sub food types whose group is initFoodTypeID and whose
    ''' getIsActive() returns False, followed by the active dishes of that food type, each part
    ''' sorted separately. The auto sub dishes and auto dish food types of the matching food type
    ''' are gathered into a third list, and the restaurant flag decides where that list goes.
    ''' </summary>
    Public Shared Function getCurrentListFoodTypeForTakeOrderBy(ByVal initFoodTypeID As String, ByVal initisByPosition As Boolean, _
                                                                  ByRef initListAutoItem As List(Of Object)) As List(Of Object)
        Dim vResult As List(Of Object)
        ' This is the same list object as the caller's, so the Clear and Adds below change the
        ' caller's list directly.
        vResult = initListAutoItem
        Dim vListMenuFoodType As New List(Of Object)
        Dim vListItem As New List(Of Object)
        Dim vCurrentFoodType As New menuFoodType
        vListMenuFoodType.Clear()

        For Each loopFT In menuAllDishFoodTypeID
            If initFoodTypeID = loopFT.vFoodTypeGroup And loopFT.getIsActive() = False Then
                vListMenuFoodType.Add(loopFT)
            End If
            ' If no food type has this ID, vCurrentFoodType remains the new menuFoodType created
            ' above, and the auto items come from that object's lists.
            If initFoodTypeID = loopFT.vFoodTypeID Then
                vCurrentFoodType = loopFT
            End If

        Next
        'sort menu item
        Try
            ' initisByPosition selects sortMenuItem; otherwise CMyItemSort(1) sorts in place.
            ' Errors in either are swallowed and the order is left as collected.
            If initisByPosition = True Then
                vListMenuFoodType = sortMenuItem(vListMenuFoodType)
            Else
                vListMenuFoodType.Sort(New CMyItemSort(1))
            End If
        Catch ex As Exception

        End Try

        For Idx = 0 To menu.Count - 1
            If menu(Idx).vFoodTypeID = initFoodTypeID And Not menu(Idx).vInActive Then
                vListItem.Add(menu(Idx))
            End If
        Next
        'sort menu item
        Try
            If initisByPosition = True Then
                vListItem = sortMenuItem(vListItem)
            Else
                vListItem.Sort(New CMyItemSort(1))
            End If
        Catch ex As Exception

        End Try

        ' The dishes are appended after the food-type entries, so groups always come before
        ' dishes.
        For Each loopItem As menuDish In vListItem
            vListMenuFoodType.Add(loopItem)
        Next


        vResult.Clear()
        ' Auto sub dishes go in before auto dish food types, but the sort below reorders the
        ' combined list.
        For Each item In vCurrentFoodType.vAutoMenuSubDish
            vResult.Add(item)
        Next
        For Each item In vCurrentFoodType.vAutoMenuDishFoodType
            vResult.Add(item)
        Next
        'sort menu auto item
        Try
            If initisByPosition = True Then
                vResult = sortMenuItem(vResult)
            Else
                vResult.Sort(New CMyItemSort(1))
            End If
        Catch ex As Exception

        End Try
        ' With the flag on, the sorted auto list goes back only through the ByRef parameter. With
        ' it off, the list is stored in the shared menuAuotSubDish and inserted in order at the
        ' front; for example, auto items A, B and the list G1, D1 give A, B, G1, D1.
        If restaurant.visUseAutoSubDishFollowByOrderDishDisplayScreen Then
            initListAutoItem = vResult
        Else
            menuAuotSubDish = vResult
            Dim idx As Integer = 0
            For Each loopItem In menuAuotSubDish
                vListMenuFoodType.Insert(idx, loopItem)
                idx += 1
            Next
        End If

        Return vListMenuFoodType
    End Function
    ''' <summary>
    ''' This builds the same groups-then-dishes list as getCurrentListFoodTypeForTakeOrderBy, and
    ''' the flag comes from a parameter instead of the restaurant setting. The auto list is cleared
    ''' and refilled in the caller's list object, but a result returned by sortMenuItem is not
    ''' assigned back to initListAutoItem, and menuAuotSubDish is never written.
    ''' </summary>
    Public Shared Function getCurrentListMenuDishForTakeOrderBy(ByVal initFoodTypeID As String, ByVal initisByPosition As Boolean, _
                                                                ByRef initListAutoItem As List(Of Object), ByVal initIsUseAutoSubDishFollowByOrderDishDisplayScreen As Boolean) As List(Of Object)
        Dim vResult As List(Of Object)
        vResult = initListAutoItem
        Dim vListMenuFoodType As New List(Of Object)
        Dim vListItem As New List(Of Object)
        Dim vCurrentFoodType As New menuFoodType
        vListMenuFoodType.Clear()

        For Each loopFT In menuAllDishFoodTypeID
            If initFoodTypeID = loopFT.vFoodTypeGroup And loopFT.getIsActive() = False Then
                vListMenuFoodType.Add(loopFT)
            End If
            If initFoodTypeID = loopFT.vFoodTypeID Then
                vCurrentFoodType = loopFT
            End If

        Next
        'sort menu item
        Try
            If initisByPosition = True Then
                vListMenuFoodType = sortMenuItem(vListMenuFoodType)
            Else
                vListMenuFoodType.Sort(New CMyItemSort(1))
            End If
        Catch ex As Exception

        End Try

        For Idx = 0 To menu.Count - 1
            If menu(Idx).vFoodTypeID = initFoodTypeID And Not menu(Idx).vInActive Then
                vListItem.Add(menu(Idx))
            End If
        Next
        'sort menu item
        Try
            If initisByPosition = True Then
                vListItem = sortMenuItem(vListItem)
            Else
                vListItem.Sort(New CMyItemSort(1))
            End If
        Catch ex As Exception

        End Try

        For Each loopItem As menuDish In vListItem
            vListMenuFoodType.Add(loopItem)
        Next


        vResult.Clear()
        For Each item In vCurrentFoodType.vAutoMenuSubDish
            vResult.Add(item)
        Next
        For Each item In vCurrentFoodType.vAutoMenuDishFoodType
            vResult.Add(item)
        Next
        'sort menu auto item
        Try
            If initisByPosition = True Then
                vResult = sortMenuItem(vResult)
            Else
                vResult.Sort(New CMyItemSort(1))
            End If
        Catch ex As Exception

        End Try

        ' What gets prepended is the shared menuAuotSubDish from an earlier
        ' getCurrentListFoodTypeForTakeOrderBy call, not the auto items gathered just above.
        If initIsUseAutoSubDishFollowByOrderDishDisplayScreen = False Then
            'auto subdish/auto dishfoodtype
            Dim idx As Integer = 0
            For Each loopItem In menuAuotSubDish
                vListMenuFoodType.Insert(idx, loopItem)
                idx += 1
            Next
        End If


        Return vListMenuFoodType
    End Function
    ''' <summary>
    ''' Merges into the first sub dish with the same item ID, size and cooking-style action. It
    ''' returns that line's ID, or "" when nothing matches, which tells the caller to add a new
    ''' line.
    ''' </summary>
    Public Shared Function addToSameSubDishToTheOrder(ByVal initOrderDish As orderDish, ByVal initOrderSubDish As orderSubDish, ByVal initUserID As String) As String
        Dim vOrderSubDishID As String = ""
        For Idx = 0 To initOrderDish.vSubDish.Count - 1
            With initOrderDish.vSubDish(Idx)
                If .vItemID = initOrderSubDish.vItemID And .vSize = initOrderSubDish.vSize And .vCookingStyleAction = initOrderSubDish.vCookingStyleAction Then
                    ' A line already sent becomes "Modify", and vLastQuantity keeps the quantity
                    ' as it was before the merge.
                    If .vStatus = "Sent" Then
                        .vStatus = "Modify"
                        .vLastQuantity = .vQuantity
                    End If
                    ' The price is rescaled by unit price before the quantity changes, because it
                    ' relies on the old quantity. For example, price 6 at quantity 2 plus 1 more
                    ' gives 6 / 2 * 3 = 9.
                    .vPrice = .vPrice / .vQuantity * (.vQuantity + initOrderSubDish.vQuantity)
                    .vQuantity = .vQuantity + initOrderSubDish.vQuantity
                    .vIsCurrentSelect = True
                    vOrderSubDishID = .vOrderSubDishID
                    Exit For
                End If
            End With
        Next

        Return vOrderSubDishID
    End Function
    ''' <summary>
    ''' initSelectDishID may be a dish ID or a sub dish ID, and a sub dish match selects its parent
    ''' dish. A fresh ID from buildNewID("d", "") is given to the selected dish and then to the
    ''' dishes above it, walking upward while they are blank or share the selected dish's old
    ''' category. arrangeByCategoryForDish then reorders the order.
    ''' </summary>
    Public Shared Sub directEndCategory(ByRef initOrder As order, ByVal initSelectDishID As String)
        Dim vNewID As String = buildNewID("d", "")
        Dim vSelectIdx As Integer = -1
        For Idx = 0 To initOrder.vDish.Count - 1
            If initOrder.vDish(Idx).vOrderDishID = initSelectDishID Then
                vSelectIdx = Idx
                Exit For
            Else
                For IdxS = 0 To initOrder.vDish(Idx).vSubDish.Count - 1
                    If initOrder.vDish(Idx).vSubDish(IdxS).vOrderSubDishID = initSelectDishID Then
                        vSelectIdx = Idx
                        Exit For
                    End If
                Next
            End If
        Next
        Dim vDecCategory As String = ""
        If vSelectIdx > -1 Then
            ' Example: categories "", c1, c1, c2 with index 2 selected. Index 2 saves c1 and takes
            ' the new ID, index 1 matches c1 and takes it, and blank index 0 takes it too, giving
            ' new, new, new, c2. A blank dish always takes the new ID and never stops the walk.
            For idx = vSelectIdx To 0 Step -1
                If initOrder.vDish(idx).vCategory = "" Then
                    initOrder.vDish(idx).vCategory = vNewID
                Else
                    If idx >= 0 And initOrder.vDish.Count - 1 >= idx Then
                        If vSelectIdx = idx Then
                            vDecCategory = initOrder.vDish(idx).vCategory
                            initOrder.vDish(idx).vCategory = vNewID
                        Else
                            If initOrder.vDish(idx).vCategory = vDecCategory Then
                                initOrder.vDish(idx).vCategory = vNewID
                            Else
                                Exit For
                            End If
                        End If
                    Else
                        If idx = 0 And vSelectIdx = 0 Then
                            initOrder.vDish(idx).vCategory = vNewID
                            Exit For
                        Else
                            Exit For
                        End If
                    End If
                End If
            Next
        End If
        ' This runs even when no dish matched, and in that case no category changes.
        arrangeByCategoryForDish(initOrder)
    End Sub
    ''' <summary>
    ''' Scanning from the end, the first member found is the highest-indexed one. Every dish in the
    ''' category takes the category of the dish just after that member, or "" if it is the last
    ''' dish, so the group merges into the following group. For example, c1, c1, c2 with c1 deleted
    ''' gives c2, c2, c2. That member becomes the only current selection. An empty ID does nothing,
    ''' not even the rearrange.
    ''' </summary>
    Public Shared Sub deleteDishCategoryLine(ByRef initOrder As order, ByVal initCategoryLineID As String)

        If initCategoryLineID <> "" Then
            Dim vNewCategory As String = ""
            Dim vCountCategory As Integer = 0
            Dim vSelectIndex As Integer = -1
            For idx = initOrder.vDish.Count - 1 To 0 Step -1
                If initCategoryLineID = initOrder.vDish(idx).vCategory Then
                    vCountCategory += 1
                    If vCountCategory = 1 Then
                        vSelectIndex = idx
                        If initOrder.vDish.Count - 1 >= idx + 1 Then
                            vNewCategory = initOrder.vDish(idx + 1).vCategory
                        Else
                            vNewCategory = ""
                        End If
                    End If
                    initOrder.vDish(idx).vCategory = vNewCategory
                End If
            Next

            If vSelectIndex > -1 Then
                initOrder.clearCurrentSelect()
                initOrder.vDish(vSelectIndex).vIsCurrentSelect = True
            End If
            arrangeByCategoryForDish(initOrder)
        End If

    End Sub

    ''' <summary>
    ''' Reads numOfSubDish under the "size" &amp; initSize tag and then under the tag for the sub
    ''' dish type. An unlisted type reads numOfSubDish directly under the size tag. It returns -1
    ''' when the tag is empty or parsing throws.
    ''' </summary>
    Public Shared Function getNumOfSubDishBySizeForMenuDish(ByVal initXml As String, ByVal initSize As Integer, ByVal initSubDishType As Integer) As Integer
        Dim vResult As Integer = -1
        Try
            Dim vxml As String = getSingleTagXml(initXml, "CommandLine")
            vxml = getSingleTagXml(initXml, "size" & initSize)
            Select Case initSubDishType
                Case subDishType.Accessory
                    vxml = getSingleTagXml(vxml, "with")
                Case subDishType.CookingStyle
                    vxml = getSingleTagXml(vxml, "cookingStyle")
                Case subDishType.Request
                    vxml = getSingleTagXml(vxml, "request")
            End Select
            vxml = getSingleTagXml(vxml, "numOfSubDish")
            If vxml <> "" Then
                ' Val takes the leading number and the result is converted to Integer, so
                ' non-numeric text gives 0, not -1.
                vResult = Val(vxml)
            End If
        Catch ex As Exception

        End Try

        Return vResult
    End Function
    ''' <summary>
    ''' Takes the first food type with this ID, or a new blank one. When the name list is empty, two
    ''' empty names are added to whichever object is returned, including a matched shared entry, so
    ''' callers can index names 0 and 1.
    ''' </summary>
    Public Shared Function getMenuDishFoodTypeByID(ByVal initFoodTypeID As String) As menuFoodType
        Dim vResult As New menuFoodType
        For Each item In menuAllDishFoodTypeID
            If item.vFoodTypeID = initFoodTypeID Then
                vResult = item
                Exit For
            End If
        Next
        If vResult.vFoodTypeName.Count = 0 Then
            vResult.vFoodTypeName.Add("")
            vResult.vFoodTypeName.Add("")
        End If
        Return vResult
    End Function
    ''' <summary>
    ''' With no login match, this returns a new userInfo whose vLoginID and vID are set to "".
    ''' getInputUserByID below returns a bare new userInfo without setting them.
    ''' </summary>
    Public Shared Function getInputUser(ByVal initLoginID As String) As userInfo
        For Each item In groupUser
            If item.vLoginID = initLoginID Then
                Return item
            End If
        Next
        Dim vResult = New userInfo
        vResult.vLoginID = ""
        vResult.vID = ""
        Return vResult
    End Function
    Public Shared Function getInputUserByID(ByVal initID As String) As userInfo
        For Each item In groupUser
            If item.vID = initID Then
                Return item
            End If
        Next
        Return New userInfo
    End Function
    ''' <summary>
    ''' Only "Void" and "Paid" count as closed; every other status leaves the default False.
    ''' </summary>
    Public Shared Function isClosedOrder(ByVal initOrder As order) As Boolean
        Dim vResult As Boolean
        If initOrder.vOrderStatus = "Void" Or initOrder.vOrderStatus = "Paid" Then
            vResult = True
        End If
        Return vResult
    End Function
    ''' <summary>
    ''' Scale items never ask for a quantity. Otherwise the answer is True when the dish quantity
    ''' exceeds 1 and the accessory count plus one is still below it. For example, quantity 3 with
    ''' count 1 gives 2 &lt; 3 (True), and count 2 gives 3 &lt; 3 (False).
    ''' </summary>
    Public Shared Function isNeedQuantityForAccessory(ByVal initOrderDish As orderDish) As Boolean
        Dim vResult As Boolean
        Dim vCount As Double = initOrderDish.getAccessoryQuantityCount()
        If initOrderDish.isScaleItem() Then
            vResult = False
        Else
            If initOrderDish.vQuantity > 1 And vCount + 1 < initOrderDish.vQuantity Then
                vResult = True
            End If
        End If

        Return vResult
    End Function
    ''' <summary>
    ''' This uses the same rule as the accessory check, counted with getCookingStyleQuantityCount.
    ''' </summary>
    Public Shared Function isNeedQuantityForCookingStyle(ByVal initOrderDish As orderDish) As Boolean
        Dim vResult As Boolean
        Dim vCount As Double = initOrderDish.getCookingStyleQuantityCount()
        If initOrderDish.isScaleItem() Then
            vResult = False
        Else
            If initOrderDish.vQuantity > 1 And vCount + 1 < initOrderDish.vQuantity Then
                vResult = True
            End If
        End If

        Return vResult
    End Function
    ''' <summary>
    ''' The default is 5 when no dish has this ID or the first matching dish stores -1.
    ''' </summary>
    Public Shared Function getDefaultAccessorySizeforDish(ByVal initID As String) As Integer
        Dim vDefaultAccessorySize As Integer = 5
        For Idx = 0 To menu.Count - 1
            If menu(Idx).vItemID = initID Then
                vDefaultAccessorySize = menu(Idx).vDefaultAccessorySize
                If vDefaultAccessorySize = -1 Then
                    vDefaultAccessorySize = 5
                End If
                Return vDefaultAccessorySize
            End If
        Next
        Return vDefaultAccessorySize
    End Function
    ''' <summary>
    ''' Counts the sizes whose vSizeShow tag reads 1. Exactly one gives that size, none gives
    ''' SizeStandard, and more than one gives -1, so the order of the checks does not change the
    ''' result.
    ''' </summary>
    Public Shared Function getSelectPopAcessorySize(ByVal initSuhDish As velmeTia.menuSubDish) As Integer
        Dim vResult As Integer = 0
        Dim vSize As Integer = -1

        With initSuhDish
            If Val(getSingleTagXml(initSuhDish.vSizeShow, subDishSize.Size2)) = 1 Then
                vResult = vResult + 1
                vSize = 2
            End If
            If Val(getSingleTagXml(.vSizeShow, subDishSize.Size1)) = 1 Then
                vResult = vResult + 1
                vSize = 1
            End If
            If Val(getSingleTagXml(.vSizeShow, subDishSize.Size0)) = 1 Then
                vResult = vResult + 1
                vSize = 0
            End If
            If Val(getSingleTagXml(.vSizeShow, subDishSize.Size3)) = 1 Then
                vResult = vResult + 1
                vSize = 3
            End If
            If Val(getSingleTagXml(.vSizeShow, subDishSize.Size4)) = 1 Then
                vResult = vResult + 1
                vSize = 4
            End If
            If Val(getSingleTagXml(.vSizeShow, subDishSize.Size10)) = 1 Then
                vResult = vResult + 1
                vSize = 10
            End If

            If Val(getSingleTagXml(.vSizeShow, subDishSize.Size6)) = 1 Then
                vResult = vResult + 1
                vSize = 6
            End If
            If Val(getSingleTagXml(.vSizeShow, subDishSize.Size7)) = 1 Then
                vResult = vResult + 1
                vSize = 7
            End If
            If Val(getSingleTagXml(.vSizeShow, subDishSize.Size8)) = 1 Then
                vResult = vResult + 1
                vSize = 8
            End If
            If Val(getSingleTagXml(.vSizeShow, subDishSize.Size9)) = 1 Then
                vResult = vResult + 1
                vSize = 9
            End If
            If vResult = 0 Then
                vSize = subDishSize.SizeStandard
            End If
            If vResult > 1 Then
                vSize = -1
            End If

        End With
        Return vSize
    End Function
    ''' <summary>
    ''' Adds one to the first dish with the same item ID and size, returning its ID or "" when none
    ''' match. A sent line keeps its old quantity in vLastQuantity and becomes "ChangeQt".
    ''' </summary>
    Public Shared Function addToSameDishToTheOrder(ByVal initOrder As order, ByVal initOrderDish As velmeTia.orderDish, ByVal initUserID As String) As String
        Dim vOrderDishID As String = ""
        For Idx = 0 To initOrder.vDish.Count - 1
            With initOrder.vDish(Idx)
                If .vItemID = initOrderDish.vItemID And .vSize = initOrderDish.vSize Then
                    ' Example: price 10 at quantity 2 becomes 10 / 2 * 3 = 15, because it is
                    ' computed before the quantity changes.
                    .vPrice = .vPrice / .vQuantity * (.vQuantity + 1)
                    If .vStatus = "Sent" Then
                        .vLastQuantity = .vQuantity
                        .vStatus = "ChangeQt"
                    End If
                    .vQuantity = .vQuantity + 1
                    .vIsDisplaySelect = True
                    ' This also holds for a line that was already "ChangeQt" before this call, so
                    ' changeQtForDeleteDish runs for those lines as well.
                    If .vStatus = "ChangeQt" Then
                        changeQtForDeleteDish(initOrder, initOrder.vDish(Idx), initUserID)
                    End If
                    vOrderDishID = .vOrderDishID
                    Exit For
                End If
            End With
        Next
        Return vOrderDishID
    End Function
    ''' <summary>
    ''' Searches the accessory, then cooking-style, then request food types, and the first hit wins.
    ''' It falls back to a blank food type, padded with two empty names as in
    ''' getMenuDishFoodTypeByID.
    ''' </summary>
    Public Shared Function getMenuSubDishFoodTypeID(ByVal initSubFtID As String) As menuFoodType
        Dim vResult As New menuFoodType
        For Each item In menuAccessoryFoodType
            If item.vFoodTypeID = initSubFtID Then
                vResult = item
                GoTo exitFunction
            End If
        Next
        For Each item In menuCookingStyleFoodType
            If item.vFoodTypeID = initSubFtID Then
                vResult = item
                GoTo exitFunction
            End If
        Next
        For Each item In menuRequestFoodType
            If item.vFoodTypeID = initSubFtID Then
                vResult = item
                GoTo exitFunction
            End If
        Next
exitFunction:
        If vResult.vFoodTypeName.Count = 0 Then
            vResult.vFoodTypeName.Add("")
            vResult.vFoodTypeName.Add("")
        End If
        Return vResult
    End Function
    ''' <summary>
    ''' Only accessory food types are searched; with no match the result is "".
    ''' </summary>
    Public Shared Function getLinkFoodTypeID(ByVal initFoodTypeID As String) As String
        Dim vResult As String = ""
        For Each item In menuAccessoryFoodType
            If item.vFoodTypeID = initFoodTypeID Then
                vResult = item.vLinkFoodTypeID
                Exit For
            End If
        Next
        Return vResult
    End Function
    Public Shared Function getAccessoryMenuFoodTypeBy(ByVal initFoodTypeID As String) As menuFoodType
        Dim vResult As New menuFoodType
        For Each loopItem In menuAccessoryFoodType
            ' Both IDs are trimmed, so surrounding spaces on either side do not prevent a match.
            If loopItem.vFoodTypeID.Trim = initFoodTypeID.Trim Then
                vResult = loopItem
                GoTo exitFunction
            End If
        Next
exitFunction:
        If vResult.vFoodTypeName.Count = 0 Then
            vResult.vFoodTypeName.Add("")
            vResult.vFoodTypeName.Add("")
        End If

        Return vResult
    End Function
    ''' <summary>
    ''' Returns the active accessories of the food type, sorted by sortMenuItem; if sorting throws,
    ''' they stay in collection order.
    ''' </summary>
    Public Shared Function getAccessoryByFoodType(ByVal initAccessoryFoodTypeID As String) As List(Of Object)
        Dim vListItem As New List(Of Object)
        For Each item In menuAccessory
            If item.vFoodTypeID = initAccessoryFoodTypeID AndAlso item.vInActive = False Then
                vListItem.Add(item)
            End If
        Next

        'sort menu item
        Try
            vListItem = sortMenuItem(vListItem)
        Catch ex As Exception

        End Try

        Return vListItem
    End Function
    ''' <summary>
    ''' Uses the same rule as getAccessoryByFoodType, applied to the request collection.
    ''' </summary>
    Public Shared Function getRequestByFoodType(ByVal initRequestFoodTypeID As String) As List(Of Object)
        Dim vListItem As New List(Of Object)
        For Each item In menuRequest
            If item.vFoodTypeID = initRequestFoodTypeID AndAlso item.vInActive = False Then
                vListItem.Add(item)
            End If
        Next

        'sort menu item
        Try
            vListItem = sortMenuItem(vListItem)
        Catch ex As Exception

        End Try

        Return vListItem
    End Function

End Class

' Keeps group-based "buy N, get one off" discounts on an order up to date, and supplies lookup
' helpers for dish names, order status labels and dine-in tables. The refresh methods collect each
' group discount code that still has untagged dishes and pass it to
' getGroupDiscAmountOrPercentage. When that call reports the group applies, the group goes to a
' method that tags its dishes and adds a discount sub-dish. removeAllBuyNQtyGetNOffByGroup strips
' those sub-dishes and sets the order's cancel flag, after which the group refresh and
' setDishDiscountForBuyNGetNOffDisc exit early. The table helpers read the shared allDineTable,
' allDineInTableSection and menu lists, and pull names out of back-to-back <Table> XML blocks.
Partial Public Class takeOrderFunction

    ''' <summary>
    ''' Clears the pairing ID from every dish that carries a group code. Every sub-dish with a group
    ''' code is moved into initOrder.vDeletedSubDish, so the removal still leaves a record.
    ''' </summary>
    Public Shared Sub removeAllBuyNQtyGetNOffByGroup(ByRef initOrder As order)

        If initOrder.getIsSplitDishOrder = True Then Exit Sub

        If initOrder.getIsSplitDishOrder = True Then Exit Sub

        Try

            'remove all buy n get n off by group
            Dim vDeletedSubDish As New orderSubDish

            For Each vDish As orderDish In initOrder.vDish

                If vDish.getGroupDisc <> "" Then

                    vDish.setBuyNGetNOffID("")

                    ' Walks backwards because RemoveAt shifts later items down; going forwards
                    ' would skip the item after each removal.
                    For j As Integer = vDish.vSubDish.Count - 1 To 0 Step -1

                        'remove the bug because vDish.vSubDish.RemoveAt(j) will remove index automatically after remove
                        If vDish.vSubDish.Item(j).getGroupDisc() <> "" Then

                            vDish.vSubDish.Item(j).setBuyNGetNOffID("")

                            ' The same sub-dish object is marked Deleted, tagged in its comment as
                            ' removed by the system and kept on the order's deleted list before it
                            ' leaves the dish.
                            vDeletedSubDish = vDish.vSubDish.Item(j)
                            vDeletedSubDish.vStatus = "Deleted"
                            vDeletedSubDish.vComment = vDeletedSubDish.vComment & "<deletedDish>BuyNGetNOff</deletedDish><deletedByID>System</deletedByID>"

                            initOrder.vDeletedSubDish.Add(vDeletedSubDish)

                            vDish.vSubDish.RemoveAt(j)

                        End If

                    Next j

                End If

            Next vDish

        Catch ex As Exception

        End Try

        ' Runs even if the loop threw. Once set, refreshBuyNGetNOffByGroup and
        ' setDishDiscountForBuyNGetNOffDisc return immediately, so no group discount is
        ' re-applied.
        initOrder.setIsCancelGroupDiscount(True)

    End Sub

    ''' <summary>
    ''' Reapplies group discounts for codes that still have untagged dishes. It does nothing on
    ''' split-dish orders or after group discounts were cancelled.
    ''' </summary>
    Public Shared Sub refreshBuyNGetNOffByGroup(ByRef initOrder As order, ByVal initIsUseCurrentTimeForItemDiscountSchedule As Boolean)

        If initOrder.getIsSplitDishOrder Then Exit Sub

        If initOrder.getIsCancelGroupDiscount = True Then Exit Sub

        Dim vGroupDiscAry As New List(Of String)
        Dim vHaveGroupDiscPercentage As Boolean = False
        Dim vHaveGroupDishAppliedGroupDiscount As Boolean = False

        For Each vDish As orderDish In initOrder.vDish
            ' Dishes already carrying a BuyNGetNOffID are skipped, so only unpaired dishes can
            ' start a new pass. Each code is listed once even if several dishes share it.
            If vDish.getBuyNGetNOffID = "" And vDish.getGroupDisc <> "" Then
                If vGroupDiscAry.Contains(vDish.getGroupDisc()) = False Then
                    vGroupDiscAry.Add(vDish.getGroupDisc())
                End If
            End If
        Next vDish

        If vGroupDiscAry.Count > 0 Then
            For Each vGroupDisc As String In vGroupDiscAry
                ' Both flags are reset before each call so one group's result cannot carry into
                ' the next. The text code is turned into a number with CInt(Val(...)), so "12"
                ' becomes 12.
                vHaveGroupDiscPercentage = False
                vHaveGroupDishAppliedGroupDiscount = False
                getGroupDiscAmountOrPercentage(initOrder, CInt(Val(vGroupDisc)), vHaveGroupDiscPercentage, vHaveGroupDishAppliedGroupDiscount, initIsUseCurrentTimeForItemDiscountSchedule)

                ' Only groups for which the flag came back True get their dishes tagged and
                ' discounted.
                If vHaveGroupDishAppliedGroupDiscount = True Then
                    setDishDiscountForBuyNGetNOffDiscByGroup(initOrder, CInt(Val(vGroupDisc)))
                End If
            Next
        End If

    End Sub

    ''' <summary>
    ''' Same collection and check as refreshBuyNGetNOffByGroup, but without its own split or cancel
    ''' checks. Those checks are made inside setDishDiscountForBuyNGetNOffDisc instead.
    ''' </summary>
    Public Shared Sub refreshBuyNGetNOff(ByRef initOrder As order, ByVal initIsUseCurrentTimeForItemDiscountSchedule As Boolean)

        Dim vGroupDiscAry As New List(Of String)
        Dim vHaveGroupDiscPercentage As Boolean = False
        Dim vHaveGroupDishAppliedGroupDiscount As Boolean = False

        For Each vDish As orderDish In initOrder.vDish
            If vDish.getBuyNGetNOffID = "" And vDish.getGroupDisc <> "" Then
                If vGroupDiscAry.Contains(vDish.getGroupDisc()) = False Then
                    vGroupDiscAry.Add(vDish.getGroupDisc())
                End If
            End If
        Next vDish

        If vGroupDiscAry.Count > 0 Then
            For Each vGroupDisc As String In vGroupDiscAry
                vHaveGroupDiscPercentage = False
                vHaveGroupDishAppliedGroupDiscount = False
                getGroupDiscAmountOrPercentage(initOrder, CInt(Val(vGroupDisc)), vHaveGroupDiscPercentage, vHaveGroupDishAppliedGroupDiscount, initIsUseCurrentTimeForItemDiscountSchedule)

                If vHaveGroupDishAppliedGroupDiscount = True Then
                    setDishDiscountForBuyNGetNOffDisc(initOrder, CInt(Val(vGroupDisc)))
                End If
            Next
        End If

    End Sub

    ''' <summary>
    ''' Applies one "buy N, get one off" round for a group. If at least buyNQty untagged dishes of
    ''' the group are on the order, all of them share a new ID and the cheapest gets a discount
    ''' sub-dish.
    ''' </summary>
    Public Shared Sub setDishDiscountForBuyNGetNOffDisc(ByRef initOrder As order, ByVal initGroupDisc As Integer)

        Try
            If initOrder.getIsSplitDishOrder = True Then Exit Sub

            If initOrder.getIsCancelGroupDiscount = True Then Exit Sub

            Dim vGroupDisc As String = ""
            Dim vGroupDiscDish As New List(Of orderDish)
            Dim vBuyNQty As Double = 0
            Dim vGetNOffDisc As String = ""
            Dim vTotalBuyNGroupDiscDishQty As Double = 0
            Dim vTotalBuyNGroupDiscDishPrice As Double = 0
            Dim vShouldGetDiscountDish As New orderDish
            Dim vNewID As String

            ' The group's settings come back as XML text. A missing group, a buyNQty of zero or an
            ' empty getNOffDisc ends the method with no change.
            vGroupDisc = getXmlGroupDisc(initGroupDisc)
            If vGroupDisc = "" Then Exit Sub

            ' buyNQty is rounded to two decimals before the count comparison below.
            vBuyNQty = myMathRound(Val(getSingleTagXml(vGroupDisc, "buyNQty")), 2)

            vGetNOffDisc = getSingleTagXml(vGroupDisc, "getNOffDisc")
            If vBuyNQty = 0 Then Exit Sub
            If vGetNOffDisc = "" Then Exit Sub

            'get suitable dish to give discount
            For Each checkDish As orderDish In initOrder.vDish
                ' Counts dish lines, not their quantities. A single line with quantity 3 adds only
                ' 1 toward buyNQty.
                If checkDish.getGroupDisc() <> "" AndAlso Val(checkDish.getGroupDisc()) = initGroupDisc And checkDish.getBuyNGetNOffID = "" Then
                    vGroupDiscDish.Add(checkDish)
                    vTotalBuyNGroupDiscDishQty += 1
                End If
            Next checkDish
            ' One ID is built per call and shared by every qualifying dish and the discount line,
            ' tying them together as one pairing.
            vNewID = buildNewID("d", "")

            'discount the suitable least price qty
            If vTotalBuyNGroupDiscDishQty >= vBuyNQty Then
                For Each checkDish As orderDish In vGroupDiscDish
                    ' Compares unit price (price divided by quantity, rounded to 2 places). With
                    ' buyNQty 2 and dishes at 8.50 and 6.00 each, the 6.00 dish is chosen. The
                    ' strict "<" keeps the first dish on a tie.
                    If myMathRound(checkDish.vPrice / checkDish.vQuantity, 2) < vTotalBuyNGroupDiscDishPrice Or vTotalBuyNGroupDiscDishPrice = 0 Then
                        vTotalBuyNGroupDiscDishPrice = myMathRound(checkDish.vPrice / checkDish.vQuantity, 2)
                        vShouldGetDiscountDish = checkDish
                    End If
                    ' Every dish in the group is tagged, not just the cheap one, so later
                    ' refreshes skip the whole set.
                    checkDish.setBuyNGetNOffID(vNewID)
                Next checkDish

                ' Guards against the placeholder orderDish created above when no dish was chosen.
                If vShouldGetDiscountDish.vOrderDishID <> "" Then
                    ' The discount line carries the same ID and the dish's group code. Because it
                    ' has a group code, removeAllBuyNQtyGetNOffByGroup will find and remove it.
                    Dim vSubDish As orderSubDish = buildNewDiscountSubDish(vShouldGetDiscountDish, vGetNOffDisc, "", 1, "", False, "")
                    vSubDish.setBuyNGetNOffID(vNewID)
                    vSubDish.setGroupDisc(vShouldGetDiscountDish.getGroupDisc)
                    vShouldGetDiscountDish.vSubDish.Add(vSubDish)
                End If

            End If

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Returns the dish name in language index initLang by searching the menu list in order. IDs
    ''' with "*:" come back unchanged, and IDs with "*wo*" lose their first four characters.
    ''' </summary>
    Public Shared Function getDishName(ByVal initID As String, ByVal initLang As Integer) As String

        If initID.Contains("*:") Then Return initID
        If initID.Contains("*wo*") Then Return initID.Substring(4)

        For i As Integer = 0 To menu.Count - 1
            If menu.Item(i).vItemID = initID Then
                Return menu.Item(i).vDishName.Item(initLang)
            End If
        Next

        ' An ID not found on the menu yields a readable fallback instead of an empty string.
        Return "ID: " & initID

    End Function

    ''' <summary>
    ''' Reorders the order's dishes so each category's dishes sit together, with categories in
    ''' first-seen order. Dishes with an empty category go last, and click times are then restamped.
    ''' </summary>
    Public Shared Sub arrangeByCategoryForDish(ByRef initOrder As order)

        Dim vResultDishNoCategory As New List(Of orderDish)
        Dim vResultDishHasCategory As New List(Of orderDish)
        Dim vQueryDishByCategory As New List(Of orderDish)
        ' Restamped times start an hour back. With vCount starting at 1 and rising by 2, the first
        ' dish gets +3 s and the second +5 s, so click times rise in the new order.
        Dim vCurrentTime As Date = Date.Now.AddMinutes(-60)
        Dim vCount As Integer = 1

        Dim vCategoryAry As New List(Of String)

        For Each vDish As orderDish In initOrder.vDish
            If vCategoryAry.Contains(vDish.vCategory) = False Then vCategoryAry.Add(vDish.vCategory)
        Next

        For Each vCategory As String In vCategoryAry
            For Each vDish As orderDish In initOrder.vDish
                If vCategory = vDish.vCategory Then
                    vQueryDishByCategory.Add(vDish)
                End If
            Next
            If vCategory = "" Then
                vResultDishNoCategory.AddRange(vQueryDishByCategory)
            Else
                vResultDishHasCategory.AddRange(vQueryDishByCategory)
            End If
            ' A fresh list per category keeps one category's dishes from leaking into the next.
            vQueryDishByCategory = New List(Of orderDish)
        Next


        vResultDishHasCategory.AddRange(vResultDishNoCategory)

        For Each vDish As orderDish In vResultDishHasCategory
            vCount = vCount + 2
            vDish.vClickTime = vCurrentTime.AddSeconds(vCount)
        Next

        ' Replaces the order's list; the dish objects themselves are the same ones, just
        ' reordered.
        initOrder.vDish = vResultDishHasCategory

    End Sub

    ''' <summary>
    ''' Mid$ is 1-based and 11 is the length of "&lt;TableName&gt;". For
    ''' "&lt;TableName&gt;A1&lt;/TableName&gt;", start is 1+11=12 and length is 14-11-1=2, giving
    ''' "A1". When the closing tag is absent the length goes negative, Mid$ throws and Nothing is
    ''' returned.
    ''' </summary>
    Public Shared Function getTablesNameTag(ByVal initTableData As String) As String

        Try
            Return Mid$(initTableData, InStr(initTableData, "<TableName>") + 11, InStr(initTableData, "</TableName>") - 11 - InStr(initTableData, "<TableName>"))
        Catch ex As Exception
        End Try

        Return Nothing

    End Function


    ''' <summary>
    ''' Same extraction as getTablesNameTag, with 9 being the length of "&lt;TableID&gt;".
    ''' </summary>
    Public Shared Function getTablesIDTag(ByVal initTableData As String) As String

        Try
            Return Mid$(initTableData, InStr(initTableData, "<TableID>") + 9, InStr(initTableData, "</TableID>") - 9 - InStr(initTableData, "<TableID>"))
        Catch ex As Exception
        End Try

        Return Nothing

    End Function

    ''' <summary>
    ''' Returns the inner text of the first &lt;Table&gt; block, where 7 is the length of
    ''' "&lt;Table&gt;".
    ''' </summary>
    Public Shared Function getTableTag(ByVal initTableData As String) As String

        Try
            Return Mid$(initTableData, InStr(initTableData, "<Table>") + 7, InStr(initTableData, "</Table>") - 7 - InStr(initTableData, "<Table>"))
        Catch ex As Exception
        End Try

        Return Nothing

    End Function

    ''' <summary>
    ''' Joins the names of consecutive &lt;Table&gt; blocks with "+", so two blocks named A1 and B2
    ''' give "A1+B2". An empty input gives "", and any parse failure gives Nothing.
    ''' </summary>
    Public Shared Function getTableName(ByVal initOrderTableID As String) As String

        Try
            Dim vCurrentTableXML As String = initOrderTableID
            Dim vSingleTableXML As String = ""
            Dim vTableNameTag As String = ""

            While vCurrentTableXML <> ""
                If vTableNameTag <> "" Then vTableNameTag = vTableNameTag & "+"
                vSingleTableXML = getTableTag(vCurrentTableXML)
                vTableNameTag = vTableNameTag & getTablesNameTag(vSingleTableXML)
                ' Skips past the block just read. The 15 is "<Table>" (7) plus "</Table>" (8), so
                ' this assumes the text starts with "<Table>" and blocks follow each other
                ' directly.
                vCurrentTableXML = vCurrentTableXML.Substring(vSingleTableXML.Length + 15)
            End While

            Return vTableNameTag
        Catch ex As Exception
        End Try

        Return Nothing

    End Function

    ''' <summary>
    ''' Maps a status code to an English label (mask 0) or a Chinese label (mask 1). An unknown
    ''' status or any other mask value returns the input unchanged.
    ''' </summary>
    Public Shared Function getOrderStatusName(ByVal initStatus As String, ByVal initMaskLang As Integer, ByVal initSplitStatus As splitStatus) As String

        Dim vResult As String = initStatus

        Select Case initStatus
            Case "Sent"
                If initMaskLang = 0 Then
                    vResult = "Sent"
                ElseIf initMaskLang = 1 Then
                    vResult = "已送"
                End If

            Case "Check"
                If initMaskLang = 0 Then
                    vResult = "Checked"
                ElseIf initMaskLang = 1 Then
                    vResult = "已出单"
                End If

            Case "Paid"
                If initMaskLang = 0 Then
                    vResult = "Paid"
                ElseIf initMaskLang = 1 Then
                    vResult = "已付款"
                End If

            ' A void caused by combining, money splitting or multi-pay gets its own label. Any
            ' other split status is shown as a plain void.
            Case "Void"
                If initSplitStatus = splitStatus.combine Then
                    If initMaskLang = 0 Then
                        vResult = "Combined"
                    ElseIf initMaskLang = 1 Then
                        vResult = "合单"
                    End If

                ElseIf initSplitStatus = splitStatus.moneySplit Then
                    If initMaskLang = 0 Then
                        vResult = "M-Split"
                    ElseIf initMaskLang = 1 Then
                        vResult = "金额分单"
                    End If

                ElseIf initSplitStatus = splitStatus.multiPay Then
                    If initMaskLang = 0 Then
                        vResult = "Multi Pay"
                    ElseIf initMaskLang = 1 Then
                        vResult = "多种付款"
                    End If

                Else
                    If initMaskLang = 0 Then
                        vResult = "Voided"
                    ElseIf initMaskLang = 1 Then
                        vResult = "已作废"
                    End If
                End If

            Case "Append"
                If initMaskLang = 0 Then
                    vResult = "Append"
                ElseIf initMaskLang = 1 Then
                    vResult = "添加中"
                End If

            Case "Add"
                If initMaskLang = 0 Then
                    vResult = "Add"
                ElseIf initMaskLang = 1 Then
                    vResult = "添加"
                End If

            Case "ChangeQt"
                If initMaskLang = 0 Then
                    vResult = "Change Qt"
                ElseIf initMaskLang = 1 Then
                    vResult = "改数量"
                End If

            Case "Deleted"
                If initMaskLang = 0 Then
                    vResult = "Deleted"
                ElseIf initMaskLang = 1 Then
                    vResult = "删除"
                End If

            Case "Lock"
                If initMaskLang = 0 Then
                    vResult = "Locked"
                ElseIf initMaskLang = 1 Then
                    vResult = "已锁定"
                End If

            Case "Modify"
                If initMaskLang = 0 Then
                    vResult = "Modify"
                ElseIf initMaskLang = 1 Then
                    vResult = "修改"
                End If

            Case "OnHold"
                If initMaskLang = 0 Then
                    vResult = "On Hold"
                ElseIf initMaskLang = 1 Then
                    vResult = "不挂断电话"
                End If

            Case "Split/Com"
                If initMaskLang = 0 Then
                    vResult = "Combined"
                ElseIf initMaskLang = 1 Then
                    vResult = "已合单"
                End If

        End Select

        Return vResult

    End Function

    ''' <summary>
    ''' An empty order type or section means no filter on that field. Passing neither returns every
    ''' table.
    ''' </summary>
    Public Shared Function getTableSetting(Optional ByVal initSetionID As String = "", Optional ByVal initOrderType As String = "") As List(Of table)

        Dim vResult As New List(Of table)

        For Each vTimeZone As table In allDineTable
            If initOrderType <> "" Then
                If initOrderType = vTimeZone.vOrderType Then
                    If initSetionID = "" Then
                        vResult.Add(vTimeZone)
                    ElseIf initSetionID = vTimeZone.vSection Then
                        vResult.Add(vTimeZone)
                    End If
                End If
            Else
                If initSetionID = "" Then
                    vResult.Add(vTimeZone)
                ElseIf initSetionID = vTimeZone.vSection Then
                    vResult.Add(vTimeZone)
                End If
            End If
        Next vTimeZone

        Return vResult

    End Function

    ''' <summary>
    ''' An unknown ID returns a new empty table rather than Nothing, so callers must check its
    ''' fields, not test for Nothing.
    ''' </summary>
    Public Shared Function getSingleTable(ByVal initID As String) As table

        For Each vTable As table In allDineTable
            If vTable.vID = initID Then Return vTable
        Next vTable

        Return New table

    End Function

    ''' <summary>
    ''' Exact match on order type; an empty string matches only sections whose order type is empty.
    ''' </summary>
    Public Shared Function getAllTableSection(ByVal initOrderType As String) As List(Of tableSection)

        Dim vResult As New List(Of tableSection)

        For Each vTimeZone As tableSection In allDineInTableSection
            If vTimeZone.vOrderType = initOrderType Then vResult.Add(vTimeZone)
        Next vTimeZone

        Return vResult

    End Function

    ''' <summary>
    ''' Like getSingleTable, a missing section yields a new empty tableSection instead of Nothing.
    ''' </summary>
    Public Shared Function getSingleTableSection(ByVal initID As String) As tableSection

        For Each vSection As tableSection In allDineInTableSection
            If vSection.vSectionID = initID Then Return vSection
        Next vSection

        Return New tableSection

    End Function

    ''' <summary>
    ''' Uses the same "+" separator as getTableName. An empty list returns "".
    ''' </summary>
    Public Shared Function getTableNameByTableList(ByVal initArrayList As List(Of table)) As String
        Dim vTableName As String = ""

        For Each vTable As table In initArrayList
            If vTableName = "" Then
                vTableName = vTableName & vTable.vName
            Else
                vTableName = vTableName & "+" & vTable.vName
            End If
        Next

        Return vTableName

    End Function

End Class

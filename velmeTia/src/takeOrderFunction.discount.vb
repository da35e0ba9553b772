' Computes scheduled item and group discounts, applies buy-N discounts to order lines, merges
' counts for packing receipts, and creates new orders preset from restaurant settings. Schedules
' are XML strings read with getSingleTagXml. In each schedule a tag named after the order type
' must convert to True, a table-group exception list can veto dine-in orders, and the block for
' the check-in weekday supplies a Disable flag plus a start and stop time. getXmlGroupDisc turns a
' group number into its XML, which getGroupDiscAmountOrPercentage and both buy-N routines then
' read. Every method is Shared, reads global settings from defineVariable, and changes any order
' passed to it in place.
Partial Public Class takeOrderFunction

    ''' <summary>
    ''' Returns True only when the order time falls strictly inside the enabled window for its
    ''' weekday. Every other path, including a missing tag or an unparsable time, drops through to
    ''' exitFromHere and returns False.
    ''' </summary>
    Public Shared Function vIsScheduleItemDisc(ByVal initOrder As order, ByVal initIsUseCurrentTimeForItemDiscountSchedule As Boolean, Optional ByVal initGroupDiscSchedule As String = "") As Boolean
        Dim vStatus As Boolean = False
        Dim vStartTime As Date
        Dim vStopTime As Date
        Dim vDays As String = ""
        Dim vStart As String = ""
        Dim vStop As String = ""
        Dim vDisableSchedule As Boolean = False
        Dim vOrderCheckInTime As Date = initOrder.vCheckInTime
        ' When the caller sets this flag, the current clock replaces the stored check-in time, so
        ' one order can qualify at one moment and not at another.
        If initIsUseCurrentTimeForItemDiscountSchedule = True Then
            vOrderCheckInTime = DateTime.Now
        End If

        Dim initStringSchedule As String = defineVariable.restaurant.vitemDiscSche
        ' A non-empty group schedule fully replaces the restaurant-wide item schedule; the two are
        ' never merged.
        If initGroupDiscSchedule <> "" Then
            initStringSchedule = initGroupDiscSchedule
        End If

        Try
            ' The tag text is implicitly converted to Boolean. An empty or non-boolean value
            ' throws, and the empty catch leaves vDisableSchedule False, so the whole schedule is
            ' treated as off for this order type.
            vDisableSchedule = getSingleTagXml(initStringSchedule, initOrder.vOrderType)
        Catch ex As Exception

        End Try
        If vDisableSchedule = True Then
            Dim vStatusExceptionByTableGroup As Boolean = True
            If initOrder.vOrderType = "DineIn" Or initOrder.vOrderType = "DineIn" Then
                ' Only dine-in orders are checked against the table-group exception list. Other
                ' order types keep the default True and pass this gate.
                vStatusExceptionByTableGroup = isOrderScheduleDiscountByTableGroup(initOrder, getSingleTagXml(initStringSchedule, "tableGroupDiscException"))
            End If

            If vStatusExceptionByTableGroup = False Then
                GoTo exitFromHere
            End If

            Select Case vOrderCheckInTime.DayOfWeek
                Case DayOfWeek.Monday
                    vDays = "Monday"
                Case DayOfWeek.Tuesday
                    vDays = "Tuesday"
                Case DayOfWeek.Wednesday
                    vDays = "Wednesday"
                Case DayOfWeek.Thursday
                    vDays = "Thursday"
                Case DayOfWeek.Friday
                    vDays = "Friday"
                Case DayOfWeek.Saturday
                    vDays = "Saturday"
                Case DayOfWeek.Sunday
                    vDays = "Sunday"
            End Select

            ' The weekday name selects a nested block of the schedule XML. Each of the seven
            ' DayOfWeek values is mapped, so vDays is never left empty here.
            Dim currentScheduleString As String = getSingleTagXml(initStringSchedule, vDays)
            ' Val returns 0 for an empty or non-numeric Disable value, which leaves vStatus False.
            ' Only a nonzero value lets the time check run.
            vStatus = Not (Val(getSingleTagXml(currentScheduleString, "Disable")) = 0)
            vStart = getSingleTagXml(currentScheduleString, "StartTime")
            vStop = getSingleTagXml(currentScheduleString, "StopTime")


            If vStatus = True Then
                ' Both times must parse as dates. Otherwise CDate below would throw, so the method
                ' returns False first.
                If isDate(vStart) = False Or isDate(vStop) = False Then
                    GoTo exitFromHere
                End If
                ' Both sides are reduced to short-time text, which drops the date and the seconds.
                ' The comparisons are strict: with StartTime 11:00 and StopTime 14:00, a check-in
                ' at 12:30 matches, but 11:00 or 11:00:45 does not, because each formats to 11:00.
                ' A start later than the stop can never match.
                If FormatDateTime(vOrderCheckInTime, DateFormat.ShortTime) > CDate(FormatDateTime(CDate(vStart), DateFormat.ShortTime)) And FormatDateTime(vOrderCheckInTime, DateFormat.ShortTime) < CDate(FormatDateTime(CDate(vStop), DateFormat.ShortTime)) Then
                    vIsScheduleItemDisc = True
                    Exit Function
                End If
            End If
        End If
exitFromHere:
        vIsScheduleItemDisc = False
    End Function

    ''' <summary>
    ''' Maps a group number from 1 to 14 onto that group's XML string in the restaurant settings.
    ''' Any other number, including 0, returns an empty string, which callers read as "no group
    ''' discount".
    ''' </summary>
    Public Shared Function getXmlGroupDisc(ByVal initGroupDisc As Integer) As String
        Dim vXmlGroupDisc As String = ""
        Select Case initGroupDisc
            Case 1 : vXmlGroupDisc = defineVariable.restaurant.vGroupDisc1
            Case 2 : vXmlGroupDisc = defineVariable.restaurant.vGroupDisc2
            Case 3 : vXmlGroupDisc = defineVariable.restaurant.vGroupDisc3
            Case 4 : vXmlGroupDisc = defineVariable.restaurant.vGroupDisc4
            Case 5 : vXmlGroupDisc = defineVariable.restaurant.vGroupDisc5
            Case 6 : vXmlGroupDisc = defineVariable.restaurant.vGroupDisc6
            Case 7 : vXmlGroupDisc = defineVariable.restaurant.vGroupDisc7
            Case 8 : vXmlGroupDisc = defineVariable.restaurant.vGroupDisc8
            Case 9 : vXmlGroupDisc = defineVariable.restaurant.vGroupDisc9
            Case 10 : vXmlGroupDisc = defineVariable.restaurant.vGroupDisc10
            Case 11 : vXmlGroupDisc = defineVariable.restaurant.vGroupDisc11
            Case 12 : vXmlGroupDisc = defineVariable.restaurant.vGroupDisc12
            Case 13 : vXmlGroupDisc = defineVariable.restaurant.vGroupDisc13
            Case 14 : vXmlGroupDisc = defineVariable.restaurant.vGroupDisc14
        End Select
        getXmlGroupDisc = vXmlGroupDisc
    End Function

    ''' <summary>
    ''' Splits the order's table field into table IDs. Each pass takes the leading tag with
    ''' getTableTag and stores the ID that getTablesIDTag finds inside it.
    ''' </summary>
    Public Shared Function getTableIDToArrayList(ByVal initOrderTableID As String) As List(Of String)
        Dim vOrderTable As String = initOrderTableID
        Dim vTableTag As String = ""
        Dim vReturnArrayList As New List(Of String)
        While vOrderTable <> ""
            vTableTag = getTableTag(vOrderTable)
            vReturnArrayList.Add(getTablesIDTag(vTableTag))
            ' Cuts the consumed tag plus 15 more characters from the front, so every pass must
            ' shorten the string. If the remaining text is shorter than that cut, Substring
            ' throws, and callers that wrap this in Try treat the result as having no table.
            vOrderTable = vOrderTable.Substring(vTableTag.Length + 15)
        End While
        Return vReturnArrayList
    End Function

    ''' <summary>
    ''' Looks up the table's group ID in the global table list, then looks up that ID in the global
    ''' group list. If either lookup fails, the result is a freshly constructed tableGroup rather
    ''' than Nothing.
    ''' </summary>
    Public Shared Function getTableGroupByTableID(ByVal initTableID As String) As tableGroup
        Dim returnTableGroup As New tableGroup
        Dim vTableGroupID As String = ""

        For Each vTable As table In defineVariable.allTableGloble
            If vTable.vID = initTableID Then
                vTableGroupID = vTable.vTableGroup
                Exit For
            End If
        Next

        ' An empty group ID skips the second search, so the new tableGroup is returned as is.
        If vTableGroupID <> "" Then
            For Each vTableGroup As tableGroup In defineVariable.allTableGroupGloble
                If vTableGroup.vID = vTableGroupID Then
                    returnTableGroup = vTableGroup
                    Exit For
                End If
            Next
        End If
        getTableGroupByTableID = returnTableGroup
    End Function

    ''' <summary>
    ''' Returns False, which blocks the scheduled discount, when the group of the order's first
    ''' table appears in the comma-separated exception list. An empty list, an order with no tables,
    ''' or any exception leaves the result True.
    ''' </summary>
    Public Shared Function isOrderScheduleDiscountByTableGroup(ByVal initOrder As order, ByVal initTableGroupException As String) As Boolean
        Dim listTable As New List(Of String)
        Dim vTableGroup As New tableGroup
        Dim returnStatus As Boolean = True

        If initTableGroupException <> "" Then
            Try
                ' Only the first table decides the outcome. If the order has no tables, the index
                ' throws and vTableGroup stays as constructed.
                vTableGroup = getTableGroupByTableID(getTableIDToArrayList(initOrder.vTables)(0))
            Catch ex As Exception

            End Try

            Try
                ' Entries are matched exactly after splitting on commas, with no trimming. For the
                ' list "2,5", group "5" is excluded, but for "2, 5" the entry " 5" does not equal
                ' "5".
                Dim vTableGroupException As String() = initTableGroupException.Split(",")
                If vTableGroup.vID <> "" Then
                    If vTableGroupException.Contains(vTableGroup.vID) Then
                        returnStatus = False
                    End If
                End If
            Catch ex As Exception

            End Try
        End If
        isOrderScheduleDiscountByTableGroup = returnStatus
    End Function

    ''' <summary>
    ''' Applies the same enable, order-type, table-group and weekday-window gates as
    ''' vIsScheduleItemDisc, but against the group discount's XML. Inside the window it returns the
    ''' discount text, or the override price when chkOverRidePrice is set. Both ByRef flags are
    ''' written on every exit; outside the window they are False and the result is empty.
    ''' </summary>
    Public Shared Function getGroupDiscAmountOrPercentage(ByVal initOrder As order,
                                                          ByVal initGroupDisc As Integer,
                                                          ByRef initIsOverRideAmount As Boolean,
                                                          ByRef initIsBuyNGetNOff As Boolean,
                                                          ByVal initIsUseCurrentTimeForItemDiscountSchedule As Boolean) As String
        Dim vStatus As Boolean = False
        Dim vStartTime As Date
        Dim vStopTime As Date
        Dim vDays As String = ""
        Dim vStart As String = ""
        Dim vStop As String = ""
        Dim vDisableSchedule As Boolean = False
        Dim vOrderCheckInTime As Date = initOrder.vCheckInTime
        Dim vXmlGroupDisc As String = ""
        Dim vReturnString As String = ""
        Dim vEnableGroupDisc As Boolean = False
        Dim vIsOverRidePrice As Boolean = False
        Dim vIsEnableBuyNQtyGetOff As Boolean = False
        If initIsUseCurrentTimeForItemDiscountSchedule = True Then
            vOrderCheckInTime = DateTime.Now
        End If

        vXmlGroupDisc = getXmlGroupDisc(initGroupDisc)

        If vXmlGroupDisc <> "" Then
            Try
                ' A group whose enableGroupDisc tag is missing or not boolean fails the conversion
                ' and stays disabled.
                vEnableGroupDisc = getSingleTagXml(vXmlGroupDisc, "enableGroupDisc")
            Catch ex As Exception

            End Try

            If vEnableGroupDisc = False Then
                GoTo exitFromHere
            End If

            Try
                vDisableSchedule = getSingleTagXml(vXmlGroupDisc, initOrder.vOrderType)
            Catch ex As Exception

            End Try
            If vDisableSchedule = True Then
                Dim vStatusExceptionByTableGroup As Boolean = True
                If initOrder.vOrderType = "DineIn" Or initOrder.vOrderType = "DineIn" Then
                    vStatusExceptionByTableGroup = isOrderScheduleDiscountByTableGroup(initOrder, getSingleTagXml(vXmlGroupDisc, "tableGroupDiscException"))
                End If

                If vStatusExceptionByTableGroup = False Then
                    GoTo exitFromHere
                End If

                Select Case vOrderCheckInTime.DayOfWeek
                    Case DayOfWeek.Monday
                        vDays = "Monday"
                    Case DayOfWeek.Tuesday
                        vDays = "Tuesday"
                    Case DayOfWeek.Wednesday
                        vDays = "Wednesday"
                    Case DayOfWeek.Thursday
                        vDays = "Thursday"
                    Case DayOfWeek.Friday
                        vDays = "Friday"
                    Case DayOfWeek.Saturday
                        vDays = "Saturday"
                    Case DayOfWeek.Sunday
                        vDays = "Sunday"
                End Select

                Dim currentScheduleString As String = getSingleTagXml(vXmlGroupDisc, vDays)
                vStatus = Not (Val(getSingleTagXml(currentScheduleString, "Disable")) = 0)
                vStart = getSingleTagXml(currentScheduleString, "StartTime")
                vStop = getSingleTagXml(currentScheduleString, "StopTime")

                If vStatus = True Then
                    If isDate(vStart) = False Or isDate(vStop) = False Then
                        GoTo exitFromHere
                    End If
                    If FormatDateTime(vOrderCheckInTime, DateFormat.ShortTime) > CDate(FormatDateTime(CDate(vStart), DateFormat.ShortTime)) And FormatDateTime(vOrderCheckInTime, DateFormat.ShortTime) < CDate(FormatDateTime(CDate(vStop), DateFormat.ShortTime)) Then
                        ' The discount text is returned exactly as stored; this method does not
                        ' decide whether it is an amount or a percentage.
                        vReturnString = getSingleTagXml(vXmlGroupDisc, "discAmtPercentage")

                        Try
                            vIsOverRidePrice = getSingleTagXml(vXmlGroupDisc, "chkOverRidePrice")
                            ' When the override flag converts to True, the override amount
                            ' replaces the discount text. Callers get the new price through the
                            ' same return value and tell the two apart by initIsOverRideAmount.
                            If vIsOverRidePrice = True Then
                                vReturnString = getSingleTagXml(vXmlGroupDisc, "overRidePriceAmount")
                            End If
                        Catch ex As Exception

                        End Try

                        Try
                            vIsEnableBuyNQtyGetOff = getSingleTagXml(vXmlGroupDisc, "enableBuyNQtyGetOff")
                        Catch ex As Exception

                        End Try

                        ' The ByRef outputs are set before the early exit so that callers see the
                        ' flags that match the returned string.
                        initIsOverRideAmount = vIsOverRidePrice
                        initIsBuyNGetNOff = vIsEnableBuyNQtyGetOff
                        getGroupDiscAmountOrPercentage = vReturnString

                        Exit Function
                    End If
                End If
            End If
        End If
exitFromHere:
        initIsOverRideAmount = vIsOverRidePrice
        initIsBuyNGetNOff = vIsEnableBuyNQtyGetOff
        getGroupDiscAmountOrPercentage = vReturnString
    End Function

    ''' <summary>
    ''' Nudges the first dish's price by 0.001 per step and recalculates the order until its total,
    ''' rounded to 2 places, equals the split total. The order must have at least one dish.
    ''' </summary>
    Public Shared Sub adjustLostAndGainSplitAmount(ByRef initOrder As order, ByVal initSplitTotalAmount As Double)
        Dim vAdjust As Double = 0
        Dim vOrderDishPriceForAdjust As Double = initOrder.vDish(0).vPrice
        Dim vCounter As Integer = 0
        Do
            ' The difference is recomputed after each calculateOrder, so a step that overshoots
            ' reverses direction on the next pass.
            vAdjust = myMathRound(initSplitTotalAmount - initOrder.vTotal, 2)
            If vAdjust = 0 Then
                Exit Do
            End If
            If vAdjust > 0 Then
                initOrder.vDish(0).vPrice = initOrder.vDish(0).vPrice + 0.001
                initOrder.calculateOrder()
                vCounter = vCounter + 1
                ' Capping the loop at 100 steps limits the drift to 100 × 0.001 = 0.1 in either
                ' direction.
                If vCounter >= 100 Then
                    Exit Do
                End If

            ElseIf vAdjust < 0 Then
                initOrder.vDish(0).vPrice = initOrder.vDish(0).vPrice - 0.001
                initOrder.calculateOrder()
                vCounter = vCounter + 1
                If vCounter >= 100 Then
                    Exit Do
                End If
            Else
                Exit Do
            End If


        Loop

        ' If the loop ends without matching, the original price is restored and the order
        ' recalculated, so a failed adjustment leaves the order as it was.
        If vAdjust <> 0 Then
            initOrder.vDish(0).vPrice = vOrderDishPriceForAdjust
            initOrder.calculateOrder()
        End If

    End Sub

    ''' <summary>
    ''' Applies one buy-N discount for a group. If the number of untagged lines in that group
    ''' reaches buyNQty, every such line gets one shared new ID, and the line with the lowest unit
    ''' price gets a discount sub-dish. Split-dish orders and orders whose group discount is
    ''' cancelled are left unchanged. The outer empty catch means a failure part-way keeps any tags
    ''' already set.
    ''' </summary>
    Public Shared Sub setDishDiscountForBuyNGetNOffDisc(ByRef initOrder As order, ByVal initGroupDisc As Integer, ByVal initIsReturnItem As Boolean)

        Try
            If initOrder.getIsSplitDishOrder = True Then
                Exit Sub
            End If

            If initOrder.getIsCancelGroupDiscount() = True Then
                Exit Sub
            End If

            Dim vXMLGroupDisc As String = ""
            Dim vArrayDiscItem As New ArrayList
            Dim vBuyNQty As Double = 0
            Dim vGetNOffDisc As String = ""
            Dim vGetNOffDiscValue As Double = 0
            Dim vQtyOrderDish As Double = 0
            Dim vLowestPriceOrderDish As New orderDish
            Dim vIsOverridePriceBuyNQty As Boolean = False

            vXMLGroupDisc = getXmlGroupDisc(initGroupDisc)

            If vXMLGroupDisc = "" Then Exit Sub

            ' Val reads the leading number of the tag text. A missing or zero buyNQty exits below,
            ' so a group without this setting is never treated as buy-N.
            vBuyNQty = myMathRound(Val(getSingleTagXml(vXMLGroupDisc, "buyNQty")), 2)
            vGetNOffDisc = getSingleTagXml(vXMLGroupDisc, "getNOffDisc")

            Try
                vIsOverridePriceBuyNQty = getSingleTagXml(vXMLGroupDisc, "buyNQtyOverridePrice")
            Catch ex As Exception

            End Try

            If vBuyNQty = 0 Then Exit Sub
            If vGetNOffDisc = "" Then Exit Sub
            For Each vOrderDish As orderDish In initOrder.vDish
                ' The count is of lines, not quantities: a line with quantity 3 adds 1. Lines that
                ' already carry a buy-N ID are skipped, so running this again does not count them
                ' twice.
                If vOrderDish.getGroupDisc() <> "" AndAlso Val(vOrderDish.getGroupDisc()) = initGroupDisc And vOrderDish.getBuyNGetNOffID() = "" Then
                    vArrayDiscItem.Add(vOrderDish)
                    vQtyOrderDish = vQtyOrderDish + 1

                Else
                    'for unit order
                    Continue For
                End If
            Next

            Dim vBuyNGetID As String = buildNewID("d")

            If vQtyOrderDish >= vBuyNQty Then
                For Each vOrderDish As orderDish In vArrayDiscItem
                    ' Unit price is the line price divided by its quantity, rounded to 2 places.
                    ' The strict comparison keeps the earlier line on a tie, and the zero start
                    ' value lets the first line set the minimum.
                    If (myMathRound(vOrderDish.vPrice / vOrderDish.vQuantity, 2) < vGetNOffDiscValue Or vGetNOffDiscValue = 0) Then
                        vGetNOffDiscValue = myMathRound(vOrderDish.vPrice / vOrderDish.vQuantity, 2)
                        vLowestPriceOrderDish = vOrderDish
                    End If
                    ' Every collected line gets the shared ID, not just the discounted one, which
                    ' keeps them all out of later buy-N passes.
                    vOrderDish.setBuyNGetNOffID(vBuyNGetID)
                Next
                If vLowestPriceOrderDish.vOrderDishID <> "" Then
                    ' With override pricing, the configured value becomes a target price, and the
                    ' discount is the unit price minus that value. For example, a converted value
                    ' of 9 against a lowest unit price of 12.00 gives a discount of 3.
                    If vIsOverridePriceBuyNQty = True Then
                        vGetNOffDisc = getPercentageOff(vGetNOffDisc)
                        vGetNOffDisc = myMathRound(((vLowestPriceOrderDish.vPrice / vLowestPriceOrderDish.vQuantity) - myMathRound(Val(vGetNOffDisc), 2)), 2)
                    End If
                    ' The discount sub-dish carries the same buy-N ID and group as its parent
                    ' line, which links the discount to the set of lines that earned it.
                    Dim vNewDiscountOrderDish As orderSubDish = buildNewDiscountSubDish(vLowestPriceOrderDish, vGetNOffDisc, "", 1, "", initIsReturnItem)
                    vNewDiscountOrderDish.setBuyNGetNOffID(vBuyNGetID)
                    vNewDiscountOrderDish.setGroupDisc(vLowestPriceOrderDish.getGroupDisc())
                    vLowestPriceOrderDish.vSubDish.Add(vNewDiscountOrderDish)
                End If

            End If

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Repeats the buy-N rule within one group so that several items can be discounted in one
    ''' order. It considers only lines with quantity 1 for the discount and applies no override
    ''' pricing. When no more discounts fit, all remaining untagged lines in the group share the
    ''' same ID.
    ''' </summary>
    Public Shared Sub setDishDiscountForBuyNGetNOffDiscByGroup(ByRef initOrder As order, ByVal initGroupDisc As Integer)

        Try
            Dim vXMLGroupDisc As String = ""
            Dim vArrayDiscItem As New ArrayList
            Dim vBuyNQty As Double = 0
            Dim vGetNOffDisc As String = ""
            Dim vGetNOffDiscValue As Double = 0
            Dim vQtyOrderDish As Double = 0
            Dim vLowestPriceOrderDish As New orderDish

            vXMLGroupDisc = getXmlGroupDisc(initGroupDisc)

            If vXMLGroupDisc = "" Then Exit Sub

            vBuyNQty = myMathRound(Val(getSingleTagXml(vXMLGroupDisc, "buyNQty")), 2)
            vGetNOffDisc = getSingleTagXml(vXMLGroupDisc, "getNOffDisc")

            If vBuyNQty = 0 Then Exit Sub
            If vGetNOffDisc = "" Then Exit Sub
            ' Holds how many untagged lines earlier rounds have already used up as paid items. It
            ' is subtracted from each new count so that those lines are not reused.
            Dim vCountOrderDishQty As Double = 0

            Dim vBuyNGetID As String = buildNewID("d")

            ' Each round either tags one more line or exits, so the loop runs at most once per
            ' line. For example, with buyNQty 3 and seven lines: 7 lines count as 7 and line one
            ' is discounted; then 6 − 2 = 4 and line two is discounted; then 5 − 4 = 1, which is
            ' below 3, so the loop stops after two discounts.
            Do
                vLowestPriceOrderDish = New orderDish
                vGetNOffDiscValue = 0
                vArrayDiscItem = New ArrayList
                vQtyOrderDish = 0
                For Each vOrderDish As orderDish In initOrder.vDish
                    If vOrderDish.getGroupDisc() <> "" AndAlso Val(vOrderDish.getGroupDisc()) = initGroupDisc And vOrderDish.getBuyNGetNOffID() = "" Then
                        vArrayDiscItem.Add(vOrderDish)
                        vQtyOrderDish = vQtyOrderDish + 1

                    Else
                        'for unit order
                        Continue For
                    End If
                Next
                vQtyOrderDish = vQtyOrderDish - vCountOrderDishQty
                If vQtyOrderDish >= vBuyNQty Then
                    For Each vOrderDish As orderDish In vArrayDiscItem
                        ' Only a line with quantity 1 can be picked. If every eligible line has a
                        ' larger quantity, no line is picked and the loop exits.
                        If (myMathRound(vOrderDish.vPrice / vOrderDish.vQuantity, 2) < vGetNOffDiscValue Or vGetNOffDiscValue = 0) And vOrderDish.vQuantity = 1 Then
                            vGetNOffDiscValue = myMathRound(vOrderDish.vPrice / vOrderDish.vQuantity, 2)
                            vLowestPriceOrderDish = vOrderDish
                        End If
                    Next
                    If vLowestPriceOrderDish.vOrderDishID <> "" Then
                        Dim vNewDiscountOrderDish As orderSubDish = buildNewDiscountSubDish(vLowestPriceOrderDish, vGetNOffDisc, "", 1, "", False)
                        vNewDiscountOrderDish.setBuyNGetNOffID(vBuyNGetID)
                        vNewDiscountOrderDish.setGroupDisc(vLowestPriceOrderDish.getGroupDisc())
                        vLowestPriceOrderDish.vSubDish.Add(vNewDiscountOrderDish)
                        vLowestPriceOrderDish.setBuyNGetNOffID(vBuyNGetID)
                        ' The discounted line leaves the untagged count once it is tagged, so
                        ' adding buyNQty − 1 accounts for the rest of its set.
                        vCountOrderDishQty = vCountOrderDishQty + vBuyNQty - 1
                    Else
                        Exit Do
                    End If
                Else
                    Exit Do
                End If
            Loop

            'add disc id
            For Each vOrderDish As orderDish In initOrder.vDish
                ' The remaining untagged lines of the group get the same ID, so a later call
                ' treats the whole group as already handled.
                If vOrderDish.getGroupDisc() <> "" AndAlso Val(vOrderDish.getGroupDisc()) = initGroupDisc And vOrderDish.getBuyNGetNOffID() = "" Then
                    vOrderDish.setBuyNGetNOffID(vBuyNGetID)
                Else
                    'for unit order
                    Continue For
                End If
            Next


        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Merges a dish into a packing-receipt list by item ID. A match has its quantity increased and
    ''' the loop stops at the first match. Otherwise a new orderDish is added that copies only
    ''' quantity, item ID, request item ID and type.
    ''' </summary>
    Public Shared Sub addToExistOrderDishQtyCountOnPackingReceipt(ByRef initListOrderDish As List(Of orderDish), ByVal initOrderDish As orderDish)
        For Each vOrderDish As orderDish In initListOrderDish
            If vOrderDish.vItemID = initOrderDish.vItemID Then
                vOrderDish.vQuantity = vOrderDish.vQuantity + initOrderDish.vQuantity
                Exit Sub
            End If
        Next
        Dim vAddOrderDish As New orderDish
        vAddOrderDish.vQuantity = initOrderDish.vQuantity
        vAddOrderDish.vItemID = initOrderDish.vItemID
        vAddOrderDish.vRequestItemID = initOrderDish.vRequestItemID
        vAddOrderDish.vType = initOrderDish.vType
        initListOrderDish.Add(vAddOrderDish)
    End Sub

    ''' <summary>
    ''' Same merge for sub-dishes, except that a new entry copies only quantity, item ID and type.
    ''' </summary>
    Public Shared Sub addToExistOrderSubDishQtyCountOnPackingReceipt(ByRef initListOrderSubDish As List(Of orderSubDish), ByVal initOrderSubDish As orderSubDish)
        For Each vOrderSubDish As orderSubDish In initListOrderSubDish
            If vOrderSubDish.vItemID = initOrderSubDish.vItemID Then
                vOrderSubDish.vQuantity = vOrderSubDish.vQuantity + initOrderSubDish.vQuantity
                Exit Sub
            End If
        Next
        Dim vAddOrderSubDish As New orderSubDish
        vAddOrderSubDish.vQuantity = initOrderSubDish.vQuantity
        vAddOrderSubDish.vItemID = initOrderSubDish.vItemID
        vAddOrderSubDish.vType = initOrderSubDish.vType
        initListOrderSubDish.Add(vAddOrderSubDish)
    End Sub

    ''' <summary>
    ''' Creates an order in the Append and Unpaid state with the current time as check-in time. It
    ''' copies tax, tip, delivery, surcharge and rounding settings from the restaurant
    ''' configuration, and the order-type discount, when enabled, overrides the default discount.
    ''' </summary>
    Public Shared Function buildNewOrder(ByVal initID As String, ByVal initOrderType As String) As order
        Dim vNewOrder As New order
        With vNewOrder
            .vOrderID = buildNewID(initID)

            .vOrderType = initOrderType


            .vCheckInTime = Date.Now


            .vCurrentOpenTime = Date.Now
            .vOrderStatus = "Append"
            .vPaymentType = "Unpaid"

            .vTip = 0
            .vTipRate = 0
            .vDiscount = 0

            ' This default percentage discount stays in place unless a non-empty order-type
            ' discount replaces it below.
            .vDiscountRate = defineVariable.restaurant.vDiscountByPercent
            .vIsDiscountByPercent = True
            .vIsTipByPercent = True
            ' The tax rate depends on the order type, so vOrderType must be set before this line.
            .vTaxRate = getRstTax(.vOrderType)

            .vMiniDeliveryMoney = defineVariable.restaurant.vMiniDelivery
            .vDeliveryChargeFee = defineVariable.restaurant.vDeliveryFee
            .vNumberOfGuestForAutoTip = defineVariable.restaurant.vNumberOfGuestAutoTip
            .vAutoTipRate = defineVariable.restaurant.vTipByPercent
            .vTerminalNo = defineVariable.rstTerminalInfo.vTerminalNo
            ' The as-of day is the short date of whatever getRstStartTime returns for the check-in
            ' time, which is not necessarily the calendar date of the check-in.
            .vAsOfDay = FormatDateTime(getRstStartTime(.vCheckInTime), DateFormat.ShortDate)
            .vAsOfTime = FormatDateTime(.vCheckInTime, DateFormat.LongTime)

            .vIsRequestTaxIfOrderFoodInBar = defineVariable.restaurant.vIsRequestTaxIfOrderFoodInBar
            .vTaxRateIfRequestTaxForBar = defineVariable.restaurant.vTaxRateIfRequestTaxForBar
            .vIsAutoTip = defineVariable.restaurant.vIsEnableAutoTip
            .vIsRoundOffAmount = defineVariable.restaurant.vIsRoundOffAmount
            .vIsAutoMiscCharge = defineVariable.restaurant.vIsAutoMiscCharge
            .vAutoMiscChargeRate = defineVariable.restaurant.vAutoMiscChargeRate
            .vNumberOfGuestForAutoMiscCharge = defineVariable.restaurant.vNumberOfGuestForAutoMiscCharge
            .vDoNotIncludeTaxforMisCharge = defineVariable.restaurant.vDoNotIncludeTaxforMisCharge
            .vDoNotIncludedTaxForDeliveryFee = defineVariable.restaurant.vDoNotIncludedTaxForDeliveryFee

            ' With this setting the order starts with no tax and an empty tax ID.
            If defineVariable.restaurant.vUseNoTaxPayByCash = True Then
                .vIsNoTax = True
                .vTaxID = ""
            End If

            Dim vDiscountAmount As String

            If defineVariable.restaurant.vEnableOrderTypeDisc = True Then
                vDiscountAmount = getOrderTypeDiscount(initOrderType)
                If vDiscountAmount <> "" Then
                    ' A "%" marks a rate: "15%" gives Val 15, which divided by 100 gives a rate of
                    ' 0.15 with no fixed amount. Any other text is a fixed amount, so "5" gives a
                    ' discount of 5 and a rate of 0.
                    If vDiscountAmount.Contains("%") Then
                        .vDiscount = 0
                        .vDiscountRate = myMathRound(Val(vDiscountAmount) / 100, 2)
                        .vIsDiscountByPercent = True
                    Else
                        .vDiscount = Val(vDiscountAmount)
                        .vDiscountRate = 0
                        .vIsDiscountByPercent = False
                    End If
                End If
            End If

            .vIsAllDiscountAfterTax = defineVariable.restaurant.vIsAllDiscountAfterTax
            .vIsAfterTaxCouponDisc = defineVariable.restaurant.vIsAfterTaxCouponDisc

            .vUseOriginalTotalCalculateTip = defineVariable.restaurant.vUseOriginalTotalCalculateTip
            ' Both per-order caps for the preferred account are stored in the order's XML note
            ' instead of in typed fields.
            updateAndAddFieldForXml(.vXmlNote, "maxDiscAmtForPreferAccount", defineVariable.restaurant.vMaxLiqourDiscForPreferedAccount, True)
            updateAndAddFieldForXml(.vXmlNote, "maxDiscAmtForPreferAccountAppe", defineVariable.restaurant.vMaxAppeDiscForPreferedAccount, True)


            .setRoundOffPennyMethod(defineVariable.restaurant.vTypeMethodPennyRoundOff)

            ' These setters are called only when the setting is True, so a False setting leaves
            ' whatever default the order already has.
            If defineVariable.restaurant.vIsTipIncludeTaxForPercentage = True Then
                .setIsTipIncludeTaxForPercentage(True)
            End If

            If defineVariable.restaurant.vIsMiscChargeIncludeTaxForPercentage = True Then
                .setisMiscChargeIncludeTaxForPercentage(True)
            End If

            If defineVariable.restaurant.vIsUseAutoSurcharge = True Then
                .vStrSurcharge = defineVariable.restaurant.vAutoStrSurcharge
            End If

            .setIsUseTaxIncludedForLiqour(defineVariable.restaurant.vIsUseTaxIncludedForLiqour)

            If defineVariable.restaurant.vDoNotIncludedTaxForSurcharge = True Then
                .setDoNotIncludedTaxForSurcharge(defineVariable.restaurant.vDoNotIncludedTaxForSurcharge)
            End If

            If defineVariable.restaurant.vIsOverideGroupDiscountByAdvanceSetting = True Then
                .setIsOverideGroupDiscountByAdvanceSetting(defineVariable.restaurant.vIsOverideGroupDiscountByAdvanceSetting)
            End If

            If defineVariable.restaurant.vIsUseTotalToCalculateForSurcharge = True Then
                .setIsUseTotalToCalculateForSurcharge(defineVariable.restaurant.vIsUseTotalToCalculateForSurcharge)
            End If

        End With
        buildNewOrder = vNewOrder
    End Function

End Class

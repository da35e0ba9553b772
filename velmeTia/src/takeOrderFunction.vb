' Static helpers for order taking and kitchen printing. They work out the business day and its
' meal-session boundaries from the configured opening, breakfast-end, lunch and dinner-end times.
' They also pick translated labels, choose kitchen printers and their print languages, and read
' advance price tiers, child ages and discount values out of tagged setting strings. Most time
' helpers join the short date of a given date with the long-time text of a configured time and let
' Visual Basic convert that string to a Date, so results follow the current culture's date
' formats. isLunchTime and both advance price readers use Date.Now, so the same inputs give
' different results across the day. Shared configuration is only read from defineVariable, never
' changed here.
Imports Newtonsoft.Json
Imports System.Xml.Serialization
Partial Public Class takeOrderFunction
    Public Shared Function isLunchTime() As Boolean

        Dim rst = False
        ' The lunch cutoff is placed on the date of the business-day start, not on today's
        ' calendar date. Example with opening 10:00 and lunch 15:00: at 12:00 the start is today
        ' 10:00, the cutoff is today 15:00, and now minus cutoff is negative, so the result is
        ' True. At 01:00 the start falls back to yesterday 10:00, the cutoff is yesterday 15:00,
        ' and the result is False.
        Dim initRstLunchTime = getRstLunchTime(getRstStartTime(Date.Now()))
        ' Strictly before the cutoff counts as lunch. Exactly at the cutoff the difference is zero
        ' and the result stays False.
        If (Date.Now() - initRstLunchTime).TotalSeconds < 0 Then
            rst = True
        End If
        Return rst
    End Function
    Public Shared Function getRstStartTime(initStartDate As Date) As Date
        Dim rst As Date

        ' Compares only the time-of-day parts, from the opening time to the time of initStartDate.
        ' Zero or more means the moment is at or after opening, so the business day began on that
        ' same date. Otherwise the moment belongs to the previous date's business day.
        If posCommonApi.DateDiff(posCommonApi.DateInterval.Second, posCommonApi.FormatDateTime(defineVariable.restaurant.vOpentTime, posCommonApi.DateFormat.LongTime), posCommonApi.FormatDateTime(initStartDate, posCommonApi.DateFormat.LongTime)) >= 0 Then
            ' The string is assigned to a Date, so it goes through an implicit conversion that
            ' depends on the culture's short-date and long-time formats.
            rst = posCommonApi.FormatDateTime(initStartDate, posCommonApi.DateFormat.ShortDate) + " " + posCommonApi.FormatDateTime(defineVariable.restaurant.vOpentTime, posCommonApi.DateFormat.LongTime)
        Else
            ' Builds the same date and opening time, then steps back one day. Example: opening
            ' 10:00 and input 02:00 on day D give D-1 at 10:00.
            rst = CDate(posCommonApi.FormatDateTime(initStartDate, posCommonApi.DateFormat.ShortDate) + " " + defineVariable.restaurant.vOpentTime).AddDays(-1)
        End If
        Return rst

    End Function
    Public Shared Function getRstLunchTime(initStartDate As Date) As Date
        Dim rst As Date

        ' The date comes from the argument, so callers pass the business-day start to keep lunch
        ' inside that day. This produces the same value as getRstLunchEndTimeSession.
        rst = posCommonApi.FormatDateTime(initStartDate, posCommonApi.DateFormat.ShortDate) + " " + posCommonApi.FormatDateTime(defineVariable.restaurant.vLunchTime, posCommonApi.DateFormat.LongTime)

        Return rst
    End Function
    Public Shared Function getRstDinnerStartTime(initStartDate As Date) As Date
        Dim rst As Date

        ' Starting one second after lunch keeps the two periods from overlapping: lunch at
        ' 15:00:00 gives a dinner start of 15:00:01.
        rst = getRstLunchTime(initStartDate).AddSeconds(1)

        Return rst
    End Function
    Public Shared Function getRstEndTime(initStartDate As Date) As Date
        Dim rst As Date

        ' A business day lasts exactly 24 hours from its start: a start of 10:00 on day D ends at
        ' 10:00 on D+1.
        rst = getRstStartTime(initStartDate).AddDays(1)

        Return rst
    End Function
    Public Shared Function getRstBreakfastEndTimeSession(initStartDate As Date) As Date
        Dim rst As Date

        ' The breakfast end falls on the calendar date of initStartDate, with no rollover to the
        ' next day.
        rst = posCommonApi.FormatDateTime(initStartDate, posCommonApi.DateFormat.ShortDate) + " " + posCommonApi.FormatDateTime(defineVariable.restaurant.vBreakfastEndTime, posCommonApi.DateFormat.LongTime)

        Return rst
    End Function
    Public Shared Function getRstLunchStartTimeSession(initStartDate As Date) As Date
        Dim rst As Date

        ' Lunch begins one second after breakfast ends, so the sessions meet without sharing a
        ' timestamp.
        rst = getRstBreakfastEndTimeSession(initStartDate).AddSeconds(1)

        Return rst
    End Function
    Public Shared Function getRstLunchEndTimeSession(initStartDate As Date) As Date
        Dim rst As Date

        ' Also serves as the dinner cutoff for isBeforeDinnerTime.
        rst = posCommonApi.FormatDateTime(initStartDate, posCommonApi.DateFormat.ShortDate) + " " + posCommonApi.FormatDateTime(defineVariable.restaurant.vLunchTime, posCommonApi.DateFormat.LongTime)

        Return rst
    End Function
    Public Shared Function getRstDinnerStartTimeSession(initStartDate As Date) As Date
        Dim rst As Date

        rst = getRstLunchEndTimeSession(initStartDate).AddSeconds(1)

        Return rst
    End Function
    Public Shared Function getRstDinnerEndTimeSession(initStartDate As Date) As Date
        Dim rst As Date

        ' Dinner end is placed on the date passed in. A dinner end earlier than the opening time
        ' is not moved to the next day here.
        rst = posCommonApi.FormatDateTime(initStartDate, posCommonApi.DateFormat.ShortDate) + " " + posCommonApi.FormatDateTime(defineVariable.restaurant.vDinnerEndTime, posCommonApi.DateFormat.LongTime)

        Return rst
    End Function
    ''' <summary>
    ''' Language 0 gives English labels and 1 gives Chinese labels. Any other language, or an action
    ''' outside the five cases, returns the input text unchanged. Matching is exact and
    ''' case-sensitive.
    ''' </summary>
    Public Shared Function getTranActionName(initActionName As String, initLang As Integer) As String
        Dim rst As String = initActionName
        If initLang = 0 Then
            Select Case initActionName
                Case "Issue"
                    rst = "Issue"
                Case "Redim"
                    ' The stored action "Redim" is shown as an add-value label.
                    rst = "Add Value"
                Case "Return"
                    rst = "Return"
                Case "Sale"
                    ' The stored action "Sale" is shown as a redeem label.
                    rst = "Redeem"
                Case "Voided"
                    rst = "Voided"
            End Select
        ElseIf initLang = 1 Then
            Select Case initActionName
                Case "Issue"
                    rst = "发行"
                Case "Redim"
                    rst = "充值"
                Case "Return"
                    rst = "退回"
                Case "Sale"
                    rst = "赎回"
                Case "Voided"
                    rst = "作废"
            End Select
        End If
        Return rst
    End Function
    ''' <summary>
    ''' Gives an empty string when prices are not printed. A sub-dish shows only positive prices. A
    ''' main dish shows any value, so 0 prints as "0.00" and -1.5 prints as "-1.50".
    ''' </summary>
    Public Shared Function getPrintPriceForDishInKitchen(initDouble As Double, isPrintPrice As Boolean, initOrderDish As orderDish) As String
        Dim rst As String = ""
        If isPrintPrice Then
            If initOrderDish.isSubDish Then
                If initDouble > 0 Then
                    rst = posCommonApi.Format(initDouble, "0.00")
                End If
            Else
                rst = posCommonApi.Format(initDouble, "0.00")
            End If
        End If
        Return rst
    End Function
    Public Shared Function getPrintPriceForSubDishInKitchen(initOrderSubDish As orderSubDish, initDouble As Double, Optional isPrintPrice As Boolean = True) As String
        Dim rst As String = ""
        If isPrintPrice Then
            ' When printing is on, any nonzero price is shown, negatives included.
            If initDouble <> 0 Then
                rst = posCommonApi.Format(initDouble, "0.00")
            End If

        Else
            ' Even with printing off, a sub-dish whose vCookingStyleAction is 4 still shows a
            ' nonzero price.
            If initOrderSubDish.vCookingStyleAction = 4 Then
                If initDouble <> 0 Then
                    rst = posCommonApi.Format(initDouble, "0.00")
                End If
            End If
        End If
        Return rst
    End Function
    Public Shared Function getPrinterLanguage(initSetting As String, initOrderType As String, initDefaultlang As Integer) As returnData
        Dim rstLang = initDefaultlang
        Dim rstPrint As New returnData
        Dim rstTag As String = ""
        ' The check is case-insensitive. A setting containing "all" anywhere makes the "all" tag
        ' apply to every order type.
        If initSetting.ToLower.Contains("all") Then
            rstTag = posCommonApi.getSingleTagXml(initSetting, "all")
        Else
            rstTag = posCommonApi.getSingleTagXml(initSetting, initOrderType)
        End If
        ' An empty tag leaves vIsPrint and vLangaugage at returnData's own defaults, so this
        ' printer does not print for the order type. rstLang is never used.
        If rstTag <> "" Then
            rstPrint.vLangaugage = posCommonApi.Val(rstTag)
            rstPrint.vIsPrint = True
        End If
        ' Only languages 0 to 2 are accepted. A tag value of 5 falls back to initDefaultlang.
        If rstPrint.vLangaugage > 2 Or rstPrint.vLangaugage < 0 Then
            rstPrint.vLangaugage = initDefaultlang
        End If
        Return rstPrint
    End Function

    Public Shared Function getPrinterDeviceName(initPrinterIndex As Integer, Optional initPreferDeviceName As String = "") As String
        Dim rst As String
        ' The first pass prefers the entry whose index and device name both match. The second pass
        ' takes the first entry in rstAllPrinter with the index. With no match the result is an
        ' empty string.
        If initPreferDeviceName <> "" Then
            For Each item In defineVariable.rstAllPrinter
                If item.vIndex = initPrinterIndex And item.vDeviceName = initPreferDeviceName Then
                    rst = item.vDeviceName
                    Return rst
                End If
            Next

        End If

        ' When several printers share an index, their order in rstAllPrinter decides which name is
        ' returned.
        For Each item In defineVariable.rstAllPrinter
            If item.vIndex = initPrinterIndex Then
                rst = item.vDeviceName
                Return rst
            End If
        Next
        rst = ""
        Return rst
    End Function
    ''' <summary>
    ''' Uses the same two-pass lookup as getPrinterDeviceName but returns the description. A name
    ''' passed in initPreferDeviceName is matched against vDeviceName, not vDescription.
    ''' </summary>
    Public Shared Function getPrinterDeviceNameDescription(initPrinterIndex As Integer, Optional initPreferDeviceName As String = "") As String
        Dim rst As String
        If initPreferDeviceName <> "" Then
            For Each item In defineVariable.rstAllPrinter
                If item.vIndex = initPrinterIndex And item.vDeviceName = initPreferDeviceName Then
                    rst = item.vDescription
                    Return rst
                End If
            Next

        End If

        For Each item In defineVariable.rstAllPrinter
            If item.vIndex = initPrinterIndex Then
                rst = item.vDescription
                Return rst
            End If
        Next
        rst = ""
        Return rst
    End Function
    Public Shared Function isBeforeDinnerTime(initStartTime As Date) As Boolean
        Dim rst As Boolean
        ' The dinner boundary is the lunch end on initStartTime's own calendar date.
        Dim initDinnerStartTime As Date = getRstLunchEndTimeSession(initStartTime)
        ' Only a positive minute difference from initStartTime to that boundary gives True.
        ' Otherwise rst keeps its default of False.
        If posCommonApi.DateDiff(posCommonApi.DateInterval.Minute, initStartTime, initDinnerStartTime) > 0 Then
            rst = True

        End If
        Return rst
    End Function
    Public Shared Function isChineseCharacter(initChar As Char) As Boolean
        Dim rst As Boolean = False
        ' The OtherLetter category holds CJK ideographs, but also uncased letters of other scripts
        ' such as kana, Hebrew, Arabic and Thai. All of those return True as well.
        If Char.GetUnicodeCategory(initChar) = Globalization.UnicodeCategory.OtherLetter Then
            rst = True
        End If
        Return rst
    End Function
    Public Shared Function isAllowToAddCookingStyleActionList(initString As String, initCookingStyleAction As Integer) As Boolean
        Dim rst As Boolean
        Dim initKey = "CookingStyleOption"
        Dim rstStr As String = ""
        Dim rstBoolean As Boolean = False
        ' When specific cooking-style actions are not enabled, every action is allowed.
        If posCommonApi.isEnableUseSpecificCookingStyleAction(initString) Then
            rstStr = posCommonApi.getSingleTagXml(initString, initKey)
            Try
                ' The action number names the tag inside the CookingStyleOption block. An empty or
                ' non-boolean value makes CBool throw, so a missing entry means not allowed.
                rstBoolean = CBool(posCommonApi.getSingleTagXml(rstStr, initCookingStyleAction))

            Catch ex As Exception
                rstBoolean = False
            End Try
            rst = rstBoolean
        Else
            rst = True
        End If
        Return rst
    End Function
    Public Shared Function isPrintToKitchen(initOrderType As String) As Boolean
        Dim rst As Boolean
        ' Matching is case-sensitive. An unlisted order type leaves rst at False, so nothing goes
        ' to the kitchen.
        Select Case initOrderType
            Case "Bar"
                rst = defineVariable.restaurant.vIsBarInPrintKitchen
            Case "Delivery"
                rst = defineVariable.restaurant.vIsDeliveryPrintKitchen
            Case "DineIn"
                rst = defineVariable.restaurant.vIsDineInPrintKitchen
            Case "PickUp"
                rst = defineVariable.restaurant.vIsPickUpPrintKitchen
            Case "Stay"
                rst = defineVariable.restaurant.vIsStayPrintKitchen
            Case "ToGo"
                rst = defineVariable.restaurant.vIsToGoPrintKitchen

        End Select
        Return rst
    End Function
    ''' <summary>
    ''' Languages other than 0 and 1 get the literal "Packing" rather than a configured name.
    ''' </summary>
    Public Shared Function getPackingName(initLang As Integer) As String
        Dim rst As String = "Packing"
        If initLang = 0 Then
            rst = defineVariable.packingP.vName(0)
        ElseIf initLang = 1 Then
            rst = defineVariable.packingP.vName(1)

        End If
        Return rst
    End Function
    Public Shared Function getContinueName(initLang As Integer) As String
        ' Languages other than 0 and 1 fall back to the first configured name.
        Dim rst = defineVariable.continueNameP.vName(0)
        If initLang = 0 Then
            rst = defineVariable.continueNameP.vName(0)
        ElseIf initLang = 1 Then
            rst = defineVariable.continueNameP.vName(1)
        End If
        Return rst
    End Function
    Public Shared Function getCitonTransationType(initMethod As String) As String
        Dim rst As String = initMethod
        ' Both sides are lowercased, so "WECHAT" matches too. Methods that are not listed pass
        ' through unchanged.
        Select Case initMethod.ToLower
            Case "Wechat".ToLower
                rst = defineVariable.tranTypeWeChat
            Case "Alipay".ToLower
                rst = defineVariable.trantypeAliPay
            Case "WeChat Refund".ToLower
                rst = defineVariable.tranTypeWeChatRefund
            Case "Ali Refund".ToLower
                rst = defineVariable.trantypeAliPayRefund
        End Select
        Return rst
    End Function
    Public Shared Function getChildrenAgeList(initChildrenXml As String) As List(Of Double)
        Dim rst As New List(Of Double)()
        Dim tempChild1 As Double
        Dim tempChild2 As Double
        Dim tempChild3 As Double
        Dim tempChild4 As Double
        Dim tempChild5 As Double
        With initChildrenXml
            ' Each age tag is read, converted to a number and rounded to two decimals.
            tempChild1 = posCommonApi.myMathRound(posCommonApi.Val(posCommonApi.getSingleTagXml(initChildrenXml, "Child1Age")), 2)
            tempChild2 = posCommonApi.myMathRound(posCommonApi.Val(posCommonApi.getSingleTagXml(initChildrenXml, "Child2Age")), 2)
            tempChild3 = posCommonApi.myMathRound(posCommonApi.Val(posCommonApi.getSingleTagXml(initChildrenXml, "Child3Age")), 2)
            tempChild4 = posCommonApi.myMathRound(posCommonApi.Val(posCommonApi.getSingleTagXml(initChildrenXml, "Child4Age")), 2)
            tempChild5 = posCommonApi.myMathRound(posCommonApi.Val(posCommonApi.getSingleTagXml(initChildrenXml, "Child5Age")), 2)
            ' Only positive ages are kept, in tag order, and gaps are skipped. Child1Age 5, a
            ' missing Child2Age and Child3Age 3.5 give [5, 3.5].
            If tempChild1 > 0 Then
                rst.Add(tempChild1)
            End If
            If tempChild2 > 0 Then
                rst.Add(tempChild2)
            End If
            If tempChild3 > 0 Then
                rst.Add(tempChild3)
            End If
            If tempChild4 > 0 Then
                rst.Add(tempChild4)
            End If
            If tempChild5 > 0 Then
                rst.Add(tempChild5)
            End If

        End With

        Return rst
    End Function
    Public Shared Function getAutoAccessoryCount(initAutoAccessoryFoodType As String) As Integer
        Dim rst As Integer = 0
        Try
            If initAutoAccessoryFoodType <> "" Then
                ' The result counts comma-separated pieces, empty ones included. "a,b" gives 2 and
                ' "a,b," gives 3. An empty string returns 0 without splitting.
                rst = initAutoAccessoryFoodType.Split(",").Count
            End If


        Catch ex As Exception
        End Try

        Return rst
    End Function
    Public Shared Function getAllMenuDishAdvancePrice(initOrderType As String, initStrAdvancePrice As String) As Double()
        Dim rstStr As String = ""
        ' Bound 10 makes an array of eleven slots, indexes 0 to 10. Any slot not filled stays 0.
        Dim rstDouble(10) As Double
        ' Method 2 switches to price tags for each order type. Any other method uses shared
        ' dine-in and dine-out groups.
        If CInt(posCommonApi.Val(posCommonApi.getSingleTagXml(initStrAdvancePrice, "typeAdvancePriceMethod"))) = 2 Then
            rstDouble = getAllMenuDishAdvancePrice2(initOrderType, initStrAdvancePrice)
            Return rstDouble
        End If
        ' Bar, DineIn and Stay share the dine-in tiers, and PickUp, ToGo and Delivery share the
        ' dine-out tiers. Any other order type returns eleven zeros.
        If initOrderType = "Bar" Or initOrderType = "DineIn" Or initOrderType = "Stay" Then
            If isLunchTime() Then
                rstStr = posCommonApi.getSingleTagXml(initStrAdvancePrice, "dineInLunch")
                For i = 0 To 10
                    ' Each slot i is read from the tag named by the number i inside the chosen
                    ' session block.
                    rstDouble(i) = posCommonApi.Val(posCommonApi.getSingleTagXml(rstStr, i))
                Next
            Else
                rstStr = posCommonApi.getSingleTagXml(initStrAdvancePrice, "dineInDiner")
                For i = 0 To 10
                    rstDouble(i) = posCommonApi.Val(posCommonApi.getSingleTagXml(rstStr, i))
                Next
            End If
        ElseIf initOrderType = "PickUp" Or initOrderType = "ToGo" Or initOrderType = "Delivery" Then
            If isLunchTime() Then
                rstStr = posCommonApi.getSingleTagXml(initStrAdvancePrice, "dineOutLunch")
                For i = 0 To 10
                    rstDouble(i) = posCommonApi.Val(posCommonApi.getSingleTagXml(rstStr, i))
                Next

            Else
                rstStr = posCommonApi.getSingleTagXml(initStrAdvancePrice, "dineOutDiner")
                For i = 0 To 10
                    rstDouble(i) = posCommonApi.Val(posCommonApi.getSingleTagXml(rstStr, i))
                Next
            End If
        End If

        Return rstDouble
    End Function
    Public Shared Function getAllMenuDishAdvancePrice2(initOrderType As String, initStrAdvancePrice As String) As Double()
        Dim rstStr As String = ""
        Dim rstDouble(10) As Double
        ' Every order type has its own lunch and dinner tag pair, named with a capitalised prefix.
        ' Matching is case-sensitive, and an unlisted type returns eleven zeros.
        Select Case initOrderType
            Case "DineIn"
                If isLunchTime() Then
                    rstStr = posCommonApi.getSingleTagXml(initStrAdvancePrice, "DineInLunch")
                    For i = 0 To 10
                        rstDouble(i) = posCommonApi.Val(posCommonApi.getSingleTagXml(rstStr, i))
                    Next
                Else
                    rstStr = posCommonApi.getSingleTagXml(initStrAdvancePrice, "DineInDiner")
                    For i = 0 To 10
                        rstDouble(i) = posCommonApi.Val(posCommonApi.getSingleTagXml(rstStr, i))
                    Next
                End If
            Case "Bar"
                If isLunchTime() Then
                    rstStr = posCommonApi.getSingleTagXml(initStrAdvancePrice, "BarLunch")
                    For i = 0 To 10
                        rstDouble(i) = posCommonApi.Val(posCommonApi.getSingleTagXml(rstStr, i))
                    Next
                Else
                    rstStr = posCommonApi.getSingleTagXml(initStrAdvancePrice, "BarDiner")
                    For i = 0 To 10
                        rstDouble(i) = posCommonApi.Val(posCommonApi.getSingleTagXml(rstStr, i))
                    Next
                End If
            Case "Stay"
                If isLunchTime() Then
                    rstStr = posCommonApi.getSingleTagXml(initStrAdvancePrice, "StayLunch")
                    For i = 0 To 10
                        rstDouble(i) = posCommonApi.Val(posCommonApi.getSingleTagXml(rstStr, i))
                    Next
                Else
                    rstStr = posCommonApi.getSingleTagXml(initStrAdvancePrice, "StayDiner")
                    For i = 0 To 10
                        rstDouble(i) = posCommonApi.Val(posCommonApi.getSingleTagXml(rstStr, i))
                    Next
                End If
            Case "ToGo"
                If isLunchTime() Then
                    rstStr = posCommonApi.getSingleTagXml(initStrAdvancePrice, "ToGoLunch")
                    For i = 0 To 10
                        rstDouble(i) = posCommonApi.Val(posCommonApi.getSingleTagXml(rstStr, i))
                    Next
                Else
                    rstStr = posCommonApi.getSingleTagXml(initStrAdvancePrice, "ToGoDiner")
                    For i = 0 To 10
                        rstDouble(i) = posCommonApi.Val(posCommonApi.getSingleTagXml(rstStr, i))
                    Next
                End If
            Case "PickUp"
                If isLunchTime() Then
                    rstStr = posCommonApi.getSingleTagXml(initStrAdvancePrice, "PickUpLunch")
                    For i = 0 To 10
                        rstDouble(i) = posCommonApi.Val(posCommonApi.getSingleTagXml(rstStr, i))
                    Next
                Else
                    rstStr = posCommonApi.getSingleTagXml(initStrAdvancePrice, "PickUpDiner")
                    For i = 0 To 10
                        rstDouble(i) = posCommonApi.Val(posCommonApi.getSingleTagXml(rstStr, i))
                    Next
                End If
            Case "Delivery"
                If isLunchTime() Then
                    rstStr = posCommonApi.getSingleTagXml(initStrAdvancePrice, "DeliveryLunch")
                    For i = 0 To 10
                        rstDouble(i) = posCommonApi.Val(posCommonApi.getSingleTagXml(rstStr, i))
                    Next
                Else
                    rstStr = posCommonApi.getSingleTagXml(initStrAdvancePrice, "DeliveryDiner")
                    For i = 0 To 10
                        rstDouble(i) = posCommonApi.Val(posCommonApi.getSingleTagXml(rstStr, i))
                    Next
                End If

        End Select
        Return rstDouble
    End Function
    Public Shared Function isDishPrinterKitchenByTableGroup(initOrder As order, initPrinterDeviceName As String) As Boolean
        Dim rst As Boolean = False
        Dim tempList As New List(Of String)
        Dim tempTableGroup As New tableGroup
        Try
            ' Only the first table of the order decides the group. If the lookup throws, for
            ' example when the order has no tables, the freshly created tableGroup is used
            ' instead.
            tempTableGroup = getTableGroupByTableID(getTableIDToArrayList(initOrder.vTables)(0))
        Catch ex As Exception

        End Try


        ' Kitchen setting 0, or a group with no ID, prints on every printer.
        If tempTableGroup.vKitchenSetting = 0 Or tempTableGroup.vID = "" Then
            rst = True

        ElseIf tempTableGroup.vID <> "" Then
            If tempTableGroup.vKitchenSetting = 1 Then
                ' Under setting 1 the test is a case-insensitive substring check against the whole
                ' vKitchenPrinterExName text. Any other setting gives False.
                If tempTableGroup.vKitchenPrinterExName.ToLower.Contains(initPrinterDeviceName.ToLower) Then
                    rst = True

                End If

            End If

        End If
        Return rst
    End Function
    ''' <summary>
    ''' Returns the device to use instead of initPrinterDeviceName for the order's first table
    ''' group. The redirect is the group's vXmlPrinterSetting tag named after that device. When
    ''' there is no group or the tag is empty, the name passed in is kept.
    ''' </summary>
    Public Shared Function getDishPrinterKitchenByTableGroupAdvanceSetting(initOrder As order, initPrinterDeviceName As String) As String
        Dim rst As String

        Dim tempList As New List(Of String)
        Dim tempTableGroup As New tableGroup
        Dim tempXml As String = ""
        rst = initPrinterDeviceName
        Try
            ' A failed lookup keeps the new tableGroup, the same as in
            ' isDishPrinterKitchenByTableGroup.
            tempTableGroup = getTableGroupByTableID(getTableIDToArrayList(initOrder.vTables)(0))
        Catch ex As Exception

        End Try

        If tempTableGroup.vID = "" Then

            rst = initPrinterDeviceName


        Else

            tempXml = posCommonApi.getSingleTagXml(tempTableGroup.vXmlPrinterSetting, initPrinterDeviceName)
            If tempXml = "" Then
                rst = initPrinterDeviceName
            Else
                rst = tempXml

            End If

        End If


        Return rst
    End Function
    Public Shared Function isDiscountItem(initDiscID As String) As Boolean
        Dim rst As Boolean
        ' The marker is matched literally and with case, so any differently written tag is not
        ' treated as a discount.
        If initDiscID.Contains("<Disc>Disc</Disc>") Then
            rst = True
        Else
            rst = False
        End If
        Return rst
    End Function
    Public Shared Function getDiscountType(initComment As String) As Integer
        Dim rst As Integer = 0
        Try
            ' Any failure while reading or converting DiscType gives 0.
            rst = posCommonApi.Val(posCommonApi.getSingleTagXml(initComment, "DiscType"))

        Catch ex As Exception
            rst = 0
        End Try
        Return rst
    End Function
    Public Shared Function getItemDiscountPrice(initOrderDish As orderDish, initOrderRequest As orderSubDish) As Double
        Dim rst As Double
        Dim tempP As String = ""
        Dim initPercentage As Double = 0
        If initOrderRequest.vItemID.Contains("<Disc>Disc</Disc>") Then
            ' The P tag holds either a percentage such as "10%" or a fixed amount for each unit.
            tempP = posCommonApi.getSingleTagXml(initOrderRequest.vItemID, "P")
            If tempP.Contains("%") Then
                ' A percentage applies to vPrice and ignores the request quantity. If
                ' getPercentageOff yields 10 from "10%", a price of 20 gives 2.00.
                initPercentage = posCommonApi.myMathRound(initOrderDish.vPrice * (posCommonApi.Val(posCommonApi.getPercentageOff(tempP)) / 100), 2)
            Else
                ' A fixed amount is rounded first and then multiplied by quantity: quantity 2 and
                ' P "1.5" give 3.
                initPercentage = initOrderRequest.vQuantity * posCommonApi.myMathRound(posCommonApi.Val(tempP), 2)

            End If
        End If

        ' The value is negated so it can be added as a price reduction. A request without the
        ' marker gives a zero amount.
        rst = initPercentage * -1
        Return rst
    End Function
    Public Shared Function getRstSupperStartTimeSession(initStartDate As Date) As Date
        Dim rst As Date

        ' Supper starts one second after the dinner end on the same date, continuing the chain of
        ' sessions.
        rst = getRstDinnerEndTimeSession(initStartDate).AddSeconds(1)

        Return rst
    End Function

End Class

' Builds the text and lookups used when printing orders and filling the order-taking screen,
' reading the shared settings in defineVariable.restaurant and the menu lists in defineVariable.
' Print helpers turn amounts into tip suggestion lines, pick display names by language index (1
' selects the second name, 0 and most other values the first), and merge matching dishes into
' cloned copies before printing. Payment helpers check user permissions, suggest a bill for change
' and cap reward points against what an order can absorb. Menu helpers fetch dishes and sub items
' by ID, and the sub item list builders always finish by passing their result through sortMenuItem
' so entries come out ordered by position.
Imports System.Drawing.Printing
Imports Newtonsoft.Json

Partial Public Class takeOrderFunction
    ''' <summary>
    ''' Returns the tip suggestion block for a receipt, or an empty list when the flag for a
    ''' recognised order type is off. Percent entries are paired two per line with a tab between
    ''' them, and a header name is inserted once before the first finished pair. For example, with
    ''' "15%,18%,20%" and a base of 100 you get the header, then "15% = $15.00&lt;tab&gt;18% =
    ''' $18.00", then "20% = $20.00", then any note lines.
    ''' </summary>
    Public Shared Function getTipSugguestionLine(ByVal initTotal As Double, ByVal initTax As Double, ByVal initOrderType As String) As List(Of String)

        Dim arrSugguestionString() As String
        ' Entries without a "%" are skipped in the loop below, so other text in the setting
        ' produces no lines.
        arrSugguestionString = defineVariable.restaurant.vTipSuggestionText.Split(",")

        Dim listReturn As New List(Of String)
        Dim strTempLine As String = ""
        Dim doubleTotalTemp As Double = 0
        With defineVariable.restaurant
            ' The base for the percentages is the total as given when tax is included, otherwise
            ' the total minus the tax.
            If .vTipSuggestionIncludeTax = True Then
                doubleTotalTemp = initTotal
            Else
                doubleTotalTemp = initTotal - initTax
            End If

            ' Order types not named here match no case, so they still get suggestions.
            Select Case initOrderType
                Case "Bar"
                    If .vBarTipSuggestion = False Then
                        Return listReturn
                    End If
                Case "Delivery"
                    If .vDeliveryTipSuggestion = False Then
                        Return listReturn
                    End If
                Case "DineIn"
                    If .vDineInTipSuggestion = False Then
                        Return listReturn
                    End If
                Case "PickUp"
                    If .vPickUpTipSuggestion = False Then
                        Return listReturn
                    End If
                Case "Stay"
                    If .vStayTipSuggestion = False Then
                        Return listReturn
                    End If
                Case "ToGo"
                    If .vToGoTipSuggestion = False Then
                        Return listReturn
                    End If
            End Select

        End With

        For intRow = 0 To arrSugguestionString.Count - 1
            ' Val reads the leading number of the entry, so "18%" gives 18 and the percent sign is
            ' ignored.
            If arrSugguestionString(intRow).Contains("%") Then
                Try
                    ' An empty strTempLine means this entry starts a new pair, so it is held until
                    ' the second entry of the pair arrives.
                    If strTempLine = "" Then
                        strTempLine &= Val(arrSugguestionString(intRow)) & "% = " & FormatCurrency(myMathRound(doubleTotalTemp * (Val(arrSugguestionString(intRow)) / 100), 2))
                    Else
                        strTempLine &= vbTab & Val(arrSugguestionString(intRow)) & "% = " & FormatCurrency(myMathRound(doubleTotalTemp * (Val(arrSugguestionString(intRow)) / 100), 2))
                        ' The header is added only once, before the first completed pair. A single
                        ' percent entry on its own is therefore added without it.
                        If listReturn.Count = 0 Then
                            listReturn.Add(defineVariable.tipSuggestionNameP.vName(0))
                        End If
                        listReturn.Add(strTempLine)
                        strTempLine = ""
                    End If
                Catch ex As Exception

                End Try
            End If
        Next

        Dim intCount As Integer = listReturn.Count
        ' An odd entry left over from the pairing loop becomes its own line.
        If strTempLine <> "" Then
            listReturn.Add(strTempLine)
        End If

        If defineVariable.restaurant.vTipSuggestionNote <> "" Then
            Dim arrNote() As String
            ' Note lines are split on line feed, and empty lines are dropped. They are added after
            ' the suggestions, so they only appear when the order type's flag did not cause an
            ' early return.
            arrNote = defineVariable.restaurant.vTipSuggestionNote.Split(vbLf)
            For intRow = 0 To arrNote.Count - 1
                If arrNote(intRow) <> "" Then
                    listReturn.Add(arrNote(intRow))
                End If
            Next
        End If
        Return listReturn
    End Function


    ''' <summary>
    ''' Maps the type codes 0, 2 and 1 to their matching restaurant flag. Any other code, or a
    ''' cleared flag, returns False.
    ''' </summary>
    Public Shared Function isPrintRedColor(ByVal initType As Integer) As Boolean
        Dim booReturn As Boolean = False
        If initType = 0 And defineVariable.restaurant.vIsPrintColorForWith Then
            booReturn = True
        ElseIf initType = 2 And defineVariable.restaurant.vIsPrintColorForIngredia Then
            booReturn = True
        ElseIf initType = 1 And defineVariable.restaurant.vIsPrintColorForRequest Then
            booReturn = True
        End If
        Return booReturn
    End Function

    ''' <summary>
    ''' Checks whether every character has a code of 127 or below, returning False at the first one
    ''' above it. An empty string returns True.
    ''' </summary>
    Public Shared Function isStandardCharacter(ByVal initString As String) As Boolean
        For Each cCharacter As Char In initString
            Try
                If AscW(cCharacter) < 0 Or AscW(cCharacter) > 127 Then
                    Return False
                End If
            Catch ex As Exception

            End Try
        Next
        Return True
    End Function

    ''' <summary>
    ''' Joins the order number name to the invoice number's default string form, for example 12
    ''' gives "...12" and 12.5 gives "...12.5". Any language other than 1 uses the first name.
    ''' </summary>
    Public Shared Function getInvoiceHeaderName(ByVal initInvoiceNo As Double, ByVal initLang As Integer) As String
        Dim strReturn As String = ""
        If initLang = 0 Then
            strReturn = defineVariable.orderNumberP.vName(0) & initInvoiceNo
        ElseIf initLang = 1 Then
            strReturn = defineVariable.orderNumberP.vName(1) & initInvoiceNo
        Else
            strReturn = defineVariable.orderNumberP.vName(0) & initInvoiceNo
        End If
        Return strReturn
    End Function

    ''' <summary>
    ''' The literal "Print" is kept only when initLang is neither 0 nor 1.
    ''' </summary>
    Public Shared Function getPrintName(ByVal initLang As Integer) As String
        Dim strReturn As String = "Print"
        If initLang = 0 Then
            strReturn = defineVariable.printNameP.vName(0)
        ElseIf initLang = 1 Then
            strReturn = defineVariable.printNameP.vName(1)
        End If
        Return strReturn
    End Function

    ''' <summary>
    ''' Merges dishes that share item, size and type into one printed line. Each first occurrence is
    ''' deep cloned, so the merging done by groupSilimarDish changes only the clones and leaves
    ''' initOrder's dishes alone. For example, two lines of the same item and size with quantities 1
    ''' and 2 and prices 5 and 10 become one line with quantity 3, price 15 and both sets of sub
    ''' dishes.
    ''' </summary>
    Public Shared Function groupOrderDishForPrint(ByVal initOrder As order) As List(Of orderDish)
        Dim listReturn As New List(Of orderDish)
        For Each cOrderDish As orderDish In initOrder.vDish
            If groupSilimarDish(listReturn, cOrderDish) = False Then
                listReturn.Add(cOrderDish.DeepClone())
            End If
        Next
        Return listReturn
    End Function

    ''' <summary>
    ''' Finds the first entry with the same item ID, size and type and merges initDish into it in
    ''' place, adding quantity and price and appending its sub dishes. Returns False when there is
    ''' no match, leaving the caller to add the dish.
    ''' </summary>
    Public Shared Function groupSilimarDish(ByVal initListDish As List(Of orderDish), ByVal initDish As orderDish) As Boolean
        For Each cDish In initListDish
            If cDish.vItemID = initDish.vItemID And cDish.vSize = initDish.vSize And cDish.vType = initDish.vType Then
                cDish.vQuantity += initDish.vQuantity
                cDish.vPrice += initDish.vPrice
                'Add sub dish
                For Each cSubDish In initDish.vSubDish
                    cDish.vSubDish.Add(cSubDish)
                Next
                Return True
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' Resolves a sub dish to its display name by type. Types other than the three handled here
    ''' fall back to the raw item ID.
    ''' </summary>
    Public Shared Function getSubDishName(ByVal initSubDish As orderSubDish, ByVal initLang As Integer) As String
        Dim strReturn As String = initSubDish.vItemID

        Select Case initSubDish.vType
            Case defineVariable.subDishType.accessory
                strReturn = getAccessoryName(initSubDish.vItemID, initLang)
            Case defineVariable.subDishType.cookingStyle
                strReturn = getCookingStyleName(initSubDish.vItemID, initLang)
            Case defineVariable.subDishType.request
                strReturn = getRequestName(initSubDish.vItemID, initLang, initSubDish)
        End Select

        Return strReturn
    End Function

    ''' <summary>
    ''' Whole invoice numbers are padded to at least four digits (42 gives "0042", 12345 stays
    ''' "12345"), and fractional ones get three decimals (42.5 gives "42.500").
    ''' </summary>
    Public Shared Function getBarcodeFormat(ByVal initInvoiceNo As Double) As String
        Dim strReturn As String = ""
        If initInvoiceNo - CInt(initInvoiceNo) = 0 Then
            strReturn = Format(initInvoiceNo, "0000")
        Else
            strReturn = Format(initInvoiceNo, "0.000")
        End If

        Return strReturn
    End Function

    ''' <summary>
    ''' Creates a text-only dish line that carries initText in vItemID, with quantity 1 and price 0,
    ''' so it can sit in a dish list for printing. getDishSizeName has no branch for size 5 and
    ''' returns an empty size name for it.
    ''' </summary>
    Public Shared Function buildLineForOnTopDishForPrint(ByVal initText As String) As orderDish
        Dim cReturnDish As New orderDish
        With cReturnDish
            .vOrderID = ""
            .vOrderDishID = ""
            .vQuantity = 1
            .vPrice = 0
            .vItemID = initText
            .vChangeStatus = ""
            .vStatus = ""
            .vClickTime = Date.Now
            .vModifyBy = ""
            .vDeletedBy = ""
            .vSize = 5  'Display name ONTOP
        End With
        Return cReturnDish
    End Function

    ''' <summary>
    ''' Case-sensitive exact match against the five card type strings. booReturn starts as False, so
    ''' any other string returns False.
    ''' </summary>
    Public Shared Function isCreditCard(ByVal initPaymentType As String) As Boolean
        Dim booReturn As Boolean
        If initPaymentType = "Amex" Or
            initPaymentType = "Discover" Or
            initPaymentType = "MasterCard" Or
            initPaymentType = "OtherCreditCard" Or
            initPaymentType = "Visa" Then
            booReturn = True
        End If
        Return booReturn
    End Function

    ''' <summary>
    ''' A user with vDoCashier may take every payment type. Otherwise the permission depends on the
    ''' payment group: cash, credit card, gift card, or the misc/debit/check group. Payment types
    ''' outside these groups return False.
    ''' </summary>
    Public Shared Function isPrivilegePay(ByVal initUserInfo As userInfo, ByVal initPaymentType As String) As Boolean
        Dim booReturn As Boolean = False
        With initUserInfo
            If .vDoCashier = True Then
                booReturn = True
            Else
                If initPaymentType = "Cash" Then
                    If .vDoCash = True Then booReturn = True
                ElseIf isCreditCard(initPaymentType) Then
                    If .vDoCreditCard = True Then booReturn = True
                ElseIf initPaymentType = "GiftCard" Then
                    If initUserInfo.vDoGift = True Then booReturn = True
                ElseIf initPaymentType = "Misc" Or
                    initPaymentType = "Misc2" Or
                    initPaymentType = "Misc3" Or
                    initPaymentType = "Debit" Or
                    initPaymentType = "Check" Then
                    If .vDoOtherCard = True Then booReturn = True
                End If
            End If
        End With
        Return booReturn
    End Function

    ''' <summary>
    ''' Looks up the restaurant's after-pay send-to-kitchen flag for the order type. Unrecognised
    ''' types return False.
    ''' </summary>
    Public Shared Function isAllowAfterPaySendKitchen(ByVal initOrderType As String) As Boolean
        Dim booReturn As Boolean = False
        With defineVariable.restaurant
            If initOrderType = "ToGo" Then
                booReturn = .vTogoAfterPaySendKitchen
            ElseIf initOrderType = "PickUp" Then
                booReturn = .vPickUpAfterPaySendKitchen
            ElseIf initOrderType = "Stay" Then
                booReturn = .vStayAfterPaySendKitchen
            ElseIf initOrderType = "DineIn" Then
                booReturn = .vDineAfterPaySendKitchen
            ElseIf initOrderType = "Bar" Then
                booReturn = .vBarAfterPaySendKitchen
            ElseIf initOrderType = "Delivery" Then
                booReturn = .vDeliveryAfterPaySendKitchen
            End If
        End With
        Return booReturn
    End Function

    ''' <summary>
    ''' Suggests a bill amount for giving change. The amount is rounded to the nearest ten; if that
    ''' rounded up, the ten itself is returned, otherwise one bill is added, and two bills are added
    ''' when the remainder is above 5. For example, with a bill of 20, when myMathRound(2.34, 0)
    ''' gives 2, an amount of 23.40 has divided 20 and remainder 3.40, so 40 is returned. An amount
    ''' of 27 rounds to 30 with remainder -3, so 30 is returned.
    ''' </summary>
    Public Shared Function getBillForChange(ByVal initAmount As Double, ByVal initBillAmount As Double) As Double
        Dim doubleReturn As Double = 0
        Dim doubleDivided As Double = 0
        Dim doubleRemain As Double = 0
        Try
            doubleDivided = myMathRound(initAmount / 10, 0) * 10
            doubleRemain = myMathRound(initAmount - doubleDivided, 2)
            If doubleRemain < 0 Then
                doubleReturn = doubleDivided

            ElseIf doubleRemain <= 5 Then
                doubleReturn = doubleDivided + initBillAmount

            Else
                doubleReturn = doubleDivided + (initBillAmount + initBillAmount)
            End If
        Catch ex As Exception
            ' If anything in the calculation throws, the amount is passed back unchanged.
            doubleReturn = initAmount
        End Try
        Return myMathRound(doubleReturn, 2)

    End Function

    ''' <summary>
    ''' Caps the reward points that can be used on an order. The usable amount is the subtotal minus
    ''' both discounts, plus tax when after-tax discounts are enabled. Points are worth points
    ''' divided by vRewardConvertRate, and when that is more than the usable amount the cap is the
    ''' usable amount times the rate. For example, with a rate of 10, 500 points are worth 50.00, so
    ''' with 30 usable the result is 300.
    ''' </summary>
    Public Shared Function getMaxRewardPointForUseOrder(ByVal initOrder As order, ByVal initCurrentRewardPoint As Double) As Double
        Dim doubleCanUseAmount As Double
        Dim doubleReturn As Double = 0
        doubleCanUseAmount = initOrder.vSubTotal - initOrder.vDiscount - initOrder.vVipDiscount
        If defineVariable.restaurant.vIsAfterTaxCouponDisc Then
            doubleCanUseAmount += initOrder.vTax
        End If
        If myMathRound(initCurrentRewardPoint / defineVariable.restaurant.vRewardConvertRate, 2) > doubleCanUseAmount Then
            doubleReturn = myMathRound(doubleCanUseAmount * defineVariable.restaurant.vRewardConvertRate, 2)
        Else
            doubleReturn = initCurrentRewardPoint
        End If
        Return doubleReturn
    End Function

    ''' <summary>
    ''' Converts points to a money amount by the same rate, rounded to cents: 500 points at a rate
    ''' of 10 gives 50.00.
    ''' </summary>
    Public Shared Function getCouponAmountFromRewardPoint(ByVal initCurrentRewardPoint As Double) As Double
        Return myMathRound(initCurrentRewardPoint / defineVariable.restaurant.vRewardConvertRate, 2)
    End Function

    ''' <summary>
    ''' Size codes 0 to 4 and 6 to 10 each have a name pair. Code 5 and any other value give an
    ''' empty string, and any language other than 1 uses the first name.
    ''' </summary>
    Public Shared Function getDishSizeName(ByVal initSize As Integer, ByVal initLang As Integer) As String
        If initSize = 0 Then
            If initLang = 1 Then
                Return defineVariable.smallP.vName(1)
            Else
                Return defineVariable.smallP.vName(0)
            End If
        ElseIf 1 = initSize Then
            If initLang = 1 Then
                Return defineVariable.mediumP.vName(1)
            Else
                Return defineVariable.mediumP.vName(0)
            End If
        ElseIf 2 = initSize Then
            If initLang = 1 Then
                Return defineVariable.largeP.vName(1)
            Else
                Return defineVariable.largeP.vName(0)
            End If
        ElseIf 3 = initSize Then
            If initLang = 1 Then
                Return defineVariable.lunchP.vName(1)
            Else
                Return defineVariable.lunchP.vName(0)
            End If
        ElseIf 4 = initSize Then
            If initLang = 1 Then
                Return defineVariable.comboP.vName(1)
            Else
                Return defineVariable.comboP.vName(0)
            End If
        ElseIf 6 = initSize Then
            If initLang = 1 Then
                Return defineVariable.rollP.vName(1)
            Else
                Return defineVariable.rollP.vName(0)
            End If
        ElseIf 7 = initSize Then
            If initLang = 1 Then
                Return defineVariable.hRollP.vName(1)
            Else
                Return defineVariable.hRollP.vName(0)
            End If
        ElseIf 8 = initSize Then
            If initLang = 1 Then
                Return defineVariable.sushiP.vName(1)
            Else
                Return defineVariable.sushiP.vName(0)
            End If
        ElseIf 9 = initSize Then
            If initLang = 1 Then
                Return defineVariable.sashimiP.vName(1)
            Else
                Return defineVariable.sashimiP.vName(0)
            End If
        ElseIf 10 = initSize Then
            If initLang = 1 Then
                Return defineVariable.chefP.vName(1)
            Else
                Return defineVariable.chefP.vName(0)
            End If
        Else
            Return ""
        End If
    End Function

    ''' <summary>
    ''' initItemPrice is used as an index into vDishPrice when advance pricing is off. Otherwise it
    ''' is handed, with the order type, to getAdvancePrice. Either way the result is rounded to two
    ''' decimals.
    ''' </summary>
    Public Shared Function getMenuDishPrice(ByVal initMenuDish As menuDish, ByVal initItemPrice As Integer, ByVal initOrderType As String) As Double
        Dim doubleReturn As Double = 0
        If initMenuDish.vIsUseAdvancePrice = False Then
            doubleReturn = initMenuDish.vDishPrice(initItemPrice)
        Else
            doubleReturn = getAdvancePrice(initOrderType, initMenuDish.vStrAdvancePrice, initItemPrice)
        End If
        Return myMathRound(doubleReturn, 2)
    End Function

    ''' <summary>
    ''' Codes 0, 2 and 1 pick the accessory, cooking style and request lookups. Any other code
    ''' returns a newly constructed menuSubDish.
    ''' </summary>
    Public Shared Function getMenuSubDishByID(ByVal initSubDishID As String, ByVal initSubDishType As Integer) As menuSubDish
        Dim cReturnSubDish As New menuSubDish
        Select Case initSubDishType
            Case 0
                cReturnSubDish = getAccessoryByID(initSubDishID)
            Case 2
                cReturnSubDish = getCookingStyleByID(initSubDishID)
            Case 1
                cReturnSubDish = getRequestByID(initSubDishID)
        End Select
        Return cReturnSubDish
    End Function
    ''' <summary>
    ''' Returns the first dish in defineVariable.menu whose item ID matches. When none matches, it
    ''' builds a blank dish with two empty names, empty food type strings and an empty ingredient
    ''' list, so callers can read vDishName(0) and vDishName(1), trim the FT fields and count
    ''' ingredients, as getCurrentListAccessoryForTakeOrderBy does.
    ''' </summary>
    Public Shared Function getMenuDishByID(ByVal initItemID As String) As menuDish
        For Each cMenuDish In defineVariable.menu
            If cMenuDish.vItemID = initItemID Then
                Return cMenuDish
            End If
        Next
        Dim cReturnMenuDish As New menuDish
        If cReturnMenuDish.vItemID Is Nothing Then
            cReturnMenuDish.vDishName = New List(Of String)
            cReturnMenuDish.vDishName.Add("")
            cReturnMenuDish.vDishName.Add("")
            cReturnMenuDish.vAccessoryFT = ""
            cReturnMenuDish.vRequestFT = ""
            cReturnMenuDish.vCookingStyleFt = ""

            cReturnMenuDish.vIngredient = New List(Of dishRelate)
        End If
        Return cReturnMenuDish
    End Function

    ''' <summary>
    ''' Orders a mixed list by position. The distinct positions of food types, dishes and sub dishes
    ''' are collected and sorted, the input list is sorted in place with CMyItemSort, and then items
    ''' are emitted one position at a time. For example, positions 3, 1, 3 give the position-1 item
    ''' followed by both position-3 items. Items of any other type are left out of the result.
    ''' </summary>
    Public Shared Function sortMenuItem(ByVal initMenuArrayList As List(Of Object)) As List(Of Object)
        Dim listUniq As New List(Of Integer)
        Dim listReturn As New List(Of Object)
        Dim cFoodType As New menuFoodType
        Dim cMenuDish As New menuDish
        Dim cSubDish As menuSubDish = New menuSubDish
        Try
            For intRow = 0 To initMenuArrayList.Count - 1
                If TypeOf initMenuArrayList(intRow) Is menuFoodType Then
                    cFoodType = initMenuArrayList(intRow)
                    If listUniq.Contains(cFoodType.vPosition) = False Then
                        listUniq.Add(cFoodType.vPosition)
                    End If
                ElseIf TypeOf initMenuArrayList(intRow) Is menuDish Then
                    cMenuDish = initMenuArrayList(intRow)
                    If listUniq.Contains(cMenuDish.vPosition) = False Then
                        listUniq.Add(cMenuDish.vPosition)
                    End If
                ElseIf TypeOf initMenuArrayList(intRow) Is menuSubDish Then
                    cSubDish = initMenuArrayList(intRow)
                    If listUniq.Contains(cSubDish.vPosition) = False Then
                        listUniq.Add(cSubDish.vPosition)
                    End If
                End If
            Next

            ' The in-place sort changes the order of the caller's list, and that order decides how
            ' items sharing a position appear in the result.
            listUniq.Sort()
            initMenuArrayList.Sort(New CMyItemSort(cMyItemSortType.Position))
            For Each intPosition As Integer In listUniq
                For intIndex = 0 To initMenuArrayList.Count - 1

                    If TypeOf initMenuArrayList(intIndex) Is menuFoodType Then
                        cFoodType = initMenuArrayList(intIndex)
                        If cFoodType.vPosition = intPosition Then
                            listReturn.Add(initMenuArrayList(intIndex))
                        End If
                    ElseIf TypeOf initMenuArrayList(intIndex) Is menuDish Then
                        cMenuDish = initMenuArrayList(intIndex)
                        If cMenuDish.vPosition = intPosition Then
                            listReturn.Add(initMenuArrayList(intIndex))
                        End If
                    ElseIf TypeOf initMenuArrayList(intIndex) Is menuSubDish Then
                        cSubDish = initMenuArrayList(intIndex)
                        If cSubDish.vPosition = intPosition Then
                            listReturn.Add(initMenuArrayList(intIndex))
                        End If
                    End If
                Next
            Next

            Return listReturn
        Catch ex As Exception
            ' On any exception the input list is returned, in whatever order the in-place sort
            ' left it.
            Return initMenuArrayList
        End Try

    End Function

    ''' <summary>
    ''' Same position grouping as the Object overload, limited to food types.
    ''' </summary>
    Public Shared Function sortMenuItem(ByVal initMenuArrayList As List(Of menuFoodType)) As List(Of menuFoodType)
        Dim listUniq As New List(Of Integer)
        Dim listReturn As New List(Of menuFoodType)
        Dim cFoodType As New menuFoodType
        Dim cMenuDish As New menuDish
        Dim cSubDish As menuSubDish = New menuSubDish
        Try
            For intRow = 0 To initMenuArrayList.Count - 1
                If TypeOf initMenuArrayList(intRow) Is menuFoodType Then
                    cFoodType = initMenuArrayList(intRow)
                    If listUniq.Contains(cFoodType.vPosition) = False Then
                        listUniq.Add(cFoodType.vPosition)
                    End If
                End If
            Next

            listUniq.Sort()
            initMenuArrayList.Sort(New CMyItemSort(cMyItemSortType.Position))
            For Each intPosition As Integer In listUniq
                For intIndex = 0 To initMenuArrayList.Count - 1

                    If TypeOf initMenuArrayList(intIndex) Is menuFoodType Then
                        cFoodType = initMenuArrayList(intIndex)
                        If cFoodType.vPosition = intPosition Then
                            listReturn.Add(initMenuArrayList(intIndex))
                        End If
                    End If
                Next
            Next

            Return listReturn
        Catch ex As Exception
            Return initMenuArrayList
        End Try

    End Function
    ''' <summary>
    ''' Builds the accessory choices for a dish. When the dish has more than one ingredient, the
    ''' accessories matching those ingredient IDs are taken in ingredient order, without checking
    ''' vInActive. If none match, or there is at most one ingredient, the choice falls back, in
    ''' order, to the dish's own accessory food type (only when initLinkFoodTypeID is empty), then
    ''' the linked food type, then every active accessory.
    ''' </summary>
    Public Shared Function getCurrentListAccessoryForTakeOrderBy(ByVal initMenuDish As menuDish, Optional initLinkFoodTypeID As String = "") As List(Of Object)
        Dim listForAdd As New List(Of Object)
        listForAdd.Clear()
        If initMenuDish.vIngredient.Count > 1 Then
            Dim cDishRelate As dishRelate
            For Each cDishRelate In initMenuDish.vIngredient
                For intRow = 0 To defineVariable.menuAccessory.Count - 1
                    ' Only the first accessory with the ingredient's ID is taken, because of Exit
                    ' For.
                    If cDishRelate.vSubDishID = defineVariable.menuAccessory(intRow).vItemID Then
                        listForAdd.Add(defineVariable.menuAccessory(intRow))
                        Exit For
                    End If
                Next
            Next
            ' Without a linked food type, a blank vAccessoryFT sends the method to showAll.
            If listForAdd.Count = 0 Then
                If initLinkFoodTypeID = "" Then
                    If initMenuDish.vAccessoryFT.Trim <> "" And initLinkFoodTypeID = "" Then
                        GoTo showByFoodTypeID
                    Else
                        GoTo showAll
                    End If
                Else
                    GoTo showDefaultSubDish
                End If
            Else
                GoTo getSorted
            End If
        ElseIf initMenuDish.vAccessoryFT.Trim <> "" And initLinkFoodTypeID = "" Then
            GoTo showByFoodTypeID
        ElseIf initLinkFoodTypeID <> "" Then
            GoTo showDefaultSubDish
        Else
            GoTo showAll
        End If

showByFoodTypeID:
        Dim strFT As String = ""
        Try
            ' Only the first comma-separated food type code is used, so "12,15" filters by "12".
            ' If the split fails, the untrimmed field is used instead.
            strFT = initMenuDish.vAccessoryFT.Trim.Split(",")(0)
        Catch ex As Exception
            strFT = initMenuDish.vAccessoryFT
        End Try

        For Each cX In defineVariable.menuAccessory
            If strFT = cX.vFoodTypeID AndAlso cX.vInActive = False Then
                listForAdd.Add(cX)
            End If
        Next
        GoTo getSorted

showDefaultSubDish:
        For Each cX In defineVariable.menuAccessory
            ' Both sides are trimmed here, unlike the comparison at showByFoodTypeID. Inactive
            ' accessories are skipped.
            If initLinkFoodTypeID.Trim = cX.vFoodTypeID.Trim AndAlso cX.vInActive = False Then
                listForAdd.Add(cX)
            End If
        Next
        GoTo getSorted

showAll:
        ' When this setting is off, the list stays empty.
        If defineVariable.restaurant.vShowAllSubItemWhenNoItemFound Then
            For intRow = 0 To defineVariable.menuAccessory.Count - 1
                If defineVariable.menuAccessory(intRow).vInActive = False Then
                    listForAdd.Add(defineVariable.menuAccessory(intRow))
                End If
            Next
        End If
getSorted:
        Try
            ' This resolves to the List(Of Object) overload. A sorting error is swallowed and the
            ' list is returned as built.
            listForAdd = sortMenuItem(listForAdd)
        Catch ex As Exception

        End Try
        Return listForAdd
    End Function

    ''' <summary>
    ''' Builds the request choices, using the same ingredient matching as the accessory list but
    ''' without a linked food type. When more than one ingredient exists and none match, a non-blank
    ''' vRequestFT falls through to the food type filter below, and a blank one goes to showAll.
    ''' </summary>
    Public Shared Function getCurrentListRequestForTakeOrderBy(ByVal initMenuDish As menuDish) As List(Of Object)
        Dim listForAdd As New List(Of Object)
        listForAdd.Clear()

        If initMenuDish.vIngredient.Count > 1 Then
            Dim cDishRelate As dishRelate
            For Each cDishRelate In initMenuDish.vIngredient
                For intRow = 0 To defineVariable.menuRequest.Count - 1
                    If cDishRelate.vSubDishID = defineVariable.menuRequest(intRow).vItemID Then
                        listForAdd.Add(defineVariable.menuRequest(intRow))
                        Exit For
                    End If
                Next
            Next
            If listForAdd.Count = 0 Then
                If initMenuDish.vRequestFT.Trim = "" Then GoTo showAll
            Else
                GoTo getSorted
            End If

        ElseIf initMenuDish.vRequestFT.Trim = "" Then
            GoTo showAll
        End If

        ' The whole vRequestFT string is compared, untrimmed, to each request's food type, so a
        ' comma-separated value matches only a request whose food type is identical, and vInActive
        ' is not checked.
        For Each cRequest In defineVariable.menuRequest
            If initMenuDish.vRequestFT = cRequest.vFoodTypeID Then
                listForAdd.Add(cRequest)
            End If
        Next
        GoTo getSorted
showAll:
        ' Unlike the accessory version, every request is added here without an active check.
        If defineVariable.restaurant.vShowAllSubItemWhenNoItemFound Then
            For intRow = 0 To defineVariable.menuRequest.Count - 1
                listForAdd.Add(defineVariable.menuRequest(intRow))
            Next
        End If

getSorted:
        Try
            listForAdd = sortMenuItem(listForAdd)
        Catch ex As Exception

        End Try
        Return listForAdd
    End Function

End Class

' Builds the text shown on each table button from a tableStatus, choosing one of nine layouts by
' restaurant.vDisplayTableOrderTextType. For a table that groups other orders, it replaces that
' layout with a list of every invoice and its status. It also prices a request merged onto an
' order dish: addNewRequestToMergeToOrderDish writes the price into the order dish, while
' getMenuDishAndRequestWithPrice computes a similar unit price and changes nothing. The other
' helpers decide whether printing needs a password and whether a brief receipt is printed, and
' turn a table list into tagged text. All of them read shared settings from
' defineVariable.restaurant instead of taking them as arguments.
Partial Public Class takeOrderFunction
#Region "Take Order"


    ''' <summary>
    ''' get text table for display on table screen
    ''' </summary>
    ''' <returns></returns>
    Public Shared Function getTextForTableDisplay(initTableStatus As tableStatus, Optional initIsBar As Boolean = False, Optional initLanguage As defineVariable.Language = defineVariable.Language.name1, Optional initIsShareTableScreen As Boolean = False) As String
        '#1. create default value for function
        Dim vTextForTable As String = ""
        ' Returns the button text for one table. With no linked tables the layout depends on
        ' vDisplayTableOrderTextType and initIsBar, and a setting outside 0 to 8 leaves the text
        ' empty. initLanguage only affects the status names in the grouped summary.
        ' initIsShareTableScreen adds a '#invoice' first line only in the dine-in layouts of types
        ' 1, 2, 4, 5, 6 and 7.
        Dim vGuest As String = ""

        '#2. check to init default value for sub table list
        Dim isAppend As Boolean = False
        ' These flags record which of the statuses Append, Sent and Check appear among the grouped
        ' orders, so one combined status can be chosen later. They stay False when the table has
        ' no linked orders.
        Dim isSent As Boolean = False
        Dim isCheck As Boolean = False

        ' Any exception inside is swallowed. The method still applies the Float Bar check and
        ' returns whatever text was built before the failure.
        Try
            '--- object
            With initTableStatus
                ' Children are shown after the adult count: vGuest 4 with vChildrenGuestNo 2 gives
                ' '4+2', and zero children gives just '4'.
                If .vChildrenGuestNo > 0 Then
                    vGuest = .vGuest & "+" & .vChildrenGuestNo
                Else
                    vGuest = .vGuest
                End If

                ' Type 0 dine-in text is '#invoice {table}', then the employee from vInitByWho
                ' with the guest text in parentheses, then the elapsed minutes.
                If defineVariable.restaurant.vDisplayTableOrderTextType = 0 Then '------default
                    If initIsBar = True Then
                        ' Bar text is the customer first name, then '#invoice {table}', then the
                        ' minute count from posCommonApi.DateDiff between vOrderCheckInTime and
                        ' Date.Now. Types 0 through 7 all build the bar text this same way.
                        vTextForTable = .vCustomerFName & vbCrLf & "#" & .vInvoiceNo & " {" & .vName & "}" & vbCrLf & "[" & posCommonApi.DateDiff(posCommonApi.DateInterval.Minute, .vOrderCheckInTime, Date.Now) & " Min]"
                    Else
                        vTextForTable = "#" & .vInvoiceNo & " {" & .vName & "}" & vbCrLf & getEmployeeName(.vInitByWho, defineVariable.nameAction.firstAndInitalLastName) & " (" & vGuest & ")" & vbCrLf & "[" & posCommonApi.DateDiff(posCommonApi.DateInterval.Minute, .vOrderCheckInTime, Date.Now) & " Min]"
                    End If
                ElseIf defineVariable.restaurant.vDisplayTableOrderTextType = 1 Then '------------------Text type 2
                    If initIsBar = True Then
                        vTextForTable = .vCustomerFName & vbCrLf & "#" & .vInvoiceNo & " {" & .vName & "}" & vbCrLf & "[" & posCommonApi.DateDiff(posCommonApi.DateInterval.Minute, .vOrderCheckInTime, Date.Now) & " Min]"
                    Else
                        ' Type 1 dine-in puts the table name, the elapsed minutes and the employee
                        ' from vInitByWho each on its own line.
                        vTextForTable = .vName & vbCrLf & "[" & posCommonApi.DateDiff(posCommonApi.DateInterval.Minute, .vOrderCheckInTime, Date.Now) & " Min]" & vbCrLf & getEmployeeName(.vInitByWho, defineVariable.nameAction.firstAndInitalLastName)
                        If initIsShareTableScreen = True Then
                            ' On a shared table screen the invoice becomes the first line, so 'T5'
                            ' is shown under '#1024'.
                            vTextForTable = "#" & .vInvoiceNo & vbCrLf & vTextForTable
                        End If
                    End If
                ElseIf defineVariable.restaurant.vDisplayTableOrderTextType = 2 Then '------------------Text type 2
                    If initIsBar = True Then
                        vTextForTable = .vCustomerFName & vbCrLf & "#" & .vInvoiceNo & " {" & .vName & "}" & vbCrLf & "[" & posCommonApi.DateDiff(posCommonApi.DateInterval.Minute, .vOrderCheckInTime, Date.Now) & " Min]"
                    Else
                        ' Type 2 dine-in shows only the table name and the elapsed minutes.
                        vTextForTable = .vName & vbCrLf & "[" & posCommonApi.DateDiff(posCommonApi.DateInterval.Minute, .vOrderCheckInTime, Date.Now) & " Min]"
                        If initIsShareTableScreen = True Then
                            vTextForTable = "#" & .vInvoiceNo & vbCrLf & vTextForTable
                        End If
                    End If
                ElseIf defineVariable.restaurant.vDisplayTableOrderTextType = 3 Then
                    If initIsBar = True Then
                        vTextForTable = .vCustomerFName & vbCrLf & "#" & .vInvoiceNo & " {" & .vName & "}" & vbCrLf & "[" & posCommonApi.DateDiff(posCommonApi.DateInterval.Minute, .vOrderCheckInTime, Date.Now) & " Min]"
                    Else
                        ' Type 3 dine-in shows the invoice, then the table name in braces, with no
                        ' time. It ignores the shared-screen flag because the invoice is already
                        ' present.
                        vTextForTable = "#" & .vInvoiceNo & vbCrLf & " {" & .vName & "}"
                    End If
                ElseIf defineVariable.restaurant.vDisplayTableOrderTextType = 4 Then
                    If initIsBar = True Then
                        vTextForTable = .vCustomerFName & vbCrLf & "#" & .vInvoiceNo & " {" & .vName & "}" & vbCrLf & "[" & posCommonApi.DateDiff(posCommonApi.DateInterval.Minute, .vOrderCheckInTime, Date.Now) & " Min]"
                    Else
                        ' Type 4 dine-in shows the table name and the employee name, with no time.
                        vTextForTable = .vName & vbCrLf & getEmployeeName(.vInitByWho, defineVariable.nameAction.firstAndInitalLastName)
                        If initIsShareTableScreen = True Then
                            vTextForTable = "#" & .vInvoiceNo & vbCrLf & vTextForTable
                        End If
                    End If
                ElseIf defineVariable.restaurant.vDisplayTableOrderTextType = 5 Then
                    If initIsBar = True Then
                        vTextForTable = .vCustomerFName & vbCrLf & "#" & .vInvoiceNo & " {" & .vName & "}" & vbCrLf & "[" & posCommonApi.DateDiff(posCommonApi.DateInterval.Minute, .vOrderCheckInTime, Date.Now) & " Min]"
                    Else
                        ' Type 5 dine-in shows the table name alone, unless the shared-screen
                        ' prefix is added.
                        vTextForTable = .vName
                        If initIsShareTableScreen = True Then
                            vTextForTable = "#" & .vInvoiceNo & vbCrLf & vTextForTable
                        End If
                    End If
                ElseIf defineVariable.restaurant.vDisplayTableOrderTextType = 6 Then 'Text type 6
                    If initIsBar = True Then
                        vTextForTable = .vCustomerFName & vbCrLf & "#" & .vInvoiceNo & " {" & .vName & "}" & vbCrLf & "[" & posCommonApi.DateDiff(posCommonApi.DateInterval.Minute, .vOrderCheckInTime, Date.Now) & " Min]"
                    Else
                        ' Type 6 dine-in shows the table name, then the guest text in parentheses,
                        ' such as ' (4+2)'.
                        vTextForTable = .vName & vbCrLf & " (" & vGuest & ")"
                        If initIsShareTableScreen = True Then
                            vTextForTable = "#" & .vInvoiceNo & vbCrLf & vTextForTable
                        End If
                    End If
                ElseIf defineVariable.restaurant.vDisplayTableOrderTextType = 7 Then 'Text type 7
                    If initIsBar = True Then
                        vTextForTable = .vCustomerFName & vbCrLf & "#" & .vInvoiceNo & " {" & .vName & "}" & vbCrLf & "[" & posCommonApi.DateDiff(posCommonApi.DateInterval.Minute, .vOrderCheckInTime, Date.Now) & " Min]"
                    Else
                        ' Type 7 is type 6 with an extra line for the elapsed minutes.
                        vTextForTable = .vName & vbCrLf & " (" & vGuest & ")" & vbCrLf & "[" & posCommonApi.DateDiff(posCommonApi.DateInterval.Minute, .vOrderCheckInTime, Date.Now) & " Min]"
                        If initIsShareTableScreen = True Then
                            vTextForTable = "#" & .vInvoiceNo & vbCrLf & vTextForTable
                        End If
                    End If
                ElseIf defineVariable.restaurant.vDisplayTableOrderTextType = 8 Then '------------------Text type 8
                    ' Type 8 takes its layout from a configurable format string passed to
                    ' getTextDisplayForTable, with separate strings for bar and dine-in. The
                    ' shared-screen flag is not applied here.
                    If initIsBar Then
                        vTextForTable = getTextDisplayForTable(initTableStatus, defineVariable.restaurant.vDisplayTabletTextFormatForBar)
                    Else
                        vTextForTable = getTextDisplayForTable(initTableStatus, defineVariable.restaurant.vDisplayTableTextFormatForDineIn)
                    End If
                End If
            End With

            'sumary table invoice# if this table group
            If initTableStatus.vListTable.Count > 0 Then
                ' When the table groups other orders, the layout chosen above is discarded and
                ' replaced by a summary. Each linked order adds a line '#invoice->status name',
                ' with status names built with splitStatus.none.
                vTextForTable = ""
                For Each row As tableStatus In initTableStatus.vListTable
                    vTextForTable = vTextForTable & "#" & row.vInvoiceNo & "->" & getOrderStatusName(row.vOrderStatus, initLanguage, defineVariable.splitStatus.none) & Chr(13) & Chr(10)
                    ' Only the exact strings Append, Sent and Check raise a flag. Any other status
                    ' still adds its line but does not affect the combined status.
                    Select Case row.vOrderStatus
                        Case "Append"
                            isAppend = True
                        Case "Sent"
                            isSent = True
                        Case "Check"
                            isCheck = True
                    End Select
                Next
                ' The count adds one for the table's own order. Under type 2, two linked orders on
                ' T5 give 'T5- 3x order(s)'.
                If defineVariable.restaurant.vDisplayTableOrderTextType = 2 Then
                    ' The header comes first, then the table's own invoice and status line, then
                    ' the linked lines collected above.
                    vTextForTable = initTableStatus.vName & "- " & initTableStatus.vListTable.Count + 1 & "x order(s)" & Chr(13) & Chr(10) &
                            "#" & initTableStatus.vInvoiceNo & "->" & getOrderStatusName(initTableStatus.vOrderStatus, initLanguage, defineVariable.splitStatus.none) & Chr(13) & Chr(10) &
                            vTextForTable
                Else
                    ' Other layout types wrap the name in braces, so the same case reads '{T5} -3x
                    ' order(s)'.
                    vTextForTable = "{" & initTableStatus.vName & "} -" & initTableStatus.vListTable.Count + 1 & "x order(s)" & Chr(13) & Chr(10) &
                            "#" & initTableStatus.vInvoiceNo & "->" & getOrderStatusName(initTableStatus.vOrderStatus, initLanguage, defineVariable.splitStatus.none) & Chr(13) & Chr(10) &
                            vTextForTable
                End If

                '2.Check status of all order append -> check
                Select Case initTableStatus.vOrderStatus
                    ' The table's own status joins the flags only after its own line was written.
                    ' The header therefore shows the table's original status, while the stored
                    ' status becomes the combined one.
                    Case "Append"
                        isAppend = True
                    Case "Sent"
                        isSent = True
                    Case "Check"
                        isCheck = True
                End Select

                ' Priority is Append, then Sent, then Check. An own status of Check with one
                ' linked Sent gives Sent. If no flag is set, vOrderStatus keeps its value. This
                ' writes into initTableStatus.vOrderStatus, so building display text also sets the
                ' status.
                If isAppend = True Then
                    initTableStatus.vOrderStatus = "Append"
                ElseIf isSent = True Then
                    initTableStatus.vOrderStatus = "Sent"
                ElseIf isCheck = True Then
                    initTableStatus.vOrderStatus = "Check"
                End If
            End If

        Catch ex As Exception

        End Try

        'check condition
        If vTextForTable.Contains("Float Bar") Then
            ' Text that contains 'Float Bar' anywhere, including in a grouped summary, is passed
            ' whole to getFloatBarName, and the result replaces it.
            vTextForTable = getFloatBarName(vTextForTable)
        End If

        ' An empty string comes back for an unknown layout type with no linked orders, or when an
        ' exception occurs before any text is assigned.
        Return vTextForTable
    End Function

    '12/13/2020
    Public Shared Function getTextForTableDisplayOld(initTableStatus As tableStatus, Optional initIsBar As Boolean = False, Optional initLanguage As defineVariable.Language = defineVariable.Language.name1, Optional initIsShareTableScreen As Boolean = False) As String
        '#1. create default value for function
        Dim vTextForTable As String = ""

        '#2. check to init default value for sub table list
        Dim isAppend As Boolean = False
        ' Builds the same button text as getTextForTableDisplay, using the same flags and status
        ' priority. The differences are the guest text and the grouped header shown below.
        Dim isSent As Boolean = False
        Dim isCheck As Boolean = False
        Dim vGuest As String = ""

        Try
            '--- object
            With initTableStatus
                ' The guest text here is vGuest alone and never includes vChildrenGuestNo.
                vGuest = .vGuest
                If defineVariable.restaurant.vDisplayTableOrderTextType = 0 Then '------default
                    If initIsBar = True Then
                        vTextForTable = .vCustomerFName & vbCrLf & "#" & .vInvoiceNo & " {" & .vName & "}" & vbCrLf & "[" & posCommonApi.DateDiff(posCommonApi.DateInterval.Minute, .vOrderCheckInTime, Date.Now) & " Min]"
                    Else
                        ' Type 0 dine-in reads .vGuest directly, with no children count either.
                        vTextForTable = "#" & .vInvoiceNo & " {" & .vName & "}" & vbCrLf & getEmployeeName(.vInitByWho, defineVariable.nameAction.firstAndInitalLastName) & " (" & .vGuest & ")" & vbCrLf & "[" & posCommonApi.DateDiff(posCommonApi.DateInterval.Minute, .vOrderCheckInTime, Date.Now) & " Min]"
                    End If
                ElseIf defineVariable.restaurant.vDisplayTableOrderTextType = 1 Then '------------------Text type 2
                    If initIsBar = True Then
                        vTextForTable = .vCustomerFName & vbCrLf & "#" & .vInvoiceNo & " {" & .vName & "}" & vbCrLf & "[" & posCommonApi.DateDiff(posCommonApi.DateInterval.Minute, .vOrderCheckInTime, Date.Now) & " Min]"
                    Else
                        vTextForTable = .vName & vbCrLf & "[" & posCommonApi.DateDiff(posCommonApi.DateInterval.Minute, .vOrderCheckInTime, Date.Now) & " Min]" & vbCrLf & getEmployeeName(.vInitByWho, defineVariable.nameAction.firstAndInitalLastName)
                        If initIsShareTableScreen = True Then
                            vTextForTable = "#" & .vInvoiceNo & vbCrLf & vTextForTable
                        End If
                    End If
                ElseIf defineVariable.restaurant.vDisplayTableOrderTextType = 2 Then '------------------Text type 2
                    If initIsBar = True Then
                        vTextForTable = .vCustomerFName & vbCrLf & "#" & .vInvoiceNo & " {" & .vName & "}" & vbCrLf & "[" & posCommonApi.DateDiff(posCommonApi.DateInterval.Minute, .vOrderCheckInTime, Date.Now) & " Min]"
                    Else
                        vTextForTable = .vName & vbCrLf & "[" & posCommonApi.DateDiff(posCommonApi.DateInterval.Minute, .vOrderCheckInTime, Date.Now) & " Min]"
                        If initIsShareTableScreen = True Then
                            vTextForTable = "#" & .vInvoiceNo & vbCrLf & vTextForTable
                        End If
                    End If
                ElseIf defineVariable.restaurant.vDisplayTableOrderTextType = 3 Then
                    If initIsBar = True Then
                        vTextForTable = .vCustomerFName & vbCrLf & "#" & .vInvoiceNo & " {" & .vName & "}" & vbCrLf & "[" & posCommonApi.DateDiff(posCommonApi.DateInterval.Minute, .vOrderCheckInTime, Date.Now) & " Min]"
                    Else
                        vTextForTable = "#" & .vInvoiceNo & vbCrLf & " {" & .vName & "}"
                    End If
                ElseIf defineVariable.restaurant.vDisplayTableOrderTextType = 4 Then
                    If initIsBar = True Then
                        vTextForTable = .vCustomerFName & vbCrLf & "#" & .vInvoiceNo & " {" & .vName & "}" & vbCrLf & "[" & posCommonApi.DateDiff(posCommonApi.DateInterval.Minute, .vOrderCheckInTime, Date.Now) & " Min]"
                    Else
                        vTextForTable = .vName & vbCrLf & getEmployeeName(.vInitByWho, defineVariable.nameAction.firstAndInitalLastName)
                        If initIsShareTableScreen = True Then
                            vTextForTable = "#" & .vInvoiceNo & vbCrLf & vTextForTable
                        End If
                    End If
                ElseIf defineVariable.restaurant.vDisplayTableOrderTextType = 5 Then
                    If initIsBar = True Then
                        vTextForTable = .vCustomerFName & vbCrLf & "#" & .vInvoiceNo & " {" & .vName & "}" & vbCrLf & "[" & posCommonApi.DateDiff(posCommonApi.DateInterval.Minute, .vOrderCheckInTime, Date.Now) & " Min]"
                    Else
                        vTextForTable = .vName
                        If initIsShareTableScreen = True Then
                            vTextForTable = "#" & .vInvoiceNo & vbCrLf & vTextForTable
                        End If
                    End If
                ElseIf defineVariable.restaurant.vDisplayTableOrderTextType = 6 Then 'Text type 6
                    If initIsBar = True Then
                        vTextForTable = .vCustomerFName & vbCrLf & "#" & .vInvoiceNo & " {" & .vName & "}" & vbCrLf & "[" & posCommonApi.DateDiff(posCommonApi.DateInterval.Minute, .vOrderCheckInTime, Date.Now) & " Min]"
                    Else
                        vTextForTable = .vName & vbCrLf & " (" & vGuest & ")"
                        If initIsShareTableScreen = True Then
                            vTextForTable = "#" & .vInvoiceNo & vbCrLf & vTextForTable
                        End If
                    End If
                ElseIf defineVariable.restaurant.vDisplayTableOrderTextType = 7 Then 'Text type 7
                    If initIsBar = True Then
                        vTextForTable = .vCustomerFName & vbCrLf & "#" & .vInvoiceNo & " {" & .vName & "}" & vbCrLf & "[" & posCommonApi.DateDiff(posCommonApi.DateInterval.Minute, .vOrderCheckInTime, Date.Now) & " Min]"
                    Else
                        vTextForTable = .vName & vbCrLf & " (" & vGuest & ")" & vbCrLf & "[" & posCommonApi.DateDiff(posCommonApi.DateInterval.Minute, .vOrderCheckInTime, Date.Now) & " Min]"
                        If initIsShareTableScreen = True Then
                            vTextForTable = "#" & .vInvoiceNo & vbCrLf & vTextForTable
                        End If
                    End If
                ElseIf defineVariable.restaurant.vDisplayTableOrderTextType = 8 Then '------------------Text type 8
                    If initIsBar Then
                        vTextForTable = getTextDisplayForTable(initTableStatus, defineVariable.restaurant.vDisplayTabletTextFormatForBar)
                    Else
                        vTextForTable = getTextDisplayForTable(initTableStatus, defineVariable.restaurant.vDisplayTableTextFormatForDineIn)
                    End If
                End If
            End With

            'sumary table invoice# if this table group
            If initTableStatus.vListTable.Count > 0 Then
                vTextForTable = ""
                For Each row As tableStatus In initTableStatus.vListTable
                    ' With string operands, + joins text the same way & does, so each line still
                    ' ends with a carriage return and line feed.
                    vTextForTable = vTextForTable & "#" & row.vInvoiceNo & "->" & getOrderStatusName(row.vOrderStatus, initLanguage, defineVariable.splitStatus.none) + Chr(13) & Chr(10)
                    Select Case row.vOrderStatus
                        Case "Append"
                            isAppend = True
                        Case "Sent"
                            isSent = True
                        Case "Check"
                            isCheck = True
                    End Select
                Next
                ' The grouped header here is always '{name} -N order(s)', such as '{T5} -3
                ' order(s)'. It has no 'x' and no separate form for type 2.
                vTextForTable = "{" & initTableStatus.vName & "} -" & initTableStatus.vListTable.Count + 1 & " order(s)" & Chr(13) & Chr(10) &
                    "#" & initTableStatus.vInvoiceNo & "->" & getOrderStatusName(initTableStatus.vOrderStatus, initLanguage, defineVariable.splitStatus.none) + Chr(13) & Chr(10) +
                    vTextForTable

                '2.Check status of all order append -> check
                Select Case initTableStatus.vOrderStatus
                    Case "Append"
                        isAppend = True
                    Case "Sent"
                        isSent = True
                    Case "Check"
                        isCheck = True
                End Select

                ' The same Append over Sent over Check priority overwrites
                ' initTableStatus.vOrderStatus.
                If isAppend = True Then
                    initTableStatus.vOrderStatus = "Append"
                ElseIf isSent = True Then
                    initTableStatus.vOrderStatus = "Sent"
                ElseIf isCheck = True Then
                    initTableStatus.vOrderStatus = "Check"
                End If
            End If

        Catch ex As Exception

        End Try

        'check condition
        If vTextForTable.Contains("Float Bar") Then
            vTextForTable = getFloatBarName(vTextForTable)
        End If

        Return vTextForTable
    End Function
    ''' <summary>
    ''' Printing is free while fewer receipts have been printed than restaurant.vNumOfReceipt
    ''' allows, or while the order is still Append or Sent. Otherwise it needs a password.
    ''' </summary>
    Public Shared Function isRequirePassowrdForPrinting(initOrder As order) As Boolean
        ' Or evaluates all three tests. With vNumOfReceipt 2, an order printed once returns False.
        ' Once it has printed twice with status Check, it returns True.
        If (defineVariable.restaurant.vNumOfReceipt > initOrder.vPrintNumReceipt) Or (initOrder.vOrderStatus = "Append") Or (initOrder.vOrderStatus = "Sent") Then
            Return False
        Else
            Return True
        End If
    End Function
    ''' <summary>
    ''' Joins one &lt;Table&gt; element per table, each holding ID, section, name, seat count and
    ''' type, with no surrounding root element. An empty list returns an empty string.
    ''' </summary>
    Public Shared Function buildTableDataByTableList(iniTable As List(Of table)) As String
        Dim xmlData As String = ""
        For Each row In iniTable
            xmlData = xmlData & "<Table>"
            ' Each value is written through its string conversion with no further formatting.
            xmlData = xmlData & "<TableID>" & (row.vID) & "</TableID>"
            xmlData = xmlData & "<Section>" & (row.vSection) & "</Section>"
            xmlData = xmlData & "<TableName>" & (row.vName) & "</TableName>"
            xmlData = xmlData & "<numSeats>" & (row.vNumSeats) & "</numSeats>"
            xmlData = xmlData & "<type>" & (row.vType) & "</type>"
            xmlData = xmlData & "</Table>"
        Next
        Return xmlData
    End Function
    ''' <summary>
    ''' The brief-receipt setting is returned only for DineIn and Bar orders. Any other order type
    ''' reaches End Function and gets the Boolean default, False.
    ''' </summary>
    Public Shared Function getIsPrintBriefReceipt(initOrder As order) As Boolean
        If initOrder.vOrderType = "DineIn" Or initOrder.vOrderType = "Bar" Then
            Return defineVariable.restaurant.vIsPrintBriefReceipt
        End If
    End Function


    ''' <summary>
    ''' Merges a menu request onto an existing order dish, reprices that dish according to the
    ''' request type, records the request ID and names, and makes it the selected dish. The order
    ''' and order dish are ByRef and changed in place. The result is True once those updates are
    ''' made.
    ''' </summary>
    Public Shared Function addNewRequestToMergeToOrderDish(ByRef initOrder As order, ByRef initOrderDish As orderDish, initMenuDish As menuDish, initMenuRequest As menuSubDish, initSize As Integer) As Boolean
        Dim newDish As New orderSubDish
        Dim itemPrice As Double = -1
        Dim currentUseSize As Integer = 0
        ' An order dish or request without an ID returns False before anything is changed.
        If initOrderDish.vOrderDishID = "" Then Return False
        If initMenuRequest.vItemID = "" Then Return False
        With initMenuDish
            ' A menu dish with an empty vItemID also returns False with the order untouched.
            If .vItemID <> "" Then
                '--- get price for dish
                itemPrice = getMenuDishPrice(initMenuDish, initSize, initOrder.vOrderType)
                currentUseSize = initSize
                '--- deal with request price
                If initMenuRequest.getTypeRequest() = 2 Then
                    ' Type 2 replaces the dish price with the request's own size 5 price, rounded
                    ' to 2 places. The dish is marked as size 5, while setMergeSizeUseForPrice
                    ' keeps initSize.
                    itemPrice = posCommonApi.myMathRound(initMenuRequest.vDishPrice(5), 2)
                    initOrderDish.vSize = 5
                    initOrderDish.vPrice = itemPrice * initOrderDish.vQuantity
                    initOrderDish.setMergeSizeUseForPrice(initSize) '------- add size use for price
                ElseIf initMenuRequest.getTypeRequest() = 1 Then
                    ' Type 1 adds the request price at the same size. A dish price of 10 plus a
                    ' request price of 2.5 gives 12.5, and quantity 2 stores vPrice 25.
                    itemPrice = posCommonApi.myMathRound(itemPrice + initMenuRequest.vDishPrice(currentUseSize), 2)
                    initOrderDish.vSize = 5
                    initOrderDish.vPrice = itemPrice * initOrderDish.vQuantity
                    initOrderDish.setMergeSizeUseForPrice(initSize) '------- add size use for price
                ElseIf initMenuRequest.getTypeRequest() = 3 Then
                    ' Type 3 prices like type 1 but leaves vSize unchanged.
                    itemPrice = posCommonApi.myMathRound(itemPrice + initMenuRequest.vDishPrice(currentUseSize), 2)
                    initOrderDish.vPrice = itemPrice * initOrderDish.vQuantity
                    initOrderDish.setMergeSizeUseForPrice(initSize) '------- add size use for price
                ElseIf initMenuRequest.getTypeRequest() = 0 Then
                    ' Type 0 reprices the dish at the request's default size, using 5 when
                    ' vDefaultSize is -1. A vDefaultSize of 2 prices the dish at size 2 and stores
                    ' 2 as the merge size.
                    Dim k As Integer
                    If initMenuRequest.vDefaultSize = -1 Then
                        k = 5
                    Else
                        k = initMenuRequest.vDefaultSize
                    End If
                    itemPrice = getMenuDishPrice(initMenuDish, k, initOrder.vOrderType)
                    initOrderDish.vSize = 5
                    initOrderDish.vPrice = itemPrice * initOrderDish.vQuantity
                    initOrderDish.setMergeSizeUseForPrice(k) '------- add size use for price
                End If
                '--- update item
                initOrderDish.vRequestItemID = initMenuRequest.vItemID
                initOrderDish.setOrderDishRequestItemDishName(initMenuRequest.vDishName(0), initMenuRequest.vDishName(1))
                ' Selection on the order is cleared first, and then this dish is flagged as
                ' current and as displayed selection.
                initOrder.clearCurrentSelect()
                initOrderDish.vIsCurrentSelect = True
                initOrderDish.vIsDisplaySelect = True
                Return True
            End If
        End With

        Return False
    End Function

    ''' <summary>
    ''' Computes a unit price for a dish plus a request, with the same rules as
    ''' addNewRequestToMergeToOrderDish, but writes nothing and ignores quantity.
    ''' </summary>
    Public Shared Function getMenuDishAndRequestWithPrice(initOrder As order, initMenuDish As menuDish, initSubDish As menuSubDish, initSize As Integer) As Double
        Dim currentUseSize As Integer = initSize
        Dim itemPrice As Double = getMenuDishPrice(initMenuDish, currentUseSize, initOrder.vOrderType)
        If initSubDish.getTypeRequest() = 2 Then
            ' Type 2 returns only the request's size 5 price, rounded to 2 places.
            itemPrice = posCommonApi.myMathRound(initSubDish.vDishPrice(5), 2)
        ElseIf initSubDish.getTypeRequest() = 1 Then
            ' Type 1 adds the request price at initSize to the dish price and rounds to 2 places.
            itemPrice = posCommonApi.myMathRound(itemPrice + initSubDish.vDishPrice(currentUseSize), 2)
        ElseIf initSubDish.getTypeRequest() = 0 Then
            ' Type 0 returns the dish price at the request's default size, with -1 meaning 5,
            ' unrounded.
            itemPrice = getMenuDishPrice(initMenuDish, If(initSubDish.vDefaultSize = -1, 5, initSubDish.vDefaultSize), initOrder.vOrderType)
        End If
        ' Type 3 and any other request type return the plain dish price at initSize.
        Return itemPrice
    End Function
#End Region
End Class

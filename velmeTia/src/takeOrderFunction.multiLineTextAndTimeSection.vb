' Formats fixed-width text lines for output and provides lookups for time sections, web-order open
' hours, card masking and free-item coupons. getMultiLine lays out left, center and right text in
' one line. It counts OtherLetter characters as two columns, using measureESCPOSFontLength and
' measureESCPOSFontLengthOnlyChineseAdjust. When the left text is too wide, it wraps onto
' four-space-indented continuation lines. isValidWebOrderSelectTimeLocal asks
' getRstWebOrderOpenTime for the day's window and then applies the store-wide online-order block.
' The remaining functions are independent builders and checks that read storeInfo, terminalInfo,
' order and menuDish values, or the shared defineVariable.rstTerminalInfo.
Imports System.Globalization

Partial Public Class takeOrderFunction

    ''' <summary>
    ''' Builds a new systemCall record stamped with the current time and the given operator,
    ''' terminal and invoice; status and call type both start at 0.
    ''' </summary>
    Public Shared Function buildSystemCallForScreenCallingNo(ByVal initUserID As String, ByVal initTerminalNo As Integer, ByVal initInvoiceNo As Double) As systemCall
        Dim itemSystemCall As New systemCall

        With itemSystemCall
            ' The ID comes from posCommonApi.buildNewID with the "c" prefix argument.
            .vID = posCommonApi.buildNewID("c", "")
            .vInvoiceNo = initInvoiceNo
            .vStatus = 0
            .vTerminalNo = initTerminalNo
            .vOperatorID = initUserID
            .vTypeCall = 0
            .vTransactionTime = Date.Now

        End With

        Return itemSystemCall

    End Function


    ''' <summary>
    ''' Returns the column width of a string: OtherLetter characters count 2 and every other
    ''' character counts 1. For example, two OtherLetter characters followed by " x" measure 2+2+1+1
    ''' = 6 columns, although the string's Length is 4.
    ''' </summary>
    Private Shared Function measureESCPOSFontLength(ByVal initString As String) As Integer
        Dim itemString As Char
        Dim itemInt As Integer = 0
        Try


            For Each itemString In initString
                If Char.GetUnicodeCategory(itemString) = UnicodeCategory.OtherLetter Then
                    itemInt = itemInt + 2
                Else
                    itemInt = itemInt + 1
                End If
            Next
        Catch ex As Exception
            ' If enumerating the string throws, the plain character count is used instead, so no
            ' double-width adjustment is made.
            itemInt = initString.Length
        End Try

        Return itemInt
    End Function


    ''' <summary>
    ''' Returns one or more padded lines for a row of up to three texts, where
    ''' initMAXCharacterPerLine is the line width in columns. The branch is chosen by which of the
    ''' three texts are empty. Only the left-plus-right and left-only cases can wrap into several
    ''' lines; every other case adds exactly one line.
    ''' </summary>
    Public Shared Function getMultiLine(ByVal initLeftText As String, ByVal initCenterText As String, ByVal initRight As String, ByVal initMAXCharacterPerLine As Integer) As List(Of String)

        Dim itemText As String = ""
        Dim itemLeftTextLength As Integer
        Dim itemCenterTextLength As Integer
        Dim itemRightLength As Integer
        Dim needSpaceLeftText As Integer
        Dim needSpaceCenterText As Integer
        Dim MAXCharacter As Integer = initMAXCharacterPerLine

        Dim itemList As New List(Of String)
        Dim itemLengthRequireLine1 As Integer = 0
        Dim itemLengthRequireLine2 As Integer = 0

        Dim strSplit() As String

        Dim itemLine1LeftText As String = ""
        Dim itemRemainSpace As Integer = 0
        Dim itemEspPosPosition As Double = 0
        Dim isFirstTime As Boolean = True
        Dim ItemChineseCount As Integer = 0

        ' Widths are measured in columns, but the PadLeft and PadRight calls below count
        ' characters; the left-and-right and left-only cases subtract the OtherLetter count to
        ' make up the difference.
        itemLeftTextLength = measureESCPOSFontLength(initLeftText)
        itemCenterTextLength = measureESCPOSFontLength(initCenterText)
        itemRightLength = measureESCPOSFontLength(initRight)


        ' All three texts present: the center text is roughly centered, the left text is padded on
        ' its right, and the right text is padded on its left. Padding never truncates, so any
        ' text longer than its slot pushes the line past the width.
        If initLeftText <> "" And initCenterText <> "" And initRight <> "" Then
            ' Example with width 32 and a center width of 6: (32-6)/2-1 = 12 for each side,
            ' leaving RemainSpace = 32-12-12-6 = 2. Both sides are then raised to 13, giving
            ' 13+6+13 = 32 columns.
            needSpaceLeftText = ((MAXCharacter - itemCenterTextLength) / 2) - 1
            needSpaceCenterText = needSpaceLeftText
            ' RemainSpace is the columns still unused after both side slots and the center; up to
            ' 3 of them are handed out, with the right slot getting the larger share.
            Dim RemainSpace As Integer = MAXCharacter - needSpaceLeftText - needSpaceCenterText - itemCenterTextLength
            If RemainSpace > 0 Then
                If RemainSpace = 1 Then
                    needSpaceCenterText = needSpaceCenterText + 1
                ElseIf RemainSpace = 2 Then
                    needSpaceCenterText = needSpaceCenterText + 1
                    needSpaceLeftText = needSpaceLeftText + 1
                ElseIf RemainSpace = 3 Then
                    needSpaceCenterText = needSpaceCenterText + 2
                    needSpaceLeftText = needSpaceLeftText + 1
                End If
            End If
            ' PadLeft right-aligns the right text inside its slot; PadRight fills the left slot.
            initRight = initRight.PadLeft(needSpaceCenterText)
            initLeftText = initLeftText.PadRight(needSpaceLeftText)
            itemText = initLeftText & initCenterText & initRight
            itemList.Add(itemText)
        ElseIf initCenterText = "" And initLeftText <> "" And initRight <> "" Then

            ' Left and right only: the left text gets whatever width the right text leaves over.
            ' If the left text does not fit, it is word-wrapped and the right text is attached
            ' only to the first emitted line.
            needSpaceLeftText = MAXCharacter - itemRightLength
            If itemLeftTextLength > needSpaceLeftText Then


                ' Words are accumulated in itemLine1LeftText. When adding the next word (with a
                ' separating space) would reach or exceed the slot width, the collected text is
                ' emitted and the word starts a new, indented line.
                strSplit = initLeftText.Split(" ")
                For c = 0 To strSplit.GetUpperBound(0)
                    ' The measured candidate always includes a leading space, even while the
                    ' current line is still empty, so the first word has to be narrower than
                    ' needSpaceLeftText by at least one column.
                    If measureESCPOSFontLength(itemLine1LeftText & " " & strSplit(c)) >= needSpaceLeftText Then
                        Dim itemChineseCount1 As Integer = measureESCPOSFontLengthOnlyChineseAdjust(itemLine1LeftText)
                        If isFirstTime Then
                            ' The padding width is reduced by the OtherLetter count so the padded
                            ' text spans needSpaceLeftText columns rather than characters.
                            itemList.Add(itemLine1LeftText.PadRight(needSpaceLeftText - itemChineseCount1) & initRight)
                            isFirstTime = False
                        Else
                            itemList.Add(itemLine1LeftText.PadRight(needSpaceLeftText - itemChineseCount1))
                        End If
                        ' itemRemainSpace is 0 here, so (" ").PadRight(4) gives each continuation
                        ' line a four-space indent before its first word.
                        itemLine1LeftText = (" ").PadRight(itemRemainSpace + 4) & strSplit(c)
                        ' If the word that caused the break is also the last word, it is emitted
                        ' right away as its own line, because the loop ends after this iteration.
                        If strSplit.GetUpperBound(0) = c Then
                            itemList.Add(itemLine1LeftText.PadRight(needSpaceLeftText))
                        End If
                    Else
                        ' The word fits, so it is appended to the current line; the first word is
                        ' taken without a leading space.
                        If itemLine1LeftText = "" Then
                            itemLine1LeftText = strSplit(c)
                            initLeftText = itemLine1LeftText
                        Else
                            itemLine1LeftText = itemLine1LeftText & " " & strSplit(c)
                        End If

                        ' On the last word, the accumulated text is emitted. It gets the right
                        ' text only if no line has been emitted yet, meaning the whole left text
                        ' fitted on the first line.
                        If strSplit.GetUpperBound(0) = c Then
                            Dim itemChineseCount1 As Integer = measureESCPOSFontLengthOnlyChineseAdjust(itemLine1LeftText)
                            If isFirstTime Then
                                itemList.Add(itemLine1LeftText.PadRight(needSpaceLeftText - itemChineseCount1) & initRight)
                                isFirstTime = False
                            Else
                                itemList.Add(itemLine1LeftText.PadRight(needSpaceLeftText))
                            End If
                        End If

                    End If
                Next
            Else
                ' Non-wrapping case. For example, at width 32 with right text "$8.00" (5 columns),
                ' the slot is 27. A left text of two OtherLetter characters plus " x" has an
                ' OtherLetter count of 2, so it is padded to 25 characters, which is 27 columns,
                ' and the line totals 32.
                ItemChineseCount = measureESCPOSFontLengthOnlyChineseAdjust(initLeftText)
                itemText = initLeftText.PadRight(needSpaceLeftText - ItemChineseCount) & initRight
                itemList.Add(itemText)
            End If

        ElseIf initCenterText <> "" And initLeftText = "" And initRight <> "" Then
            ' Center and right only: both slots are (width - center width)/2. Padding the empty
            ' left text produces a run of spaces that sets the center's start column.
            needSpaceLeftText = (MAXCharacter - itemCenterTextLength) / 2

            needSpaceCenterText = needSpaceLeftText

            initRight = initRight.PadLeft(needSpaceCenterText)

            initLeftText = initLeftText.PadRight(needSpaceCenterText)

            itemText = initLeftText & initCenterText & initRight
            itemList.Add(itemText)

        ElseIf initCenterText <> "" And initLeftText <> "" And initRight = "" Then
            ' Center and left only: the empty right text is padded into trailing spaces of the
            ' same slot width as the left.
            needSpaceLeftText = (MAXCharacter - itemCenterTextLength) / 2

            needSpaceCenterText = needSpaceLeftText

            initRight = initRight.PadLeft(needSpaceCenterText)

            initLeftText = initLeftText.PadRight(needSpaceCenterText)

            itemText = initLeftText & initCenterText & initRight
            itemList.Add(itemText)

        ElseIf initCenterText = "" And initRight = "" Then

            ' Left only, or all three empty, which is handled by the same branch: itemRightLength
            ' is 0, so the slot is the full line width and initRight adds nothing. With all texts
            ' empty, the result is one line of initMAXCharacterPerLine spaces.
            needSpaceLeftText = MAXCharacter - itemRightLength
            ' Wraps the same way as the left-and-right case, with the same four-space indent on
            ' continuation lines.
            If itemLeftTextLength > needSpaceLeftText Then


                strSplit = initLeftText.Split(" ")
                For c = 0 To strSplit.GetUpperBound(0)
                    If measureESCPOSFontLength(itemLine1LeftText & " " & strSplit(c)) >= needSpaceLeftText Then
                        Dim itemChineseCount1 As Integer = measureESCPOSFontLengthOnlyChineseAdjust(itemLine1LeftText)
                        If isFirstTime Then
                            itemList.Add(itemLine1LeftText.PadRight(needSpaceLeftText - itemChineseCount1) & initRight)
                            isFirstTime = False
                        Else
                            itemList.Add(itemLine1LeftText.PadRight(needSpaceLeftText - itemChineseCount1))
                        End If

                        itemLine1LeftText = (" ").PadRight(itemRemainSpace + 4) & strSplit(c)
                        If strSplit.GetUpperBound(0) = c Then
                            itemList.Add(itemLine1LeftText.PadRight(needSpaceLeftText - itemChineseCount1))
                        End If
                    Else
                        If itemLine1LeftText = "" Then
                            itemLine1LeftText = strSplit(c)
                            initLeftText = itemLine1LeftText
                        Else
                            itemLine1LeftText = itemLine1LeftText & " " & strSplit(c)
                        End If

                        If strSplit.GetUpperBound(0) = c Then


                            Dim itemChineseCount1 As Integer = measureESCPOSFontLengthOnlyChineseAdjust(itemLine1LeftText)
                            If isFirstTime Then
                                itemList.Add(itemLine1LeftText.PadRight(needSpaceLeftText - itemChineseCount1) & initRight)
                                isFirstTime = False
                            Else
                                itemList.Add(itemLine1LeftText.PadRight(needSpaceLeftText - itemChineseCount1))
                            End If
                        End If

                    End If
                Next
            Else
                ItemChineseCount = measureESCPOSFontLengthOnlyChineseAdjust(initLeftText)
                itemText = initLeftText.PadRight(needSpaceLeftText - ItemChineseCount) & initRight
                itemList.Add(itemText)
            End If


        ElseIf initLeftText = "" And initRight = "" Then ' only center


            needSpaceLeftText = ((MAXCharacter - itemCenterTextLength) / 2) - 1  ' - 1 :alway let odd string one space over isn't a half or more of the line .eg : xpos have 16 char per line . ABCDE|<EDF|>
            needSpaceCenterText = needSpaceLeftText

            ' Padding the two empty side texts produces the leading and trailing spaces around the
            ' centered text.
            initRight = initRight.PadLeft(needSpaceCenterText)
            initLeftText = initLeftText.PadRight(needSpaceCenterText)
            itemText = initLeftText & initCenterText & initRight
            itemList.Add(itemText)

        ElseIf initLeftText = "" And initCenterText = "" Then
            ' Right only: the text is right-aligned by padding it on the left to the full line
            ' width.
            itemEspPosPosition = initMAXCharacterPerLine
            itemText = initRight.PadLeft(itemEspPosPosition)
            itemList.Add(itemText)
        End If

        Return itemList
    End Function

    ''' <summary>
    ''' Counts only the OtherLetter characters, which is the number of extra columns they take
    ''' beyond their character count. Callers subtract this from a PadRight width. Any exception
    ''' leaves the count reached so far.
    ''' </summary>
    Private Shared Function measureESCPOSFontLengthOnlyChineseAdjust(ByVal initString As String) As Integer
        Dim itemString As Char
        Dim itemInt As Integer = 0
        Try


            For Each itemString In initString
                If Char.GetUnicodeCategory(itemString) = UnicodeCategory.OtherLetter Then
                    itemInt = itemInt + 1

                End If
            Next
        Catch ex As Exception

        End Try

        Return itemInt
    End Function

    ''' <summary>
    ''' Returns True as soon as one character of category OtherLetter is found; an empty string
    ''' gives False.
    ''' </summary>
    Public Shared Function isContainChineseCharacter(ByVal initString As String) As Boolean
        Dim itemString As Char
        Dim itemResult As Boolean = False
        Try


            For Each itemString In initString
                If Char.GetUnicodeCategory(itemString) = UnicodeCategory.OtherLetter Then
                    itemResult = True
                    Exit For
                End If
            Next
        Catch ex As Exception

        End Try

        Return itemResult
    End Function

    ''' <summary>
    ''' Word-wraps text into an ArrayList of lines, starting a new paragraph at each LF. A line is
    ''' kept only while its length, including one leading space per word, stays strictly below
    ''' initMaxLengthPerLine. Example with max 6 and "ab cd ef": " ab" has length 3 and is kept, but
    ''' " ab cd" has length 6, so "ab" is emitted; the same happens for "cd", and "ef" is emitted at
    ''' the end.
    ''' </summary>
    Public Function getBreakIntoMultiLine(ByVal initText As String, ByVal initMaxLengthPerLine As Integer) As ArrayList


        Dim MaxLengthPerLine As Integer = initMaxLengthPerLine
        Dim reponse As String = ""
        Dim itemArrayList As New ArrayList

        ' Only LF splits paragraphs, so a CR before it stays attached to the last word of its
        ' paragraph.
        Dim itemArr1() As String = initText.Split(vbLf)
        Dim itemArr2() As String
        For c1 As Integer = 0 To itemArr1.Count - 1
            itemArr2 = itemArr1(c1).Split(" ")
            For c2 As Integer = 0 To itemArr2.Count - 1
                If (reponse & " " & itemArr2(c2)).ToString.Length < MaxLengthPerLine Then
                    reponse = reponse & " " & itemArr2(c2)
                Else
                    ' Lines are stored trimmed, which drops the leading space built into reponse.
                    itemArrayList.Add(reponse.Trim)
                    reponse = " " & itemArr2(c2)
                End If
            Next

            ' An empty paragraph still leaves reponse holding a single space after its loop, so it
            ' is emitted here as an empty line.
            If reponse <> "" Then  'if not blank line
                itemArrayList.Add(reponse.Trim)
                reponse = ""
            Else

                If itemArr1.GetUpperBound(0) <> c1 Then ' if this array pos is not last pos,will be add blank line
                    itemArrayList.Add("") 'devide \n to two line ,the second line is empty
                End If
            End If


        Next

        Return itemArrayList
    End Function

    ''' <summary>
    ''' Builds an error posLog with a new "e"-prefixed ID, the remark and the order ID. The terminal
    ''' number is read from defineVariable.rstTerminalInfo, which must be set before this is called.
    ''' </summary>
    Public Shared Function buildErrorLog(ByVal initRemark As String, Optional ByVal initOrderID As String = "", Optional ByVal strTime As String = "") As posLog
        Dim itempos As New posLog

        With itempos
            .vID = posCommonApi.buildNewID("e", "")

            ' A blank strTime means now. A strTime that posCommonApi.isDate rejects leaves
            ' vActionTime unassigned here.
            If strTime = "" Then
                .vActionTime = Date.Now()
            ElseIf posCommonApi.isDate(strTime) = True Then
                .vActionTime = strTime
            End If

            .vRemark = initRemark
            .vOrderID = initOrderID
            .vTerminalNo = defineVariable.rstTerminalInfo.vTerminalNo
            .vLastUpdateTime = Date.Now
        End With
        Return itempos
    End Function

    ''' <summary>
    ''' When the terminal is flagged to override order-type buttons, copies the terminal's hide
    ''' flags into the store info passed ByRef. A flag the store already has set to True stays True,
    ''' so the terminal can only hide more buttons, never show one the store hides.
    ''' </summary>
    Public Shared Sub setOverrideStoreInfo(ByVal initTerminal As terminalInfo, ByRef initStoreInfo As storeInfo)
        If initTerminal.vIsOverRideOrderTypeButton = True Then
            With initStoreInfo
                If .vDoNotShowOrderTypeBar = False Then
                    .vDoNotShowOrderTypeBar = initTerminal.vDoNotShowOrderTypeBar
                End If

                If .vDoNotShowOrderTypeDelivery = False Then
                    .vDoNotShowOrderTypeDelivery = initTerminal.vDoNotShowOrderTypeDelivery
                End If
                If .vDoNotShowOrderTypeDineIn = False Then
                    .vDoNotShowOrderTypeDineIn = initTerminal.vDoNotShowOrderTypeDineIn
                End If
                If .vDoNotShowOrderTypePickUp = False Then
                    .vDoNotShowOrderTypePickUp = initTerminal.vDoNotShowOrderTypePickUp
                End If
                If .vDoNotShowOrderTypeToGo = False Then
                    .vDoNotShowOrderTypeToGo = initTerminal.vDoNotShowOrderTypeToGo
                End If
                If .vDoNotShowOrderTypeStay = False Then
                    .vDoNotShowOrderTypeStay = initTerminal.vDoNotShowOrderTypeStay
                End If
            End With
        End If
    End Sub

    ''' <summary>
    ''' Decides whether the time section with the given ID ("1" to "5") is allowed now. The ID
    ''' selects one of the store's five time-section XML strings. "0", any other ID, empty XML, or
    ''' an XML whose enableTimeSection tag is false or unreadable all mean allowed.
    ''' </summary>
    Public Shared Function isAllowForTimeSection(ByVal initStoreInfo As storeInfo, ByVal initTimeSectionID As String) As Boolean
        Dim itemTimeSectionXML As String = ""

        Dim isRsResult As Boolean = False
        Dim isEnable As Boolean = False
        Dim itemarr As List(Of timeSection)
        ' The Case "0" and Case Else assignments are also covered by the empty-XML check below,
        ' which sets the result to True anyway.
        Select Case initTimeSectionID
            Case "0"
                itemTimeSectionXML = ""
                isRsResult = True
            Case "1"
                itemTimeSectionXML = initStoreInfo.vTimeSectionIDStr1
            Case "2"
                itemTimeSectionXML = initStoreInfo.vTimeSectionIDStr2

            Case "3"
                itemTimeSectionXML = initStoreInfo.vTimeSectionIDStr3

            Case "4"
                itemTimeSectionXML = initStoreInfo.vTimeSectionIDStr4

            Case "5"
                itemTimeSectionXML = initStoreInfo.vTimeSectionIDStr5
            Case Else
                isRsResult = True
                itemTimeSectionXML = ""


        End Select

        If itemTimeSectionXML = "" Then
            isRsResult = True
        Else
            Try
                ' Any exception while reading the tag is treated as disabled, which leads to
                ' allowed.
                isEnable = posCommonApi.getSingleTagXml(itemTimeSectionXML, "enableTimeSection")
            Catch ex As Exception
                isEnable = False
            End Try
            If isEnable = False Then
                isRsResult = True
            Else

                itemarr = posCommonApi.getXmlTextToTimeSectionArrayList(itemTimeSectionXML)
                ' With the section enabled, the result starts False, so if no entry for today's
                ' weekday covers the current time, the section is not allowed. If several entries
                ' match, the last one in the list decides.
                For Each k In itemarr
                    If k.vDayOfWeek = Date.Now.DayOfWeek Then


                        ' Start and stop are compared with the current time after each is
                        ' formatted as short time. The current time must be strictly after the
                        ' start and strictly before the stop, so a zero-minute difference at
                        ' either boundary does not match.
                        If (posCommonApi.DateDiff(posCommonApi.DateInterval.Minute, posCommonApi.FormatDateTime(k.vStartTime, posCommonApi.DateFormat.ShortTime), posCommonApi.FormatDateTime(Date.Now, posCommonApi.DateFormat.ShortTime)) > 0) And (posCommonApi.DateDiff(posCommonApi.DateInterval.Minute, posCommonApi.FormatDateTime(k.vStopTime, posCommonApi.DateFormat.ShortTime), posCommonApi.FormatDateTime(Date.Now, posCommonApi.DateFormat.ShortTime)) < 0) Then
                            isRsResult = k.vEnable
                        End If

                    End If
                Next
            End If

        End If

        Return isRsResult 'allow for selected time section
    End Function

    ''' <summary>
    ''' Builds a readable schedule from a time-section XML. An explicit initTimeSectionXml takes
    ''' precedence over the ID lookup, and an empty XML returns an empty string.
    ''' </summary>
    Public Shared Function getTimeSectionScheduleName(ByVal initStoreInfo As storeInfo, ByVal initTimeSectionID As String, Optional ByVal initTimeSectionXml As String = "") As String
        Dim itemTimeSectionXML As String = ""
        Dim rsResult As String = ""

        Dim itemarr As List(Of timeSection)
        If initTimeSectionXml <> "" Then
            itemTimeSectionXML = initTimeSectionXml
        Else
            Select Case initTimeSectionID
                Case "0"
                    itemTimeSectionXML = ""
                Case "1"
                    itemTimeSectionXML = initStoreInfo.vTimeSectionIDStr1
                Case "2"
                    itemTimeSectionXML = initStoreInfo.vTimeSectionIDStr2

                Case "3"
                    itemTimeSectionXML = initStoreInfo.vTimeSectionIDStr3

                Case "4"
                    itemTimeSectionXML = initStoreInfo.vTimeSectionIDStr4

                Case "5"
                    itemTimeSectionXML = initStoreInfo.vTimeSectionIDStr5
                Case Else
                    itemTimeSectionXML = ""

            End Select
        End If


        If itemTimeSectionXML = "" Then
        Else

            itemarr = posCommonApi.getXmlTextToTimeSectionArrayList(itemTimeSectionXML)
            For Each k In itemarr
                If k.vEnable = True Then
                    ' Only enabled entries are listed, so getNameAvailable always receives True
                    ' here. Each entry becomes the weekday name, " : Available", a line break,
                    ' "start - stop", and a blank line.
                    rsResult = rsResult & System.Enum.GetName(GetType(System.DayOfWeek), k.vDayOfWeek) & " : " & getNameAvailable(k.vEnable) & vbCrLf & k.vStartTime & " - " & k.vStopTime & vbCrLf & vbCrLf


                End If


            Next


        End If

        Return rsResult
    End Function
    Public Shared Function getNameAvailable(ByVal initIsTrue As Boolean) As String
        Dim rs As String = ""
        If initIsTrue = True Then
            rs = "Available"
        Else
            rs = "Unavailable"
        End If
        Return rs
    End Function
    ''' <summary>
    ''' Maps the status codes "SignIn" and "SignOut" to labels: language 0 gives English and
    ''' language 1 gives Chinese. Any other status or language returns the input unchanged.
    ''' </summary>
    Public Shared Function getSignInAndOutName(ByVal initStatus As String, ByVal initLang As Integer) As String
        Dim rs As String = initStatus
        If initLang = 0 Then
            Select Case initStatus
                Case "SignIn"
                    rs = "Sign In"
                Case "SignOut"
                    rs = "Sign Out"
            End Select

        ElseIf initLang = 1 Then
            Select Case initStatus
                Case "SignIn"
                    rs = "登入"
                Case "SignOut"
                    rs = "登出"
            End Select
        End If

        Return rs
    End Function
    ''' <summary>
    ''' Strings of four characters or fewer are returned unchanged. Longer ones keep their last four
    ''' characters behind the asterisk run from strDup(12, "*"), whatever the original length, so
    ''' "1234567890123456" ends in "3456".
    ''' </summary>
    Public Shared Function getHideCreditCard(ByVal initCC As String) As String ' show onlt last 4 card number
        If initCC.Length > 4 Then
            initCC = initCC.Substring(initCC.Length - 4, 4) 'only show 4 number
            initCC = posCommonApi.strDup(12, "*") & initCC
        End If
        Return initCC
    End Function
    ''' <summary>
    ''' Keeps the first four and last four characters around the asterisk run from strDup(8, "*").
    ''' For inputs of 5 to 7 characters the two kept parts overlap; for example, "12345" yields
    ''' "1234" and "2345" around the asterisks.
    ''' </summary>
    Public Shared Function getMaskCreditCard(ByVal initCC As String) As String ' show first 4 and last 4 card number
        Dim itemStr As String = ""
        If initCC.Length > 4 Then
            itemStr = initCC.Substring(initCC.Length - 4, 4) 'last 4 card number
            itemStr = initCC.Substring(0, 4) & posCommonApi.strDup(8, "*") & itemStr ' first 4 card number
        Else
            itemStr = initCC
        End If

        Return itemStr
    End Function

    Public Shared Function isFreeItemEligibleForOrder(ByVal initOrder As order, ByVal initDish As menuDish, ByVal initEligibleTotalForCouponAmount As Double) As Boolean
        Dim rs As Boolean
        ' The required order total comes from the dish's freeItemForOrderTotal XML tag, rounded to
        ' 2 decimals. Eligibility is a greater-or-equal comparison against the total passed in,
        ' not against initOrder.
        Dim itemFreeItemAmountRequire As Double = posCommonApi.myMathRound(posCommonApi.Val(posCommonApi.getSingleTagXml(initDish.vXmlDish, "freeItemForOrderTotal")), 2)

        If initEligibleTotalForCouponAmount >= itemFreeItemAmountRequire Then
            rs = True
        Else
            rs = False
        End If
        Return rs
    End Function
    ''' <summary>
    ''' This overload compares the order's own vTotal against a threshold the caller provides, with
    ''' equality counting as eligible.
    ''' </summary>
    Public Shared Function isFreeItemEligibleForOrder(ByVal initOrder As order, ByVal initFreeItemAmountRequire As Double) As Boolean
        Dim rs As Boolean
        Dim itemFreeItemAmountRequire As Double = initFreeItemAmountRequire
        If initOrder.vTotal >= itemFreeItemAmountRequire Then
            rs = True
        Else
            rs = False
        End If
        Return rs
    End Function
    ''' <summary>
    ''' Replaces any existing free-coupon item on the order with the given menu dish. Returns True
    ''' only when an order dish was added; the coupon path and an empty item ID both return False.
    ''' </summary>
    Public Shared Function addFreeItemToCurrentOrder(ByRef initOrder As order, ByVal initFreeItemMenuDish As menuDish, ByVal initUserID As String) As Boolean
        Dim itemQty As Double = 1
        ' itemPrice is passed as both price arguments of buildNewOrderDish for the quantity-1 free
        ' item.
        Dim itemPrice As Integer = 5
        Dim itemOrderDish As New orderDish
        Dim rs As Boolean = False

        With initOrder

            ' The previous free item is removed first, even when the new dish has an empty item
            ' ID, so passing an empty dish just clears it.
            initOrder.removeFreeCouponItem()
            If initFreeItemMenuDish.vItemID <> "" Then
                Dim itemFreeCouponStr As String
                itemFreeCouponStr = posCommonApi.getSingleTagXml(initFreeItemMenuDish.vXmlDish, "freeCouponInfo")
                ' A dish whose XML holds freeCouponInfo is applied as a discount on the order
                ' itself, and no dish is added.
                If itemFreeCouponStr <> "" Then 'this freeItem is a coupon
                    Dim itemFreeAmountStr As String = posCommonApi.getSingleTagXml(initFreeItemMenuDish.vXmlDish, "freeCouponAmount")
                    If itemFreeAmountStr <> "" Then
                        ' A "%" amount sets a percentage rate and clears the fixed coupon, so a
                        ' parsed value of 10 becomes a rate of 0.1. Otherwise, a fixed amount
                        ' rounded to 2 decimals is set and the rate is cleared. An empty amount
                        ' changes neither.
                        If itemFreeAmountStr.Contains("%") Then
                            .vIsCouponByPercent = True
                            .vCouponRate = posCommonApi.myMathRound(posCommonApi.Val(itemFreeAmountStr), 5) / 100
                            .vCoupon = 0
                        Else
                            .vIsCouponByPercent = False
                            .vCouponRate = 0
                            .vCoupon = posCommonApi.myMathRound(posCommonApi.Val(itemFreeAmountStr), 2)
                        End If
                        .setIsUseFreeCouponInfo(True)
                    End If
                Else
                    itemOrderDish = buildNewOrderDish(initFreeItemMenuDish, itemQty, itemPrice, itemPrice, "", "", initOrder, initUserID, False)
                    itemOrderDish.vOrderID = .vOrderID

                    itemOrderDish.setIsFreeCouponItem(True)

                    .vDish.Add(itemOrderDish)
                    ' Records the dish's order-total threshold on the order alongside the added
                    ' free item.
                    .setFreeItemEligibleAmountForOrder(initFreeItemMenuDish.getfreeItemForOrderTotal)
                    rs = True
                End If

            End If


        End With
        Return rs
    End Function


    ''' <summary>
    ''' Checks whether a selected time falls inside the store's web-order hours for that day. On
    ''' failure it writes a message with the date and day into initReturnData.vMsg. The store-wide
    ''' online-order block is checked last and overrides any earlier result and message.
    ''' </summary>
    Public Shared Function isValidWebOrderSelectTimeLocal(ByVal initStoreInfo As storeInfo, ByVal initSelecTime As Date, ByVal initReturnData As returnData) As Boolean
        Dim itemStartTime As Date
        Dim itemStopTime As Date
        Dim itemReturn As Boolean = False
        ' Gets the day's window and open flag; the time check itself is delegated to
        ' isWebOrderTimeOpen.
        Dim itemReturnData As returnData = getRstWebOrderOpenTime(initStoreInfo, initSelecTime)
        With itemReturnData
            ' A closed day produces a ":Closed" message without checking the time, and the result
            ' stays False.
            If .vIsOpen = False Then
                initReturnData.vMsg = posCommonApi.FormatDateTime(initSelecTime, posCommonApi.DateFormat.ShortDate) & vbNewLine & itemReturnData.vNameID & ":Closed"
            Else

                If isWebOrderTimeOpen(.vStartTime, .vStopTime, .vIsOpen, initSelecTime) = True Then
                    itemReturn = True

                Else
                    initReturnData.vMsg = posCommonApi.FormatDateTime(initSelecTime, posCommonApi.DateFormat.ShortDate) & vbNewLine & itemReturnData.vNameID & ":" & posCommonApi.FormatDateTime(.vStartTime, posCommonApi.DateFormat.ShortTime) & " - " & posCommonApi.FormatDateTime(.vStopTime, posCommonApi.DateFormat.ShortTime)
                End If

            End If
        End With

        ' This runs after the day check, so a blocked store always returns False with this message
        ' plus the store's note, even when the time would have been valid.
        If initStoreInfo.vDoNotAllowOnlineOrderThisTime = True Then
            itemReturn = False
            initReturnData.vMsg = "We do not support online order at this time"
            initReturnData.vMsg = initReturnData.vMsg & vbNewLine & initStoreInfo.vDonotAllowOnlineOrderNote
        End If

        Return itemReturn
    End Function


    ''' <summary>
    ''' Returns the web-order window, open flag and weekday name that apply to the given time. It
    ''' uses either one open and close time for every day, or per-weekday entries from
    ''' vWebOrderOpenTimeDetail.
    ''' </summary>
    Public Shared Function getRstWebOrderOpenTime(ByVal initiRst As storeInfo, ByVal initCurrentTime As Date) As returnData
        Dim itemXml As String = initiRst.vWebOrderOpenTimeDetail
        Dim itemStartTime As Date = Nothing
        Dim itemStopTime As Date = Nothing
        Dim itemIsOpen As Boolean = False
        Dim itemNameID As String = ""
        Dim itemReturnData As New returnData


        ' Simple mode: the configured open and close times are joined to the date of
        ' initCurrentTime, and the day is always reported as open.
        If initiRst.vIsUseWeorderOpenTimeDetail = False Then
            itemStartTime = posCommonApi.FormatDateTime(initCurrentTime, posCommonApi.DateFormat.ShortDate) & " " & initiRst.vWebOrderOpenTime
            itemStopTime = posCommonApi.FormatDateTime(initCurrentTime, posCommonApi.DateFormat.ShortDate) & " " & initiRst.vWebOrderCloseTime
            ' Overnight hours: if the current time is before today's opening, the window started
            ' yesterday, so both ends move back a day; the stop is then moved forward a day past
            ' the start. Example with 17:00 to 02:00 on day D: at 01:00 the window is D-1 17:00 to
            ' D 02:00, and at 20:00 it is D 17:00 to D+1 02:00.
            If initiRst.vWebOrderCloseTimeNextDay = True Then
                If posCommonApi.DateDiff(posCommonApi.DateInterval.Minute, itemStartTime, initCurrentTime) < 0 Then

                    itemStartTime = posCommonApi.DateAdd(posCommonApi.DateInterval.Day, -1, itemStartTime)
                    itemStopTime = posCommonApi.DateAdd(posCommonApi.DateInterval.Day, -1, itemStopTime)

                End If
                itemStopTime = posCommonApi.DateAdd(posCommonApi.DateInterval.Day, 1, itemStopTime)
            End If
            itemNameID = initCurrentTime.DayOfWeek.ToString
            itemIsOpen = True
        Else
            ' Detail mode: reads the current weekday's element, and itemIsOpen is True when its
            ' Disable value parses to nonzero. Any exception is swallowed, so the returned fields
            ' keep whatever was assigned before the failure.
            Try
                Select Case initCurrentTime.DayOfWeek
                    Case System.DayOfWeek.Monday
                        Dim itemStr As String = posCommonApi.getSingleTagXml(itemXml, "Monday")
                        itemIsOpen = posCommonApi.Val(posCommonApi.getSingleTagXml(itemStr, "Disable")) <> 0
                        itemStartTime = posCommonApi.getSingleTagXml(itemStr, "StartTime")
                        itemStopTime = posCommonApi.getSingleTagXml(itemStr, "StopTime")
                        itemNameID = "Monday"
                    Case System.DayOfWeek.Tuesday
                        Dim itemStr As String = posCommonApi.getSingleTagXml(itemXml, "Tuesday")
                        itemIsOpen = posCommonApi.Val(posCommonApi.getSingleTagXml(itemStr, "Disable")) <> 0
                        itemStartTime = posCommonApi.getSingleTagXml(itemStr, "StartTime")
                        itemStopTime = posCommonApi.getSingleTagXml(itemStr, "StopTime")
                        itemNameID = "Tuesday"
                    Case System.DayOfWeek.Wednesday
                        Dim itemStr As String = posCommonApi.getSingleTagXml(itemXml, "Wednesday")
                        itemIsOpen = posCommonApi.Val(posCommonApi.getSingleTagXml(itemStr, "Disable")) <> 0
                        itemStartTime = posCommonApi.getSingleTagXml(itemStr, "StartTime")
                        itemStopTime = posCommonApi.getSingleTagXml(itemStr, "StopTime")
                        itemNameID = "Wednesday"
                    Case System.DayOfWeek.Thursday
                        Dim itemStr As String = posCommonApi.getSingleTagXml(itemXml, "Thursday")
                        itemIsOpen = posCommonApi.Val(posCommonApi.getSingleTagXml(itemStr, "Disable")) <> 0
                        itemStartTime = posCommonApi.getSingleTagXml(itemStr, "StartTime")
                        itemStopTime = posCommonApi.getSingleTagXml(itemStr, "StopTime")
                        itemNameID = "Thursday"
                    Case System.DayOfWeek.Friday
                        Dim itemStr As String = posCommonApi.getSingleTagXml(itemXml, "Friday")
                        itemIsOpen = posCommonApi.Val(posCommonApi.getSingleTagXml(itemStr, "Disable")) <> 0
                        itemStartTime = posCommonApi.getSingleTagXml(itemStr, "StartTime")
                        itemStopTime = posCommonApi.getSingleTagXml(itemStr, "StopTime")
                        itemNameID = "Friday"
                    Case System.DayOfWeek.Saturday
                        Dim itemStr As String = posCommonApi.getSingleTagXml(itemXml, "Saturday")
                        itemIsOpen = posCommonApi.Val(posCommonApi.getSingleTagXml(itemStr, "Disable")) <> 0
                        itemStartTime = posCommonApi.getSingleTagXml(itemStr, "StartTime")
                        itemStopTime = posCommonApi.getSingleTagXml(itemStr, "StopTime")
                        itemNameID = "Saturday"
                    Case System.DayOfWeek.Sunday
                        Dim itemStr As String = posCommonApi.getSingleTagXml(itemXml, "Sunday")
                        itemIsOpen = posCommonApi.Val(posCommonApi.getSingleTagXml(itemStr, "Disable")) <> 0
                        itemStartTime = posCommonApi.getSingleTagXml(itemStr, "StartTime")
                        itemStopTime = posCommonApi.getSingleTagXml(itemStr, "StopTime")
                        itemNameID = "Sunday"
                End Select

                ' The per-day start and stop times are rebased onto the date of initCurrentTime,
                ' keeping only their short time of day.
                itemStartTime = posCommonApi.FormatDateTime(initCurrentTime, posCommonApi.DateFormat.ShortDate) & " " & posCommonApi.FormatDateTime(itemStartTime, posCommonApi.DateFormat.ShortTime)
                itemStopTime = posCommonApi.FormatDateTime(initCurrentTime, posCommonApi.DateFormat.ShortDate) & " " & posCommonApi.FormatDateTime(itemStopTime, posCommonApi.DateFormat.ShortTime)
            Catch ex As Exception

            End Try

        End If


        ' Both modes report through the same returnData fields, which
        ' isValidWebOrderSelectTimeLocal reads.
        itemReturnData.vStartTime = itemStartTime
        itemReturnData.vStopTime = itemStopTime
        itemReturnData.vIsOpen = itemIsOpen
        itemReturnData.vNameID = itemNameID

        Return itemReturnData

    End Function

End Class

' Turns XML receipt markup into an ESC/POS command stream for a receipt printer. ESCPOSPrint
' stores the markup, and ESCPOSPrinting walks each Line element. For each one it builds a Font
' from the Line's size and style and hands the three field texts to getESCPOSMultiLines. That
' method lays the texts out to the characters-per-line budget and starts every row with a GS !
' size command and a GS B reverse command. The budget comes from ESCPOSMaxLenCharactorPerLine and
' is halved by getMaxESCPOSCharacterPerLine for the sizes that getESCPOSMyXTimeFontSize prints
' double width, so those two size tables must change together.
Imports System.Text
Imports System.IO
Imports System.Math
Imports System.Convert
Imports System.Globalization
Public Class ESCPOSPrint
    ''' <summary>
    ''' Printable columns at normal width; every layout width is derived from this value, and
    ''' double-width sizes get half of it.
    ''' </summary>
    Dim ESCPOSMaxLenCharactorPerLine As Integer = 40
    ''' <summary>
    ''' ESC/POS prefix bytes: ESC starts ESC @, ESC a, ESC d and ESC R; GS starts GS !, GS B and GS
    ''' V.
    ''' </summary>
    Const ESC As Byte = 27
    Const GS As Byte = 29
    Const LF As Byte = 10
    ''' <summary>
    ''' Markup stored by ESCPOSPrint and parsed by ESCPOSPrinting.
    ''' </summary>
    Dim printText As String
    ''' <summary>
    ''' An ordinary method that shares the class name, not a constructor, so the markup has to be
    ''' stored through it before ESCPOSPrinting runs; the untyped parameter is assigned into the
    ''' String field.
    ''' </summary>
    Public Sub ESCPOSPrint(ByVal initText)
        printText = initText
    End Sub
    ''' <summary>
    ''' Builds the whole command stream in order: an ESC @ reset, then the laid-out rows of each
    ''' Line with an LF after every row, then three space-only rows. ReadStartElement throws
    ''' XmlException if a Line's children are missing or not in exactly the order read below.
    ''' </summary>
    Private Sub ESCPOSPrinting()
        Dim fontSize As Long = 12
        Dim fontName As String = restaurant.vFontNameForPrinting
        Dim currentFontStyle As FontStyle = FontStyle.Regular
        Dim leftFieldText As String = ""
        Dim centerFieldText As String = ""
        Dim rightFieldText As String = ""
        Dim fontColor As String
        Dim currentFont As Font

        Dim myReader As New StringReader(printText)
        Dim lineReader As System.Xml.XmlReader
        Dim ESCPOStrseLines As New StringBuilder()
        Dim i As Integer
        Dim multiLines As New ArrayList()
        lineReader = Xml.XmlReader.Create(myReader)
        'Append default ESCPOS value to the begining
        ESCPOStrseLines.AppendLine(getESCPOSInititalPrinter())
        ' IsStartElement moves to the root; if it is not Lines, ReadStartElement("Lines") throws,
        ' so markup with another root is rejected before any row is built.
        If Not lineReader.IsStartElement("Lines") Then
            lineReader.ReadStartElement("Lines")
        End If
        Do While lineReader.Read()
            ' Only Line start elements are handled; the Read loop steps over whitespace, end tags
            ' and other nodes, and the child reads below carry the reader through the whole Line
            ' before the next Read.
            If lineReader.Name = "Line" And lineReader.NodeType = Xml.XmlNodeType.Element Then
                lineReader.ReadStartElement("Line")
                lineReader.ReadStartElement("FontSize")
                ' FontSize must be integer content; ReadContentAsLong throws on anything else.
                fontSize = lineReader.ReadContentAsLong
                lineReader.ReadEndElement()
                lineReader.ReadStartElement("FontStyle")
                ' The numeric style goes straight into FontStyle; of all style values, only the
                ' one equal to FontStyle.Strikeout changes output, through the Font constructor.
                currentFontStyle = lineReader.ReadContentAsInt
                lineReader.ReadEndElement()
                lineReader.ReadStartElement("FontColor")
                fontColor = lineReader.ReadString()
                lineReader.ReadEndElement()
                lineReader.ReadStartElement("FontName")
                fontName = lineReader.ReadString()
                lineReader.ReadEndElement()
                lineReader.ReadStartElement("Indented")
                ' Indented is read only to move the reader past it; the value does not affect
                ' layout.
                lineReader.ReadContentAsInt()
                lineReader.ReadEndElement()
                lineReader.ReadStartElement("LeftFieldText")
                leftFieldText = lineReader.ReadString()
                lineReader.ReadEndElement()
                ' The literal text null marks an empty field, so each of the three fields is
                ' normalized to an empty string before the emptiness tests in getESCPOSMultiLines.
                If leftFieldText = "null" Then
                    leftFieldText = ""
                End If
                lineReader.ReadStartElement("CenterFieldText")
                centerFieldText = lineReader.ReadString()
                lineReader.ReadEndElement()
                If centerFieldText = "null" Then
                    centerFieldText = ""
                End If
                lineReader.ReadStartElement("RightFieldText")
                rightFieldText = lineReader.ReadString()
                lineReader.ReadEndElement()
                If rightFieldText = "null" Then
                    rightFieldText = ""
                End If

                currentFont = New Font(fontName, fontSize, currentFontStyle)
                'center Picture
                If centerFieldText.Contains("*******************************") Then
                    centerFieldText = strDup(CInt(getMaxESCPOSCharacterPerLine(currentFont.Size)), "*")
                ElseIf centerFieldText.Contains(">>>>>>>>>>>>>>>>>>>>>>>>>>>") Then
                    centerFieldText = strDup(CInt(getMaxESCPOSCharacterPerLine(currentFont.Size)), ">")
                ElseIf centerFieldText.Contains("^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^") Then
                    centerFieldText = strDup(CInt(getMaxESCPOSCharacterPerLine(currentFont.Size)), "^")
                ElseIf centerFieldText.Contains("=====================================") Then
                    centerFieldText = strDup(CInt(getMaxESCPOSCharacterPerLine(currentFont.Size)), "=")
                ElseIf centerFieldText.Contains("-------------------------------------") Then
                    centerFieldText = strDup(CInt(getMaxESCPOSCharacterPerLine(currentFont.Size)), "-")
                End If

                ' Each returned entry is one printed row that already carries its size and reverse
                ' prefix; the LF after it makes the printer print the row.
                multiLines = getESCPOSMultiLines(leftFieldText, centerFieldText, rightFieldText, currentFont)
                For i = 0 To multiLines.Count - 1
                    ESCPOStrseLines.Append(multiLines.Item(i).ToString() & ESCPOSlineFeed)
                Next
            End If
        Loop
        lineReader.Close()
        ESCPOStrseLines.Append("            " & ESCPOSlineFeed)
        ESCPOStrseLines.Append("            " & ESCPOSlineFeed)
        ESCPOStrseLines.Append("            " & ESCPOSlineFeed)
        ' Command characters built with ChrW are all below 128 (the largest, a GS ! value, is 112
        ' + 7 = 119), so Encoding.Default turns each into one byte of the same value.
        Dim myBytes() As Byte = System.Text.Encoding.Default.GetBytes(ESCPOStrseLines.ToString())

        System.Threading.Thread.Sleep(500)
        ' ESC d 3 prints and feeds three lines, then GS V selects a partial cut.
        myBytes = System.Text.Encoding.Default.GetBytes(ESCPOSlineFeedN(3) & getESCPOSPartialCut())
    End Sub
    ''' <summary>
    ''' Column count for a width multiplier: 0 means normal width and returns
    ''' ESCPOSMaxLenCharactorPerLine unchanged; any other value divides it, and the Double quotient
    ''' is rounded into the Integer result, so 40 with 2 gives 20 and 40 with 3 gives 13. A
    ''' configured width below 7 is returned undivided.
    ''' </summary>
    Private Function getESCPOSMaxCharacterPerLine(ByVal initXTimeWidth As Integer) As Integer
        Dim maxCharESCPOS As Integer = ESCPOSMaxLenCharactorPerLine
        Dim result As Integer
        result = maxCharESCPOS
        If initXTimeWidth = 0 Then
            result = maxCharESCPOS
        Else
            If result >= 7 Then
                result = (result) / initXTimeWidth
            Else
                result = maxCharESCPOS
            End If
        End If
        Return result
    End Function
    ''' <summary>
    ''' Maps a point size to the column budget, matching getESCPOSMyXTimeFontSize: up to 14 prints
    ''' at normal width and gets the full count, while 15 and above print double width and get half,
    ''' e.g. 40 becomes 20. CInt rounds first, so 14.5 counts as 14 and 14.6 as 15.
    ''' </summary>
    Private Function getMaxESCPOSCharacterPerLine(ByVal initFontSize As Double) As Double
        Dim result As Double
        result = getESCPOSMaxCharacterPerLine(0)
        If CInt(initFontSize) <= 12 Then
            result = getESCPOSMaxCharacterPerLine(0)
        ElseIf CInt(initFontSize) <= 14 Then
            result = getESCPOSMaxCharacterPerLine(0)

        ElseIf CInt(initFontSize) <= 16 Then
            result = getESCPOSMaxCharacterPerLine(2)
        ElseIf CInt(initFontSize) >= 17 Then
            result = getESCPOSMaxCharacterPerLine(2)
        End If
        Return result

    End Function
    ''' <summary>
    ''' Printed width in columns: characters in the Unicode OtherLetter category, which includes CJK
    ''' ideographs, take two columns and all others one, so 香蕉 x2 measures 2 + 2 + 1 + 1 + 1 = 7.
    ''' </summary>
    Private Function measureESCPOSFontLength(ByVal initString As String) As Integer
        Dim result As Integer = 0
        Try
            For Each ch As Char In initString
                If (Char.GetUnicodeCategory(ch) = UnicodeCategory.OtherLetter) Then
                    result = result + 2
                Else
                    result = result + 1
                End If
            Next
        Catch ex As Exception
            result = initString.Length
        End Try
        Return result
    End Function
    ''' <summary>
    ''' Counts only OtherLetter characters, which equals the extra columns they take beyond their
    ''' string length; callers subtract it from a PadRight width because PadRight counts characters,
    ''' not columns. In a 30-column field, 香蕉 padded to 28 gives 2 characters plus 26 spaces,
    ''' printed as 4 + 26 = 30 columns.
    ''' </summary>
    Private Function measureESCPOSFontLengthOnlyChineseAdjust(ByVal initString As String) As Integer
        Dim result As Integer = 0
        Try
            For Each ch As Char In initString
                If (Char.GetUnicodeCategory(ch) = UnicodeCategory.OtherLetter) Then
                    result = result + 1
                End If
            Next
        Catch ex As Exception
        End Try
        Return result
    End Function
    ''' <summary>
    ''' Builds GS ! n, the ESC/POS character-size command. n has the width step in the high nibble
    ''' (16 per step) and the height step in the low nibble, and each step adds one multiple of
    ''' normal size. So (1, 2) gives n = 16 + 2 = 18, which is double width and triple height.
    ''' Values outside 0 to 7 count as 0.
    ''' </summary>
    Private Function getESCPOSFontSize(ByVal initXTimeWidth As Integer, ByVal initXTimeHeight As Integer) As String
        Dim widthValue As Double = 0.0
        Dim heightValue As Double = 0.0
        Select Case initXTimeWidth
            Case 0
                widthValue = 0.0
            Case 1
                widthValue = 16
            Case 2
                widthValue = 32
            Case 3
                widthValue = 48
            Case 4
                widthValue = 64
            Case 5
                widthValue = 80
            Case 6
                widthValue = 96
            Case 7
                widthValue = 112
        End Select
        Select Case initXTimeHeight
            Case 0
                heightValue = 0.0
            Case 1
                heightValue = 1
            Case 2
                heightValue = 2
            Case 3
                heightValue = 3
            Case 4
                heightValue = 4
            Case 5
                heightValue = 5
            Case 6
                heightValue = 6
            Case 7
                heightValue = 7
        End Select
        Return ChrW(GS) & "!" & ChrW(widthValue + heightValue)
    End Function
    ''' <summary>
    ''' Prefix for one row. Up to 12 is normal and 13 to 14 doubles only the height. 15 to 16
    ''' doubles both, and 17 and up is double width with triple height. Width doubling starts at 15,
    ''' where getMaxESCPOSCharacterPerLine halves the column count. A strikeout font then adds GS B
    ''' 1 (reverse, white on black) and any other font adds GS B 0, so every row sets the reverse
    ''' state again.
    ''' </summary>
    Private Function getESCPOSMyXTimeFontSize(ByVal initFont As Font) As String
        Dim result As String = ""
        If initFont.Size <= 12 Then
            result = getESCPOSFontSize(0, 0)
        ElseIf initFont.Size <= 14 Then
            result = getESCPOSFontSize(0, 1)
        ElseIf initFont.Size <= 16 Then
            result = getESCPOSFontSize(1, 1)
        ElseIf initFont.Size >= 17 Then
            result = getESCPOSFontSize(1, 2)
        End If
        If initFont.Strikeout = True Then
            result = result & getESCPOSreverseCharacterLine(1)
        Else
            result = result & getESCPOSreverseCharacterLine(0)
        End If
        Return result
    End Function
    ''' <summary>
    ''' Lays out one Line as a list of printable rows within the column budget of its font size,
    ''' choosing a case by which of the left, center and right texts are empty. Padding only adds
    ''' spaces, so text longer than its share is printed whole and its row exceeds the budget; only
    ''' left text in the two wrapping cases is split over rows.
    ''' </summary>
    Public Function getESCPOSMultiLines(ByVal initLeftText As String, ByVal initCenterText As String, ByVal initRight As String, ByVal initFont As Font) As ArrayList
        Dim currentFontLine As String = ""
        Dim maxESCPOSCharInLine As Integer = CInt(getMaxESCPOSCharacterPerLine(initFont.Size))
        Dim maxESCPOSCharAtEachLine As New ArrayList
        Dim rightSpaces As Integer = 0
        Dim leftSpaces As Integer = 0
        Dim leftLen As Integer
        Dim centerLen As Integer
        Dim rightLen As Integer
        Dim temp As String = ""
        Dim centerIndexBegin As Integer = 0
        ' Nothing assigns this, so it stays 0 and continuation rows start with " ".PadRight(4), a
        ' four-space indent.
        Dim tempCenterLen As Double = 0
        Dim isFirstLine As Boolean = True
        leftLen = measureESCPOSFontLength(initLeftText)
        centerLen = measureESCPOSFontLength(initCenterText)
        rightLen = measureESCPOSFontLength(initRight)
        Dim strAdjust As Integer = 0
        Dim i As Integer
        ' All three fields: the center text sits in the middle, and the side texts get equal
        ' shares each, one column less than half of what the center leaves. For 40 columns and a
        ' 10-column center, (40 - 10) / 2 - 1 gives 14 per side.
        If initLeftText <> "" And initCenterText <> "" And initRight <> "" Then
            leftSpaces = (maxESCPOSCharInLine - centerLen) / 2 - 1
            rightSpaces = leftSpaces
            ' Hands 1 to 3 leftover columns back, the larger part to the right, so the row fills
            ' the budget. With a 10-column center the 2 left over make it 15 + 10 + 15 = 40. With
            ' a 9-column center, 31 / 2 = 15.5 rounds to 16, less 1 is 15, then 40 - 15 - 15 - 9 =
            ' 1 makes the right share 16.
            If maxESCPOSCharInLine - leftSpaces - rightSpaces - centerLen > 0 Then
                If maxESCPOSCharInLine - leftSpaces - rightSpaces - centerLen = 1 Then
                    rightSpaces = rightSpaces + 1
                ElseIf maxESCPOSCharInLine - leftSpaces - rightSpaces - centerLen = 2 Then
                    rightSpaces = rightSpaces + 1
                    leftSpaces = leftSpaces + 1
                ElseIf maxESCPOSCharInLine - leftSpaces - rightSpaces - centerLen = 3 Then
                    rightSpaces = rightSpaces + 2
                    leftSpaces = leftSpaces + 1
                End If
            End If
            ' Right text is right-aligned in its share and left text left-aligned in its share.
            initRight = initRight.PadLeft(rightSpaces)
            initLeftText = initLeftText.PadRight(leftSpaces)
            currentFontLine = getESCPOSMyXTimeFontSize(initFont) & initLeftText & initCenterText & initRight
            maxESCPOSCharAtEachLine.Add(currentFontLine)
        ElseIf initCenterText = "" And initLeftText <> "" And initRight <> "" Then
            leftSpaces = maxESCPOSCharInLine - rightLen
            ' Left text too wide: it is split on single spaces and wrapped word by word. The first
            ' emitted row carries the right text; later rows hold only padded left text and start
            ' with the four-space indent.
            If leftLen > leftSpaces Then
                Dim slipString As String() = initLeftText.Split(" "c) 'will create as many elements
                For i = 0 To slipString.GetUpperBound(0)
                    ' A word moves to a new row once the row so far, a space and that word would
                    ' reach leftSpaces, so every row stays strictly under it; if even the first
                    ' word reaches it, the first row holds only padding and the right text.
                    If measureESCPOSFontLength(temp & " " & slipString(i)) >= leftSpaces Then
                        strAdjust = measureESCPOSFontLengthOnlyChineseAdjust(temp)
                        If isFirstLine Then
                            maxESCPOSCharAtEachLine.Add(getESCPOSMyXTimeFontSize(initFont) & temp.PadRight(leftSpaces - strAdjust) & initRight)
                            isFirstLine = False
                        Else
                            maxESCPOSCharAtEachLine.Add(getESCPOSMyXTimeFontSize(initFont) & temp.PadRight(leftSpaces - strAdjust))
                        End If
                        temp = " ".PadRight(tempCenterLen + 4) & slipString(i)
                        ' The word that did not fit is also the last word, so its row is emitted
                        ' now because the loop ends here.
                        If slipString.GetUpperBound(0) = i Then
                            maxESCPOSCharAtEachLine.Add(getESCPOSMyXTimeFontSize(initFont) & (temp).PadRight(leftSpaces))
                        End If
                    Else
                        ' Only the very first word finds temp empty, since continuation rows begin
                        ' with the indent.
                        If temp = "" Then
                            temp = slipString(i)
                            initLeftText = temp
                        Else
                            temp = temp & " " & slipString(i)
                        End If
                        ' Words are used up with a row still open: emit it, attaching the right
                        ' text only if no row has been emitted yet.
                        If slipString.GetUpperBound(0) = i Then
                            strAdjust = measureESCPOSFontLengthOnlyChineseAdjust(temp)
                            If isFirstLine Then
                                maxESCPOSCharAtEachLine.Add(getESCPOSMyXTimeFontSize(initFont) & (temp).PadRight(leftSpaces - strAdjust) & initRight)
                                isFirstLine = False
                            Else
                                maxESCPOSCharAtEachLine.Add(getESCPOSMyXTimeFontSize(initFont) & temp.PadRight(leftSpaces))
                            End If
                        End If
                    End If
                Next
            Else
                ' Left text fits: pad it by columns rather than characters and append the right
                ' text in a single row.
                strAdjust = measureESCPOSFontLengthOnlyChineseAdjust(initLeftText)
                currentFontLine = getESCPOSMyXTimeFontSize(initFont) & initLeftText.PadRight(leftSpaces - strAdjust) & initRight
                maxESCPOSCharAtEachLine.Add(currentFontLine)
            End If
        ElseIf initCenterText <> "" And initLeftText = "" And initRight <> "" Then
            leftSpaces = (maxESCPOSCharInLine - centerLen) / 2
            rightSpaces = leftSpaces
            initRight = initRight.PadLeft(rightSpaces)
            initLeftText = initLeftText.PadRight(rightSpaces)
            currentFontLine = getESCPOSMyXTimeFontSize(initFont) & initLeftText & initCenterText & initRight
            maxESCPOSCharAtEachLine.Add(currentFontLine)
        ElseIf initCenterText <> "" And initLeftText <> "" And initRight = "" Then
            leftSpaces = (maxESCPOSCharInLine - centerLen) / 2
            rightSpaces = leftSpaces
            initRight = initRight.PadLeft(rightSpaces)
            initLeftText = initLeftText.PadRight(rightSpaces)
            currentFontLine = getESCPOSMyXTimeFontSize(initFont) & initLeftText & initCenterText & initRight
            maxESCPOSCharAtEachLine.Add(currentFontLine)
        ElseIf initCenterText = "" And initRight = "" Then
            leftSpaces = maxESCPOSCharInLine - rightLen
            If leftLen > leftSpaces Then
                Dim slipString As String() = initLeftText.Split(" "c) 'will create as many elements
                For i = 0 To slipString.GetUpperBound(0)
                    If measureESCPOSFontLength(temp & " " & slipString(i)) >= leftSpaces Then
                        strAdjust = measureESCPOSFontLengthOnlyChineseAdjust(temp)
                        If isFirstLine Then
                            maxESCPOSCharAtEachLine.Add(getESCPOSMyXTimeFontSize(initFont) & temp.PadRight(leftSpaces - strAdjust) & initRight)
                            isFirstLine = False
                        Else
                            maxESCPOSCharAtEachLine.Add(getESCPOSMyXTimeFontSize(initFont) & temp.PadRight(leftSpaces - strAdjust))
                        End If
                        temp = " ".PadRight(tempCenterLen + 4) & slipString(i)
                        If slipString.GetUpperBound(0) = i Then
                            maxESCPOSCharAtEachLine.Add(getESCPOSMyXTimeFontSize(initFont) & temp.PadRight(leftSpaces - strAdjust))
                        End If
                    Else
                        If temp = "" Then
                            temp = slipString(i)
                            initLeftText = temp
                        Else
                            temp = temp & " " & slipString(i)
                        End If
                        If slipString.GetUpperBound(0) = i Then
                            strAdjust = measureESCPOSFontLengthOnlyChineseAdjust(temp)
                            If isFirstLine Then
                                maxESCPOSCharAtEachLine.Add(getESCPOSMyXTimeFontSize(initFont) & temp.PadRight(leftSpaces - strAdjust) & initRight)
                                isFirstLine = False
                            Else
                                maxESCPOSCharAtEachLine.Add(getESCPOSMyXTimeFontSize(initFont) & (temp.PadRight(leftSpaces - strAdjust)))
                            End If
                        End If
                    End If
                Next
            Else
                strAdjust = measureESCPOSFontLengthOnlyChineseAdjust(initLeftText)
                currentFontLine = getESCPOSMyXTimeFontSize(initFont) & initLeftText.PadRight(leftSpaces - strAdjust) & initRight
                maxESCPOSCharAtEachLine.Add(currentFontLine)
            End If
        ElseIf initLeftText = "" And initRight = "" Then
            currentFontLine = getESCPOSSetCenterText() & getESCPOSMyXTimeFontSize(initFont) & initCenterText
            maxESCPOSCharAtEachLine.Add(currentFontLine)
        ElseIf initLeftText = "" And initCenterText = "" Then
            Dim tempLen As Double
            tempLen = getMaxESCPOSCharacterPerLine(initFont.Size)
            currentFontLine = getESCPOSMyXTimeFontSize(initFont) & initRight.PadLeft(tempLen)
            maxESCPOSCharAtEachLine.Add(currentFontLine)
        End If
        Return maxESCPOSCharAtEachLine
    End Function
    ''' <summary>
    ''' ESC a n selects justification: 0 left, 1 center, 2 right; this and the two helpers below
    ''' return those fixed commands, and getESCPOSSetJust takes n directly.
    ''' </summary>
    Private Function getESCPOSSetCenterText() As String
        Dim byteString As String
        byteString = ChrW(ESC) & "a" & ChrW(1)
        Return byteString
    End Function
    Private Function getESCPOSSetLeftText() As String
        Dim byteString As String
        byteString = ChrW(ESC) & "a" & ChrW(0)
        Return byteString
    End Function
    Private Function getESCPOSSetRightText() As String
        Dim byteString As String
        byteString = ChrW(ESC) & "a" & ChrW(2)
        Return byteString
    End Function
    Private Function getESCPOSSetJust(ByVal n As Byte) As String
        Dim byteString As String
        byteString = ChrW(ESC) & "a" & ChrW(n)
        Return byteString
    End Function
    ''' <summary>
    ''' A plain LF, which prints the buffered row and advances one line.
    ''' </summary>
    Private Function ESCPOSlineFeed() As String
        Dim byteString As String
        byteString = vbLf
        Return byteString
    End Function
    ''' <summary>
    ''' ESC d n prints the buffer and feeds n lines.
    ''' </summary>
    Private Function ESCPOSlineFeedN(ByVal n As Byte) As String
        Dim byteString As String
        byteString = ChrW(ESC) & "d" & ChrW(n)
        Return byteString
    End Function
    ''' <summary>
    ''' ESC @ resets the printer to its power-on settings, clearing size, justification and reverse
    ''' modes.
    ''' </summary>
    Private Function getESCPOSInititalPrinter() As String
        Dim byteString As String
        byteString = ChrW(ESC) & "@"
        Return byteString
    End Function
    ''' <summary>
    ''' GS V with m = 1 selects a partial cut of the paper.
    ''' </summary>
    Private Function getESCPOSPartialCut() As String
        Dim byteString As String
        byteString = ChrW(GS) & "V" & ChrW(1) & "1"
        Return byteString
    End Function
    ''' <summary>
    ''' ESC R n selects international character set n, which changes the glyphs a few ASCII codes
    ''' print as.
    ''' </summary>
    Private Function getESCPOSselectInternationCharacter(ByVal initIndex As Integer) As String
        Dim byteString As String
        byteString = ChrW(ESC) & "R" & ChrW(initIndex)
        Return byteString
    End Function
    ''' <summary>
    ''' GS B n turns reverse printing on for 1 and off for 0; any other value is sent as 0, so only
    ''' those two states reach the printer.
    ''' </summary>
    Private Function getESCPOSreverseCharacterLine(ByVal initValue As Integer) As String
        Dim byteString As String
        Dim tempvalue As Integer = 0
        If initValue = 0 Or initValue = 1 Then
            tempvalue = initValue
        Else
            tempvalue = 0
        End If
        byteString = ChrW(GS) & "B" & ChrW(tempvalue)
        Return byteString
    End Function
End Class

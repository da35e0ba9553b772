' Turns a print job, given as an XML document of Line elements (font size, style, name and a left,
' centre and right text), into printed output, and sends it by one of several routes picked from
' the connection type. The constructor fills the printer settings, either by parsing markers in
' the device name or from an advanced-settings XML. printReceipt then runs the chosen route,
' either on the calling thread or on a new thread. The routes are GDI+ drawing on a Windows
' printer, an ESC/POS byte stream handed to the print-data delegate, and a marked-up text handed
' to PosLinkTerminal. All routes measure line widths in character columns, from
' ESCPOSMaxLenCharactorPerLine. Failures go to localErrorMsg and to the log and alert delegates.
Imports System.Drawing
Imports System.Drawing.Printing
Imports System.IO
Imports System.Text
Imports System.Xml
Imports Newtonsoft.Json
''' <summary>
''' An instance holds one job's text, settings and progress, such as the page-resume index and the
''' print thread. Calling printReceipt again on the same instance aborts that instance's running
''' thread and reuses these fields.
''' </summary>
Public Class orderPrint
    ''' <summary>
    ''' The XML job text. Every route parses it afresh, and printPageLines parses it again for each
    ''' page.
    ''' </summary>
    Dim printText As String = ""
    Dim deviceName As String = ""
    ''' <summary>
    ''' Narrows the drawing width in printPageLines. It is in the page's hundredths of an inch, like
    ''' MarginBounds, and the constructor adds the global override to it.
    ''' </summary>
    Dim shrinkX As Integer = 0
    Dim startPrintThread As System.Threading.Thread
    Dim isColor As Boolean = False
    Dim isPrintLogo As Boolean = False
    Dim logoImagePath As String = ""
    Dim logoHeight As Integer = 0
    Dim logoWidth As Integer = 0
    ''' <summary>
    ''' ASCII control codes. The command builders below produce the same codes with Chr(27), Chr(29)
    ''' and Chr(10).
    ''' </summary>
    Const ESC As Byte = &H1B
    Const GS As Byte = &H1D
    Const LF As Byte = &HA
    ''' <summary>
    ''' Index of the first Line still to draw, so that the next PrintPage call resumes there. It is
    ''' a Single but is used as a line index through CInt.
    ''' </summary>
    Dim lastTotalLineCount As Single = 0.0F
    Dim localLogoLeft As Integer = 0
    Dim localLogoHeight As Integer = 0
    Dim localOrder As order
    Dim localListOrderDish As List(Of orderDish)
    Dim localLang As Integer = 0
    Dim localKitchenTitle As String = ""
    Dim localFontSizePlus As Integer = 0
    Dim localOrderID As String = ""
    Dim localOrderInvoiceNo As String = ""
    Dim localTerminalInfo As terminalInfo = Nothing
    ''' <summary>
    ''' Column count of a normal-size row, 42 unless the device name or the advanced XML gives a
    ''' positive value. Every ESC/POS and POSLink width, separator length and padding is derived
    ''' from it.
    ''' </summary>
    Dim ESCPOSMaxLenCharactorPerLine As Integer = 42
    ''' <summary>
    ''' Exposes the job's failure text. A caller can read it after printReceipt, or set it to empty
    ''' before reusing the instance.
    ''' </summary>
    Public Property vLocalErrorMsg() As String
        Get
            Return localErrorMsg
        End Get
        Set(ByVal value As String)
            localErrorMsg = value
        End Set
    End Property

    Dim localErrorMsg As String = ""
    Dim localDisplayAlert As displayAlertDelegate = Nothing
    Dim localPrintData As printDataDelegate = Nothing
    Dim localDeviceAddress As String = ""
    ''' <summary>
    ''' -1 means the text is encoded as ASCII. Any other value is passed to Encoding.GetEncoding.
    ''' </summary>
    Dim localCodePage As Integer = -1
    ''' <summary>
    ''' Blank rows printed after the last Line. If this is 0, the ESC/POS route still prints five.
    ''' </summary>
    Dim localLastNEndLineFee As Integer = 0
    Dim localAddOrderLogDel As addOrderLogDel = Nothing
    Dim localNTimeBeepSound As Integer = 0
    Dim localIsOpenCashDrawer As Boolean = False
    Dim localIsNoCut As Boolean = False
    ''' <summary>
    ''' Comma-separated decimal character codes that ESCPOSOpenCashDrawer turns into characters one
    ''' by one. Only a non-blank value from the advanced XML replaces it.
    ''' </summary>
    Dim localOpenCashDrawerCode As String = "27,112,0,50,250"
    Dim localAdvancePrinterSettingXml As String = ""
    ''' <summary>
    ''' Decides the route in printReceipt. It is the whole device name, or the connection type from
    ''' the advanced XML.
    ''' </summary>
    Dim localConnnectionType As String = ""
    Dim localIsUseRemotePrinting As Boolean = False
    Dim localRemotePrintingID As String = ""
    Dim localIsShowErrorMsg As Boolean = False
    'Printer Setting
    Private Sub setPrinterSetting(initDeviceName As String)
        'Open Cash Drawer
        localOpenCashDrawerCode = "27,112,0,50,250"
        'Setting Printer
        localConnnectionType = initDeviceName

        ' A non-empty address passed to the constructor takes precedence. Otherwise the address is
        ' the text between the first and the last '@', e.g. "lan@abc@Feed5" gives "abc". With only
        ' one '@' no address is taken from the name.
        If localDeviceAddress = "" And initDeviceName.IndexOf("@") < initDeviceName.LastIndexOf("@") Then
            localDeviceAddress = initDeviceName.Substring(initDeviceName.IndexOf("@") + 1, initDeviceName.LastIndexOf("@") - 1 - initDeviceName.IndexOf("@"))
        End If

        ' Code-page names are matched without regard to case, and the first match in this order
        ' wins. For example, a name containing both "gbk" and "utf8" gets 936. With no match, the
        ' value stays -1 and the text is sent as ASCII.
        If initDeviceName.ToLower.Contains("gbk") Then
            localCodePage = 936
        ElseIf initDeviceName.ToLower.Contains("big5") Then
            localCodePage = 950
        ElseIf initDeviceName.ToLower.Contains("thai") Then
            localCodePage = 874
        ElseIf initDeviceName.ToLower.Contains("vietnamese") Then
            localCodePage = 1258
        ElseIf initDeviceName.ToLower.Contains("utf8") Then
            localCodePage = 65001
        End If

        ' Only the single character after "Feed" is read, and the match is case-sensitive. "Feed5"
        ' gives 5 and "Feed12" gives 1. A name ending in "Feed" makes Substring throw, which gives
        ' 0.
        If initDeviceName.Contains("Feed") Then
            Try
                localLastNEndLineFee = Val(initDeviceName.Substring(initDeviceName.IndexOf("Feed") + 4, 1))
            Catch ex As Exception
                localLastNEndLineFee = 0
            End Try
        End If

        'FontSizeN2
        'FontSize2
        Try
            ' "FontSizeN" is tested first because "FontSize" is its prefix; in the other order,
            ' "FontSizeN2" would read "N" and give 0. "FontSizeN2" gives -2 and "FontSize3" gives
            ' 3. A marker at the very end of the name throws, and the value stays as it was.
            If initDeviceName.Contains("FontSizeN") Then
                localFontSizePlus = Val(initDeviceName.Substring(initDeviceName.IndexOf("FontSizeN") + 9, 1)) * -1
            ElseIf initDeviceName.Contains("FontSize") Then
                localFontSizePlus = Val(initDeviceName.Substring(initDeviceName.IndexOf("FontSize") + 8, 1))
            End If
        Catch ex As Exception

        End Try

        'MaxLenCharacterPerLine: 48 character per line for 80 mm printer, 35 character for 58 mm printer
        '-48, -35
        Try
            If initDeviceName.Contains("-") Then
                ' The text from the first hyphen to the end goes through getOnlyNumeric and then
                ' Val. Only a positive result replaces the default width; a zero, a negative
                ' result or an exception keeps it.
                Dim nMaxLenCharacterPerLine As Integer = Val(getOnlyNumeric(initDeviceName.Substring(initDeviceName.IndexOf("-"), initDeviceName.Length - initDeviceName.IndexOf("-"))))
                If nMaxLenCharacterPerLine > 0 Then
                    ESCPOSMaxLenCharactorPerLine = nMaxLenCharacterPerLine
                End If
            End If
        Catch ex As Exception

        End Try

        If initDeviceName.Contains("Beep") Then
            Try
                ' One character after "Beep", matched case-sensitively. "Beep2" gives two beeps,
                ' while a non-digit there gives Val 0 and so no beep.
                localNTimeBeepSound = Val(initDeviceName.Substring(initDeviceName.IndexOf("Beep") + 4, 1))
            Catch ex As Exception
                localNTimeBeepSound = 0
            End Try
        End If
        If initDeviceName.ToLower.Contains("CashDrawer".ToLower) Then
            localIsOpenCashDrawer = True
        End If
        ' The constructor assigns deviceName before this runs, so this reads the same name as
        ' initDeviceName, in any letter case.
        If deviceName.ToLower.Contains("nocut") Then
            localIsNoCut = True
        End If

    End Sub
    ''' <summary>
    ''' When the advanced XML is used, the device-name parsing does not run at all. The connection
    ''' type and the address come only from the XML, and the address overwrites one passed to the
    ''' constructor. The code page, the row width and the drawer code keep their defaults unless the
    ''' XML gives a positive or non-blank value. The feed count, font size adjustment, beep count,
    ''' drawer flag and no-cut flag are copied as given.
    ''' </summary>
    Private Sub setPrinterSettingXml(initPrinterInfo As printerInfo)
        With initPrinterInfo
            localConnnectionType = .getConnectionType
            localDeviceAddress = .getDeviceAddress
            If .getCodePage > 0 Then
                localCodePage = .getCodePage
            End If
            localLastNEndLineFee = .getNFeedLine
            localFontSizePlus = .getEntireFontSizePlus
            Dim nMaxLenCharacterPerLine As Integer = .getMaxLenPerLine
            If nMaxLenCharacterPerLine > 0 Then
                ESCPOSMaxLenCharactorPerLine = nMaxLenCharacterPerLine
            End If
            localNTimeBeepSound = .getNBeep
            localIsOpenCashDrawer = .getIsOpenCashDrawer
            localIsNoCut = .getIsNoCut
            If .getOpenCashDrawerCode.Trim <> "" Then
                localOpenCashDrawerCode = .getOpenCashDrawerCode
            End If

        End With
    End Sub
    ''' <summary>
    ''' Stores the job, then fills the printer settings. The order matters: localDeviceAddress and
    ''' deviceName are assigned before setPrinterSetting runs, which is how a passed address wins
    ''' and how the no-cut check sees the name. An exception while the settings are read is
    ''' swallowed, and the fields keep whatever was set up to that point.
    ''' </summary>
    Public Sub New(ByVal initText As String, ByVal initDeviceName As String, ByVal initShrinkX As Integer, ByVal initIsColor As Boolean, Optional initIsPrintLogo As Boolean = True, Optional ByVal initLogoLeft As Integer = 0, Optional ByVal initLogoHeight As Integer = 0, Optional ByVal initOrderID As String = "", Optional ByVal initOrderInvoiceNo As Double = -1, Optional initTerminalInfo As terminalInfo = Nothing, Optional ByVal initDisplayAlert As displayAlertDelegate = Nothing, Optional ByVal initPrintData As printDataDelegate = Nothing, Optional ByVal initDeviceAddress As String = "", Optional initAddOrderLogDel As addOrderLogDel = Nothing, Optional initAdvancePrinterSettingXml As String = "", Optional initIsUseRemotePrinting As Boolean = False, Optional initRemotePrintingID As String = "", Optional initIsShowErrorMsg As Boolean = True)
        'Advance Printing Setting
        'Raw.FontSizeN2.-40.BeepN2.CashDrawer80,92,1,20,255.NoCut.Feed5.Normal

        localDisplayAlert = initDisplayAlert
        printText = initText
        deviceName = initDeviceName
        ' The per-call shrink and the terminal-wide override add up. For example, 50 and 20 narrow
        ' the drawing width by 70 hundredths of an inch.
        shrinkX = initShrinkX + rstTerminalInfo.vShrinkXOverride
        isColor = initIsColor
        lastTotalLineCount = 0.0F

        localLogoHeight = initLogoHeight
        localLogoLeft = initLogoLeft
        localOrderID = initOrderID
        ' -1 is the "no invoice number" value. Any other number becomes text, for example 1025
        ' becomes "1025", and it is used only in error messages.
        If initOrderInvoiceNo = -1 Then
            localOrderInvoiceNo = ""
        Else
            localOrderInvoiceNo = initOrderInvoiceNo.ToString
        End If
        localTerminalInfo = initTerminalInfo
        localPrintData = initPrintData
        localDeviceAddress = initDeviceAddress
        localAddOrderLogDel = initAddOrderLogDel
        localAdvancePrinterSettingXml = initAdvancePrinterSettingXml
        localIsUseRemotePrinting = initIsUseRemotePrinting
        localRemotePrintingID = initRemotePrintingID
        localIsShowErrorMsg = initIsShowErrorMsg
        Try
            If localAdvancePrinterSettingXml <> "" Then
                Dim localPrinterInfo As New printerInfo
                localPrinterInfo.vXmlNote = localAdvancePrinterSettingXml
                ' If the XML's own flag is off, the device name is parsed as though no XML had
                ' been given.
                If localPrinterInfo.getIsUseAdvanceSetting = True Then
                    setPrinterSettingXml(localPrinterInfo)
                Else
                    setPrinterSetting(initDeviceName)
                End If
            Else
                setPrinterSetting(initDeviceName)
            End If
        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Draws the layout on the Windows printer named by the device name. A failure, such as a
    ''' printer that is not installed, sets localErrorMsg, so printReceipt returns False, and is
    ''' reported through the log and alert delegates.
    ''' </summary>
    Private Sub startPrinting()
        Dim strError As String = "Invoice #:" & localOrderInvoiceNo & " did not print to " & deviceName
        Try
            Dim localPrintDocument As New PrintDocument()
            localPrintDocument.PrinterSettings.PrinterName = deviceName
            lastTotalLineCount = 0.0F
            AddHandler localPrintDocument.PrintPage, AddressOf printPageLines
            ' Print raises PrintPage on this thread, once for each page, for as long as the
            ' handler sets HasMorePages.
            localPrintDocument.Print()
        Catch ex As Exception
            localErrorMsg = strError & vbCrLf & ex.Message
            If localOrderID <> "" And localAddOrderLogDel IsNot Nothing Then localAddOrderLogDel.Invoke("", "Order Print", localOrderID, localErrorMsg, True, localTerminalInfo.vTerminalNo)
            If localDisplayAlert IsNot Nothing Then localDisplayAlert.Invoke("Order Print", localErrorMsg, "Ok")
        End Try
    End Sub
    ''' <summary>
    ''' Draws the Line elements from number lastTotalLineCount on. Each line is as high as its
    ''' tallest field; the left field is drawn left-aligned, the centre one centred and the right
    ''' one right-aligned across the width, which shrinkX narrows. The drawing box has no height,
    ''' so no line is clipped. When a line no longer fits on the page, the next page starts with
    ''' it. Image lines are not drawn. Drawing is in points: Mono's printing graphics puts one unit
    ''' at one point whatever the page unit, and Windows converts as asked. The page's bounds are
    ''' in hundredths of an inch, 0.72 of a point.
    ''' </summary>
    Private Sub printPageLines(ByVal sender As Object, ByVal e As PrintPageEventArgs)
        ' Each page parses the whole text again and skips to lastTotalLineCount, so the text must
        ' not change between pages.
        Dim localDocument As New XmlDocument()
        localDocument.LoadXml(printText)
        Dim localLines As XmlNodeList = localDocument.SelectNodes("/Lines/Line")
        ' Worked example: MarginBounds left 100, width 650 and shrinkX 50 give x = 72 points and
        ' width = 600 × 0.72 = 432 points.
        Dim localBounds As New RectangleF(e.MarginBounds.Left * 0.72F, e.MarginBounds.Top * 0.72F, (e.MarginBounds.Width - shrinkX) * 0.72F, 0)
        e.Graphics.PageUnit = GraphicsUnit.Point
        ' False unless a page break sets it, so reaching the last Line ends the job.
        e.HasMorePages = False
        For i As Integer = CInt(lastTotalLineCount) To localLines.Count - 1
            Dim localFields As String() = {localLines(i)("LeftFieldText").InnerText, localLines(i)("CenterFieldText").InnerText, localLines(i)("RightFieldText").InnerText}
            ' Tested before "null" is cleared. Image lines consume no height here.
            If localFields(0).Contains("<printImageForProductSQL>") Or localFields(0).Contains("printImageForPathFile") Then
                Continue For
            End If
            ' FontStyle is read as an integer and cast to the System.Drawing.FontStyle flags.
            ' FontSize is parsed by CSng under the current culture. Each Line's font is disposed
            ' after the line is drawn.
            Using localFont As New System.Drawing.Font(localLines(i)("FontName").InnerText, CSng(localLines(i)("FontSize").InnerText), CType(CInt(localLines(i)("FontStyle").InnerText), System.Drawing.FontStyle))
                Dim localHeight As Single = localFont.GetHeight(e.Graphics)
                For j As Integer = 0 To 2
                    If localFields(j) = "null" Then
                        localFields(j) = ""
                    End If
                    ' The row height is the largest of the font's line height and each field's
                    ' wrapped height at the full box width. A field longer than the width
                    ' therefore wraps and makes the row taller.
                    localHeight = Math.Max(localHeight, e.Graphics.MeasureString(localFields(j), localFont, CInt(localBounds.Width)).Height)
                Next
                ' The second condition lets a line that sits at the top of a page print even when
                ' it is taller than the page. Otherwise such a line would start a new page on
                ' every call, and HasMorePages would never become False.
                If localBounds.Y + localHeight > e.MarginBounds.Bottom * 0.72F And localBounds.Y > e.MarginBounds.Top * 0.72F Then
                    lastTotalLineCount = i
                    e.HasMorePages = True
                    Exit Sub
                End If
                For j As Integer = 0 To 2
                    ' j = 0, 1, 2 map to StringAlignment Near, Center and Far. All three fields
                    ' are drawn into the same box, so long texts can overlap.
                    e.Graphics.DrawString(localFields(j), localFont, Brushes.Black, localBounds, New StringFormat() With {.Alignment = CType(j, StringAlignment)})
                Next
                localBounds.Y += localHeight
            End Using
        Next
    End Sub
    Private Sub startPrintHibachiImageBox()
    End Sub
    ''' <summary>
    ''' Returns True unless an exception escapes the synchronous route or localErrorMsg is non-empty
    ''' when it is checked. initType 1 selects the image-box routine. Otherwise the connection type
    ''' picks the POSLink, ESC/POS or Windows-driver route, in that order of tests.
    ''' </summary>
    Public Function printReceipt(Optional initType As Integer = 0) As Boolean
        Dim strError As String = "Invoice #:" & localOrderInvoiceNo & " did not print to " & deviceName
        printReceipt = True
        Try
            ' This global flag decides between running the route on the calling thread and
            ' starting a thread.
            If restaurant.vDoNotUseMultiThreadPrinting = True Then
                If initType = 1 Then
                    Call startPrintHibachiImageBox()
                ElseIf localConnnectionType.ToLower.Contains("poslink") Or localConnnectionType.ToLower.Contains("localpax") Then
                    Call POSLinkPrinting()
                ElseIf localConnnectionType.Contains("Raw") Or localConnnectionType.IndexOf("lan") = 0 Or localConnnectionType.IndexOf("bluetooth") = 0 Then
                    Call ESCPOSPrinting()
                Else
                    Call startPrinting()
                End If
                ' localErrorMsg is the only failure signal checked. ESCPOSPrinting assigns it only
                ' when the text has no Lines root.
                If localErrorMsg <> "" Then
                    printReceipt = False
                End If
                Exit Function
            End If
        Catch ex As Exception
            If localOrderID <> "" Then
                If localAddOrderLogDel IsNot Nothing Then
                    localAddOrderLogDel.Invoke("", "Order Print", localOrderID, strError & vbCrLf & ex.Message, True, localTerminalInfo.vTerminalNo)
                End If
                If localDisplayAlert IsNot Nothing Then localDisplayAlert.Invoke("Order Print", strError & vbCrLf & ex.Message, "Ok")
            Else
                If localDisplayAlert IsNot Nothing Then localDisplayAlert.Invoke("Order Print", strError & vbCrLf & ex.Message, "Ok")
            End If
            printReceipt = False
            Exit Function
        End Try
        ' Threaded path: a running print thread of this instance is aborted, and Finally always
        ' starts a new one. This path chooses by the connection type, as the synchronous path
        ' does.
        Try
            ' Only a thread still in the Running state is aborted. Any failure here is ignored,
            ' because Finally starts the new thread regardless.
            If startPrintThread IsNot Nothing Then
                If startPrintThread.ThreadState = Threading.ThreadState.Running Then
                    startPrintThread.Abort()
                End If
            End If
        Catch ex As Exception
        Finally
            Try
                If initType = 1 Then
                    startPrintThread = New System.Threading.Thread(New System.Threading.ThreadStart(AddressOf startPrintHibachiImageBox))
                ElseIf localConnnectionType.ToLower.Contains("poslink") Or localConnnectionType.ToLower.Contains("localpax") Then
                    startPrintThread = New System.Threading.Thread(New System.Threading.ThreadStart(AddressOf POSLinkPrinting))
                ElseIf localConnnectionType.Contains("Raw") Or localConnnectionType.IndexOf("lan") = 0 Or localConnnectionType.IndexOf("bluetooth") = 0 Then
                    startPrintThread = New System.Threading.Thread(New System.Threading.ThreadStart(AddressOf ESCPOSPrinting))
                Else
                    startPrintThread = New System.Threading.Thread(New System.Threading.ThreadStart(AddressOf startPrinting))
                End If
                ' Start returns at once. The new thread reads this instance's fields, so they must
                ' not be changed while it runs.
                startPrintThread.Start()
            Catch ex As Exception
                If localOrderID <> "" Then
                    If localAddOrderLogDel IsNot Nothing Then
                        localAddOrderLogDel.Invoke("", "Order Print", localOrderID, strError & vbCrLf & ex.Message, True, localTerminalInfo.vTerminalNo)
                    End If
                    If localDisplayAlert IsNot Nothing Then localDisplayAlert.Invoke("Order Print", strError & vbCrLf & ex.Message, "Ok")
                Else
                    If localDisplayAlert IsNot Nothing Then localDisplayAlert.Invoke("Order Print", strError & vbCrLf & ex.Message, "Ok")
                End If
            End Try
        End Try
        ' Start does not wait for the thread, so this sees localErrorMsg as it stands at that
        ' moment. It may still hold a message from an earlier call on this instance.
        If localErrorMsg <> "" Then
            printReceipt = False
        End If
    End Function
    ''' <summary>
    ''' Lays out one Line for an OPOS printer as getESCPOSMultiLines does, with the OPOS size
    ''' sequence in front of each row and the OPOS measures for lengths and padding. A centre text
    ''' sits between two equal sides; otherwise the left text, wrapped at spaces with continuation
    ''' rows indented by four, is padded to where the right text starts on the first row.
    ''' </summary>
    Public Function getOposMultiLines(ByVal initLeftText As String, ByVal initCenterText As String, ByVal initRight As String, ByVal initFont As Font) As ArrayList
        Dim localReturnMultiLines As New ArrayList
        Dim localLeftCount As Integer = 0
        Dim localVocher As String = ""
        If initCenterText <> "" Then
            ' Worked example: with a width of 42 and "TOTAL" at size 12, (42 − 5) / 2 = 18.5,
            ' which is stored in an Integer as 18 under banker's rounding. With both sides present
            ' it becomes 17, giving 17 + 5 + 17 = 39 characters. A side longer than this is not
            ' cut.
            localLeftCount = (ESCPOSMaxLenCharactorPerLine - measureOPosFontLength(initCenterText, initFont.Size)) / 2
            If initLeftText <> "" And initRight <> "" Then
                localLeftCount -= 1
            End If
            localReturnMultiLines.Add(getOPosFontSize(initFont.Size) & initLeftText.PadRight(measureOPosLength(localLeftCount, initFont.Size)) & initCenterText & initRight.PadLeft(measureOPosLength(localLeftCount, initFont.Size)))
            Return localReturnMultiLines
        End If
        localLeftCount = ESCPOSMaxLenCharactorPerLine - measureOPosFontLength(initRight, initFont.Size)
        For Each localWord As String In initLeftText.Split(" "c)
            ' A row closes when adding the next word would reach localLeftCount, so a row holds at
            ' most localLeftCount − 1 characters. With a width of 42 and a right text of "12.50",
            ' that is 36. The first word always starts the row, whatever its length.
            If localVocher <> "" And measureOPosFontLength(localVocher & " " & localWord, initFont.Size) >= localLeftCount Then
                localReturnMultiLines.Add(getOPosFontSize(initFont.Size) & localVocher.PadRight(measureOPosLength(localLeftCount, initFont.Size)) & initRight)
                ' Cleared so that the right text appears only on the first row, and the
                ' continuation rows carry padding alone.
                initRight = ""
                localVocher = Space(4) & localWord
            ElseIf localVocher = "" Then
                localVocher = localWord
            Else
                localVocher += " " & localWord
            End If
        Next
        localReturnMultiLines.Add(getOPosFontSize(initFont.Size) & localVocher.PadRight(measureOPosLength(localLeftCount, initFont.Size)) & initRight)
        Return localReturnMultiLines
    End Function

    ''' <summary>
    ''' For sizes up to 20, every band returns the plain character count, so OPOS padding and
    ''' centring are counted in characters.
    ''' </summary>
    Private Function measureOPosFontLength(ByVal initString As String, ByVal initFontSize As Long) As Integer
        Dim localLen As Integer = 0
        If initFontSize <= 12 Then
            localLen = initString.Length
        ElseIf initFontSize > 12 And initFontSize <= 16 Then
            localLen = initString.Length * 1
        ElseIf initFontSize > 16 And initFontSize <= 20 Then
            localLen = initString.Length * 1
        End If
        Return localLen
    End Function
    Private Function measureOPosLength(ByVal initLenght As Integer, ByVal initFontSize As Long) As Integer
        Dim localLen As Integer = 0
        If initFontSize <= 12 Then
            localLen = initLenght
        ElseIf initFontSize > 12 And initFontSize <= 16 Then
            localLen = initLenght * 1
        ElseIf initFontSize > 16 And initFontSize <= 20 Then
            localLen = initLenght * 1
        End If
        Return localLen
    End Function
    ''' <summary>
    ''' The width factor is always 1. The height is 1 up to 12 and above 20, 2 for sizes above 12 up
    ''' to 16, and 3 above 16 up to 20. Size is compared as a Single, so 12.5 falls into the
    ''' height-2 band.
    ''' </summary>
    Private Function getOPosFontSize(ByVal initFontSize As Single) As String
        Dim escAssic As String = Chr(27)
        Dim localFontSize As String = escAssic & "|1hC" & escAssic & "|1vC"
        If initFontSize <= 12 Then
            localFontSize = escAssic & "|1hC" & escAssic & "|1vC"
        ElseIf initFontSize > 12 And initFontSize <= 16 Then
            localFontSize = escAssic & "|1hC" & escAssic & "|2vC"
        ElseIf initFontSize > 16 And initFontSize <= 20 Then
            localFontSize = escAssic & "|1hC" & escAssic & "|3vC"
        End If
        Return localFontSize
    End Function
    ''' <summary>
    ''' Sends only the drawer command, encoded with the job's code page, through the same delegate
    ''' and port 9100 as ESCPOSPrinting. Any exception is swallowed and nothing is reported.
    ''' </summary>
    Public Sub startOpenCashDrawer()
        Try
            Dim localMemory As New MemoryStream()
            Dim localBw As New BinaryWriter(localMemory)
            localBw.Write(getTextEncodingGetBytes(Chr(1), localCodePage))
            localBw.Write(getTextEncodingGetBytes(ESCPOSOpenCashDrawer, localCodePage))
            localBw.Write(getTextEncodingGetBytes(Chr(4), localCodePage))
            localBw.Flush()
            Dim data() As Byte = localMemory.ToArray
            ' The returned task is not awaited, so this method returns before sending finishes,
            ' and failures in the send are not caught here.
            If localPrintData IsNot Nothing Then localPrintData.Invoke(deviceName, localConnnectionType, localDeviceAddress, 9100, data, localIsUseRemotePrinting, localRemotePrintingID, localIsShowErrorMsg).ConfigureAwait(False)

            localMemory.Close()
            localMemory.Dispose()
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Reads past the Lines root, also when no whitespace follows it. A document whose root is not
    ''' Lines is reported through the log and the alert, the reader is closed and False returned, so
    ''' nothing is sent.
    ''' </summary>
    Private Function isReadLinesRoot(ByVal initReader As XmlReader) As Boolean
        Try
            ' When the reader already stands on, or can move to, a Lines start tag, nothing is
            ' consumed, and the caller's first Read steps past it. Any other root makes
            ' ReadStartElement throw into the Catch.
            If Not initReader.IsStartElement("Lines") Then
                initReader.ReadStartElement("Lines")
            End If
            Return True
        Catch ex As Exception
            localErrorMsg = "Invoice #:" & localOrderInvoiceNo & " did not print to " & deviceName & vbCrLf & ex.Message
            If localOrderID <> "" And localAddOrderLogDel IsNot Nothing Then localAddOrderLogDel.Invoke("", "Order Print", localOrderID, localErrorMsg, True, localTerminalInfo.vTerminalNo)
            If localDisplayAlert IsNot Nothing Then localDisplayAlert.Invoke("Printing", localErrorMsg, "Ok")
            initReader.Close()
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Builds the whole job in memory and sends it in one call. The stream holds a printer reset,
    ''' one or more encoded rows per Line, trailing blank rows, a cut unless NoCut is set, then the
    ''' optional beep and drawer commands. The Line elements are read with a forward-only reader, so
    ''' their children must come in the order read below.
    ''' </summary>
    Private Sub ESCPOSPrinting()
        Dim fontSize As Long = 12
        Dim fontName As String = restaurant.vFontNameForPrinting
        Dim fontStyle As defineVariable.FontStyle = defineVariable.FontStyle.Regular 'Regular, Bold, Italic, Underline,Strikeout

        Dim leftText As String = ""
        Dim centerText As String = ""
        Dim rightText As String = ""
        Dim stringReader As New System.IO.StringReader(printText)
        Dim localFont As Font
        Dim localMemory As New MemoryStream()
        Dim localBw As New BinaryWriter(localMemory)
        Dim localCount As Integer = 0
        ' A forward-only reader, unlike printPageLines' XmlDocument. A malformed or out-of-order
        ' Line fails only that Line.
        Dim localReader As XmlReader = XmlReader.Create(stringReader)
        Dim localMultiLinesText As New List(Of String)
        'Logo
        localBw.Write(getTextEncodingGetBytes(getESCPOSInititalPrinter(), localCodePage))
        If isPrintLogo = True Then
        End If
        ' The reset bytes are already in the stream, but a wrong root exits before anything is
        ' sent.
        If Not isReadLinesRoot(localReader) Then Exit Sub
        While (localReader.Read())
            Try
                'Only detect start elements.
                If (localReader.Name = "Line") And (localReader.NodeType = System.Xml.XmlNodeType.Element) Then
                    localReader.ReadStartElement("Line")

                    localReader.ReadStartElement("FontSize")
                    ' ReadContentAsLong needs an integer, so a size such as "12.5" throws and the
                    ' Line is skipped.
                    fontSize = localReader.ReadContentAsLong()
                    localReader.ReadEndElement()

                    localReader.ReadStartElement("FontStyle")
                    fontStyle = localReader.ReadContentAsInt()
                    localReader.ReadEndElement()

                    ' FontColor and Indented are read only to move the reader forward. Their
                    ' values do not affect the output.
                    localReader.ReadStartElement("FontColor")
                    localReader.ReadString()
                    localReader.ReadEndElement()

                    localReader.ReadStartElement("FontName")
                    fontName = localReader.ReadString
                    localReader.ReadEndElement()

                    localReader.ReadStartElement("Indented")
                    localReader.ReadContentAsInt()
                    localReader.ReadEndElement()

                    localReader.ReadStartElement("LeftFieldText")
                    leftText = localReader.ReadString
                    localReader.ReadEndElement()
                    If leftText = "null" Then
                        leftText = ""
                    End If

                    localReader.ReadStartElement("CenterFieldText")
                    centerText = localReader.ReadString
                    localReader.ReadEndElement()
                    If centerText = "null" Then
                        centerText = ""
                    End If

                    localReader.ReadStartElement("RightFieldText")
                    rightText = localReader.ReadString
                    localReader.ReadEndElement()
                    If rightText = "null" Then
                        rightText = ""
                    End If

                    If leftText.Contains("<printImageForProductSQL>") Or leftText.Contains("printImageForPathFile") Then
                        Try
                            ' For image lines, the centre text carries the width, height and
                            ' typeData tags, which getSingleTagXml reads.
                            Dim nImageWidth As Integer = Val(getSingleTagXml(centerText, "width"))
                            Dim nImageHeight As Integer = Val(getSingleTagXml(centerText, "height"))
                            Dim nTypeData As Integer = Val(getSingleTagXml(centerText, "typeData"))
                            If nImageWidth = 0 Then
                                nImageWidth = 200
                            End If
                            Try
                                ' Only typeData 1 sends anything. The file's bytes go into the
                                ' stream unencoded, between the text rows.
                                If nTypeData = 1 Then
                                    Dim imageBytes() As Byte = takeOrderFunction.getContentFromFileByByte(takeOrderFunction.getFilePathForPrinting(leftText))
                                    localBw.Write(imageBytes)
                                End If
                            Catch exImageFile As Exception
                            End Try
                        Catch exImage As Exception
                        End Try
                        Continue While
                    End If

                    ' fontSize is read fresh for each Line, so the adjustment does not build up.
                    ' Size 12 with FontSizeN2 prints as size 10.
                    fontSize += localFontSizePlus
                    localFont = New Font(fontName, fontSize, fontStyle)

                    ' Tabs become four spaces before measuring, so they count as four columns.
                    leftText = leftText.Replace(Chr(9), Space(4))
                    centerText = centerText.Replace(Chr(9), Space(4))
                    rightText = rightText.Replace(Chr(9), Space(4))

                    ' A centre text containing a long run of one of these characters becomes a
                    ' full row of that character. For example, with a width of 42, size 12 gives
                    ' 42 stars and size 16 gives 21, because rows above size 14 print at double
                    ' width.
                    If centerText.Contains("*******************************") Then
                        centerText = strDup(getMaxESCPOSCharacterPerLine(localFont.Size), "*")
                    ElseIf centerText.Contains(">>>>>>>>>>>>>>>>>>>>>>>>>>>") Then
                        centerText = strDup(getMaxESCPOSCharacterPerLine(localFont.Size), ">")
                    ElseIf centerText.Contains("^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^") Then
                        centerText = strDup(getMaxESCPOSCharacterPerLine(localFont.Size), "^")
                    ElseIf centerText.Contains("=====================================") Then
                        centerText = strDup(getMaxESCPOSCharacterPerLine(localFont.Size), "=")
                    ElseIf centerText.Contains("-------------------------------------") Then
                        centerText = strDup(getMaxESCPOSCharacterPerLine(localFont.Size), "-")
                    End If


                    localMultiLinesText = getESCPOSMultiLines(leftText, centerText, rightText, localFont)
                    For i As Integer = 0 To localMultiLinesText.Count - 1
                        ' Every row ends with a line feed and is encoded with the job's code page.
                        localBw.Write(getTextEncodingGetBytes(localMultiLinesText(i) & ESCPOSlineFeed, localCodePage))
                    Next

                End If
            Catch ex As Exception
                ' A failing Line is dropped, and only the first failure raises an alert. Rows from
                ' earlier Lines stay in the stream and are still sent.
                If localCount = 0 Then
                    Dim strError As String = "Invoice #:" & localOrderInvoiceNo & " did not print to " & deviceName
                    If localOrderID <> "" Then
                        If localDisplayAlert IsNot Nothing Then localDisplayAlert.Invoke("Printing", strError & vbCrLf & ex.Message, "Ok")
                    Else
                        If localDisplayAlert IsNot Nothing Then localDisplayAlert.Invoke("Printing", strError & vbCrLf & ex.Message, "Ok")
                    End If
                    localCount += 1
                End If
            End Try
        End While
        localReader.Close()
        ' Feed3 gives three blank rows. A feed of 0 falls back to five.
        If localLastNEndLineFee > 0 Then
            For i As Integer = 0 To localLastNEndLineFee - 1
                localBw.Write(getTextEncodingGetBytes("            " & ESCPOSlineFeed, localCodePage))
            Next
        Else
            localBw.Write(getTextEncodingGetBytes("            " & ESCPOSlineFeed, localCodePage))
            localBw.Write(getTextEncodingGetBytes("            " & ESCPOSlineFeed, localCodePage))
            localBw.Write(getTextEncodingGetBytes("            " & ESCPOSlineFeed, localCodePage))
            localBw.Write(getTextEncodingGetBytes("            " & ESCPOSlineFeed, localCodePage))
            localBw.Write(getTextEncodingGetBytes("            " & ESCPOSlineFeed, localCodePage))
        End If

        If localIsNoCut = False Then
            localBw.Write(getTextEncodingGetBytes(getESCPOSPartialCut(), localCodePage))
        End If

        'Receipt Footer
        If localNTimeBeepSound > 0 Then
            ' The beep count goes into the code, so a count of 2 makes "27,66,04,02".
            localBw.Write(getTextEncodingGetBytes(ESCPOSBeepSound("27,66,04,03", localNTimeBeepSound), localCodePage))
        End If

        If localIsOpenCashDrawer = True Then
            localBw.Write(getTextEncodingGetBytes(ESCPOSOpenCashDrawer, localCodePage))
        End If
        localBw.Flush()

        ' ToArray returns a copy, so closing the stream right after the send call does not affect
        ' data.
        Dim data() As Byte = localMemory.ToArray
        ' The task is not awaited, so this thread ends without waiting for the send or seeing its
        ' failures.
        If localPrintData IsNot Nothing Then localPrintData.Invoke(deviceName, localConnnectionType, localDeviceAddress, 9100, data, localIsUseRemotePrinting, localRemotePrintingID, localIsShowErrorMsg).ConfigureAwait(False)

        localMemory.Close()
        localMemory.Dispose()
    End Sub
    ''' <summary>
    ''' With code page -1, Encoding.ASCII is used and any character outside ASCII becomes '?'. Any
    ''' other page goes to Encoding.GetEncoding.
    ''' </summary>
    Public Function getTextEncodingGetBytes(ByVal initData As String, initCodePage As Integer) As Byte()
        Dim localreturnBytes As Byte() = Nothing
        If initCodePage <> -1 Then
            localreturnBytes = System.Text.Encoding.GetEncoding(initCodePage).GetBytes(initData)
        Else
            localreturnBytes = System.Text.Encoding.ASCII.GetBytes(initData)
        End If
        Return localreturnBytes
    End Function
    ''' <summary>
    ''' Lays out one Line as ESC/POS rows, counted in printer columns. Three texts, or a centre with
    ''' one side, give one padded row. A left text, with or without a right text, wraps at spaces. A
    ''' centre alone uses the printer's centre justification, and a right text alone is padded to
    ''' the full width. Every row starts with the size and reverse commands for the font.
    ''' </summary>
    Public Function getESCPOSMultiLines(ByVal initLeftText As String, ByVal initCenterText As String, ByVal initRight As String, ByVal initFont As Font) As List(Of String)
        Dim localText As String = ""
        Dim leftLen As Integer
        Dim centerLen As Integer
        Dim rightLen As Integer
        ' Width for this size: the full column count up to size 14, and half of it above.
        Dim maxCharacterPerLine As Integer = getMaxESCPOSCharacterPerLine(initFont.Size)
        Dim localReturnMultiLines As New List(Of String)
        'Left
        Dim localLeftCount As Integer = 0
        Dim localRightCount As Integer = 0
        Dim localTexts As String()
        Dim localVocher As String = ""
        Dim localLeadingSpace As Integer = 0
        Dim localPlusLine As Double = 0.0
        Dim isFirstPrintRight As Boolean = True
        ' Lengths are in columns, where OtherLetter characters count as two.
        leftLen = measureESCPOSFontLength(initLeftText)
        centerLen = measureESCPOSFontLength(initCenterText)
        rightLen = measureESCPOSFontLength(initRight)
        Dim subLenChinese As Integer = 0

        'All
        If initLeftText <> "" And initCenterText <> "" And initRight <> "" Then
            'All
            'Left
            localLeftCount = (maxCharacterPerLine - centerLen) / 2 - 1
            ' The line above gives (42 − 5) / 2 − 1 = 17.5 for a width of 42 and a 5-column
            ' centre. Stored in an Integer, that is 18 under banker's rounding. Both sides are
            ' then padded to 18 characters.
            localRightCount = localLeftCount
            initRight = initRight.PadLeft(localRightCount)
            initLeftText = initLeftText.PadRight(localRightCount)
            localText = getESCPOSMyXTimeFontSize(initFont) & initLeftText & initCenterText & initRight
            localReturnMultiLines.Add(localText)
        ElseIf initCenterText = "" And initLeftText <> "" And initRight <> "" Then
            'Left and Right
            'Left
            localLeftCount = maxCharacterPerLine - rightLen
            ' Left and right: the left text may use every column not taken by the right text. For
            ' a width of 42 and "12.50", that is 37.
            If leftLen > localLeftCount Then
                localTexts = initLeftText.Split(" ")
                For i As Integer = 0 To localTexts.GetUpperBound(0)
                    ' The test counts a leading space even when the row is still empty. A row
                    ' closes as soon as adding the word would reach localLeftCount.
                    If measureESCPOSFontLength(localVocher & " " & localTexts(i)) >= localLeftCount Then
                        subLenChinese = measureESCPOSFontLengthOnlyChineseAdjust(localVocher)
                        If isFirstPrintRight = True Then
                            ' PadRight counts characters but double-width letters use two columns,
                            ' so the pad target is reduced by their count. For example, six
                            ' columns made of three such letters are padded to 34 characters,
                            ' which take 37 columns.
                            localReturnMultiLines.Add(getESCPOSMyXTimeFontSize(initFont) & localVocher.PadRight(localLeftCount - subLenChinese) & initRight)
                            isFirstPrintRight = False
                        Else
                            localReturnMultiLines.Add(getESCPOSMyXTimeFontSize(initFont) & localVocher.PadRight(localLeftCount - subLenChinese))
                        End If
                        ' localPlusLine never changes, so continuation rows are indented by
                        ' exactly four spaces.
                        localLeadingSpace = localPlusLine + 4
                        localVocher = Space(localLeadingSpace) & localTexts(i)
                        ' When the last word opens a new row, that row is emitted at once, because
                        ' the loop ends here.
                        If localTexts.GetUpperBound(0) = i Then
                            localReturnMultiLines.Add(getESCPOSMyXTimeFontSize(initFont) & localVocher.PadRight(localLeftCount))
                        End If
                    Else
                        If localVocher = "" Then
                            localVocher = localTexts(i)
                            initLeftText = localVocher
                        Else
                            localVocher += " " & localTexts(i)
                        End If
                        If localTexts.GetUpperBound(0) = i Then
                            subLenChinese = measureESCPOSFontLengthOnlyChineseAdjust(localVocher)
                            If isFirstPrintRight = True Then
                                localReturnMultiLines.Add(getESCPOSMyXTimeFontSize(initFont) & localVocher.PadRight(localLeftCount - subLenChinese) & initRight)
                                isFirstPrintRight = False
                            Else
                                localReturnMultiLines.Add(getESCPOSMyXTimeFontSize(initFont) & localVocher.PadRight(localLeftCount))
                            End If
                        End If
                    End If
                Next
            Else
                ' The single-row case: "Burger" with "12.50" is padded to 37 characters and then
                ' the right text follows, giving 42 columns.
                subLenChinese = measureESCPOSFontLengthOnlyChineseAdjust(initLeftText)
                localText = getESCPOSMyXTimeFontSize(initFont) & initLeftText.PadRight(localLeftCount - subLenChinese) & initRight
                localReturnMultiLines.Add(localText)
            End If
        ElseIf initCenterText <> "" And initLeftText = "" And initRight <> "" Then
            'Center and Right
            'Left
            localLeftCount = (maxCharacterPerLine - centerLen) / 2
            ' A centre with one side: both sides get (width − centre) / 2 characters, and the
            ' empty side becomes spaces. For example, a width of 42 and a 10-column centre give 16
            ' + 10 + 16.
            localRightCount = localLeftCount
            initRight = initRight.PadLeft(localRightCount)
            initLeftText = initLeftText.PadRight(localRightCount)
            localText = getESCPOSMyXTimeFontSize(initFont) & initLeftText & initCenterText & initRight
            localReturnMultiLines.Add(localText)
        ElseIf initCenterText <> "" And initLeftText <> "" And initRight = "" Then
            'Center and Left
            'Left
            localLeftCount = (maxCharacterPerLine - centerLen) / 2
            localRightCount = localLeftCount
            initRight = initRight.PadLeft(localRightCount)
            initLeftText = initLeftText.PadRight(localRightCount)
            localText = getESCPOSMyXTimeFontSize(initFont) & initLeftText & initCenterText & initRight
            localReturnMultiLines.Add(localText)
        ElseIf initCenterText = "" And initRight = "" Then
            'Left
            localLeftCount = maxCharacterPerLine - rightLen
            ' The left text alone: rightLen is 0, so the whole width is available, and rows wrap
            ' as in the left-and-right case. A Line with all three texts empty also lands here and
            ' prints one row of spaces.
            If leftLen > localLeftCount Then
                localTexts = initLeftText.Split(" ")
                For i As Integer = 0 To localTexts.GetUpperBound(0)
                    If measureESCPOSFontLength(localVocher & " " & localTexts(i)) >= localLeftCount Then
                        subLenChinese = measureESCPOSFontLengthOnlyChineseAdjust(localVocher)
                        If isFirstPrintRight = True Then
                            localReturnMultiLines.Add(getESCPOSMyXTimeFontSize(initFont) & localVocher.PadRight(localLeftCount - subLenChinese) & initRight)
                            isFirstPrintRight = False
                        Else
                            localReturnMultiLines.Add(getESCPOSMyXTimeFontSize(initFont) & localVocher.PadRight(localLeftCount - subLenChinese))
                        End If
                        localLeadingSpace = localPlusLine + 4
                        localVocher = Space(localLeadingSpace) & localTexts(i)
                        If localTexts.GetUpperBound(0) = i Then
                            localReturnMultiLines.Add(getESCPOSMyXTimeFontSize(initFont) & localVocher.PadRight(localLeftCount - subLenChinese))
                        End If
                    Else
                        If localVocher = "" Then
                            localVocher = localTexts(i)
                            initLeftText = localVocher
                        Else
                            localVocher += " " & localTexts(i)
                        End If
                        If localTexts.GetUpperBound(0) = i Then
                            subLenChinese = measureESCPOSFontLengthOnlyChineseAdjust(localVocher)
                            If isFirstPrintRight = True Then
                                localReturnMultiLines.Add(getESCPOSMyXTimeFontSize(initFont) & localVocher.PadRight(localLeftCount - subLenChinese) & initRight)
                                isFirstPrintRight = False
                            Else
                                localReturnMultiLines.Add(getESCPOSMyXTimeFontSize(initFont) & localVocher.PadRight(localLeftCount - subLenChinese))
                            End If
                        End If
                    End If
                Next
            Else
                subLenChinese = measureESCPOSFontLengthOnlyChineseAdjust(initLeftText)
                localText = getESCPOSMyXTimeFontSize(initFont) & initLeftText.PadRight(localLeftCount - subLenChinese) & initRight
                localReturnMultiLines.Add(localText)
            End If
        ElseIf initLeftText = "" And initRight = "" Then
            'Center
            initCenterText = initCenterText.Replace(Chr(10), "") 'remove the last \n enter character 10, 13
            ' Uses the printer's centre justification rather than padding. Only Chr(10) is
            ' removed, so a Chr(13) in the text is kept.
            localText = getESCPOSSetCenterText() & getESCPOSMyXTimeFontSize(initFont) & initCenterText
            localReturnMultiLines.Add(localText)
        ElseIf initLeftText = "" And initCenterText = "" Then
            'Right
            Dim localTotalLinChar As Double = getMaxESCPOSCharacterPerLine(initFont.Size)
            ' Right text alone is padded on the left to the full width for the size. For example,
            ' "9.99" at size 12 gets 38 spaces before it.
            localText = getESCPOSMyXTimeFontSize(initFont) & initRight.PadLeft(localTotalLinChar)
            localReturnMultiLines.Add(localText)
        End If
        Return localReturnMultiLines
    End Function
    Private Function ESCPOSlineFeed() As String
        Return Chr(10)
    End Function
    Private Function ESCPOSlineFeedN(ByVal n As Byte) As String
        Return Chr(27) & "d" & Chr(n)
    End Function
    ''' <summary>
    ''' A positive count replaces the last code, so 3 gives "27,66,04,03" and 12 gives
    ''' "27,66,04,012", which converts to 12. Conversion stops at the first item that is not a
    ''' number, and only the characters built so far are returned.
    ''' </summary>
    Private Function ESCPOSBeepSound(Optional ByVal initCode As String = "27,66,04,03", Optional initNTimeBeep As Integer = -1) As String
        If initNTimeBeep > 0 Then
            initCode = "27,66,04,0" & CInt(initNTimeBeep)
        End If
        Dim s As String = ""
        Try
            Dim t As String() = initCode.Split(",")
            For i As Integer = 0 To t.GetUpperBound(0)
                s += Chr(CInt(t(i).Trim))
            Next
        Catch ex As Exception

        End Try
        Return s
    End Function
    ''' <summary>
    ''' The same parsing as the beep: items are trimmed, so "27, 112" works. A bad item ends the
    ''' command at the items already converted.
    ''' </summary>
    Private Function ESCPOSOpenCashDrawer() As String
        Dim s As String = ""
        Try
            Dim t As String() = localOpenCashDrawerCode.Split(",")
            For i As Integer = 0 To t.GetUpperBound(0)
                s += Chr(CInt(t(i).Trim))
            Next
        Catch ex As Exception

        End Try
        Return s
    End Function

    ''' <summary>
    ''' ESC @ resets the printer at the start of every stream, so modes left by an earlier job do
    ''' not carry over.
    ''' </summary>
    Private Function getESCPOSInititalPrinter() As String
        Return Chr(27) & "@"
    End Function
    Private Function getESCPOSPartialCut() As String
        Return Chr(29) & "V" & Chr(1) & Chr(49)
    End Function
    Private Function getESCPOSselectInternationCharacter(ByVal initIndex As Integer) As String
        Return Chr(27) & "R" & Chr(initIndex)
    End Function
    ''' <summary>
    ''' Any value other than 0 or 1 turns reverse printing off.
    ''' </summary>
    Private Function getESCPOSreverseCharacterLine(ByVal initValue As Integer) As String
        Dim localValue As Integer = 0
        If initValue = 0 Or initValue = 1 Then
            localValue = initValue
        Else
            localValue = 0
        End If
        Return Chr(29) & "B" & Chr(localValue)
    End Function
    ''' <summary>
    ''' 0 gives the full width. Any other factor divides the width, with banker's rounding into the
    ''' Integer: 42 / 2 = 21 and 35 / 2 = 17.5, which becomes 18. Widths below 7 are not divided.
    ''' </summary>
    Private Function getESCPOSMaxCharacterPerLine(ByVal initXTimeWidth As Integer) As Integer
        Dim localMaxCharacterPerLine As Integer = ESCPOSMaxLenCharactorPerLine
        Dim retMaxCharacterPerLine As Integer = localMaxCharacterPerLine
        If initXTimeWidth = 0 Then
            retMaxCharacterPerLine = localMaxCharacterPerLine
        Else
            If retMaxCharacterPerLine >= 7 Then
                retMaxCharacterPerLine = retMaxCharacterPerLine / initXTimeWidth
            Else
                retMaxCharacterPerLine = localMaxCharacterPerLine
            End If
        End If
        Return retMaxCharacterPerLine
    End Function
    ''' <summary>
    ''' Builds GS ! n, with the width factor in the high nibble and the height factor in the low
    ''' one, where 0 is normal size. (1, 2) gives &amp;H12. Values outside 0–7 leave that part at 0.
    ''' </summary>
    Private Function getESCPOSFontSize(ByVal initXTimeWidth As Integer, ByVal initXTimeHeight As Integer) As String
        Dim howManyXtimesWidth As Double = 0
        Dim howManyXtimesHeight As Double = 0
        Select Case initXTimeWidth
            Case 0
                howManyXtimesWidth = 0
            Case 1
                howManyXtimesWidth = &H10
            Case 2
                howManyXtimesWidth = &H20
            Case 3
                howManyXtimesWidth = &H30
            Case 4
                howManyXtimesWidth = &H40
            Case 5
                howManyXtimesWidth = &H50
            Case 6
                howManyXtimesWidth = &H60
            Case 7
                howManyXtimesWidth = &H70
        End Select

        Select Case initXTimeHeight
            Case 0
                howManyXtimesHeight = 0
            Case 1
                howManyXtimesHeight = &H1
            Case 2
                howManyXtimesHeight = &H2
            Case 3
                howManyXtimesHeight = &H3
            Case 4
                howManyXtimesHeight = &H4
            Case 5
                howManyXtimesHeight = &H5
            Case 6
                howManyXtimesHeight = &H6
            Case 7
                howManyXtimesHeight = &H7
        End Select

        '&H00 to  &H70
        Return Chr(29) & "!" & Chr(howManyXtimesWidth + howManyXtimesHeight)

    End Function
    ''' <summary>
    ''' Size bands: up to 12 is normal; 13–14 is taller; 15–16 is double width and taller; 17 and
    ''' above is double width and taller still. Size goes through Integer conversion first, so 12.5
    ''' becomes 12 and 14.5 becomes 14. These bands must stay in step with
    ''' getMaxESCPOSCharacterPerLine, which halves the width above 14.
    ''' </summary>
    Private Function getESCPOSMyXTimeFontSize(ByVal initFont As Font) As String
        Dim localString As String = ""
        Dim fontSize As Integer = initFont.Size
        If fontSize <= 12 Then
            localString = getESCPOSFontSize(0, 0)
        ElseIf fontSize <= 14 Then
            localString = getESCPOSFontSize(0, 1)
        ElseIf fontSize <= 16 Then
            localString = getESCPOSFontSize(1, 1)
        ElseIf fontSize >= 17 Then
            localString = getESCPOSFontSize(1, 2)
        End If

        'Reverse Character Set - GS B n
        'To print reverse character set
        'Code:
        'Hex   1D 42 n
        'ASCII GS B n
        'Decimal   29 66 n
        'Format
        'n = 0, 1
        'n=0 : Cancel reverse character .
        'n=1 : Character reverse Startup .
        'Note
        'GS B (n mod 2) [i.e. n=0]--> reverse character set off
        'GS B (n mod 2) [i.e. n=1]--> reverse character set on
        'Description
        'Turns white/black reverse printing mode on (black) or off (white)


        If initFont.Strikeout = True Then
            ' The Strikeout bit of the font style selects reverse printing. Every row sets it
            ' explicitly on or off, so one reversed row does not carry over to the next.
            localString += getESCPOSreverseCharacterLine(1)
        Else
            localString += getESCPOSreverseCharacterLine(0)
        End If
        Return localString
    End Function
    ''' <summary>
    ''' Size is rounded with CInt before the bands are applied. Up to 14 gives the full width, and
    ''' above 14 gives half, matching the double-width command chosen for those sizes.
    ''' </summary>
    Private Function getMaxESCPOSCharacterPerLine(ByVal initFontSize As Double) As Double
        Dim maxChar As Double = getESCPOSMaxCharacterPerLine(0)
        If CInt(initFontSize) <= 12 Then
            maxChar = getESCPOSMaxCharacterPerLine(0)
        ElseIf CInt(initFontSize) <= 14 Then
            maxChar = getESCPOSMaxCharacterPerLine(0)
        ElseIf CInt(initFontSize) <= 16 Then
            maxChar = getESCPOSMaxCharacterPerLine(2)
        ElseIf CInt(initFontSize) > 16 Then
            maxChar = getESCPOSMaxCharacterPerLine(2)
        End If
        Return maxChar
    End Function
    ''' <summary>
    ''' Counts printer columns: two for each character in Unicode's OtherLetter category, which
    ''' covers CJK ideographs and also letters of other scripts such as Thai, and one for any other
    ''' character.
    ''' </summary>
    Private Function measureESCPOSFontLength(ByVal initString As String) As Integer
        Dim localResult As Integer = 0
        Try
            For Each c In initString
                If Char.GetUnicodeCategory(c) = Globalization.UnicodeCategory.OtherLetter Then
                    localResult += 2 'Chinese letter
                Else
                    localResult += 1 'English letter
                End If
            Next
        Catch ex As Exception
            localResult = initString.Length
        End Try
        Return localResult
    End Function
    ''' <summary>
    ''' Counts only the double-width characters. This is the gap between a string's column width and
    ''' its character count, which the layout subtracts from PadRight targets.
    ''' </summary>
    Private Function measureESCPOSFontLengthOnlyChineseAdjust(ByVal initString As String) As Integer
        Dim localResult As Integer = 0
        Try
            For Each c In initString
                If Char.GetUnicodeCategory(c) = Globalization.UnicodeCategory.OtherLetter Then
                    localResult += 1 'Chinese letter
                End If
            Next
        Catch ex As Exception
        End Try
        Return localResult
    End Function
    ''' <summary>
    ''' ESC a n sets justification. As these builders show, 0 is left, 1 is centre and 2 is right.
    ''' </summary>
    Private Function getESCPOSSetCenterText() As String
        Return Chr(27) & "a" & Chr(1)
    End Function
    Private Function getESCPOSSetLeftText() As String
        Return Chr(27) & "a" & Chr(0)
    End Function
    Private Function getESCPOSSetRightText() As String
        Return Chr(27) & "a" & Chr(2)
    End Function
    Private Function getESCPOSSetJust(ByVal n As Byte) As String
        Return Chr(27) & "a" & Chr(n)
    End Function

    ''' <summary>
    ''' Follows the same parsing as ESCPOSPrinting, but builds a single text string. It sends no
    ''' reset, size or cut commands, does not apply localFontSizePlus, and drops image lines
    ''' entirely. Rows are joined with the literal two characters backslash and n, and the result
    ''' goes to PosLinkTerminal with localErrorMsg.
    ''' </summary>
    Private Sub POSLinkPrinting()

        Dim lastTotalLineCount As Integer = 0
        Dim fontSize As Long = 12
        Dim fontName As String = restaurant.vFontNameForPrinting
        Dim fontStyle As defineVariable.FontStyle = defineVariable.FontStyle.Regular 'Regular, Bold, Italic, Underline,Strikeout

        Dim leftText As String = ""
        Dim centerText As String = ""
        Dim rightText As String = ""
        Dim stringReader As New System.IO.StringReader(printText)
        Dim localFont As Font
        Dim localStringBuilder As New StringBuilder()
        Dim localCount As Integer = 0
        Dim localReader As XmlReader = XmlReader.Create(stringReader)
        Dim localMultiLinesText As New List(Of String)
        If Not isReadLinesRoot(localReader) Then Exit Sub
        While (localReader.Read())
            Try
                'Only detect start elements.
                If (localReader.Name = "Line") And (localReader.NodeType = System.Xml.XmlNodeType.Element) Then
                    localReader.ReadStartElement("Line")

                    localReader.ReadStartElement("FontSize")
                    fontSize = localReader.ReadContentAsLong()
                    localReader.ReadEndElement()

                    localReader.ReadStartElement("FontStyle")
                    fontStyle = localReader.ReadContentAsInt()
                    localReader.ReadEndElement()

                    localReader.ReadStartElement("FontColor")
                    localReader.ReadString()
                    localReader.ReadEndElement()

                    localReader.ReadStartElement("FontName")
                    fontName = localReader.ReadString
                    localReader.ReadEndElement()

                    localReader.ReadStartElement("Indented")
                    localReader.ReadContentAsInt()
                    localReader.ReadEndElement()

                    localReader.ReadStartElement("LeftFieldText")
                    leftText = localReader.ReadString
                    localReader.ReadEndElement()
                    If leftText = "null" Then
                        leftText = ""
                    End If

                    localReader.ReadStartElement("CenterFieldText")
                    centerText = localReader.ReadString
                    localReader.ReadEndElement()
                    If centerText = "null" Then
                        centerText = ""
                    End If

                    localReader.ReadStartElement("RightFieldText")
                    rightText = localReader.ReadString
                    localReader.ReadEndElement()
                    If rightText = "null" Then
                        rightText = ""
                    End If

                    If leftText.Contains("<printImageForProductSQL>") Or leftText.Contains("printImageForPathFile") Then
                        Continue While
                    End If

                    ' No localFontSizePlus is added on this route, so the Line's own size is used.
                    localFont = New Font(fontName, fontSize, fontStyle)

                    leftText = leftText.Replace(Chr(9), Space(4))
                    centerText = centerText.Replace(Chr(9), Space(4))
                    rightText = rightText.Replace(Chr(9), Space(4))

                    If centerText.Contains("*******************************") Then
                        ' Star rows are 1.3 times the width and dash rows 1.8 times. The other
                        ' separator characters use the plain width.
                        centerText = strDup(getMaxPOSLinkCharacterPerLine(localFont.Size) * 1.3, "*")
                    ElseIf centerText.Contains(">>>>>>>>>>>>>>>>>>>>>>>>>>>") Then
                        centerText = strDup(getMaxPOSLinkCharacterPerLine(localFont.Size), ">")
                    ElseIf centerText.Contains("^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^") Then
                        centerText = strDup(getMaxPOSLinkCharacterPerLine(localFont.Size), "^")
                    ElseIf centerText.Contains("=====================================") Then
                        centerText = strDup(getMaxPOSLinkCharacterPerLine(localFont.Size), "=")
                    ElseIf centerText.Contains("-------------------------------------") Then
                        centerText = strDup(getMaxPOSLinkCharacterPerLine(localFont.Size) * 1.8, "-")
                    End If

                    localMultiLinesText = getPOSLinkPrinterMultiLines(leftText, centerText, rightText, localFont)
                    For i As Integer = 0 To localMultiLinesText.Count - 1
                        ' In VB, "\n" is two literal characters, not a newline. It is returned by
                        ' PosLinkPOSlineFeed and passed on as text.
                        localStringBuilder.Append(localMultiLinesText(i) & PosLinkPOSlineFeed())
                    Next
                End If
            Catch ex As Exception
                ' A failed line is skipped; only the first failure raises an alert.
                If localCount = 0 Then
                    Dim strError As String = "Invoice #:" & localOrderInvoiceNo & " did not print to " & deviceName
                    If localDisplayAlert IsNot Nothing Then localDisplayAlert.Invoke("Printing", strError & vbCrLf & ex.Message, "Ok")
                    localCount += 1
                End If
            End Try
        End While
        localReader.Close()
        'print footer
        localStringBuilder.Append("            " & PosLinkPOSlineFeed())
        localStringBuilder.Append("            " & PosLinkPOSlineFeed())
        localStringBuilder.Append("            " & PosLinkPOSlineFeed())
        localStringBuilder.Append("            " & PosLinkPOSlineFeed())
        ' The whole job goes in one call, with type 1, the terminal info, localErrorMsg and the
        ' alert delegate.
        PosLinkTerminal.poslinkPrint(localStringBuilder.ToString(), 1, localTerminalInfo, localErrorMsg, localDisplayAlert)

    End Sub
    ''' <summary>
    ''' The same layout arithmetic as getESCPOSMultiLines, but fields are marked with the text
    ''' markers \L, \C and \R instead of padding alone. The width here never halves with the font
    ''' size.
    ''' </summary>
    Public Function getPOSLinkPrinterMultiLines(ByVal initLeftText As String, ByVal initCenterText As String, ByVal initRight As String, ByVal initFont As Font) As List(Of String)
        Dim localText As String = ""
        Dim leftLen As Integer
        Dim centerLen As Integer
        Dim rightLen As Integer
        Dim maxCharacterPerLine As Integer = getMaxPOSLinkCharacterPerLine(initFont.Size)
        Dim localReturnMultiLines As New List(Of String)
        'Left
        Dim localLeftCount As Integer = 0
        Dim localRightCount As Integer = 0
        Dim localTexts As String()
        Dim localVocher As String = ""
        Dim localLeadingSpace As Integer = 0
        Dim localPlusLine As Double = 0.0
        Dim isFirstPrintRight As Boolean = True
        leftLen = measurePOSLinkFontLength(initLeftText)
        centerLen = measurePOSLinkFontLength(initCenterText)
        rightLen = measurePOSLinkFontLength(initRight)
        Dim subLenChinese As Integer = 0

        'All
        If initLeftText <> "" And initCenterText <> "" And initRight <> "" Then
            'All
            'Left
            localLeftCount = (maxCharacterPerLine - centerLen) / 2 - 1
            localRightCount = localLeftCount
            initRight = initRight.PadLeft(localRightCount)
            initLeftText = initLeftText.PadRight(localRightCount)
            localText = getPOSLinkMyXTimeFontSize(initFont) & "\L" & initLeftText & "\C" & initCenterText & "\R" & initRight
            localReturnMultiLines.Add(localText)
        ElseIf initCenterText = "" And initLeftText <> "" And initRight <> "" Then
            'Left and Right
            'Left
            localLeftCount = maxCharacterPerLine - rightLen
            If leftLen > localLeftCount Then
                localTexts = initLeftText.Split(" ")
                For i As Integer = 0 To localTexts.GetUpperBound(0)
                    If measurePOSLinkFontLength(localVocher & " " & localTexts(i)) >= localLeftCount Then
                        subLenChinese = measurePOSLinkFontLengthOnlyChineseAdjust(localVocher)
                        If isFirstPrintRight = True Then
                            localReturnMultiLines.Add(getPOSLinkMyXTimeFontSize(initFont) & "\L" & localVocher.PadRight(localLeftCount - subLenChinese) & "\R" & initRight)
                            isFirstPrintRight = False
                        Else
                            localReturnMultiLines.Add(getPOSLinkMyXTimeFontSize(initFont) & "\L" & localVocher.PadRight(localLeftCount - subLenChinese))
                        End If
                        localLeadingSpace = localPlusLine + 4
                        localVocher = Space(localLeadingSpace) & localTexts(i)
                        If localTexts.GetUpperBound(0) = i Then
                            localReturnMultiLines.Add(getPOSLinkMyXTimeFontSize(initFont) & "\L" & localVocher.PadRight(localLeftCount))
                        End If
                    Else
                        If localVocher = "" Then
                            localVocher = localTexts(i)
                            initLeftText = localVocher
                        Else
                            localVocher += " " & localTexts(i)
                        End If
                        If localTexts.GetUpperBound(0) = i Then
                            subLenChinese = measurePOSLinkFontLengthOnlyChineseAdjust(localVocher)
                            If isFirstPrintRight = True Then
                                localReturnMultiLines.Add(getPOSLinkMyXTimeFontSize(initFont) & "\L" & localVocher.PadRight(localLeftCount - subLenChinese) & "\R" & initRight)
                                isFirstPrintRight = False
                            Else
                                localReturnMultiLines.Add(getPOSLinkMyXTimeFontSize(initFont) & "\L" & localVocher.PadRight(localLeftCount))
                            End If
                        End If
                    End If
                Next
            Else
                subLenChinese = measurePOSLinkFontLengthOnlyChineseAdjust(initLeftText)
                localText = getPOSLinkMyXTimeFontSize(initFont) & "\L" & initLeftText.PadRight(localLeftCount - subLenChinese) & "\R" & initRight
                localReturnMultiLines.Add(localText)
            End If
        ElseIf initCenterText <> "" And initLeftText = "" And initRight <> "" Then
            'Center and Right
            'Left
            localLeftCount = (maxCharacterPerLine - centerLen) / 2
            localRightCount = localLeftCount
            initRight = initRight.PadLeft(localRightCount)
            initLeftText = initLeftText.PadRight(localRightCount)
            localText = getPOSLinkMyXTimeFontSize(initFont) & "\L" & initLeftText & "\C" & initCenterText & "\R" & initRight
            localReturnMultiLines.Add(localText)
        ElseIf initCenterText <> "" And initLeftText <> "" And initRight = "" Then
            'Center and Left
            'Left
            localLeftCount = (maxCharacterPerLine - centerLen) / 2
            localRightCount = localLeftCount
            initRight = initRight.PadLeft(localRightCount)
            initLeftText = initLeftText.PadRight(localRightCount)
            localText = getPOSLinkMyXTimeFontSize(initFont) & "\L" & initLeftText & "\C" & initCenterText & "\R" & initRight
            localReturnMultiLines.Add(localText)
        ElseIf initCenterText = "" And initRight = "" Then
            'Left
            localLeftCount = maxCharacterPerLine - rightLen
            If leftLen > localLeftCount Then
                localTexts = initLeftText.Split(" ")
                For i As Integer = 0 To localTexts.GetUpperBound(0)
                    If measurePOSLinkFontLength(localVocher & " " & localTexts(i)) >= localLeftCount Then
                        subLenChinese = measurePOSLinkFontLengthOnlyChineseAdjust(localVocher)
                        If isFirstPrintRight = True Then
                            localReturnMultiLines.Add(getPOSLinkMyXTimeFontSize(initFont) & "\L" & localVocher.PadRight(localLeftCount - subLenChinese) & "\R" & initRight)
                            isFirstPrintRight = False
                        Else
                            localReturnMultiLines.Add(getPOSLinkMyXTimeFontSize(initFont) & "\L" & localVocher.PadRight(localLeftCount - subLenChinese))
                        End If
                        localLeadingSpace = localPlusLine + 4
                        localVocher = Space(localLeadingSpace) & localTexts(i)
                        If localTexts.GetUpperBound(0) = i Then
                            localReturnMultiLines.Add(getPOSLinkMyXTimeFontSize(initFont) & "\L" & localVocher.PadRight(localLeftCount - subLenChinese))
                        End If
                    Else
                        If localVocher = "" Then
                            localVocher = localTexts(i)
                            initLeftText = localVocher
                        Else
                            localVocher += " " & localTexts(i)
                        End If
                        If localTexts.GetUpperBound(0) = i Then
                            subLenChinese = measurePOSLinkFontLengthOnlyChineseAdjust(localVocher)
                            If isFirstPrintRight = True Then
                                localReturnMultiLines.Add(getPOSLinkMyXTimeFontSize(initFont) & "\L" & localVocher.PadRight(localLeftCount - subLenChinese) & "\R" & initRight)
                                isFirstPrintRight = False
                            Else
                                localReturnMultiLines.Add(getPOSLinkMyXTimeFontSize(initFont) & "\L" & localVocher.PadRight(localLeftCount - subLenChinese))
                            End If
                        End If
                    End If
                Next
            Else
                subLenChinese = measurePOSLinkFontLengthOnlyChineseAdjust(initLeftText)
                localText = getPOSLinkMyXTimeFontSize(initFont) & "\L" & initLeftText.PadRight(localLeftCount - subLenChinese) & "\R" & initRight
                localReturnMultiLines.Add(localText)
            End If
        ElseIf initLeftText = "" And initRight = "" Then
            'Center
            initCenterText = initCenterText.Replace(Chr(10), "") 'remove the last \n enter character 10, 13
            ' Centre-only rows put the \C marker first and then the strikeout marker, with no
            ' padding.
            localText = "\C" & getPOSLinkMyXTimeFontSize(initFont) & initCenterText
            localReturnMultiLines.Add(localText)
        ElseIf initLeftText = "" And initCenterText = "" Then
            'Right
            Dim localTotalLinChar As Double = getMaxESCPOSCharacterPerLine(initFont.Size)
            ' The padding here uses the ESC/POS width for the size, so above size 14 a right-only
            ' row is padded to half the width, while the other POSLink rows use the full width.
            localText = getPOSLinkMyXTimeFontSize(initFont) & "\R" & initRight.PadLeft(localTotalLinChar)
            localReturnMultiLines.Add(localText)
        End If
        Return localReturnMultiLines
    End Function
    Private Function measurePOSLinkFontLength(ByVal initString As String) As Integer
        Dim localResult As Integer = 0
        Try
            For Each c In initString
                If Char.GetUnicodeCategory(c) = Globalization.UnicodeCategory.OtherLetter Then
                    localResult += 2 'Chinese letter
                Else
                    localResult += 1 'English letter
                End If
            Next
        Catch ex As Exception
            localResult = initString.Length
        End Try
        Return localResult
    End Function
    Private Function measurePOSLinkFontLengthOnlyChineseAdjust(ByVal initString As String) As Integer
        Dim localResult As Integer = 0
        Try
            For Each c In initString
                If Char.GetUnicodeCategory(c) = Globalization.UnicodeCategory.OtherLetter Then
                    localResult += 1 'Chinese letter
                End If
            Next
        Catch ex As Exception
        End Try
        Return localResult
    End Function
    Private Function getPOSLinkMyXTimeFontSize(ByVal initFont As Font) As String
        Dim localString As String = ""
        If initFont.Strikeout = True Then
            localString += "\I"
        End If
        Return localString
    End Function
    ''' <summary>
    ''' The font size is ignored, and the full normal-size width is returned.
    ''' </summary>
    Private Function getMaxPOSLinkCharacterPerLine(ByVal initFontSize As Double) As Double
        Return getESCPOSMaxCharacterPerLine(0)
    End Function
    Private Function PosLinkPOSlineFeed() As String
        Return "\n"
    End Function
    Private Class BitMapData
        Public Dots As BitArray
        Public Height As Short
        Public Width As Short
    End Class
End Class

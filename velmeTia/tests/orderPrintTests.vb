Imports System.IO
Imports System.Text
Imports System.Xml

''' <summary>
''' Receipt printing through orderPrint: the Windows printer path (a CUPS PDF printer set up by
''' setup-cups-pdf.sh, named by RECEIPT_PRINTER or ReceiptPDF), ESC/POS bytes, the card terminal's
''' printer and a printer that does not exist. They set the shared store settings, so they run
''' with the card terminal's tests, not beside them.
''' </summary>
<Collection("PosLinkTerminal")>
Public Class orderPrintTests
    ''' <summary>
    ''' Messages passed to displayAlert; they also serve as the failure message when a print returns
    ''' False.
    ''' </summary>
    Private ReadOnly alerts As New List(Of String)
    Private ReadOnly logs As New List(Of String)
    ''' <summary>
    ''' The bytes last given to printData; it stays Nothing until a print reaches that delegate, and
    ''' the threaded test polls it.
    ''' </summary>
    Private printedData As Byte() = Nothing

    Public Sub New()
        defineVariable.rstTerminalInfo = New terminalInfo
        ' With synchronous printing, printReceipt finishes its work before it returns, so the
        ' asserts see the result at once.
        defineVariable.restaurant.vDoNotUseMultiThreadPrinting = True
    End Sub

    ''' <summary>
    ''' Stands in for the on-screen alert; it keeps only the message and finishes at once.
    ''' </summary>
    Private Function displayAlert(ByVal initTitle As String, ByVal initMessage As String, ByVal initCancel As String) As Task
        alerts.Add(initMessage)
        Return Task.CompletedTask
    End Function

    ''' <summary>
    ''' Records "orderID: remark", the form the missing-printer test checks.
    ''' </summary>
    Private Function addOrderLog(ByVal initEmployeeID As String, ByVal initAction As String, ByVal initOrderID As String, ByVal initRemark As String, ByVal initIsAddToLog As Boolean, ByVal initTerminalNo As Integer) As Task(Of Boolean)
        logs.Add(initOrderID & ": " & initRemark)
        Return Task.FromResult(True)
    End Function

    ''' <summary>
    ''' Takes the finished bytes instead of sending them to a device.
    ''' </summary>
    Private Function printData(ByVal initPrinterName As String, ByVal initConnectionType As String, ByVal initDeviceAddress As String, ByVal initPort As Integer, ByVal initDataInBytes As Byte(), ByVal initIsUseRemotePrinting As Boolean, ByVal initRemotePrintingID As String, ByVal initIsShowErrorMsg As Boolean) As Task
        printedData = initDataInBytes
        Return Task.CompletedTask
    End Function

    ''' <summary>
    ''' A layout written, indented, by the program's own line writers; each row is font size, left,
    ''' centre and right text.
    ''' </summary>
    Private Shared Function buildLayout(ByVal ParamArray initRows As String()()) As String
        ' The writer indents its output, so orderPrint has to read a layout that contains
        ' whitespace between elements.
        Dim localText As New StringBuilder()
        Using localWriter As XmlWriter = XmlWriter.Create(localText, New XmlWriterSettings With {.Indent = True})
            localWriter.WriteStartElement("Lines")
            For Each localRow In initRows
                localWriter.WriteStartElement("Line")
                ' localRow(0) is the font size as text; the other arguments are the same for every
                ' row.
                takeOrderFunction.makeALineProperty(localWriter, localRow(0), 0, 10, "DejaVu Sans", 0)
                takeOrderFunction.textThreeFieldXml(localWriter, localRow(1), localRow(2), localRow(3))
                localWriter.WriteEndElement()
            Next
            localWriter.WriteEndElement()
        End Using
        Return localText.ToString()
    End Function

    ''' <summary>
    ''' Waits for the PDF that CUPS-PDF writes into ~/PDF for a job started after initStart and
    ''' returns its text, pages parted by form feeds.
    ''' </summary>
    Private Shared Function readPrintedPdf(ByVal initStart As Date) As String
        ' Polls once a second for up to 60 seconds; if no PDF has readable text by then, it
        ' returns an empty string and the page asserts fail.
        Dim localFolder As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.UserProfile), "PDF")
        For i As Integer = 1 To 60
            Threading.Thread.Sleep(1000)
            If Directory.Exists(localFolder) Then
                For Each localFile In New DirectoryInfo(localFolder).GetFiles("*.pdf")
                    ' Any PDF written from one second before the start counts, which allows a
                    ' second of slack around the start time.
                    If localFile.LastWriteTime >= initStart.AddSeconds(-1) Then
                        ' pdftotext with "-" as the output writes the text to standard output, and
                        ' that output is read here; the path is quoted because it may contain
                        ' spaces.
                        Dim localProcess As Process = Process.Start(New ProcessStartInfo("pdftotext", """" & localFile.FullName & """ -") With {.UseShellExecute = False, .RedirectStandardOutput = True})
                        Dim localText As String = localProcess.StandardOutput.ReadToEnd()
                        localProcess.WaitForExit()
                        ' An empty text or a failed run means the file may still be being written,
                        ' so the loop keeps waiting.
                        If localProcess.ExitCode = 0 And localText.Trim() <> "" Then
                            Return localText
                        End If
                    End If
                Next
            End If
        Next
        Return ""
    End Function

    <Fact>
    Public Sub printReceiptToNamedPrinterPrintsTheLinesOnPages()
        Dim localRows As New List(Of String())
        localRows.Add({"16", "", "Receipt", ""})
        ' 72 rows (a header, 70 items and a total) are too many for one page; the total is 70 ×
        ' 12.50 = 875.00.
        For i As Integer = 1 To 70
            localRows.Add({"12", "Fried Rice " & i, "", "12.50"})
        Next
        localRows.Add({"12", "Total", "", "875.00"})
        Dim localStart As Date = Date.Now
        ' The printer name comes from RECEIPT_PRINTER, or is ReceiptPDF when that variable is not
        ' set.
        Dim localPrint As New orderPrint(buildLayout(localRows.ToArray()), If(Environment.GetEnvironmentVariable("RECEIPT_PRINTER"), "ReceiptPDF"), 0, False, initDisplayAlert:=AddressOf displayAlert)

        Assert.True(localPrint.printReceipt(), String.Join(vbCrLf, alerts))
        ' pdftotext separates pages with a form feed, so the total must appear on the second page.
        Dim localPages As String() = readPrintedPdf(localStart).Split(ChrW(12))
        Assert.Contains("Receipt", localPages(0))
        Assert.Contains("Fried Rice 1", localPages(0))
        Assert.Contains("875.00", localPages(1))
    End Sub

    <Fact>
    Public Sub printReceiptToEscPosPrinterHandsOverSizeAlignmentAndText()
        ' Because initPrintData is given, the ESC/POS bytes go to printData instead of the
        ' network.
        Dim localPrint As New orderPrint(buildLayout({"16", "", "Receipt", ""}, {"12", "Fried Rice", "", "12.50"}), "lan@127.0.0.1@", 0, False, initPrintData:=AddressOf printData)

        Assert.True(localPrint.printReceipt())
        Dim localText As String = Encoding.ASCII.GetString(printedData)
        ' The stream must start with ESC @.
        Assert.StartsWith(Chr(27) & "@", localText)
        ' The centred 16-point line comes out as ESC a 1, then GS ! with size byte 17, then GS B 0
        ' and the text ending with a line feed.
        Assert.Contains(Chr(27) & "a" & Chr(1) & Chr(29) & "!" & Chr(17) & Chr(29) & "B" & Chr(0) & "Receipt" & Chr(10), localText)
        ' The 12-point line uses size byte 0; the left text is padded to 37 characters and the
        ' right text follows it.
        Assert.Contains(Chr(29) & "!" & Chr(0) & Chr(29) & "B" & Chr(0) & "Fried Rice".PadRight(37) & "12.50" & Chr(10), localText)
        Assert.EndsWith(Chr(29) & "V" & Chr(1) & "1", localText)
    End Sub

    <Fact>
    Public Sub printReceiptOnAPrintThreadHandsTheEscPosBytesOver()
        ' The flag is saved and restored in Finally, so the following tests stay synchronous even
        ' if this one fails.
        Dim localWasSynchronous As Boolean = defineVariable.restaurant.vDoNotUseMultiThreadPrinting
        defineVariable.restaurant.vDoNotUseMultiThreadPrinting = False
        Try
            Dim localPrint As New orderPrint(buildLayout({"12", "Fried Rice", "", "12.50"}), "lan@127.0.0.1@", 0, False, initDisplayAlert:=AddressOf displayAlert, initPrintData:=AddressOf printData)

            Assert.True(localPrint.printReceipt())
            ' printReceipt returns before the print thread is done, so this waits up to 50 × 100
            ' ms for bytes or an alert.
            For i As Integer = 1 To 50
                If printedData IsNot Nothing Or alerts.Count > 0 Then Exit For
                Threading.Thread.Sleep(100)
            Next
        Finally
            defineVariable.restaurant.vDoNotUseMultiThreadPrinting = localWasSynchronous
        End Try
        Assert.Empty(alerts)
        ' The thread must hand over the same padded line as the synchronous path.
        Assert.Contains("Fried Rice".PadRight(37) & "12.50", Encoding.ASCII.GetString(printedData))
    End Sub

    <Fact>
    Public Sub printReceiptToCardTerminalPrinterPrintsTheTerminalsLayout()
        Dim localTerminal As New terminalInfo
        localTerminal.vPosLinkCommType = "TCP"
        localTerminal.vPosLinkDestIP = "127.0.0.1"
        localTerminal.vPosLinkDestPort = "10121"
        localTerminal.vPosLinkTimeOut = 30000
        Dim localPrint As New orderPrint(buildLayout({"16", "", "Receipt", ""}, {"12", "Fried Rice", "", "12.50"}), "POSLink", 0, False, initTerminalInfo:=localTerminal, initDisplayAlert:=AddressOf displayAlert)
        Dim localConsole As TextWriter = Console.Out
        Dim localPrinted As New StringWriter()

        ' The terminal's receipt text is caught from console output, and the console is restored
        ' in Finally even if the assert throws.
        Console.SetOut(localPrinted)
        Try
            Assert.True(localPrint.printReceipt(), String.Join(vbCrLf, alerts))
        Finally
            Console.SetOut(localConsole)
        End Try
        ' The terminal layout marks alignment with \C, \L and \R; the two-character \L plus a
        ' 37-wide left column gives the padding of 39.
        Assert.Contains("\CReceipt" & Environment.NewLine & "\LFried Rice".PadRight(39) & "\R12.50" & Environment.NewLine, localPrinted.ToString())
    End Sub

    <Fact>
    Public Sub printReceiptToMissingPrinterReportsThroughAlertAndLog()
        ' The order ID and invoice number are given so that they show up in the alert and the log.
        Dim localPrint As New orderPrint(buildLayout({"12", "Fried Rice", "", "12.50"}), "NoSuchPrinter", 0, False, initOrderID:="order1", initOrderInvoiceNo:=7, initTerminalInfo:=New terminalInfo, initDisplayAlert:=AddressOf displayAlert, initAddOrderLogDel:=AddressOf addOrderLog)

        Assert.False(localPrint.printReceipt())
        ' Exactly one alert and exactly one log entry are expected, both starting with the invoice
        ' number and the printer name.
        Assert.StartsWith("Invoice #:7 did not print to NoSuchPrinter", Assert.Single(alerts))
        Assert.StartsWith("order1: Invoice #:7 did not print to NoSuchPrinter", Assert.Single(logs))
    End Sub

    <Fact>
    Public Sub getOposMultiLinesWrapsTheLeftTextAndKeepsTheRightTextOnTheFirstRow()
        Dim localPrint As New orderPrint("", "OPOS-20", 0, False)
        ' Every returned row starts with this size prefix for the 12-point font.
        Dim localSize As String = Chr(27) & "|1hC" & Chr(27) & "|1vC"

        Dim localRows As ArrayList = localPrint.getOposMultiLines("Fried Rice With Extra Egg", "", "9.50", New Font("", 12, 0))

        ' The left text wraps at 16 characters; the price stays on the first row, and the second
        ' row is indented four spaces with no right text.
        Assert.Equal({localSize & "Fried Rice With ".PadRight(16) & "9.50", localSize & "    Extra Egg".PadRight(16)}, localRows.ToArray())
    End Sub
End Class

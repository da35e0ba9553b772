' Builds the printable text and XML for credit-card batch reports and tip-suggestion lines, and
' reconciles card transactions read from the payment terminal against the local list. The report
' path runs in order: getTipSugguestionLine2 produces receipt lines,
' buildCPCreditCardCloseReportXml turns a closeBatchData into a "Lines" XML string, and
' buildCreditBatchReport wraps that XML with the operator, message and terminal into a creditBatch
' record. Terminal reconciliation is separate: buildPosLinkCreditCardTranListFromServer reads the
' terminal's transactions one index at a time and cancels out voided ones.
' checkIsDifferentFromCredtCardServer then writes mismatch notes into one server transaction's
' vErrorMessage. Store settings are read from the shared restaurant object.
Partial Public Class takeOrderFunction
    ''' <summary>
    ''' Returns True only when the type equals one of the four WeChat or AliPay sale and refund type
    ''' constants; any other value, including an empty string, gives False.
    ''' </summary>
    Public Shared Function isWeChatOrAliTransaction(initTransactionType As String) As Boolean
        Dim result As Boolean = False
        If initTransactionType = defineVariable.tranTypeWeChat Or initTransactionType = defineVariable.tranTypeWeChatRefund Or initTransactionType = defineVariable.trantypeAliPay Or initTransactionType = defineVariable.trantypeAliPayRefund Then
            result = True
        End If
        Return result
    End Function
    ''' <summary>
    ''' Returns receipt lines, one per percentage entry in the comma-separated vTipSuggestionText,
    ''' then an optional custom-tip line and the store's note. An empty list means suggestions are
    ''' off for this order type. Printing version 4 uses a narrower layout, and version 2 adds a
    ''' signature line after each option.
    ''' </summary>
    Public Shared Function getTipSugguestionLine2(initTotal As Double, initTax As Double, initOrderType As String, initOrderTotal As Double, initOrderTip As Double, Optional initIsCreditCardReceipt As Boolean = False, Optional initPrintingVerision As Integer = -1) As List(Of String)
        Dim myArr() As String = defineVariable.restaurant.vTipSuggestionText.Split(",")
        Dim myReturnList As New List(Of String)
        Dim myLineString As String = ""
        Dim myTotal As Double = 0.0
        Dim myRestaurant As storeInfo = restaurant
        ' The percentage is taken from the total before tax unless the store includes tax. For
        ' example, a total of 50 with tax 5 gives a base of 45 when tax is excluded.
        If myRestaurant.vTipSuggestionIncludeTax Then
            myTotal = initTotal
        Else
            myTotal = initTotal - initTax
        End If
        ' Credit-card receipts skip the per-order-type switch. Other receipts jump straight to the
        ' return with an empty list when suggestions are turned off for their type. Order types
        ' not named here always get suggestions.
        If initIsCreditCardReceipt = False Then
            With myRestaurant
                If initOrderType = "Bar" Then
                    If Not .vBarTipSuggestion Then
                        GoTo exit_sub
                    End If
                ElseIf initOrderType = "Delivery" Then
                    If Not .vDeliveryTipSuggestion Then
                        GoTo exit_sub
                    End If
                ElseIf initOrderType = "DineIn" Then
                    If Not .vDineInTipSuggestion Then
                        GoTo exit_sub
                    End If
                ElseIf initOrderType = "PickUp" Then
                    If Not .vPickUpTipSuggestion Then
                        GoTo exit_sub
                    End If
                ElseIf initOrderType = "Stay" Then
                    If Not .vStayTipSuggestion Then
                        GoTo exit_sub
                    End If
                ElseIf initOrderType = "ToGo" Then
                    If Not .vToGoTipSuggestion Then
                        GoTo exit_sub
                    End If
                End If
            End With
        End If

        Dim myTipAmount As Double = 0.0
        For iJ As Integer = 0 To myArr.Count - 1
            ' Entries without "%" are ignored. Val reads the leading number, so "15%" gives 15.
            ' With a base of 45 the tip is 6.75. If the order total is 55 and it already holds a
            ' tip of 0, the shown total is 61.75; any tip already in the order is subtracted
            ' first.
            If myArr(iJ).Contains("%") Then
                Try
                    myTipAmount = myMathRound(myTotal * (Val(myArr(iJ)) / 100), 2)
                    If initPrintingVerision = 4 Then
                        myLineString = "[ ] " & Val(myArr(iJ)) & "%(Tips " & FormatCurrency(myTipAmount) & "=" & FormatCurrency(initOrderTotal - initOrderTip + myTipAmount) & ")"
                        myReturnList.Add(myLineString)
                        myLineString = ""
                    Else
                        myLineString = "[  ] " & Val(myArr(iJ)) & "% (Tips " & FormatCurrency(myTipAmount) & " Total " & FormatCurrency(initOrderTotal - initOrderTip + myTipAmount) & ")"
                        myReturnList.Add(myLineString)
                        myLineString = ""
                    End If
                    If initPrintingVerision = 2 Then
                        myLineString = vbTab & "Signature_________________________"
                        myReturnList.Add(myLineString)
                        myLineString = ""
                    End If
                Catch ex As Exception

                End Try
            End If
        Next
        If myLineString <> "" Then
            myReturnList.Add(myLineString)
        End If
        ' Adds a spacer line, then blank underscores for the customer to fill in a custom tip and
        ' grand total, each followed by its caption line.
        If defineVariable.restaurant.vDoNotShowCustomizeTipOnReceipt = False Then
            myReturnList.Add(". ")
            If initPrintingVerision = 4 Then
                myLineString = "[ ] " & strDup(8, "_") & "   " & strDup(8, "_")
                myReturnList.Add(myLineString)
                myLineString = "  Custom Tips  Grand Total"
                myReturnList.Add(myLineString)
            Else
                myLineString = "[  ] " & strDup(13, "_") & "   " & strDup(13, "_")
                myReturnList.Add(myLineString)
                myLineString = "    Custom Tips          Grand Total"
                myReturnList.Add(myLineString)
            End If
            If initPrintingVerision = 2 Then
                myLineString = vbTab & "Signature_________________________"
                myReturnList.Add(myLineString)
                myLineString = ""
            End If
        End If
        ' The store note is split on line feeds with empty lines dropped. Like the order-type
        ' switch, it only appears on receipts that are not credit-card receipts.
        If initIsCreditCardReceipt = False Then
            If defineVariable.restaurant.vTipSuggestionNote <> "" Then
                Dim myLineArr() As String = defineVariable.restaurant.vTipSuggestionNote.Split(vbLf)
                For iJ As Integer = 0 To myLineArr.Count - 1
                    If myLineArr(iJ) <> "" Then
                        myReturnList.Add(myLineArr(iJ))
                    End If
                Next
            End If
        End If
' Every path ends here, including the early GoTo exits, so the caller always gets a list and never
' Nothing.
exit_sub:
        Return myReturnList
    End Function
    ''' <summary>
    ''' Writes the batch close report as an XML string with a root "Lines" element. Each child
    ''' "Line" gets its font properties from makeALineProperty and its text in the middle of
    ''' textThreeFieldXml's three fields. Title and store name print at size 14 and everything else
    ''' at size 8.
    ''' </summary>
    Public Shared Function buildCPCreditCardCloseReportXml(initCloseBatchData As closeBatchData, Optional initIsClosed As Boolean = True, Optional initTerminalNo As Integer = -1) As String
        Dim myReturnValue As String
        Dim myLineFontSize = 8
        Dim myLineFontStyle As defineVariable.FontStyle = defineVariable.FontStyle.Regular
        Dim myLineFontName As String = restaurant.vFontNameForPrinting
        Dim myFontWidth = 0
        Dim myLinePrinterHeight As String = 10
        Dim stream As New System.IO.MemoryStream()
        ' Encoding.UTF8 writes a byte-order mark into the stream, and the StreamReader at the end
        ' detects it by default, so the returned string starts at the XML declaration.
        Dim xmlWriter As New System.Xml.XmlTextWriter(stream, System.Text.Encoding.UTF8)
        xmlWriter.Formatting = Xml.Formatting.Indented '格式化内容
        xmlWriter.Indentation = 10  '缩进10，默认为2
        ' Passing True declares the document standalone="yes".
        xmlWriter.WriteStartDocument(True) '开始文档
        xmlWriter.WriteStartElement("Lines")
        If restaurant.vTitle <> "" Then
            xmlWriter.WriteStartElement("Line")
            makeALineProperty(xmlWriter, 14, CInt(myLineFontStyle), myLinePrinterHeight, myLineFontName, myFontWidth)
            textThreeFieldXml(xmlWriter, "", restaurant.vTitle, "")
            xmlWriter.WriteEndElement()
        End If
        If restaurant.vStoreName <> "" Then
            xmlWriter.WriteStartElement("Line")
            makeALineProperty(xmlWriter, 14, CInt(myLineFontStyle), myLinePrinterHeight, myLineFontName, myFontWidth)
            textThreeFieldXml(xmlWriter, "", restaurant.vStoreName, "")
            xmlWriter.WriteEndElement()
        End If
        ' vType 3 reprints an earlier batch, so it shows the stored close time next to the current
        ' server time. Otherwise the header shows the close time as now when initIsClosed is set,
        ' or a "Not Close Batch" banner with the viewing time when it is not.
        If initCloseBatchData.vType = 3 Then
            xmlWriter.WriteStartElement("Line")
            makeALineProperty(xmlWriter, myLineFontSize, CInt(myLineFontStyle), myLinePrinterHeight, myLineFontName, myFontWidth)
            textThreeFieldXml(xmlWriter, "", "View Last History", "")
            xmlWriter.WriteEndElement()

            xmlWriter.WriteStartElement("Line")
            makeALineProperty(xmlWriter, myLineFontSize, CInt(myLineFontStyle), myLinePrinterHeight, myLineFontName, myFontWidth)
            textThreeFieldXml(xmlWriter, "", "Close Batch Time:" & initCloseBatchData.vCloseBatchTime, "")
            xmlWriter.WriteEndElement()


            xmlWriter.WriteStartElement("Line")
            makeALineProperty(xmlWriter, myLineFontSize, CInt(myLineFontStyle), myLinePrinterHeight, myLineFontName, myFontWidth)
            textThreeFieldXml(xmlWriter, "", "View Batch Time:" & getServerTime(), "")
            xmlWriter.WriteEndElement()

        Else
            If initIsClosed Then
                xmlWriter.WriteStartElement("Line")
                makeALineProperty(xmlWriter, myLineFontSize, CInt(myLineFontStyle), myLinePrinterHeight, myLineFontName, myFontWidth)
                textThreeFieldXml(xmlWriter, "", "Close Batch Time:" & getServerTime(), "")
                xmlWriter.WriteEndElement()

            Else
                xmlWriter.WriteStartElement("Line")
                makeALineProperty(xmlWriter, myLineFontSize, CInt(myLineFontStyle), myLinePrinterHeight, myLineFontName, myFontWidth)
                textThreeFieldXml(xmlWriter, "", "*** Not Close Batch ***", "")
                xmlWriter.WriteEndElement()


                xmlWriter.WriteStartElement("Line")
                makeALineProperty(xmlWriter, myLineFontSize, CInt(myLineFontStyle), myLinePrinterHeight, myLineFontName, myFontWidth)
                textThreeFieldXml(xmlWriter, "", "View Batch Time:" & getServerTime(), "")
                xmlWriter.WriteEndElement()
            End If
        End If
        ' The terminal line is printed only when a terminal number is passed; the default -1
        ' leaves it out.
        If initTerminalNo <> -1 Then
            'terminal
            xmlWriter.WriteStartElement("Line")
            makeALineProperty(xmlWriter, myLineFontSize, CInt(myLineFontStyle), myLinePrinterHeight, myLineFontName, myFontWidth)
            textThreeFieldXml(xmlWriter, "", "Terminal No:" & getTerminalNoName(initTerminalNo), "")
            xmlWriter.WriteEndElement()
        End If

        xmlWriter.WriteStartElement("Line")
        makeALineProperty(xmlWriter, myLineFontSize, CInt(myLineFontStyle), myLinePrinterHeight, myLineFontName, myFontWidth)
        textThreeFieldXml(xmlWriter, "", strDup(80, "="), "")
        xmlWriter.WriteEndElement()
        With initCloseBatchData
            If .vBatchNo <> "" Then
                xmlWriter.WriteStartElement("Line")
                makeALineProperty(xmlWriter, myLineFontSize, CInt(myLineFontStyle), myLinePrinterHeight, myLineFontName, myFontWidth)
                textThreeFieldXml(xmlWriter, "", "Batch No:" & .vBatchNo, "")
                xmlWriter.WriteEndElement()
            End If
            xmlWriter.WriteStartElement("Line")
            makeALineProperty(xmlWriter, myLineFontSize, CInt(myLineFontStyle), myLinePrinterHeight, myLineFontName, myFontWidth)
            ' Val then Format "0.00" turns "123.4" into "123.40" and non-numeric text into "0.00".
            ' The detailed section further down prints the same settled values unformatted.
            textThreeFieldXml(xmlWriter, "", "Credit Settlement Successful: " & Format(Val(.vCreditSettled), "0.00"), "")
            xmlWriter.WriteEndElement()
            xmlWriter.WriteStartElement("Line")
            makeALineProperty(xmlWriter, myLineFontSize, CInt(myLineFontStyle), myLinePrinterHeight, myLineFontName, myFontWidth)
            textThreeFieldXml(xmlWriter, "", "Debit Settlement Successful: " & Format(Val(.vDebitSettled), "0.00"), "")
            xmlWriter.WriteEndElement()

            xmlWriter.WriteStartElement("Line")
            makeALineProperty(xmlWriter, myLineFontSize, CInt(myLineFontStyle), myLinePrinterHeight, myLineFontName, myFontWidth)
            textThreeFieldXml(xmlWriter, "", strDup(80, "="), "")
            xmlWriter.WriteEndElement()
            xmlWriter.WriteStartElement("Line")
            makeALineProperty(xmlWriter, myLineFontSize, CInt(myLineFontStyle), myLinePrinterHeight, myLineFontName, myFontWidth)
            textThreeFieldXml(xmlWriter, "", .vCreditCount & " Credit(s)", "")
            xmlWriter.WriteEndElement()

            xmlWriter.WriteStartElement("Line")
            makeALineProperty(xmlWriter, myLineFontSize, CInt(myLineFontStyle), myLinePrinterHeight, myLineFontName, myFontWidth)
            textThreeFieldXml(xmlWriter, "", "Credit Submitted: " & .vCreditSubmitted, "")
            xmlWriter.WriteEndElement()

            xmlWriter.WriteStartElement("Line")
            makeALineProperty(xmlWriter, myLineFontSize, CInt(myLineFontStyle), myLinePrinterHeight, myLineFontName, myFontWidth)
            textThreeFieldXml(xmlWriter, "", "Credit Settled: " & .vCreditSettled, "")
            xmlWriter.WriteEndElement()

            xmlWriter.WriteStartElement("Line")
            makeALineProperty(xmlWriter, myLineFontSize, CInt(myLineFontStyle), myLinePrinterHeight, myLineFontName, myFontWidth)
            textThreeFieldXml(xmlWriter, "", strDup(80, "-"), "")
            xmlWriter.WriteEndElement()

            xmlWriter.WriteStartElement("Line")
            makeALineProperty(xmlWriter, myLineFontSize, CInt(myLineFontStyle), myLinePrinterHeight, myLineFontName, myFontWidth)
            textThreeFieldXml(xmlWriter, "", .vDebitCount & " Debit (s)", "")
            xmlWriter.WriteEndElement()
            xmlWriter.WriteStartElement("Line")
            makeALineProperty(xmlWriter, myLineFontSize, CInt(myLineFontStyle), myLinePrinterHeight, myLineFontName, myFontWidth)
            textThreeFieldXml(xmlWriter, "", "Debit Submitted: " & .vDebitSubmitted, "")
            xmlWriter.WriteEndElement()

            xmlWriter.WriteStartElement("Line")
            makeALineProperty(xmlWriter, myLineFontSize, CInt(myLineFontStyle), myLinePrinterHeight, myLineFontName, myFontWidth)
            textThreeFieldXml(xmlWriter, "", "Debit Settled: " & .vDebitSettled, "")
            xmlWriter.WriteEndElement()

            xmlWriter.WriteStartElement("Line")
            makeALineProperty(xmlWriter, myLineFontSize, CInt(myLineFontStyle), myLinePrinterHeight, myLineFontName, myFontWidth)
            textThreeFieldXml(xmlWriter, "", strDup(80, "-"), "")
            xmlWriter.WriteEndElement()

            xmlWriter.WriteStartElement("Line")
            makeALineProperty(xmlWriter, myLineFontSize, CInt(myLineFontStyle), myLinePrinterHeight, myLineFontName, myFontWidth)
            textThreeFieldXml(xmlWriter, "", .vGiftCount & " Gift(s)", "")
            xmlWriter.WriteEndElement()
            xmlWriter.WriteStartElement("Line")
            makeALineProperty(xmlWriter, myLineFontSize, CInt(myLineFontStyle), myLinePrinterHeight, myLineFontName, myFontWidth)
            textThreeFieldXml(xmlWriter, "", "Gift Submitted: " & .vGiftSubmitted, "")
            xmlWriter.WriteEndElement()
        End With

        xmlWriter.WriteEndElement()
        xmlWriter.WriteEndDocument() '结束文档
        ' Flushing is required before reading, or text still buffered in the writer would be
        ' missing. The stream is rewound to 0 because writing left the position at the end.
        xmlWriter.Flush()
        Dim mySR As New System.IO.StreamReader(stream)
        stream.Seek(0, IO.SeekOrigin.Begin)
        myReturnValue = mySR.ReadToEnd()
        Return myReturnValue
    End Function
    ''' <summary>
    ''' Supplies the text shown after "Terminal No:" on the close report for the given number.
    ''' </summary>
    Public Shared Function getTerminalNoName(initTerminalNo As Integer) As String
        Dim result As String = ""
        Dim myTerminal As String = ""

        If myTerminal = "" Then
            result = initTerminalNo
        Else
            result = initTerminalNo & " (" & myTerminal & ")"
        End If
        Return result
    End Function
    ''' <summary>
    ''' Only fills a new creditBatch in memory and returns it. The ID comes from buildNewID with
    ''' prefix "s", both timestamps are the local clock, and the operator name is looked up as first
    ''' name plus last initial.
    ''' </summary>
    Public Shared Function buildCreditBatchReport(initXmlRecepit As String, initListTransactionDetail As String, initMessage As String, initOperatorID As String, Optional initTerminalNo As Integer = -1) As creditBatch
        Dim mycreditBatchData As New creditBatch
        With mycreditBatchData
            .vID = buildNewID("s", "")
            .vBatchTime = Date.Now
            .vLastUpdateTime = Date.Now
            .vServerListTransactionDetail = initListTransactionDetail
            .vOperatorID = initOperatorID
            .vOperatorName = getEmployeeName(initOperatorID, nameAction.firstAndInitalLastName)
            .vXmlSerialization = initXmlRecepit
            .vMessage = initMessage
            ' -1 means no terminal was given, so the batch is attributed to the terminal this
            ' program runs on.
            If initTerminalNo <> -1 Then
                .vTerminalNo = initTerminalNo
            Else
                .vTerminalNo = rstTerminalInfo.vTerminalNo
            End If

        End With
        Return mycreditBatchData
    End Function

    ''' <summary>
    ''' Reads the terminal's stored transactions by index, starting at 1, until the terminal returns
    ''' one with an empty vID. It then returns the non-void transactions that no void cancels.
    ''' initErrorMsg is written only when the terminal reports "Error", and the list gathered up to
    ''' that point is still returned.
    ''' </summary>
    Public Shared Function buildPosLinkCreditCardTranListFromServer(initTerminalInfo As terminalInfo, ByRef initErrorMsg As String) As List(Of creditCardTran)
        Dim myAllSaveTranList As New List(Of creditCardTran)
        Dim myOneCreditCardTran As New creditCardTran
        Dim myTempVoidList As New List(Of creditCardTran)
        Dim myCount As Integer = 0
        ' myCount = 0 forces the first pass even though the fresh creditCardTran starts with an
        ' empty vID. After that, an empty vID ends the loop.
        While myOneCreditCardTran.vID <> "" Or myCount = 0
            myCount = myCount + 1
            myOneCreditCardTran = PosLinkTerminal.posLinkGetDetailTransactionByCreditCardTran("", myCount, initTerminalInfo)
            If myOneCreditCardTran.vID <> "" Then
                If myOneCreditCardTran.vTransactionType.ToUpper.Contains("VOID") Then
                    myTempVoidList.Add(myOneCreditCardTran)
                Else
                    myAllSaveTranList.Add(myOneCreditCardTran)
                End If
            Else
                If myOneCreditCardTran.vErrorMessage = "Error" Then
                    ' The count includes both kept and void transactions read before the failure,
                    ' which helps show how far the read got.
                    initErrorMsg = myOneCreditCardTran.vErrorMessage & vbCrLf & "Total Get Count:" & (myAllSaveTranList.Count + myTempVoidList.Count)
                    Exit While
                End If

            End If
        End While

        Dim mySaveCreaditCardTran As creditCardTran
        ' Each void removes at most one earlier transaction. To match, both must have the same
        ' invoice, amount and masked account, and both types must contain SALE or both RETURN. For
        ' example, a SALE of 20.00 on invoice 101 and its VOID SALE both drop out, while a void
        ' with no match just disappears, since voids are never added to the result.
        For Each oneCreditCardTran In myTempVoidList
            For iJ As Integer = 0 To myAllSaveTranList.Count - 1
                mySaveCreaditCardTran = myAllSaveTranList(iJ)
                If oneCreditCardTran.vOrderInvoiceNo = mySaveCreaditCardTran.vOrderInvoiceNo And oneCreditCardTran.vAmountTotal = mySaveCreaditCardTran.vAmountTotal And oneCreditCardTran.vMaskAccount = mySaveCreaditCardTran.vMaskAccount Then
                    'get one
                    If oneCreditCardTran.vTransactionType.ToUpper.Contains("SALE") And mySaveCreaditCardTran.vTransactionType.ToUpper.Contains("SALE") Then
                        '用来抵消的voidCreditCardTran
                        Try
                            ' Exit For right after RemoveAt stops the index loop before it reaches
                            ' positions shifted by the removal.
                            myAllSaveTranList.RemoveAt(iJ)
                            Exit For
                        Catch ex As Exception
                            Exit For
                        End Try
                    End If
                    If oneCreditCardTran.vTransactionType.ToUpper.Contains("RETURN") And mySaveCreaditCardTran.vTransactionType.ToUpper.Contains("RETURN") Then
                        '用来抵消的voidCreditCardTran
                        Try
                            myAllSaveTranList.RemoveAt(iJ)
                            Exit For
                        Catch ex As Exception
                            Exit For
                        End Try
                    End If
                End If
            Next
        Next
        Return myAllSaveTranList
    End Function
    ''' <summary>
    ''' Looks up the local transaction with the same vUniqueTranSID and appends one line to the
    ''' server transaction's vErrorMessage for each field that differs. Only the first match is
    ''' compared. An empty message afterwards means every checked field agreed. The message is
    ''' cleared first, so earlier results never carry over.
    ''' </summary>
    Public Shared Sub checkIsDifferentFromCredtCardServer(ByRef initCreditCardTranFromServer As creditCardTran, initAllCreditCardTran As List(Of creditCardTran))
        Dim myFindSameTransaction As Boolean = False
        initCreditCardTranFromServer.vErrorMessage = ""
        Try
            For Each oneCreditCardTran In initAllCreditCardTran
                If oneCreditCardTran.vUniqueTranSID = initCreditCardTranFromServer.vUniqueTranSID Then
                    'get one
                    If defineVariable.restaurant.vCreditCardMethod = 4 Then
                        If oneCreditCardTran.vOrderInvoiceNo <> initCreditCardTranFromServer.vOrderInvoiceNo Then
                            initCreditCardTranFromServer.vErrorMessage = initCreditCardTranFromServer.vErrorMessage & "Order Invoice is not match" & vbCrLf
                        End If
                    End If
                    ' Only the last four characters of the masked accounts are compared. A masked
                    ' account shorter than four characters makes Substring throw, and the catch
                    ' below then replaces the message with the exception text.
                    If oneCreditCardTran.vMaskAccount.Substring(oneCreditCardTran.vMaskAccount.Length - 4) <> initCreditCardTranFromServer.vMaskAccount.Substring(initCreditCardTranFromServer.vMaskAccount.Length - 4) Then
                        initCreditCardTranFromServer.vErrorMessage = initCreditCardTranFromServer.vErrorMessage & "Last 4 Account is not match" & vbCrLf
                    End If
                    ' A server CreditSale with a blank approval number that matches a local
                    ' CreditAddTip is not checked for approval number. Every other pairing must
                    ' have equal trimmed approval numbers.
                    If Not (initCreditCardTranFromServer.vApprovedNum.Trim = "" And initCreditCardTranFromServer.vTransactionType.ToLower.Trim = "CreditSale".ToLower And oneCreditCardTran.vTransactionType.Trim.ToLower.Trim = "CreditAddTip".ToLower) Then
                        If oneCreditCardTran.vApprovedNum.Trim <> initCreditCardTranFromServer.vApprovedNum.Trim Then
                            initCreditCardTranFromServer.vErrorMessage = initCreditCardTranFromServer.vErrorMessage & "Approvd Num is not match" & vbCrLf
                        End If
                    End If
                    ' Both totals are rounded to 2 places, so 10.004 and 10.0 count as equal.
                    If myMathRound(oneCreditCardTran.vAmountTotal, 2) <> myMathRound(initCreditCardTranFromServer.vAmountTotal, 2) Then
                        initCreditCardTranFromServer.vErrorMessage = initCreditCardTranFromServer.vErrorMessage & "Total was not match" & vbCrLf
                    End If
                    If oneCreditCardTran.vAccountCardType <> initCreditCardTranFromServer.vAccountCardType Then
                        initCreditCardTranFromServer.vErrorMessage = initCreditCardTranFromServer.vErrorMessage & "Card Type is not match" & vbCrLf
                    End If
                    ' An empty server type skips this check. The types match when they are equal
                    ' after trimming (case-sensitive), when both contain "void" or both contain
                    ' "return" ignoring case, or when the local CreditAddTip pairs with the server
                    ' CreditSale.
                    If initCreditCardTranFromServer.vTransactionType <> "" Then
                        If Not (oneCreditCardTran.vTransactionType.Trim = initCreditCardTranFromServer.vTransactionType.Trim Or
                            (oneCreditCardTran.vTransactionType.Trim.ToLower.Trim.Contains("void") And initCreditCardTranFromServer.vTransactionType.ToLower.Trim.Contains("void")) Or
                            (oneCreditCardTran.vTransactionType.Trim.ToLower.Trim.Contains("return") And initCreditCardTranFromServer.vTransactionType.ToLower.Trim.Contains("return")) Or
                            (oneCreditCardTran.vTransactionType.Trim.ToLower.Trim = "CreditAddTip".ToLower And initCreditCardTranFromServer.vTransactionType.ToLower.Trim = "CreditSale".ToLower)) Then
                            initCreditCardTranFromServer.vErrorMessage = initCreditCardTranFromServer.vErrorMessage & "Transaction Type is not Match" & vbCrLf
                        End If
                    End If
                    myFindSameTransaction = True
                    Exit For
                End If
            Next
            ' If no local transaction shares the ID, a server void is reported as already voided.
            ' Any other type is flagged as a likely duplicate that needs voiding.
            If myFindSameTransaction = False Then
                If initCreditCardTranFromServer.vTransactionType.ToLower.ToLower.Contains(tranTypeCreditVoid.ToLower.Trim) Then
                    initCreditCardTranFromServer.vErrorMessage = initCreditCardTranFromServer.vErrorMessage & "Already Voided"
                Else
                    initCreditCardTranFromServer.vErrorMessage = initCreditCardTranFromServer.vErrorMessage & "Probably Duplicated Transaction and Need to Void"
                End If
            End If
        Catch ex As Exception
            initCreditCardTranFromServer.vErrorMessage = ex.ToString
        End Try
    End Sub

End Class

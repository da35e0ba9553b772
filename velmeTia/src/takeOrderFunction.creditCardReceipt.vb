' Builds a printable card-transaction receipt as an XML document: a root Lines element holding one
' Line element per receipt row. Each row gets its font properties from makeALineProperty and up to
' three text fields (left, middle, right) from textThreeFieldXml. Which rows appear depends on
' restaurant settings and on the transaction's type, tip, signature and chip-data fields. A
' captured signature is saved to a file by getFilePathAfterSaveContentByByte, and the row records
' that path in a printImageForPathFile tag, which getFilePathForPrinting reads back out of a row's
' text. getContentFromFileByByte reads file bytes back, and getListQtyPriceForProduct turns a
' quantity-price XML string into a list.
Partial Public Class takeOrderFunction
    ''' <summary>
    ''' Writes the whole receipt into an in-memory stream and returns it as one string.
    ''' initIsStoreCopy chooses between two layouts. The merchant copy ends with "MERCHANT COPY" and
    ''' always has a signature line. The customer copy ends with "CUSTOMER COPY" and shows a
    ''' signature block only when one was captured.
    ''' </summary>
    Public Shared Function buildCreditCardTranReceiptXml(ByVal initCreditCardTran As creditCardTran _
                               , ByVal initIsStoreCopy As Boolean) As String
        Dim getXmlFile As String
        ' Filled by one of two tip-suggestion builders: getTipSugguestionLine2 for printing
        ' versions 1, 2 and 4, or getTipSugguestionLine for version 3.
        Dim strTipSuggetList As List(Of String) = New List(Of String)

        ' Base size for most rows is 11 plus the configured offset, so an offset of 2 gives 13. A
        ' few rows use fixed sizes instead: title 14, store name 12, invoice and sequence number
        ' 14.
        Dim receiptFontSize As Integer = 11 + restaurant.vCreditCardReceiptFontSize
        Dim xBoldStyle As defineVariable.FontStyle = defineVariable.FontStyle.Regular
        Dim xfontName As String = restaurant.vFontNameForPrinting
        Dim indented As Integer = 0
        Dim fontColor As String = 10


        ' The XML is written as UTF-8 into this memory stream and read back as text at the end of
        ' the method.
        Dim myMemoryStream As New System.IO.MemoryStream()
        Dim wr As New System.Xml.XmlTextWriter(myMemoryStream, System.Text.Encoding.UTF8)

        ' Only used for the version-3 tip suggestion rows, which print at 12 plus this value.
        Dim subtotalFontSize As Double = restaurant.vOrderSubtotalFontSize

        ' With signature printing turned on, every receipt uses the merchant-copy layout whatever
        ' the caller passed. The parameter is ByVal, so the caller's variable keeps its value.
        If restaurant.vIsPrintCreditCardReceiptWithSignature Then initIsStoreCopy = True

        ' The bold choice applies to every row on the receipt, headers included.
        If restaurant.vIsBoldFontForReceiptPrint Then
            xBoldStyle = defineVariable.FontStyle.Bold
        End If


        ' Indentation only adds whitespace to the XML text; the printed layout comes from the Line
        ' properties.
        wr.Formatting = System.Xml.Formatting.Indented  '所生成的XML文档缩进
        wr.Indentation = 10

        ' Passing True writes standalone="yes" into the XML declaration.
        wr.WriteStartDocument(True)  '开始
        wr.WriteStartElement("Lines") 'Lines节点

        ' Title and store name rows are skipped when empty. The two address rows that follow are
        ' always written, even when their parts are empty.
        If restaurant.vTitle <> "" Then
            wr.WriteStartElement("Line")
            makeALineProperty(wr, "14", xBoldStyle, fontColor, xfontName, indented)
            textThreeFieldXml(wr, "", restaurant.vTitle, "")
            wr.WriteEndElement()
        End If
        If restaurant.vStoreName <> "" Then
            wr.WriteStartElement("Line")
            makeALineProperty(wr, "12", xBoldStyle, fontColor, xfontName, indented)
            textThreeFieldXml(wr, "", restaurant.vStoreName, "")
            wr.WriteEndElement()
        End If
        wr.WriteStartElement("Line")
        makeALineProperty(wr, receiptFontSize, xBoldStyle, fontColor, xfontName, indented)
        ' Street row joins the number and the street name with a space; when both are empty it
        ' prints a single space.
        textThreeFieldXml(wr, "", restaurant.vAddressNumber + " " + restaurant.vStreetName, "")
        wr.WriteEndElement()
        If restaurant.vAddress2 <> "" Then
            wr.WriteStartElement("Line")
            makeALineProperty(wr, receiptFontSize, xBoldStyle, fontColor, xfontName, indented)
            textThreeFieldXml(wr, "", restaurant.vAddress2, "")
            wr.WriteEndElement()
        End If
        wr.WriteStartElement("Line")
        makeALineProperty(wr, receiptFontSize, xBoldStyle, fontColor, xfontName, indented)
        ' City row, for example "Town, ST 12345". The separators are printed even when the parts
        ' are empty.
        textThreeFieldXml(wr, "", restaurant.vCity + ", " + restaurant.vState + " " + restaurant.vZipCode, "")
        wr.WriteEndElement()
        If restaurant.vPhone1 <> "" Then
            wr.WriteStartElement("Line")
            makeALineProperty(wr, receiptFontSize, xBoldStyle, fontColor, xfontName, indented)
            textThreeFieldXml(wr, "", restaurant.vPhone1, "")
            wr.WriteEndElement()
        End If
        If restaurant.vPhone2 <> "" Then
            wr.WriteStartElement("Line")
            makeALineProperty(wr, receiptFontSize, xBoldStyle, fontColor, xfontName, indented)
            textThreeFieldXml(wr, "", restaurant.vPhone2, "")
            wr.WriteEndElement()
        End If

        ' For transactions where isWeChatOrAliTransaction is true, the merchant ID comes from the
        ' MerchantID tag in the transaction's own XML. For all other transactions it comes from
        ' the restaurant setting and is printed only when that setting is set. Either way a spacer
        ' row comes first.
        If isWeChatOrAliTransaction(initCreditCardTran.vTransactionType) Then
            wr.WriteStartElement("Line")
            makeALineProperty(wr, receiptFontSize, xBoldStyle, fontColor, xfontName, indented)
            ' A single space in the middle field is how the method writes a blank spacer row; the
            ' same pattern is used throughout.
            textThreeFieldXml(wr, "", " ", "")
            wr.WriteEndElement()

            wr.WriteStartElement("Line")
            makeALineProperty(wr, receiptFontSize, xBoldStyle, fontColor, xfontName, indented)
            textThreeFieldXml(wr, "", "MERCHANT ID: " + posCommonApi.getSingleTagXml(initCreditCardTran.vXmlTran, "MerchantID"), "")
            wr.WriteEndElement()
        ElseIf restaurant.vMerchantID <> "" Then
            wr.WriteStartElement("Line")
            makeALineProperty(wr, receiptFontSize, xBoldStyle, fontColor, xfontName, indented)
            textThreeFieldXml(wr, "", " ", "")
            wr.WriteEndElement()

            wr.WriteStartElement("Line")
            makeALineProperty(wr, receiptFontSize, xBoldStyle, fontColor, xfontName, indented)
            textThreeFieldXml(wr, "", "MERCHANT ID: " + restaurant.vMerchantID, "")
            wr.WriteEndElement()
        End If

        With initCreditCardTran
            ' This setting hides the whole group of invoice number, initial-order name, terminal,
            ' table and table group rows, not just the invoice number.
            If Not (restaurant.vDoNotPrintCCInvoiceNo) Then
                ' Gift balance inquiries get no invoice row.
                If tranTypeGiftBalance <> .vTransactionType Then
                    wr.WriteStartElement("Line")
                    makeALineProperty(wr, 14, xBoldStyle, fontColor, xfontName, indented)
                    textThreeFieldXml(wr, "", "Invoice No#" + CStr(.vOrderInvoiceNo), "")
                    wr.WriteEndElement()
                End If
                If .vInitialOrderByName <> "" Then
                    wr.WriteStartElement("Line")
                    makeALineProperty(wr, receiptFontSize, xBoldStyle, fontColor, xfontName, indented)
                    ' Label and value rows put the label in the left field and the value in the
                    ' right field, with the middle field left empty.
                    textThreeFieldXml(wr, "Order Initial By", "", .vInitialOrderByName)
                    wr.WriteEndElement()

                End If
                ' A terminal number of -1 or lower is treated as "none"; terminal 0 still prints.
                If .vTerminalNo > -1 Then
                    wr.WriteStartElement("Line")
                    makeALineProperty(wr, receiptFontSize, xBoldStyle, fontColor, xfontName, indented)
                    textThreeFieldXml(wr, "Terminal No", "", CStr(.vTerminalNo))
                    wr.WriteEndElement()
                End If
                If .vTableName <> "" Then
                    wr.WriteStartElement("Line")
                    makeALineProperty(wr, receiptFontSize, xBoldStyle, fontColor, xfontName, indented)
                    textThreeFieldXml(wr, "Table", "", .vTableName)
                    wr.WriteEndElement()
                End If
                If .vTableGroupName <> "" Then
                    wr.WriteStartElement("Line")
                    makeALineProperty(wr, receiptFontSize, xBoldStyle, fontColor, xfontName, indented)
                    textThreeFieldXml(wr, "Table Group", "", .vTableGroupName)
                    wr.WriteEndElement()
                End If
            End If
            ' The ServerID row is outside the invoice group, so it still prints when that group is
            ' turned off.
            If restaurant.vEnableCreditCardServerID Then
                wr.WriteStartElement("Line")
                makeALineProperty(wr, receiptFontSize, xBoldStyle, fontColor, xfontName, indented)
                textThreeFieldXml(wr, "ServerID", "", .vServerID)
                wr.WriteEndElement()
            End If
            wr.WriteStartElement("Line")
            makeALineProperty(wr, receiptFontSize, xBoldStyle, fontColor, xfontName, indented)
            textThreeFieldXml(wr, "Operator", "", .vOperatorName)
            wr.WriteEndElement()
            ' For these transactions vMaskAccount holds a transaction ID and is printed as it is.
            ' For card transactions the account number goes through getHideCreditCard first.
            If isWeChatOrAliTransaction(.vTransactionType) Then
                wr.WriteStartElement("Line")
                makeALineProperty(wr, receiptFontSize, xBoldStyle, fontColor, xfontName, indented)
                textThreeFieldXml(wr, "Transaction ID #", "", .vMaskAccount)
                wr.WriteEndElement()
            Else
                wr.WriteStartElement("Line")
                makeALineProperty(wr, receiptFontSize, xBoldStyle, fontColor, xfontName, indented)
                textThreeFieldXml(wr, "Acct#", "", getHideCreditCard(.vMaskAccount))
                wr.WriteEndElement()
            End If
            wr.WriteStartElement("Line")
            makeALineProperty(wr, receiptFontSize, xBoldStyle, fontColor, xfontName, indented)
            textThreeFieldXml(wr, "Name", "", .vBillName)
            wr.WriteEndElement()
            wr.WriteStartElement("Line")
            makeALineProperty(wr, receiptFontSize, xBoldStyle, fontColor, xfontName, indented)
            textThreeFieldXml(wr, "Card Type", "", .vAccountCardType)
            wr.WriteEndElement()
            wr.WriteStartElement("Line")
            makeALineProperty(wr, receiptFontSize, xBoldStyle, fontColor, xfontName, indented)
            textThreeFieldXml(wr, "Transaction Type", "", .vTransactionType)
            wr.WriteEndElement()
            ' When the setting is true, only the short date is printed. Otherwise CStr prints the
            ' full date-time value, time included.
            If restaurant.vDoNotPrintCCTime Then
                wr.WriteStartElement("Line")
                makeALineProperty(wr, receiptFontSize, xBoldStyle, fontColor, xfontName, indented)
                textThreeFieldXml(wr, "Date", "", posCommonApi.FormatDateTime(.vTransactionTime, posCommonApi.DateFormat.ShortDate))
                wr.WriteEndElement()
            Else
                wr.WriteStartElement("Line")
                makeALineProperty(wr, receiptFontSize, xBoldStyle, fontColor, xfontName, indented)
                textThreeFieldXml(wr, "Date", "", CStr(.vTransactionTime))
                wr.WriteEndElement()
            End If

            ' Transactions where isWeChatOrAliTransaction is true get no approval-number row.
            If Not isWeChatOrAliTransaction(.vTransactionType) Then
                wr.WriteStartElement("Line")
                makeALineProperty(wr, receiptFontSize, xBoldStyle, fontColor, xfontName, indented)
                textThreeFieldXml(wr, "Approved Number", "", .vApprovedNum)
                wr.WriteEndElement()
            End If

            If restaurant.vShowCCEntry Then
                ' The entry row prints only when vShowCCEntry is on; any non-swiped entry is shown
                ' as "Manually".
                If .vIsSwipe = True Then
                    wr.WriteStartElement("Line")
                    makeALineProperty(wr, receiptFontSize, xBoldStyle, fontColor, xfontName, indented)
                    textThreeFieldXml(wr, "Entry", "", "Swiped")
                    wr.WriteEndElement()
                Else
                    wr.WriteStartElement("Line")
                    makeALineProperty(wr, receiptFontSize, xBoldStyle, fontColor, xfontName, indented)
                    textThreeFieldXml(wr, "Entry", "", "Manually")
                    wr.WriteEndElement()
                End If
            End If

            ' Gift balance inquiries skip the whole amount section; their Balance row is written
            ' further down instead.
            If tranTypeGiftBalance <> .vTransactionType Then
                ' With a zero tip, the receipt prints the Total and then either suggestions or
                ' blank tip and Grand Total fields. With a tip already set, it prints the Total,
                ' the tip and the Grand Total as numbers.
                If .vAmountTip = 0 Then
                    wr.WriteStartElement("Line")
                    makeALineProperty(wr, receiptFontSize, xBoldStyle, fontColor, xfontName, indented)
                    textThreeFieldXml(wr, "", " ", "")
                    wr.WriteEndElement()

                    wr.WriteStartElement("Line")
                    makeALineProperty(wr, receiptFontSize, xBoldStyle, fontColor, xfontName, indented)
                    ' Total is the pre-tip amount, vAmountTotal minus vAmountTip. Here the tip is
                    ' 0, so it equals vAmountTotal; formatting 12.5 with "0.00" prints "12.50".
                    textThreeFieldXml(wr, "Total", "", posCommonApi.Format(.vAmountTotal - .vAmountTip, "0.00"))
                    wr.WriteEndElement()

                    ' When this setting is on, no tip rows appear in either branch; only the Total
                    ' remains.
                    If Not (restaurant.vNoTipSettingCreditCardTran) Then
                        ' Versions 1, 2 and 4 print a suggestion table. Every other version,
                        ' including 3, gets blank tip and Grand Total rows here. Version 3 also
                        ' prints its own suggestion list further down.
                        If restaurant.vIntTipSuggetionPrintingVersion = 1 Or restaurant.vIntTipSuggetionPrintingVersion = 2 Or restaurant.vIntTipSuggetionPrintingVersion = 4 Then

                            ' Receives the pre-tip amount, the total and the tip, plus the
                            ' printing version, so the builder can vary its output by version.
                            strTipSuggetList = getTipSugguestionLine2(.vAmountTotal - .vAmountTip, 0, "", .vAmountTotal, .vAmountTip, True, restaurant.vIntTipSuggetionPrintingVersion)

                            ' When the builder returns no suggestions, this whole block prints
                            ' nothing: no rules, no heading and no blank fill-in rows.
                            If strTipSuggetList.Count > 0 Then
                                ' A row of 200 dashes, used as a rule above and below the heading
                                ' and again after the list.
                                Dim cDash As String = posCommonApi.strDup(200, "-")
                                wr.WriteStartElement("Line")
                                makeALineProperty(wr, receiptFontSize, xBoldStyle, fontColor, xfontName, indented)
                                textThreeFieldXml(wr, "", cDash, "")
                                wr.WriteEndElement()

                                wr.WriteStartElement("Line")
                                makeALineProperty(wr, receiptFontSize, xBoldStyle, fontColor, xfontName, indented)
                                ' The heading text is entry 0 of tipSuggestionNameP.vName.
                                textThreeFieldXml(wr, "", tipSuggestionNameP.vName(0), "")
                                wr.WriteEndElement()

                                wr.WriteStartElement("Line")
                                makeALineProperty(wr, receiptFontSize, xBoldStyle, fontColor, xfontName, indented)
                                textThreeFieldXml(wr, "", cDash, "")
                                wr.WriteEndElement()

                                For i As Integer = 0 To strTipSuggetList.Count - 1
                                    wr.WriteStartElement("Line")
                                    makeALineProperty(wr, receiptFontSize, xBoldStyle, fontColor, xfontName, indented)
                                    ' Each suggestion string goes into the left field of its own
                                    ' row.
                                    textThreeFieldXml(wr, strTipSuggetList.Item(i), "", "")
                                    wr.WriteEndElement()
                                Next

                                wr.WriteStartElement("Line")
                                makeALineProperty(wr, receiptFontSize, xBoldStyle, fontColor, xfontName, indented)
                                textThreeFieldXml(wr, "", cDash, "")
                                wr.WriteEndElement()
                            End If
                        Else
                            wr.WriteStartElement("Line")
                            makeALineProperty(wr, receiptFontSize, xBoldStyle, fontColor, xfontName, indented)
                            textThreeFieldXml(wr, "", " ", "")
                            wr.WriteEndElement()

                            wr.WriteStartElement("Line")
                            makeALineProperty(wr, receiptFontSize, xBoldStyle, fontColor, xfontName, indented)
                            ' The tip label comes from getTipName(0). The right field holds an
                            ' underscore blank rather than an amount.
                            textThreeFieldXml(wr, getTipName(0), "", "__________")
                            wr.WriteEndElement()

                            wr.WriteStartElement("Line")
                            makeALineProperty(wr, receiptFontSize, xBoldStyle, fontColor, xfontName, indented)
                            textThreeFieldXml(wr, "", " ", "")
                            wr.WriteEndElement()

                            wr.WriteStartElement("Line")
                            makeALineProperty(wr, receiptFontSize, xBoldStyle, fontColor, xfontName, indented)
                            textThreeFieldXml(wr, "Grand Total", "", "__________")
                            wr.WriteEndElement()
                        End If
                    End If
                Else
                    ' Tip already set. For example, total 55.00 with tip 5.00 prints Total 50.00,
                    ' the tip row 5.00, a rule, and Grand Total 55.00.
                    wr.WriteStartElement("Line")
                    makeALineProperty(wr, receiptFontSize, xBoldStyle, fontColor, xfontName, indented)
                    textThreeFieldXml(wr, "", " ", "")
                    wr.WriteEndElement()

                    wr.WriteStartElement("Line")
                    makeALineProperty(wr, receiptFontSize, xBoldStyle, fontColor, xfontName, indented)
                    textThreeFieldXml(wr, "Total", "", posCommonApi.Format(.vAmountTotal - .vAmountTip, "0.00"))
                    wr.WriteEndElement()

                    ' Checked separately for the tip row and for the rule plus Grand Total rows;
                    ' with the setting on, only Total remains.
                    If Not (restaurant.vNoTipSettingCreditCardTran) Then
                        wr.WriteStartElement("Line")
                        makeALineProperty(wr, receiptFontSize, xBoldStyle, fontColor, xfontName, indented)

                        textThreeFieldXml(wr, getTipName(0), "", posCommonApi.Format(.vAmountTip, "0.00"))
                        wr.WriteEndElement()
                    End If

                    If Not (restaurant.vNoTipSettingCreditCardTran) Then
                        wr.WriteStartElement("Line")
                        makeALineProperty(wr, receiptFontSize, xBoldStyle, fontColor, xfontName, indented)
                        textThreeFieldXml(wr, "", "", "=============")
                        wr.WriteEndElement()

                        wr.WriteStartElement("Line")
                        makeALineProperty(wr, receiptFontSize, xBoldStyle, fontColor, xfontName, indented)
                        textThreeFieldXml(wr, "Grand Total", "", posCommonApi.Format(.vAmountTotal, "0.00"))
                        wr.WriteEndElement()
                    End If

                    ' The extra underscore blanks for an additional tip and a final grand total
                    ' need both this setting and tip printing to be on.
                    If restaurant.vShowAdditionalTipFieldInCreditCardReceipt And Not (restaurant.vNoTipSettingCreditCardTran) Then
                        wr.WriteStartElement("Line")
                        makeALineProperty(wr, receiptFontSize, xBoldStyle, fontColor, xfontName, indented)
                        textThreeFieldXml(wr, "", " ", "")
                        wr.WriteEndElement()

                        wr.WriteStartElement("Line")
                        makeALineProperty(wr, receiptFontSize, xBoldStyle, fontColor, xfontName, indented)
                        textThreeFieldXml(wr, "Additional " + getTipName(0), "", "__________")
                        wr.WriteEndElement()

                        wr.WriteStartElement("Line")
                        makeALineProperty(wr, receiptFontSize, xBoldStyle, fontColor, xfontName, indented)
                        textThreeFieldXml(wr, "", " ", "")
                        wr.WriteEndElement()

                        wr.WriteStartElement("Line")
                        makeALineProperty(wr, receiptFontSize, xBoldStyle, fontColor, xfontName, indented)
                        textThreeFieldXml(wr, "Final Grand Total", "", "__________")
                        wr.WriteEndElement()

                        wr.WriteStartElement("Line")
                        makeALineProperty(wr, receiptFontSize, xBoldStyle, fontColor, xfontName, indented)
                        textThreeFieldXml(wr, "", " ", "")
                        wr.WriteEndElement()
                    End If
                End If
            End If

            ' Gift add-value, redeem and balance transactions print vAmountBalance after a spacer.
            ' For a balance inquiry this is the only amount on the receipt.
            If tranTypeGiftAddValue = .vTransactionType Or tranTypeGiftRedeem = .vTransactionType Or tranTypeGiftBalance = .vTransactionType Then
                wr.WriteStartElement("Line")
                makeALineProperty(wr, receiptFontSize, xBoldStyle, fontColor, xfontName, indented)
                textThreeFieldXml(wr, "", " ", "")
                wr.WriteEndElement()
                wr.WriteStartElement("Line")
                makeALineProperty(wr, receiptFontSize, xBoldStyle, fontColor, xfontName, indented)
                textThreeFieldXml(wr, "Balance", "", posCommonApi.Format(.vAmountBalance, "0.00"))
                wr.WriteEndElement()
            End If

            If .vPaymentType <> "" Then
                wr.WriteStartElement("Line")
                makeALineProperty(wr, receiptFontSize, xBoldStyle, fontColor, xfontName, indented)
                ' Converts the stored payment type with getPaymentTypeName, passing 0 as its
                ' second argument.
                textThreeFieldXml(wr, "Payment Type", "", getPaymentTypeName(.vPaymentType, 0))
                wr.WriteEndElement()
            End If

            ' The three agreement rows are printed on both copies, before the signature area.
            wr.WriteStartElement("Line")
            makeALineProperty(wr, receiptFontSize, xBoldStyle, fontColor, xfontName, indented)
            textThreeFieldXml(wr, "", "I AGREE TO PAY ABOVE", "")
            wr.WriteEndElement()
            wr.WriteStartElement("Line")
            makeALineProperty(wr, receiptFontSize, xBoldStyle, fontColor, xfontName, indented)
            textThreeFieldXml(wr, "", "TOTAL AMOUNT ACCORDING", "")
            wr.WriteEndElement()
            wr.WriteStartElement("Line")
            makeALineProperty(wr, receiptFontSize, xBoldStyle, fontColor, xfontName, indented)
            textThreeFieldXml(wr, "", "TO CARD ISSUER AGREEMENT", "")
            wr.WriteEndElement()

            ' Both fields are built as XML fragments by updateAndAddFieldForXml and passed as the
            ' left and middle fields of the image row. The left fragment carries the
            ' printImageForPathFile tag that getFilePathForPrinting reads.
            Dim signatureImageField As String = ""
            Dim signatureSizeField As String = ""

            ' Merchant-copy order: signature image if captured, spacer, X line, SIGNATURE, spacer,
            ' optional note, THANK YOU, MERCHANT COPY.
            If initIsStoreCopy = True Then
                ' vSignature is only tested for being non-empty; the image itself is written from
                ' vSignatureESCPOSData.
                If initCreditCardTran.vSignature <> "" Then

                    ' signatureType is read from the transaction XML, converted with Val and
                    ' rounded to 2 places. The values 2 and 3 write the image. Any other value
                    ' falls back to vCreditCardMethod, where 0 and 4 write it and any other method
                    ' writes no image.
                    If posCommonApi.myMathRound(posCommonApi.Val(posCommonApi.getSingleTagXml(.vXmlTran, "signatureType")), 2) = 2 Then
                        ' The bytes are saved in strTempPath under a file named by the
                        ' transaction's vID, replacing any earlier file of that name. If saving
                        ' fails the path is "", and the tag carries an empty path.
                        posCommonApi.updateAndAddFieldForXml(signatureImageField, "printImageForPathFile", getFilePathAfterSaveContentByByte(strTempPath, initCreditCardTran.vID, initCreditCardTran.vSignatureESCPOSData), True)
                        ' Every branch uses the same size and typeData values.
                        posCommonApi.updateAndAddFieldForXml(signatureSizeField, "width", 205, True)
                        posCommonApi.updateAndAddFieldForXml(signatureSizeField, "height", 83, True)
                        posCommonApi.updateAndAddFieldForXml(signatureSizeField, "typeData", 1, True)

                        wr.WriteStartElement("Line")
                        makeALineProperty(wr, receiptFontSize, xBoldStyle, fontColor, xfontName, indented)
                        textThreeFieldXml(wr, signatureImageField, signatureSizeField, "")
                        wr.WriteEndElement()
                    ElseIf posCommonApi.myMathRound(posCommonApi.Val(posCommonApi.getSingleTagXml(.vXmlTran, "signatureType")), 2) = 3 Then
                        posCommonApi.updateAndAddFieldForXml(signatureImageField, "printImageForPathFile", getFilePathAfterSaveContentByByte(strTempPath, initCreditCardTran.vID, initCreditCardTran.vSignatureESCPOSData), True)
                        posCommonApi.updateAndAddFieldForXml(signatureSizeField, "width", 205, True)
                        posCommonApi.updateAndAddFieldForXml(signatureSizeField, "height", 83, True)
                        posCommonApi.updateAndAddFieldForXml(signatureSizeField, "typeData", 1, True)

                        wr.WriteStartElement("Line")
                        makeALineProperty(wr, receiptFontSize, xBoldStyle, fontColor, xfontName, indented)
                        textThreeFieldXml(wr, signatureImageField, signatureSizeField, "")
                        wr.WriteEndElement()
                    Else
                        ' Reached only when signatureType is neither 2 nor 3.
                        If restaurant.vCreditCardMethod = 0 Then
                            posCommonApi.updateAndAddFieldForXml(signatureImageField, "printImageForPathFile", getFilePathAfterSaveContentByByte(strTempPath, initCreditCardTran.vID, initCreditCardTran.vSignatureESCPOSData), True)
                            posCommonApi.updateAndAddFieldForXml(signatureSizeField, "width", 205, True)
                            posCommonApi.updateAndAddFieldForXml(signatureSizeField, "height", 83, True)
                            posCommonApi.updateAndAddFieldForXml(signatureSizeField, "typeData", 1, True)

                            wr.WriteStartElement("Line")
                            makeALineProperty(wr, receiptFontSize, xBoldStyle, fontColor, xfontName, indented)
                            textThreeFieldXml(wr, signatureImageField, signatureSizeField, "")
                            wr.WriteEndElement()
                        ElseIf restaurant.vCreditCardMethod = 4 Then
                            posCommonApi.updateAndAddFieldForXml(signatureImageField, "printImageForPathFile", getFilePathAfterSaveContentByByte(strTempPath, initCreditCardTran.vID, initCreditCardTran.vSignatureESCPOSData), True)
                            posCommonApi.updateAndAddFieldForXml(signatureSizeField, "width", 205, True)
                            posCommonApi.updateAndAddFieldForXml(signatureSizeField, "height", 83, True)
                            posCommonApi.updateAndAddFieldForXml(signatureSizeField, "typeData", 1, True)

                            wr.WriteStartElement("Line")
                            makeALineProperty(wr, receiptFontSize, xBoldStyle, fontColor, xfontName, indented)
                            textThreeFieldXml(wr, signatureImageField, signatureSizeField, "")
                            wr.WriteEndElement()
                        End If
                    End If

                    ' This spacer is written even when no image row was produced, so the X line
                    ' always has a gap above it.
                    wr.WriteStartElement("Line")
                    makeALineProperty(wr, receiptFontSize, xBoldStyle, fontColor, xfontName, indented)
                    textThreeFieldXml(wr, "", " ", "")
                    wr.WriteEndElement()
                Else
                    ' No captured signature: a spacer stands in for the image so the X line keeps
                    ' its gap.
                    wr.WriteStartElement("Line")
                    makeALineProperty(wr, receiptFontSize, xBoldStyle, fontColor, xfontName, indented)
                    textThreeFieldXml(wr, "", " ", "")
                    wr.WriteEndElement()
                End If

                ' The merchant copy always has an X line and the SIGNATURE label, whether or not a
                ' signature was captured.
                wr.WriteStartElement("Line")
                makeALineProperty(wr, receiptFontSize, xBoldStyle, fontColor, xfontName, indented)
                textThreeFieldXml(wr, "", "X_______________________", "")
                wr.WriteEndElement()
                wr.WriteStartElement("Line")
                makeALineProperty(wr, receiptFontSize, xBoldStyle, fontColor, xfontName, indented)
                textThreeFieldXml(wr, "", "SIGNATURE", "")
                wr.WriteEndElement()
                wr.WriteStartElement("Line")
                makeALineProperty(wr, receiptFontSize, xBoldStyle, fontColor, xfontName, indented)
                textThreeFieldXml(wr, "", " ", "")
                wr.WriteEndElement()

                ' On the merchant copy the note follows the signature area; on the customer copy
                ' it comes before it.
                If restaurant.vCreditCardNoteOnReceipt <> "" Then
                    wr.WriteStartElement("Line")
                    makeALineProperty(wr, receiptFontSize, xBoldStyle, fontColor, xfontName, indented)
                    textThreeFieldXml(wr, restaurant.vCreditCardNoteOnReceipt, "", "")
                    wr.WriteEndElement()
                End If

                wr.WriteStartElement("Line")
                makeALineProperty(wr, receiptFontSize, xBoldStyle, fontColor, xfontName, indented)
                textThreeFieldXml(wr, "", "THANK YOU", "")
                wr.WriteEndElement()
                wr.WriteStartElement("Line")
                makeALineProperty(wr, receiptFontSize, xBoldStyle, fontColor, xfontName, indented)
                textThreeFieldXml(wr, "", "MERCHANT COPY", "")
                wr.WriteEndElement()
            Else
                ' Customer-copy order: spacer, optional note, signature block only if captured,
                ' THANK YOU, CUSTOMER COPY.
                wr.WriteStartElement("Line")
                makeALineProperty(wr, receiptFontSize, xBoldStyle, fontColor, xfontName, indented)
                textThreeFieldXml(wr, "", " ", "")
                wr.WriteEndElement()

                If restaurant.vCreditCardNoteOnReceipt <> "" Then
                    wr.WriteStartElement("Line")
                    makeALineProperty(wr, receiptFontSize, xBoldStyle, fontColor, xfontName, indented)
                    textThreeFieldXml(wr, restaurant.vCreditCardNoteOnReceipt, "", "")
                    wr.WriteEndElement()
                End If

                ' The signature image goes through the same signatureType and vCreditCardMethod
                ' checks as on the merchant copy.
                If initCreditCardTran.vSignature <> "" Then
                    If posCommonApi.myMathRound(posCommonApi.Val(posCommonApi.getSingleTagXml(.vXmlTran, "signatureType")), 2) = 2 Then
                        posCommonApi.updateAndAddFieldForXml(signatureImageField, "printImageForPathFile", getFilePathAfterSaveContentByByte(strTempPath, initCreditCardTran.vID, initCreditCardTran.vSignatureESCPOSData), True)
                        posCommonApi.updateAndAddFieldForXml(signatureSizeField, "width", 205, True)
                        posCommonApi.updateAndAddFieldForXml(signatureSizeField, "height", 83, True)
                        posCommonApi.updateAndAddFieldForXml(signatureSizeField, "typeData", 1, True)

                        wr.WriteStartElement("Line")
                        makeALineProperty(wr, receiptFontSize, xBoldStyle, fontColor, xfontName, indented)
                        textThreeFieldXml(wr, signatureImageField, signatureSizeField, "")
                        wr.WriteEndElement()
                    ElseIf posCommonApi.myMathRound(posCommonApi.Val(posCommonApi.getSingleTagXml(.vXmlTran, "signatureType")), 2) = 3 Then
                        posCommonApi.updateAndAddFieldForXml(signatureImageField, "printImageForPathFile", getFilePathAfterSaveContentByByte(strTempPath, initCreditCardTran.vID, initCreditCardTran.vSignatureESCPOSData), True)
                        posCommonApi.updateAndAddFieldForXml(signatureSizeField, "width", 205, True)
                        posCommonApi.updateAndAddFieldForXml(signatureSizeField, "height", 83, True)
                        posCommonApi.updateAndAddFieldForXml(signatureSizeField, "typeData", 1, True)

                        wr.WriteStartElement("Line")
                        makeALineProperty(wr, receiptFontSize, xBoldStyle, fontColor, xfontName, indented)
                        textThreeFieldXml(wr, signatureImageField, signatureSizeField, "")
                        wr.WriteEndElement()
                    Else
                        If restaurant.vCreditCardMethod = 0 Then
                            posCommonApi.updateAndAddFieldForXml(signatureImageField, "printImageForPathFile", getFilePathAfterSaveContentByByte(strTempPath, initCreditCardTran.vID, initCreditCardTran.vSignatureESCPOSData), True)
                            posCommonApi.updateAndAddFieldForXml(signatureSizeField, "width", 205, True)
                            posCommonApi.updateAndAddFieldForXml(signatureSizeField, "height", 83, True)
                            posCommonApi.updateAndAddFieldForXml(signatureSizeField, "typeData", 1, True)

                            wr.WriteStartElement("Line")
                            makeALineProperty(wr, receiptFontSize, xBoldStyle, fontColor, xfontName, indented)
                            textThreeFieldXml(wr, signatureImageField, signatureSizeField, "")
                            wr.WriteEndElement()
                        ElseIf restaurant.vCreditCardMethod = 4 Then
                            posCommonApi.updateAndAddFieldForXml(signatureImageField, "printImageForPathFile", getFilePathAfterSaveContentByByte(strTempPath, initCreditCardTran.vID, initCreditCardTran.vSignatureESCPOSData), True)
                            posCommonApi.updateAndAddFieldForXml(signatureSizeField, "width", 205, True)
                            posCommonApi.updateAndAddFieldForXml(signatureSizeField, "height", 83, True)
                            posCommonApi.updateAndAddFieldForXml(signatureSizeField, "typeData", 1, True)

                            wr.WriteStartElement("Line")
                            makeALineProperty(wr, receiptFontSize, xBoldStyle, fontColor, xfontName, indented)
                            textThreeFieldXml(wr, signatureImageField, signatureSizeField, "")
                            wr.WriteEndElement()
                        End If
                    End If

                    wr.WriteStartElement("Line")
                    makeALineProperty(wr, receiptFontSize, xBoldStyle, fontColor, xfontName, indented)
                    ' Unlike the merchant copy, the X line and SIGNATURE appear here only inside
                    ' the captured-signature branch.
                    textThreeFieldXml(wr, "", "X_______________________", "")
                    wr.WriteEndElement()
                    wr.WriteStartElement("Line")
                    makeALineProperty(wr, receiptFontSize, xBoldStyle, fontColor, xfontName, indented)
                    textThreeFieldXml(wr, "", "SIGNATURE", "")
                    wr.WriteEndElement()

                End If
                wr.WriteStartElement("Line")
                makeALineProperty(wr, receiptFontSize, xBoldStyle, fontColor, xfontName, indented)
                textThreeFieldXml(wr, "", "THANK YOU", "")
                wr.WriteEndElement()
                wr.WriteStartElement("Line")
                makeALineProperty(wr, receiptFontSize, xBoldStyle, fontColor, xfontName, indented)
                textThreeFieldXml(wr, "", "CUSTOMER COPY", "")
                wr.WriteEndElement()
            End If

            ' The sequence row prints at size 14 on both copies unless the setting hides it.
            If Not (restaurant.vDoNotPrintCCSeqNo) Then
                wr.WriteStartElement("Line")
                makeALineProperty(wr, 14, xBoldStyle, fontColor, xfontName, indented)
                textThreeFieldXml(wr, "", "Credit Card Seq#" + CStr(.vCreditSeq), "")
                wr.WriteEndElement()
            End If

            ' Version 3 prints its list after the copy label. It does so regardless of the tip
            ' amount, the no-tip setting or the transaction type, because this check sits outside
            ' the amount section.
            If restaurant.vIntTipSuggetionPrintingVersion = 3 Then

                ' Suggestions are based on the pre-tip amount; each row prints at 12 plus
                ' subtotalFontSize, so an offset of 2 gives 14.
                strTipSuggetList = getTipSugguestionLine(.vAmountTotal - .vAmountTip, 0, "")
                If strTipSuggetList.Count > 0 Then
                    For i As Integer = 0 To strTipSuggetList.Count - 1
                        wr.WriteStartElement("Line")
                        makeALineProperty(wr, 12 + subtotalFontSize, xBoldStyle, fontColor, xfontName, indented)
                        textThreeFieldXml(wr, "", strTipSuggetList.Item(i), "")
                        wr.WriteEndElement()
                    Next
                End If

            End If

            ' The chip-data rows below print 2 smaller than the base size, so 13 becomes 11.
            Dim controlISpace As Integer = 2

            ' Each of these rows is printed only when its field is non-empty, as label and value
            ' joined in the left field.
            If .vResultCode <> "" Then
                wr.WriteStartElement("Line")
                makeALineProperty(wr, receiptFontSize - controlISpace, xBoldStyle, fontColor, xfontName, indented)
                textThreeFieldXml(wr, "Result Code:" + .vResultCode, "", "")
                wr.WriteEndElement()
            End If

            ' Host Code is printed only when a TC value is also present.
            If .vHostCode <> "" AndAlso .vTC <> "" Then
                wr.WriteStartElement("Line")
                makeALineProperty(wr, receiptFontSize - controlISpace, xBoldStyle, fontColor, xfontName, indented)
                textThreeFieldXml(wr, "Host Code:" + .vHostCode, "", "")
                wr.WriteEndElement()
            End If

            If .vTC <> "" Then
                wr.WriteStartElement("Line")
                makeALineProperty(wr, receiptFontSize - controlISpace, xBoldStyle, fontColor, xfontName, indented)
                textThreeFieldXml(wr, "TC:" + .vTC, "", "")
                wr.WriteEndElement()
            End If

            If .vAID <> "" Then
                wr.WriteStartElement("Line")
                makeALineProperty(wr, receiptFontSize - controlISpace, xBoldStyle, fontColor, xfontName, indented)
                textThreeFieldXml(wr, "AID:" + .vAID, "", "")
                wr.WriteEndElement()
            End If

            If .vTVR <> "" Then
                wr.WriteStartElement("Line")
                makeALineProperty(wr, receiptFontSize - controlISpace, xBoldStyle, fontColor, xfontName, indented)
                textThreeFieldXml(wr, "TVR:" + .vTVR, "", "")
                wr.WriteEndElement()
            End If

            If .vIAD <> "" Then
                wr.WriteStartElement("Line")
                makeALineProperty(wr, receiptFontSize - controlISpace, xBoldStyle, fontColor, xfontName, indented)
                textThreeFieldXml(wr, "IAD:" + .vIAD, "", "")
                wr.WriteEndElement()
            End If

            If .vTSI <> "" Then
                wr.WriteStartElement("Line")
                makeALineProperty(wr, receiptFontSize - controlISpace, xBoldStyle, fontColor, xfontName, indented)
                textThreeFieldXml(wr, "TSI:" + .vTSI, "", "")
                wr.WriteEndElement()
            End If

            If .vARC <> "" Then
                wr.WriteStartElement("Line")
                makeALineProperty(wr, receiptFontSize - controlISpace, xBoldStyle, fontColor, xfontName, indented)
                textThreeFieldXml(wr, "ARC:" + .vARC, "", "")
                wr.WriteEndElement()
            End If

            If .vATC <> "" Then
                wr.WriteStartElement("Line")
                makeALineProperty(wr, receiptFontSize - controlISpace, xBoldStyle, fontColor, xfontName, indented)
                textThreeFieldXml(wr, "ATC:" + .vATC, "", "")
                wr.WriteEndElement()
            End If

            If .vCardHolderVerificationMethod <> "" Then
                wr.WriteStartElement("Line")
                makeALineProperty(wr, receiptFontSize - controlISpace, xBoldStyle, fontColor, xfontName, indented)
                textThreeFieldXml(wr, "CVM:" + .vCardHolderVerificationMethod, "", "")
                wr.WriteEndElement()
            End If

        End With

        ' Closes Lines before ending the document; WriteEndDocument would also close any element
        ' still open.
        wr.WriteEndElement() 'Lines节点
        wr.WriteEndDocument()  'xml文档结束
        ' Flush pushes the buffered XML into the memory stream; without it the read below could
        ' miss the end of the document.
        wr.Flush()


        ' StreamReader detects the UTF-8 byte order mark that the writer emits and leaves it out
        ' of the returned text.
        Dim sr As New IO.StreamReader(myMemoryStream)
        ' After writing, the stream position is at its end, so without this seek ReadToEnd would
        ' return an empty string.
        myMemoryStream.Seek(0, IO.SeekOrigin.Begin) '最后将读取指针移回开始
        getXmlFile = sr.ReadToEnd()
        Return getXmlFile
    End Function

    ''' <summary>
    ''' Saves the bytes to a file named initFileName in the folder initPath and returns that file's
    ''' path, or "" when nothing could be saved.
    ''' </summary>
    Public Shared Function getFilePathAfterSaveContentByByte(ByVal initPath As String, ByVal initFileName As String, ByVal initContent() As Byte) As String
        ' Any failure, such as a missing folder, denied access or null content, is caught here and
        ' turned into "". An existing file with the same name is overwritten.
        Try
            Dim myFilePath As String = System.IO.Path.Combine(initPath, initFileName)
            System.IO.File.WriteAllBytes(myFilePath, initContent)
            Return myFilePath
        Catch ex As Exception
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Unlike the save method, this one catches nothing: a missing or unreadable file throws to the
    ''' caller.
    ''' </summary>
    Public Shared Function getContentFromFileByByte(ByVal initFilePath As String) As Byte()
        Return System.IO.File.ReadAllBytes(initFilePath)
    End Function

    ''' <summary>
    ''' The file path that a print line carries in its printImageForPathFile tag.
    ''' </summary>
    Public Shared Function getFilePathForPrinting(ByVal initText As String) As String
        ' For a row built with a signature image, this returns the saved file path; for text
        ' without the tag, it returns whatever getSingleTagXml gives for a missing tag.
        Return posCommonApi.getSingleTagXml(initText, "printImageForPathFile")
    End Function

    ''' <summary>
    ''' Reads the quantity price list kept as XML (xmlSpecialPrice); an empty or unreadable text
    ''' gives an empty list.
    ''' </summary>
    Public Shared Function getListQtyPriceForProduct(ByVal initXml As String) As List(Of qtyPriceForProduct)
        Dim myResult As List(Of qtyPriceForProduct) = Nothing
        ' An empty string skips deserializing altogether.
        If initXml <> "" Then myResult = posCommonApi.deSerializeAnObject(initXml, New List(Of qtyPriceForProduct))
        ' A Nothing result from deserializing is replaced by a new list, so callers always get a
        ' list they can iterate.
        If myResult Is Nothing Then myResult = New List(Of qtyPriceForProduct)
        Return myResult
    End Function
End Class

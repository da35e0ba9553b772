' Shared helpers for order entry and receipt printing. They filter cooking-style sub-dishes by
' food type, decide whether entry returns to the dish after an accessory, re-price an order when
' its order type changes, read a delivery fee out of a comment, and build printable XML for reward
' transactions, reservations and cash drawer counts. The three XML builders produce the same
' shape: a "Lines" root holding "Line" elements. Each line gets font properties from
' makeALineProperty and then three text fields from textThreeFieldXml, in that order. The output
' is written to a MemoryStream and read back as a string, and the builders share only the
' restaurant settings in defineVariable.restaurant.
Imports System.IO
Imports System.Xml

Partial Public Class takeOrderFunction
    ''' <summary>
    ''' Returns the non-inactive entries of menuCookingStyle whose food type ID equals the given
    ''' one, and yields an empty list when nothing matches. When initIsUseCookingStyleAction is
    ''' True, an entry must also pass isAllowToAddCookingStyleActionList for its XML data and the
    ''' given action. The filtered list is then passed through sortMenuItem.
    ''' </summary>
    Public Shared Function getCookingStyleByFoodType(ByVal initCookingStyleFoodTypeID As String, ByVal initIsUseCookingStyleAction As Boolean, ByVal initCookingStyleAction As cookingStyle) As List(Of Object)
        Dim aryMenuCookingStyle As New List(Of Object)

        For Each msd As menuSubDish In menuCookingStyle
            If msd.vFoodTypeID = initCookingStyleFoodTypeID Then
                'order by action
                If initIsUseCookingStyleAction Then
                    'check action
                    If isAllowToAddCookingStyleActionList(msd.vXmlData, initCookingStyleAction) Then
                        'check in active
                        If Not msd.vInActive Then
                            aryMenuCookingStyle.Add(msd)
                        End If
                    End If
                Else
                    'check in active
                    If Not msd.vInActive Then
                        aryMenuCookingStyle.Add(msd)
                    End If
                End If
            End If
        Next

        'sort menu sub dish
        Try
            ' Any exception from sorting is swallowed, and the list is returned unsorted in the
            ' order the entries appear in menuCookingStyle.
            aryMenuCookingStyle = sortMenuItem(aryMenuCookingStyle)
        Catch ex As Exception

        End Try

        Return aryMenuCookingStyle
    End Function
    ''' <summary>
    ''' Returns True when the next accessory will fill the dish's accessory allowance, so entry
    ''' should go back to the dish. The default allowance is vNumberOfAccessory times quantity; for
    ''' example 2 per dish with quantity 3 gives 6, so 5 existing accessories give 5+1&gt;=6, True,
    ''' while 4 give False.
    ''' </summary>
    Public Shared Function isGoBackToDish(ByVal initOrderDish As orderDish) As Boolean
        Dim result As Boolean
        Dim m As menuDish
        m = getMenuDishByID(initOrderDish.vItemID)
        ' A negative vNumberOfAccessory makes this product negative (for example -1 * 2 = -2), so
        ' the comparison below is True unless a size-specific count replaces it.
        Dim maxNumAccessory As Integer = m.vNumberOfAccessory * initOrderDish.vQuantity
        'check if this dish setup number of free accessory for size
        Dim numSubDishBySize As Integer = getNumOfSubDishBySizeForMenuDish(m.vXmlDish, initOrderDish.vSize, 0) '0 = free, 1 = paid
        ' -1 from the size lookup means no free-accessory count is set for this size; any other
        ' value replaces the quantity-based allowance outright, without multiplying by quantity.
        If numSubDishBySize <> -1 Then
            maxNumAccessory = numSubDishBySize
        End If
        'check do not go back dish even auto with
        If initOrderDish.getAccessoryCount + 1 >= maxNumAccessory Then
            result = True
        Else
            result = False
        End If
        'check restaurant config
        If defineVariable.restaurant.vDoNotGoBackDishEvenAutoWith = True And m.vNumberOfAccessory < 0 Then
            result = False
        End If

        Return result

    End Function
    ''' <summary>
    ''' Switches an order to a new order type in place while keeping its dishes, then refreshes
    ''' settings, tax, packing-receipt printing and prices that depend on the type.
    ''' </summary>
    Public Shared Function changeOrderType(ByVal initOrder As order, ByVal initOrderType As String) As Boolean
        'change the order type on order , keep all order transaction
        Dim result As Boolean
        Dim md As New menuDish
        Dim msd As New menuSubDish

        ' The type is set first because the order-setting rebuild, the tax lookup and the packing
        ' check below all read the order's current type.
        initOrder.vOrderType = initOrderType
        'set order setting by order type
        initOrder = rebuildOrderSetting(initOrder)
        'set tax base on order type
        initOrder.vTaxRate = getRstTax(initOrder.vOrderType)
        'set print packing
        initOrder.vPrintNumTakeout = getIsNeedPrintPackingReceipt(initOrder)

        'recalculate price by type
        For Each od As orderDish In initOrder.vDish
            'calculate order dish by type
            md = getMenuDishByID(od.vItemID)
            ' An empty item ID from the lookup means the dish was not found in the menu, and its
            ' price is left as it was.
            If md.vItemID <> "" Then
                'check if this item is auto price
                If md.vIsOpenPrice = False And md.vIsUseAdvancePrice = True Then
                    ' Line price is quantity times the unit price for the merged size and the new
                    ' order type, rounded to 2 places; for example quantity 2 at 5.25 gives 10.50.
                    ' Open-price items and items without advance pricing keep their entered price.
                    od.vPrice = myMathRound(od.vQuantity * getMenuDishPrice(md, od.getMergeSizeUseForPrice, initOrder.vOrderType), 2)

                End If
            End If
            'calculate order sub dish by type
            For Each osd As orderSubDish In od.vSubDish
                ' Sub-dishes are looked up by both ID and type, so the same ID under a different
                ' type is a different menu item.
                msd = getMenuSubDishByID(osd.vItemID, osd.vType)
                If msd.vItemID <> "" Then
                    'check if this item is auto price and size = -1
                    If msd.vIsUseAdvancePrice = True AndAlso osd.vSize = -1 Then
                        ' Sub-dish pricing uses the parent dish's merged size rather than a size
                        ' of its own.
                        osd.vPrice = myMathRound(osd.vQuantity * getMenuSubItemPrice(msd, od.getMergeSizeUseForPrice, initOrder.vOrderType, -1), 2)
                    End If
                End If
            Next
        Next

        Return result

    End Function

    ''' <summary>
    ''' Reads the deliveryFee tag from the order comment and converts it with Val, which takes the
    ''' leading numeric part. For example "12.50abc" gives 12.5, "1,000" gives 1 because the comma
    ''' stops the scan, and empty or non-numeric text gives 0.
    ''' </summary>
    Public Shared Function getDeliveryFee(ByVal initComment As String) As Double
        Dim result As Double = 0
        Try
            result = Val(getSingleTagXml(initComment, "deliveryFee"))
        Catch ex As Exception
            ' A failure in the tag lookup also yields 0, so callers never see an exception from
            ' this method.
            result = 0
        End Try
        Return result
    End Function

    ''' <summary>
    ''' Builds the reward slip XML. It prints the time and reward ID, then a separator, then the
    ''' transaction's remark, type and points. After another separator come the previous and current
    ''' point balances, and optionally the currency value of the current points.
    ''' </summary>
    Public Shared Function buildRewardXml(ByVal initRewardTran As rewardTran, ByVal initReward As reward) As String
        'declare varialbe
        Dim vINIFontSize As Integer = 10

        Dim vINIFontStyle As defineVariable.FontStyle = defineVariable.FontStyle.Regular
        Dim vINIFontName As String = defineVariable.restaurant.vFontNameForPrinting
        Dim vINIPositionLeft As Integer = 10
        ' The integer 10 is converted implicitly, so the font color written out is the string
        ' "10".
        Dim vINIFontColor As String = 10

        Dim oStream As New System.IO.MemoryStream()
        Dim oSetting As New System.Xml.XmlWriterSettings
        oSetting.Encoding = System.Text.Encoding.UTF8
        oSetting.Indent = True
        ' Child elements are indented by 10 spaces per nesting level.
        oSetting.IndentChars = strDup(10, " ")
        ' The writer encodes UTF-8 into the memory stream; the StreamReader at the end detects the
        ' byte-order mark, so the returned string starts at the XML declaration.
        Dim xmlTextWriter As XmlWriter = XmlWriter.Create(oStream, oSetting)
        ' Passing True writes standalone="yes" in the XML declaration.
        xmlTextWriter.WriteStartDocument(True)
        xmlTextWriter.WriteStartElement("Lines")

        With initReward
            xmlTextWriter.WriteStartElement("Line")
            ' Every line writes its font properties first and its three text fields second; all
            ' lines in this slip use the same font settings.
            makeALineProperty(xmlTextWriter, vINIFontSize, vINIFontStyle, vINIFontColor, vINIFontName, vINIPositionLeft)
            ' Date.Now is concatenated using the current culture's date and time format.
            textThreeFieldXml(xmlTextWriter, "", "Print At: " & Date.Now, "")
            xmlTextWriter.WriteEndElement()
            'print Reward id

            xmlTextWriter.WriteStartElement("Line")
            makeALineProperty(xmlTextWriter, vINIFontSize, vINIFontStyle, vINIFontColor, vINIFontName, vINIPositionLeft)
            textThreeFieldXml(xmlTextWriter, "", "Reward ID: " & .vRewardID, "")
            xmlTextWriter.WriteEndElement()

            xmlTextWriter.WriteStartElement("Line")
            makeALineProperty(xmlTextWriter, vINIFontSize, vINIFontStyle, vINIFontColor, vINIFontName, vINIPositionLeft)
            ' An 80-character run of "=" in the center field serves as a separator line.
            textThreeFieldXml(xmlTextWriter, "", strDup(80, "="), "")
            xmlTextWriter.WriteEndElement()
        End With

        'print transaction data
        With initRewardTran
            xmlTextWriter.WriteStartElement("Line")
            makeALineProperty(xmlTextWriter, vINIFontSize, vINIFontStyle, vINIFontColor, vINIFontName, vINIPositionLeft)
            ' An empty remark still produces a line, because textThreeFieldXml writes the literal
            ' text "null" for empty fields.
            textThreeFieldXml(xmlTextWriter, "Remark: ", "", .vRemark)
            xmlTextWriter.WriteEndElement()

            xmlTextWriter.WriteStartElement("Line")
            makeALineProperty(xmlTextWriter, vINIFontSize, vINIFontStyle, vINIFontColor, vINIFontName, vINIPositionLeft)
            textThreeFieldXml(xmlTextWriter, "Transaction Type", "", .vTranAction)
            xmlTextWriter.WriteEndElement()

            xmlTextWriter.WriteStartElement("Line")
            makeALineProperty(xmlTextWriter, vINIFontSize, vINIFontStyle, vINIFontColor, vINIFontName, vINIPositionLeft)
            textThreeFieldXml(xmlTextWriter, "Points", "", .vPoint)
            xmlTextWriter.WriteEndElement()

        End With

        With initReward
            xmlTextWriter.WriteStartElement("Line")
            makeALineProperty(xmlTextWriter, vINIFontSize, vINIFontStyle, vINIFontColor, vINIFontName, vINIPositionLeft)
            textThreeFieldXml(xmlTextWriter, "", strDup(80, "="), "")
            xmlTextWriter.WriteEndElement()

            xmlTextWriter.WriteStartElement("Line")
            makeALineProperty(xmlTextWriter, vINIFontSize, vINIFontStyle, vINIFontColor, vINIFontName, vINIPositionLeft)
            textThreeFieldXml(xmlTextWriter, "Previous Points: ", "", .vPreviousPoint)
            xmlTextWriter.WriteEndElement()

            xmlTextWriter.WriteStartElement("Line")
            makeALineProperty(xmlTextWriter, vINIFontSize, vINIFontStyle, vINIFontColor, vINIFontName, vINIPositionLeft)
            textThreeFieldXml(xmlTextWriter, "Current Points: ", "", .vCurrentPoint)
            xmlTextWriter.WriteEndElement()

            ' The amount line appears only when the restaurant setting is on; the point value is
            ' converted by getCouponAmountFromRewardPoint and formatted with FormatCurrency in the
            ' current culture.
            If defineVariable.restaurant.vIsPrintRewardPointCostValueOnReceipt = True Then
                xmlTextWriter.WriteStartElement("Line")
                makeALineProperty(xmlTextWriter, vINIFontSize, vINIFontStyle, vINIFontColor, vINIFontName, vINIPositionLeft)
                textThreeFieldXml(xmlTextWriter, "Current Amount: ", "", FormatCurrency(getCouponAmountFromRewardPoint(.vCurrentPoint)))
                xmlTextWriter.WriteEndElement()
            End If

        End With

        'end tag items
        xmlTextWriter.WriteEndElement()

        'end document
        xmlTextWriter.WriteEndDocument()

        'flush
        xmlTextWriter.Flush()


        ' The flush above must happen before reading, because the writer buffers its output and
        ' the stream would otherwise be incomplete.
        Dim oStreamReader As New StreamReader(oStream)
        ' Writing leaves the stream position at the end, so without this seek ReadToEnd would
        ' return an empty string.
        oStream.Seek(0, SeekOrigin.Begin)
        Return oStreamReader.ReadToEnd
    End Function


    ''' <summary>
    ''' Writes the five property elements FontSize, FontStyle, FontColor, FontName and Indented, in
    ''' that fixed order, inside the currently open Line element. Callers pass integers and a
    ''' font-style value, which are converted to strings at the call, and the left-position value is
    ''' written as Indented.
    ''' </summary>
    Public Shared Sub makeALineProperty(ByVal xml_text_writer As XmlWriter, ByVal initFontSize As String, ByVal initFontStyle As String, ByVal initFontColor As String, ByVal initFontName As String, ByVal initIndented As String)
        'font size
        xml_text_writer.WriteStartElement("FontSize")
        xml_text_writer.WriteString(initFontSize)
        xml_text_writer.WriteEndElement()

        'font Style
        xml_text_writer.WriteStartElement("FontStyle")
        xml_text_writer.WriteString(initFontStyle)
        xml_text_writer.WriteEndElement()

        'font Color
        xml_text_writer.WriteStartElement("FontColor")
        xml_text_writer.WriteString(initFontColor)
        xml_text_writer.WriteEndElement()

        'font Name
        xml_text_writer.WriteStartElement("FontName")
        xml_text_writer.WriteString(initFontName)
        xml_text_writer.WriteEndElement()

        'Position Left
        'Indented
        xml_text_writer.WriteStartElement("Indented")
        xml_text_writer.WriteString(initIndented)
        xml_text_writer.WriteEndElement()

    End Sub
    ''' <summary>
    ''' Writes LeftFieldText, CenterFieldText and RightFieldText, always all three and in that
    ''' order, so every Line carries the same structure. Empty text is replaced by the literal
    ''' "null", and in Visual Basic a Nothing string also equals "", so it becomes "null" as well.
    ''' </summary>
    Public Shared Sub textThreeFieldXml(ByVal xml_text_writer As XmlWriter, ByVal leftField As String, ByVal centerField As String, ByVal rightField As String)
        If leftField = "" Then
            leftField = "null"
        End If
        If centerField = "" Then
            centerField = "null"
        End If
        If rightField = "" Then
            rightField = "null"
        End If
        xml_text_writer.WriteStartElement("LeftFieldText")
        xml_text_writer.WriteString(leftField)
        xml_text_writer.WriteEndElement()

        xml_text_writer.WriteStartElement("CenterFieldText")
        xml_text_writer.WriteString(centerField)
        xml_text_writer.WriteEndElement()

        xml_text_writer.WriteStartElement("RightFieldText")
        xml_text_writer.WriteString(rightField)
        xml_text_writer.WriteEndElement()

    End Sub
    ''' <summary>
    ''' Builds a reservation slip XML with the same Lines and Line shape as the reward slip. The
    ''' slip has the print time, a separator, a "Reservation" title, three column-header lines, a
    ''' separator and four data lines for the reservation.
    ''' </summary>
    Public Shared Function buildReservationXml(initReservation As reservation) As String
        'declare varialbe
        Dim vINIFontSize As Integer = 10

        Dim vINIFontStyle As defineVariable.FontStyle = defineVariable.FontStyle.Regular
        Dim vINIFontName As String = defineVariable.restaurant.vFontNameForPrinting
        Dim vINIPositionLeft As Integer = 10
        Dim vINIFontColor As String = 10

        Dim oStream As New System.IO.MemoryStream()
        ' This builder configures XmlTextWriter directly with indented formatting of 10 characters
        ' instead of XmlWriterSettings; it still produces UTF-8 with a byte-order mark, which the
        ' StreamReader at the end skips.
        Dim xmlTextWriter As New XmlTextWriter(oStream, System.Text.Encoding.UTF8)
        xmlTextWriter.Formatting = Formatting.Indented
        xmlTextWriter.Indentation = 10
        xmlTextWriter.WriteStartDocument(True)
        xmlTextWriter.WriteStartElement("Lines")

        'each reservation has two time seat time and reserve time we will make 2 ticket different time seat when time to seat, 
        'reservation set to no show after time pass

        'start print
        xmlTextWriter.WriteStartElement("Line")
        makeALineProperty(xmlTextWriter, vINIFontSize, vINIFontStyle, vINIFontColor, vINIFontName, vINIPositionLeft)
        textThreeFieldXml(xmlTextWriter, "", "Print At: " & Date.Now, "")
        xmlTextWriter.WriteEndElement()
        'print start
        xmlTextWriter.WriteStartElement("Line")
        makeALineProperty(xmlTextWriter, vINIFontSize, vINIFontStyle, vINIFontColor, vINIFontName, vINIPositionLeft)
        textThreeFieldXml(xmlTextWriter, "", strDup(80, "="), "")
        xmlTextWriter.WriteEndElement()
        'print reservation header
        xmlTextWriter.WriteStartElement("Line")
        makeALineProperty(xmlTextWriter, vINIFontSize, vINIFontStyle, vINIFontColor, vINIFontName, vINIPositionLeft)
        textThreeFieldXml(xmlTextWriter, "", "Reservation", "")
        xmlTextWriter.WriteEndElement()
        '1
        xmlTextWriter.WriteStartElement("Line")
        makeALineProperty(xmlTextWriter, vINIFontSize, vINIFontStyle, vINIFontColor, vINIFontName, vINIPositionLeft)
        ' The three header rows are labels only, and the four data rows below do not line up with
        ' them one for one.
        textThreeFieldXml(xmlTextWriter, "Seq(status)", "Type", "AssignTime")
        xmlTextWriter.WriteEndElement()
        '2
        xmlTextWriter.WriteStartElement("Line")
        makeALineProperty(xmlTextWriter, vINIFontSize, vINIFontStyle, vINIFontColor, vINIFontName, vINIPositionLeft)
        textThreeFieldXml(xmlTextWriter, "FLName", "Guest No", "Phone No")
        xmlTextWriter.WriteEndElement()
        '3
        xmlTextWriter.WriteStartElement("Line")
        makeALineProperty(xmlTextWriter, vINIFontSize, vINIFontStyle, vINIFontColor, vINIFontName, vINIPositionLeft)
        textThreeFieldXml(xmlTextWriter, "Tables", "", "Remark")
        xmlTextWriter.WriteEndElement()
        '4
        xmlTextWriter.WriteStartElement("Line")
        makeALineProperty(xmlTextWriter, vINIFontSize, vINIFontStyle, vINIFontColor, vINIFontName, vINIPositionLeft)
        textThreeFieldXml(xmlTextWriter, "", strDup(80, "="), "")
        xmlTextWriter.WriteEndElement()
        'print reservation data
        With initReservation
            '1
            xmlTextWriter.WriteStartElement("Line")
            makeALineProperty(xmlTextWriter, vINIFontSize, vINIFontStyle, vINIFontColor, vINIFontName, vINIPositionLeft)
            ' Sequence and status print as one left field; for example sequence 3 with status
            ' "Waiting" becomes "3(Waiting)", and the type goes to the right field.
            textThreeFieldXml(xmlTextWriter, .vSeq & "(" & .vStatus & ")", "", .vType)
            xmlTextWriter.WriteEndElement()
            '2
            xmlTextWriter.WriteStartElement("Line")
            makeALineProperty(xmlTextWriter, vINIFontSize, vINIFontStyle, vINIFontColor, vINIFontName, vINIPositionLeft)
            ' The arrival time gets a row of its own in the center field.
            textThreeFieldXml(xmlTextWriter, "", .vArriveTime, "")
            xmlTextWriter.WriteEndElement()
            '3
            xmlTextWriter.WriteStartElement("Line")
            makeALineProperty(xmlTextWriter, vINIFontSize, vINIFontStyle, vINIFontColor, vINIFontName, vINIPositionLeft)
            ' The name prints as last name, a comma, then first name; even with both names empty
            ' the text is ",", so it is never replaced by "null".
            textThreeFieldXml(xmlTextWriter, .vLastName & "," & .vFirstName, .vGuestNo, .vPhoneNo)
            xmlTextWriter.WriteEndElement()
            '4
            xmlTextWriter.WriteStartElement("Line")
            makeALineProperty(xmlTextWriter, vINIFontSize, vINIFontStyle, vINIFontColor, vINIFontName, vINIPositionLeft)
            textThreeFieldXml(xmlTextWriter, .vTableID, "", .vRemark)
            xmlTextWriter.WriteEndElement()

        End With

        'end tag items
        xmlTextWriter.WriteEndElement()

        'end document
        xmlTextWriter.WriteEndDocument()

        'flush
        xmlTextWriter.Flush()


        Dim oStreamReader As New StreamReader(oStream)
        oStream.Seek(0, SeekOrigin.Begin)
        Return oStreamReader.ReadToEnd
    End Function

    ''' <summary>
    ''' Builds the cash drawer count slip: a title chosen by initType (0 for cash in, 1 for cash
    ''' out), then the terminal, preparer and time. Next come sections listing "Cash", "Check" and
    ''' "OtherCreditCard" entries with a subtotal for each, and finally a grand total of all three.
    ''' </summary>
    Public Shared Function buildCashDrawerCountXml(ByVal initListCashDrawerCount As List(Of cashDrawerMoney), ByVal initType As Integer, ByVal initPrepareName As String, ByVal initCashierName As String, ByVal initTerminalNo As Integer) As String
        'declare varialbe
        'initType = 0 cash in  
        'initType = 1 cash out
        Dim vINIFontSize As Integer = 10
        Dim vINIFontStyle As defineVariable.FontStyle = defineVariable.FontStyle.Regular
        Dim vINIFontName As String = defineVariable.restaurant.vFontNameForPrinting
        Dim vINIPositionLeft As Integer = 10
        Dim vINIFontColor As String = 10

        Dim oStream As New System.IO.MemoryStream()
        Dim xmlTextWriter As New XmlTextWriter(oStream, System.Text.Encoding.UTF8)
        xmlTextWriter.Formatting = Formatting.Indented
        xmlTextWriter.Indentation = 10
        xmlTextWriter.WriteStartDocument(True)
        xmlTextWriter.WriteStartElement("Lines")

        'receipt type
        If initType = 0 Then
            'header line 3
            xmlTextWriter.WriteStartElement("Line")
            makeALineProperty(xmlTextWriter, vINIFontSize, vINIFontStyle, vINIFontColor, vINIFontName, vINIPositionLeft)
            textThreeFieldXml(xmlTextWriter, "", "Cash In Money Count", "")
            xmlTextWriter.WriteEndElement()

        ElseIf initType = 1 Then
            'header line 3
            xmlTextWriter.WriteStartElement("Line")
            makeALineProperty(xmlTextWriter, vINIFontSize, vINIFontStyle, vINIFontColor, vINIFontName, vINIPositionLeft)
            textThreeFieldXml(xmlTextWriter, "", "Cash Out Money Count", "")
            xmlTextWriter.WriteEndElement()
        End If

        xmlTextWriter.WriteStartElement("Line")
        makeALineProperty(xmlTextWriter, vINIFontSize, vINIFontStyle, vINIFontColor, vINIFontName, vINIPositionLeft)
        textThreeFieldXml(xmlTextWriter, "", strDup(80, "="), "")
        xmlTextWriter.WriteEndElement()

        'print terminalID
        xmlTextWriter.WriteStartElement("Line")
        makeALineProperty(xmlTextWriter, vINIFontSize, vINIFontStyle, vINIFontColor, vINIFontName, vINIPositionLeft)
        ' The terminal number is converted implicitly to text for the right field.
        textThreeFieldXml(xmlTextWriter, "Terminal No:", "", initTerminalNo)
        xmlTextWriter.WriteEndElement()

        'print prepare by
        xmlTextWriter.WriteStartElement("Line")
        makeALineProperty(xmlTextWriter, vINIFontSize, vINIFontStyle, vINIFontColor, vINIFontName, vINIPositionLeft)
        textThreeFieldXml(xmlTextWriter, "Prepare By:", "", initPrepareName)
        xmlTextWriter.WriteEndElement()

        xmlTextWriter.WriteStartElement("Line")
        makeALineProperty(xmlTextWriter, vINIFontSize, vINIFontStyle, vINIFontColor, vINIFontName, vINIPositionLeft)
        ' The current time is converted to text in the current culture's format.
        textThreeFieldXml(xmlTextWriter, "Time:", "", Date.Now)
        xmlTextWriter.WriteEndElement()

        xmlTextWriter.WriteStartElement("Line")
        makeALineProperty(xmlTextWriter, vINIFontSize, vINIFontStyle, vINIFontColor, vINIFontName, vINIPositionLeft)
        textThreeFieldXml(xmlTextWriter, "", strDup(80, "="), "")
        xmlTextWriter.WriteEndElement()

        ' Cash in adds nothing here; cash out adds two fixed lines whose text does not depend on
        ' the list contents.
        If initType = 0 Then

        ElseIf initType = 1 Then

            'cash out


            'print cash receipt
            xmlTextWriter.WriteStartElement("Line")
            makeALineProperty(xmlTextWriter, vINIFontSize, vINIFontStyle, vINIFontColor, vINIFontName, vINIPositionLeft)
            textThreeFieldXml(xmlTextWriter, "", "  *** CURRENT CASHIER CASH RECEIPTS ***", "")
            xmlTextWriter.WriteEndElement()

            xmlTextWriter.WriteStartElement("Line")
            makeALineProperty(xmlTextWriter, vINIFontSize, vINIFontStyle, vINIFontColor, vINIFontName, vINIPositionLeft)
            textThreeFieldXml(xmlTextWriter, "", "*** NO CASH RECEIPTS TO REPORT ***", "")
            xmlTextWriter.WriteEndElement()


        End If
        'cash on hand
        xmlTextWriter.WriteStartElement("Line")
        makeALineProperty(xmlTextWriter, vINIFontSize, vINIFontStyle, vINIFontColor, vINIFontName, vINIPositionLeft)
        textThreeFieldXml(xmlTextWriter, "Cash on Hand", "", "")
        xmlTextWriter.WriteEndElement()

        ' totalOrderCash accumulates across all three section loops below and becomes the grand
        ' total; for example cash 100, check 20 and card 30 give 150.
        Dim totalOrderCash As Double = 0
        Dim totalCashOnHand As Double = 0
        ' These start at the Double default of 0 and are also explicitly reset before their loops.
        Dim totalCheckOnHand As Double
        Dim totalCreditCardOnHand As Double
        For Each ocr As cashDrawerMoney In initListCashDrawerCount
            'get money accumuate
            If ocr.vType = "Cash" Then
                totalOrderCash = totalOrderCash + ocr.getTotal
                totalCashOnHand = totalCashOnHand + ocr.getTotal
                'print cash value
                xmlTextWriter.WriteStartElement("Line")
                makeALineProperty(xmlTextWriter, vINIFontSize, vINIFontStyle, vINIFontColor, vINIFontName, vINIPositionLeft)
                ' Each matching entry prints its name on the left and its formatted total on the
                ' right.
                textThreeFieldXml(xmlTextWriter, ocr.getName, "", FormatCurrency(ocr.getTotal))
                xmlTextWriter.WriteEndElement()
            End If
        Next
        'line for total cash on hand
        xmlTextWriter.WriteStartElement("Line")
        makeALineProperty(xmlTextWriter, vINIFontSize, vINIFontStyle, vINIFontColor, vINIFontName, vINIPositionLeft)
        textThreeFieldXml(xmlTextWriter, "", "", "=========")
        xmlTextWriter.WriteEndElement()

        xmlTextWriter.WriteStartElement("Line")
        makeALineProperty(xmlTextWriter, vINIFontSize, vINIFontStyle, vINIFontColor, vINIFontName, vINIPositionLeft)
        textThreeFieldXml(xmlTextWriter, "Total Cash on Hand", "", FormatCurrency(totalCashOnHand))
        xmlTextWriter.WriteEndElement()

        xmlTextWriter.WriteStartElement("Line")
        makeALineProperty(xmlTextWriter, vINIFontSize, vINIFontStyle, vINIFontColor, vINIFontName, vINIPositionLeft)
        textThreeFieldXml(xmlTextWriter, "", strDup(80, "="), "")
        xmlTextWriter.WriteEndElement()
        'print check on hand
        xmlTextWriter.WriteStartElement("Line")
        makeALineProperty(xmlTextWriter, vINIFontSize, vINIFontStyle, vINIFontColor, vINIFontName, vINIPositionLeft)
        textThreeFieldXml(xmlTextWriter, "Check on Hand", "", "")
        xmlTextWriter.WriteEndElement()

        ' A second full pass over the list picks out checks, so each section keeps the list's
        ' order among its own entries.
        totalCheckOnHand = 0
        For Each ocr As cashDrawerMoney In initListCashDrawerCount
            'get money accumuate
            If ocr.vType = "Check" Then
                totalOrderCash = totalOrderCash + ocr.getTotal
                totalCheckOnHand = totalCheckOnHand + ocr.getTotal
                xmlTextWriter.WriteStartElement("Line")
                makeALineProperty(xmlTextWriter, vINIFontSize, vINIFontStyle, vINIFontColor, vINIFontName, vINIPositionLeft)
                textThreeFieldXml(xmlTextWriter, ocr.getName, "", FormatCurrency(ocr.getTotal))
                xmlTextWriter.WriteEndElement()
            End If
        Next

        'line for total check on hand
        xmlTextWriter.WriteStartElement("Line")
        makeALineProperty(xmlTextWriter, vINIFontSize, vINIFontStyle, vINIFontColor, vINIFontName, vINIPositionLeft)
        textThreeFieldXml(xmlTextWriter, "", "", "=========")
        xmlTextWriter.WriteEndElement()

        xmlTextWriter.WriteStartElement("Line")
        makeALineProperty(xmlTextWriter, vINIFontSize, vINIFontStyle, vINIFontColor, vINIFontName, vINIPositionLeft)
        textThreeFieldXml(xmlTextWriter, "Total Check on Hand", "", FormatCurrency(totalCheckOnHand))
        xmlTextWriter.WriteEndElement()

        xmlTextWriter.WriteStartElement("Line")
        makeALineProperty(xmlTextWriter, vINIFontSize, vINIFontStyle, vINIFontColor, vINIFontName, vINIPositionLeft)
        textThreeFieldXml(xmlTextWriter, "", strDup(80, "="), "")
        xmlTextWriter.WriteEndElement()

        'print credit card on hand

        totalCreditCardOnHand = 0

        xmlTextWriter.WriteStartElement("Line")
        makeALineProperty(xmlTextWriter, vINIFontSize, vINIFontStyle, vINIFontColor, vINIFontName, vINIPositionLeft)
        textThreeFieldXml(xmlTextWriter, "Credit Card on Hand", "", "")
        xmlTextWriter.WriteEndElement()
        ' A third pass collects "OtherCreditCard" entries for the card section.
        For Each ocr As cashDrawerMoney In initListCashDrawerCount
            'get money accumuate
            If ocr.vType = "OtherCreditCard" Then
                totalOrderCash = totalOrderCash + ocr.getTotal
                totalCreditCardOnHand = totalCreditCardOnHand + ocr.getTotal
                xmlTextWriter.WriteStartElement("Line")
                makeALineProperty(xmlTextWriter, vINIFontSize, vINIFontStyle, vINIFontColor, vINIFontName, vINIPositionLeft)
                textThreeFieldXml(xmlTextWriter, ocr.getName, "", FormatCurrency(ocr.getTotal))
                xmlTextWriter.WriteEndElement()
            End If
        Next
        xmlTextWriter.WriteStartElement("Line")
        makeALineProperty(xmlTextWriter, vINIFontSize, vINIFontStyle, vINIFontColor, vINIFontName, vINIPositionLeft)
        textThreeFieldXml(xmlTextWriter, "", "", "=========")
        xmlTextWriter.WriteEndElement()


        xmlTextWriter.WriteStartElement("Line")
        makeALineProperty(xmlTextWriter, vINIFontSize, vINIFontStyle, vINIFontColor, vINIFontName, vINIPositionLeft)
        textThreeFieldXml(xmlTextWriter, "Total Credit Card on Hand", "", FormatCurrency(totalCreditCardOnHand))
        xmlTextWriter.WriteEndElement()

        xmlTextWriter.WriteStartElement("Line")
        makeALineProperty(xmlTextWriter, vINIFontSize, vINIFontStyle, vINIFontColor, vINIFontName, vINIPositionLeft)
        ' Rows of 80 asterisks frame the grand total so it stands apart from the "=" section
        ' separators.
        textThreeFieldXml(xmlTextWriter, "", strDup(80, "*"), "")
        xmlTextWriter.WriteEndElement()

        'total amount
        xmlTextWriter.WriteStartElement("Line")
        makeALineProperty(xmlTextWriter, vINIFontSize, vINIFontStyle, vINIFontColor, vINIFontName, vINIPositionLeft)
        ' The grand total is the sum of the three section subtotals, because each matching entry
        ' was added both to its section total and to totalOrderCash.
        textThreeFieldXml(xmlTextWriter, "Total Amount on Hand", "", FormatCurrency(totalOrderCash))
        xmlTextWriter.WriteEndElement()

        xmlTextWriter.WriteStartElement("Line")
        makeALineProperty(xmlTextWriter, vINIFontSize, vINIFontStyle, vINIFontColor, vINIFontName, vINIPositionLeft)
        textThreeFieldXml(xmlTextWriter, "", strDup(80, "*"), "")
        xmlTextWriter.WriteEndElement()

        'end tag items
        xmlTextWriter.WriteEndElement()

        'end document
        xmlTextWriter.WriteEndDocument()

        'flush
        xmlTextWriter.Flush()


        Dim oStreamReader As New StreamReader(oStream)
        ' As in the other builders, the seek is needed after flushing so that the whole XML is
        ' read from the start of the stream.
        oStream.Seek(0, SeekOrigin.Begin)
        Return oStreamReader.ReadToEnd
    End Function

End Class

' Shared helpers for store setup, web-order hours, tips, reward points, coupons, user privileges
' and display names. setStoreInfo copies store settings into a storeInfo. getContactUsText then
' renders that storeInfo, calling isGetRstOpenTime once per weekday to read the per-day schedule
' XML. The tip helpers all start from getTotalAmountForTipCalculate as their base amount.
' setTipForOrder and setFirstOrderUseCouponFOrNewUser write to an order passed ByRef and may call
' calculateOrder to refresh its totals. The order builders start from buildNewOrder and then
' override fields, and each privilege setter overwrites the same set of userInfo flags with a
' fixed profile.
Imports System.Net
Imports System.Text

Partial Public Class takeOrderFunction

    ''' <summary>
    ''' Returns True only when initIsOpen is set and the current time lies strictly between start
    ''' and stop, measured in whole seconds. A current time exactly at either bound gives a zero
    ''' difference and fails the test. Full Date values are compared, date parts included, so the
    ''' three arguments must share a date for a time-of-day check to mean anything.
    ''' </summary>
    Public Shared Function isWebOrderTimeOpen(initStartTime As Date, initStopTime As Date, initIsOpen As Boolean, initCurrentTime As Date) As Boolean
        Dim currentTime As Date = initCurrentTime
        Dim startTime As Date = initStartTime
        Dim endTime As Date = initStopTime

        Dim isOpen As Boolean = False
        ' With initIsOpen False the range test is skipped and False is returned.
        If initIsOpen Then
            If posCommonApi.DateDiff(posCommonApi.DateInterval.Second, startTime, currentTime) > 0 And posCommonApi.DateDiff(posCommonApi.DateInterval.Second, endTime, currentTime) < 0 Then
                isOpen = True
            Else
                isOpen = False
            End If
        End If
        Return isOpen
    End Function

    ''' <summary>
    ''' Copies settings from initStore onto the caller's storeInfo field by field. Fields not listed
    ''' here keep their previous values on the target, among them vEmail, vRewardConvertRate,
    ''' vIsAfterTaxCouponDisc and the first-order coupon settings.
    ''' </summary>
    Public Shared Sub setStoreInfo(initStore As multiStoreInfo, ByRef initCurrentStoreInfo As storeInfo)
        With initCurrentStoreInfo
            .vStoreID = initStore.vStoreID
            .vTitle = initStore.vTitle
            .vStoreName = initStore.vStoreName
            .vAddressNumber = initStore.vAddressNumber
            .vStreetName = initStore.vStreetName
            .vAddress2 = initStore.vAddress2
            .vCity = initStore.vCity
            .vState = initStore.vState
            .vZipCode = initStore.vZipCode

            .vPhone1 = initStore.vPhone1
            .vPhone2 = initStore.vPhone2
            .vFax1 = initStore.vFax1
            .vFax2 = initStore.vFax2
            .vWebOrderOpenTime = initStore.vWebOrderOpenTime
            .vWebOrderCloseTime = initStore.vWebOrderCloseTime
            .vWebOrderCloseTimeNextDay = initStore.vWebOrderCloseTimeNextDay
            .vWebOrderOpenTimeDetail = initStore.vWebOrderOpenTimeDetail
            .vIsUseWeorderOpenTimeDetail = initStore.vIsUseWeorderOpenTimeDetail


            .vTaxRate = initStore.vTaxRate
            .vTaxForBar = initStore.vTaxForBar
            .vTaxForDelivery = initStore.vTaxForDelivery
            .vTaxForDineIn = initStore.vTaxForDineIn
            .vTaxForPickUp = initStore.vTaxForPickUp
            .vTaxForStay = initStore.vTaxForStay
            .vTaxForToGo = initStore.vTaxForToGo
            .vLatitude = initStore.vLatitude
            .vLongitude = initStore.vLongitude

            .vDoNotAllowOnlineOrderThisTime = initStore.vDoNotAllowOnlineOrderThisTime
            ' The note is appended after a newline rather than assigned. Each call adds to
            ' whatever note the target already held, and a target starting with an empty note
            ' begins with a line break.
            .vDonotAllowOnlineOrderNote += vbNewLine & initStore.vDonotAllowOnlineOrderNote
            .vMenuStoreID = initStore.vMenuStoreID
            .vWebOrderTimeZone = initStore.vWebOrderTimeZone
            .vDoNotUseDeliveryForWebOrder = initStore.vDoNotUseDeliveryForWebOrder
            .vDoNotUsePickupForWebOrder = initStore.vDoNotUsePickupForWebOrder
            .vIsUseThirdPartyAppForDelivery = initStore.vIsUseThirdPartyAppForDelivery
            .vWebOrderStrDiscount = initStore.vWebOrderStrDiscount
            .vIsUseTimeSessionWebOrderDiscount = initStore.vIsUseTimeSessionWebOrderDiscount
            .vWebOrderlunchStrDiscount = initStore.vWebOrderlunchStrDiscount
            .vWebOrderdinnerStrDiscount = initStore.vWebOrderdinnerStrDiscount
            .vTaxForStay = initStore.vTaxForStay
            .vTaxForDineIn = initStore.vTaxForDineIn
            .vDoNotUseStayForWebOrder = initStore.vDoNotUseStayForWebOrder
            .vDoNotUseDineInForWebOrder = initStore.vDoNotUseDineInForWebOrder
            .vEnableStayOrderTypeSelectTable = initStore.vEnableStayOrderTypeSelectTable
            .vEnablePickUpOrderTypeSelectTable = initStore.vEnablePickUpOrderTypeSelectTable
            .vIsDisableSelectTimeForWebOrder = initStore.vIsDisableSelectTimeForWebOrder
            .vIsUsePickUpOption1 = initStore.vIsUsePickUpOption1
            .vPickupOptionalName1 = initStore.vPickupOptionalName1
            .vIsUseDeliveryOption1 = initStore.vIsUseDeliveryOption1
            .vDeliveryOptionalName1 = initStore.vDeliveryOptionalName1
            .vIsUseStayOption1 = initStore.vIsUseStayOption1
            .vStayOptionalName1 = initStore.vStayOptionalName1

            .vIsUseCursidePickUpMessage = initStore.vIsUseCursidePickUpMessage
            .vTypeCursidePickupMessage = initStore.vTypeCursidePickupMessage
            .vStoreCursidePhoneNoReceivedMessage = initStore.vStoreCursidePhoneNoReceivedMessage
        End With

    End Sub

    ''' <summary>
    ''' Converts points to money by dividing by vRewardConvertRate and rounding to two places: 250
    ''' points at a rate of 100 gives 2.50.
    ''' </summary>
    Public Shared Function getCouponAmountFromRewardPoint(initCurrentRewardPoint As Double, initStoreInfo As storeInfo) As Double
        Return posCommonApi.myMathRound(initCurrentRewardPoint / initStoreInfo.vRewardConvertRate, 2)
    End Function

    ''' <summary>
    ''' Builds plain text for a contact screen: contact lines first, then the web-order hours,
    ''' either per weekday or as one daily range.
    ''' </summary>
    Public Shared Function getContactUsText(initRst As storeInfo) As String
        Dim printData As New StringBuilder
        With initRst
            ' Each contact line is written only when it is non-empty, so missing fields leave no
            ' blank lines in the output.
            If .vTitle <> "" Then
                printData.AppendLine(.vTitle)
            End If

            If .vStoreName <> "" Then
                printData.AppendLine(.vStoreName)
            End If

            If .vPhone1 <> "" Then
                printData.AppendLine(.vPhone1)
            End If

            If .vPhone2 <> "" Then
                printData.AppendLine(.vPhone2)
            End If

            If .vFax1 <> "" Then
                printData.AppendLine(.vFax1)
            End If

            If .vFax2 <> "" Then
                printData.AppendLine(.vFax2)
            End If

            If .vEmail <> "" Then
                printData.AppendLine(.vEmail)
            End If
            ' One blank line separates the contact details from the hours section.
            printData.AppendLine()
            ' With per-day detail enabled, each weekday is listed from Monday to Sunday. Otherwise
            ' a single range from vWebOrderOpenTime to vWebOrderCloseTime is shown for every day.
            If initRst.vIsUseWeorderOpenTimeDetail Then
                Dim startTime As DateTime = Date.MinValue
                Dim stopTime As DateTime = Date.MinValue
                Dim tempdata As String = ""

                printData.AppendLine(" Web Order Open Time")
                printData.AppendLine()
                tempdata = "Monday"
                ' startTime and stopTime are shared by all seven days. A day whose times fail to
                ' parse inside isGetRstOpenTime prints as Closed.
                If isGetRstOpenTime(initRst, startTime, stopTime, DayOfWeek.Monday) Then
                    ' An open day prints its name, then "start To stop" on the next line. The
                    ' trailing newline plus AppendLine leaves a blank line before the next day. A
                    ' closed day prints on one line, for example "Monday Closed".
                    tempdata = tempdata & vbNewLine & posCommonApi.FormatDateTime(startTime, posCommonApi.DateFormat.LongTime) & " To " & posCommonApi.FormatDateTime(stopTime, posCommonApi.DateFormat.LongTime) & vbNewLine

                Else
                    tempdata = tempdata & " Closed" & vbNewLine
                End If
                printData.AppendLine(tempdata)
                tempdata = "Tuesday"
                If takeOrderFunction.isGetRstOpenTime(initRst, startTime, stopTime, DayOfWeek.Tuesday) Then
                    tempdata = tempdata & vbNewLine & posCommonApi.FormatDateTime(startTime, posCommonApi.DateFormat.LongTime) & " To " & posCommonApi.FormatDateTime(stopTime, posCommonApi.DateFormat.LongTime) & vbNewLine

                Else
                    tempdata = tempdata & " Closed" & vbNewLine
                End If
                printData.AppendLine(tempdata)
                tempdata = "Wednesday"
                If isGetRstOpenTime(initRst, startTime, stopTime, DayOfWeek.Wednesday) Then
                    tempdata = tempdata & vbNewLine & posCommonApi.FormatDateTime(startTime, posCommonApi.DateFormat.LongTime) & " To " & posCommonApi.FormatDateTime(stopTime, posCommonApi.DateFormat.LongTime) & vbNewLine

                Else
                    tempdata = tempdata & " Closed" & vbNewLine
                End If
                printData.AppendLine(tempdata)
                tempdata = "Thursday"
                If isGetRstOpenTime(initRst, startTime, stopTime, DayOfWeek.Thursday) Then
                    tempdata = tempdata & vbNewLine & posCommonApi.FormatDateTime(startTime, posCommonApi.DateFormat.LongTime) & " To " & posCommonApi.FormatDateTime(stopTime, posCommonApi.DateFormat.LongTime) & vbNewLine

                Else
                    tempdata = tempdata & " Closed" & vbNewLine
                End If
                printData.AppendLine(tempdata)
                tempdata = "Friday"
                If isGetRstOpenTime(initRst, startTime, stopTime, DayOfWeek.Friday) Then
                    tempdata = tempdata & vbNewLine & posCommonApi.FormatDateTime(startTime, posCommonApi.DateFormat.LongTime) & " To " & posCommonApi.FormatDateTime(stopTime, posCommonApi.DateFormat.LongTime) & vbNewLine

                Else
                    tempdata = tempdata & " Closed" & vbNewLine
                End If
                printData.AppendLine(tempdata)
                tempdata = "Saturday"
                If isGetRstOpenTime(initRst, startTime, stopTime, DayOfWeek.Saturday) Then
                    tempdata = tempdata & vbNewLine & posCommonApi.FormatDateTime(startTime, posCommonApi.DateFormat.LongTime) & " To " & posCommonApi.FormatDateTime(stopTime, posCommonApi.DateFormat.LongTime) & vbNewLine

                Else
                    tempdata = tempdata & " Closed" & vbNewLine
                End If
                printData.AppendLine(tempdata)
                tempdata = "Sunday"
                If isGetRstOpenTime(initRst, startTime, stopTime, DayOfWeek.Sunday) Then
                    tempdata = tempdata & vbNewLine & posCommonApi.FormatDateTime(startTime, posCommonApi.DateFormat.LongTime) & " To " & posCommonApi.FormatDateTime(stopTime, posCommonApi.DateFormat.LongTime) & vbNewLine

                Else
                    tempdata = tempdata & " Closed" & vbNewLine
                End If
                printData.AppendLine(tempdata)

            Else
                printData.AppendLine("Everyday Web Order Open Time")
                printData.AppendLine()
                printData.AppendLine(posCommonApi.FormatDateTime(.vWebOrderOpenTime, posCommonApi.DateFormat.LongTime) & " To " & posCommonApi.FormatDateTime(.vWebOrderCloseTime, posCommonApi.DateFormat.LongTime))
            End If


        End With
        Return printData.ToString()
    End Function

    ''' <summary>
    ''' Reads one weekday's entry from the vWebOrderOpenTimeDetail XML and returns whether that day
    ''' is open. The day's start and stop times are passed back through the ByRef arguments.
    ''' </summary>
    Public Shared Function isGetRstOpenTime(initiRst As storeInfo, ByRef initStartTime As DateTime, ByRef initStopTime As DateTime, initDayOfWeek As DayOfWeek) As Boolean

        Dim webOrderOpenTimeDetail As String = initiRst.vWebOrderOpenTimeDetail
        Dim startTime As Date = Date.MinValue
        Dim stopTime As Date = Date.MinValue
        Dim isOpenToDO As Boolean = False
        ' If a time fails to parse, the exception is swallowed, the method returns False and
        ' both ByRef times are set to Date.MinValue.
        Try
            Select Case initDayOfWeek
                Case DayOfWeek.Monday
                    ' Each case first takes the child block named after the day, then reads
                    ' Disable, StartTime and StopTime inside that block. The seven cases differ
                    ' only in the day tag name.
                    Dim singleTagData = posCommonApi.getSingleTagXml(webOrderOpenTimeDetail, "Monday")
                    ' The day counts as open when the Disable value reads as a nonzero number, and
                    ' as not open when it reads as zero.
                    isOpenToDO = (posCommonApi.Val(posCommonApi.getSingleTagXml(singleTagData, "Disable")) <> 0)
                    ' CDate parses by the current culture's rules. Text it cannot read throws into
                    ' the Catch below.
                    startTime = CDate(posCommonApi.getSingleTagXml(singleTagData, "StartTime"))
                    stopTime = CDate(posCommonApi.getSingleTagXml(singleTagData, "StopTime"))
                Case DayOfWeek.Tuesday
                    Dim singleTagData = posCommonApi.getSingleTagXml(webOrderOpenTimeDetail, "Tuesday")
                    isOpenToDO = (posCommonApi.Val(posCommonApi.getSingleTagXml(singleTagData, "Disable")) <> 0)
                    startTime = CDate(posCommonApi.getSingleTagXml(singleTagData, "StartTime"))
                    stopTime = CDate(posCommonApi.getSingleTagXml(singleTagData, "StopTime"))
                Case DayOfWeek.Wednesday
                    Dim singleTagData = posCommonApi.getSingleTagXml(webOrderOpenTimeDetail, "Wednesday")
                    isOpenToDO = (posCommonApi.Val(posCommonApi.getSingleTagXml(singleTagData, "Disable")) <> 0)
                    startTime = CDate(posCommonApi.getSingleTagXml(singleTagData, "StartTime"))
                    stopTime = CDate(posCommonApi.getSingleTagXml(singleTagData, "StopTime"))
                Case DayOfWeek.Thursday
                    Dim singleTagData = posCommonApi.getSingleTagXml(webOrderOpenTimeDetail, "Thursday")
                    isOpenToDO = (posCommonApi.Val(posCommonApi.getSingleTagXml(singleTagData, "Disable")) <> 0)
                    startTime = CDate(posCommonApi.getSingleTagXml(singleTagData, "StartTime"))
                    stopTime = CDate(posCommonApi.getSingleTagXml(singleTagData, "StopTime"))
                Case DayOfWeek.Friday
                    Dim singleTagData = posCommonApi.getSingleTagXml(webOrderOpenTimeDetail, "Friday")
                    isOpenToDO = (posCommonApi.Val(posCommonApi.getSingleTagXml(singleTagData, "Disable")) <> 0)
                    startTime = CDate(posCommonApi.getSingleTagXml(singleTagData, "StartTime"))
                    stopTime = CDate(posCommonApi.getSingleTagXml(singleTagData, "StopTime"))
                Case DayOfWeek.Saturday
                    Dim singleTagData = posCommonApi.getSingleTagXml(webOrderOpenTimeDetail, "Saturday")
                    isOpenToDO = (posCommonApi.Val(posCommonApi.getSingleTagXml(singleTagData, "Disable")) <> 0)
                    startTime = CDate(posCommonApi.getSingleTagXml(singleTagData, "StartTime"))
                    stopTime = CDate(posCommonApi.getSingleTagXml(singleTagData, "StopTime"))
                Case DayOfWeek.Sunday
                    Dim singleTagData = posCommonApi.getSingleTagXml(webOrderOpenTimeDetail, "Sunday")
                    isOpenToDO = (posCommonApi.Val(posCommonApi.getSingleTagXml(singleTagData, "Disable")) <> 0)
                    startTime = CDate(posCommonApi.getSingleTagXml(singleTagData, "StartTime"))
                    stopTime = CDate(posCommonApi.getSingleTagXml(singleTagData, "StopTime"))
            End Select
            ' Times are handed out only for an open day. A day read as not open also returns False
            ' with both outputs at Date.MinValue, so callers see the same result as for a parse
            ' failure.
            If isOpenToDO Then
                initStartTime = startTime
                initStopTime = stopTime
            Else
                initStartTime = Date.MinValue
                initStopTime = Date.MinValue
            End If
        Catch ex As Exception
            isOpenToDO = False
            initStartTime = Date.MinValue
            initStopTime = Date.MinValue
        End Try
        Return isOpenToDO
    End Function

    ''' <summary>
    ''' Formats a phone number for searching by inserting dashes into its digits.
    ''' </summary>
    Public Shared Function getSearchPhoneFormat(initPhone As String) As String
        ' All non-digits are dropped before any dash is placed.
        Dim phone As String = posCommonApi.getOnlyNumeric(initPhone)
        If phone.Length >= 3 Then
            phone = phone.Insert(3, "-")
        End If
        ' The second dash goes at index 7 of the already dashed string, after the sixth digit. For
        ' example, 5551234567 becomes 555-1234567 and then 555-123-4567. Six digits end with a
        ' trailing dash (555123 gives 555-123-), three to five digits get only the first dash, and
        ' fewer than three are returned unchanged.
        If phone.Length >= 7 Then
            phone = phone.Insert(7, "-")

        End If
        Return phone
    End Function

    ''' <summary>
    ''' Creates a customer note record with a new ID built with prefix "n", stamped with the server
    ''' time and tied to the customer and creating user.
    ''' </summary>
    Public Shared Function buildCustomerNoteHistory(initNote As String, initCustomerID As String, initUserID As String) As customerNote
        Dim vCustomerNoteHistory As New customerNote
        vCustomerNoteHistory.vID = posCommonApi.buildNewID("n", "")
        vCustomerNoteHistory.vCreatedDate = posCommonApi.getServerTime()
        vCustomerNoteHistory.vCreatedByID = initUserID
        ' The creator's name is looked up once, at creation, and stored with the note in
        ' first-name-and-initial form, so later name changes do not alter it.
        vCustomerNoteHistory.vCreatedByName = getEmployeeName(vCustomerNoteHistory.vCreatedByID, defineVariable.nameAction.firstAndInitalLastName)
        vCustomerNoteHistory.vCustomerID = initCustomerID
        vCustomerNoteHistory.vNote = initNote
        Return vCustomerNoteHistory
    End Function

    ''' <summary>
    ''' Sends a reverse-geocoding request for a coordinate pair to the Maps geocoding endpoint and
    ''' returns the raw response body as text.
    ''' </summary>
    Public Shared Function getInformationFromGoogleGeocodingAPI(initLatitude As String, initLongitude As String, initTypeFormatRespone As String, initApiKey As String) As String
        'https://maps.googleapis.com/maps/api/geocode/json?latlng=37.742822,-122.162598&key=YOUR_API_KEY
        Dim html As String = ""
        ' The URL is built by plain concatenation. initTypeFormatRespone is the output-format path
        ' segment, followed by the latitude,longitude pair and the key.
        Dim webRequestSendInformation As HttpWebRequest = WebRequest.Create("https://maps.googleapis.com/maps/api/geocode/" & initTypeFormatRespone & "?latlng=" & initLatitude & "," & initLongitude & "&key=" & initApiKey)
        ' GetResponse throws a WebException for HTTP error statuses, so those failures reach the
        ' caller as exceptions. The empty string is returned only for a non-error status other
        ' than OK.
        Dim webResponse As HttpWebResponse = webRequestSendInformation.GetResponse()
        If webResponse.StatusCode = HttpStatusCode.OK Then
            Dim receiveStream As System.IO.Stream = webResponse.GetResponseStream
            Dim memstream As New System.IO.MemoryStream()
            ' New Byte(2048) allocates 2049 bytes because VB array bounds are inclusive. Chunks
            ' are copied until Read returns 0 at the end of the stream.
            Dim data = New Byte(2048) {}
            Dim bytesRead As Integer = receiveStream.Read(data, 0, data.Length)
            While bytesRead > 0
                memstream.Write(data, 0, bytesRead)
                bytesRead = receiveStream.Read(data, 0, data.Length)
            End While
            receiveStream.Close()
            ' MemoryStream.ToArray still returns the written bytes after Close, so reading result
            ' after closing the stream works.
            memstream.Close()
            Dim result = memstream.ToArray()
            ' The response body is UTF-8 text, so it is decoded as UTF-8 to keep non-ASCII
            ' characters intact.
            html = Encoding.UTF8.GetString(result)
        End If
        Return html
    End Function

    ''' <summary>
    ''' Computes the amount tips are figured on: the total minus tip and delivery fee, with optional
    ''' adjustments for discount and tax. For example, with total 110, tip 10, delivery 5, discount
    ''' 8 and tax 7, the original-total mode gives 110 - 10 - 5 + 8 = 103, and excluding tax gives
    ''' 96.
    ''' </summary>
    Public Shared Function getTotalAmountForTipCalculate(initOrder As order, initTipSuggestionIncludeTax As Boolean) As Double
        Dim totalForCalculate As Double = 0
        ' With vUseOriginalTotalCalculateTip set, the order discount is added back so that tips
        ' are based on the pre-discount amount.
        If initOrder.vUseOriginalTotalCalculateTip Then
            totalForCalculate = initOrder.vTotal - initOrder.vTip - initOrder.vDeliveryFee + initOrder.vTotalOrderDiscount
        Else
            totalForCalculate = initOrder.vTotal - initOrder.vTip - initOrder.vDeliveryFee
        End If
        If Not initTipSuggestionIncludeTax Then
            totalForCalculate = totalForCalculate - initOrder.vTax
        End If

        Return totalForCalculate
    End Function

    ''' <summary>
    ''' Turns a comma-separated suggestion list into labelled tip options, each showing the tip and
    ''' the resulting order total, optionally followed by a Custom Tip entry.
    ''' </summary>
    Public Shared Function getTipGuideLines(initOrder As order, initTipSuggestionIncludeTax As Boolean, initTipSuggestionText As String, Optional initIsIncludeCustomTip As Boolean = True) As List(Of String)
        Dim totalForCalculate As Double = getTotalAmountForTipCalculate(initOrder, initTipSuggestionIncludeTax)
        Dim orderType As String = initOrder.vOrderType
        Dim initTotal As Double = initOrder.vTotal
        Dim initTip As Double = initOrder.vTip
        Dim subTotal As Double = totalForCalculate
        Dim arraySGL As String() = initTipSuggestionText.Split(","c)
        Dim tipGuideLines As New List(Of String)
        Dim tempData As String = ""
        Dim tipAmount As Double = 0
        Dim j As Integer

        For j = 0 To arraySGL.Count - 1
            ' Only entries containing % become options, so a plain amount such as 5 is skipped. An
            ' entry whose parsing or formatting throws is dropped silently, and the remaining
            ' entries are still processed.
            If arraySGL(j).Contains("%") Then

                Try
                    tipAmount = posCommonApi.myMathRound(subTotal * (posCommonApi.Val(arraySGL(j)) / 100), 2)
                    ' Example with base 96, vTotal 110 and vTip 10: 15% gives a tip of 14.40 and a
                    ' Total of 110 - 10 + 14.40 = 114.40. The shown total replaces the current tip
                    ' rather than adding to it.
                    tempData = posCommonApi.Val(arraySGL(j)) & "% (Tips " & posCommonApi.FormatCurrency(tipAmount) & " Total " & posCommonApi.FormatCurrency(initTotal - initTip + tipAmount) & ")"
                    tipGuideLines.Add(tempData)
                    tempData = ""
                Catch ex As Exception

                End Try


            End If
        Next

        If tempData <> "" Then
            tipGuideLines.Add(tempData)
        End If

        ' When included, Custom Tip always comes after all the percentage options.
        If initIsIncludeCustomTip Then

            tempData = "Custom Tip"
            tipGuideLines.Add(tempData)

        End If
        Return tipGuideLines
    End Function

    ''' <summary>
    ''' Works like getTipGuideLines, but keeps only percentages that meet the store's dine-in
    ''' minimum and never adds a Custom Tip entry.
    ''' </summary>
    Public Shared Function getMiniTipPercentageForDineIn(initOrder As order, initTipSuggestionIncludeTax As Boolean, initTipSuggestionText As String, initStoreInfo As storeInfo) As List(Of String)
        Dim totalForCalculate As Double = getTotalAmountForTipCalculate(initOrder, initTipSuggestionIncludeTax)
        Dim orderType As String = initOrder.vOrderType

        Dim initTotal As Double = initOrder.vTotal
        Dim initTip As Double = initOrder.vTip
        Dim subTotal As Double = totalForCalculate
        Dim arraySGL As String() = initTipSuggestionText.Split(","c)
        Dim tipGuideLines As New List(Of String)
        Dim tempData As String = ""
        Dim tipAmount As Double = 0
        Dim j As Integer

        For j = 0 To arraySGL.Count - 1
            If arraySGL(j).Contains("%") Then
                Try
                    ' The entry's percentage is turned into a fraction rounded to two places
                    ' before the comparison, so vMiniTipPercetageReqiureForDineIn is compared as a
                    ' fraction. With 0.18 required, 15% (0.15) is dropped and 18% (0.18) is kept.
                    If posCommonApi.myMathRound(posCommonApi.Val(arraySGL(j)) / 100, 2) >= initStoreInfo.vMiniTipPercetageReqiureForDineIn Then
                        tipAmount = posCommonApi.myMathRound(subTotal * (posCommonApi.Val(arraySGL(j)) / 100), 2)
                        tempData = posCommonApi.Val(arraySGL(j)) & "% (Tips " & posCommonApi.FormatCurrency(tipAmount) & " Total " & posCommonApi.FormatCurrency(initTotal - initTip + tipAmount) & ")"
                        tipGuideLines.Add(tempData)
                        tempData = ""


                    End If

                Catch ex As Exception

                End Try


            End If
        Next

        If tempData <> "" Then
            tipGuideLines.Add(tempData)
        End If


        Return tipGuideLines
    End Function

    ''' <summary>
    ''' Sets the order's tip from text. Text containing % sets a percentage rate; any other text is
    ''' read as a fixed amount.
    ''' </summary>
    Public Shared Sub setTipForOrder(ByRef initOrder As order, initStrTip As String, initIsCalculateTotal As Boolean)
        If initStrTip.Contains("%") Then
            initOrder.vIsTipByPercent = True
            ' The rate is kept as a fraction of the percentage rounded to 2 places (17.5% gives
            ' 0.175). The fixed tip is zeroed and stays 0 here.
            initOrder.vTipRate = posCommonApi.myMathRound(posCommonApi.Val(posCommonApi.getPercentageOff(initStrTip)), 2) / 100
            initOrder.vTip = 0
            initOrder.vIsAutoTip = False
        Else
            initOrder.vIsTipByPercent = False
            initOrder.vTipRate = 0
            ' Fixed tip text such as 5.456 becomes 5.46 and the rate is cleared, so after this
            ' call only one of the two tip modes holds a value. vIsAutoTip is cleared in both
            ' branches.
            initOrder.vTip = posCommonApi.myMathRound(posCommonApi.Val(initStrTip), 2)
            initOrder.vIsAutoTip = False
        End If
        ' Without initIsCalculateTotal, the order's totals are not recomputed here and stay as
        ' they were until calculateOrder runs.
        If initIsCalculateTotal Then
            initOrder.calculateOrder()
        End If
    End Sub

    ''' <summary>
    ''' Returns how many reward points the order may consume. The cap is the order's redeemable
    ''' money value converted back to points, and a customer with fewer points than the cap may use
    ''' all of them.
    ''' </summary>
    Public Shared Function getMaxRewardPointForUseOrder(initOrder As order, initCurrentRewardPoint As Double, initStoreInfo As storeInfo) As Double
        Dim maxAmountUsePoint As Double = initOrder.vSubTotal - initOrder.vDiscount
        maxAmountUsePoint = maxAmountUsePoint - initOrder.vVipDiscount
        ' Tax counts toward the cap only when the store applies coupons after tax.
        If initStoreInfo.vIsAfterTaxCouponDisc Then
            maxAmountUsePoint = maxAmountUsePoint + initOrder.vTax
        End If
        Dim totalDishIsNoRedeemRewardPoint As Double = 0
        ' Items flagged as not redeemable, together with all their sub-items, are subtracted from
        ' the cap. vPrice is summed per item as stored, with no quantity factor applied here.
        For Each orderDish As orderDish In initOrder.vDish
            If orderDish.isNoRedemmRewardPoint() Then
                totalDishIsNoRedeemRewardPoint = totalDishIsNoRedeemRewardPoint + orderDish.vPrice
                For Each subDish As orderSubDish In orderDish.vSubDish
                    totalDishIsNoRedeemRewardPoint = totalDishIsNoRedeemRewardPoint + subDish.vPrice
                Next
            End If
        Next

        ' The cap floors at 0, so excluded items can never make it negative.
        If maxAmountUsePoint - totalDishIsNoRedeemRewardPoint >= 0 Then
            maxAmountUsePoint = maxAmountUsePoint - totalDishIsNoRedeemRewardPoint
        Else
            maxAmountUsePoint = 0
        End If

        Dim maxRewardPointForUse As Double = 0
        ' Example at rate 10 with subtotal 50, discount 5 and a 12.00 non-redeemable item: the cap
        ' is 33. A customer with 500 points (worth 50.00) exceeds it, so 330 points are allowed;
        ' with 200 points (worth 20.00), all 200 are allowed.
        If posCommonApi.myMathRound(initCurrentRewardPoint / initStoreInfo.vRewardConvertRate, 2) > maxAmountUsePoint Then
            maxRewardPointForUse = posCommonApi.myMathRound(maxAmountUsePoint * initStoreInfo.vRewardConvertRate, 2)

        Else
            maxRewardPointForUse = initCurrentRewardPoint
        End If
        Return maxRewardPointForUse
    End Function

    ''' <summary>
    ''' Maps a numeric coupon type to a display name ending in "Coupon".
    ''' </summary>
    Public Shared Function getTypeCouponName(initComment As String, Optional initType As Integer = -1) As String

        Dim CouponName As String = ""
        Dim couponType As Integer = -1
        Try
            ' An explicit initType takes precedence. Otherwise the couponType tag is read from
            ' initComment, and a value CInt cannot convert throws and is swallowed, leaving the
            ' name empty.
            If initType <> -1 Then
                couponType = initType
            Else
                couponType = CInt(posCommonApi.getSingleTagXml(initComment, "couponType"))
            End If
            Select Case couponType
                Case 0
                    CouponName = ""
                Case 3
                    CouponName = "Point Redeem"
                Case 2
                    CouponName = "Stamp"
                Case 1
                    CouponName = "ID"

                Case 4
                    CouponName = "Manual"
                Case 5
                    CouponName = "Other1"
                Case 6
                    CouponName = "Other2"
                Case 7
                    CouponName = "Other3"
                Case 8
                    CouponName = "Other4"
                Case 16
                    CouponName = "Cash Discount"
                Case 17
                    CouponName = "First Order"
            End Select
        Catch ex As Exception

        End Try
        ' Every path appends " Coupon" and trims the result. Type 3 gives "Point Redeem Coupon",
        ' while 0, an unlisted type or a failed read all give "Coupon".
        CouponName = CouponName & " Coupon"


        Return CouponName.Trim()

    End Function

    ''' <summary>
    ''' Serializes a table into a Table element with TableID, Section, TableName, numSeats and type
    ''' children, inserting each field value as it stands.
    ''' </summary>
    Public Shared Function buildTableData(initTable As table) As String
        Dim tempData As String
        With initTable
            tempData = "<Table>" & _
            "<TableID>" & .vID & "</TableID>" & _
            "<Section>" & .vSection & "</Section>" & _
            "<TableName>" & .vName & "</TableName>" & _
            "<numSeats>" & .vNumSeats & "</numSeats>" & _
            "<type>" & .vType & "</type>" & _
            "</Table>"
        End With
        Return tempData
    End Function

    ''' <summary>
    ''' Applies the manager profile, which grants every flag set here except vDoViewReport and
    ''' vDoBoss. All three privilege setters write the same flags, so switching profiles leaves none
    ''' of them stale.
    ''' </summary>
    Public Shared Sub setManagerPrivilege(ByRef initUserInfo As userInfo)
        With initUserInfo
            .vDoRemoveLock = True
            .vDoCashier = True
            .vDoMgm = True
            .vDoViewDailySummary = True
            .vDoSplit = True
            .vDoCash = True
            .vDoGift = True
            .vDoMiscPayment = True
            .vDoCreditCard = True
            .vDoDiscount = True
            .vDoCloseOut = True
            .vDoOtherCard = True
            .vDoCreatedNewOrder = True
            .vDoModifyOtherOrder = True
            .vDoChangePriceDown = True
            .vDoVoidOrder = True
            .vDoOpenCloseOrder = True
            .vDoViewReport = False
            .vDoRePrint = True
            .vDoDeleteDish = True
            .vDoManageEmployee = True
            .vDoOpenCashDrawer = True
            .vDoBoss = False
        End With
    End Sub

    ''' <summary>
    ''' Applies the cashier profile, which grants cashier work, split, cash, gift, misc, credit and
    ''' other-card payments, new orders, reprint and the cash drawer. Discounts, voids, closeout,
    ''' price cuts and management are denied.
    ''' </summary>
    Public Shared Sub setCashierPrivilege(ByRef initUserInfo As userInfo)
        With initUserInfo
            .vDoRemoveLock = False
            .vDoCashier = True
            .vDoMgm = False
            .vDoViewDailySummary = False
            .vDoSplit = True
            .vDoCash = True
            .vDoGift = True
            .vDoMiscPayment = True
            .vDoCreditCard = True
            .vDoDiscount = False
            .vDoCloseOut = False
            .vDoOtherCard = True
            .vDoCreatedNewOrder = True
            .vDoModifyOtherOrder = False
            .vDoChangePriceDown = False
            .vDoVoidOrder = False
            .vDoOpenCloseOrder = False
            .vDoViewReport = False
            .vDoBoss = False
            .vDoRePrint = True
            .vDoDeleteDish = False
            .vDoManageEmployee = False
            .vDoOpenCashDrawer = True
            .vDoBoss = False
        End With
    End Sub

    ''' <summary>
    ''' Applies the waiter profile, which grants only split, gift, misc, credit and other-card
    ''' payments and new orders. Unlike the cashier profile, it denies cash, cashier work, reprint
    ''' and the cash drawer.
    ''' </summary>
    Public Shared Sub setWaiterPrivilege(ByRef initUserInfo As userInfo)
        With initUserInfo
            .vDoRemoveLock = False
            .vDoCashier = False
            .vDoMgm = False
            .vDoViewDailySummary = False
            .vDoSplit = True
            .vDoCash = False
            .vDoGift = True
            .vDoMiscPayment = True
            .vDoCreditCard = True
            .vDoDiscount = False
            .vDoCloseOut = False
            .vDoOtherCard = True
            .vDoCreatedNewOrder = True
            .vDoModifyOtherOrder = False
            .vDoChangePriceDown = False
            .vDoVoidOrder = False
            .vDoOpenCloseOrder = False
            .vDoViewReport = False
            .vDoBoss = False
            .vDoRePrint = False
            .vDoDeleteDish = False
            .vDoManageEmployee = False
            .vDoOpenCashDrawer = False
            .vDoBoss = False
        End With
    End Sub

    ''' <summary>
    ''' Strings of 50 or more characters are cut to their first 49, so a 60-character ID becomes 49
    ''' characters. Shorter strings are returned unchanged.
    ''' </summary>
    Public Shared Function getItemIDQualifyID(initString As String) As String
        If initString.Length >= 50 Then
            initString = initString.Substring(0, 49)
        End If
        Return initString
    End Function

    ''' <summary>
    ''' Picks the float label by language: 0 gives entry 0, 1 gives entry 1, and 2 joins entry 1 and
    ''' entry 0 with a space. Any other value falls back to entry 0.
    ''' </summary>
    Public Shared Function getFloatName(initLang As Integer) As String
        Dim name As String = defineVariable.floatName.vName(0)
        If initLang = 0 Then
            name = defineVariable.floatName.vName(0)
        ElseIf initLang = 1 Then
            name = defineVariable.floatName.vName(1)
        ElseIf initLang = 2 Then
            name = defineVariable.floatName.vName(1) & " " & defineVariable.floatName.vName(0)
        End If
        Return name
    End Function

    ''' <summary>
    ''' Replaces the literal "Float Bar" with the language-0 float name plus " Bar". The match is
    ''' case-sensitive, so other spellings pass through unchanged.
    ''' </summary>
    Public Shared Function getFloatBarName(initTableName As String) As String
        Dim tableName As String = initTableName
        If initTableName.Contains("Float Bar") Then
            tableName = tableName.Replace("Float Bar", getFloatName(0) & " Bar")
        End If
        Return tableName
    End Function

    ''' <summary>
    ''' Resolves a table name from order table XML for printing. If getTableName throws, the raw XML
    ''' text is kept and still gets the same Float Bar replacement.
    ''' </summary>
    Public Shared Function getTableNameForPrint(initOrderTableXml As String) As String
        Dim orderTableName As String = initOrderTableXml
        Try
            orderTableName = getTableName(initOrderTableXml)


        Catch ex As Exception

        End Try
        If orderTableName.Contains("Float Bar") Then
            orderTableName = orderTableName.Replace("Float Bar", getFloatName(0) & " Bar")
        End If
        Return orderTableName

    End Function

    ''' <summary>
    ''' Returns surcharge label 1 for language 1 and label 0 for every other value.
    ''' </summary>
    Public Shared Function getSurchargeName(initLang As Integer) As String
        Dim name As String = defineVariable.surchargeName.vName(0)
        If initLang = 0 Then
            name = defineVariable.surchargeName.vName(0)
        ElseIf initLang = 1 Then
            name = defineVariable.surchargeName.vName(1)

        End If
        Return name
    End Function

    ''' <summary>
    ''' Builds a gift-card sale order by starting from buildNewOrder and then clearing automatic
    ''' charges, VIP discount, tax and discount. setAppVersion is applied last, after all overrides.
    ''' </summary>
    Public Shared Function buildNewOrderGiftCard(initID As String, initOrderType As String, initAppVersion As String) As order
        'Khoi tao order moi
        Dim currentOrder As order = buildNewOrder(initID, initOrderType)
        'Fix
        currentOrder.vStrSurcharge = ""
        currentOrder.vIsAutoTip = False
        currentOrder.vIsAutoMiscCharge = False
        'Fix vip
        currentOrder.vVipDiscount = 0
        currentOrder.vVipDiscountRate = 0
        currentOrder.vIsVipByPercentage = False
        ' The same setup as buildNewOrderReservation except for vTypeOrder: giftcardSellOrder here,
        ' bookingOrder there. Tax, surcharge, VIP and discount are all zeroed.
        currentOrder.vTypeOrder = defineVariable.typeOfOrder.giftcardSellOrder

        'Fix tax
        currentOrder.vTaxRate = 0
        'coupon
        currentOrder.vIsDiscountByPercent = False
        currentOrder.vDiscountRate = 0
        currentOrder.vDiscount = 0
        'Fix app version
        currentOrder.setAppVersion(initAppVersion)
        Return currentOrder
    End Function
    ''' <summary>
    ''' Builds a booking order with the same overrides as the gift-card builder, starting from
    ''' buildNewOrder and applying setAppVersion last.
    ''' </summary>
    Public Shared Function buildNewOrderReservation(initID As String, initOrderType As String, initAppVersion As String) As order
        'Khoi tao order moi
        Dim currentOrder As order = buildNewOrder(initID, initOrderType)
        'Fix
        currentOrder.vStrSurcharge = ""
        currentOrder.vIsAutoTip = False
        currentOrder.vIsAutoMiscCharge = False
        'Fix vip
        currentOrder.vVipDiscount = 0
        currentOrder.vVipDiscountRate = 0
        currentOrder.vIsVipByPercentage = False
        currentOrder.vTypeOrder = defineVariable.typeOfOrder.bookingOrder

        'Fix tax
        currentOrder.vTaxRate = 0
        'coupon
        currentOrder.vIsDiscountByPercent = False
        currentOrder.vDiscountRate = 0
        currentOrder.vDiscount = 0
        'Fix app version
        currentOrder.setAppVersion(initAppVersion)
        Return currentOrder
    End Function

    ''' <summary>
    ''' Applies the store's first-order coupon to an order when that feature is enabled and
    ''' recomputes the order's totals.
    ''' </summary>
    Public Shared Sub setFirstOrderUseCouponFOrNewUser(ByRef initOrder As order, initRst As storeInfo)

        ' When the store flag is off, the order is left untouched and no recalculation happens.
        If initRst.vIsFirstOrderUseCouponForNewUser Then
            ' The percent form stores a fraction of the percentage rounded to 2 places and zeroes
            ' the fixed amount; the amount form does the reverse.
            If initRst.vStrFirstOrderCouponPerOrAmt.Contains("%") Then
                initOrder.vIsCouponByPercent = True
                initOrder.vCoupon = 0
                initOrder.vCouponRate = posCommonApi.myMathRound(posCommonApi.Val(posCommonApi.getPercentageOff(initRst.vStrFirstOrderCouponPerOrAmt)), 2) / 100
            Else
                initOrder.vIsCouponByPercent = False
                initOrder.vCoupon = posCommonApi.myMathRound(posCommonApi.Val(initRst.vStrFirstOrderCouponPerOrAmt), 2)
                initOrder.vCouponRate = 0
            End If

            ' getTypeCouponName names this type "First Order".
            initOrder.setCouponType(typeCoupon.firstOrderCouponForNewUser)
            ' Totals are recomputed right away so the coupon just set is reflected in the order's
            ' amounts.
            initOrder.calculateOrder()
        End If

    End Sub
End Class

' Loads one terminal's settings from the terminal table row with ID 0 into a new terminalInfo and
' returns it. Fixed columns are read directly first. Then the xmlSetting column is stored, and
' most later settings are pulled out of that text by tag name through getSingleTagXml, so
' xmlSetting has to be assigned before any tag lookup runs. Optional reads are grouped in their
' own Try blocks, so a failing group only leaves its own fields at their initial values. A failure
' in the query or in the required columns discards everything and returns a fresh terminalInfo
' after reporting through displayError. Besides the returned object, the method also refreshes
' allKeyPadKitchenDisplay from the kitchen display keypad setting.
Imports System.Text
Imports System.Data.Common
Imports POSLink2.Printer
Imports POSLink2

Partial Public Class dbService

#Region "Get setting"

    ''' <summary>
    ''' Takes no arguments. The provider comes from DBfactory and the connection string from
    ''' terminalConString, both reached as members of this partial class. Every path returns a
    ''' terminalInfo: either the one filled from the row, or a freshly constructed one after an
    ''' error has been reported.
    ''' </summary>
    Public Function getStoreTerminalSetting() As terminalInfo
        Dim stringBuilder As New StringBuilder
        ' Created before the query runs, so a query that returns no rows still yields an object
        ' holding terminalInfo's initial values rather than Nothing.
        Dim result As New terminalInfo

        ' A new connection object is built on each call. A newly created DbConnection starts in
        ' the Closed state, and the state saved below depends on that to decide whether the
        ' Finally block closes it.
        Dim DbConnection = DBfactory.CreateConnection()
        DbConnection.ConnectionString = terminalConString
        Dim dbCommand = DbConnection.CreateCommand
        dbCommand.CommandType = CommandType.Text
        dbCommand.Connection = DbConnection

        ' The loop below copies every returned row into the same result object. With several
        ' matches the last row's values win. With no rows, nothing is assigned and
        ' allKeyPadKitchenDisplay is left as it was.
        stringBuilder.Append("SELECT * FROM [terminal] where ID = 0")

        dbCommand.CommandText = stringBuilder.ToString
        ' Saved before opening, so the Finally block closes the connection only if this method
        ' opened it. Because the connection was just created, this value is Closed and the
        ' connection is closed at the end.
        Dim previousConnectionState = DbConnection.State
        Dim DBReader As DbDataReader = Nothing
        Try
            If DbConnection.State = ConnectionState.Closed Then DbConnection.Open()

            ' Runs after the connection is open and the command text is final, and before the
            ' reader is created.
            qualifyParameterDBCommand(dbCommand)

            ' With CommandBehavior.Default, closing the reader does not close the connection,
            ' which is why the Finally block closes the connection separately.
            DBReader = dbCommand.ExecuteReader(CommandBehavior.Default)

            Do While DBReader.Read

                With result
                    ' This read and the fixed-column reads down to backOffice sit outside any
                    ' inner Try. A missing column or a failed conversion here jumps to the outer
                    ' Catch, which discards every value gathered so far.
                    .vID = DBReader.Item("ID")

                    .vIntCallerIDPort1 = DBReader.Item("callerID1Port")
                    .vIntCallerIDPort2 = DBReader.Item("callerID2Port")
                    .vStrCallerIDPort1CMD = DBReader.Item("callerID1CMD")
                    .vStrCallerIDPort2CMD = DBReader.Item("callerID2CMD")
                    .vEnableMappoint = DBReader.Item("enableMapPoint")
                    .vTerminalNo = DBReader.Item("terminalNo")
                    ' ToString turns a database null into an empty string, so these string fields
                    ' get text even for null columns. The reads above that have no ToString hand
                    ' the raw value, DBNull included, to the field's own conversion.
                    .vSqlServerName = DBReader.Item("sqlServerName").ToString()
                    .vSqlPassword = DBReader.Item("sqlPassword").ToString()
                    .vSqlUserName = DBReader.Item("sqlUserName").ToString()
                    .vEmployeeConString = DBReader.Item("employeeConString").ToString()
                    .vCustomerConString = DBReader.Item("customerConString").ToString()
                    .vTransactionConString = DBReader.Item("transactionConString").ToString()
                    .vRestaurnatConString = DBReader.Item("restaurantConString").ToString()
                    .vReceiptPrinterLang = DBReader.Item("receiptPrinterLang")
                    .vPackingPrinterLang = DBReader.Item("packingPrinterLang")
                    .vReceiptPrinterShrinkX = DBReader.Item("receiptShrinkX")
                    .vPackingPrinterShrinkX = DBReader.Item("packingSrhinkX")
                    .vIntWhoCallerIDPort = DBReader.Item("whoCallerIDPort")
                    .vdefaultMaskLang = DBReader.Item("defaultMaskLang")
                    .vLetter1 = DBReader.Item("letter1").ToString()
                    .vLetter2 = DBReader.Item("letter2").ToString()
                    .vLetter3 = DBReader.Item("letter3").ToString()
                    .vLetter4 = DBReader.Item("letter4").ToString()
                    .vLetter5 = DBReader.Item("letter5").ToString()
                    .vLetter6 = DBReader.Item("letter6").ToString()
                    .vLetter7 = DBReader.Item("letter7").ToString()
                    .vLetter8 = DBReader.Item("letter8").ToString()
                    .vPackingPrinterName = DBReader.Item("packingPrinterName").ToString()
                    .vReceiptPrinterName = DBReader.Item("receiptPrinterName").ToString()
                    .vRunnerPrinterName = DBReader.Item("runnerPrinterName").ToString()

                    ' These three columns pass through valDB with 0 as the second argument,
                    ' instead of being assigned raw like the language and shrink columns above.
                    .vRunnerPrinterLang = valDB(DBReader.Item("runnerPrinterLang"), 0)
                    .vRunnerPrinterShrinkX = valDB(DBReader.Item("runnerPrinterShrinkX"), 0)
                    .vNotAllowToPay = valDB(DBReader.Item("notAllowToPay"), 0)

                    .vBackOffice = DBReader.Item("backOffice").ToString()

                    ' The version column is optional. If reading it throws, the exception is
                    ' swallowed and vDBVersion keeps its initial value.
                    Try
                        .vDBVersion = DBReader.Item("DBVersion").ToString()
                    Catch ex As Exception

                    End Try

                    Try
                        ' Every getSingleTagXml call below searches .vXmlSetting, so this
                        ' assignment must come first. If the column read fails, all the tag
                        ' lookups run against the field's initial value instead.
                        .vXmlSetting = DBReader.Item("xmlSetting").ToString()
                    Catch ex As Exception

                    End Try
                    Try
                        .vAutoBumpAfterNMinutes = valDB(DBReader.Item("autoBumpNMinutes"), 0)
                    Catch ex As Exception

                    End Try
                    Try
                        ' Only emptiness is tested. An empty string, or a database null (whose
                        ' ToString is empty), sets vIsHDDInfo to True. Any other text sets it to
                        ' False, and a missing testDD column also gives False through the Catch.
                        Dim tempTestForDD = DBReader.Item("testDD").ToString()
                        If tempTestForDD = "" Then
                            .vIsHDDInfo = True
                        Else
                            .vIsHDDInfo = False
                        End If
                    Catch ex As Exception
                        .vIsHDDInfo = False
                    End Try


                    Try
                        ' Val parses the leading number of the tag text. For example, text 1 gives
                        ' 1, and text that does not start with a number gives 0. The fallback 2
                        ' applies only when getSingleTagXml or Val throws.
                        .vCashDrawerSetting = Val(getSingleTagXml(.vXmlSetting, "DRW"))
                    Catch ex As Exception
                        .vCashDrawerSetting = 2
                    End Try

                    Try
                        ' The three color flags share one Try. If the receipt lookup or its
                        ' conversion throws, the packing and runner flags are not read and keep
                        ' their initial values.
                        .vIsColorForReceipt = getSingleTagXml(.vXmlSetting, "ReC")
                        .vIsColorForPacking = getSingleTagXml(.vXmlSetting, "PaC")
                        .vIsColorForRunner = getSingleTagXml(.vXmlSetting, "RuC")
                    Catch ex As Exception

                    End Try
                    Try
                        .vIsAutoPrintWebOrder = getSingleTagXml(.vXmlSetting, "WebP")
                    Catch ex As Exception

                    End Try


                    Try
                        .vIsShowOpenCashDrawerAtPaymentResult = getSingleTagXml(.vXmlSetting, "ODRWP")
                    Catch ex As Exception

                    End Try

                    Try
                        ' Kitchen display settings are split across two Try blocks. A failure here
                        ' does not stop the hide-button, auto-start and keypad reads in the next
                        ' block.
                        .vPrinterNameForKitchenDisplay = getSingleTagXml(.vXmlSetting, "PKD")
                        .vUseKitchenDisplayForFront = getSingleTagXml(.vXmlSetting, "UKDF")
                    Catch ex As Exception

                    End Try
                    Try
                        .vHideOtherButtonForKitchenDisplay = getSingleTagXml(.vXmlSetting, "HOBKD")
                        .vAutoStartKitchenDisplay = getSingleTagXml(.vXmlSetting, "ASKD")
                        .vStrKitchenDisplayKeyPad = getSingleTagXml(.vXmlSetting, "AKDKP")
                    Catch ex As Exception

                    End Try
                    Try
                        ' An empty keypad string is replaced by a built-in default of KDKP0
                        ' through KDKP9 entries before parsing. The replacement is stored back
                        ' into vStrKitchenDisplayKeyPad, so the returned object carries the same
                        ' text that was parsed. Writing through result here changes the same
                        ' object that the With block targets.
                        If result.vStrKitchenDisplayKeyPad = "" Then
                            result.vStrKitchenDisplayKeyPad = "<KDKP0>36</KDKP0>" +
                            "<KDKP1>46</KDKP1>" +
                            "<KDKP2>40</KDKP2>" +
                            "<KDKP3>38</KDKP3>" +
                            "<KDKP4>34</KDKP4>" +
                            "<KDKP5>33</KDKP5>" +
                            "<KDKP6>39</KDKP6>" +
                            "<KDKP7>37</KDKP7>" +
                            "<KDKP8>27</KDKP8>" +
                            "<KDKP9>35</KDKP9>"
                        End If
                        ' allKeyPadKitchenDisplay is neither a field of result nor a local
                        ' variable, so its new value outlives this call and replaces whatever was
                        ' there before. If parsing throws, the earlier value stays.
                        allKeyPadKitchenDisplay = getKitchenDisplayKeyPad(result.vStrKitchenDisplayKeyPad)
                    Catch ex As Exception

                    End Try
                    Try
                        .vCashDrawerCode = getSingleTagXml(.vXmlSetting, "CDCode")
                    Catch ex As Exception

                    End Try
                    Try
                        .vIsUseSecondDisplay = getSingleTagXml(.vXmlSetting, "USeDisp")
                        .vSecondDisplaylImageInterval = getSingleTagXml(.vXmlSetting, "USeDispNSInter")
                    Catch ex As Exception

                    End Try
                    Try

                        ' The two measure-unit writes index into vScaleMeasureUnit, so that array
                        ' must already exist with at least two elements. Otherwise the exception
                        ' skips the serial scale reads, the weight timeout and vStayLastOrderType
                        ' in this block.
                        .vIsUseScale = getSingleTagXml(.vXmlSetting, "useScale")
                        .vScaleUseServicesName = getSingleTagXml(.vXmlSetting, "SOScale")
                        .vScaleLogicalName = getSingleTagXml(.vXmlSetting, "SLNScale")
                        .vScaleMeasureUnit(0) = getSingleTagXml(.vXmlSetting, "SLMUnitN1")

                        .vScaleMeasureUnit(1) = getSingleTagXml(.vXmlSetting, "SLMUnitN2")

                        .vSerialPortScale = getSingleTagXml(.vXmlSetting, "SePSC")
                        .vIsSerialScale = getSingleTagXml(.vXmlSetting, "isSeSC")
                        .vScaleWeightTimeOutInSecond = getSingleTagXml(.vXmlSetting, "SWTOSC")
                        .vStayLastOrderType = getSingleTagXml(.vXmlSetting, "STLOT")

                    Catch ex As Exception

                    End Try
                    Try
                        .vMy911ClientName = getSingleTagXml(.vXmlSetting, "911CName")
                        .vMy911JournalDir = getSingleTagXml(.vXmlSetting, "911JDir")
                        .vMy911MessageDir = getSingleTagXml(.vXmlSetting, "911MesDir")
                        .vMy911ServerName = getSingleTagXml(.vXmlSetting, "911SerName")
                        .vMy911StationID = getSingleTagXml(.vXmlSetting, "911StID")

                        ' The nested vMy911CfgSetting receives copies of the five values read just
                        ' above. Because the copying follows all five lookups in the same Try, a
                        ' failure in any one lookup leaves every nested setting at its initial
                        ' value.
                        .vMy911CfgSetting.vClientName = .vMy911ClientName
                        .vMy911CfgSetting.vJournalDir = .vMy911JournalDir
                        .vMy911CfgSetting.vMessageDir = .vMy911MessageDir
                        .vMy911CfgSetting.vServerName = .vMy911ServerName
                        .vMy911CfgSetting.vStationID = .vMy911StationID
                    Catch ex As Exception

                    End Try
                    Try
                        .vAlwayAskEnterRewardIDBeforePay = getSingleTagXml(.vXmlSetting, "AAskRID")
                        .vDoNotPrintRewardReceipt = getSingleTagXml(.vXmlSetting, "DNotPRID")
                    Catch ex As Exception

                    End Try
                    Try
                        .vDoNotPlaySoundForVideoForSecondDisplay = getSingleTagXml(.vXmlSetting, "doNotPlaySoundFSD")
                        .vUseVideoForSecondDisplay = getSingleTagXml(.vXmlSetting, "useVideoFSD")
                        .vVideoPathForSecondDisplay = getSingleTagXml(.vXmlSetting, "videoPathFSD")
                    Catch ex As Exception

                    End Try
                    Try
                        .vSecondDisplayLanguage = Val(getSingleTagXml(.vXmlSetting, "sDisplayLanguage"))
                    Catch ex As Exception

                    End Try
                    Try
                        .vUseLanguageDatabase = getSingleTagXml(.vXmlSetting, "useLDatabase")
                        .vuseUserInterfaceSetting = getSingleTagXml(.vXmlSetting, "useUISetting")
                        .vDoNotTurnOffFirewall = getSingleTagXml(.vXmlSetting, "doNotTurnOffFirewall")
                    Catch ex As Exception

                    End Try
                    Try
                        ' Val gives a number for vTypeInputDish even from non-numeric text. The
                        ' auto-start flag that follows relies on implicit conversion of the
                        ' returned text instead.
                        .vTypeInputDish = Val(getSingleTagXml(.vXmlSetting, "typeInputDish"))
                        .vUsePackingDisplayForKitchenAtAutoStartUp = getSingleTagXml(.vXmlSetting, "packingDisplayAutoStartup")

                    Catch ex As Exception

                    End Try
                    Try
                        .vAlwayOpenCashDrawer = Val(getSingleTagXml(.vXmlSetting, "alwayOpenCashDrawer"))
                    Catch ex As Exception

                    End Try
                    Try
                        .vScanner1LogicalName = getSingleTagXml(.vXmlSetting, "scanner1LogicalName")
                        .vScanner1UseServicesName = getSingleTagXml(.vXmlSetting, "scanner1UseServicesName")
                    Catch ex As Exception

                    End Try
                    Try
                        .vDoNotBroadcaseCallerID = getSingleTagXml(.vXmlSetting, "doNotBroadcaseCallerID")
                        .vDoNotBroadCaseCallerIDThisTerminal = getSingleTagXml(.vXmlSetting, "doNotBroadCaseCallerIDThisTerminal")
                        .vEnableCallerIDDebugMode = getSingleTagXml(.vXmlSetting, "enableCallerIDDebugMode")
                    Catch ex As Exception

                    End Try
                    Try
                        .vDoNotUseCreditCardThisTerminalOnly = getSingleTagXml(.vXmlSetting, "doNotUseCreditCardThisTerminalOnly")
                        ' This shares a Try with the credit card flag above, so if that lookup
                        ' throws, the caller ID port stays at its initial value.
                        .vIntYesCallerIDComPort = getSingleTagXml(.vXmlSetting, "intYesCallerIDComPort")
                    Catch ex As Exception

                    End Try
                    Try
                        .vInvoiceRollPrinterName = getSingleTagXml(.vXmlSetting, "invoiceRollPrinterName")
                        .vDoNotPrintGiftCardReceipt = getSingleTagXml(.vXmlSetting, "doNotPrintGiftCardReceipt")
                        .vReceiptDishNameFontSize = getSingleTagXml(.vXmlSetting, "receiptDishNameFontSize")
                        .vPackingDishNameFontSize = getSingleTagXml(.vXmlSetting, "packingDishNameFontSize")
                        .vRunnerDishNameFontSize = getSingleTagXml(.vXmlSetting, "runnerDishNameFontSize")
                        .vAllowCriticalSetting = getSingleTagXml(.vXmlSetting, "allowCriticalSetting")
                    Catch ex As Exception

                    End Try
                    Try
                        ' The four logo offsets are parsed with Val, so non-numeric tag text gives
                        ' 0 rather than a conversion exception. Because they are read in order, a
                        ' throwing lookup still skips the offsets after it.
                        .vPrintLogoHeight = Val(getSingleTagXml(.vXmlSetting, "printLogoHeight"))
                        .vPrintLogoLeft = Val(getSingleTagXml(.vXmlSetting, "printLogoLeft"))
                        .vPrintLogoHeightPacking = Val(getSingleTagXml(.vXmlSetting, "printLogoHeightPacking"))
                        .vPrintLogoLeftPacking = Val(getSingleTagXml(.vXmlSetting, "printLogoLeftPacking"))
                    Catch ex As Exception

                    End Try
                    Try
                        .vDoNotShowOrderReceiptOnSecondDisplay = getSingleTagXml(.vXmlSetting, "doNotShowOrderReceiptOnSecondDisplay")
                        .vTotalUsbBoxCallerIDChannelNo = Val(getSingleTagXml(.vXmlSetting, "totalUsbBoxCallerIDChannelNo"))
                    Catch ex As Exception

                    End Try
                    Try
                        ' This single Try covers more than a hundred settings. The first lookup or
                        ' implicit conversion that throws leaves that setting, and every later one
                        ' in the block, at terminalInfo's initial values. The fallbacks applied
                        ' after the block then cover several of those fields: the cash drawer
                        ' logical name, the refresh rates, the broadcast address and port, and the
                        ' self-order printer.
                        .vTypeScale = Val(getSingleTagXml(.vXmlSetting, "typeScale"))
                        .visShowAlertButton = getSingleTagXml(.vXmlSetting, "isShowAlertButton")

                        .vEnableShowOrderTypeForPackingKitchenDisplay = getSingleTagXml(.vXmlSetting, "enableShowOrderTypeForPackingKitchenDisplay")

                        .vIsShowToGoPackingOrderForKitchenDisplay = getSingleTagXml(.vXmlSetting, "isShowToGoPackingOrderForKitchenDisplay")
                        .vMousePenType = getSingleTagXml(.vXmlSetting, "mousePenType")
                        .vMousePenPath = getSingleTagXml(.vXmlSetting, "mousePenPath")
                        .vUseESCPOSForDisplayLine = getSingleTagXml(.vXmlSetting, "useESCPOSForDisplayLine")
                        .vPosLinkCommType = getSingleTagXml(.vXmlSetting, "posLinkCommType")
                        .vPosLinkTimeOut = getSingleTagXml(.vXmlSetting, "posLinkTimeOut")
                        .vPosLinkSerialPort = getSingleTagXml(.vXmlSetting, "posLinkSerialPort")
                        .vPosLinkDestPort = getSingleTagXml(.vXmlSetting, "posLinkDestPort")
                        .vPosLinkDestIP = getSingleTagXml(.vXmlSetting, "posLinkDestIP")

                        .vBackupSqlServerName = getSingleTagXml(.vXmlSetting, "backupSqlServerName")
                        .vCopyMenuToBackupSqlServerName = getSingleTagXml(.vXmlSetting, "copyMenuToBackupSqlServerName")
                        .vIsUseBackupNow = getSingleTagXml(.vXmlSetting, "isUseBackupNow")
                        .vIsAutoAction = getSingleTagXml(.vXmlSetting, "isAutoAction")
                        .vIsAutoFixPrinter = getSingleTagXml(.vXmlSetting, "isAutoFixPrinter")
                        .vCashDrawer1LogicalName = getSingleTagXml(.vXmlSetting, "cashDrawer1LogicalName")
                        .vCashDrawer1UseServicesName = getSingleTagXml(.vXmlSetting, "cashDrawer1UseServicesName")
                        .vMsrLogicalName = getSingleTagXml(.vXmlSetting, "msrLogicalName")
                        .vMsrUseServicesName = getSingleTagXml(.vXmlSetting, "msrUseServicesName")
                        .vLineDisplayLogicalName = getSingleTagXml(.vXmlSetting, "lineDisplayLogicalName")
                        .vLineDisplayUseServicesName = getSingleTagXml(.vXmlSetting, "lineDisplayUseServicesName")
                        .vDoNotCloseComPortForScaleAfterOpen = getSingleTagXml(.vXmlSetting, "doNotCloseComPortForScaleAfterOpen")
                        .vDoNotClearPrinterDocumentAtStartUp = getSingleTagXml(.vXmlSetting, "doNotClearPrinterDocumentAtStartUp")
                        .vIsDisableTestDBConnectAtStartUp = getSingleTagXml(.vXmlSetting, "isDisableTestDBConnectAtStartUp")
                        .vSqlCommandTimeOut = getSingleTagXml(.vXmlSetting, "sqlCommandTimeOut")
                        .vPrintFontSizePlusOverride = getSingleTagXml(.vXmlSetting, "printFontSizePlusOverride")
                        .vShrinkXOverride = getSingleTagXml(.vXmlSetting, "shrinkXOverride")
                        .vDoNotShowCloseOut = getSingleTagXml(.vXmlSetting, "doNotShowCloseOut")
                        .vDoNotShowDailyReport = getSingleTagXml(.vXmlSetting, "doNotShowDailyReport")
                        .vCashDrawerSerialPort = getSingleTagXml(.vXmlSetting, "cashDrawerSerialPort")
                        .vDoNotDetectCashdrawerStatus = getSingleTagXml(.vXmlSetting, "doNotDetectCashdrawerStatus")
                        .vPoleDisplayClearScreenCmd = getSingleTagXml(.vXmlSetting, "poleDisplayClearScreenCmd")
                        .vPoleDisplayInitialCmd = getSingleTagXml(.vXmlSetting, "poleDisplayInitialCmd")
                        .vPoleDisplayNewLine = getSingleTagXml(.vXmlSetting, "poleDisplayNewLine")
                        .vDvrTextInsertTcpIpAddress = getSingleTagXml(.vXmlSetting, "dvrTextInsertTcpIpAddress")
                        .vDvrTextInsertTcpIpPort = getSingleTagXml(.vXmlSetting, "dvrTextInsertTcpIpPort")
                        .vDvrTextInsertTcpIpDeviceID = getSingleTagXml(.vXmlSetting, "dvrTextInsertTcpIpDeviceID")
                        .vIsUseMultiLanguageFile = getSingleTagXml(.vXmlSetting, "isUseMultiLanguageFile")
                        .vIsShowStayPackingOrderForKitchenDisplay = getSingleTagXml(.vXmlSetting, "isShowStayPackingOrderForKitchenDisplay")
                        .vIsShowPickupPackingOrderForKitchenDisplay = getSingleTagXml(.vXmlSetting, "isShowPickupPackingOrderForKitchenDisplay")
                        .vIsShowDeliverPackingOrderForKitchenDisplay = getSingleTagXml(.vXmlSetting, "isShowDeliverPackingOrderForKitchenDisplay")
                        .vStoreIDForStoreInfo = getSingleTagXml(.vXmlSetting, "storeIDForStoreInfo")
                        .vIsShowMultiStoreScreen = getSingleTagXml(.vXmlSetting, "isShowMultiStoreScreen")
                        .vIsReplaceStoreIDByTerminalStoreID = getSingleTagXml(.vXmlSetting, "isReplaceStoreIDByTerminalStoreID")
                        .vIsShowSecondDisplayForReservation = getSingleTagXml(.vXmlSetting, "isShowSecondDisplayForReservation")
                        .vDoNotCorrectSystemTimeAfterPosStartUp = getSingleTagXml(.vXmlSetting, "doNotCorrectSystemTimeAfterPosStartUp")
                        .vIsTerminalOnlyForEMenu = getSingleTagXml(.vXmlSetting, "isTerminalOnlyForEMenu")
                        .vEnableEMenuButton = getSingleTagXml(.vXmlSetting, "enableEMenuButton")
                        .vEnableEMenuButtonPlaceOrder = getSingleTagXml(.vXmlSetting, "enableEMenuButtonPlaceOrder")
                        .vFireFoxOrXulRunnerDir = getSingleTagXml(.vXmlSetting, "fireFoxOrXulRunnerDir")
                        .vOtherScheduleLink = getSingleTagXml(.vXmlSetting, "otherScheduleLink")
                        .vNMinuteTurnOtherColorForKitchenDisplay = getSingleTagXml(.vXmlSetting, "nMinuteTurnOtherColorForKitchenDisplay")
                        .vChargeProSetupString = getSingleTagXml(.vXmlSetting, "chargeProSetupString")
                        .vIsUseTerminalForShortReport = getSingleTagXml(.vXmlSetting, "isUseTerminalForShortReport")

                        .vPosLinkIsUseSignature = getSingleTagXml(.vXmlSetting, "posLinkIsUseSignature")
                        .vPosLinkIsShowSignature = getSingleTagXml(.vXmlSetting, "posLinkIsShowSignature")
                        .vPosLinkTurnOnLog = getSingleTagXml(.vXmlSetting, "posLinkTurnOnLog")
                        .vLimitFunction = getSingleTagXml(.vXmlSetting, "limitFunction")
                        .vUseRemotePrinting = getSingleTagXml(.vXmlSetting, "useRemotePrinting")
                        .vIsChangeEMenuButtonToSelfOrder = getSingleTagXml(.vXmlSetting, "isChangeEMenuButtonToSelfOrder")
                        .vPosLinkOverideDuplicatedTran = getSingleTagXml(.vXmlSetting, "posLinkOverideDuplicatedTran")
                        .vPosLinkDeviceSnEncrypt = getSingleTagXml(.vXmlSetting, "posLinkDeviceSnEncrypt")
                        .vTypeMap = getSingleTagXml(.vXmlSetting, "typeMap")
                        .vSelfOrderAssignTable = getSingleTagXml(.vXmlSetting, "selfOrderAssignTable")
                        .vSelfOrderDineInOnly = getSingleTagXml(.vXmlSetting, "selfOrderDineInOnly")
                        .vSelfOrderPayInCounter = getSingleTagXml(.vXmlSetting, "selfOrderPayInCounter")
                        .vSelfOrderSendToKitchenAfterPayAtCounter = getSingleTagXml(.vXmlSetting, "selfOrderSendToKitchenAfterPayAtCounter")
                        .vSelfOrderDoNotShowDeliveryOrderType = getSingleTagXml(.vXmlSetting, "selfOrderDoNotShowDeliveryOrderType")
                        .vSelfOrderDoNotShowPickupOrderType = getSingleTagXml(.vXmlSetting, "selfOrderDoNotShowPickupOrderType")
                        .vSelfOrderDoNotShowStayOrderType = getSingleTagXml(.vXmlSetting, "selfOrderDoNotShowStayOrderType")
                        .vSelfOrderDoNotShowTogoOrderType = getSingleTagXml(.vXmlSetting, "selfOrderDoNotShowTogoOrderType")
                        .vNMinuteTurnOtherColorForKitchenDisplaySecondTime = getSingleTagXml(.vXmlSetting, "nMinuteTurnOtherColorForKitchenDisplaySecondTime")
                        .vIsUseNMinuteTurnOtherColorForKitchenDisplayByOrderType = getSingleTagXml(.vXmlSetting, "isUseNMinuteTurnOtherColorForKitchenDisplayByOrderType")
                        .vNMinuteTurnOtherColorForKitchenDisplayDelivery = getSingleTagXml(.vXmlSetting, "nMinuteTurnOtherColorForKitchenDisplayDelivery")
                        .vNMinuteTurnOtherColorForKitchenDisplayPickUp = getSingleTagXml(.vXmlSetting, "nMinuteTurnOtherColorForKitchenDisplayPickUp")
                        .vNMinuteTurnOtherColorForKitchenDisplayStay = getSingleTagXml(.vXmlSetting, "nMinuteTurnOtherColorForKitchenDisplayStay")
                        .vNMinuteTurnOtherColorForKitchenDisplayToGo = getSingleTagXml(.vXmlSetting, "nMinuteTurnOtherColorForKitchenDisplayToGo")
                        .vNMinuteTurnOtherColorForKitchenDisplayDineIn = getSingleTagXml(.vXmlSetting, "nMinuteTurnOtherColorForKitchenDisplayDineIn")
                        .vNMinuteTurnOtherColorForKitchenDisplayBar = getSingleTagXml(.vXmlSetting, "nMinuteTurnOtherColorForKitchenDisplayBar")
                        .vNMinuteTurnOtherColorForKitchenDisplayDeliverySecondTime = getSingleTagXml(.vXmlSetting, "nMinuteTurnOtherColorForKitchenDisplayDeliverySecondTime")
                        .vNMinuteTurnOtherColorForKitchenDisplayPickUpSecondTime = getSingleTagXml(.vXmlSetting, "nMinuteTurnOtherColorForKitchenDisplayPickUpSecondTime")
                        .vNMinuteTurnOtherColorForKitchenDisplayStaySecondTime = getSingleTagXml(.vXmlSetting, "nMinuteTurnOtherColorForKitchenDisplayStaySecondTime")
                        .vNMinuteTurnOtherColorForKitchenDisplayToGoSecondTime = getSingleTagXml(.vXmlSetting, "nMinuteTurnOtherColorForKitchenDisplayToGoSecondTime")
                        .vNMinuteTurnOtherColorForKitchenDisplayDineInSecondTime = getSingleTagXml(.vXmlSetting, "nMinuteTurnOtherColorForKitchenDisplayDineInSecondTime")
                        .vNMinuteTurnOtherColorForKitchenDisplayBarSecondTime = getSingleTagXml(.vXmlSetting, "nMinuteTurnOtherColorForKitchenDisplayBarSecondTime")
                        .vTurnInOtherColorAfterNMinuteColor = getSingleTagXml(.vXmlSetting, "turnInOtherColorAfterNMinuteColor")
                        .vTurnInOtherColorAfterNMinuteColorSecondTime = getSingleTagXml(.vXmlSetting, "turnInOtherColorAfterNMinuteColorSecondTime")
                        .vNSecondRefreshRateForKitchenDisplay = getSingleTagXml(.vXmlSetting, "nSecondRefreshRateForKitchenDisplay")
                        .vIsShowReportButtonOnMainScreen = getSingleTagXml(.vXmlSetting, "isShowReportButtonOnMainScreen")
                        .vIsAcceptCreditCardOnlyForThisTerminal = getSingleTagXml(.vXmlSetting, "isAcceptCreditCardOnlyForThisTerminal")
                        .vIsUseCallingNoScreenOnly = getSingleTagXml(.vXmlSetting, "isUseCallingNoScreenOnly")
                        .vClearCallingNoScreenStatusAfterNMinutes = getSingleTagXml(.vXmlSetting, "clearCallingNoScreenStatusAfterNMinutes")
                        .vCallingNoNSecondRefreshRate = getSingleTagXml(.vXmlSetting, "callingNoNSecondRefreshRate")
                        ' The tag is looked up under its name exactly as written, including the
                        ' leading v, so the stored XML must use that same name.
                        .vSelfOrderAddCartSpeed = getSingleTagXml(.vXmlSetting, "vSelfOrderAddCartSpeed")
                        .vIsUseDorlerelPosService = getSingleTagXml(.vXmlSetting, "isUseDorlerelPosService")
                        .vPosLinkDeviceSn = getSingleTagXml(.vXmlSetting, "posLinkDeviceSn")
                        .vIsShowProductPicInSecondDisplay = getSingleTagXml(.vXmlSetting, "isShowProductPicInSecondDisplay")
                        .vShowBottonImageForSecondDisplay = getSingleTagXml(.vXmlSetting, "showBottonImageForSecondDisplay")
                        .vAutoMobilePrintingNSecond = getSingleTagXml(.vXmlSetting, "autoMobilePrintingNSecond")
                        .vCallerIDBroadcastIp = getSingleTagXml(.vXmlSetting, "callerIDBroadcastIp")
                        .vCallerIDBroadcastPort = getSingleTagXml(.vXmlSetting, "callerIDBroadcastPort")
                        .vPosLinkDoNotSetHostresponeTimeAtFirsttime = getSingleTagXml(.vXmlSetting, "posLinkDoNotSetHostresponeTimeAtFirsttime")
                        .vSelfOrderdoNotHideSavePassword = getSingleTagXml(.vXmlSetting, "selfOrderdoNotHideSavePassword")
                        .vSelfOrderLayoutType = getSingleTagXml(.vXmlSetting, "selfOrderLayoutType")
                        .vPosLinkPromptTipSelection = getSingleTagXml(.vXmlSetting, "posLinkPromptTipSelection")
                        .vDoNotShowOrderTypeBar = getSingleTagXml(.vXmlSetting, "doNotShowOrderTypeBar")
                        .vDoNotShowOrderTypeDelivery = getSingleTagXml(.vXmlSetting, "doNotShowOrderTypeDelivery")
                        .vDoNotShowOrderTypeDineIn = getSingleTagXml(.vXmlSetting, "doNotShowOrderTypeDineIn")
                        .vDoNotShowOrderTypePickUp = getSingleTagXml(.vXmlSetting, "doNotShowOrderTypePickUp")
                        .vDoNotShowOrderTypeStay = getSingleTagXml(.vXmlSetting, "doNotShowOrderTypeStay")
                        .vDoNotShowOrderTypeToGo = getSingleTagXml(.vXmlSetting, "doNotShowOrderTypeToGo")
                        .vIsOverRideOrderTypeButton = getSingleTagXml(.vXmlSetting, "isOverRideOrderTypeButton")
                        .vIsShowOnScreenSignatureForSign = getSingleTagXml(.vXmlSetting, "isShowOnScreenSignatureForSign")
                        .vSelfOrderPayByGiftCard = getSingleTagXml(.vXmlSetting, "selfOrderPayByGiftCard")
                        .vIsShowTimeCardButton = getSingleTagXml(.vXmlSetting, "isShowTimeCardButton")
                        .vIsShowSelforderPopupNotification = getSingleTagXml(.vXmlSetting, "isShowSelforderPopupNotification")
                        .vTerminalName = getSingleTagXml(.vXmlSetting, "terminalName")
                        .vStayOnPreSetFoodTypeForInputDish = getSingleTagXml(.vXmlSetting, "stayOnPreSetFoodTypeForInputDish")
                        .vPosLinkDeviceMacAddress = getSingleTagXml(.vXmlSetting, "posLinkDeviceMacAddress")
                        .vServerAllPhyicalNetworkMacAddress = getSingleTagXml(.vXmlSetting, "serverAllPhyicalNetworkMacAddress")
                        .vUsePOSTipSelection = getSingleTagXml(.vXmlSetting, "usePOSTipSelection")
                        .vUseTipPercentageIfEqualGreatAmount = getSingleTagXml(.vXmlSetting, "useTipPercentageIfEqualGreatAmount")
                        .vPOSPoslinkTipAmountStr = getSingleTagXml(.vXmlSetting, "pOSPoslinkTipAmountStr")
                        .vPOSPoslinkTipPercentageStr = getSingleTagXml(.vXmlSetting, "pOSPoslinkTipPercentageStr")
                        .vLaunchOtherApp = getSingleTagXml(.vXmlSetting, "launchOtherApp")
                        .vPosLinkDoNotCheckAuthCodeForAddingTip = getSingleTagXml(.vXmlSetting, "posLinkDoNotCheckAuthCodeForAddingTip")
                        .vSelfOrderReceiptPrinterName = getSingleTagXml(.vXmlSetting, "selfOrderReceiptPrinterName")
                    Catch ex As Exception
                    End Try
                    ' These fallbacks run after all the Try blocks and outside them, so they also
                    ' apply to fields left unset by a block that failed partway. An empty logical
                    ' name becomes cashDrawer.
                    If .vCashDrawer1LogicalName = "" Then
                        .vCashDrawer1LogicalName = "cashDrawer"
                    End If
                    ' The refresh rate has a floor of 15. For example, a stored 10 becomes 15,
                    ' while 30 is kept.
                    If .vNSecondRefreshRateForKitchenDisplay < 15 Then .vNSecondRefreshRateForKitchenDisplay = 15
                    If .vAutoMobilePrintingNSecond < 5 Then .vAutoMobilePrintingNSecond = 15
                    ' An empty broadcast address and a port of 0 are replaced by fixed values, so
                    ' the returned settings carry a non-empty address and a non-zero port even
                    ' when none is stored.
                    If .vCallerIDBroadcastIp = "" Then .vCallerIDBroadcastIp = "255.255.255.255"
                    If .vCallerIDBroadcastPort = 0 Then .vCallerIDBroadcastPort = 3520

                    ' Self-order receipts fall back to the printer name read from
                    ' receiptPrinterName. This also covers the case where the large block above
                    ' failed before reaching selfOrderReceiptPrinterName.
                    If .vSelfOrderReceiptPrinterName = "" Then .vSelfOrderReceiptPrinterName = .vReceiptPrinterName

                End With
            Loop
            ' Closed here once every row has been read, on the success path, before the Finally
            ' block runs.
            DBReader.Close()

        Catch ex As Exception

            ' Replacing result drops any values filled in before the failure, so callers do not
            ' get a mix of stored settings and initial values from this object.
            ' allKeyPadKitchenDisplay may already have been updated by then. The error is reported
            ' through displayError under errorType.sql.
            result = New terminalInfo
            displayError(ex, errorType.sql, True, "", False)

        Finally

            ' Runs on success and failure alike. The reader is closed and the command disposed
            ' on both paths.
            If DBReader IsNot Nothing Then DBReader.Close()
            dbCommand.Dispose()
            ' Closes the connection only when it was Closed before this method opened it, leaving
            ' it in the state the method found it.
            If previousConnectionState = ConnectionState.Closed Then DbConnection.Close()
        End Try

        ' Reached on both paths, returning either the filled object or the fresh one built in the
        ' Catch.
        Return result
    End Function

#End Region

End Class

''' <summary>
''' Holds the settings for one terminal. Every property reads or writes only its own private field.
''' Setters do no validation, clamping, change events or side effects, so setting one value never
''' changes another. Negative numbers, zero and Nothing for strings are all stored as given. The
''' field initializers supply the defaults, except for the few values the constructor overrides.
''' </summary>
Public Class terminalInfo
    ''' <summary>
    ''' The caller ID ports, the Who and Yes caller ID ports and the USB box channel count all start
    ''' at -1, not 0. This -1 is never overwritten by the constructor.
    ''' </summary>
    Private intCallerIDPort1 As Integer = -1
    ''' <summary>
    ''' This is the AT command text kept for caller ID port 1. Port 2 defaults to the identical
    ''' string, and each port's command can be changed on its own.
    ''' </summary>
    Private strCallerIDPort1CMD As String = "AT+VCID=1"
    ''' <summary>
    ''' Port 2 follows port 1 exactly. Both start at -1 with the same AT command text, and the
    ''' constructor assigns each pair again with the same values. A new instance therefore holds two
    ''' identical caller ID configurations until one of the four setters is used.
    ''' </summary>
    Private intCallerIDPort2 As Integer = -1
    Private strCallerIDPort2CMD As String = "AT+VCID=1"
    ''' <summary>
    ''' The Who caller ID port stands apart from ports 1 and 2. It has no command string of its own,
    ''' and the constructor never assigns it, so its starting -1 comes only from this initializer.
    ''' </summary>
    Private intWhoCallerIDPort As Integer = -1
    ''' <summary>
    ''' Of all the fields declared as -1, this is the only one the constructor overwrites. The
    ''' caller ID ports, the Who and Yes ports, the USB box channel count, the station ID and the
    ''' three timeouts still hold -1 after construction, while this field ends up at 0.
    ''' </summary>
    Private terminalNo As Integer = -1
    ''' <summary>
    ''' The constructor assigns False again, so the flag is False on every new instance. No other
    ''' member of the class reads it, so it has an effect only through the code that calls
    ''' vEnableMappoint.
    ''' </summary>
    Private enableMapPoint As Boolean = False
    ''' <summary>
    ''' The login name, password and server name start empty here. The constructor then replaces the
    ''' login name and server name.
    ''' </summary>
    Private sqlUserName As String = ""
    ''' <summary>
    ''' The password stays empty through the constructor, which assigns an empty string again while
    ''' it replaces the user and server names. A new instance therefore holds a user name and a
    ''' server name but no password. The three values change only one at a time, through their own
    ''' setters.
    ''' </summary>
    Private sqlPassword As String = ""
    Private sqlServerName As String = ""
    ''' <summary>
    ''' The four connection strings start empty in both the declarations and the constructor.
    ''' </summary>
    Private customerConString As String = ""
    ''' <summary>
    ''' The four connection strings are independent of the user name, password and server name
    ''' fields. Nothing here builds a connection string from those parts. Changing vSqlServerName
    ''' leaves every connection string exactly as it was, and setting a connection string does not
    ''' update the name fields.
    ''' </summary>
    Private employeeConString As String = ""
    Private restaurantConString As String = ""
    Private transactionconString As String = ""
    ''' <summary>
    ''' This field has no initializer, so it starts at the Integer default of 0. The constructor
    ''' sets it to 0 again.
    ''' </summary>
    Private ID As Integer
    ''' <summary>
    ''' The receipt and packing printer languages have no initializer and start at 0. The
    ''' constructor sets them to 0 again.
    ''' </summary>
    Private receiptPrinterLang As Integer
    ''' <summary>
    ''' The receipt, packing and runner printers each have their own name, language, shrink value,
    ''' colour flag, dish name font size and advanced XML string. The three sets run in parallel but
    ''' are never copied into one another, so a change to one printer's value leaves the other two
    ''' untouched.
    ''' </summary>
    Private packingPrinterLang As Integer
    ''' <summary>
    ''' The shrink values are Integers. The later shrinkXOverride and printFontSizePlusOverride are
    ''' Doubles, so only those accept fractions.
    ''' </summary>
    Private receiptPrinterShrinkX As Integer = 0
    Private packingPrinterShrinkX As Integer = 0
    ''' <summary>
    ''' The default mask language starts at 0, and the constructor does not assign it. Its property
    ''' is vdefaultMaskLang, with a lowercase d after the v, so anything that matches names by exact
    ''' case must use that spelling.
    ''' </summary>
    Private defaultMaskLang As Integer = 0
    ''' <summary>
    ''' Eight one-character defaults sit in letter1 to letter8. The setters accept any string,
    ''' including an empty one or one longer than a character.
    ''' </summary>
    Private letter1 As String = "A"
    ''' <summary>
    ''' With the defaults, reading letter1 through letter8 in order gives A, C, L, D, S, /, * and -,
    ''' eight distinct characters. Each slot has its own property, so nothing keeps the slots
    ''' distinct. Two slots can end up with the same text, and a slot can be left empty.
    ''' </summary>
    Private letter2 As String = "C"
    Private letter3 As String = "L"
    Private letter4 As String = "D"
    Private letter5 As String = "S"
    Private letter6 As String = "/"
    Private letter7 As String = "*"
    Private letter8 As String = "-"
    Private packingPrinterName As String = ""
    Private receiptPrinterName As String = ""
    Private runnerPrinterName As String = ""
    ''' <summary>
    ''' Unlike the receipt and packing languages, the runner language has an explicit initializer of
    ''' 0, and the constructor assigns 0 once more. All three printer languages therefore read 0 on
    ''' a new instance.
    ''' </summary>
    Private runnerPrinterLang As Integer = 0
    Private runnerPrinterShrinkX As Integer = 0
    ''' <summary>
    ''' The dish button font size starts at 12 in both the field and the constructor. It is the only
    ''' font size with a non-zero default.
    ''' </summary>
    Private dishButtonFontSize As Integer = 12
    ''' <summary>
    ''' This flag starts False, and the constructor does not touch it. It is stored apart from the
    ''' self-order payment flags and the credit card flags, so setting it changes none of them.
    ''' </summary>
    Private notAllowToPay As Boolean = False
    ''' <summary>
    ''' The back office text is set to empty both here and in the constructor. It is kept as plain
    ''' text, with no format check.
    ''' </summary>
    Private backOffice As String = ""
    ''' <summary>
    ''' The version is kept as a string. No numeric comparison is possible without parsing it first.
    ''' </summary>
    Private DBVersion As String = ""
    ''' <summary>
    ''' This is raw text that is not parsed here, and it starts empty.
    ''' </summary>
    Private xmlSetting As String = ""
    ''' <summary>
    ''' This is a Double in minutes and defaults to 0.
    ''' </summary>
    Private autoBumpAfterNMinutes As Double = 0
    ''' <summary>
    ''' The food type, sub food type and dish font size fields are Integers that start at 0, like
    ''' systemFontSize below them. They are separate from dishButtonFontSize, which defaults to 12.
    ''' Setting vDishFontSizeName leaves the dish button size as it was, and the reverse also holds.
    ''' </summary>
    Private foodTypeFontSizeName As Integer = 0
    Private subFoodTypeFontSizeName As Integer = 0
    Private dishFontSizeName As Integer = 0
    Private systemFontSize As Integer = 0
    Private isHDDInfo As Boolean = False
    ''' <summary>
    ''' Cash drawer settings are spread over several independent fields: this Integer, the
    ''' cashDrawerCode text, the alwayOpenCashDrawer Integer, the serial port text, the two logical
    ''' names and several flags. No value is derived from another, so each must be set on its own,
    ''' and changing one never resets the rest.
    ''' </summary>
    Private cashDrawerSetting As Integer = 0
    Private isColorForReceipt As Boolean = False
    Private isColorForPacking As Boolean = False
    Private isColorForRunner As Boolean = False
    Private isAutoPrintWebOrder As Boolean = False
    Private isShowOpenCashDrawerAtPaymentResult As Boolean = False
    ''' <summary>
    ''' The kitchen display printer name starts empty. It is not one of the three printer names the
    ''' constructor fills, so a new instance has receipt, packing and runner names but none here.
    ''' </summary>
    Private printerNameForKitchenDisplay As String = ""
    Private useKitchenDisplayForFront As Boolean = False
    Private hideOtherButtonForKitchenDisplay As Boolean = False
    Private autoStartKitchenDisplay As Boolean = False
    ''' <summary>
    ''' The keypad text is kept as a single string, and it is neither parsed nor split here. It
    ''' starts empty.
    ''' </summary>
    Private strKitchenDisplayKeyPad As String = ""
    Private cashDrawerCode As String = ""
    ''' <summary>
    ''' The second display is off by default. Its related settings keep their own defaults whatever
    ''' this flag holds: an image interval of 20, a language of 0, an empty video path, and
    ''' showBottonImageForSecondDisplay set to True.
    ''' </summary>
    Private isUseSecondDisplay As Boolean = False
    ''' <summary>
    ''' The second display image interval defaults to 20.
    ''' </summary>
    Private secondDisplaylImageInterval As Integer = 20
    ''' <summary>
    ''' Only the scale and cash drawer 1 have non-empty default logical names. Scanners, cash drawer
    ''' 2, the MSR and the line display start empty.
    ''' </summary>
    Private scaleLogicalName As String = "myScale"
    ''' <summary>
    ''' Seven devices pair a logical name with a UseServicesName flag: the scale, scanners 1 and 2,
    ''' cash drawers 1 and 2, the MSR and the line display. All seven flags start False. Each flag
    ''' is stored apart from its name, so setting one never clears or fills the other.
    ''' </summary>
    Private scaleUseServicesName As Boolean = False
    ''' <summary>
    ''' In Visual Basic the number is the upper bound, not the length, so this array has two
    ''' elements. The constructor fills them.
    ''' </summary>
    Private scaleMeasureUnit(1) As String
    ''' <summary>
    ''' Scale use, the serial-scale flag, the scale type and the scale serial port are four separate
    ''' values. Turning isUseScale off does not reset isSerialScale, typeScale or serialPortScale.
    ''' On a new instance they read False, False, 0 and empty.
    ''' </summary>
    Private isUseScale As Boolean = False
    Private isSerialScale As Boolean = False
    ''' <summary>
    ''' This is a Double, so fractional seconds such as 2.5 are allowed. The default is 4.
    ''' </summary>
    Private scaleWeightTimeOutInSecond As Double = 4
    Private serialPortScale As String = ""
    Private stayLastOrderType As Boolean = False
    ''' <summary>
    ''' The four my911 strings start empty, and the station ID starts at -1. They are plain fields
    ''' of this class, separate from the my911Cfg object held in my911CfgSetting, so setting them
    ''' leaves that object unchanged.
    ''' </summary>
    Private my911ClientName As String = ""
    Private my911ServerName As String = ""
    Private my911JournalDir As String = ""
    Private my911MessageDir As String = ""
    ''' <summary>
    ''' The station ID starts at -1. The constructor leaves this value as declared.
    ''' </summary>
    Private my911StationID As Integer = -1
    ''' <summary>
    ''' The two reward flags are independent. Asking for a reward ID before payment and skipping the
    ''' reward receipt can both be True, or both False. Both start False.
    ''' </summary>
    Private alwayAskEnterRewardIDBeforePay As Boolean = False
    Private doNotPrintRewardReceipt As Boolean = False
    ''' <summary>
    ''' The video flag, the sound flag and the video path are stored apart. Setting a path does not
    ''' turn the video flag on, and the sound flag keeps its value even while video is off.
    ''' </summary>
    Private useVideoForSecondDisplay As Boolean = False
    Private doNotPlaySoundForVideoForSecondDisplay As Boolean = False
    Private videoPathForSecondDisplay As String = ""
    ''' <summary>
    ''' The second display language is an Integer, separate from the receipt, packing and runner
    ''' printer languages and from defaultMaskLang. It starts at 0, and the constructor does not
    ''' touch it.
    ''' </summary>
    Private secondDisplayLanguage As Integer = 0
    Private doNotTurnOffFirewall As Boolean = False
    Private useLanguageDatabase As Boolean = False
    Private useUserInterfaceSetting As Boolean = False
    ''' <summary>
    ''' The dish input type is an Integer that starts at 0. The preset food type text,
    ''' stayOnPreSetFoodTypeForInputDish, is a separate string, so setting one does not change the
    ''' other.
    ''' </summary>
    Private typeInputDish As Integer = 0
    Private usePackingDisplayForKitchenAtAutoStartUp As Boolean = False
    ''' <summary>
    ''' This is an Integer, not a Boolean, so it can hold any whole number rather than only on and
    ''' off. It starts at 0, the same as cashDrawerSetting, but the two are unrelated fields.
    ''' </summary>
    Private alwayOpenCashDrawer As Integer = 0
    Private scanner1LogicalName As String = ""
    Private scanner2LogicalName As String = ""
    Private scanner1UseServicesName As Boolean = False
    Private scanner2UseServicesName As Boolean = False
    Private doNotBroadcaseCallerID As Boolean = False
    Private doNotBroadCaseCallerIDThisTerminal As Boolean = False
    Private enableCallerIDDebugMode As Boolean = False
    ''' <summary>
    ''' This flag and isAcceptCreditCardOnlyForThisTerminal are stored apart, so nothing stops both
    ''' from being True at the same time. Both start False.
    ''' </summary>
    Private doNotUseCreditCardThisTerminalOnly As Boolean = False
    Private intYesCallerIDComPort As Integer = -1
    Private invoiceRollPrinterName As String = ""
    Private doNotPrintGiftCardReceipt As Boolean = False
    ''' <summary>
    ''' The dish name font sizes start at 0 for all three printers. They are separate from the main
    ''' screen font sizes and from the Double font size overrides.
    ''' </summary>
    Private receiptDishNameFontSize As Integer = 0
    Private packingDishNameFontSize As Integer = 0
    Private runnerDishNameFontSize As Integer = 0
    Private allowCriticalSetting As Boolean = False
    ''' <summary>
    ''' The logo position and height come in two sets: this unsuffixed pair and the Packing pair.
    ''' There is no runner pair. All four values start at 0 and are set one at a time.
    ''' </summary>
    Private printLogoLeft As Integer = 0
    Private printLogoHeight As Integer = 0
    Private printLogoLeftPacking As Integer = 0
    Private printLogoHeightPacking As Integer = 0
    Private doNotShowOrderReceiptOnSecondDisplay As Boolean = False
    Private totalUsbBoxCallerIDChannelNo As Integer = -1
    Private typeScale As Integer = 0
    Private isShowAlertButton As Boolean = False
    Private isShowToGoPackingOrderForKitchenDisplay As Boolean = False
    Private enableShowOrderTypeForPackingKitchenDisplay As Boolean = False
    ''' <summary>
    ''' The mouse pen path is text, and the mouse pen type is an Integer. They start empty and 0,
    ''' and each is set on its own.
    ''' </summary>
    Private mousePenPath As String = ""
    Private mousePenType As Integer = 0
    Private useESCPOSForDisplayLine As Boolean = False
    ''' <summary>
    ''' Three server names are kept: sqlServerName, this copy-menu target and backupSqlServerName.
    ''' isUseBackupNow only stores a flag and never swaps backupSqlServerName into sqlServerName.
    ''' Reading vSqlServerName still returns the main name when the flag is True.
    ''' </summary>
    Private copyMenuToBackupSqlServerName As String = ""
    Private backupSqlServerName As String = ""
    Private isUseBackupNow As Boolean = False
    ''' <summary>
    ''' The POSLink connection is described by three strings and one Integer. The comm type, the
    ''' serial port, and the destination IP and port are all text, and the timeout is an Integer
    ''' that starts at -1. None of them is checked against the others, so a serial port and a
    ''' network address can both be set at once.
    ''' </summary>
    Private posLinkCommType As String = ""
    ''' <summary>
    ''' The POSLink timeout and both SQL timeouts start at -1. The constructor leaves them as
    ''' declared.
    ''' </summary>
    Private posLinkTimeOut As Integer = -1
    Private posLinkSerialPort As String = ""
    Private posLinkDestIP As String = ""
    ''' <summary>
    ''' The port is stored as text, so nothing here requires it to be numeric or within 0 to 65535.
    ''' </summary>
    Private posLinkDestPort As String = ""
    ''' <summary>
    ''' The auto action and auto fix printer flags start False and are independent. Setting one
    ''' leaves the other unchanged.
    ''' </summary>
    Private isAutoAction As Boolean = False
    Private isAutoFixPrinter As Boolean = False
    ''' <summary>
    ''' Cash drawer 1 defaults to a logical name and cash drawer 2 to empty. The UseServicesName
    ''' flags for both start False.
    ''' </summary>
    Private cashDrawer1LogicalName As String = "cashDrawer"
    Private cashDrawer2LogicalName As String = ""
    Private cashDrawer1UseServicesName As Boolean = False
    Private cashDrawer2UseServicesName As Boolean = False
    Private msrLogicalName As String = ""
    Private msrUseServicesName As Boolean = False
    Private lineDisplayLogicalName As String = ""
    Private lineDisplayUseServicesName As Boolean = False
    Private doNotCloseComPortForScaleAfterOpen As Boolean = False
    Private doNotClearPrinterDocumentAtStartUp As Boolean = False
    Private sqlCommandTimeOut As Integer = -1
    Private isDisableTestDBConnectAtStartUp As Boolean = False
    ''' <summary>
    ''' These two Double overrides start at 0. They are stored apart from the per-printer Integer
    ''' shrink values and dish name font sizes. Setting an override does not change
    ''' receiptPrinterShrinkX or any other printer value, and each override can be read only through
    ''' its own property.
    ''' </summary>
    Private printFontSizePlusOverride As Double = 0
    Private shrinkXOverride As Double = 0
    Private doNotShowDailyReport As Boolean = False
    Private doNotShowCloseOut As Boolean = False
    ''' <summary>
    ''' Three serial port strings are kept apart: this one for the cash drawer, serialPortScale for
    ''' the scale, and posLinkSerialPort. Nothing compares them, so two devices can be given the
    ''' same port text.
    ''' </summary>
    Private cashDrawerSerialPort As String = ""
    Private doNotDetectCashdrawerStatus As Boolean = False
    ''' <summary>
    ''' The three pole display strings start empty and are stored exactly as given. No escape
    ''' sequences are interpreted here, so text such as a backslash followed by the letter n stays
    ''' as those two characters.
    ''' </summary>
    Private poleDisplayClearScreenCmd As String = ""
    Private poleDisplayInitialCmd As String = ""
    Private poleDisplayNewLine As String = ""
    ''' <summary>
    ''' The text insert settings are four strings: the address, the port, the new-line text and the
    ''' device ID. None of the four is checked, combined or split here. Each starts empty.
    ''' </summary>
    Private dvrTextInsertTcpIpAddress As String = ""
    ''' <summary>
    ''' The port is stored as text, like the POSLink destination port, and is not checked to be
    ''' numeric.
    ''' </summary>
    Private dvrTextInsertTcpIpPort As String = ""
    Private dvrTextInsertNewLine As String = ""
    Private dvrTextInsertTcpIpDeviceID As String = ""
    ''' <summary>
    ''' The multi-language file flag and the two window form name flags start False.
    ''' isOnlyAddNewWindowFormName is stored apart from isSaveWindowsFormName, so it can be True
    ''' while saving is off.
    ''' </summary>
    Private isUseMultiLanguageFile As Boolean = False
    Private isSaveWindowsFormName As Boolean = False
    Private isOnlyAddNewWindowFormName As Boolean = False
    ''' <summary>
    ''' The packing-order flags cover Stay, Pickup, Deliver and ToGo. The ToGo flag is declared
    ''' earlier, next to the alert-button flag.
    ''' </summary>
    Private isShowStayPackingOrderForKitchenDisplay As Boolean = False
    Private isShowPickupPackingOrderForKitchenDisplay As Boolean = False
    Private isShowDeliverPackingOrderForKitchenDisplay As Boolean = False
    ''' <summary>
    ''' The store ID is text, not an Integer, so a value such as 007 keeps its leading zeros. The
    ''' flag isReplaceStoreIDByTerminalStoreID is stored apart, and setting it does not change this
    ''' text.
    ''' </summary>
    Private storeIDForStoreInfo As String = ""
    Private isShowMultiStoreScreen As Boolean = False
    Private isReplaceStoreIDByTerminalStoreID As Boolean = False
    ''' <summary>
    ''' The three eMenu flags and isChangeEMenuButtonToSelfOrder are independent. Setting
    ''' isTerminalOnlyForEMenu does not turn enableEMenuButton on. All four start False.
    ''' </summary>
    Private enableEMenuButton As Boolean = False
    Private enableEMenuButtonPlaceOrder As Boolean = False
    Private isTerminalOnlyForEMenu As Boolean = False
    Private isShowSecondDisplayForReservation As Boolean = False
    Private doNotCorrectSystemTimeAfterPosStartUp As Boolean = False
    Private fireFoxOrXulRunnerDir As String = ""
    Private otherScheduleLink As String = ""
    ''' <summary>
    ''' The single threshold defaults to 15 minutes. Its SecondTime counterpart also defaults to 15,
    ''' so with the defaults the two coincide.
    ''' </summary>
    Private nMinuteTurnOtherColorForKitchenDisplay As Integer = 15
    ''' <summary>
    ''' The setup string is stored whole and is not parsed here. It starts empty.
    ''' </summary>
    Private chargeProSetupString As String = ""
    Private isUseTerminalForShortReport As Boolean = False
    ''' <summary>
    ''' The signature and log flags start False, and each is set on its own. The signature amount
    ''' threshold declared later is a Double that starts at 0. The on-screen signature flag is yet
    ''' another separate field.
    ''' </summary>
    Private posLinkIsUseSignature As Boolean = False
    Private posLinkTurnOnLog As Boolean = False
    Private posLinkIsShowSignature As Boolean = False
    ''' <summary>
    ''' This defaults to 1, while the other integer mode and type settings start at 0.
    ''' </summary>
    Private limitFunction As Integer = 1
    ''' <summary>
    ''' Remote printing starts off. The printer names keep their values whatever this flag holds.
    ''' </summary>
    Private useRemotePrinting As Boolean = False
    Private isChangeEMenuButtonToSelfOrder As Boolean = False
    Private posLinkOverideDuplicatedTran As Boolean = False
    ''' <summary>
    ''' The encrypted and plain device serial numbers are separate fields. Setting one never updates
    ''' the other.
    ''' </summary>
    Private posLinkDeviceSnEncrypt As String = ""
    Private posLinkDeviceSn As String = ""
    Private typeMap As Integer = 0
    Private selfOrderAssignTable As String = ""
    ''' <summary>
    ''' The dine-in-only flag is stored apart from the four self-order order-type hiding flags. It
    ''' can be True while all four of those are False, and also while all four are True.
    ''' </summary>
    Private selfOrderDineInOnly As Boolean = False
    Private selfOrderPayInCounter As Boolean = False
    Private selfOrderSendToKitchenAfterPayAtCounter As Boolean = False
    ''' <summary>
    ''' The self-order order-type flags cover only Stay, Delivery, Pickup and Togo. There are no
    ''' DineIn or Bar entries, unlike the main screen flags. Nothing stops all four from being set
    ''' together.
    ''' </summary>
    Private selfOrderDoNotShowStayOrderType As Boolean = False
    Private selfOrderDoNotShowDeliveryOrderType As Boolean = False
    Private selfOrderDoNotShowPickupOrderType As Boolean = False
    Private selfOrderDoNotShowTogoOrderType As Boolean = False
    ''' <summary>
    ''' This flag only selects between settings. Both the single thresholds and the per-order-type
    ''' thresholds below are always kept, whatever its value.
    ''' </summary>
    Private isUseNMinuteTurnOtherColorForKitchenDisplayByOrderType As Boolean = False
    ''' <summary>
    ''' The first per-order-type thresholds all default to 10 minutes. The matching SecondTime
    ''' values default to 15, so with the defaults there are 5 minutes between the first and second
    ''' change. Nothing keeps a second threshold above its first.
    ''' </summary>
    Private nMinuteTurnOtherColorForKitchenDisplayDelivery As Integer = 10
    Private nMinuteTurnOtherColorForKitchenDisplayPickUp As Integer = 10
    Private nMinuteTurnOtherColorForKitchenDisplayStay As Integer = 10
    Private nMinuteTurnOtherColorForKitchenDisplayToGo As Integer = 10
    Private nMinuteTurnOtherColorForKitchenDisplayDineIn As Integer = 10
    Private nMinuteTurnOtherColorForKitchenDisplayBar As Integer = 10
    ''' <summary>
    ''' There is one SecondTime value per order type: Delivery, PickUp, Stay, ToGo, DineIn and Bar.
    ''' This matches the six first-time values above.
    ''' </summary>
    Private nMinuteTurnOtherColorForKitchenDisplayDeliverySecondTime As Integer = 15
    Private nMinuteTurnOtherColorForKitchenDisplayPickUpSecondTime As Integer = 15
    Private nMinuteTurnOtherColorForKitchenDisplayStaySecondTime As Integer = 15
    Private nMinuteTurnOtherColorForKitchenDisplayToGoSecondTime As Integer = 15
    Private nMinuteTurnOtherColorForKitchenDisplayDineInSecondTime As Integer = 15
    Private nMinuteTurnOtherColorForKitchenDisplayBarSecondTime As Integer = 15
    ''' <summary>
    ''' The colours are kept as free text, and both default to empty.
    ''' </summary>
    Private turnInOtherColorAfterNMinuteColor As String = ""
    Private turnInOtherColorAfterNMinuteColorSecondTime As String = ""
    ''' <summary>
    ''' This defaults to the same 15 minutes as nMinuteTurnOtherColorForKitchenDisplay. Editing one
    ''' does not move the other.
    ''' </summary>
    Private nMinuteTurnOtherColorForKitchenDisplaySecondTime As Integer = 15
    ''' <summary>
    ''' The kitchen display refresh rate defaults to 15 seconds. The mobile printing interval,
    ''' autoMobilePrintingNSecond, also defaults to 15.
    ''' </summary>
    Private nSecondRefreshRateForKitchenDisplay As Integer = 15
    Private isShowReportButtonOnMainScreen As Boolean = False
    Private isAcceptCreditCardOnlyForThisTerminal As Boolean = False
    ''' <summary>
    ''' This is a Double in minutes and defaults to 5. The calling-number refresh rate below is a
    ''' whole number of seconds and defaults to 30.
    ''' </summary>
    Private clearCallingNoScreenStatusAfterNMinutes As Double = 5
    Private callingNoNSecondRefreshRate As Integer = 30
    Private isUseCallingNoScreenOnly As Boolean = False
    ''' <summary>
    ''' This defaults to 2.
    ''' </summary>
    Private selfOrderAddCartSpeed As Integer = 2
    ''' <summary>
    ''' The WCF service address and its use flag are separate, and isUseDorlerelPosService is one
    ''' more independent flag. Setting the address does not turn either flag on, and both flags can
    ''' be True together.
    ''' </summary>
    Private posWcfServiceAddress As String = ""
    Private isUsePosWcfService As Boolean = False
    Private isUseDorlerelPosService As Boolean = False
    Private isShowProductPicInSecondDisplay As Boolean = False
    ''' <summary>
    ''' This is the only Boolean setting that defaults to True. Every other flag starts False.
    ''' </summary>
    Private showBottonImageForSecondDisplay As Boolean = True
    Private callerIDBroadcastIp As String = "255.255.255.255"
    Private autoMobilePrintingNSecond As Integer = 15
    ''' <summary>
    ''' This port is an Integer. The POSLink and text-insert ports are kept as strings. Valid port
    ''' numbers are 0 to 65535, and nothing here checks that range.
    ''' </summary>
    Private callerIDBroadcastPort As Integer = 3520
    Private selfOrderdoNotHideSavePassword As Boolean = False
    Private posLinkDoNotSetHostresponeTimeAtFirsttime As Boolean = False
    Private selfOrderLayoutType As Integer = 0
    Private posLinkPromptTipSelection As Boolean = False
    Private isShowOnScreenSignatureForSign As Boolean = False

    ''' <summary>
    ''' This override flag is stored separately from the six doNotShowOrderType flags below. Setting
    ''' it does not change any of them.
    ''' </summary>
    Private isOverRideOrderTypeButton As Boolean = False
    ''' <summary>
    ''' There are six flags, one each for Delivery, PickUp, Stay, ToGo, DineIn and Bar. All may be
    ''' True at once.
    ''' </summary>
    Private doNotShowOrderTypeDelivery As Boolean = False
    Private doNotShowOrderTypePickUp As Boolean = False
    Private doNotShowOrderTypeStay As Boolean = False
    Private doNotShowOrderTypeToGo As Boolean = False
    Private doNotShowOrderTypeDineIn As Boolean = False
    Private doNotShowOrderTypeBar As Boolean = False

    Private isShowTimeCardButton As Boolean = False

    Private isShowSelforderPopupNotification As Boolean = False

    ''' <summary>
    ''' The terminal name is text and is separate from terminalNo and ID, so changing one leaves the
    ''' other two as they were. It starts empty, while terminalNo reads 0 after construction.
    ''' </summary>
    Private terminalName As String = ""

    Private stayOnPreSetFoodTypeForInputDish As String = ""

    ''' <summary>
    ''' Both MAC address values are plain strings with no format check. The server value is held as
    ''' a single string, whatever it contains, and is not split here.
    ''' </summary>
    Private posLinkDeviceMacAddress As String = ""
    Private serverAllPhyicalNetworkMacAddress As String = ""

    ''' <summary>
    ''' This is a comma-separated list of four entries. With the default, splitting on commas gives
    ''' 0, 1, 2 and 3.
    ''' </summary>
    Private POSPoslinkTipAmountStr As String = "0,1,2,3"
    ''' <summary>
    ''' This list also has four comma-separated entries, but each entry after the leading 0 carries
    ''' a % sign. Splitting gives 0, 15%, 18% and 20%, so code that reads it has to handle the sign.
    ''' </summary>
    Private POSPoslinkTipPercentageStr As String = "0,15%,18%,20%"
    ''' <summary>
    ''' This is a Double that defaults to 20. It is stored independently of both tip lists above.
    ''' </summary>
    Private UseTipPercentageIfEqualGreatAmount As Double = 20
    ''' <summary>
    ''' This flag only stores a choice. Turning it off keeps both tip lists and the threshold of 20
    ''' exactly as they were.
    ''' </summary>
    Private UsePOSTipSelection As Boolean = False

    ''' <summary>
    ''' The text is stored as given. Nothing in this class starts or checks the app it names.
    ''' </summary>
    Private launchOtherApp As String = ""

    ''' <summary>
    ''' Each instance starts with its own new my911Cfg object.
    ''' </summary>
    Private my911CfgSetting As New my911Cfg

    ''' <summary>
    ''' The self-order receipt printer defaults to Receipt with a capital R. The constructor sets
    ''' the main receipt printer to lowercase receipt. The two are separate settings.
    ''' </summary>
    Private selfOrderReceiptPrinterName As String = "Receipt"

    ''' <summary>
    ''' Gift card payment for self-order and selfOrderDoNotPayByCreditCard are stored apart, so each
    ''' can change without the other. Both start False.
    ''' </summary>
    Private selfOrderPayByGiftCard As Boolean = False
    Private posLinkDoNotCheckAuthCodeForAddingTip As Boolean = False

    ''' <summary>
    ''' The local device API flag and the local host IP replacement flag are independent, and both
    ''' start False.
    ''' </summary>
    Private isUseLocalDeviceCreditCardProcessingApi As Boolean = False
    Private isReplacePosLinkLocalHostIp As Boolean = False

    Private codeFunctionForApp As Integer = 0
    Private isShowControlCallingNoButton As Boolean = False
    ''' <summary>
    ''' The error message is stored and returned like any other setting, and it starts empty.
    ''' </summary>
    Private errorMsg As String = ""

    Private sqlReportTimeOut As Integer = -1
    ''' <summary>
    ''' These two flags start False and are stored apart from the auto batch flag and the batch
    ''' times.
    ''' </summary>
    Private posLinkDoNotBreakNewLineForTipSelection As Boolean = False
    Private posLinkEnableOfflineTransaction As Boolean = False
    'Advane Printer Setting
    Private receiptAdvanceSettingXML As String = ""

    ''' <summary>
    ''' The four advanced setting strings (receipt, packing, runner and self-order receipt) are each
    ''' stored whole and start empty. They are never parsed here, so malformed text is kept
    ''' unchanged until some reader uses it.
    ''' </summary>
    Private packingAdvanceSettingXML As String = ""

    Private runnerAdvacenSettingXML As String = ""

    Private selfOrderReceiptAdvanceSettingXml As String = ""
    'CreditCard Advance Receipt Setting
    Private isPrintCreditCardReceiptLocal As Boolean = False
    Private isOverrideIsEnableAdvanceCreditCardSetting As Boolean = False
    ''' <summary>
    ''' This is raw text stored as given, and it starts empty.
    ''' </summary>
    Private advanceCreditCardReceiptSetting As String = ""
    Private isShowManageCreditCard As Boolean = False
    Private doNotShowRemoveCardForCreditCard As Boolean = False
    ''' <summary>
    ''' The Web API base address, client ID and client secret are three independent strings that
    ''' start empty. Nothing here combines them or checks that the address is a well-formed URI.
    ''' </summary>
    Private posWebApiBaseAddress As String = ""
    Private posWebApiClientID As String = ""
    Private posWebApiClientSecret As String = ""
    Private poslinkIsAutoRegisterIP As Boolean = False

    ''' <summary>
    ''' Auto batch starts off. The start and stop times keep their 1:00 and 1:30 defaults whatever
    ''' this flag holds.
    ''' </summary>
    Private posLinkEnableAutoBatch As Boolean = False
    ''' <summary>
    ''' The string is converted to a Date each time an instance is built. Only a time of day is
    ''' given, so the meaningful part is the time. Compare against the time of day, not the full
    ''' date.
    ''' </summary>
    Private posLinkPosLinkStartBatchTime As Date = "1:00:00 AM"
    ''' <summary>
    ''' With the defaults, the start and stop times are 1:00 and 1:30, a 30-minute window. Nothing
    ''' here keeps the stop time after the start time.
    ''' </summary>
    Private posLinkPosLinkStopBatchTime As Date = "1:30:00 AM"
    ''' <summary>
    ''' This Double starts at 0, so a fractional value such as 1.5 is kept as given rather than
    ''' rounded.
    ''' </summary>
    Private callingNoFontSizeNTime As Double = 0
    Private terminalDeviceIp As String = ""

    ''' <summary>
    ''' The spoken text and the image count start empty and 0. A negative image count is stored as
    ''' given.
    ''' </summary>
    Private speakCallingNoText As String = ""
    Private callingNoScreenNumOfImages As Integer = 0
    ''' <summary>
    ''' The default self-order layout is 1 column by 13 rows for food types and 1 column by 8 rows
    ''' for dishes. Zero or negative values are stored as given.
    ''' </summary>
    Private selfOrderlayoutNColumnsFoodType As Integer = 1
    Private selfOrderLayoutNRowsFoodType As Integer = 13
    Private selfOrderlayoutNColumnsDish As Integer = 1
    Private selfOrderLayoutNRowsDish As Integer = 8
    ''' <summary>
    ''' Two separate flags hide page buttons: this one and selfOrderDoNotShowPageButton. Setting one
    ''' leaves the other as it was.
    ''' </summary>
    Private selfOrderDoNotShowPageButtonInItemList As Boolean = False
    ''' <summary>
    ''' This count defaults to 3.
    ''' </summary>
    Private selfOrderSingleCategoryExpandFlowLayoutHeightAfterNCounts As Integer = 3
    ''' <summary>
    ''' This is a Double percentage that defaults to 50, half of the available width.
    ''' </summary>
    Private selfOrderOptionItemWidthPercentage As Double = 50
    ''' <summary>
    ''' The online order menu flag, the Web API URI and the store menu ID are stored apart. Turning
    ''' the flag on does not fill the URI or the ID, and both start empty.
    ''' </summary>
    Private isSelfOrderUseOnlineOrderMenu As Boolean = False
    Private selfOrderTorvoDexServiceWebApiUri As String = ""
    Private selfOrderUseOnlineOrderStoreMenuID As String = ""
    Private selfOrderDoNotSelectOrderType As Boolean = False
    Private posLinkEnableAutoRebootDevice As Boolean = False
    Private poslinkUseReformatInvoiceNoForECRNum As Boolean = False
    Private isThisTerminalWorkLikeServer As Boolean = False
    Private selfOrderIsOverrideSettingByTerminalSetting As Boolean = False

    Private selfOrderDoNotShowPageButton As Boolean = False
    ''' <summary>
    ''' The background colour is free text, like the two kitchen display colours, and it starts
    ''' empty. It is not converted or checked here.
    ''' </summary>
    Private systemBackGroundColor As String = ""
    Private posLinkDeviceModel As String = ""
    Private posLinkIsAllowPartialAmount As Boolean = False
    ''' <summary>
    ''' The signature threshold is a Double that starts at 0. With this default, every positive
    ''' amount is greater than it; 0.01 is greater than 0, for example.
    ''' </summary>
    Private posLinkRequireForSignatureGreaterThanNAmount As Double = 0

    ''' <summary>
    ''' This Double starts at 0. It is separate from the self-order font size plus values and from
    ''' printFontSizePlusOverride, so setting it changes none of them.
    ''' </summary>
    Private backKitchenFontSizePlus As Double = 0
    Private selfOrderDoNotPayByCreditCard As Boolean = False
    Private isAllowModifyEmenuPicture As Boolean = False

    ''' <summary>
    ''' The auto login setting is an Integer that starts at 0, not a Boolean, so it can hold more
    ''' than two states.
    ''' </summary>
    Private intAutoLoginMainPage As Integer = 0
    ''' <summary>
    ''' The saved text and the isSavePasswordForStartUp flag are independent. Turning the flag off
    ''' leaves the stored text as it was.
    ''' </summary>
    Private savePasswordForStartUp As String = ""
    Private isSavePasswordForStartUp As Boolean = False

    ''' <summary>
    ''' The connection type is an Integer that starts at 0 and is not assigned by the constructor.
    ''' </summary>
    Private appIntConnectionType As Integer = 0

    Private selfOrderDishLayoutType As Integer = 0
    Private selfOrderFoodTypeDoNotShowText As Boolean = False
    ''' <summary>
    ''' The food type and dish font size plus values are Doubles that start at 0. Their
    ''' do-not-show-text flags are stored apart, so a size is kept even while its text is hidden.
    ''' </summary>
    Private selfOrderFoodTypeButtonFontSizePlus As Double = 0
    Private selfOrderMenuDishDoNotShowText As Boolean = False
    Private selfOrderMenuDishButtonFontSizePlus As Double = 0

    Private selfOrderFoodTypeUseButtonInsteadForNoPicture As Boolean = False
    Private selfOrderMenuDishUseButtonInsteadForNoPicture As Boolean = False

    ''' <summary>
    ''' The privilege mode is an Integer that starts at 0. It is stored apart from
    ''' allowCriticalSetting, so setting one does not change the other.
    ''' </summary>
    Private restrictPrivilegeModeForThisTerminal As Integer = 0

    ''' <summary>
    ''' Field initializers run before this body, so every value assigned here wins over its
    ''' declaration. Only terminalNo, sqlUserName, sqlServerName and the three printer names
    ''' actually change. The rest are set again to the same value they already had.
    ''' </summary>
    Public Sub New()
        ' Fields not named in this body keep only their declared values. These include the Who and
        ' Yes caller ID ports, the three timeouts, the letters, the logical names and every
        ' Boolean except enableMapPoint.
        intCallerIDPort1 = -1
        strCallerIDPort1CMD = "AT+VCID=1"
        intCallerIDPort2 = -1
        strCallerIDPort2CMD = "AT+VCID=1"
        ' A new instance reports terminal 0, not the -1 in the field declaration.
        terminalNo = 0
        enableMapPoint = False
        ' The login name and server name start empty in their declarations. These lines replace
        ' them, so a new instance reports sa and server.
        sqlUserName = "sa"
        sqlPassword = ""
        sqlServerName = "server"
        customerConString = ""
        employeeConString = ""
        restaurantConString = ""
        transactionconString = ""
        ID = 0
        receiptPrinterLang = 0
        packingPrinterLang = 0
        ' The packing, receipt and runner printer names start empty in their declarations and
        ' become packing, receipt and runner here.
        packingPrinterName = "packing"
        receiptPrinterName = "receipt"
        runnerPrinterName = "runner"
        runnerPrinterLang = 0
        dishButtonFontSize = 12
        backOffice = ""
        ' The array was declared with upper bound 1, so it has exactly two slots, indexes 0 and 1.
        ' Both start as oz.
        scaleMeasureUnit(0) = "oz"
        scaleMeasureUnit(1) = "oz"
    End Sub

    Public Property vSelfOrderFoodTypeButtonFontSizePlus() As Double
        Get
            Return selfOrderFoodTypeButtonFontSizePlus
        End Get
        Set(ByVal value As Double)
            selfOrderFoodTypeButtonFontSizePlus = value
        End Set
    End Property

    Public Property vSelfOrderMenuDishDoNotShowText() As Boolean
        Get
            Return selfOrderMenuDishDoNotShowText
        End Get
        Set(ByVal value As Boolean)
            selfOrderMenuDishDoNotShowText = value
        End Set
    End Property

    Public Property vSelfOrderMenuDishButtonFontSizePlus() As Double
        Get
            Return selfOrderMenuDishButtonFontSizePlus
        End Get
        Set(ByVal value As Double)
            selfOrderMenuDishButtonFontSizePlus = value
        End Set
    End Property


    Public Property vSelfOrderFoodTypeUseButtonInsteadForNoPicture() As Boolean
        Get
            Return selfOrderFoodTypeUseButtonInsteadForNoPicture
        End Get
        Set(ByVal value As Boolean)
            selfOrderFoodTypeUseButtonInsteadForNoPicture = value
        End Set
    End Property

    Public Property vSelfOrderMenuDishUseButtonInsteadForNoPicture() As Boolean
        Get
            Return selfOrderMenuDishUseButtonInsteadForNoPicture
        End Get
        Set(ByVal value As Boolean)
            selfOrderMenuDishUseButtonInsteadForNoPicture = value
        End Set
    End Property

    Public Property vRestrictPrivilegeModeForThisTerminal() As Integer
        Get
            Return restrictPrivilegeModeForThisTerminal
        End Get
        Set(ByVal value As Integer)
            restrictPrivilegeModeForThisTerminal = value
        End Set
    End Property

    Public Property vSelfOrderFoodTypeDoNotShowText() As Boolean
        Get
            Return selfOrderFoodTypeDoNotShowText
        End Get
        Set(ByVal value As Boolean)
            selfOrderFoodTypeDoNotShowText = value
        End Set
    End Property
    ''' <summary>
    ''' There are two Integer layout types for self-order: this dish layout and selfOrderLayoutType.
    ''' Both start at 0 and are independent, so setting one leaves the other at its current value.
    ''' </summary>
    Public Property vSelfOrderDishLayoutType() As Integer
        Get
            Return selfOrderDishLayoutType
        End Get
        Set(ByVal value As Integer)
            selfOrderDishLayoutType = value
        End Set
    End Property

    Public Property vAppIntConnectionType() As Integer
        Get
            Return appIntConnectionType
        End Get
        Set(ByVal value As Integer)
            appIntConnectionType = value
        End Set
    End Property

    Public Property vIntAutoLoginMainPage() As Integer
        Get
            Return intAutoLoginMainPage
        End Get
        Set(ByVal value As Integer)
            intAutoLoginMainPage = value
        End Set
    End Property

    ''' <summary>
    ''' Get returns the stored text whether or not vIsSavePasswordForStartUp is True. Clearing the
    ''' flag does not hide or erase this value.
    ''' </summary>
    Public Property vSavePasswordForStartUp() As String
        Get
            Return savePasswordForStartUp
        End Get
        Set(ByVal value As String)
            savePasswordForStartUp = value
        End Set
    End Property

    Public Property vIsSavePasswordForStartUp() As Boolean
        Get
            Return isSavePasswordForStartUp
        End Get
        Set(ByVal value As Boolean)
            isSavePasswordForStartUp = value
        End Set
    End Property


    ''' <summary>
    ''' The threshold is a Double. A value such as 25.5 is stored exactly, but decimal amounts such
    ''' as 0.1 have no exact binary form, so comparisons with computed amounts can differ in the
    ''' last digits.
    ''' </summary>
    Public Property vPosLinkRequireForSignatureGreaterThanNAmount() As Double
        Get
            Return posLinkRequireForSignatureGreaterThanNAmount
        End Get
        Set(ByVal value As Double)
            posLinkRequireForSignatureGreaterThanNAmount = value
        End Set
    End Property

    Public Property vBackKitchenFontSizePlus() As Double
        Get
            Return backKitchenFontSizePlus
        End Get
        Set(ByVal value As Double)
            backKitchenFontSizePlus = value
        End Set
    End Property


    Public Property vSelfOrderDoNotPayByCreditCard() As Boolean
        Get
            Return selfOrderDoNotPayByCreditCard
        End Get
        Set(ByVal value As Boolean)
            selfOrderDoNotPayByCreditCard = value
        End Set
    End Property

    Public Property vIsAllowModifyEmenuPicture() As Boolean
        Get
            Return isAllowModifyEmenuPicture
        End Get
        Set(ByVal value As Boolean)
            isAllowModifyEmenuPicture = value
        End Set
    End Property

    Public Property vSelfOrderlayoutNColumnsFoodType() As Integer
        Get
            Return selfOrderlayoutNColumnsFoodType
        End Get
        Set(ByVal value As Integer)
            selfOrderlayoutNColumnsFoodType = value
        End Set
    End Property

    Public Property vSelfOrderLayoutNRowsFoodType() As Integer
        Get
            Return selfOrderLayoutNRowsFoodType
        End Get
        Set(ByVal value As Integer)
            selfOrderLayoutNRowsFoodType = value
        End Set
    End Property

    Public Property vSelfOrderlayoutNColumnsDish() As Integer
        Get
            Return selfOrderlayoutNColumnsDish
        End Get
        Set(ByVal value As Integer)
            selfOrderlayoutNColumnsDish = value
        End Set
    End Property

    Public Property vSelfOrderLayoutNRowsDish() As Integer
        Get
            Return selfOrderLayoutNRowsDish
        End Get
        Set(ByVal value As Integer)
            selfOrderLayoutNRowsDish = value
        End Set
    End Property

    Public Property vSelfOrderDoNotShowPageButtonInItemList() As Boolean
        Get
            Return selfOrderDoNotShowPageButtonInItemList
        End Get
        Set(ByVal value As Boolean)
            selfOrderDoNotShowPageButtonInItemList = value
        End Set
    End Property

    Public Property vSelfOrderSingleCategoryExpandFlowLayoutHeightAfterNCounts() As Integer
        Get
            Return selfOrderSingleCategoryExpandFlowLayoutHeightAfterNCounts
        End Get
        Set(ByVal value As Integer)
            selfOrderSingleCategoryExpandFlowLayoutHeightAfterNCounts = value
        End Set
    End Property

    ''' <summary>
    ''' The value is a percentage, not a fraction. The default 50 means half, and 0.5 would mean
    ''' half of one percent. Values above 100 or below 0 are stored as given.
    ''' </summary>
    Public Property vSelfOrderOptionItemWidthPercentage() As Double
        Get
            Return selfOrderOptionItemWidthPercentage
        End Get
        Set(ByVal value As Double)
            selfOrderOptionItemWidthPercentage = value
        End Set
    End Property
    ''' <summary>
    ''' The property name says OnlineWebOrderMenu, but the field it reads and writes is
    ''' isSelfOrderUseOnlineOrderMenu.
    ''' </summary>
    Public Property vIsSelfOrderUseOnlineWebOrderMenu() As Boolean
        Get
            Return isSelfOrderUseOnlineOrderMenu
        End Get
        Set(ByVal value As Boolean)
            isSelfOrderUseOnlineOrderMenu = value
        End Set
    End Property
    Public Property vSelfOrderTorvoDexServiceWebApiUri() As String
        Get
            Return selfOrderTorvoDexServiceWebApiUri
        End Get
        Set(ByVal value As String)
            selfOrderTorvoDexServiceWebApiUri = value
        End Set
    End Property

    Public Property vSelfOrderUseOnlineOrderStoreMenuID() As String
        Get
            Return selfOrderUseOnlineOrderStoreMenuID
        End Get
        Set(ByVal value As String)
            selfOrderUseOnlineOrderStoreMenuID = value
        End Set
    End Property

    Public Property vSelfOrderDoNotSelectOrderType() As Boolean
        Get
            Return selfOrderDoNotSelectOrderType
        End Get
        Set(ByVal value As Boolean)
            selfOrderDoNotSelectOrderType = value
        End Set
    End Property
    Public Property vPosLinkEnableAutoRebootDevice() As Boolean
        Get
            Return posLinkEnableAutoRebootDevice
        End Get
        Set(ByVal value As Boolean)
            posLinkEnableAutoRebootDevice = value
        End Set
    End Property

    Public Property vPoslinkUseReformatInvoiceNoForECRNum() As Boolean
        Get
            Return poslinkUseReformatInvoiceNoForECRNum
        End Get
        Set(ByVal value As Boolean)
            poslinkUseReformatInvoiceNoForECRNum = value
        End Set
    End Property

    Public Property vIsThisTerminalWorkLikeServer() As Boolean
        Get
            Return isThisTerminalWorkLikeServer
        End Get
        Set(ByVal value As Boolean)
            isThisTerminalWorkLikeServer = value
        End Set
    End Property

    Public Property vSelfOrderIsOverrideSettingByTerminalSetting() As Boolean
        Get
            Return selfOrderIsOverrideSettingByTerminalSetting
        End Get
        Set(ByVal value As Boolean)
            selfOrderIsOverrideSettingByTerminalSetting = value
        End Set
    End Property


    Public Property vSelfOrderDoNotShowPageButton() As Boolean
        Get
            Return selfOrderDoNotShowPageButton
        End Get
        Set(ByVal value As Boolean)
            selfOrderDoNotShowPageButton = value
        End Set
    End Property

    Public Property vSystemBackGroundColor() As String
        Get
            Return systemBackGroundColor
        End Get
        Set(ByVal value As String)
            systemBackGroundColor = value
        End Set
    End Property

    Public Property vPosLinkDeviceModel() As String
        Get
            Return posLinkDeviceModel
        End Get
        Set(ByVal value As String)
            posLinkDeviceModel = value
        End Set
    End Property

    Public Property vPosLinkIsAllowPartialAmount() As Boolean
        Get
            Return posLinkIsAllowPartialAmount
        End Get
        Set(ByVal value As Boolean)
            posLinkIsAllowPartialAmount = value
        End Set
    End Property


    Public Property vCallingNoScreenNumOfImages() As Integer
        Get
            Return callingNoScreenNumOfImages
        End Get
        Set(ByVal value As Integer)
            callingNoScreenNumOfImages = value
        End Set
    End Property

    Public Property vSpeakCallingNoText() As String
        Get
            Return speakCallingNoText
        End Get
        Set(ByVal value As String)
            speakCallingNoText = value
        End Set
    End Property

    Public Property vPosWebApiBaseAddress() As String
        Get
            Return posWebApiBaseAddress
        End Get
        Set(ByVal value As String)
            posWebApiBaseAddress = value
        End Set
    End Property

    Public Property vPosWebApiClientID() As String
        Get
            Return posWebApiClientID
        End Get
        Set(ByVal value As String)
            posWebApiClientID = value
        End Set
    End Property


    Public Property vPosWebApiClientSecret() As String
        Get
            Return posWebApiClientSecret
        End Get
        Set(ByVal value As String)
            posWebApiClientSecret = value
        End Set
    End Property

    Public Property vPoslinkIsAutoRegisterIP() As Boolean
        Get
            Return poslinkIsAutoRegisterIP
        End Get
        Set(ByVal value As Boolean)
            poslinkIsAutoRegisterIP = value
        End Set
    End Property

    Public Property vPosLinkEnableAutoBatch() As Boolean
        Get
            Return posLinkEnableAutoBatch
        End Get
        Set(ByVal value As Boolean)
            posLinkEnableAutoBatch = value
        End Set
    End Property

    ''' <summary>
    ''' The value is stored as a Date. Only its time-of-day part is set by the default.
    ''' </summary>
    Public Property vPosLinkPosLinkStartBatchTime() As Date
        Get
            ' Date is a structure, so Get gives the caller its own copy. Changing the returned
            ' value, for example with AddHours, does not alter the stored time. With the default,
            ' TimeOfDay is 01:00:00, or 3600 seconds after midnight.
            Return posLinkPosLinkStartBatchTime
        End Get
        Set(ByVal value As Date)
            posLinkPosLinkStartBatchTime = value
        End Set
    End Property

    ''' <summary>
    ''' The default stop time has a TimeOfDay of 01:30:00, or 5400 seconds. A time of 1:15 (4500
    ''' seconds) falls inside 3600 to 5400, and 1:45 (6300 seconds) does not. A window that crosses
    ''' midnight, such as 23:30 to 0:30, has a stop time of day smaller than its start, so no time
    ''' can be both at or after the start and before the stop.
    ''' </summary>
    Public Property vPosLinkPosLinkStopBatchTime() As Date
        Get
            Return posLinkPosLinkStopBatchTime
        End Get
        Set(ByVal value As Date)
            posLinkPosLinkStopBatchTime = value
        End Set
    End Property

    Public Property vCallingNoFontSizeNTime() As Double
        Get
            Return callingNoFontSizeNTime
        End Get
        Set(ByVal value As Double)
            callingNoFontSizeNTime = value
        End Set
    End Property


    Public Property vTerminalDeviceIp() As String
        Get
            Return terminalDeviceIp
        End Get
        Set(ByVal value As String)
            terminalDeviceIp = value
        End Set
    End Property
    Public Property vDoNotShowRemoveCardForCreditCard() As Boolean
        Get
            Return doNotShowRemoveCardForCreditCard
        End Get
        Set(ByVal value As Boolean)
            doNotShowRemoveCardForCreditCard = value
        End Set
    End Property
    Public Property vIsPrintCreditCardReceiptLocal() As Boolean
        Get
            Return isPrintCreditCardReceiptLocal
        End Get
        Set(ByVal value As Boolean)
            isPrintCreditCardReceiptLocal = value
        End Set
    End Property


    Public Property vIsOverrideIsEnableAdvanceCreditCardSetting() As Boolean
        Get
            Return isOverrideIsEnableAdvanceCreditCardSetting
        End Get
        Set(ByVal value As Boolean)
            isOverrideIsEnableAdvanceCreditCardSetting = value
        End Set
    End Property

    Public Property vAdvanceCreditCardReceiptSetting() As String
        Get
            Return advanceCreditCardReceiptSetting
        End Get
        Set(ByVal value As String)
            advanceCreditCardReceiptSetting = value
        End Set
    End Property
    Public Property vIsShowManageCreditCard() As Boolean
        Get
            Return isShowManageCreditCard
        End Get
        Set(ByVal value As Boolean)
            isShowManageCreditCard = value
        End Set
    End Property


    ''' <summary>
    ''' The report timeout and the command timeout are separate fields, both -1 by default. Setting
    ''' one leaves the other at -1.
    ''' </summary>
    Public Property vSqlReportTimeOut() As Integer
        Get
            Return sqlReportTimeOut
        End Get
        Set(value As Integer)
            sqlReportTimeOut = value
        End Set
    End Property


    Public Property vSelfOrderReceiptAdvanceSettingXml() As String
        Get
            Return selfOrderReceiptAdvanceSettingXml
        End Get
        Set(ByVal value As String)
            selfOrderReceiptAdvanceSettingXml = value
        End Set
    End Property


    ''' <summary>
    ''' Each set replaces the previous message rather than adding to it, and reading does not clear
    ''' it. An old message stays until it is set again.
    ''' </summary>
    Public Property vErrorMsg() As String
        Get
            Return errorMsg
        End Get
        Set(ByVal value As String)
            errorMsg = value
        End Set
    End Property
    Public Property vPosLinkDoNotBreakNewLineForTipSelection() As Boolean
        Get
            Return posLinkDoNotBreakNewLineForTipSelection
        End Get
        Set(ByVal value As Boolean)
            posLinkDoNotBreakNewLineForTipSelection = value
        End Set
    End Property

    Public Property vPosLinkEnableOfflineTransaction() As Boolean
        Get
            Return posLinkEnableOfflineTransaction
        End Get
        Set(ByVal value As Boolean)
            posLinkEnableOfflineTransaction = value
        End Set
    End Property

    Public Property vReceiptAdvanceSettingXML() As String
        Get
            Return receiptAdvanceSettingXML
        End Get
        Set(ByVal value As String)
            receiptAdvanceSettingXML = value
        End Set
    End Property

    Public Property vPackingAdvanceSettingXML() As String
        Get
            Return packingAdvanceSettingXML
        End Get
        Set(ByVal value As String)
            packingAdvanceSettingXML = value
        End Set
    End Property
    ''' <summary>
    ''' This property and its field share the spelling Advacen. The receipt and packing counterparts
    ''' use Advance, so a name-based lookup must use the spelling each member has.
    ''' </summary>
    Public Property vRunnerAdvacenSettingXML() As String
        Get
            Return runnerAdvacenSettingXML
        End Get
        Set(ByVal value As String)
            runnerAdvacenSettingXML = value
        End Set
    End Property

    Public Property vIsShowControlCallingNoButton() As Boolean
        Get
            Return isShowControlCallingNoButton
        End Get
        Set(ByVal value As Boolean)
            isShowControlCallingNoButton = value
        End Set
    End Property
    Public Property vIsReplacePosLinkLocalHostIp() As Boolean
        Get
            Return isReplacePosLinkLocalHostIp
        End Get
        Set(ByVal value As Boolean)
            isReplacePosLinkLocalHostIp = value
        End Set
    End Property
    Public Property vIsUseLocalDeviceCreditCardProcessingApi() As Boolean
        Get
            Return isUseLocalDeviceCreditCardProcessingApi
        End Get
        Set(ByVal value As Boolean)
            isUseLocalDeviceCreditCardProcessingApi = value
        End Set
    End Property

    Public Property vCodeFunctionForApp() As Integer
        Get
            Return codeFunctionForApp
        End Get
        Set(ByVal value As Integer)
            codeFunctionForApp = value
        End Set
    End Property
    Public Property vPosLinkDoNotCheckAuthCodeForAddingTip() As Boolean
        Get
            Return posLinkDoNotCheckAuthCodeForAddingTip
        End Get
        Set(ByVal value As Boolean)
            posLinkDoNotCheckAuthCodeForAddingTip = value
        End Set
    End Property

    Public Property vSelfOrderPayByGiftCard() As Boolean
        Get
            Return selfOrderPayByGiftCard
        End Get
        Set(ByVal value As Boolean)
            selfOrderPayByGiftCard = value
        End Set
    End Property
    ''' <summary>
    ''' Get returns the held object itself, so changes made through it are seen by this instance.
    ''' Set stores whatever is passed, including Nothing, without copying.
    ''' </summary>
    Public Property vMy911CfgSetting() As my911Cfg
        Get
            ' Because Set stores the reference it is given, two terminalInfo instances share one
            ' my911Cfg object only when a caller passes the same object to both. Otherwise each
            ' keeps the one it built at construction.
            Return my911CfgSetting
        End Get
        Set(ByVal value As my911Cfg)
            my911CfgSetting = value
        End Set
    End Property
    Public Property vSelfOrderReceiptPrinterName() As String
        Get
            Return selfOrderReceiptPrinterName
        End Get
        Set(ByVal value As String)
            selfOrderReceiptPrinterName = value
        End Set
    End Property
    Public Property vIsShowSelforderPopupNotification() As Boolean
        Get
            Return isShowSelforderPopupNotification
        End Get
        Set(ByVal value As Boolean)
            isShowSelforderPopupNotification = value
        End Set
    End Property
    Public Property vTerminalName() As String
        Get
            Return terminalName
        End Get
        Set(ByVal value As String)
            terminalName = value
        End Set
    End Property

    Public Property vStayOnPreSetFoodTypeForInputDish() As String
        Get
            Return stayOnPreSetFoodTypeForInputDish
        End Get
        Set(ByVal value As String)
            stayOnPreSetFoodTypeForInputDish = value
        End Set
    End Property
    Public Property vPosLinkDeviceMacAddress() As String
        Get
            Return posLinkDeviceMacAddress
        End Get
        Set(ByVal value As String)
            posLinkDeviceMacAddress = value
        End Set
    End Property
    Public Property vServerAllPhyicalNetworkMacAddress() As String
        Get
            Return serverAllPhyicalNetworkMacAddress
        End Get
        Set(ByVal value As String)
            serverAllPhyicalNetworkMacAddress = value
        End Set
    End Property
    ''' <summary>
    ''' This returns and accepts the whole comma-separated list as one string.
    ''' </summary>
    Public Property vPOSPoslinkTipAmountStr() As String
        Get
            ' Nothing requires exactly four entries. Setting 0,5,10 gives three entries after
            ' splitting on commas, and a trailing comma adds an empty fourth entry.
            Return POSPoslinkTipAmountStr
        End Get
        Set(ByVal value As String)
            POSPoslinkTipAmountStr = value
        End Set
    End Property
    ''' <summary>
    ''' This returns and accepts the whole list, including its % signs, as one string.
    ''' </summary>
    Public Property vPOSPoslinkTipPercentageStr() As String
        Get
            ' Nothing keeps this list the same length as the amount list. With the defaults both
            ' hold four entries, but either can be changed on its own.
            Return POSPoslinkTipPercentageStr
        End Get
        Set(ByVal value As String)
            POSPoslinkTipPercentageStr = value
        End Set
    End Property
    ''' <summary>
    ''' The threshold is a single Double, separate from both tip lists. It reads 20 until it is set,
    ''' and fractional thresholds such as 12.5 are kept as given.
    ''' </summary>
    Public Property vUseTipPercentageIfEqualGreatAmount() As Double
        Get
            Return UseTipPercentageIfEqualGreatAmount
        End Get
        Set(ByVal value As Double)
            UseTipPercentageIfEqualGreatAmount = value
        End Set
    End Property
    Public Property vUsePOSTipSelection() As Boolean
        Get
            Return UsePOSTipSelection
        End Get
        Set(ByVal value As Boolean)
            UsePOSTipSelection = value
        End Set
    End Property
    Public Property vLaunchOtherApp() As String
        Get
            Return launchOtherApp
        End Get
        Set(ByVal value As String)
            launchOtherApp = value
        End Set
    End Property
    Public Property vIsShowTimeCardButton() As Boolean
        Get
            Return isShowTimeCardButton
        End Get
        Set(ByVal value As Boolean)
            isShowTimeCardButton = value
        End Set
    End Property

    Public Property vIsShowOnScreenSignatureForSign() As Boolean
        Get
            Return isShowOnScreenSignatureForSign
        End Get
        Set(ByVal value As Boolean)
            isShowOnScreenSignatureForSign = value
        End Set
    End Property
    Public Property vIsOverRideOrderTypeButton() As Boolean
        Get
            Return isOverRideOrderTypeButton
        End Get
        Set(ByVal value As Boolean)
            isOverRideOrderTypeButton = value
        End Set
    End Property
    Public Property vDoNotShowOrderTypeDelivery() As Boolean
        Get
            Return doNotShowOrderTypeDelivery
        End Get
        Set(ByVal value As Boolean)
            doNotShowOrderTypeDelivery = value
        End Set
    End Property
    Public Property vDoNotShowOrderTypePickUp() As Boolean
        Get
            Return doNotShowOrderTypePickUp
        End Get
        Set(ByVal value As Boolean)
            doNotShowOrderTypePickUp = value
        End Set
    End Property
    Public Property vDoNotShowOrderTypeStay() As Boolean
        Get
            Return doNotShowOrderTypeStay
        End Get
        Set(ByVal value As Boolean)
            doNotShowOrderTypeStay = value
        End Set
    End Property
    Public Property vDoNotShowOrderTypeToGo() As Boolean
        Get
            Return doNotShowOrderTypeToGo
        End Get
        Set(ByVal value As Boolean)
            doNotShowOrderTypeToGo = value
        End Set
    End Property
    Public Property vDoNotShowOrderTypeDineIn() As Boolean
        Get
            Return doNotShowOrderTypeDineIn
        End Get
        Set(ByVal value As Boolean)
            doNotShowOrderTypeDineIn = value
        End Set
    End Property
    Public Property vDoNotShowOrderTypeBar() As Boolean
        Get
            Return doNotShowOrderTypeBar
        End Get
        Set(ByVal value As Boolean)
            doNotShowOrderTypeBar = value
        End Set
    End Property
    Public Property vIsShowProductPicInSecondDisplay() As Boolean
        Get
            Return isShowProductPicInSecondDisplay
        End Get
        Set(ByVal value As Boolean)
            isShowProductPicInSecondDisplay = value
        End Set
    End Property
    Public Property vShowBottonImageForSecondDisplay() As Boolean
        Get
            Return showBottonImageForSecondDisplay
        End Get
        Set(ByVal value As Boolean)
            showBottonImageForSecondDisplay = value
        End Set
    End Property

    Public Property vCallerIDBroadcastIp() As String
        Get
            Return callerIDBroadcastIp
        End Get
        Set(ByVal value As String)
            callerIDBroadcastIp = value
        End Set
    End Property
    Public Property vAutoMobilePrintingNSecond() As Integer
        Get
            Return autoMobilePrintingNSecond
        End Get
        Set(ByVal value As Integer)
            autoMobilePrintingNSecond = value
        End Set
    End Property
    Public Property vCallerIDBroadcastPort() As Integer
        Get
            Return callerIDBroadcastPort
        End Get
        Set(ByVal value As Integer)
            callerIDBroadcastPort = value
        End Set
    End Property
    Public Property vSelfOrderdoNotHideSavePassword() As Boolean
        Get
            Return selfOrderdoNotHideSavePassword
        End Get
        Set(ByVal value As Boolean)
            selfOrderdoNotHideSavePassword = value
        End Set
    End Property
    Public Property vPosLinkDoNotSetHostresponeTimeAtFirsttime() As Boolean
        Get
            Return posLinkDoNotSetHostresponeTimeAtFirsttime
        End Get
        Set(ByVal value As Boolean)
            posLinkDoNotSetHostresponeTimeAtFirsttime = value
        End Set
    End Property
    ''' <summary>
    ''' This layout type and vSelfOrderDishLayoutType are independent Integers that both start at 0.
    ''' Setting one does not change the other.
    ''' </summary>
    Public Property vSelfOrderLayoutType() As Integer
        Get
            Return selfOrderLayoutType
        End Get
        Set(ByVal value As Integer)
            selfOrderLayoutType = value
        End Set
    End Property
    Public Property vPosLinkPromptTipSelection() As Boolean
        Get
            Return posLinkPromptTipSelection
        End Get
        Set(ByVal value As Boolean)
            posLinkPromptTipSelection = value
        End Set
    End Property
    Public Property vIsAcceptCreditCardOnlyForThisTerminal() As Boolean
        Get
            Return isAcceptCreditCardOnlyForThisTerminal
        End Get
        Set(ByVal value As Boolean)
            isAcceptCreditCardOnlyForThisTerminal = value
        End Set
    End Property
    ''' <summary>
    ''' With the defaults, 5 minutes is 300 seconds. At the 30-second calling-number refresh rate,
    ''' 300 divided by 30 gives 10 refresh periods within one clear period.
    ''' </summary>
    Public Property vClearCallingNoScreenStatusAfterNMinutes() As Double
        Get
            Return clearCallingNoScreenStatusAfterNMinutes
        End Get
        Set(ByVal value As Double)
            clearCallingNoScreenStatusAfterNMinutes = value
        End Set
    End Property
    Public Property vCallingNoNSecondRefreshRate() As Integer
        Get
            Return callingNoNSecondRefreshRate
        End Get
        Set(ByVal value As Integer)
            callingNoNSecondRefreshRate = value
        End Set
    End Property
    Public Property vIsUseCallingNoScreenOnly() As Boolean
        Get
            Return isUseCallingNoScreenOnly
        End Get
        Set(ByVal value As Boolean)
            isUseCallingNoScreenOnly = value
        End Set
    End Property
    Public Property vSelfOrderAddCartSpeed() As Integer
        Get
            Return selfOrderAddCartSpeed
        End Get
        Set(ByVal value As Integer)
            selfOrderAddCartSpeed = value
        End Set
    End Property
    Public Property vPosWcfServiceAddress() As String
        Get
            Return posWcfServiceAddress
        End Get
        Set(ByVal value As String)
            posWcfServiceAddress = value
        End Set
    End Property
    Public Property vIsUsePosWcfService() As Boolean
        Get
            Return isUsePosWcfService
        End Get
        Set(ByVal value As Boolean)
            isUsePosWcfService = value
        End Set
    End Property
    Public Property vIsUseDorlerelPosService() As Boolean
        Get
            Return isUseDorlerelPosService
        End Get
        Set(ByVal value As Boolean)
            isUseDorlerelPosService = value
        End Set
    End Property
    Public Property vIsShowReportButtonOnMainScreen() As Boolean
        Get
            Return isShowReportButtonOnMainScreen
        End Get
        Set(ByVal value As Boolean)
            isShowReportButtonOnMainScreen = value
        End Set
    End Property
    Public Property vPosLinkOverideDuplicatedTran() As Boolean
        Get
            Return posLinkOverideDuplicatedTran
        End Get
        Set(ByVal value As Boolean)
            posLinkOverideDuplicatedTran = value
        End Set
    End Property
    Public Property vPosLinkDeviceSnEncrypt() As String
        Get
            Return posLinkDeviceSnEncrypt
        End Get
        Set(ByVal value As String)
            posLinkDeviceSnEncrypt = value
        End Set
    End Property
    Public Property vPosLinkDeviceSn() As String
        Get
            Return posLinkDeviceSn
        End Get
        Set(ByVal value As String)
            posLinkDeviceSn = value
        End Set
    End Property
    Public Property vTypeMap() As Integer
        Get
            Return typeMap
        End Get
        Set(ByVal value As Integer)
            typeMap = value
        End Set
    End Property

    Public Property vSelfOrderAssignTable() As String
        Get
            Return selfOrderAssignTable
        End Get
        Set(ByVal value As String)
            selfOrderAssignTable = value
        End Set
    End Property
    Public Property vSelfOrderDineInOnly() As Boolean
        Get
            Return selfOrderDineInOnly
        End Get
        Set(ByVal value As Boolean)
            selfOrderDineInOnly = value
        End Set
    End Property
    Public Property vSelfOrderPayInCounter() As Boolean
        Get
            Return selfOrderPayInCounter
        End Get
        Set(ByVal value As Boolean)
            selfOrderPayInCounter = value
        End Set
    End Property
    Public Property vSelfOrderSendToKitchenAfterPayAtCounter() As Boolean
        Get
            Return selfOrderSendToKitchenAfterPayAtCounter
        End Get
        Set(ByVal value As Boolean)
            selfOrderSendToKitchenAfterPayAtCounter = value
        End Set
    End Property
    Public Property vSelfOrderDoNotShowStayOrderType() As Boolean
        Get
            Return selfOrderDoNotShowStayOrderType
        End Get
        Set(ByVal value As Boolean)
            selfOrderDoNotShowStayOrderType = value
        End Set
    End Property
    Public Property vSelfOrderDoNotShowDeliveryOrderType() As Boolean
        Get
            Return selfOrderDoNotShowDeliveryOrderType
        End Get
        Set(ByVal value As Boolean)
            selfOrderDoNotShowDeliveryOrderType = value
        End Set
    End Property
    Public Property vSelfOrderDoNotShowPickupOrderType() As Boolean
        Get
            Return selfOrderDoNotShowPickupOrderType
        End Get
        Set(ByVal value As Boolean)
            selfOrderDoNotShowPickupOrderType = value
        End Set
    End Property
    Public Property vSelfOrderDoNotShowTogoOrderType() As Boolean
        Get
            Return selfOrderDoNotShowTogoOrderType
        End Get
        Set(ByVal value As Boolean)
            selfOrderDoNotShowTogoOrderType = value
        End Set
    End Property
    ''' <summary>
    ''' The default of 15 seconds gives 60 divided by 15, or 4 refreshes per minute. Zero or a
    ''' negative number is stored as given.
    ''' </summary>
    Public Property vNSecondRefreshRateForKitchenDisplay() As Integer
        Get
            Return nSecondRefreshRateForKitchenDisplay
        End Get
        Set(ByVal value As Integer)
            nSecondRefreshRateForKitchenDisplay = value
        End Set
    End Property

    Public Property vIsUseNMinuteTurnOtherColorForKitchenDisplayByOrderType() As Boolean
        Get
            Return isUseNMinuteTurnOtherColorForKitchenDisplayByOrderType
        End Get
        Set(ByVal value As Boolean)
            isUseNMinuteTurnOtherColorForKitchenDisplayByOrderType = value
        End Set
    End Property
    Public Property vNMinuteTurnOtherColorForKitchenDisplayDelivery() As Integer
        Get
            Return nMinuteTurnOtherColorForKitchenDisplayDelivery
        End Get
        Set(ByVal value As Integer)
            nMinuteTurnOtherColorForKitchenDisplayDelivery = value
        End Set
    End Property
    Public Property vNMinuteTurnOtherColorForKitchenDisplayPickUp() As Integer
        Get
            Return nMinuteTurnOtherColorForKitchenDisplayPickUp
        End Get
        Set(ByVal value As Integer)
            nMinuteTurnOtherColorForKitchenDisplayPickUp = value
        End Set
    End Property
    Public Property vNMinuteTurnOtherColorForKitchenDisplayStay() As Integer
        Get
            Return nMinuteTurnOtherColorForKitchenDisplayStay
        End Get
        Set(ByVal value As Integer)
            nMinuteTurnOtherColorForKitchenDisplayStay = value
        End Set
    End Property
    Public Property vNMinuteTurnOtherColorForKitchenDisplayToGo() As Integer
        Get
            Return nMinuteTurnOtherColorForKitchenDisplayToGo
        End Get
        Set(ByVal value As Integer)
            nMinuteTurnOtherColorForKitchenDisplayToGo = value
        End Set
    End Property
    Public Property vNMinuteTurnOtherColorForKitchenDisplayDineIn() As Integer
        Get
            Return nMinuteTurnOtherColorForKitchenDisplayDineIn
        End Get
        Set(ByVal value As Integer)
            nMinuteTurnOtherColorForKitchenDisplayDineIn = value
        End Set
    End Property
    Public Property vNMinuteTurnOtherColorForKitchenDisplayBar() As Integer
        Get
            Return nMinuteTurnOtherColorForKitchenDisplayBar
        End Get
        Set(ByVal value As Integer)
            nMinuteTurnOtherColorForKitchenDisplayBar = value
        End Set
    End Property
    Public Property vNMinuteTurnOtherColorForKitchenDisplayDeliverySecondTime() As Integer
        Get
            Return nMinuteTurnOtherColorForKitchenDisplayDeliverySecondTime
        End Get
        Set(ByVal value As Integer)
            nMinuteTurnOtherColorForKitchenDisplayDeliverySecondTime = value
        End Set
    End Property
    Public Property vNMinuteTurnOtherColorForKitchenDisplayPickUpSecondTime() As Integer
        Get
            Return nMinuteTurnOtherColorForKitchenDisplayPickUpSecondTime
        End Get
        Set(ByVal value As Integer)
            nMinuteTurnOtherColorForKitchenDisplayPickUpSecondTime = value
        End Set
    End Property
    Public Property vNMinuteTurnOtherColorForKitchenDisplayStaySecondTime() As Integer
        Get
            Return nMinuteTurnOtherColorForKitchenDisplayStaySecondTime
        End Get
        Set(ByVal value As Integer)
            nMinuteTurnOtherColorForKitchenDisplayStaySecondTime = value
        End Set
    End Property
    Public Property vNMinuteTurnOtherColorForKitchenDisplayToGoSecondTime() As Integer
        Get
            Return nMinuteTurnOtherColorForKitchenDisplayToGoSecondTime
        End Get
        Set(ByVal value As Integer)
            nMinuteTurnOtherColorForKitchenDisplayToGoSecondTime = value
        End Set
    End Property
    Public Property vNMinuteTurnOtherColorForKitchenDisplayDineInSecondTime() As Integer
        Get
            Return nMinuteTurnOtherColorForKitchenDisplayDineInSecondTime
        End Get
        Set(ByVal value As Integer)
            nMinuteTurnOtherColorForKitchenDisplayDineInSecondTime = value
        End Set
    End Property
    Public Property vNMinuteTurnOtherColorForKitchenDisplayBarSecondTime() As Integer
        Get
            Return nMinuteTurnOtherColorForKitchenDisplayBarSecondTime
        End Get
        Set(ByVal value As Integer)
            nMinuteTurnOtherColorForKitchenDisplayBarSecondTime = value
        End Set
    End Property
    Public Property vTurnInOtherColorAfterNMinuteColor() As String
        Get
            Return turnInOtherColorAfterNMinuteColor
        End Get
        Set(ByVal value As String)
            turnInOtherColorAfterNMinuteColor = value
        End Set
    End Property
    Public Property vTurnInOtherColorAfterNMinuteColorSecondTime() As String
        Get
            Return turnInOtherColorAfterNMinuteColorSecondTime
        End Get
        Set(ByVal value As String)
            turnInOtherColorAfterNMinuteColorSecondTime = value
        End Set
    End Property
    Public Property vNMinuteTurnOtherColorForKitchenDisplaySecondTime() As Integer
        Get
            Return nMinuteTurnOtherColorForKitchenDisplaySecondTime
        End Get
        Set(ByVal value As Integer)
            nMinuteTurnOtherColorForKitchenDisplaySecondTime = value
        End Set
    End Property
    Public Property vIsChangeEMenuButtonToSelfOrder() As Boolean
        Get
            Return isChangeEMenuButtonToSelfOrder
        End Get
        Set(ByVal value As Boolean)
            isChangeEMenuButtonToSelfOrder = value
        End Set
    End Property
    Public Property vUseRemotePrinting() As Boolean
        Get
            Return useRemotePrinting
        End Get
        Set(ByVal value As Boolean)
            useRemotePrinting = value
        End Set
    End Property
    Public Property vLimitFunction() As Integer
        Get
            Return limitFunction
        End Get
        Set(ByVal value As Integer)
            limitFunction = value
        End Set
    End Property

    Public Property vPosLinkIsUseSignature() As Boolean
        Get
            Return posLinkIsUseSignature
        End Get
        Set(ByVal value As Boolean)
            posLinkIsUseSignature = value
        End Set
    End Property
    Public Property vPosLinkTurnOnLog() As Boolean
        Get
            Return posLinkTurnOnLog
        End Get
        Set(ByVal value As Boolean)
            posLinkTurnOnLog = value
        End Set
    End Property
    Public Property vPosLinkIsShowSignature() As Boolean
        Get
            Return posLinkIsShowSignature
        End Get
        Set(ByVal value As Boolean)
            posLinkIsShowSignature = value
        End Set
    End Property


    Public Property vIsUseTerminalForShortReport() As Boolean
        Get
            Return isUseTerminalForShortReport
        End Get
        Set(ByVal value As Boolean)
            isUseTerminalForShortReport = value
        End Set
    End Property

    Public Property vChargeProSetupString() As String
        Get
            Return chargeProSetupString
        End Get
        Set(ByVal value As String)
            chargeProSetupString = value
        End Set
    End Property
    Public Property vNMinuteTurnOtherColorForKitchenDisplay() As Integer
        Get
            Return nMinuteTurnOtherColorForKitchenDisplay
        End Get
        Set(ByVal value As Integer)
            nMinuteTurnOtherColorForKitchenDisplay = value
        End Set
    End Property

    Public Property vOtherScheduleLink() As String
        Get
            Return otherScheduleLink
        End Get
        Set(ByVal value As String)
            otherScheduleLink = value
        End Set
    End Property
    Public Property vFireFoxOrXulRunnerDir() As String
        Get
            Return fireFoxOrXulRunnerDir
        End Get
        Set(ByVal value As String)
            fireFoxOrXulRunnerDir = value
        End Set
    End Property

    Public Property vDoNotCorrectSystemTimeAfterPosStartUp() As Boolean
        Get
            Return doNotCorrectSystemTimeAfterPosStartUp
        End Get
        Set(ByVal value As Boolean)
            doNotCorrectSystemTimeAfterPosStartUp = value
        End Set
    End Property

    Public Property vIsShowSecondDisplayForReservation() As Boolean
        Get
            Return isShowSecondDisplayForReservation
        End Get
        Set(ByVal value As Boolean)
            isShowSecondDisplayForReservation = value
        End Set
    End Property
    Public Property vIsTerminalOnlyForEMenu() As Boolean
        Get
            Return isTerminalOnlyForEMenu
        End Get
        Set(ByVal value As Boolean)
            isTerminalOnlyForEMenu = value
        End Set
    End Property
    Public Property vEnableEMenuButton() As Boolean
        Get
            Return enableEMenuButton
        End Get
        Set(ByVal value As Boolean)
            enableEMenuButton = value
        End Set
    End Property
    Public Property vEnableEMenuButtonPlaceOrder() As Boolean
        Get
            Return enableEMenuButtonPlaceOrder
        End Get
        Set(ByVal value As Boolean)
            enableEMenuButtonPlaceOrder = value
        End Set
    End Property
    Public Property vIsReplaceStoreIDByTerminalStoreID() As Boolean
        Get
            Return isReplaceStoreIDByTerminalStoreID
        End Get
        Set(ByVal value As Boolean)
            isReplaceStoreIDByTerminalStoreID = value
        End Set
    End Property
    Public Property vIsShowMultiStoreScreen() As Boolean
        Get
            Return isShowMultiStoreScreen
        End Get
        Set(ByVal value As Boolean)
            isShowMultiStoreScreen = value
        End Set
    End Property
    Public Property vStoreIDForStoreInfo() As String
        Get
            Return storeIDForStoreInfo
        End Get
        Set(ByVal value As String)
            storeIDForStoreInfo = value
        End Set
    End Property
    Public Property vIsShowStayPackingOrderForKitchenDisplay() As Boolean
        Get
            Return isShowStayPackingOrderForKitchenDisplay
        End Get
        Set(ByVal value As Boolean)
            isShowStayPackingOrderForKitchenDisplay = value
        End Set
    End Property
    Public Property vIsShowPickupPackingOrderForKitchenDisplay() As Boolean
        Get
            Return isShowPickupPackingOrderForKitchenDisplay
        End Get
        Set(ByVal value As Boolean)
            isShowPickupPackingOrderForKitchenDisplay = value
        End Set
    End Property
    Public Property vIsShowDeliverPackingOrderForKitchenDisplay() As Boolean
        Get
            Return isShowDeliverPackingOrderForKitchenDisplay
        End Get
        Set(ByVal value As Boolean)
            isShowDeliverPackingOrderForKitchenDisplay = value
        End Set
    End Property


    Public Property vIsOnlyAddNewWindowFormName() As Boolean
        Get
            Return isOnlyAddNewWindowFormName
        End Get
        Set(ByVal value As Boolean)
            isOnlyAddNewWindowFormName = value
        End Set
    End Property
    Public Property vIsSaveWindowsFormName() As Boolean
        Get
            Return isSaveWindowsFormName
        End Get
        Set(ByVal value As Boolean)
            isSaveWindowsFormName = value
        End Set
    End Property
    Public Property vIsUseMultiLanguageFile() As Boolean
        Get
            Return isUseMultiLanguageFile
        End Get
        Set(ByVal value As Boolean)
            isUseMultiLanguageFile = value
        End Set
    End Property


    Public Property vDvrTextInsertTcpIpDeviceID() As String
        Get
            Return dvrTextInsertTcpIpDeviceID
        End Get
        Set(ByVal value As String)
            dvrTextInsertTcpIpDeviceID = value
        End Set
    End Property

    Public Property vDvrTextInsertTcpIpAddress() As String
        Get
            Return dvrTextInsertTcpIpAddress
        End Get
        Set(ByVal value As String)
            dvrTextInsertTcpIpAddress = value
        End Set
    End Property

    Public Property vDvrTextInsertTcpIpPort() As String
        Get
            Return dvrTextInsertTcpIpPort
        End Get
        Set(ByVal value As String)
            dvrTextInsertTcpIpPort = value
        End Set
    End Property

    Public Property vDvrTextInsertNewLine() As String
        Get
            Return dvrTextInsertNewLine
        End Get
        Set(ByVal value As String)
            dvrTextInsertNewLine = value
        End Set
    End Property

    Public Property vPoleDisplayNewLine() As String
        Get
            Return poleDisplayNewLine
        End Get
        Set(ByVal value As String)
            poleDisplayNewLine = value
        End Set
    End Property

    Public Property vPoleDisplayInitialCmd() As String
        Get
            Return poleDisplayInitialCmd
        End Get
        Set(ByVal value As String)
            poleDisplayInitialCmd = value
        End Set
    End Property
    Public Property vPoleDisplayClearScreenCmd() As String
        Get
            Return poleDisplayClearScreenCmd
        End Get
        Set(ByVal value As String)
            poleDisplayClearScreenCmd = value
        End Set
    End Property
    Public Property vDoNotDetectCashdrawerStatus() As Boolean
        Get
            Return doNotDetectCashdrawerStatus
        End Get
        Set(ByVal value As Boolean)
            doNotDetectCashdrawerStatus = value
        End Set
    End Property
    Public Property vCashDrawerSerialPort() As String
        Get
            Return cashDrawerSerialPort
        End Get
        Set(ByVal value As String)
            cashDrawerSerialPort = value
        End Set
    End Property

    Public Property vDoNotShowDailyReport() As Boolean
        Get
            Return doNotShowDailyReport
        End Get
        Set(ByVal value As Boolean)
            doNotShowDailyReport = value
        End Set
    End Property
    Public Property vDoNotShowCloseOut() As Boolean
        Get
            Return doNotShowCloseOut
        End Get
        Set(ByVal value As Boolean)
            doNotShowCloseOut = value
        End Set
    End Property
    Public Property vPrintFontSizePlusOverride() As Double
        Get
            Return printFontSizePlusOverride
        End Get
        Set(ByVal value As Double)
            printFontSizePlusOverride = value
        End Set
    End Property
    Public Property vShrinkXOverride() As Double
        Get
            Return shrinkXOverride
        End Get
        Set(ByVal value As Double)
            shrinkXOverride = value
        End Set
    End Property


    ''' <summary>
    ''' The command timeout reads -1 until it is set. It is separate from vSqlReportTimeOut, so
    ''' setting one does not change the other.
    ''' </summary>
    Public Property vSqlCommandTimeOut() As Integer
        Get
            Return sqlCommandTimeOut
        End Get
        Set(value As Integer)
            sqlCommandTimeOut = value
        End Set
    End Property
    Public Property vIsDisableTestDBConnectAtStartUp() As Boolean
        Get
            Return isDisableTestDBConnectAtStartUp
        End Get
        Set(ByVal value As Boolean)
            isDisableTestDBConnectAtStartUp = value
        End Set
    End Property
    Public Property vDoNotClearPrinterDocumentAtStartUp() As Boolean
        Get
            Return doNotClearPrinterDocumentAtStartUp
        End Get
        Set(ByVal value As Boolean)
            doNotClearPrinterDocumentAtStartUp = value
        End Set
    End Property

    ''' <summary>
    ''' This flag is stored apart from isSerialScale and serialPortScale. It keeps its value even
    ''' when the scale is not a serial scale.
    ''' </summary>
    Public Property vDoNotCloseComPortForScaleAfterOpen() As Boolean
        Get
            Return doNotCloseComPortForScaleAfterOpen
        End Get
        Set(ByVal value As Boolean)
            doNotCloseComPortForScaleAfterOpen = value
        End Set
    End Property
    Public Property vLineDisplayLogicalName() As String
        Get
            Return lineDisplayLogicalName
        End Get
        Set(ByVal value As String)
            lineDisplayLogicalName = value
        End Set
    End Property
    Public Property vLineDisplayUseServicesName() As Boolean
        Get
            Return lineDisplayUseServicesName
        End Get
        Set(ByVal value As Boolean)
            lineDisplayUseServicesName = value
        End Set
    End Property

    Public Property vMsrLogicalName() As String
        Get
            Return msrLogicalName
        End Get
        Set(ByVal value As String)
            msrLogicalName = value
        End Set
    End Property
    Public Property vMsrUseServicesName() As Boolean
        Get
            Return msrUseServicesName
        End Get
        Set(ByVal value As Boolean)
            msrUseServicesName = value
        End Set
    End Property
    Public Property vCashDrawer1LogicalName() As String
        Get
            Return cashDrawer1LogicalName
        End Get
        Set(ByVal value As String)
            cashDrawer1LogicalName = value
        End Set
    End Property
    Public Property vCashDrawer2LogicalName() As String
        Get
            Return cashDrawer2LogicalName
        End Get
        Set(ByVal value As String)
            cashDrawer2LogicalName = value
        End Set
    End Property
    Public Property vCashDrawer1UseServicesName() As Boolean
        Get
            Return cashDrawer1UseServicesName
        End Get
        Set(ByVal value As Boolean)
            cashDrawer1UseServicesName = value
        End Set
    End Property
    Public Property vCashDrawer2UseServicesName() As Boolean
        Get
            Return cashDrawer2UseServicesName
        End Get
        Set(ByVal value As Boolean)
            cashDrawer2UseServicesName = value
        End Set
    End Property


    Public Property vIsAutoAction() As Boolean
        Get
            Return isAutoAction
        End Get
        Set(ByVal value As Boolean)
            isAutoAction = value
        End Set
    End Property

    Public Property vIsAutoFixPrinter() As Boolean
        Get
            Return isAutoFixPrinter
        End Get
        Set(ByVal value As Boolean)
            isAutoFixPrinter = value
        End Set
    End Property


    Public Property vPosLinkCommType() As String
        Get
            Return posLinkCommType
        End Get
        Set(ByVal value As String)
            posLinkCommType = value
        End Set
    End Property
    Public Property vPosLinkTimeOut() As Integer
        Get
            Return posLinkTimeOut
        End Get
        Set(ByVal value As Integer)
            posLinkTimeOut = value
        End Set
    End Property
    Public Property vPosLinkSerialPort() As String
        Get
            Return posLinkSerialPort
        End Get
        Set(ByVal value As String)
            posLinkSerialPort = value
        End Set
    End Property
    Public Property vPosLinkDestIP() As String
        Get
            Return posLinkDestIP
        End Get
        Set(ByVal value As String)
            posLinkDestIP = value
        End Set
    End Property
    Public Property vPosLinkDestPort() As String
        Get
            Return posLinkDestPort
        End Get
        Set(ByVal value As String)
            posLinkDestPort = value
        End Set
    End Property
    Public Property vIsUseBackupNow() As Boolean
        Get
            Return isUseBackupNow
        End Get
        Set(ByVal value As Boolean)
            isUseBackupNow = value
        End Set
    End Property
    Public Property vCopyMenuToBackupSqlServerName() As String
        Get
            Return copyMenuToBackupSqlServerName
        End Get
        Set(ByVal value As String)
            copyMenuToBackupSqlServerName = value
        End Set
    End Property
    Public Property vBackupSqlServerName() As String
        Get
            Return backupSqlServerName
        End Get
        Set(ByVal value As String)
            backupSqlServerName = value
        End Set
    End Property
    Public Property vUseESCPOSForDisplayLine() As Boolean
        Get
            Return useESCPOSForDisplayLine
        End Get
        Set(ByVal value As Boolean)
            useESCPOSForDisplayLine = value
        End Set
    End Property
    Public Property vMousePenPath() As String
        Get
            Return mousePenPath
        End Get
        Set(ByVal value As String)
            mousePenPath = value
        End Set
    End Property
    Public Property vMousePenType() As Integer
        Get
            Return mousePenType
        End Get
        Set(ByVal value As Integer)
            mousePenType = value
        End Set
    End Property
    Public Property vEnableShowOrderTypeForPackingKitchenDisplay() As Boolean
        Get
            Return enableShowOrderTypeForPackingKitchenDisplay
        End Get
        Set(ByVal value As Boolean)
            enableShowOrderTypeForPackingKitchenDisplay = value
        End Set
    End Property
    Public Property vIsShowToGoPackingOrderForKitchenDisplay() As Boolean
        Get
            Return isShowToGoPackingOrderForKitchenDisplay
        End Get
        Set(ByVal value As Boolean)
            isShowToGoPackingOrderForKitchenDisplay = value
        End Set
    End Property
    ''' <summary>
    ''' This name starts with a lowercase "vis", unlike the other properties. Visual Basic ignores
    ''' the difference, but C# callers and reflection by name see the exact casing.
    ''' </summary>
    Public Property visShowAlertButton() As Boolean
        Get
            Return isShowAlertButton
        End Get
        Set(ByVal value As Boolean)
            isShowAlertButton = value
        End Set
    End Property

    Public Property vTypeScale() As Integer
        Get
            Return typeScale
        End Get
        Set(ByVal value As Integer)
            typeScale = value
        End Set
    End Property

    Public Property vTotalUsbBoxCallerIDChannelNo() As Integer
        Get
            Return totalUsbBoxCallerIDChannelNo
        End Get
        Set(ByVal value As Integer)
            totalUsbBoxCallerIDChannelNo = value
        End Set
    End Property
    Public Property vDoNotShowOrderReceiptOnSecondDisplay() As Boolean
        Get
            Return doNotShowOrderReceiptOnSecondDisplay
        End Get
        Set(ByVal value As Boolean)
            doNotShowOrderReceiptOnSecondDisplay = value
        End Set
    End Property

    Public Property vPrintLogoLeftPacking() As Integer
        Get
            Return printLogoLeftPacking
        End Get
        Set(value As Integer)
            printLogoLeftPacking = value
        End Set
    End Property

    Public Property vPrintLogoHeightPacking() As Integer
        Get
            Return printLogoHeightPacking
        End Get
        Set(value As Integer)
            printLogoHeightPacking = value
        End Set
    End Property


    Public Property vPrintLogoLeft() As Integer
        Get
            Return printLogoLeft
        End Get
        Set(value As Integer)
            printLogoLeft = value
        End Set
    End Property
    Public Property vPrintLogoHeight() As Integer
        Get
            Return printLogoHeight
        End Get
        Set(value As Integer)
            printLogoHeight = value
        End Set
    End Property

    Public Property vAllowCriticalSetting() As Boolean
        Get
            Return allowCriticalSetting
        End Get
        Set(value As Boolean)
            allowCriticalSetting = value
        End Set
    End Property
    Public Property vReceiptDishNameFontSize() As Integer
        Get
            Return receiptDishNameFontSize
        End Get
        Set(value As Integer)
            receiptDishNameFontSize = value
        End Set
    End Property

    Public Property vPackingDishNameFontSize() As Integer
        Get
            Return packingDishNameFontSize
        End Get
        Set(value As Integer)
            packingDishNameFontSize = value
        End Set
    End Property

    Public Property vRunnerDishNameFontSize() As Integer
        Get
            Return runnerDishNameFontSize
        End Get
        Set(value As Integer)
            runnerDishNameFontSize = value
        End Set
    End Property
    Public Property vDoNotPrintGiftCardReceipt() As Boolean
        Get
            Return doNotPrintGiftCardReceipt
        End Get
        Set(value As Boolean)
            doNotPrintGiftCardReceipt = value
        End Set
    End Property
    Public Property vInvoiceRollPrinterName() As String
        Get
            Return invoiceRollPrinterName
        End Get
        Set(ByVal value As String)
            invoiceRollPrinterName = value
        End Set
    End Property
    Public Property vIntYesCallerIDComPort() As Integer
        Get
            Return intYesCallerIDComPort
        End Get
        Set(ByVal value As Integer)
            intYesCallerIDComPort = value
        End Set
    End Property
    Public Property vDoNotUseCreditCardThisTerminalOnly() As Boolean
        Get
            Return doNotUseCreditCardThisTerminalOnly
        End Get
        Set(ByVal value As Boolean)
            doNotUseCreditCardThisTerminalOnly = value
        End Set
    End Property


    Public Property vEnableCallerIDDebugMode() As Boolean
        Get
            Return enableCallerIDDebugMode
        End Get
        Set(ByVal value As Boolean)
            enableCallerIDDebugMode = value
        End Set
    End Property

    Public Property vDoNotBroadcaseCallerID() As Boolean
        Get
            Return doNotBroadcaseCallerID
        End Get
        Set(ByVal value As Boolean)
            doNotBroadcaseCallerID = value
        End Set
    End Property
    Public Property vDoNotBroadCaseCallerIDThisTerminal() As Boolean
        Get
            Return doNotBroadCaseCallerIDThisTerminal
        End Get
        Set(ByVal value As Boolean)
            doNotBroadCaseCallerIDThisTerminal = value
        End Set
    End Property


    Public Property vScanner1LogicalName() As String
        Get
            Return scanner1LogicalName
        End Get
        Set(ByVal value As String)
            scanner1LogicalName = value
        End Set
    End Property
    Public Property vScanner2LogicalName() As String
        Get
            Return scanner2LogicalName
        End Get
        Set(ByVal value As String)
            scanner2LogicalName = value
        End Set
    End Property

    Public Property vScanner1UseServicesName() As Boolean
        Get
            Return scanner1UseServicesName
        End Get
        Set(ByVal value As Boolean)
            scanner1UseServicesName = value
        End Set
    End Property
    Public Property vScanner2UseServicesName() As Boolean
        Get
            Return scanner2UseServicesName
        End Get
        Set(ByVal value As Boolean)
            scanner2UseServicesName = value
        End Set
    End Property
    Public Property vAlwayOpenCashDrawer() As Integer
        Get
            Return alwayOpenCashDrawer
        End Get
        Set(ByVal value As Integer)
            alwayOpenCashDrawer = value
        End Set
    End Property
    Public Property vUsePackingDisplayForKitchenAtAutoStartUp() As Boolean
        Get
            Return usePackingDisplayForKitchenAtAutoStartUp
        End Get
        Set(ByVal value As Boolean)
            usePackingDisplayForKitchenAtAutoStartUp = value
        End Set
    End Property
    Public Property vTypeInputDish() As Integer
        Get
            Return typeInputDish
        End Get
        Set(ByVal value As Integer)
            typeInputDish = value
        End Set
    End Property
    ''' <summary>
    ''' The letter after the v is lowercase here, as in visShowAlertButton. Visual Basic callers
    ''' ignore the difference, but C# callers and reflection by exact name must use
    ''' vuseUserInterfaceSetting.
    ''' </summary>
    Public Property vuseUserInterfaceSetting() As Boolean
        Get
            Return useUserInterfaceSetting
        End Get
        Set(ByVal value As Boolean)
            useUserInterfaceSetting = value
        End Set
    End Property
    Public Property vUseLanguageDatabase() As Boolean
        Get
            Return useLanguageDatabase
        End Get
        Set(ByVal value As Boolean)
            useLanguageDatabase = value
        End Set
    End Property

    Public Property vDoNotTurnOffFirewall() As Boolean
        Get
            Return doNotTurnOffFirewall
        End Get
        Set(ByVal value As Boolean)
            doNotTurnOffFirewall = value
        End Set
    End Property


    Public Property vSecondDisplayLanguage() As Integer
        Get
            Return secondDisplayLanguage
        End Get
        Set(ByVal value As Integer)
            secondDisplayLanguage = value
        End Set
    End Property
    Public Property vVideoPathForSecondDisplay() As String
        Get
            Return videoPathForSecondDisplay
        End Get
        Set(ByVal value As String)
            videoPathForSecondDisplay = value
        End Set
    End Property
    Public Property vDoNotPlaySoundForVideoForSecondDisplay() As Boolean
        Get
            Return doNotPlaySoundForVideoForSecondDisplay
        End Get
        Set(ByVal value As Boolean)
            doNotPlaySoundForVideoForSecondDisplay = value
        End Set
    End Property
    Public Property vUseVideoForSecondDisplay() As Boolean
        Get
            Return useVideoForSecondDisplay
        End Get
        Set(ByVal value As Boolean)
            useVideoForSecondDisplay = value
        End Set
    End Property

    Public Property vDoNotPrintRewardReceipt() As Boolean
        Get
            Return doNotPrintRewardReceipt
        End Get
        Set(value As Boolean)
            doNotPrintRewardReceipt = value
        End Set
    End Property
    Public Property vAlwayAskEnterRewardIDBeforePay() As Boolean
        Get
            Return alwayAskEnterRewardIDBeforePay
        End Get
        Set(value As Boolean)
            alwayAskEnterRewardIDBeforePay = value
        End Set
    End Property
    Public Property vMy911ClientName() As String
        Get
            Return my911ClientName
        End Get
        Set(ByVal value As String)
            my911ClientName = value
        End Set
    End Property
    Public Property vMy911ServerName() As String
        Get
            Return my911ServerName
        End Get
        Set(ByVal value As String)
            my911ServerName = value
        End Set
    End Property
    Public Property vMy911JournalDir() As String
        Get
            Return my911JournalDir
        End Get
        Set(ByVal value As String)
            my911JournalDir = value
        End Set
    End Property
    Public Property vMy911MessageDir() As String
        Get
            Return my911MessageDir
        End Get
        Set(ByVal value As String)
            my911MessageDir = value
        End Set
    End Property
    ''' <summary>
    ''' The station ID reads -1 until it is set, because the constructor does not assign it.
    ''' </summary>
    Public Property vMy911StationID() As Integer
        Get
            Return my911StationID
        End Get
        Set(ByVal value As Integer)
            my911StationID = value
        End Set
    End Property

    Public Property vStayLastOrderType() As Boolean
        Get
            Return stayLastOrderType
        End Get
        Set(ByVal value As Boolean)
            stayLastOrderType = value
        End Set
    End Property
    Public Property vSerialPortScale() As String
        Get
            Return serialPortScale
        End Get
        Set(ByVal value As String)
            serialPortScale = value
        End Set
    End Property
    ''' <summary>
    ''' This accepts fractional seconds, such as 2.5.
    ''' </summary>
    Public Property vScaleWeightTimeOutInSecond() As Double
        Get
            ' For a count in milliseconds, multiply by 1000. The default 4 gives 4000, and 2.5
            ' gives 2500.
            Return scaleWeightTimeOutInSecond
        End Get
        Set(value As Double)
            scaleWeightTimeOutInSecond = value
        End Set
    End Property
    Public Property vIsSerialScale() As Boolean
        Get
            Return isSerialScale
        End Get
        Set(value As Boolean)
            isSerialScale = value
        End Set
    End Property
    ''' <summary>
    ''' Get returns the stored array itself, not a copy, so changing an element through the result
    ''' changes this object's setting. Set keeps the caller's array as given, with no length check.
    ''' An array of a different length, or Nothing, replaces the two default slots.
    ''' </summary>
    Public Property vScaleMeasureUnit() As String()
        Get
            Return scaleMeasureUnit
        End Get
        Set(value As String())
            scaleMeasureUnit = value
        End Set
    End Property
    Public Property vIsUseScale() As Boolean
        Get
            Return isUseScale
        End Get
        Set(value As Boolean)
            isUseScale = value
        End Set
    End Property
    Public Property vScaleUseServicesName() As Boolean
        Get
            Return scaleUseServicesName
        End Get
        Set(value As Boolean)
            scaleUseServicesName = value
        End Set
    End Property
    Public Property vScaleLogicalName() As String
        Get
            Return scaleLogicalName
        End Get
        Set(value As String)
            scaleLogicalName = value
        End Set
    End Property
    Public Property vSecondDisplaylImageInterval() As Integer
        Get
            Return secondDisplaylImageInterval
        End Get
        Set(ByVal value As Integer)
            secondDisplaylImageInterval = value
        End Set
    End Property
    Public Property vIsUseSecondDisplay() As Boolean
        Get
            Return isUseSecondDisplay
        End Get
        Set(ByVal value As Boolean)
            isUseSecondDisplay = value
        End Set
    End Property
    Public Property vCashDrawerCode() As String
        Get
            Return cashDrawerCode
        End Get
        Set(ByVal value As String)
            cashDrawerCode = value
        End Set
    End Property
    Public Property vStrKitchenDisplayKeyPad() As String
        Get
            Return strKitchenDisplayKeyPad
        End Get
        Set(ByVal value As String)
            strKitchenDisplayKeyPad = value
        End Set
    End Property
    Public Property vHideOtherButtonForKitchenDisplay() As Boolean
        Get
            Return hideOtherButtonForKitchenDisplay
        End Get
        Set(ByVal value As Boolean)
            hideOtherButtonForKitchenDisplay = value
        End Set
    End Property
    Public Property vAutoStartKitchenDisplay() As Boolean
        Get
            Return autoStartKitchenDisplay
        End Get
        Set(ByVal value As Boolean)
            autoStartKitchenDisplay = value
        End Set
    End Property
    Public Property vPrinterNameForKitchenDisplay() As String
        Get
            Return printerNameForKitchenDisplay
        End Get
        Set(ByVal value As String)
            printerNameForKitchenDisplay = value
        End Set
    End Property
    Public Property vUseKitchenDisplayForFront() As Boolean
        Get
            Return useKitchenDisplayForFront
        End Get
        Set(ByVal value As Boolean)
            useKitchenDisplayForFront = value
        End Set
    End Property
    Public Property vIsShowOpenCashDrawerAtPaymentResult() As Boolean
        Get
            Return isShowOpenCashDrawerAtPaymentResult
        End Get
        Set(ByVal value As Boolean)
            isShowOpenCashDrawerAtPaymentResult = value
        End Set
    End Property

    Public Property vIsAutoPrintWebOrder() As Boolean
        Get
            Return isAutoPrintWebOrder
        End Get
        Set(ByVal value As Boolean)
            isAutoPrintWebOrder = value
        End Set
    End Property
    Public Property vIsColorForReceipt() As Boolean
        Get
            Return isColorForReceipt
        End Get
        Set(ByVal value As Boolean)
            isColorForReceipt = value
        End Set
    End Property
    Public Property vIsColorForPacking() As Boolean
        Get
            Return isColorForPacking
        End Get
        Set(ByVal value As Boolean)
            isColorForPacking = value
        End Set
    End Property
    Public Property vIsColorForRunner() As Boolean
        Get
            Return isColorForRunner
        End Get
        Set(ByVal value As Boolean)
            isColorForRunner = value
        End Set
    End Property
    Public Property vCashDrawerSetting() As Integer
        Get
            Return cashDrawerSetting
        End Get
        Set(ByVal value As Integer)
            cashDrawerSetting = value
        End Set
    End Property
    Public Property vIsHDDInfo() As Boolean
        Get
            Return isHDDInfo
        End Get
        Set(ByVal value As Boolean)
            isHDDInfo = value
        End Set
    End Property

    ''' <summary>
    ''' The value is a Double in minutes. A setting of 1.5 is 90 seconds, and the default 0 is 0
    ''' seconds.
    ''' </summary>
    Public Property vAutoBumpAfterNMinutes() As Double
        Get
            Return autoBumpAfterNMinutes
        End Get
        Set(ByVal value As Double)
            autoBumpAfterNMinutes = value
        End Set
    End Property
    Public Property vXmlSetting() As String
        Get
            Return xmlSetting
        End Get
        Set(ByVal value As String)
            xmlSetting = value
        End Set
    End Property
    ''' <summary>
    ''' Because the version is text, ordinal string comparison puts "10" before "9", since the
    ''' character 1 sorts before 9. Version order therefore needs the text converted to numbers
    ''' first.
    ''' </summary>
    Public Property vDBVersion() As String
        Get
            Return DBVersion
        End Get
        Set(ByVal value As String)
            DBVersion = value
        End Set
    End Property
    Public Property vBackOffice() As String
        Get
            Return backOffice
        End Get
        Set(ByVal value As String)
            backOffice = value
        End Set
    End Property
    Public Property vNotAllowToPay() As Boolean
        Get
            Return notAllowToPay
        End Get
        Set(ByVal value As Boolean)
            notAllowToPay = value
        End Set
    End Property
    Public Property vRunnerPrinterShrinkX() As Integer
        Get
            Return runnerPrinterShrinkX
        End Get
        Set(ByVal value As Integer)
            runnerPrinterShrinkX = value
        End Set
    End Property
    Public Property vRunnerPrinterLang() As Integer
        Get
            Return runnerPrinterLang
        End Get
        Set(ByVal value As Integer)
            runnerPrinterLang = value
        End Set
    End Property

    Public Property vRunnerPrinterName() As String
        Get
            Return runnerPrinterName
        End Get
        Set(ByVal value As String)
            runnerPrinterName = value
        End Set
    End Property

    ''' <summary>
    ''' This property has no As clause, so its type is Object. It is the only untyped property in
    ''' the class. An untyped property, and the string-to-Date initializers on the batch-time
    ''' fields, only compile with Option Strict Off. Callers from other languages see Object, not
    ''' Integer.
    ''' </summary>
    Public Property vDishButtonFontSize()
        Get
            ' Get returns the Integer boxed as an Object, so Option Strict On callers must convert
            ' it; CInt on a new instance gives 12. Besides the conversions noted for Set, Nothing
            ' is stored as 0 and True as -1, and text outside the Integer range throws
            ' OverflowException.
            Return dishButtonFontSize
        End Get
        Set(ByVal value)
            ' CInt converts whatever is passed before it is stored. "14" becomes 14. A fractional
            ' value rounds to the nearest even integer, so 12.5 becomes 12 and 13.5 becomes 14.
            ' Text that is not numeric throws InvalidCastException, and the field keeps its old
            ' value.
            dishButtonFontSize = CInt(value)
        End Set
    End Property
    Public Property vReceiptPrinterName() As String
        Get
            Return receiptPrinterName
        End Get
        Set(ByVal value As String)
            receiptPrinterName = value
        End Set
    End Property
    Public Property vPackingPrinterName() As String
        Get
            Return packingPrinterName
        End Get
        Set(ByVal value As String)
            packingPrinterName = value
        End Set
    End Property


    Public Property vLetter8() As String
        Get
            Return letter8
        End Get
        Set(value As String)
            letter8 = value
        End Set
    End Property

    Public Property vLetter7() As String
        Get
            Return letter7
        End Get
        Set(value As String)
            letter7 = value
        End Set
    End Property
    Public Property vLetter6() As String
        Get
            Return letter6
        End Get
        Set(value As String)
            letter6 = value
        End Set
    End Property

    Public Property vLetter5() As String
        Get
            Return letter5
        End Get
        Set(value As String)
            letter5 = value
        End Set
    End Property
    Public Property vLetter4() As String
        Get
            Return letter4
        End Get
        Set(value As String)
            letter4 = value
        End Set
    End Property
    Public Property vLetter3() As String
        Get
            Return letter3
        End Get
        Set(value As String)
            letter3 = value
        End Set
    End Property
    Public Property vLetter2() As String
        Get
            Return letter2
        End Get
        Set(value As String)
            letter2 = value
        End Set
    End Property
    Public Property vLetter1() As String
        Get
            Return letter1
        End Get
        Set(value As String)
            letter1 = value
        End Set
    End Property

    Public Property vdefaultMaskLang() As Integer
        Get
            Return defaultMaskLang
        End Get
        Set(ByVal value As Integer)
            defaultMaskLang = value
        End Set
    End Property

    Public Property vIntWhoCallerIDPort() As Integer
        Get
            Return intWhoCallerIDPort
        End Get
        Set(ByVal value As Integer)
            intWhoCallerIDPort = value
        End Set
    End Property
    Public Property vPackingPrinterShrinkX() As Integer
        Get
            Return packingPrinterShrinkX
        End Get
        Set(ByVal value As Integer)
            packingPrinterShrinkX = value
        End Set
    End Property
    ''' <summary>
    ''' The shrink value is an Integer, so a fractional amount cannot be stored here. Only the
    ''' Double shrinkXOverride keeps fractions, and setting this value does not change that
    ''' override.
    ''' </summary>
    Public Property vReceiptPrinterShrinkX() As Integer
        Get
            Return receiptPrinterShrinkX
        End Get
        Set(ByVal value As Integer)
            receiptPrinterShrinkX = value
        End Set
    End Property
    Public Property vPackingPrinterLang() As Integer
        Get
            Return packingPrinterLang
        End Get
        Set(ByVal value As Integer)
            packingPrinterLang = value
        End Set
    End Property
    Public Property vReceiptPrinterLang() As Integer
        Get
            Return receiptPrinterLang
        End Get
        Set(ByVal value As Integer)
            receiptPrinterLang = value
        End Set
    End Property
    ''' <summary>
    ''' ID, terminalNo and terminalName never update one another. On a new instance, ID and
    ''' terminalNo both read 0 and terminalName is empty.
    ''' </summary>
    Public Property vID() As Integer
        Get
            Return ID
        End Get
        Set(ByVal value As Integer)
            ID = value
        End Set
    End Property
    Public Property vTransactionConString() As String
        Get
            Return transactionconString
        End Get
        Set(ByVal value As String)
            transactionconString = value
        End Set
    End Property
    ''' <summary>
    ''' The property name is spelled vRestaurnatConString, while the field is restaurantConString.
    ''' Callers and anything that matches property names must use the spelling as it stands.
    ''' </summary>
    Public Property vRestaurnatConString() As String
        Get
            Return restaurantConString
        End Get
        Set(ByVal value As String)
            restaurantConString = value
        End Set
    End Property
    Public Property vEmployeeConString() As String
        Get
            Return employeeConString
        End Get
        Set(ByVal value As String)
            employeeConString = value
        End Set
    End Property
    Public Property vCustomerConString() As String
        Get
            Return customerConString
        End Get
        Set(ByVal value As String)
            customerConString = value
        End Set
    End Property
    Public Property vSqlServerName() As String
        Get
            Return sqlServerName
        End Get
        Set(ByVal value As String)
            sqlServerName = value
        End Set
    End Property
    Public Property vSqlPassword() As String
        Get
            Return sqlPassword
        End Get
        Set(ByVal value As String)
            sqlPassword = value
        End Set
    End Property
    Public Property vSqlUserName() As String
        Get
            Return sqlUserName
        End Get
        Set(ByVal value As String)
            sqlUserName = value
        End Set
    End Property
    ''' <summary>
    ''' The property spells MapPoint with a lowercase p, while its field has an uppercase P. Visual
    ''' Basic ignores the difference, but C# callers and exact-case reflection must use
    ''' vEnableMappoint.
    ''' </summary>
    Public Property vEnableMappoint() As Boolean
        Get
            Return enableMapPoint
        End Get
        Set(ByVal value As Boolean)
            enableMapPoint = value
        End Set
    End Property
    ''' <summary>
    ''' A new instance returns 0 here, because the constructor changed it from the declared -1.
    ''' </summary>
    Public Property vTerminalNo() As Integer
        Get
            Return terminalNo
        End Get
        Set(ByVal value As Integer)
            terminalNo = value
        End Set
    End Property
    Public Property vStrCallerIDPort2CMD() As String
        Get
            Return strCallerIDPort2CMD
        End Get
        Set(ByVal value As String)
            strCallerIDPort2CMD = value
        End Set
    End Property
    Public Property vStrCallerIDPort1CMD() As String
        Get
            Return strCallerIDPort1CMD
        End Get
        Set(ByVal value As String)
            strCallerIDPort1CMD = value
        End Set
    End Property
    ''' <summary>
    ''' This returns -1 until a port is set.
    ''' </summary>
    Public Property vIntCallerIDPort1() As Integer
        Get
            Return intCallerIDPort1
        End Get
        Set(ByVal value As Integer)
            intCallerIDPort1 = value
        End Set
    End Property
    Public Property vIntCallerIDPort2() As Integer
        Get
            Return intCallerIDPort2
        End Get
        Set(ByVal value As Integer)
            intCallerIDPort2 = value
        End Set
    End Property
    Public Property vFoodTypeFontSizeName() As Integer
        Get
            Return foodTypeFontSizeName
        End Get
        Set(ByVal value As Integer)
            foodTypeFontSizeName = value
        End Set
    End Property

    Public Property vSubFoodTypeFontSizeName() As Integer
        Get
            Return subFoodTypeFontSizeName
        End Get
        Set(ByVal value As Integer)
            subFoodTypeFontSizeName = value
        End Set
    End Property

    Public Property vDishFontSizeName() As Integer
        Get
            Return dishFontSizeName
        End Get
        Set(ByVal value As Integer)
            dishFontSizeName = value
        End Set
    End Property

    Public Property vSystemFontSize() As Integer
        Get
            Return systemFontSize
        End Get
        Set(ByVal value As Integer)
            systemFontSize = value
        End Set
    End Property

End Class

''' <summary>
''' Plain record of one logged action. Each field is private and reached only through a matching
''' v-prefixed property that stores and returns the value with no checks, so any string, including
''' Nothing, is accepted. Strings start empty and terminalNo starts at -1 until a caller sets them.
''' </summary>
Public Class posLog
    Private ID As String = ""
    Private orderID As String = ""
    Private employeeID As String = ""
    ''' <summary>
    ''' Nothing assigned to a Date gives its default value, DateTime.MinValue, so an unset
    ''' actionTime reads back as that date rather than failing. Code testing for "not set" has to
    ''' compare against it.
    ''' </summary>
    Private actionTime As Date = Nothing
    Private type As String = ""
    Private remark As String = ""
    Private action As String = ""
    Private storeID As String = ""
    ''' <summary>
    ''' -1 is what an unassigned terminal number keeps; no code here checks the value against any
    ''' range.
    ''' </summary>
    Private terminalNo As Integer = -1
    Private lastUpdateTime As Date = Nothing
    Property vLastUpdateTime() As Date
        Get
            Return lastUpdateTime
        End Get
        Set(ByVal value As Date)
            lastUpdateTime = value
        End Set
    End Property
    Property vStoreID() As String
        Get
            Return storeID
        End Get
        Set(ByVal value As String)
            storeID = value
        End Set
    End Property
    Property vTerminalNo() As Integer
        Get
            Return terminalNo
        End Get
        Set(ByVal value As Integer)
            terminalNo = value
        End Set
    End Property
    Property vAction() As String
        Get
            Return action
        End Get
        Set(ByVal value As String)
            action = value
        End Set
    End Property
    Property vID() As String
        Get
            Return ID
        End Get
        Set(ByVal value As String)
            ID = value
        End Set
    End Property
    Property vOrderID() As String
        Get
            Return orderID
        End Get
        Set(ByVal value As String)
            orderID = value
        End Set
    End Property

    Property vEmployeeID() As String
        Get
            Return employeeID
        End Get
        Set(ByVal value As String)
            employeeID = value
        End Set
    End Property

    Property vActionTime() As Date
        Get
            Return actionTime
        End Get
        Set(ByVal value As Date)
            actionTime = value
        End Set
    End Property

    Property vType() As String
        Get
            Return type
        End Get
        Set(ByVal value As String)
            type = value
        End Set
    End Property

    Property vRemark() As String
        Get
            Return remark
        End Get
        Set(ByVal value As String)
            remark = value
        End Set
    End Property

End Class
''' <summary>
''' Printer settings record. The fixed fields go through pass-through properties, while the options
''' in the xmlnote region are kept as named tags inside the single xmlNote string, written through
''' updateAndAddFieldForXml and read back through getSingleTagXml.
''' </summary>
Public Class printerInfo
    Private deviceName As String = ""
    Private ip As String = ""
    ''' <summary>
    ''' index starts at -1 and language at 0, both from the initializer and again from the
    ''' constructor.
    ''' </summary>
    Private index As Integer = -1
    Private language As Integer = 0
    Private description As String = ""
    Private ID As String = ""
    Private shrinkX As Integer = 0
    ''' <summary>
    ''' All six kitchen-print flags default to True, so a new printerInfo has every order kind
    ''' enabled until a caller turns one off; isColor is the only Boolean field here that starts
    ''' False.
    ''' </summary>
    Private isDeliveryPrintKitchen As Boolean = True
    Private isPickUpPrintKitchen As Boolean = True
    Private isStayPrintKitchen As Boolean = True
    Private isToGoPrintKitchen As Boolean = True
    Private isDineInPrintKitchen As Boolean = True
    Private isBarInPrintKitchen As Boolean = True
    Private isColor As Boolean = False
    Private intFontSize As Integer = 0
    ''' <summary>
    ''' Backing store for every set/get pair in the xmlnote region. Those methods address values
    ''' inside it by tag name, so the tag string used by a setter and by its getter must match
    ''' exactly.
    ''' </summary>
    Private xmlNote As String = ""
    Private storeID As String = ""
    Private lastUpdateTime As Date = Nothing
    ''' <summary>
    ''' Like lastUpdateTime, this starts at Date's default value and changes only through
    ''' vSychroTime.
    ''' </summary>
    Private SychroTime As Date = Nothing
    ''' <summary>
    ''' Re-assigns six fields to the values their initializers already gave, so an instance from
    ''' New() has empty strings, index -1 and language 0. The fields not named here keep their
    ''' initializer values.
    ''' </summary>
    Public Sub New()
        deviceName = ""
        ip = ""
        index = -1
        language = 0
        description = ""
        ID = ""
    End Sub
    Property vSychroTime() As Date
        Get
            Return SychroTime
        End Get
        Set(ByVal value As Date)
            SychroTime = value
        End Set
    End Property

    Property vStoreID() As String
        Get
            Return storeID
        End Get
        Set(ByVal value As String)
            storeID = value
        End Set
    End Property

    Property vLastUpdateTime() As Date
        Get
            Return lastUpdateTime
        End Get
        Set(ByVal value As Date)
            lastUpdateTime = value
        End Set
    End Property

    ''' <summary>
    ''' intFontSize is a plain field, separate from the entireFontSizePlus tag kept in xmlNote;
    ''' setting one does not affect the other.
    ''' </summary>
    Property vIntFontSize() As Integer
        Get
            Return intFontSize
        End Get
        Set(ByVal value As Integer)
            intFontSize = value
        End Set
    End Property

    ''' <summary>
    ''' Replaces the whole note string, so assigning this after calls to the region setters discards
    ''' whatever those setters placed in the previous note.
    ''' </summary>
    Property vXmlNote() As String
        Get
            Return xmlNote
        End Get
        Set(ByVal value As String)
            xmlNote = value
        End Set
    End Property

    Property vIsColor() As Boolean
        Get
            Return isColor
        End Get
        Set(ByVal value As Boolean)
            isColor = value
        End Set
    End Property

    Property vIsBarInPrintKitchen() As Boolean
        Get
            Return isBarInPrintKitchen
        End Get
        Set(ByVal value As Boolean)
            isBarInPrintKitchen = value
        End Set
    End Property

    Property vIsDineInPrintKitchen() As Boolean
        Get
            Return isDineInPrintKitchen
        End Get
        Set(ByVal value As Boolean)
            isDineInPrintKitchen = value
        End Set
    End Property

    Property vIsToGoPrintKitchen() As Boolean
        Get
            Return isToGoPrintKitchen
        End Get
        Set(ByVal value As Boolean)
            isToGoPrintKitchen = value
        End Set
    End Property

    Property vIsStayPrintKitchen() As Boolean
        Get
            Return isStayPrintKitchen
        End Get
        Set(ByVal value As Boolean)
            isStayPrintKitchen = value
        End Set
    End Property

    Property vIsPickUpPrintKitchen() As Boolean
        Get
            Return isPickUpPrintKitchen
        End Get
        Set(ByVal value As Boolean)
            isPickUpPrintKitchen = value
        End Set
    End Property

    Property vIsDeliveryPrintKitchen() As Boolean
        Get
            Return isDeliveryPrintKitchen
        End Get
        Set(ByVal value As Boolean)
            isDeliveryPrintKitchen = value
        End Set
    End Property

    ''' <summary>
    ''' Integer here, while printOrderDB keeps its shrinkX as a Double.
    ''' </summary>
    Property vShrinkX() As Integer
        Get
            Return shrinkX
        End Get
        Set(ByVal value As Integer)
            shrinkX = value
        End Set
    End Property

    Property vID() As String
        Get
            Return ID
        End Get
        Set(ByVal value As String)
            ID = value
        End Set
    End Property
    Property vDeviceName() As String
        Get
            Return deviceName
        End Get
        Set(ByVal value As String)
            deviceName = value
        End Set
    End Property
    Property vIp() As String
        Get
            Return ip
        End Get
        Set(ByVal value As String)
            ip = value
        End Set
    End Property
    Property vIndex() As Integer
        Get
            Return index
        End Get
        Set(ByVal value As Integer)
            index = value
        End Set
    End Property
    Property vLanguage() As Integer
        Get
            Return language
        End Get
        Set(ByVal value As Integer)
            language = value
        End Set
    End Property
    Property vDescription() As String
        Get
            Return description
        End Get
        Set(ByVal value As String)
            description = value
        End Set
    End Property

#Region "xmlnote"
    ''' <summary>
    ''' Passes the field, the tag name, the value and True to the shared helper. This method never
    ''' assigns xmlNote itself, so the stored note changes only through what updateAndAddFieldForXml
    ''' does with its first argument.
    ''' </summary>
    Public Sub setEntireFontSizePlus(ByVal initEntireFontSize As Double)
        updateAndAddFieldForXml(xmlNote, "entireFontSizePlus", initEntireFontSize, True)
    End Sub
    ''' <summary>
    ''' Reads the tag text, converts it with CDbl and passes it to myMathRound with 2. If the text
    ''' cannot be converted, or anything else in the Try throws, the exception is dropped and 0 is
    ''' returned.
    ''' </summary>
    Public Function getEntireFontSizePlus() As Double
        Dim vResult As Double = 0
        Try
            vResult = myMathRound(CDbl(getSingleTagXml(xmlNote, "entireFontSizePlus")), 2)
        Catch ex As Exception

        End Try
        Return vResult
    End Function

    Public Sub setPrinterType(ByVal initType As Integer)
        updateAndAddFieldForXml(xmlNote, "printerType", initType, True)
    End Sub
    ''' <summary>
    ''' Same conversion path as getEntireFontSizePlus, but the result is assigned to an Integer,
    ''' which compiles only with implicit narrowing allowed. If myMathRound hands back a Double such
    ''' as 2.5, the assignment rounds half to even, giving 2 (3.5 would give 4). A value too large
    ''' for Integer throws OverflowException, which is caught and yields 0.
    ''' </summary>
    Public Function getPrinterType() As Integer
        Dim vResult As Integer = 0
        Try
            vResult = myMathRound(CDbl(getSingleTagXml(xmlNote, "printerType")), 2)
        Catch ex As Exception

        End Try
        Return vResult
    End Function
    Public Sub setMaxLenPerLine(ByVal initMaxLenPerLine As Integer)
        updateAndAddFieldForXml(xmlNote, "maxLenPerLine", initMaxLenPerLine, True)
    End Sub
    ''' <summary>
    ''' Like getPrinterType, the line length comes back as a whole number. A value that fails
    ''' conversion gives 0 rather than an error, so a stored 0 and a failed read look the same to
    ''' callers.
    ''' </summary>
    Public Function getMaxLenPerLine() As Integer
        Dim vResult As Integer = 0
        Try
            vResult = myMathRound(CDbl(getSingleTagXml(xmlNote, "maxLenPerLine")), 2)
        Catch ex As Exception

        End Try
        Return vResult
    End Function
    ''' <summary>
    ''' The Boolean goes to the same helper as the other setters; how it is written as text is
    ''' decided there.
    ''' </summary>
    Public Sub setIsOpenCashDrawer(ByVal initIsOpenCashDrawer As Boolean)
        updateAndAddFieldForXml(xmlNote, "isOpenCashDrawer", initIsOpenCashDrawer, True)
    End Sub
    ''' <summary>
    ''' The helper's result is converted implicitly to Boolean. A value that does not convert throws
    ''' inside the Try, and the method returns False, the same as an explicit False.
    ''' </summary>
    Public Function getIsOpenCashDrawer() As Boolean
        Dim vResult As Boolean = False
        Try
            vResult = getSingleTagXml(xmlNote, "isOpenCashDrawer")
        Catch ex As Exception
        End Try
        Return vResult
    End Function
    Public Sub setIsNoCut(ByVal initIsNoCut As Boolean)
        updateAndAddFieldForXml(xmlNote, "isNoCut", initIsNoCut, True)
    End Sub
    ''' <summary>
    ''' Same Boolean path as getIsOpenCashDrawer, with False when the isNoCut value cannot be read
    ''' or converted.
    ''' </summary>
    Public Function getIsNoCut() As Boolean
        Dim vResult As Boolean = False
        Try
            vResult = getSingleTagXml(xmlNote, "isNoCut")
        Catch ex As Exception
        End Try
        Return vResult
    End Function


    Public Sub setDeviceAddress(ByVal initDeviceAddress As String)
        updateAndAddFieldForXml(xmlNote, "deviceAddress", initDeviceAddress, True)
    End Sub
    ''' <summary>
    ''' String tags are returned as the helper gives them, with no conversion; only an exception
    ''' falls back to the empty string.
    ''' </summary>
    Public Function getDeviceAddress() As String
        Dim vResult As String = ""
        Try
            vResult = getSingleTagXml(xmlNote, "deviceAddress")
        Catch ex As Exception
        End Try
        Return vResult
    End Function

    Public Sub setNFeedLine(ByVal initNFeedLine As Integer)
        updateAndAddFieldForXml(xmlNote, "nFeedLine", initNFeedLine, True)
    End Sub
    ''' <summary>
    ''' nFeedLine goes through the same CDbl, myMathRound and Integer assignment as the other
    ''' whole-number getters, with 0 on any failure.
    ''' </summary>
    Public Function getNFeedLine() As Integer
        Dim vResult As Integer = 0
        Try
            vResult = myMathRound(CDbl(getSingleTagXml(xmlNote, "nFeedLine")), 2)
        Catch ex As Exception

        End Try
        Return vResult
    End Function

    Public Sub setCodePage(ByVal initCodePage As Integer)
        updateAndAddFieldForXml(xmlNote, "codePage", initCodePage, True)
    End Sub
    ''' <summary>
    ''' codePage is stored through the generic setter and read back as a whole number; 0 is also
    ''' what a failed read returns.
    ''' </summary>
    Public Function getCodePage() As Integer
        Dim vResult As Integer = 0
        Try
            vResult = myMathRound(CDbl(getSingleTagXml(xmlNote, "codePage")), 2)
        Catch ex As Exception

        End Try
        Return vResult
    End Function

    Public Sub setNBeep(ByVal initNBeep As Integer)
        updateAndAddFieldForXml(xmlNote, "nBeep", initNBeep, True)
    End Sub
    ''' <summary>
    ''' nBeep uses the identical numeric read path, so a fractional value left by myMathRound is
    ''' narrowed to a whole number on assignment.
    ''' </summary>
    Public Function getNBeep() As Integer
        Dim vResult As Integer = 0
        Try
            vResult = myMathRound(CDbl(getSingleTagXml(xmlNote, "nBeep")), 2)
        Catch ex As Exception

        End Try
        Return vResult
    End Function


    Public Sub setConnectionType(ByVal initConnectionType As String)
        updateAndAddFieldForXml(xmlNote, "connectionType", initConnectionType, True)
    End Sub
    ''' <summary>
    ''' connectionType, like portName and portBaudRate below, is returned as text with no parsing or
    ''' validation.
    ''' </summary>
    Public Function getConnectionType() As String
        Dim vResult As String = ""
        Try
            vResult = getSingleTagXml(xmlNote, "connectionType")
        Catch ex As Exception
        End Try
        Return vResult
    End Function

    Public Sub setPortName(ByVal initPortName As String)
        updateAndAddFieldForXml(xmlNote, "portName", initPortName, True)
    End Sub
    Public Function getPortName() As String
        Dim vResult As String = ""
        Try
            vResult = getSingleTagXml(xmlNote, "portName")
        Catch ex As Exception
        End Try
        Return vResult
    End Function


    ''' <summary>
    ''' The baud rate is stored and returned as a String, so nothing here checks that it is numeric.
    ''' </summary>
    Public Sub setPortBaudRate(ByVal initPortBaudRate As String)
        updateAndAddFieldForXml(xmlNote, "portBaudRate", initPortBaudRate, True)
    End Sub
    Public Function getPortBaudRate() As String
        Dim vResult As String = ""
        Try
            vResult = getSingleTagXml(xmlNote, "portBaudRate")
        Catch ex As Exception
        End Try
        Return vResult
    End Function

    Public Sub setIsUseAdvanceSetting(ByVal initIsUseAdvanceSetting As Boolean)
        updateAndAddFieldForXml(xmlNote, "isUseAdvanceSetting", initIsUseAdvanceSetting, True)
    End Sub
    ''' <summary>
    ''' printOrderDB reads the same tag name from its own deviceSetting string. When that string
    ''' yields True for this flag, its constructor copies typeRemotePrint into the job's type.
    ''' </summary>
    Public Function getIsUseAdvanceSetting() As Boolean
        Dim vResult As Boolean = False
        Try
            vResult = getSingleTagXml(xmlNote, "isUseAdvanceSetting")
        Catch ex As Exception
        End Try
        Return vResult
    End Function


    ''' <summary>
    ''' The drawer code is stored as opaque text in its own tag; setting it does not change the
    ''' isOpenCashDrawer flag, or the other way round.
    ''' </summary>
    Public Sub setOpenCashDrawerCode(ByVal initOpenCashDrawerCode As String)
        updateAndAddFieldForXml(xmlNote, "openCashDrawerCode", initOpenCashDrawerCode, True)
    End Sub
    Public Function getOpenCashDrawerCode() As String
        Dim vResult As String = ""
        Try
            vResult = getSingleTagXml(xmlNote, "openCashDrawerCode")
        Catch ex As Exception
        End Try
        Return vResult
    End Function

    Public Sub setTypeRemotePrint(ByVal initTypeRemotePrint As Integer)
        updateAndAddFieldForXml(xmlNote, "typeRemotePrint", initTypeRemotePrint, True)
    End Sub
    ''' <summary>
    ''' typeRemotePrint is read the same numeric way, returning 0 when the tag cannot be converted.
    ''' </summary>
    Public Function getTypeRemotePrint() As Integer
        Dim vResult As Integer = 0
        Try
            vResult = myMathRound(CDbl(getSingleTagXml(xmlNote, "typeRemotePrint")), 2)
        Catch ex As Exception

        End Try
        Return vResult
    End Function

#End Region

End Class

''' <summary>
''' One print job: the order XML, the printer name and per-job options, plus device settings held as
''' XML text from which the constructor derives type.
''' </summary>
Public Class printOrderDB
    Private ID As String = ""
    Private printerName As String = ""
    Private orderXml As String = ""
    Private isPrinted As Boolean = False
    Private orderID As String = ""
    Private shrinkX As Double = 0
    Private isColorReceipt As Boolean = False
    Private isPrintLogo As Boolean = False
    Private terminalNo As Integer = -1
    ''' <summary>
    ''' -1 until the full constructor finds the advanced-setting flag in deviceSetting, or until a
    ''' caller sets vType.
    ''' </summary>
    Private type As Integer = -1
    Private xmlSetting As String = ""
    ''' <summary>
    ''' Holds the settings XML passed to the full constructor. getIsUseAdvanceSetting and
    ''' getTypeRemotePrint read from this field, not from xmlSetting.
    ''' </summary>
    Private deviceSetting As String = ""
    Private escpos As String = ""
    Private deviceAddress As String = ""
    Private storeID As String = ""
    ''' <summary>
    ''' Initialised from CDateNothing() rather than from Nothing, unlike the date fields of the
    ''' other classes here.
    ''' </summary>
    Private lastUpdateTime As Date = CDateNothing()
    Private sychroTime As Date = CDateNothing()
    Private orderInvoiceNo As Double = 0
    ''' <summary>
    ''' Leaves every field at its initializer, including an empty ID; buildNewID runs only in the
    ''' full constructor.
    ''' </summary>
    Sub New()

    End Sub
    ''' <summary>
    ''' Order matters. deviceSetting is assigned before the If below, because both helper reads
    ''' parse that field; moving the If above the assignment would parse the empty initial string
    ''' instead of the passed settings.
    ''' </summary>
    Sub New(ByVal initOrderXml As String, ByVal initPrinterName As String, ByVal initOrderID As String, ByVal initShrinkX As String, ByVal initIsColorReceipt As Boolean, ByVal initIsPrintLog As Boolean, ByVal initTerminalNo As Integer, ByVal initAdvacenSettingXML As String, ByVal initOrderInvoiceNo As Double)
        ' The ID always comes from a fresh call to buildNewID with prefix "p"; this constructor
        ' offers no way to pass one in.
        ID = buildNewID("p", "")
        printerName = initPrinterName
        orderXml = initOrderXml
        orderID = initOrderID
        ' initShrinkX is a String converted implicitly to Double. Text that does not parse throws
        ' InvalidCastException here, and nothing in the constructor catches it.
        shrinkX = initShrinkX
        isColorReceipt = initIsColorReceipt
        isPrintLogo = initIsPrintLog
        ' The advanced-setting XML goes into deviceSetting. xmlSetting, escpos, deviceAddress and
        ' storeID are not set by this constructor and stay empty.
        deviceSetting = initAdvacenSettingXML
        terminalNo = initTerminalNo
        orderInvoiceNo = initOrderInvoiceNo
        ' Worked case: if deviceSetting yields True for isUseAdvanceSetting and 3 for
        ' typeRemotePrint, type becomes 3. If the flag is False or unreadable, type keeps -1. If
        ' the flag is True but typeRemotePrint fails to convert, type becomes 0.
        If getIsUseAdvanceSetting() Then
            type = getTypeRemotePrint()
        End If
    End Sub

    ''' <summary>
    ''' Same conversion and fallback as printerInfo.getIsUseAdvanceSetting, applied to
    ''' deviceSetting; any exception gives False.
    ''' </summary>
    Public Function getIsUseAdvanceSetting() As Boolean
        Dim vResult As Boolean = False
        Try
            vResult = getSingleTagXml(deviceSetting, "isUseAdvanceSetting")
        Catch ex As Exception
        End Try
        Return vResult
    End Function

    ''' <summary>
    ''' Reads typeRemotePrint from deviceSetting through CDbl and myMathRound, narrowing to Integer.
    ''' A failure gives 0, which differs from the -1 the type field starts with.
    ''' </summary>
    Public Function getTypeRemotePrint() As Integer
        Dim vResult As Integer = 0
        Try
            vResult = myMathRound(CDbl(getSingleTagXml(deviceSetting, "typeRemotePrint")), 2)
        Catch ex As Exception

        End Try
        Return vResult
    End Function

    Public Property vOrderInvoiceNo() As Double
        Get
            Return orderInvoiceNo
        End Get
        Set(ByVal value As Double)
            orderInvoiceNo = value
        End Set
    End Property

    Public Property vTerminalNo() As Integer
        Get
            Return terminalNo
        End Get
        Set(ByVal value As Integer)
            terminalNo = value
        End Set
    End Property

    Public Property vType() As Integer
        Get
            Return type
        End Get
        Set(ByVal value As Integer)
            type = value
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
    ''' Changing deviceSetting after construction does not recompute type; vType has to be set
    ''' separately.
    ''' </summary>
    Public Property vDeviceSetting() As String
        Get
            Return deviceSetting
        End Get
        Set(ByVal value As String)
            deviceSetting = value
        End Set
    End Property

    Public Property vEscpos() As String
        Get
            Return escpos
        End Get
        Set(ByVal value As String)
            escpos = value
        End Set
    End Property

    Public Property vDeviceAddress() As String
        Get
            Return deviceAddress
        End Get
        Set(ByVal value As String)
            deviceAddress = value
        End Set
    End Property

    Public Property vStoreID() As String
        Get
            Return storeID
        End Get
        Set(ByVal value As String)
            storeID = value
        End Set
    End Property

    Public Property vLastUpdateTime() As Date
        Get
            Return lastUpdateTime
        End Get
        Set(ByVal value As Date)
            lastUpdateTime = value
        End Set
    End Property

    Public Property vSychroTime() As Date
        Get
            Return sychroTime
        End Get
        Set(ByVal value As Date)
            sychroTime = value
        End Set
    End Property

    Public Property vIsPrintLogo() As Boolean
        Get
            Return isPrintLogo
        End Get
        Set(ByVal value As Boolean)
            isPrintLogo = value
        End Set
    End Property

    Public Property vIsColorReceipt() As Boolean
        Get
            Return isColorReceipt
        End Get
        Set(ByVal value As Boolean)
            isColorReceipt = value
        End Set
    End Property

    Public Property vShrinkX() As Double
        Get
            Return shrinkX
        End Get
        Set(ByVal value As Double)
            shrinkX = value
        End Set
    End Property

    Public Property vID() As String
        Get
            Return ID
        End Get
        Set(ByVal value As String)
            ID = value
        End Set
    End Property

    Public Property vPrinterName() As String
        Get
            Return printerName
        End Get
        Set(ByVal value As String)
            printerName = value
        End Set
    End Property

    Public Property vOrderXml() As String
        Get
            Return orderXml
        End Get
        Set(ByVal value As String)
            orderXml = value
        End Set
    End Property

    ''' <summary>
    ''' False at construction; no code in this class changes it except this setter.
    ''' </summary>
    Public Property vIsPrinted() As Boolean
        Get
            Return isPrinted
        End Get
        Set(ByVal value As Boolean)
            isPrinted = value
        End Set
    End Property

    Public Property vOrderID() As String
        Get
            Return orderID
        End Get
        Set(ByVal value As String)
            orderID = value
        End Set
    End Property
End Class
''' <summary>
''' Holds a price and a quantity for one product or barcode. Both numbers are Doubles starting at 0,
''' and neither is checked for sign or range.
''' </summary>
Public Class qtyPriceForProduct
    Private ID As String = ""
    Private productID As String = ""
    Private barcode As String = ""
    Private price As Double = 0
    Private quantity As Double = 0
    Property vID() As String
        Get
            Return ID
        End Get
        Set(ByVal value As String)
            ID = value
        End Set
    End Property
    Property vProductID() As String
        Get
            Return productID
        End Get
        Set(ByVal value As String)
            productID = value
        End Set
    End Property
    Property vBarcode() As String
        Get
            Return barcode
        End Get
        Set(ByVal value As String)
            barcode = value
        End Set
    End Property
    Property vPrice() As Double
        Get
            Return price
        End Get
        Set(ByVal value As Double)
            price = value
        End Set
    End Property
    Property vQuantity() As Double
        Get
            Return quantity
        End Get
        Set(ByVal value As Double)
            quantity = value
        End Set
    End Property
End Class

''' <summary>
''' Refund record whose properties store and return values unchanged, like posLog's.
''' </summary>
Public Class refund
    Private ID As String = ""
    Private category As String = ""
    Private itemDescription As String = ""
    Private refundTo As String = ""
    Private refundAmount As Double = 0
    ''' <summary>
    ''' refundTime, lastUpdateTime and sychroTime have no initializer, so they start at Date's
    ''' default value, the same value posLog's dates get from Nothing.
    ''' </summary>
    Private refundTime As Date
    Private refundBy As String = ""
    ''' <summary>
    ''' -1 until set, while refundAmount starts at 0.
    ''' </summary>
    Private terminal As Integer = -1
    Private paymentType As String = ""
    Private storeID As String = ""
    Private lastUpdateTime As Date
    Private sychroTime As Date
    Property vID() As String
        Get
            Return ID
        End Get
        Set(ByVal value As String)
            ID = value
        End Set
    End Property
    Property vCategory() As String
        Get
            Return category
        End Get
        Set(ByVal value As String)
            category = value
        End Set
    End Property
    Property vItemDescription() As String
        Get
            Return itemDescription
        End Get
        Set(ByVal value As String)
            itemDescription = value
        End Set
    End Property
    Property vRefundTo() As String
        Get
            Return refundTo
        End Get
        Set(ByVal value As String)
            refundTo = value
        End Set
    End Property
    Property vRefundAmount() As Double
        Get
            Return refundAmount
        End Get
        Set(ByVal value As Double)
            refundAmount = value
        End Set
    End Property
    Property vRefundTime() As Date
        Get
            Return refundTime
        End Get
        Set(ByVal value As Date)
            refundTime = value
        End Set
    End Property
    Property vRefundBy() As String
        Get
            Return refundBy
        End Get
        Set(ByVal value As String)
            refundBy = value
        End Set
    End Property
    Property vTerminal() As Integer
        Get
            Return terminal
        End Get
        Set(ByVal value As Integer)
            terminal = value
        End Set
    End Property
    Property vPaymentType() As String
        Get
            Return paymentType
        End Get
        Set(ByVal value As String)
            paymentType = value
        End Set
    End Property
    Property vStoreID() As String
        Get
            Return storeID
        End Get
        Set(ByVal value As String)
            storeID = value
        End Set
    End Property
    Property vLastUpdateTime() As Date
        Get
            Return lastUpdateTime
        End Get
        Set(ByVal value As Date)
            lastUpdateTime = value
        End Set
    End Property
    Property vSychroTime() As Date
        Get
            Return sychroTime
        End Get
        Set(ByVal value As Date)
            sychroTime = value
        End Set
    End Property
End Class

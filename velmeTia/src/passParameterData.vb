''' <summary>
''' Carries a mixed set of values in one object: an order, terminal details, print text, four
''' generic string parameters, a start and stop time, XML text for settings, cash-in, cash-out and
''' reports, a user ID, a terminal number, cash drawer money singly or as a list, and external data.
''' Each v-prefixed property stores or returns its field unchanged, with no validation and no link
''' between fields, so any field not set keeps its initial value.
''' </summary>
Public Class passParameterData

    ''' <summary>
    ''' Object fields start as Nothing, so reading vLocalOrder, vLocalTerminalInfo,
    ''' vLocalcashDrawerMoney or vListCashDrawerMoney before they are set returns Nothing.
    ''' </summary>
    Private localOrder As order = Nothing
    Private localTerminalInfo As terminalInfo = Nothing
    Private printText As String = ""
    ''' <summary>
    ''' The four parameters are plain strings that this class gives no meaning to, and each starts
    ''' empty.
    ''' </summary>
    Private parameter1 As String = ""
    Private parameter2 As String = ""
    Private parameter3 As String = ""
    Private parameter4 As String = ""
    ''' <summary>
    ''' Both times start as DateTime.MinValue, the value Nothing gives a DateTime, and nothing here
    ''' checks that the start comes before the stop.
    ''' </summary>
    Private startDateTime As DateTime = Nothing
    Private stopDateTime As DateTime = Nothing
    Private xmlSetting As String = ""
    Private userID As String = ""
    ''' <summary>
    ''' Starts at -1, so a terminal number of 0 that has been set differs from the initial state.
    ''' </summary>
    Private terminalNo As Integer = -1
    Private localcashDrawerMoney As cashDrawerMoney = Nothing
    ''' <summary>
    ''' CashOutXml and cashInxml differ in capitalisation but are separate fields, each with its own
    ''' property.
    ''' </summary>
    Private CashOutXml As String = ""
    Private cashInxml As String = ""
    Private reportXml As String = ""
    ''' <summary>
    ''' Starts as Nothing rather than an empty list. The property hands back the same list object it
    ''' was given, so changes made through either reference are shared.
    ''' </summary>
    Private listCashDrawerMoney As List(Of cashDrawerMoney) = Nothing
    Private ExternalData As String = ""

    Property vLocalOrder() As order
        Get
            Return localOrder
        End Get
        Set(ByVal Value As order)
            localOrder = Value
        End Set
    End Property

    Property vExternalData() As String
        Get
            Return ExternalData
        End Get
        Set(ByVal Value As String)
            ExternalData = Value
        End Set
    End Property

    Property vListCashDrawerMoney() As List(Of cashDrawerMoney)
        Get
            Return listCashDrawerMoney
        End Get
        Set(ByVal Value As List(Of cashDrawerMoney))
            listCashDrawerMoney = Value
        End Set
    End Property
    Property vCashOutXml() As String
        Get
            Return CashOutXml
        End Get
        Set(ByVal Value As String)
            CashOutXml = Value
        End Set
    End Property
    Property vCashInxml() As String
        Get
            Return cashInxml
        End Get
        Set(ByVal Value As String)
            cashInxml = Value
        End Set
    End Property


    Property vReportXml() As String
        Get
            Return reportXml
        End Get
        Set(ByVal Value As String)
            reportXml = Value
        End Set
    End Property


    Property vLocalTerminalInfo() As terminalInfo
        Get
            Return localTerminalInfo
        End Get
        Set(ByVal Value As terminalInfo)
            localTerminalInfo = Value
        End Set
    End Property

    Property vPrintText() As String
        Get
            Return printText
        End Get
        Set(ByVal Value As String)
            printText = Value
        End Set
    End Property


    Property vParameter1() As String
        Get
            Return parameter1
        End Get
        Set(ByVal Value As String)
            parameter1 = Value
        End Set
    End Property

    Property vParameter2() As String
        Get
            Return parameter2
        End Get
        Set(ByVal Value As String)
            parameter2 = Value
        End Set
    End Property
    Property vParameter3() As String
        Get
            Return parameter3
        End Get
        Set(ByVal Value As String)
            parameter3 = Value
        End Set
    End Property
    Property vParameter4() As String
        Get
            Return parameter4
        End Get
        Set(ByVal Value As String)
            parameter4 = Value
        End Set
    End Property

    Property vStartDateTime() As DateTime
        Get
            Return startDateTime
        End Get
        Set(ByVal Value As DateTime)
            startDateTime = Value
        End Set
    End Property
    Property vStopDateTime() As DateTime
        Get
            Return stopDateTime
        End Get
        Set(ByVal Value As DateTime)
            stopDateTime = Value
        End Set
    End Property
    Property vXmlSetting() As String
        Get
            Return xmlSetting
        End Get
        Set(ByVal Value As String)
            xmlSetting = Value
        End Set
    End Property

    Property vUserID() As String
        Get
            Return userID
        End Get
        Set(ByVal Value As String)
            userID = Value
        End Set
    End Property


    Property vTerminalNo() As Integer
        Get
            Return terminalNo
        End Get
        Set(ByVal Value As Integer)
            terminalNo = Value
        End Set
    End Property
    Property vLocalcashDrawerMoney() As cashDrawerMoney
        Get
            Return localcashDrawerMoney
        End Get
        Set(ByVal Value As cashDrawerMoney)
            localcashDrawerMoney = Value
        End Set
    End Property

End Class

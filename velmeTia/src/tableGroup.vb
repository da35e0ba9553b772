' Holds a table group's ID, two names, kitchen and runner print settings, and an XML text that
' carries further options: auto miscellaneous charge, auto tip and time tracking. Each option's
' set method passes xmlPrinterSetting, a fixed tag name and the value to updateAndAddFieldForXml.
' The matching get method reads the same tag with getSingleTagXml, so the two tag strings must
' match exactly. Every getter wraps its read in a Try and returns False, 0 or an empty string on
' any error.
Imports Newtonsoft.Json

Public Class tableGroup

    Private ID As String = ""
    Private name1 As String = ""
    Private name2 As String = ""

    'auto print kitchen setting and kitchenPrinterID
    Private kitchenSetting As Integer = 0  'ma so cua parameter_kitchenSetting
    Private kitchenPrinterExName As String = ""

    Private runnerSetting As Integer = 0  'ma so cua parameter_runnerSetting
    Private runnerPrinterExName As String = ""
    ''' <summary>
    ''' xmlPrinterSetting is the text that every option getter below reads from. Assigning
    ''' vXmlPrinterSetting replaces that whole text at once.
    ''' </summary>
    Private xmlPrinterSetting As String = ""

    Public Property vXmlPrinterSetting() As String
        Get
            Return xmlPrinterSetting
        End Get
        Set(ByVal Value As String)
            xmlPrinterSetting = Value
        End Set
    End Property

    Public Property vKitchenSetting() As Integer
        Get
            Return kitchenSetting
        End Get
        Set(ByVal Value As Integer)
            kitchenSetting = Value
        End Set
    End Property

    Public Property vKitchenPrinterExName() As String
        Get
            Return kitchenPrinterExName
        End Get
        Set(ByVal Value As String)
            kitchenPrinterExName = Value
        End Set
    End Property

    Public Property vRunnerSetting() As Integer
        Get
            Return runnerSetting
        End Get
        Set(ByVal Value As Integer)
            runnerSetting = Value
        End Set
    End Property

    Public Property vRunnerPrinterExName() As String
        Get
            Return runnerPrinterExName
        End Get
        Set(ByVal Value As String)
            runnerPrinterExName = Value
        End Set
    End Property

    Public Property vID() As String
        Get
            Return ID
        End Get
        Set(ByVal Value As String)
            ID = Value
        End Set
    End Property

    Public Property vName1() As String
        Get
            Return name1
        End Get
        Set(ByVal Value As String)
            name1 = Value
        End Set
    End Property

    Public Property vName2() As String
        Get
            Return name2
        End Get
        Set(ByVal Value As String)
            name2 = Value
        End Set
    End Property

    Public Sub setEnableAutoMiscCharge(initEnableAutoMiscCharge As Boolean)
        updateAndAddFieldForXml(xmlPrinterSetting, "enableAutoMiscCharge", initEnableAutoMiscCharge, True)
    End Sub

    Public Function getEnableAutoMiscCharge() As Boolean
        ' The tag value is converted implicitly to Boolean. If the lookup or the conversion
        ' throws, the empty Catch leaves myResult at False, so an absent or malformed setting
        ' reads as False.
        Dim myResult As Boolean = False
        Try
            myResult = getSingleTagXml(xmlPrinterSetting, "enableAutoMiscCharge")
        Catch ex As Exception

        End Try
        Return myResult
    End Function

    Public Sub setNumOfGuestForAutoMiscCharge(initNumOfGuestForAutoMiscCharge As Double)
        updateAndAddFieldForXml(xmlPrinterSetting, "numOfGuestForAutoMiscCharge", initNumOfGuestForAutoMiscCharge, True)
    End Sub

    Public Function getNumOfGuestForAutoMiscCharge() As Double
        Dim myResult As Double = 0
        Try
            ' The tag value is converted implicitly to Double and passed to myMathRound with 2.
            ' Text that is not numeric throws, and the getter returns 0.
            myResult = myMathRound(getSingleTagXml(xmlPrinterSetting, "numOfGuestForAutoMiscCharge"), 2)
        Catch ex As Exception

        End Try
        Return myResult
    End Function

    Public Sub setAutoMiscChargeRate(initAutoMiscChargeRate As Double)
        updateAndAddFieldForXml(xmlPrinterSetting, "autoMiscChargeRate", initAutoMiscChargeRate, True)
    End Sub

    Public Function getAutoMiscChargeRate() As Double
        Dim myResult As Double = 0
        Try
            Dim tempString As String
            ' The rate may be stored as a plain number or as text containing %. In the % case the
            ' text goes through getPercentageOff, and the Val of the result is divided by 100 and
            ' written back into tempString, so a percentage becomes a fraction before the shared
            ' scaling below.
            tempString = getSingleTagXml(xmlPrinterSetting, "autoMiscChargeRate")
            If tempString.Contains("%") Then tempString = Val(getPercentageOff(tempString)) / 100
            ' The fraction is multiplied by 100 before myMathRound and divided by 100 after, so
            ' the precision argument 2 acts on the percentage form; for example, 0.125 enters
            ' myMathRound as 12.5. If the lookup yields Nothing, Contains throws and the Catch
            ' returns 0.
            myResult = myMathRound(tempString * 100, 2) / 100
        Catch ex As Exception

        End Try
        Return myResult
    End Function
    Public Sub setEnableAutoTip(initEnableAutoTip As Boolean)
        updateAndAddFieldForXml(xmlPrinterSetting, "enableAutoTip", initEnableAutoTip, True)
    End Sub

    Public Function getEnableAutoTip() As Boolean
        Dim myResult As Boolean = False
        Try
            myResult = getSingleTagXml(xmlPrinterSetting, "enableAutoTip")
        Catch ex As Exception

        End Try
        Return myResult
    End Function

    Public Sub setNumOfGuestForAutoTip(initNumOfGuestForAutoTip As Double)
        updateAndAddFieldForXml(xmlPrinterSetting, "numOfGuestForAutoTip", initNumOfGuestForAutoTip, True)
    End Sub

    Public Function getNumOfGuestForAutoTip() As Double
        Dim myResult As Double = 0
        Try
            myResult = myMathRound(getSingleTagXml(xmlPrinterSetting, "numOfGuestForAutoTip"), 2)
        Catch ex As Exception

        End Try
        Return myResult
    End Function

    Public Sub setAutoTipRate(initAutoTipRate As Double)
        updateAndAddFieldForXml(xmlPrinterSetting, "autoTipRate", initAutoTipRate, True)
    End Sub

    Public Function getAutoTipRate() As Double
        Dim myResult As Double = 0
        Try
            Dim tempString As String
            tempString = getSingleTagXml(xmlPrinterSetting, "autoTipRate")
            ' This uses the same parsing as getAutoMiscChargeRate: a % value goes through
            ' getPercentageOff and Val and is divided by 100, and the result is scaled by 100
            ' around myMathRound.
            If tempString.Contains("%") Then tempString = Val(getPercentageOff(tempString)) / 100
            myResult = myMathRound(tempString * 100, 2) / 100
        Catch ex As Exception

        End Try
        Return myResult
    End Function

    Public Sub setEnableTimeTrack(initEnableTimeTrack As Boolean)
        updateAndAddFieldForXml(xmlPrinterSetting, "enableTimeTrack", initEnableTimeTrack, True)
    End Sub

    Public Function getEnableTimeTrack() As Boolean
        Dim myResult As Boolean = False
        Try
            myResult = getSingleTagXml(xmlPrinterSetting, "enableTimeTrack")
        Catch ex As Exception

        End Try
        Return myResult
    End Function

    Public Sub setItemIDTimeTrack(initItemIDTimeTrack As String)
        updateAndAddFieldForXml(xmlPrinterSetting, "itemIDTimeTrack", initItemIDTimeTrack, True)
    End Sub

    Public Function getItemIDTimeTrack() As String
        Dim myResult As String = ""
        Try
            ' The value is returned as text with no conversion. Only an error in the lookup leaves
            ' the empty default.
            myResult = getSingleTagXml(xmlPrinterSetting, "itemIDTimeTrack")
        Catch ex As Exception

        End Try
        Return myResult
    End Function
End Class

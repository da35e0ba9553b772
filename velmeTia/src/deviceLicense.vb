''' <summary>
''' Holds one device's license record: its IDs, a hash key, three keys and three device keys, a
''' registered flag, a try counter, timestamps, a terminal number and terminal settings XML. Each
''' property stores and returns its value as given. No member compares the keys, sets isRegistered
''' or changes tryNCount, so any registration logic lives in the code that fills and reads this
''' object.
''' </summary>
Public Class deviceLicense
    Private ID As String = ""
    Private deviceID As String = ""
    Private hashKey As String = ""
    Private key1 As String = ""
    Private key2 As String = ""
    Private key3 As String = ""
    Private deviceKey1 As String = ""
    ''' <summary>
    ''' VB identifiers ignore case, so the lowercase k in devicekey2, devicekey3 and their
    ''' properties only matters to case-sensitive lookups such as reflection by name.
    ''' </summary>
    Private devicekey2 As String = ""
    Private devicekey3 As String = ""
    ''' <summary>
    ''' Starts as False and changes only when something assigns vIsRegistered.
    ''' </summary>
    Private isRegistered As Boolean = False
    ''' <summary>
    ''' An Integer that starts at 0; nothing in this class increments it or sets a limit.
    ''' </summary>
    Private tryNCount As Integer = 0
    Private lastUpdateTime As Date = Nothing
    ''' <summary>
    ''' Both timestamps start as Date.MinValue.
    ''' </summary>
    Private addTime As Date = Nothing
    ''' <summary>
    ''' Starts at -1, not 0, until it is assigned.
    ''' </summary>
    Private terminalNo As Integer = -1
    ''' <summary>
    ''' Raw XML text that this class stores without parsing.
    ''' </summary>
    Private terminalSettingXml As String = ""

    Public Property vTerminalNo() As Integer
        Get
            Return terminalNo
        End Get
        Set(ByVal value As Integer)
            terminalNo = value
        End Set
    End Property
    Public Property vTerminalSettingXml() As String
        Get
            Return terminalSettingXml
        End Get
        Set(ByVal value As String)
            terminalSettingXml = value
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

    Public Property vDeviceID() As String
        Get
            Return deviceID
        End Get
        Set(ByVal value As String)
            deviceID = value
        End Set
    End Property

    Public Property vHashKey() As String
        Get
            Return hashKey
        End Get
        Set(ByVal value As String)
            hashKey = value
        End Set
    End Property

    Public Property vKey1() As String
        Get
            Return key1
        End Get
        Set(ByVal value As String)
            key1 = value
        End Set
    End Property

    Public Property vKey2() As String
        Get
            Return key2
        End Get
        Set(ByVal value As String)
            key2 = value
        End Set
    End Property

    Public Property vKey3() As String
        Get
            Return key3
        End Get
        Set(ByVal value As String)
            key3 = value
        End Set
    End Property

    Public Property vDeviceKey1() As String
        Get
            Return deviceKey1
        End Get
        Set(ByVal value As String)
            deviceKey1 = value
        End Set
    End Property

    Public Property vDevicekey2() As String
        Get
            Return devicekey2
        End Get
        Set(ByVal value As String)
            devicekey2 = value
        End Set
    End Property

    Public Property vDevicekey3() As String
        Get
            Return devicekey3
        End Get
        Set(ByVal value As String)
            devicekey3 = value
        End Set
    End Property

    Public Property vIsRegistered() As Boolean
        Get
            Return isRegistered
        End Get
        Set(ByVal value As Boolean)
            isRegistered = value
        End Set
    End Property

    Public Property vTryNCount() As Integer
        Get
            Return tryNCount
        End Get
        Set(ByVal value As Integer)
            tryNCount = value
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

    Public Property vAddTime() As Date
        Get
            Return addTime
        End Get
        Set(ByVal value As Date)
            addTime = value
        End Set
    End Property

End Class

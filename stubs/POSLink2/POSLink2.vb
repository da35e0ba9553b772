' Stands in for the POSLink2 SDK of the PAX card terminal: the entry point, the connection and log
' settings, the call result and the terminal handle. The terminal itself is a device that cannot be
' had here; TerminalDevice.vb holds this machine's stand-in for it.
Namespace POSLink2
    ''' <summary>
    ''' One shared instance hands out a terminal handle for each connection setting and keeps the
    ''' log setting that every handle writes to.
    ''' </summary>
    Public Class POSLink2
        Private Shared ReadOnly instance As New POSLink2
        Private logSetting As LogSetting

        Public Shared Function GetPOSLink2() As POSLink2
            Return instance
        End Function

        Public Sub SetLogSetting(ByVal initLogSetting As LogSetting)
            logSetting = initLogSetting
        End Sub

        Public Function GetTerminal(ByVal initCommSetting As CommSetting) As Terminal
            Return New Terminal(initCommSetting, Me)
        End Function

        ''' <summary>
        ''' Appends one line to FilePath/FileName.log when logging is on. A log that cannot be
        ''' written does not stop the call.
        ''' </summary>
        Friend Sub WriteLog(ByVal initLine As String)
            If logSetting Is Nothing OrElse logSetting.Enabled = False Then Return
            Try
                IO.File.AppendAllText(IO.Path.Combine(logSetting.FilePath, logSetting.FileName & ".log"), Date.Now.ToString("yyyy-MM-dd HH:mm:ss ") & initLine & Environment.NewLine)
            Catch ex As Exception
            End Try
        End Sub
    End Class

    Public Class LogSetting
        Public Enum LogLevel
            Debug
        End Enum
        Public Property FilePath As String = ""
        Public Property FileName As String = ""
        Public Property Level As LogLevel
        Public Property Enabled As Boolean
    End Class

    ''' <summary>
    ''' Where the terminal is reached. Timeout is in milliseconds. The stand-in terminal answers
    ''' only at this machine's address (127.0.0.1, localhost, ::1) on a port from 1 to 65535; at
    ''' any other address or port no terminal answers and every call gets CONNECT_ERROR.
    ''' </summary>
    Public MustInherit Class CommSetting
        Public Property Ip As String = ""
        Public Property Port As String = ""
        Public Property Timeout As Integer

        Public Class TcpSetting
            Inherits CommSetting
        End Class
        Public Class SslSetting
            Inherits CommSetting
        End Class
        Public Class HttpSetting
            Inherits CommSetting
        End Class
        Public Class HttpsSetting
            Inherits CommSetting
        End Class
    End Class

    ''' <summary>
    ''' The outcome of one call at the connection level. SUCCESS means the terminal answered; its
    ''' answer (approved or not) is in the response object.
    ''' </summary>
    Public Class ExecutionResult
        Public Enum Code
            SUCCESS
            CONNECT_ERROR
            SEND_DATA_ERROR
            RECEIVE_ACK_ERROR
            RECEIVE_ACK_TIMEOUT
            RECEIVE_DATA_ERROR
            RECEIVE_DATA_TIMEOUT
            EXCEPTIONAL_HTTP_STATUS_CODE
            LRC_ERROR
            PACK_REQUEST_ERROR
        End Enum
        Private ReadOnly errorCode As Code

        Public Sub New()
        End Sub
        Friend Sub New(ByVal initCode As Code)
            errorCode = initCode
        End Sub

        Public Function GetErrorCode() As Code
            Return errorCode
        End Function
    End Class

    ''' <summary>
    ''' A handle on the terminal at one connection setting. Each command group sends its requests
    ''' through Send, which finds the terminal at the setting's address.
    ''' </summary>
    Public Class Terminal
        Private ReadOnly commSetting As CommSetting
        Private ReadOnly owner As POSLink2
        Public ReadOnly Property Transaction As Global.POSLink2.Transaction.TransactionCommand
        Public ReadOnly Property Report As Global.POSLink2.Report.ReportCommand
        Public ReadOnly Property Batch As Global.POSLink2.Batch.BatchCommand
        Public ReadOnly Property Manage As Global.POSLink2.Manage.ManageCommand
        Public ReadOnly Property Form As Global.POSLink2.Form.FormCommand
        Public ReadOnly Property Device As Global.POSLink2.Device.DeviceCommand

        Friend Sub New(ByVal initCommSetting As CommSetting, ByVal initOwner As POSLink2)
            commSetting = initCommSetting
            owner = initOwner
            Transaction = New Global.POSLink2.Transaction.TransactionCommand(Me)
            Report = New Global.POSLink2.Report.ReportCommand(Me)
            Batch = New Global.POSLink2.Batch.BatchCommand(Me)
            Manage = New Global.POSLink2.Manage.ManageCommand(Me)
            Form = New Global.POSLink2.Form.FormCommand(Me)
            Device = New Global.POSLink2.Device.DeviceCommand(Me)
        End Sub

        ''' <summary>
        ''' Runs one request on the terminal and logs it. initRequest returns the terminal's
        ''' response code.
        ''' </summary>
        Friend Function Send(ByVal initCommand As String, ByVal initRequest As Func(Of TerminalDevice, String)) As ExecutionResult
            Dim terminalDevice As TerminalDevice = TerminalDevice.Find(commSetting.Ip, commSetting.Port)
            If terminalDevice Is Nothing Then
                owner.WriteLog(commSetting.Ip & ":" & commSetting.Port & " " & initCommand & " CONNECT_ERROR")
                Return New ExecutionResult(ExecutionResult.Code.CONNECT_ERROR)
            End If
            Dim responseCode As String
            SyncLock terminalDevice
                responseCode = initRequest(terminalDevice)
            End SyncLock
            owner.WriteLog(commSetting.Ip & ":" & commSetting.Port & " " & initCommand & " " & responseCode)
            Return New ExecutionResult()
        End Function

        ''' <summary>The setting's timeout in seconds: how long the terminal waits for the customer.</summary>
        Friend ReadOnly Property TimeoutSeconds As Integer
            Get
                Return commSetting.Timeout \ 1000
            End Get
        End Property

        ''' <summary>1 while the terminal waits for the customer, 0 otherwise, -1 when it does not answer.</summary>
        Public Function GetReportStatus() As Integer
            Dim terminalDevice As TerminalDevice = TerminalDevice.Find(commSetting.Ip, commSetting.Port)
            If terminalDevice Is Nothing Then Return -1
            Return terminalDevice.ReportStatus
        End Function

        ''' <summary>Ends what the terminal is waiting for from the customer.</summary>
        Public Sub Cancel()
            Dim terminalDevice As TerminalDevice = TerminalDevice.Find(commSetting.Ip, commSetting.Port)
            If terminalDevice IsNot Nothing Then terminalDevice.IsCancelled = True
        End Sub
    End Class

    ''' <summary>
    ''' The customer's side of the stand-in terminal. The terminal declines a payment that needs a
    ''' card until one is presented here (a test's own call); each presented card pays once.
    ''' </summary>
    Public Class CardReader
        Public Shared Sub PresentCard(ByVal initIp As String, ByVal initPort As String, ByVal initCardNumber As String, ByVal initCardHolder As String)
            Dim terminalDevice As TerminalDevice = TerminalDevice.Find(initIp, initPort)
            SyncLock terminalDevice
                terminalDevice.PresentedCard = New String() {initCardNumber, initCardHolder}
            End SyncLock
        End Sub
    End Class
End Namespace

' Stands in for the POSLink2 SDK's command groups (PAX card terminal): payments, reports, batch,
' manage, customer forms and the terminal's printer, with their requests and responses. Each call
' goes through Terminal.Send to the terminal at the handle's address (TerminalDevice.vb).
Imports POSLink2.Const

Namespace POSLink2.Transaction
    Public Class DoDebitReq
        Public TransactionType As TransType
        Public AmountInformation As New Util.AmountReq
        Public AccountInformation As New Util.AccountReq
        Public TraceInformation As New Util.TraceReq
        Public CashierInformation As New Util.CashierReq
        Public Restaurant As New Util.Restaurant
        Public HostGateway As New Util.HostGateway
        Public TransactionBehavior As New Util.TransactionBehavior
        Public Original As New Util.Original
        Public MultiMerchant As New Util.MultiMerchant
        Public FleetCard As New Util.FleetCard
    End Class
    ''' <summary>A credit request carries the debit groups and the AVS, commercial and MOTO groups.</summary>
    Public Class DoCreditReq
        Inherits DoDebitReq
        Public AvsInformation As New Util.AvsReq
        Public CommercialInformation As New Util.CommercialReq
        Public MotoECommerceInformation As New Util.MotoECommerceReq
    End Class

    Public Class DoDebitRsp
        Public ResponseCode As String = ""
        Public ResponseMessage As String = ""
        Public TransactionType As TransType
        Public HostInformation As New Util.HostRsp
        Public AmountInformation As New Util.AmountRsp
        Public AccountInformation As New Util.AccountRsp
        Public TraceInformation As New Util.TraceRsp
        Public VasInformation As New Util.VasRsp
        Public TorInformation As New Util.TorRsp
        Public Restaurant As New Util.Restaurant
        Public CardInfo As New Util.CardInfo
        Public PaymentTransInfo As New Util.PaymentTransInfo
        Public PaymentEmvTag As New Util.PaymentEmvTag
        Public MultiMerchant As New Util.MultiMerchant
        Public FleetCard As New Util.FleetCard
    End Class
    Public Class DoCreditRsp
        Inherits DoDebitRsp
        Public AvsInformation As New Util.AvsRsp
        Public CommercialInformation As New Util.CommercialRsp
        Public MotoECommerceInformation As New Util.MotoECommerceRsp
    End Class

    Public Class TransactionCommand
        Private ReadOnly terminal As Terminal
        Friend Sub New(ByVal initTerminal As Terminal)
            terminal = initTerminal
        End Sub
        Public Function DoCredit(ByVal initRequest As DoCreditReq, ByVal initResponse As DoCreditRsp) As ExecutionResult
            ' In this stub, Pay reads only the debit groups, so the AVS, commercial and MOTO
            ' groups of a credit request have no effect; the SDK sends them to the terminal with
            ' the payment.
            Return terminal.Send("DoCredit " & initRequest.TransactionType.ToString, Function(d) d.Pay(EdcType.CREDIT, initRequest, initResponse, terminal.TimeoutSeconds))
        End Function
        Public Function DoDebit(ByVal initRequest As DoDebitReq, ByVal initResponse As DoDebitRsp) As ExecutionResult
            Return terminal.Send("DoDebit " & initRequest.TransactionType.ToString, Function(d) d.Pay(EdcType.DEBIT, initRequest, initResponse, terminal.TimeoutSeconds))
        End Function
    End Class
End Namespace

Namespace POSLink2.Report
    Public Class LocalDetailReportReq
        Public OrigRefNum As String = ""
        Public EcrRefNum As String = ""
        Public EdcType As EdcType
    End Class
    Public Class ReportTransInfo
        Public DiscountAmount As String = ""
        Public ChargedAmount As String = ""
        Public SignatureStatus As String = ""
        Public Fps As String = ""
        Public FpsSignature As String = ""
        Public FpsReceipt As String = ""
        Public Token As String = ""
        Public HRef As String = ""
        Public Sn As String = ""
        Public SettlementDate As String = ""
        Public HostEchoData As String = ""
        Public PinStatusNum As String = ""
        Public ValidationCode As String = ""
        Public UserLanguageStatus As String = ""
        Public GlobalUid As String = ""
        Public AddlRspDataInfo As String = ""
    End Class
    Public Class ReportEmvTag
        Public Tc As String = ""
        Public Tvr As String = ""
        Public Aid As String = ""
        Public Tsi As String = ""
        Public Atc As String = ""
        Public AppLabel As String = ""
        Public AppPreferName As String = ""
        Public Iad As String = ""
        Public Arc As String = ""
        Public Cid As String = ""
        Public Cvm As String = ""
        Public Arqc As String = ""
    End Class
    ''' <summary>One record of the open batch, and TotalRecord: how many records matched.</summary>
    Public Class LocalDetailReportRsp
        Public ResponseCode As String = ""
        Public ResponseMessage As String = ""
        Public TransactionType As TransType
        Public TotalRecord As Integer
        Public HostInformation As New Util.HostRsp
        Public AmountInformation As New Util.AmountRsp
        Public AccountInformation As New Util.AccountRsp
        Public TraceInformation As New Util.TraceRsp
        Public CommercialInformation As New Util.CommercialRsp
        Public TorInformation As New Util.TorRsp
        Public Restaurant As New Util.Restaurant
        Public CardInfo As New Util.CardInfo
        Public ReportTransInfo As New ReportTransInfo
        Public ReportEmvTag As New ReportEmvTag
        Public MultiMerchant As New Util.MultiMerchant
        Public FleetCard As New Util.FleetCard
    End Class

    Public Class LocalTotalReportReq
        Public EdcType As EdcType
    End Class
    ''' <summary>Counts and amounts (cents) of one card kind in the open batch.</summary>
    Public Class CardTotals
        Public SaleCount As String = "0"
        Public SaleAmount As String = "0"
        Public ReturnCount As String = "0"
        Public ReturnAmount As String = "0"
    End Class
    Public Class TotalsByCard
        Public CreditTotals As New CardTotals
        Public DebitTotals As New CardTotals
        Public EbtTotals As New CardTotals
    End Class
    Public Class LocalTotalReportRsp
        Public ResponseCode As String = ""
        Public ResponseMessage As String = ""
        Public Totals As New TotalsByCard
    End Class

    Public Class HistoryCounts
        Public CreditCount As String = ""
        Public DebitCount As String = ""
        Public EbtCount As String = ""
    End Class
    Public Class HistoryAmounts
        Public CreditAmount As String = ""
        Public DebitAmount As String = ""
        Public EbtAmount As String = ""
    End Class
    ''' <summary>The last batch close: when (yyyyMMddHHmmss), its number, counts and net amounts.</summary>
    Public Class HistoryReportRsp
        Public ResponseCode As String = ""
        Public ResponseMessage As String = ""
        Public TimeStamp As String = ""
        Public BatchNumber As String = ""
        Public EdcTotalCount As New HistoryCounts
        Public EdcTotalAmount As New HistoryAmounts
    End Class

    Public Class ReportCommand
        Private ReadOnly terminal As Terminal
        Friend Sub New(ByVal initTerminal As Terminal)
            terminal = initTerminal
        End Sub
        Public Function LocalDetailReport(ByVal initRequest As LocalDetailReportReq, ByVal initResponse As LocalDetailReportRsp) As ExecutionResult
            Return terminal.Send("LocalDetailReport", Function(d) d.DetailReport(initRequest, initResponse))
        End Function
        Public Function LocalTotalReport(ByVal initRequest As LocalTotalReportReq, ByVal initResponse As LocalTotalReportRsp) As ExecutionResult
            Return terminal.Send("LocalTotalReport", Function(d) d.TotalReport(initRequest, initResponse))
        End Function
        Public Function HistoryReport(ByVal initResponse As HistoryReportRsp) As ExecutionResult
            Return terminal.Send("HistoryReport", Function(d) d.HistoryReport(initResponse))
        End Function
    End Class
End Namespace

Namespace POSLink2.Batch
    Public Class BatchCloseReq
    End Class
    ''' <summary>TotalCount and TotalAmount are written "credit=debit=ebt".</summary>
    Public Class BatchCloseRsp
        Public ResponseCode As String = ""
        Public ResponseMessage As String = ""
        Public HostInformation As New Util.HostRsp
        Public TotalCount As String = ""
        Public TotalAmount As String = ""
    End Class

    Public Class BatchCommand
        Private ReadOnly terminal As Terminal
        Friend Sub New(ByVal initTerminal As Terminal)
            terminal = initTerminal
        End Sub
        Public Function BatchClose(ByVal initRequest As BatchCloseReq, ByVal initResponse As BatchCloseRsp) As ExecutionResult
            ' initRequest is never read in this stub, so every close settles the whole open batch;
            ' the SDK packs the request's fields into the command it sends to the terminal.
            Return terminal.Send("BatchClose", Function(d) d.CloseBatch(initResponse))
        End Function
    End Class
End Namespace

Namespace POSLink2.Manage
    Public Class GetVariableReq
    End Class
    Public Class GetVariableRsp
    End Class
    Public Class InitRsp
        Public ResponseCode As String = ""
        Public Sn As String = ""
    End Class

    Public Class ManageCommand
        Private ReadOnly terminal As Terminal
        Friend Sub New(ByVal initTerminal As Terminal)
            terminal = initTerminal
        End Sub
        ''' <summary>The request names no variable, so the answer holds none.</summary>
        Public Function GetVariable(ByVal initRequest As GetVariableReq, ByRef initResponse As GetVariableRsp) As ExecutionResult
            Dim result As ExecutionResult = terminal.Send("GetVariable", Function(d) TerminalDevice.responseApproved)
            If result.GetErrorCode() = ExecutionResult.Code.SUCCESS Then initResponse = New GetVariableRsp
            Return result
        End Function
        ''' <summary>Answers with the terminal's serial.</summary>
        Public Function Init(ByVal initResponse As InitRsp) As ExecutionResult
            Return terminal.Send("Init", Function(d)
                                             initResponse.Sn = d.Serial
                                             initResponse.ResponseCode = TerminalDevice.responseApproved
                                             Return initResponse.ResponseCode
                                         End Function)
        End Function
    End Class
End Namespace

Namespace POSLink2.Form
    Public Class ShowDialogReq
        Public Title As String = ""
        Public ButtonName1 As String = ""
        Public ButtonName2 As String = ""
        Public ButtonName3 As String = ""
        Public ButtonName4 As String = ""
        ''' <summary>Seconds.</summary>
        Public Timeout As Integer
    End Class
    Public Class ShowDialogRsp
        Public ResponseCode As String = ""
        Public ResponseMessage As String = ""
        Public ButtonNumber As String = ""
    End Class
    Public Class InputTextReq
        Public Enum InputTypeCode
            [DECIMAL]
        End Enum
        Public Title As String = ""
        Public InputType As InputTypeCode
        ''' <summary>Seconds.</summary>
        Public Timeout As Integer
        Public ContinuousScreen As String = ""
    End Class
    Public Class InputTextRsp
        Public ResponseCode As String = ""
        Public ResponseMessage As String = ""
        Public Text As String = ""
    End Class

    ''' <summary>The customer answers on the terminal; no answer in time is a timeout.</summary>
    Public Class FormCommand
        Private ReadOnly terminal As Terminal
        Friend Sub New(ByVal initTerminal As Terminal)
            terminal = initTerminal
        End Sub
        Public Function ShowDialog(ByVal initRequest As ShowDialogReq, ByVal initResponse As ShowDialogRsp) As ExecutionResult
            Return terminal.Send("ShowDialog", Function(d)
                                                   Dim pressed As String = d.AskCustomer(initRequest.Title & " | " & String.Join(" | ", initRequest.ButtonName1, initRequest.ButtonName2, initRequest.ButtonName3, initRequest.ButtonName4), initRequest.Timeout)
                                                   initResponse.ButtonNumber = If(pressed, "").Trim
                                                   Return Answered(pressed, initResponse)
                                               End Function)
        End Function
        Public Function InputText(ByVal initRequest As InputTextReq, ByVal initResponse As InputTextRsp) As ExecutionResult
            Return terminal.Send("InputText", Function(d)
                                                  ' InputType and ContinuousScreen are never read in
                                                  ' this stub, so any text typed on standard input is
                                                  ' accepted, unlike the SDK, which sends these
                                                  ' settings to the terminal.
                                                  Dim typed As String = d.AskCustomer(initRequest.Title, initRequest.Timeout)
                                                  initResponse.Text = If(typed, "").Trim
                                                  Return Answered(typed, initResponse)
                                              End Function)
        End Function
        Private Function Answered(ByVal initEntry As String, ByVal initResponse As Object) As String
            initResponse.ResponseCode = If(initEntry Is Nothing, TerminalDevice.responseNoAnswer, TerminalDevice.responseApproved)
            initResponse.ResponseMessage = If(initEntry Is Nothing, "TIMEOUT", "OK")
            Return initResponse.ResponseCode
        End Function
    End Class
End Namespace

Namespace POSLink2.Device
    Public Class PrinterReq
        Public PrintCopy As Integer
        Public PrintData As String = ""
    End Class
    Public Class PrinterRsp
        Public ResponseCode As String = ""
        Public ResponseMessage As String = ""
    End Class

    Public Class DeviceCommand
        Public ReadOnly Property Printer As Global.POSLink2.Printer.PrinterCommand
        Friend Sub New(ByVal initTerminal As Terminal)
            Printer = New Global.POSLink2.Printer.PrinterCommand(initTerminal)
        End Sub
    End Class
End Namespace

Namespace POSLink2.Printer
    Public Class PrinterCommand
        Private ReadOnly terminal As Terminal
        Friend Sub New(ByVal initTerminal As Terminal)
            terminal = initTerminal
        End Sub
        Public Function Print(ByVal initRequest As Device.PrinterReq, ByVal initResponse As Device.PrinterRsp) As ExecutionResult
            Return terminal.Send("Print", Function(d) d.Print(initRequest, initResponse))
        End Function
    End Class
End Namespace

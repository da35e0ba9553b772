Imports POSLink2
Imports POSLink2.[Const]

''' <summary>
''' Connects the POS to a PAX terminal through POSLink2. Every payment call opens its own connection
''' through getPosLinkTerminal. Every payment call writes a start log line and an end log line
''' through the supplied addOrderLogPoslink.
''' </summary>
Public Module PosLinkTerminal
    ''' <summary>
    ''' This holds the connection opened most recently by any caller. Each call to
    ''' getPosLinkTerminal replaces it, and it is also replaced with Nothing when the comm type is
    ''' not recognised. CCTerminalCancel and getCCTerminalReportStatus act on whatever is here.
    ''' </summary>
    Private lastTerminal As Terminal = Nothing
    ''' <summary>
    ''' The payment, void and tip functions call this delegate without checking it for Nothing, so
    ''' callers must always pass one even though the parameter is Optional.
    ''' </summary>
    Public Delegate Function addOrderLogPoslink(ByVal initEmployeeID As String, ByVal initAction As String, ByVal initOrderID As String, ByVal initRemark As String, ByVal initIsAddToLog As Boolean, ByVal initTerminalNo As Integer) As Task(Of Boolean)
    ''' <summary>
    ''' The partial-approval path of posLinkCreditSale calls this and waits for its task to finish.
    ''' </summary>
    Public Delegate Function payPartialOrderWithCreditCardTran(ByVal initPaidAmount As Double, ByVal initChangeAmount As Double, ByVal payByWho As String, ByVal initPaymentType As String, ByVal initOrderTotal As Double, ByVal initOrder As order, ByVal initTerminalInfo As terminalInfo, ByVal initCreditCardTran As creditCardTran, ByVal initIsPrintToSelfOrderPrinter As Integer) As Task(Of Integer)
    ''' <summary>
    ''' Status text for the POS screen. The Boolean tells the screen whether to show a cancel
    ''' button: True while the terminal waits for a tip choice or tip entry.
    ''' </summary>
    Public Delegate Sub reportStatusForCC(ByVal initString As String, ByVal initIsShowCancelButton As Boolean)

    '************POS Link*
    Public Class posLinkTransactionData
        ''' <summary>
        ''' Every group below starts as an empty instance. Readers can therefore use, for example,
        ''' HostInformation.AuthCode even after a failed call or when the response had no such
        ''' group. Fields that were never copied keep their defaults.
        ''' </summary>
        Public ResponseCode As String = ""
        ''' <summary>
        ''' Filled from the response's message text. posLinkCreditVoid compares it with "ALREADY
        ''' VOIDED" exactly, so only that text takes the already-voided branch.
        ''' </summary>
        Public ResponseMessage As String = ""
        ''' <summary>
        ''' Only the credit, debit and detail-report overloads fill this, with the enum name from
        ''' TransactionType.ToString. Every other overload leaves it "".
        ''' </summary>
        Public TransactionTypeResponse As String = ""
        ''' <summary>
        ''' CheckInfo is never filled by any GetResponse overload here, so it always keeps the fresh
        ''' instance.
        ''' </summary>
        Public CheckInfo As New Util.CheckRsp
        ''' <summary>
        ''' CashierInfo, HostGateway, TransactionBehavior and Original, declared here and below, are
        ''' likewise left as fresh instances by every overload.
        ''' </summary>
        Public CashierInfo As New Util.CashierRsp
        Public HostGateway As New Util.HostGateway
        Public TransactionBehavior As New Util.TransactionBehavior
        Public Original As New Util.Original
        ''' <summary>
        ''' The batch-close overload replaces this whole instance. The others fill it field by
        ''' field, so an unsent field keeps its default.
        ''' </summary>
        Public HostInformation As New Util.HostRsp
        ''' <summary>
        ''' ApproveAmount and TipAmount stay cent strings. Callers read them with Val()/100, so an
        ''' empty value reads as 0 and fails every "positive approved amount" test.
        ''' </summary>
        Public AmountInformation As New Util.AmountRsp
        ''' <summary>
        ''' CardType feeds getPoslinkCardType, Account feeds the masked number and the account
        ''' check, and CardHolder becomes vBillName.
        ''' </summary>
        Public accountInformation As New Util.AccountRsp
        ''' <summary>
        ''' RefNum becomes vUniqueTranSID on new transactions. EcrRefNum is printed in every failure
        ''' message.
        ''' </summary>
        Public traceInformation As New Util.TraceRsp
        Public AvsInformation As New Util.AvsRsp
        Public CommercialInformation As New Util.CommercialRsp
        Public MotoECommerceInformation As New Util.MotoECommerceRsp
        Public VasInformation As New Util.VasRsp
        Public TorInformation As New Util.TorRsp
        Public Restaurant As New Util.Restaurant
        Public CardInfo As New Util.CardInfo
        ''' <summary>
        ''' The detail-report overload fills this from ReportTransInfo with fewer fields than the
        ''' credit and debit overloads. SignatureData, OrigTip and the print lines are never set
        ''' there.
        ''' </summary>
        Public PaymentTransInfo As New Util.PaymentTransInfo
        ''' <summary>
        ''' The detail report fills 12 of these tags. The credit and debit overloads fill those and
        ''' 13 more.
        ''' </summary>
        Public PaymentEmvTag As New Util.PaymentEmvTag
        Public MultiMerchant As New Util.MultiMerchant
        Public FleetCard As New Util.FleetCard

    End Class
    ''' <summary>
    ''' Pairs a display name with the POSLink2 TransType value. Column 0 holds the name and column 1
    ''' holds the enum.
    ''' </summary>
    Public ReadOnly posLinkTransType As Object(,) = {{"UnKnown", TransType.UNKNOWN}, {"Sale", TransType.SALE}, {"Return", TransType.RETURN},
     {"Auth", TransType.AUTH}, {"PostAuth", TransType.POST_AUTH}, {"ForceAuth", TransType.FORCE_AUTH},
     {"Adjust", TransType.ADJUST}, {"Withdrawal", TransType.WITHDRAWAL}, {"Activate", TransType.ACTIVATE},
     {"Issue", TransType.ISSUE}, {"Reload", TransType.RELOAD}, {"CashOut", TransType.CASH_OUT},
     {"Deactivate", TransType.DEACTIVATE}, {"Replace", TransType.REPLACE}, {"Merge", TransType.MERGE},
     {"ReportLost", TransType.REPORT_LOST}, {"Void", TransType.VOID}, {"VoidSale", TransType.VOID_SALE},
     {"VoidReturn", TransType.VOID_RETURN}, {"VoidAuth", TransType.VOID_AUTH}, {"VoidPostAuth", TransType.VOID_POST_AUTH},
     {"VoidForceAuth", TransType.VOID_FORCE_AUTH}, {"VoidWithdrawal", TransType.VOID_WITHDRAWAL}, {"Inquiry", TransType.INQUIRY},
     {"Verify", TransType.VERIFY}, {"Reactivate", TransType.REACTIVATE}, {"ForcedIssue", TransType.FORCED_ISSUE},
     {"ForcedAdd", TransType.FORCED_ADD}, {"Unload", TransType.UNLOAD}, {"Renew", TransType.RENEW},
     {"GetConvertDetail", TransType.GET_CONVERT_DETAIL}, {"Convert", TransType.CONVERT}, {"Tokenize", TransType.TOKENIZE},
     {"IncrementalAuth", TransType.INCREMENTAL_AUTH}, {"BalanceWithLock", TransType.BALANCE_WITH_LOCK}, {"RedemptionWithLock", TransType.REDEMPTION_WITH_LOCK},
     {"Rewards", TransType.REWARDS}, {"Reenter", TransType.REENTER}, {"TransactionAdjustment", TransType.TRANSACTION_ADJUSTMENT},
     {"Reversal", TransType.REVERSAL}}

    ''' <summary>
    ''' These strings are passed as initPosLinkTranType. They decide which order total
    ''' posLinkGetDetailReportAndCloseOrder compares against.
    ''' </summary>
    Private posLinkTenderTypeCredit As String = "CREDIT"
    Private posLinkTenderTypeDebit As String = "DEBIT"
    ''' <summary>
    ''' The sale passes this value. It is the only type whose recovered amount is compared with the
    ''' signed order total.
    ''' </summary>
    Private posLinkTranTypeSale As String = "SALE"
    ''' <summary>
    ''' In the recovery, this value maps to tranTypeCreditVoid and compares the absolute order
    ''' total, as a return does.
    ''' </summary>
    Private posLinkTranTypeVoid As String = "VOID"
    ''' <summary>
    ''' posLinkCreditReturn passes this value. The recovery then compares the absolute total, so a
    ''' negative return order can match.
    ''' </summary>
    Private posLinkTranTypeReturn As String = "RETURN"
    Private posLinkTranTypeAdjust As String = "ADJUST"
    ''' <summary>
    ''' The terminal takes amounts in cents, written as digits only. The value is formatted to two
    ''' decimals and then stripped, so 12.5 becomes "12.50" and is sent as "1250". Results are read
    ''' back with Val() / 100.
    ''' </summary>
    Function getPosLinkAmount(ByVal initAmount As Double) As String
        Dim amtStr As String = ""
        ' A whole amount still gets two decimals: 7 becomes "7.00" and is sent as "700".
        amtStr = getOnlyNumeric(String.Format("{0:0.00}", initAmount))
        Return amtStr
    End Function
    ''' <summary>
    ''' Builds a new connection from the terminal settings on every call. When vPosLinkCommType is
    ''' not exactly "TCP", "SSL", "HTTP" or "HTTPS", this returns Nothing, and the caller's next SDK
    ''' call throws into its Catch block.
    ''' </summary>
    Function getPosLinkTerminal(ByVal initTerminalInfo As terminalInfo) As Terminal
        ' Only one of the four branches assigns this. Any other comm type leaves it Nothing.
        Dim getTerminal As Terminal = Nothing

        ' The SDK entry point is fetched on every call. This function never calls SetLogSetting
        ' with logging off.
        Dim poslink = POSLink2.POSLink2.GetPOSLink2()
        ' File logging is switched on here only when the terminal setting asks for it. The log is
        ' written under strTempPath as POSLog.
        If initTerminalInfo.vPosLinkTurnOnLog Then
            Dim log As New LogSetting
            log.FilePath = defineVariable.strTempPath
            log.FileName = "POSLog"
            log.Level = LogSetting.LogLevel.Debug
            log.Enabled = True
            poslink.SetLogSetting(log)
        End If
        ' The IP comes from the terminal settings unless the loopback option below overrides it.
        Dim localHostIp = initTerminalInfo.vPosLinkDestIP
        ' With this option set, the configured IP is ignored and the loopback address is dialled
        ' on the configured port.
        If initTerminalInfo.vIsReplacePosLinkLocalHostIp Then
            localHostIp = "127.0.0.1"
        End If
        ' The comparison is exact and case-sensitive, so "tcp" or " TCP" matches no branch.
        If initTerminalInfo.vPosLinkCommType = "TCP" Then
            Dim tcpSetting As New CommSetting.TcpSetting()
            tcpSetting.Ip = localHostIp
            tcpSetting.Port = initTerminalInfo.vPosLinkDestPort
            tcpSetting.Timeout = initTerminalInfo.vPosLinkTimeOut

            ' All four branches take IP, port and timeout from the same settings. Only the
            ' settings class differs.
            getTerminal = poslink.GetTerminal(tcpSetting)

        ElseIf initTerminalInfo.vPosLinkCommType = "SSL" Then
            Dim sslSetting As New CommSetting.SslSetting()
            sslSetting.Ip = localHostIp
            sslSetting.Port = initTerminalInfo.vPosLinkDestPort
            sslSetting.Timeout = initTerminalInfo.vPosLinkTimeOut
            getTerminal = poslink.GetTerminal(sslSetting)

        ElseIf initTerminalInfo.vPosLinkCommType = "HTTP" Then
            ' Despite its name, this variable holds the plain HttpSetting. The HTTPS branch
            ' declares its own.
            Dim httpsSetting As New CommSetting.HttpSetting()
            httpsSetting.Ip = localHostIp
            httpsSetting.Port = initTerminalInfo.vPosLinkDestPort
            httpsSetting.Timeout = initTerminalInfo.vPosLinkTimeOut
            getTerminal = poslink.GetTerminal(httpsSetting)

        ElseIf initTerminalInfo.vPosLinkCommType = "HTTPS" Then
            Dim httpsSetting As New CommSetting.HttpsSetting()
            httpsSetting.Ip = localHostIp
            httpsSetting.Port = initTerminalInfo.vPosLinkDestPort
            httpsSetting.Timeout = initTerminalInfo.vPosLinkTimeOut
            getTerminal = poslink.GetTerminal(httpsSetting)

        End If
        ' Stored so that a cancel or status request from elsewhere reaches this connection. A
        ' later call to this function replaces it.
        lastTerminal = getTerminal

        ' The returned connection is also stored in lastTerminal, so cancel and status calls reach
        ' it.
        Return getTerminal
    End Function
    ''' <summary>
    ''' Packs the request groups into a credit request. _checkInfo is accepted so the argument list
    ''' matches buildDebitRequest.
    ''' </summary>
    Function buildCreditRequest(ByVal _amountInfo As Util.AmountReq, _accountInfo As Util.AccountReq, _checkInfo As Util.CheckReq, _traceInfo As Util.TraceReq, _avsInfo As Util.AvsReq, _cashierInfo As Util.CashierReq,
                                _commercialInfo As Util.CommercialReq, _motoECommerce As Util.MotoECommerceReq, _restaurant As Util.Restaurant, _hostGateway As Util.HostGateway,
                                _transactionBehavior As Util.TransactionBehavior, _original As Util.Original,
                                _multiMerchant As Util.MultiMerchant, _fleetCard As Util.FleetCard, ByVal initTransactionType As TransType) As Transaction.DoCreditReq

        ' _checkInfo is not placed on the request. The order of the initializer fields does not
        ' matter.
        Dim creditRequest As New Transaction.DoCreditReq With {
        .TransactionType = initTransactionType,
        .AmountInformation = _amountInfo,
        .AccountInformation = _accountInfo,
        .TraceInformation = _traceInfo,
        .AvsInformation = _avsInfo,
        .CashierInformation = _cashierInfo,
        .CommercialInformation = _commercialInfo,
        .MotoECommerceInformation = _motoECommerce,
        .Restaurant = _restaurant,
        .HostGateway = _hostGateway,
        .TransactionBehavior = _transactionBehavior,
        .Original = _original,
        .MultiMerchant = _multiMerchant,
        .FleetCard = _fleetCard
        }

        Return creditRequest
    End Function
    ''' <summary>
    ''' The debit request carries only the groups set below. The AVS, commercial and MOTO arguments
    ''' do not reach the terminal.
    ''' </summary>
    Function buildDebitRequest(_amountInfo As Util.AmountReq, _accountInfo As Util.AccountReq, _checkInfo As Util.CheckReq, _traceInfo As Util.TraceReq, _avsInfo As Util.AvsReq, _cashierInfo As Util.CashierReq,
                               _commercialInfo As Util.CommercialReq, _motoECommerce As Util.MotoECommerceReq, _restaurant As Util.Restaurant, _hostGateway As Util.HostGateway,
                               _transactionBehavior As Util.TransactionBehavior, _original As Util.Original, _multiMerchant As Util.MultiMerchant, _fleetCard As Util.FleetCard, ByVal initTransactionType As TransType) As Transaction.DoDebitReq
        ' Only the groups listed here are placed on the debit request. The same call sites pass
        ' identical arguments to both builders.
        Dim debitReq As New Transaction.DoDebitReq With {
            .TransactionType = initTransactionType,
            .AmountInformation = _amountInfo,
            .AccountInformation = _accountInfo,
            .TraceInformation = _traceInfo,
            .CashierInformation = _cashierInfo,
            .Restaurant = _restaurant,
            .HostGateway = _hostGateway,
            .TransactionBehavior = _transactionBehavior,
            .Original = _original,
            .MultiMerchant = _multiMerchant,
            .FleetCard = _fleetCard
        }
        Return debitReq
    End Function
    ''' <summary>
    ''' Form, report-total, dialog, history and printer responses only need the code and message.
    ''' The rest of the result stays at its defaults.
    ''' </summary>
    Function GetResponse(ByVal response As Form.InputTextRsp) As posLinkTransactionData
        ' Callers read the typed text from rsp directly. This result feeds only the failure
        ' message.
        Dim result As New posLinkTransactionData With {.ResponseCode = response.ResponseCode,
         .ResponseMessage = response.ResponseMessage}
        Return result
    End Function
    ''' <summary>
    ''' posLinkTotalCloseBatchQuery reads the totals from rsp directly. This result serves only the
    ''' failure message.
    ''' </summary>
    Function GetResponse(ByVal response As Report.LocalTotalReportRsp) As posLinkTransactionData
        Dim result As New posLinkTransactionData With {.ResponseCode = response.ResponseCode,
         .ResponseMessage = response.ResponseMessage}
        Return result
    End Function
    ''' <summary>
    ''' The chosen button is read from rsp.ButtonNumber directly, not from this result.
    ''' </summary>
    Function GetResponse(ByVal response As Form.ShowDialogRsp) As posLinkTransactionData

        Dim result As New posLinkTransactionData With {.ResponseCode = response.ResponseCode,
         .ResponseMessage = response.ResponseMessage}
        Return result
    End Function
    ''' <summary>
    ''' posLinkHistoryQuery reads the batch fields from rsp directly. This result serves only the
    ''' failure message.
    ''' </summary>
    Function GetResponse(ByVal response As Report.HistoryReportRsp) As posLinkTransactionData
        Dim result As New posLinkTransactionData With {.ResponseCode = response.ResponseCode,
         .ResponseMessage = response.ResponseMessage}
        Return result
    End Function

    ''' <summary>
    ''' poslinkPrint checks rsp.ResponseCode itself. This result serves only the message.
    ''' </summary>
    Function GetResponse(ByVal response As Device.PrinterRsp) As posLinkTransactionData
        Dim result As New posLinkTransactionData With {.ResponseCode = response.ResponseCode,
         .ResponseMessage = response.ResponseMessage}
        Return result
    End Function
    ''' <summary>
    ''' Batch close copies the host group with ToString on each field, so the batch number and host
    ''' codes arrive as text.
    ''' </summary>
    Function GetResponse(ByVal response As Batch.BatchCloseRsp) As posLinkTransactionData
        ' Every field is copied unconditionally with ToString. A Nothing field throws
        ' NullReferenceException, which posLinkCloseBatch's Catch turns into vErrorMsg.
        Dim result As New posLinkTransactionData With {.ResponseCode = response.ResponseCode.ToString,
            .ResponseMessage = response.ResponseMessage.ToString,
            .HostInformation = New Util.HostRsp With {.HostResponseCode = response.HostInformation.HostResponseCode.ToString,
                .HostResponseMessage = response.HostInformation.HostResponseMessage.ToString,
                .AuthCode = response.HostInformation.AuthCode.ToString,
                .HostRefNum = response.HostInformation.HostRefNum.ToString,
                .TraceNumber = response.HostInformation.TraceNumber.ToString,
                .BatchNumber = response.HostInformation.BatchNumber.ToString,
                .TransactionIdentifier = response.HostInformation.TransactionIdentifier.ToString,
                .GatewayTransactionID = response.HostInformation.GatewayTransactionID.ToString,
                .HostDetailedMessage = response.HostInformation.HostDetailedMessage.ToString,
                .TransactionIntegrityClass = response.HostInformation.TransactionIntegrityClass.ToString
            }
        }
        ' Every group except the host group stays fresh. TotalCount and TotalAmount are read by
        ' posLinkCloseBatch from rsp directly.
        Return result
    End Function
    ''' <summary>
    ''' Report responses are copied into the same shape as payment responses. ReportTransInfo goes
    ''' into PaymentTransInfo and ReportEmvTag goes into PaymentEmvTag, so recovery code can read a
    ''' report result like a sale result. A field is copied only when it is not Nothing.
    ''' </summary>
    Function GetResponse(ByVal response As Report.LocalDetailReportRsp) As posLinkTransactionData
        ' The top-level code, message and type are read without a Nothing check, unlike the groups
        ' below.
        Dim result As New posLinkTransactionData With {.ResponseCode = response.ResponseCode.ToString,
         .ResponseMessage = response.ResponseMessage.ToString,
         .TransactionTypeResponse = response.TransactionType.ToString
        }
        ' "Is Nothing = False" reads as IsNot Nothing. A missing group leaves the default instance
        ' in place.
        If response.HostInformation Is Nothing = False Then
            If response.HostInformation.HostResponseCode Is Nothing = False Then
                result.HostInformation.HostResponseCode = response.HostInformation.HostResponseCode
            End If
            If response.HostInformation.HostResponseMessage Is Nothing = False Then
                result.HostInformation.HostResponseMessage = response.HostInformation.HostResponseMessage
            End If
            If response.HostInformation.AuthCode Is Nothing = False Then
                result.HostInformation.AuthCode = response.HostInformation.AuthCode
            End If
            If response.HostInformation.HostRefNum Is Nothing = False Then
                result.HostInformation.HostRefNum = response.HostInformation.HostRefNum
            End If
            If response.HostInformation.TraceNumber Is Nothing = False Then
                result.HostInformation.TraceNumber = response.HostInformation.TraceNumber
            End If
            If response.HostInformation.BatchNumber Is Nothing = False Then
                result.HostInformation.BatchNumber = response.HostInformation.BatchNumber
            End If
            If response.HostInformation.TransactionIdentifier Is Nothing = False Then
                result.HostInformation.TransactionIdentifier = response.HostInformation.TransactionIdentifier
            End If
            If response.HostInformation.GatewayTransactionID Is Nothing = False Then
                result.HostInformation.GatewayTransactionID = response.HostInformation.GatewayTransactionID
            End If
            If response.HostInformation.HostDetailedMessage Is Nothing = False Then
                result.HostInformation.HostDetailedMessage = response.HostInformation.HostDetailedMessage
            End If
            If response.HostInformation.TransactionIntegrityClass Is Nothing = False Then
                result.HostInformation.TransactionIntegrityClass = response.HostInformation.TransactionIntegrityClass
            End If

        End If

        ' Amounts are copied as the terminal's cent strings. Conversion happens only where a
        ' caller reads them.
        If response.AmountInformation Is Nothing = False Then
            If response.AmountInformation.ApproveAmount Is Nothing = False Then
                result.AmountInformation.ApproveAmount = response.AmountInformation.ApproveAmount
            End If
            If response.AmountInformation.AmountDue Is Nothing = False Then
                result.AmountInformation.AmountDue = response.AmountInformation.AmountDue
            End If

            If response.AmountInformation.TipAmount Is Nothing = False Then
                result.AmountInformation.TipAmount = response.AmountInformation.TipAmount
            End If
            If response.AmountInformation.CashBackAmount Is Nothing = False Then
                result.AmountInformation.CashBackAmount = response.AmountInformation.CashBackAmount
            End If
            If response.AmountInformation.MerchantFee Is Nothing = False Then
                result.AmountInformation.MerchantFee = response.AmountInformation.MerchantFee
            End If
            If response.AmountInformation.TaxAmount Is Nothing = False Then
                result.AmountInformation.TaxAmount = response.AmountInformation.TaxAmount
            End If
            If response.AmountInformation.Balance1 Is Nothing = False Then
                result.AmountInformation.Balance1 = response.AmountInformation.Balance1
            End If
            If response.AmountInformation.Balance2 Is Nothing = False Then
                result.AmountInformation.Balance2 = response.AmountInformation.Balance2
            End If
            If response.AmountInformation.ServiceFee Is Nothing = False Then
                result.AmountInformation.ServiceFee = response.AmountInformation.ServiceFee
            End If
            If response.AmountInformation.TransactionRemainingAmount Is Nothing = False Then
                result.AmountInformation.TransactionRemainingAmount = response.AmountInformation.TransactionRemainingAmount
            End If
        End If
        ' These are the same account fields the credit overload copies, in the same order.
        If response.AccountInformation Is Nothing = False Then
            If response.AccountInformation.Account Is Nothing = False Then
                result.accountInformation.Account = response.AccountInformation.Account
            End If
            If response.AccountInformation.EntryMode Is Nothing = False Then
                result.accountInformation.EntryMode = response.AccountInformation.EntryMode
            End If
            If response.AccountInformation.ExpireDate Is Nothing = False Then
                result.accountInformation.ExpireDate = response.AccountInformation.ExpireDate
            End If
            If response.AccountInformation.EbtType Is Nothing = False Then
                result.accountInformation.EbtType = response.AccountInformation.EbtType
            End If
            If response.AccountInformation.VoucherNumber Is Nothing = False Then
                result.accountInformation.VoucherNumber = response.AccountInformation.VoucherNumber
            End If
            If response.AccountInformation.NewAccountNo Is Nothing = False Then
                result.accountInformation.NewAccountNo = response.AccountInformation.NewAccountNo
            End If
            If response.AccountInformation.CardType Is Nothing = False Then
                result.accountInformation.CardType = response.AccountInformation.CardType
            End If
            If response.AccountInformation.CardHolder Is Nothing = False Then
                result.accountInformation.CardHolder = response.AccountInformation.CardHolder
            End If
            If response.AccountInformation.CvdApprovalCode Is Nothing = False Then
                result.accountInformation.CvdApprovalCode = response.AccountInformation.CvdApprovalCode
            End If
            If response.AccountInformation.CvdMessage Is Nothing = False Then
                result.accountInformation.CvdMessage = response.AccountInformation.CvdMessage
            End If
            If response.AccountInformation.CardPresentIndicator Is Nothing = False Then
                result.accountInformation.CardPresentIndicator = response.AccountInformation.CardPresentIndicator
            End If
            If response.AccountInformation.GiftCardType Is Nothing = False Then
                result.accountInformation.GiftCardType = response.AccountInformation.GiftCardType
            End If
            If response.AccountInformation.DebitAccountType Is Nothing = False Then
                result.accountInformation.DebitAccountType = response.AccountInformation.DebitAccountType
            End If


        End If
        ' Only four trace fields exist to copy: RefNum, EcrRefNum, TimeStamp and InvoiceNumber.
        If response.TraceInformation Is Nothing = False Then
            If response.TraceInformation.RefNum Is Nothing = False Then
                result.traceInformation.RefNum = response.TraceInformation.RefNum
            End If


            If response.TraceInformation.EcrRefNum Is Nothing = False Then
                result.traceInformation.EcrRefNum = response.TraceInformation.EcrRefNum
            End If
            If response.TraceInformation.TimeStamp Is Nothing = False Then
                result.traceInformation.TimeStamp = response.TraceInformation.TimeStamp
            End If

            If response.TraceInformation.InvoiceNumber Is Nothing = False Then
                result.traceInformation.InvoiceNumber = response.TraceInformation.InvoiceNumber
            End If
        End If


        ' No AVS, MOTO or VAS group is copied from a detail report.
        If response.CommercialInformation Is Nothing = False Then

            If response.CommercialInformation.PoNumber Is Nothing = False Then
                result.CommercialInformation.PoNumber = response.CommercialInformation.PoNumber
            End If
            If response.CommercialInformation.CustomerCode Is Nothing = False Then
                result.CommercialInformation.CustomerCode = response.CommercialInformation.CustomerCode
            End If

            If response.CommercialInformation.TaxExempt Is Nothing = False Then
                result.CommercialInformation.TaxExempt = response.CommercialInformation.TaxExempt
            End If
            If response.CommercialInformation.TaxExemptID Is Nothing = False Then
                result.CommercialInformation.TaxExemptID = response.CommercialInformation.TaxExemptID
            End If
            If response.CommercialInformation.MerchantTaxID Is Nothing = False Then
                result.CommercialInformation.MerchantTaxID = response.CommercialInformation.MerchantTaxID
            End If
            If response.CommercialInformation.DestinationZipCode Is Nothing = False Then
                result.CommercialInformation.DestinationZipCode = response.CommercialInformation.DestinationZipCode
            End If
            If response.CommercialInformation.ProductDescription Is Nothing = False Then
                result.CommercialInformation.ProductDescription = response.CommercialInformation.ProductDescription
            End If

        End If
        ' The reversal fields are copied as in the credit and debit overloads, apart from
        ' OrigTransType.
        If response.TorInformation Is Nothing = False Then
            If response.TorInformation.RecordType Is Nothing = False Then
                result.TorInformation.RecordType = response.TorInformation.RecordType
            End If
            If response.TorInformation.ReversalTimeStamp Is Nothing = False Then
                result.TorInformation.ReversalTimeStamp = response.TorInformation.ReversalTimeStamp
            End If
            If response.TorInformation.HostResponseCode Is Nothing = False Then
                result.TorInformation.HostResponseCode = response.TorInformation.HostResponseCode
            End If
            If response.TorInformation.HostResponseMessage Is Nothing = False Then
                result.TorInformation.HostResponseMessage = response.TorInformation.HostResponseMessage
            End If
            If response.TorInformation.HostRefNum Is Nothing = False Then
                result.TorInformation.HostRefNum = response.TorInformation.HostRefNum
            End If
            If response.TorInformation.GatewayTransactionID Is Nothing = False Then
                result.TorInformation.GatewayTransactionID = response.TorInformation.GatewayTransactionID
            End If
            If response.TorInformation.OrigAmount Is Nothing = False Then
                result.TorInformation.OrigAmount = response.TorInformation.OrigAmount
            End If
            If response.TorInformation.MaskedPan Is Nothing = False Then
                result.TorInformation.MaskedPan = response.TorInformation.MaskedPan
            End If
            If response.TorInformation.BatchNo Is Nothing = False Then
                result.TorInformation.BatchNo = response.TorInformation.BatchNo
            End If
            If response.TorInformation.ReversalAuthCode Is Nothing = False Then
                result.TorInformation.ReversalAuthCode = response.TorInformation.ReversalAuthCode
            End If
            ' -1 marks an unset original type. Here the value is stored through ToString, while
            ' the credit and debit overloads assign it as is.
            If response.TorInformation.OrigTransType <> -1 Then
                result.TorInformation.OrigTransType = response.TorInformation.OrigTransType.ToString
            End If
            If response.TorInformation.OrigTransDateTime Is Nothing = False Then
                result.TorInformation.OrigTransDateTime = response.TorInformation.OrigTransDateTime
            End If
            If response.TorInformation.OrigTransAuthCode Is Nothing = False Then
                result.TorInformation.OrigTransAuthCode = response.TorInformation.OrigTransAuthCode
            End If

        End If
        If response.Restaurant Is Nothing = False Then
            If response.Restaurant.TableNumber Is Nothing = False Then
                result.Restaurant.TableNumber = response.Restaurant.TableNumber
            End If
            If response.Restaurant.GuestNumber Is Nothing = False Then
                result.Restaurant.GuestNumber = response.Restaurant.GuestNumber
            End If
            If response.Restaurant.TicketNumber Is Nothing = False Then
                ' The ticket number is converted with ToString here. The payment overloads assign
                ' it directly.
                result.Restaurant.TicketNumber = response.Restaurant.TicketNumber.ToString
            End If
        End If

        If response.CardInfo Is Nothing = False Then
            If response.CardInfo.CardBin Is Nothing = False Then
                result.CardInfo.CardBin = response.CardInfo.CardBin
            End If
            If response.CardInfo.NewCardBin Is Nothing = False Then
                ' NewCardBin and ProgramType go through ToString here.
                result.CardInfo.NewCardBin = response.CardInfo.NewCardBin.ToString
            End If
            If response.CardInfo.ProgramType Is Nothing = False Then
                result.CardInfo.ProgramType = response.CardInfo.ProgramType.ToString
            End If
        End If
        If response.ReportTransInfo Is Nothing = False Then

            ' The recovery reads ReportTransInfo from rsp itself. This copy serves only the
            ' failure message and logging.
            If response.ReportTransInfo.DiscountAmount Is Nothing = False Then
                result.PaymentTransInfo.DiscountAmount = response.ReportTransInfo.DiscountAmount
            End If
            If response.ReportTransInfo.ChargedAmount Is Nothing = False Then
                result.PaymentTransInfo.ChargedAmount = response.ReportTransInfo.ChargedAmount
            End If
            If response.ReportTransInfo.SignatureStatus Is Nothing = False Then
                result.PaymentTransInfo.SignatureStatus = response.ReportTransInfo.SignatureStatus
            End If
            If response.ReportTransInfo.Fps Is Nothing = False Then
                result.PaymentTransInfo.Fps = response.ReportTransInfo.Fps
            End If
            If response.ReportTransInfo.FpsSignature Is Nothing = False Then
                result.PaymentTransInfo.FpsSignature = response.ReportTransInfo.FpsSignature
            End If
            If response.ReportTransInfo.FpsReceipt Is Nothing = False Then
                result.PaymentTransInfo.FpsReceipt = response.ReportTransInfo.FpsReceipt
            End If
            If response.ReportTransInfo.Token Is Nothing = False Then
                result.PaymentTransInfo.Token = response.ReportTransInfo.Token
            End If
            If response.ReportTransInfo.HRef Is Nothing = False Then
                result.PaymentTransInfo.HRef = response.ReportTransInfo.HRef
            End If
            If response.ReportTransInfo.Sn Is Nothing = False Then
                result.PaymentTransInfo.Sn = response.ReportTransInfo.Sn
            End If
            If response.ReportTransInfo.SettlementDate Is Nothing = False Then
                result.PaymentTransInfo.SettlementDate = response.ReportTransInfo.SettlementDate
            End If
            If response.ReportTransInfo.HostEchoData Is Nothing = False Then
                result.PaymentTransInfo.HostEchoData = response.ReportTransInfo.HostEchoData
            End If
            If response.ReportTransInfo.PinStatusNum Is Nothing = False Then
                result.PaymentTransInfo.PinStatusNum = response.ReportTransInfo.PinStatusNum
            End If
            If response.ReportTransInfo.ValidationCode Is Nothing = False Then
                result.PaymentTransInfo.ValidationCode = response.ReportTransInfo.ValidationCode
            End If
            If response.ReportTransInfo.UserLanguageStatus Is Nothing = False Then
                result.PaymentTransInfo.UserLanguageStatus = response.ReportTransInfo.UserLanguageStatus
            End If
            If response.ReportTransInfo.GlobalUid Is Nothing = False Then
                result.PaymentTransInfo.GlobalUid = response.ReportTransInfo.GlobalUid
            End If
            If response.ReportTransInfo.AddlRspDataInfo Is Nothing = False Then
                result.PaymentTransInfo.AddlRspDataInfo = response.ReportTransInfo.AddlRspDataInfo
            End If
        End If

        ' Twelve tags are copied here: Tc, Tvr, Aid, Tsi, Atc, AppLabel, AppPreferName, Iad, Arc,
        ' Cid, Cvm and Arqc.
        If response.ReportEmvTag Is Nothing = False Then

            If response.ReportEmvTag.Tc Is Nothing = False Then
                result.PaymentEmvTag.Tc = response.ReportEmvTag.Tc 'if there is Chip Card
            End If

            If response.ReportEmvTag.Tvr Is Nothing = False Then
                result.PaymentEmvTag.Tvr = response.ReportEmvTag.Tvr 'if there is Chip Card
            End If

            If response.ReportEmvTag.Aid Is Nothing = False Then
                result.PaymentEmvTag.Aid = response.ReportEmvTag.Aid 'if there is Chip Card
            End If

            If response.ReportEmvTag.Tsi Is Nothing = False Then
                result.PaymentEmvTag.Tsi = response.ReportEmvTag.Tsi 'if there is Chip Card
            End If

            If response.ReportEmvTag.Atc Is Nothing = False Then
                result.PaymentEmvTag.Atc = response.ReportEmvTag.Atc 'if there is Chip Card
            End If

            If response.ReportEmvTag.AppLabel Is Nothing = False Then
                result.PaymentEmvTag.AppLabel = response.ReportEmvTag.AppLabel 'if there is Chip Card
            End If

            If response.ReportEmvTag.AppPreferName Is Nothing = False Then
                result.PaymentEmvTag.AppPreferName = response.ReportEmvTag.AppPreferName 'if there is Chip Card
            End If

            If response.ReportEmvTag.Iad Is Nothing = False Then
                result.PaymentEmvTag.Iad = response.ReportEmvTag.Iad 'if there is Chip Card
            End If

            If response.ReportEmvTag.Arc Is Nothing = False Then
                result.PaymentEmvTag.Arc = response.ReportEmvTag.Arc 'if there is Chip Card
            End If

            If response.ReportEmvTag.Cid Is Nothing = False Then
                result.PaymentEmvTag.Cid = response.ReportEmvTag.Cid 'if there is Chip Card
            End If

            If response.ReportEmvTag.Cvm Is Nothing = False Then
                result.PaymentEmvTag.Cvm = response.ReportEmvTag.Cvm 'if the card is Chip Card Credit card
            End If

            If response.ReportEmvTag.Arqc Is Nothing = False Then
                result.PaymentEmvTag.Arqc = response.ReportEmvTag.Arqc 'if there is Chip Card
            End If

        End If
        ' The merchant ID and name are copied when present.
        If response.MultiMerchant Is Nothing = False Then
            If response.MultiMerchant.Id Is Nothing = False Then
                result.MultiMerchant.Id = response.MultiMerchant.Id
            End If
            If response.MultiMerchant.Name Is Nothing = False Then
                result.MultiMerchant.Name = response.MultiMerchant.Name
            End If

        End If
        ' Fleet fields are copied one by one, the same as in the payment overloads.
        If response.FleetCard Is Nothing = False Then
            If response.FleetCard.Odometer Is Nothing = False Then
                result.FleetCard.Odometer = response.FleetCard.Odometer
            End If
            If response.FleetCard.VehicleNumber Is Nothing = False Then
                result.FleetCard.VehicleNumber = response.FleetCard.VehicleNumber
            End If
            If response.FleetCard.JobNumber Is Nothing = False Then
                result.FleetCard.JobNumber = response.FleetCard.JobNumber
            End If
            If response.FleetCard.DriverId Is Nothing = False Then
                result.FleetCard.DriverId = response.FleetCard.DriverId
            End If
            If response.FleetCard.EmployeeNumber Is Nothing = False Then
                result.FleetCard.EmployeeNumber = response.FleetCard.EmployeeNumber
            End If
            If response.FleetCard.LicenseNumber Is Nothing = False Then
                result.FleetCard.LicenseNumber = response.FleetCard.LicenseNumber
            End If
            If response.FleetCard.JobId Is Nothing = False Then
                result.FleetCard.JobId = response.FleetCard.JobId
            End If
            If response.FleetCard.DepartmentNumber Is Nothing = False Then
                result.FleetCard.DepartmentNumber = response.FleetCard.DepartmentNumber
            End If
            If response.FleetCard.CustomerData Is Nothing = False Then
                result.FleetCard.CustomerData = response.FleetCard.CustomerData
            End If
            If response.FleetCard.UserId Is Nothing = False Then
                result.FleetCard.UserId = response.FleetCard.UserId
            End If
            If response.FleetCard.VehicleId Is Nothing = False Then
                result.FleetCard.VehicleId = response.FleetCard.VehicleId
            End If
            If response.FleetCard.FleetPromptCode Is Nothing = False Then
                result.FleetCard.FleetPromptCode = response.FleetCard.FleetPromptCode
            End If

        End If
        ' The result never carries Nothing groups, so callers can read any group's fields without
        ' a check.
        Return result
    End Function
    ''' <summary>
    ''' Only non-Nothing fields are copied. A field the terminal did not send keeps the default from
    ''' posLinkTransactionData instead of becoming Nothing.
    ''' </summary>
    Function GetResponse(ByVal response As Transaction.DoCreditRsp) As posLinkTransactionData
        ' The top-level fields are read without a check. A response the SDK left with Nothing
        ' fields throws into the caller's Catch.
        Dim result As New posLinkTransactionData With {.ResponseCode = response.ResponseCode.ToString,
         .ResponseMessage = response.ResponseMessage.ToString,
         .TransactionTypeResponse = response.TransactionType.ToString}
        ' AuthCode becomes vApprovedNum, and BatchNumber goes into ExtData on the stored
        ' transaction.
        If response.HostInformation Is Nothing = False Then
            If response.HostInformation.HostResponseCode Is Nothing = False Then
                result.HostInformation.HostResponseCode = response.HostInformation.HostResponseCode
            End If
            If response.HostInformation.HostResponseMessage Is Nothing = False Then
                result.HostInformation.HostResponseMessage = response.HostInformation.HostResponseMessage
            End If
            If response.HostInformation.AuthCode Is Nothing = False Then
                result.HostInformation.AuthCode = response.HostInformation.AuthCode
            End If
            If response.HostInformation.HostRefNum Is Nothing = False Then
                result.HostInformation.HostRefNum = response.HostInformation.HostRefNum
            End If
            If response.HostInformation.TraceNumber Is Nothing = False Then
                result.HostInformation.TraceNumber = response.HostInformation.TraceNumber
            End If
            If response.HostInformation.BatchNumber Is Nothing = False Then
                result.HostInformation.BatchNumber = response.HostInformation.BatchNumber
            End If
            If response.HostInformation.TransactionIdentifier Is Nothing = False Then
                result.HostInformation.TransactionIdentifier = response.HostInformation.TransactionIdentifier
            End If
            If response.HostInformation.GatewayTransactionID Is Nothing = False Then
                result.HostInformation.GatewayTransactionID = response.HostInformation.GatewayTransactionID
            End If
            If response.HostInformation.HostDetailedMessage Is Nothing = False Then
                result.HostInformation.HostDetailedMessage = response.HostInformation.HostDetailedMessage
            End If
            If response.HostInformation.TransactionIntegrityClass Is Nothing = False Then
                result.HostInformation.TransactionIntegrityClass = response.HostInformation.TransactionIntegrityClass
            End If

        End If

        ' ApproveAmount drives the approval and partial checks. TipAmount becomes the order tip
        ' when the terminal prompted for it.
        If response.AmountInformation Is Nothing = False Then
            If response.AmountInformation.ApproveAmount Is Nothing = False Then
                result.AmountInformation.ApproveAmount = response.AmountInformation.ApproveAmount
            End If
            If response.AmountInformation.AmountDue Is Nothing = False Then
                result.AmountInformation.AmountDue = response.AmountInformation.AmountDue
            End If
            If response.AmountInformation.TipAmount Is Nothing = False Then
                result.AmountInformation.TipAmount = response.AmountInformation.TipAmount
            End If
            If response.AmountInformation.CashBackAmount Is Nothing = False Then
                result.AmountInformation.CashBackAmount = response.AmountInformation.CashBackAmount
            End If
            If response.AmountInformation.MerchantFee Is Nothing = False Then
                result.AmountInformation.MerchantFee = response.AmountInformation.MerchantFee
            End If
            If response.AmountInformation.TaxAmount Is Nothing = False Then
                result.AmountInformation.TaxAmount = response.AmountInformation.TaxAmount
            End If
            If response.AmountInformation.Balance1 Is Nothing = False Then
                result.AmountInformation.Balance1 = response.AmountInformation.Balance1
            End If
            If response.AmountInformation.Balance2 Is Nothing = False Then
                result.AmountInformation.Balance2 = response.AmountInformation.Balance2
            End If
            If response.AmountInformation.ServiceFee Is Nothing = False Then
                result.AmountInformation.ServiceFee = response.AmountInformation.ServiceFee
            End If
            If response.AmountInformation.TransactionRemainingAmount Is Nothing = False Then
                result.AmountInformation.TransactionRemainingAmount = response.AmountInformation.TransactionRemainingAmount
            End If
        End If
        ' CardType, Account and CardHolder are the fields the payment paths store.
        If response.AccountInformation Is Nothing = False Then
            If response.AccountInformation.Account Is Nothing = False Then
                result.accountInformation.Account = response.AccountInformation.Account
            End If
            If response.AccountInformation.EntryMode Is Nothing = False Then
                result.accountInformation.EntryMode = response.AccountInformation.EntryMode
            End If
            If response.AccountInformation.ExpireDate Is Nothing = False Then
                result.accountInformation.ExpireDate = response.AccountInformation.ExpireDate
            End If
            If response.AccountInformation.EbtType Is Nothing = False Then
                result.accountInformation.EbtType = response.AccountInformation.EbtType
            End If
            If response.AccountInformation.VoucherNumber Is Nothing = False Then
                result.accountInformation.VoucherNumber = response.AccountInformation.VoucherNumber
            End If
            If response.AccountInformation.NewAccountNo Is Nothing = False Then
                result.accountInformation.NewAccountNo = response.AccountInformation.NewAccountNo
            End If
            If response.AccountInformation.CardType Is Nothing = False Then
                result.accountInformation.CardType = response.AccountInformation.CardType
            End If
            If response.AccountInformation.CardHolder Is Nothing = False Then
                result.accountInformation.CardHolder = response.AccountInformation.CardHolder
            End If
            If response.AccountInformation.CvdApprovalCode Is Nothing = False Then
                result.accountInformation.CvdApprovalCode = response.AccountInformation.CvdApprovalCode
            End If
            If response.AccountInformation.CvdMessage Is Nothing = False Then
                result.accountInformation.CvdMessage = response.AccountInformation.CvdMessage
            End If
            If response.AccountInformation.CardPresentIndicator Is Nothing = False Then
                result.accountInformation.CardPresentIndicator = response.AccountInformation.CardPresentIndicator
            End If
            If response.AccountInformation.GiftCardType Is Nothing = False Then
                result.accountInformation.GiftCardType = response.AccountInformation.GiftCardType
            End If
            If response.AccountInformation.DebitAccountType Is Nothing = False Then
                result.accountInformation.DebitAccountType = response.AccountInformation.DebitAccountType
            End If

        End If
        ' RefNum is what a later void or adjust sends back as the original reference.
        If response.TraceInformation Is Nothing = False Then
            If response.TraceInformation.RefNum Is Nothing = False Then
                result.traceInformation.RefNum = response.TraceInformation.RefNum
            End If


            If response.TraceInformation.EcrRefNum Is Nothing = False Then
                result.traceInformation.EcrRefNum = response.TraceInformation.EcrRefNum
            End If
            If response.TraceInformation.TimeStamp Is Nothing = False Then
                result.traceInformation.TimeStamp = response.TraceInformation.TimeStamp
            End If

            If response.TraceInformation.InvoiceNumber Is Nothing = False Then
                result.traceInformation.InvoiceNumber = response.TraceInformation.InvoiceNumber
            End If
        End If
        ' AVS fields exist only in the credit overload.
        If response.AvsInformation Is Nothing = False Then
            If response.AvsInformation.AvsApprovalCode Is Nothing = False Then
                result.AvsInformation.AvsApprovalCode = response.AvsInformation.AvsApprovalCode
            End If
            If response.AvsInformation.AvsMessage Is Nothing = False Then
                result.AvsInformation.AvsMessage = response.AvsInformation.AvsMessage
            End If
            If response.AvsInformation.ZipCode Is Nothing = False Then
                result.AvsInformation.ZipCode = response.AvsInformation.ZipCode
            End If
            If response.AvsInformation.Address1 Is Nothing = False Then
                result.AvsInformation.Address1 = response.AvsInformation.Address1
            End If
            If response.AvsInformation.Address2 Is Nothing = False Then
                result.AvsInformation.Address2 = response.AvsInformation.Address2
            End If

        End If

        ' Commercial fields are copied for credit only. The debit overload has no such group.
        If response.CommercialInformation Is Nothing = False Then

            If response.CommercialInformation.PoNumber Is Nothing = False Then
                result.CommercialInformation.PoNumber = response.CommercialInformation.PoNumber
            End If
            If response.CommercialInformation.CustomerCode Is Nothing = False Then
                result.CommercialInformation.CustomerCode = response.CommercialInformation.CustomerCode
            End If

            If response.CommercialInformation.TaxExempt Is Nothing = False Then
                result.CommercialInformation.TaxExempt = response.CommercialInformation.TaxExempt
            End If
            If response.CommercialInformation.TaxExemptID Is Nothing = False Then
                result.CommercialInformation.TaxExemptID = response.CommercialInformation.TaxExemptID
            End If
            If response.CommercialInformation.MerchantTaxID Is Nothing = False Then
                result.CommercialInformation.MerchantTaxID = response.CommercialInformation.MerchantTaxID
            End If
            If response.CommercialInformation.DestinationZipCode Is Nothing = False Then
                result.CommercialInformation.DestinationZipCode = response.CommercialInformation.DestinationZipCode
            End If
            If response.CommercialInformation.ProductDescription Is Nothing = False Then
                result.CommercialInformation.ProductDescription = response.CommercialInformation.ProductDescription
            End If
        End If
        ' MOTO fields are copied for credit only.
        If response.MotoECommerceInformation Is Nothing = False Then
            If response.MotoECommerceInformation.Mode Is Nothing = False Then
                result.MotoECommerceInformation.Mode = response.MotoECommerceInformation.Mode
            End If
            If response.MotoECommerceInformation.TransactionType Is Nothing = False Then
                result.MotoECommerceInformation.TransactionType = response.MotoECommerceInformation.TransactionType
            End If
            If response.MotoECommerceInformation.SecureType Is Nothing = False Then
                result.MotoECommerceInformation.SecureType = response.MotoECommerceInformation.SecureType
            End If
            If response.MotoECommerceInformation.OrderNumber Is Nothing = False Then
                result.MotoECommerceInformation.OrderNumber = response.MotoECommerceInformation.OrderNumber
            End If
            If response.MotoECommerceInformation.Installments Is Nothing = False Then
                result.MotoECommerceInformation.Installments = response.MotoECommerceInformation.Installments
            End If
            If response.MotoECommerceInformation.CurrentInstallment Is Nothing = False Then
                result.MotoECommerceInformation.CurrentInstallment = response.MotoECommerceInformation.CurrentInstallment
            End If

        End If
        ' VAS fields are copied in both the credit and debit overloads, but not from the detail
        ' report.
        If response.VasInformation Is Nothing = False Then
            If response.VasInformation.VasCode Is Nothing = False Then
                result.VasInformation.VasCode = response.VasInformation.VasCode
            End If
            If response.VasInformation.VasData Is Nothing = False Then
                result.VasInformation.VasData = response.VasInformation.VasData
            End If
            If response.VasInformation.NdefData Is Nothing = False Then
                result.VasInformation.NdefData = response.VasInformation.NdefData
            End If
        End If
        ' These reversal fields match the report and debit copies.
        If response.TorInformation Is Nothing = False Then
            If response.TorInformation.RecordType Is Nothing = False Then
                result.TorInformation.RecordType = response.TorInformation.RecordType
            End If
            If response.TorInformation.ReversalTimeStamp Is Nothing = False Then
                result.TorInformation.ReversalTimeStamp = response.TorInformation.ReversalTimeStamp
            End If
            If response.TorInformation.HostResponseCode Is Nothing = False Then
                result.TorInformation.HostResponseCode = response.TorInformation.HostResponseCode
            End If
            If response.TorInformation.HostResponseMessage Is Nothing = False Then
                result.TorInformation.HostResponseMessage = response.TorInformation.HostResponseMessage
            End If
            If response.TorInformation.HostRefNum Is Nothing = False Then
                result.TorInformation.HostRefNum = response.TorInformation.HostRefNum
            End If
            If response.TorInformation.GatewayTransactionID Is Nothing = False Then
                result.TorInformation.GatewayTransactionID = response.TorInformation.GatewayTransactionID
            End If
            If response.TorInformation.OrigAmount Is Nothing = False Then
                result.TorInformation.OrigAmount = response.TorInformation.OrigAmount
            End If
            If response.TorInformation.MaskedPan Is Nothing = False Then
                result.TorInformation.MaskedPan = response.TorInformation.MaskedPan
            End If
            If response.TorInformation.BatchNo Is Nothing = False Then
                result.TorInformation.BatchNo = response.TorInformation.BatchNo
            End If
            If response.TorInformation.ReversalAuthCode Is Nothing = False Then
                result.TorInformation.ReversalAuthCode = response.TorInformation.ReversalAuthCode
            End If
            ' The original type is assigned without ToString here.
            If response.TorInformation.OrigTransType <> -1 Then
                result.TorInformation.OrigTransType = response.TorInformation.OrigTransType
            End If
            If response.TorInformation.OrigTransDateTime Is Nothing = False Then
                result.TorInformation.OrigTransDateTime = response.TorInformation.OrigTransDateTime
            End If
            If response.TorInformation.OrigTransAuthCode Is Nothing = False Then
                result.TorInformation.OrigTransAuthCode = response.TorInformation.OrigTransAuthCode
            End If

        End If
        ' Table, guest and ticket numbers are copied as returned.
        If response.Restaurant Is Nothing = False Then
            If response.Restaurant.TableNumber Is Nothing = False Then
                result.Restaurant.TableNumber = response.Restaurant.TableNumber
            End If
            If response.Restaurant.GuestNumber Is Nothing = False Then
                result.Restaurant.GuestNumber = response.Restaurant.GuestNumber
            End If
            If response.Restaurant.TicketNumber Is Nothing = False Then
                result.Restaurant.TicketNumber = response.Restaurant.TicketNumber
            End If
        End If

        ' The card BIN fields are copied without conversion here.
        If response.CardInfo Is Nothing = False Then
            If response.CardInfo.CardBin Is Nothing = False Then
                result.CardInfo.CardBin = response.CardInfo.CardBin
            End If
            If response.CardInfo.NewCardBin Is Nothing = False Then
                result.CardInfo.NewCardBin = response.CardInfo.NewCardBin
            End If
            If response.CardInfo.ProgramType Is Nothing = False Then
                result.CardInfo.ProgramType = response.CardInfo.ProgramType
            End If
        End If
        ' This group carries more fields than the report version, including OrigTip, EdcType, the
        ' print lines and SignatureData.
        If response.PaymentTransInfo Is Nothing = False Then

            If response.PaymentTransInfo.DiscountAmount Is Nothing = False Then
                result.PaymentTransInfo.DiscountAmount = response.PaymentTransInfo.DiscountAmount
            End If
            If response.PaymentTransInfo.ChargedAmount Is Nothing = False Then
                result.PaymentTransInfo.ChargedAmount = response.PaymentTransInfo.ChargedAmount
            End If
            If response.PaymentTransInfo.SignatureStatus Is Nothing = False Then
                result.PaymentTransInfo.SignatureStatus = response.PaymentTransInfo.SignatureStatus
            End If
            If response.PaymentTransInfo.Fps Is Nothing = False Then
                result.PaymentTransInfo.Fps = response.PaymentTransInfo.Fps
            End If
            If response.PaymentTransInfo.FpsSignature Is Nothing = False Then
                result.PaymentTransInfo.FpsSignature = response.PaymentTransInfo.FpsSignature
            End If
            If response.PaymentTransInfo.FpsReceipt Is Nothing = False Then
                result.PaymentTransInfo.FpsReceipt = response.PaymentTransInfo.FpsReceipt
            End If
            If response.PaymentTransInfo.Token Is Nothing = False Then
                result.PaymentTransInfo.Token = response.PaymentTransInfo.Token
            End If
            If response.PaymentTransInfo.HRef Is Nothing = False Then
                result.PaymentTransInfo.HRef = response.PaymentTransInfo.HRef
            End If
            If response.PaymentTransInfo.Sn Is Nothing = False Then
                result.PaymentTransInfo.Sn = response.PaymentTransInfo.Sn
            End If
            If response.PaymentTransInfo.SettlementDate Is Nothing = False Then
                result.PaymentTransInfo.SettlementDate = response.PaymentTransInfo.SettlementDate
            End If
            If response.PaymentTransInfo.HostEchoData Is Nothing = False Then
                result.PaymentTransInfo.HostEchoData = response.PaymentTransInfo.HostEchoData
            End If
            If response.PaymentTransInfo.PinStatusNum Is Nothing = False Then
                result.PaymentTransInfo.PinStatusNum = response.PaymentTransInfo.PinStatusNum
            End If
            If response.PaymentTransInfo.ValidationCode Is Nothing = False Then
                result.PaymentTransInfo.ValidationCode = response.PaymentTransInfo.ValidationCode
            End If
            If response.PaymentTransInfo.UserLanguageStatus Is Nothing = False Then
                result.PaymentTransInfo.UserLanguageStatus = response.PaymentTransInfo.UserLanguageStatus
            End If
            If response.PaymentTransInfo.GlobalUid Is Nothing = False Then
                result.PaymentTransInfo.GlobalUid = response.PaymentTransInfo.GlobalUid
            End If
            ' OrigTip, EdcType and the fields that follow have no counterpart in the detail-report
            ' copy.
            If response.PaymentTransInfo.OrigTip Is Nothing = False Then
                result.PaymentTransInfo.OrigTip = response.PaymentTransInfo.OrigTip
            End If
            If response.PaymentTransInfo.EdcType Is Nothing = False Then
                result.PaymentTransInfo.EdcType = response.PaymentTransInfo.EdcType
            End If
            If response.PaymentTransInfo.PrintLine1 Is Nothing = False Then
                result.PaymentTransInfo.PrintLine1 = response.PaymentTransInfo.PrintLine1
            End If
            If response.PaymentTransInfo.PrintLine2 Is Nothing = False Then
                result.PaymentTransInfo.PrintLine2 = response.PaymentTransInfo.PrintLine2
            End If
            If response.PaymentTransInfo.PrintLine3 Is Nothing = False Then
                result.PaymentTransInfo.PrintLine3 = response.PaymentTransInfo.PrintLine3
            End If
            If response.PaymentTransInfo.PrintLine4 Is Nothing = False Then
                result.PaymentTransInfo.PrintLine4 = response.PaymentTransInfo.PrintLine4
            End If
            If response.PaymentTransInfo.PrintLine5 Is Nothing = False Then
                result.PaymentTransInfo.PrintLine5 = response.PaymentTransInfo.PrintLine5
            End If
            If response.PaymentTransInfo.EwicBenefitExpd Is Nothing = False Then
                result.PaymentTransInfo.EwicBenefitExpd = response.PaymentTransInfo.EwicBenefitExpd
            End If
            If response.PaymentTransInfo.EwicBalance Is Nothing = False Then
                result.PaymentTransInfo.EwicBalance = response.PaymentTransInfo.EwicBalance
            End If
            If response.PaymentTransInfo.EwicDetail Is Nothing = False Then
                result.PaymentTransInfo.EwicDetail = response.PaymentTransInfo.EwicDetail
            End If

            If response.PaymentTransInfo.ReverseAmount Is Nothing = False Then
                result.PaymentTransInfo.ReverseAmount = response.PaymentTransInfo.ReverseAmount
            End If
            If response.PaymentTransInfo.ReversalStatus Is Nothing = False Then
                result.PaymentTransInfo.ReversalStatus = response.PaymentTransInfo.ReversalStatus
            End If
            If response.PaymentTransInfo.TokenSerialNum Is Nothing = False Then
                result.PaymentTransInfo.TokenSerialNum = response.PaymentTransInfo.TokenSerialNum
            End If
            ' The sale and the return store this in vSignature. A missing value keeps the default,
            ' and no signature is stored.
            If response.PaymentTransInfo.SignatureData Is Nothing = False Then
                result.PaymentTransInfo.SignatureData = response.PaymentTransInfo.SignatureData
            End If


            If response.PaymentTransInfo.AddlRspDataInfo Is Nothing = False Then
                result.PaymentTransInfo.AddlRspDataInfo = response.PaymentTransInfo.AddlRspDataInfo
            End If
        End If
        ' Only Tc, Aid, Tvr, Iad, Tsi, Arc, Atc, AppLabel and Cvm reach the stored transaction.
        ' The rest reach only the log.
        If response.PaymentEmvTag Is Nothing = False Then

            If response.PaymentEmvTag.Tc Is Nothing = False Then
                result.PaymentEmvTag.Tc = response.PaymentEmvTag.Tc 'if there is Chip Card
            End If

            If response.PaymentEmvTag.Tvr Is Nothing = False Then
                result.PaymentEmvTag.Tvr = response.PaymentEmvTag.Tvr 'if there is Chip Card
            End If

            If response.PaymentEmvTag.Aid Is Nothing = False Then
                result.PaymentEmvTag.Aid = response.PaymentEmvTag.Aid 'if there is Chip Card
            End If

            If response.PaymentEmvTag.Tsi Is Nothing = False Then
                result.PaymentEmvTag.Tsi = response.PaymentEmvTag.Tsi 'if there is Chip Card
            End If

            If response.PaymentEmvTag.Atc Is Nothing = False Then
                result.PaymentEmvTag.Atc = response.PaymentEmvTag.Atc 'if there is Chip Card
            End If

            If response.PaymentEmvTag.AppLabel Is Nothing = False Then
                result.PaymentEmvTag.AppLabel = response.PaymentEmvTag.AppLabel 'if there is Chip Card
            End If

            If response.PaymentEmvTag.AppPreferName Is Nothing = False Then
                result.PaymentEmvTag.AppPreferName = response.PaymentEmvTag.AppPreferName 'if there is Chip Card
            End If

            If response.PaymentEmvTag.Iad Is Nothing = False Then
                result.PaymentEmvTag.Iad = response.PaymentEmvTag.Iad 'if there is Chip Card
            End If

            If response.PaymentEmvTag.Arc Is Nothing = False Then
                result.PaymentEmvTag.Arc = response.PaymentEmvTag.Arc 'if there is Chip Card
            End If

            If response.PaymentEmvTag.Cid Is Nothing = False Then
                result.PaymentEmvTag.Cid = response.PaymentEmvTag.Cid 'if there is Chip Card
            End If

            If response.PaymentEmvTag.Cvm Is Nothing = False Then
                result.PaymentEmvTag.Cvm = response.PaymentEmvTag.Cvm 'if the card is Chip Card Credit card
            End If

            If response.PaymentEmvTag.Arqc Is Nothing = False Then
                result.PaymentEmvTag.Arqc = response.PaymentEmvTag.Arqc 'if there is Chip Card
            End If
            ' Thirteen further tags, from Ac to Auc, are copied that the detail-report overload
            ' does not copy.
            If response.PaymentEmvTag.Ac Is Nothing = False Then
                result.PaymentEmvTag.Ac = response.PaymentEmvTag.Ac 'if there is Chip Card
            End If
            If response.PaymentEmvTag.Aip Is Nothing = False Then
                result.PaymentEmvTag.Aip = response.PaymentEmvTag.Aip 'if there is Chip Card
            End If
            If response.PaymentEmvTag.Avn Is Nothing = False Then
                result.PaymentEmvTag.Avn = response.PaymentEmvTag.Avn 'if there is Chip Card
            End If
            If response.PaymentEmvTag.IssuerAuthData Is Nothing = False Then
                result.PaymentEmvTag.IssuerAuthData = response.PaymentEmvTag.IssuerAuthData 'if there is Chip Card
            End If
            If response.PaymentEmvTag.Cdol2 Is Nothing = False Then
                result.PaymentEmvTag.Cdol2 = response.PaymentEmvTag.Cdol2 'if there is Chip Card
            End If
            If response.PaymentEmvTag.Hred Is Nothing = False Then
                result.PaymentEmvTag.Hred = response.PaymentEmvTag.Hred 'if there is Chip Card
            End If
            If response.PaymentEmvTag.TacDefault Is Nothing = False Then
                result.PaymentEmvTag.TacDefault = response.PaymentEmvTag.TacDefault 'if there is Chip Card
            End If
            If response.PaymentEmvTag.TacDenial Is Nothing = False Then
                result.PaymentEmvTag.TacDenial = response.PaymentEmvTag.TacDenial 'if there is Chip Card
            End If
            If response.PaymentEmvTag.TacOnline Is Nothing = False Then
                result.PaymentEmvTag.TacOnline = response.PaymentEmvTag.TacOnline 'if there is Chip Card
            End If
            If response.PaymentEmvTag.IacDefault Is Nothing = False Then
                result.PaymentEmvTag.IacDefault = response.PaymentEmvTag.IacDefault 'if there is Chip Card
            End If
            If response.PaymentEmvTag.IacDenial Is Nothing = False Then
                result.PaymentEmvTag.IacDenial = response.PaymentEmvTag.IacDenial 'if there is Chip Card
            End If
            If response.PaymentEmvTag.IacOnline Is Nothing = False Then
                result.PaymentEmvTag.IacOnline = response.PaymentEmvTag.IacOnline 'if there is Chip Card
            End If
            If response.PaymentEmvTag.Auc Is Nothing = False Then
                result.PaymentEmvTag.Auc = response.PaymentEmvTag.Auc 'if there is Chip Card
            End If


        End If
        ' The merchant fields are copied when present.
        If response.MultiMerchant Is Nothing = False Then
            If response.MultiMerchant.Id Is Nothing = False Then
                result.MultiMerchant.Id = response.MultiMerchant.Id
            End If
            If response.MultiMerchant.Name Is Nothing = False Then
                result.MultiMerchant.Name = response.MultiMerchant.Name
            End If

        End If
        ' Fleet fields, as in the other overloads.
        If response.FleetCard Is Nothing = False Then
            If response.FleetCard.Odometer Is Nothing = False Then
                result.FleetCard.Odometer = response.FleetCard.Odometer
            End If
            If response.FleetCard.VehicleNumber Is Nothing = False Then
                result.FleetCard.VehicleNumber = response.FleetCard.VehicleNumber
            End If
            If response.FleetCard.JobNumber Is Nothing = False Then
                result.FleetCard.JobNumber = response.FleetCard.JobNumber
            End If
            If response.FleetCard.DriverId Is Nothing = False Then
                result.FleetCard.DriverId = response.FleetCard.DriverId
            End If
            If response.FleetCard.EmployeeNumber Is Nothing = False Then
                result.FleetCard.EmployeeNumber = response.FleetCard.EmployeeNumber
            End If
            If response.FleetCard.LicenseNumber Is Nothing = False Then
                result.FleetCard.LicenseNumber = response.FleetCard.LicenseNumber
            End If
            If response.FleetCard.JobId Is Nothing = False Then
                result.FleetCard.JobId = response.FleetCard.JobId
            End If
            If response.FleetCard.DepartmentNumber Is Nothing = False Then
                result.FleetCard.DepartmentNumber = response.FleetCard.DepartmentNumber
            End If
            If response.FleetCard.CustomerData Is Nothing = False Then
                result.FleetCard.CustomerData = response.FleetCard.CustomerData
            End If
            If response.FleetCard.UserId Is Nothing = False Then
                result.FleetCard.UserId = response.FleetCard.UserId
            End If
            If response.FleetCard.VehicleId Is Nothing = False Then
                result.FleetCard.VehicleId = response.FleetCard.VehicleId
            End If
            If response.FleetCard.FleetPromptCode Is Nothing = False Then
                result.FleetCard.FleetPromptCode = response.FleetCard.FleetPromptCode
            End If

        End If

        ' Every group in the result is non-Nothing, whether or not the response carried it.
        Return result
    End Function
    ''' <summary>
    ''' This mirrors the credit overload, except that a debit response has no AVS, commercial or
    ''' MOTO group to copy.
    ''' </summary>
    Function GetResponse(ByVal response As Transaction.DoDebitRsp) As posLinkTransactionData
        ' The top-level fields are read without a Nothing check, as in the credit overload.
        Dim result As New posLinkTransactionData With {.ResponseCode = response.ResponseCode.ToString,
         .ResponseMessage = response.ResponseMessage.ToString,
         .TransactionTypeResponse = response.TransactionType.ToString}
        ' The host group is copied the same way as for credit.
        If response.HostInformation Is Nothing = False Then
            If response.HostInformation.HostResponseCode Is Nothing = False Then
                result.HostInformation.HostResponseCode = response.HostInformation.HostResponseCode
            End If
            If response.HostInformation.HostResponseMessage Is Nothing = False Then
                result.HostInformation.HostResponseMessage = response.HostInformation.HostResponseMessage
            End If
            If response.HostInformation.AuthCode Is Nothing = False Then
                result.HostInformation.AuthCode = response.HostInformation.AuthCode
            End If
            If response.HostInformation.HostRefNum Is Nothing = False Then
                result.HostInformation.HostRefNum = response.HostInformation.HostRefNum
            End If
            If response.HostInformation.TraceNumber Is Nothing = False Then
                result.HostInformation.TraceNumber = response.HostInformation.TraceNumber
            End If
            If response.HostInformation.BatchNumber Is Nothing = False Then
                result.HostInformation.BatchNumber = response.HostInformation.BatchNumber
            End If
            If response.HostInformation.TransactionIdentifier Is Nothing = False Then
                result.HostInformation.TransactionIdentifier = response.HostInformation.TransactionIdentifier
            End If
            If response.HostInformation.GatewayTransactionID Is Nothing = False Then
                result.HostInformation.GatewayTransactionID = response.HostInformation.GatewayTransactionID
            End If
            If response.HostInformation.HostDetailedMessage Is Nothing = False Then
                result.HostInformation.HostDetailedMessage = response.HostInformation.HostDetailedMessage
            End If
            If response.HostInformation.TransactionIntegrityClass Is Nothing = False Then
                result.HostInformation.TransactionIntegrityClass = response.HostInformation.TransactionIntegrityClass
            End If

        End If

        ' Debit amounts follow the credit rules, as cent strings.
        If response.AmountInformation Is Nothing = False Then
            If response.AmountInformation.ApproveAmount Is Nothing = False Then
                result.AmountInformation.ApproveAmount = response.AmountInformation.ApproveAmount
            End If
            If response.AmountInformation.AmountDue Is Nothing = False Then
                result.AmountInformation.AmountDue = response.AmountInformation.AmountDue
            End If
            If response.AmountInformation.TipAmount Is Nothing = False Then
                result.AmountInformation.TipAmount = response.AmountInformation.TipAmount
            End If
            If response.AmountInformation.CashBackAmount Is Nothing = False Then
                result.AmountInformation.CashBackAmount = response.AmountInformation.CashBackAmount
            End If
            If response.AmountInformation.MerchantFee Is Nothing = False Then
                result.AmountInformation.MerchantFee = response.AmountInformation.MerchantFee
            End If
            If response.AmountInformation.TaxAmount Is Nothing = False Then
                result.AmountInformation.TaxAmount = response.AmountInformation.TaxAmount
            End If
            If response.AmountInformation.Balance1 Is Nothing = False Then
                result.AmountInformation.Balance1 = response.AmountInformation.Balance1
            End If
            If response.AmountInformation.Balance2 Is Nothing = False Then
                result.AmountInformation.Balance2 = response.AmountInformation.Balance2
            End If
            If response.AmountInformation.ServiceFee Is Nothing = False Then
                result.AmountInformation.ServiceFee = response.AmountInformation.ServiceFee
            End If
            If response.AmountInformation.TransactionRemainingAmount Is Nothing = False Then
                result.AmountInformation.TransactionRemainingAmount = response.AmountInformation.TransactionRemainingAmount
            End If
        End If
        ' The debit account fields match the credit copy.
        If response.AccountInformation Is Nothing = False Then
            If response.AccountInformation.Account Is Nothing = False Then
                result.accountInformation.Account = response.AccountInformation.Account
            End If
            If response.AccountInformation.EntryMode Is Nothing = False Then
                result.accountInformation.EntryMode = response.AccountInformation.EntryMode
            End If
            If response.AccountInformation.ExpireDate Is Nothing = False Then
                result.accountInformation.ExpireDate = response.AccountInformation.ExpireDate
            End If
            If response.AccountInformation.EbtType Is Nothing = False Then
                result.accountInformation.EbtType = response.AccountInformation.EbtType
            End If
            If response.AccountInformation.VoucherNumber Is Nothing = False Then
                result.accountInformation.VoucherNumber = response.AccountInformation.VoucherNumber
            End If
            If response.AccountInformation.NewAccountNo Is Nothing = False Then
                result.accountInformation.NewAccountNo = response.AccountInformation.NewAccountNo
            End If
            If response.AccountInformation.CardType Is Nothing = False Then
                result.accountInformation.CardType = response.AccountInformation.CardType
            End If
            If response.AccountInformation.CardHolder Is Nothing = False Then
                result.accountInformation.CardHolder = response.AccountInformation.CardHolder
            End If
            If response.AccountInformation.CvdApprovalCode Is Nothing = False Then
                result.accountInformation.CvdApprovalCode = response.AccountInformation.CvdApprovalCode
            End If

            If response.AccountInformation.CvdMessage Is Nothing = False Then
                result.accountInformation.CvdMessage = response.AccountInformation.CvdMessage
            End If
            If response.AccountInformation.CardPresentIndicator Is Nothing = False Then
                result.accountInformation.CardPresentIndicator = response.AccountInformation.CardPresentIndicator
            End If
            If response.AccountInformation.GiftCardType Is Nothing = False Then
                result.accountInformation.GiftCardType = response.AccountInformation.GiftCardType
            End If
            If response.AccountInformation.DebitAccountType Is Nothing = False Then
                result.accountInformation.DebitAccountType = response.AccountInformation.DebitAccountType
            End If

        End If
        ' The same four trace fields are copied as for credit.
        If response.TraceInformation Is Nothing = False Then
            If response.TraceInformation.RefNum Is Nothing = False Then
                result.traceInformation.RefNum = response.TraceInformation.RefNum
            End If


            If response.TraceInformation.EcrRefNum Is Nothing = False Then
                result.traceInformation.EcrRefNum = response.TraceInformation.EcrRefNum
            End If
            If response.TraceInformation.TimeStamp Is Nothing = False Then
                result.traceInformation.TimeStamp = response.TraceInformation.TimeStamp
            End If

            If response.TraceInformation.InvoiceNumber Is Nothing = False Then
                result.traceInformation.InvoiceNumber = response.TraceInformation.InvoiceNumber
            End If
        End If


        ' VAS is copied for debit too. AVS, commercial and MOTO are not.
        If response.VasInformation Is Nothing = False Then
            If response.VasInformation.VasCode Is Nothing = False Then
                result.VasInformation.VasCode = response.VasInformation.VasCode
            End If
            If response.VasInformation.VasData Is Nothing = False Then
                result.VasInformation.VasData = response.VasInformation.VasData
            End If
            If response.VasInformation.NdefData Is Nothing = False Then
                result.VasInformation.NdefData = response.VasInformation.NdefData
            End If
        End If
        ' These reversal fields match the credit copy.
        If response.TorInformation Is Nothing = False Then
            If response.TorInformation.RecordType Is Nothing = False Then
                result.TorInformation.RecordType = response.TorInformation.RecordType
            End If
            If response.TorInformation.ReversalTimeStamp Is Nothing = False Then
                result.TorInformation.ReversalTimeStamp = response.TorInformation.ReversalTimeStamp
            End If
            If response.TorInformation.HostResponseCode Is Nothing = False Then
                result.TorInformation.HostResponseCode = response.TorInformation.HostResponseCode
            End If
            If response.TorInformation.HostResponseMessage Is Nothing = False Then
                result.TorInformation.HostResponseMessage = response.TorInformation.HostResponseMessage
            End If
            If response.TorInformation.HostRefNum Is Nothing = False Then
                result.TorInformation.HostRefNum = response.TorInformation.HostRefNum
            End If
            If response.TorInformation.GatewayTransactionID Is Nothing = False Then
                result.TorInformation.GatewayTransactionID = response.TorInformation.GatewayTransactionID
            End If
            If response.TorInformation.OrigAmount Is Nothing = False Then
                result.TorInformation.OrigAmount = response.TorInformation.OrigAmount
            End If
            If response.TorInformation.MaskedPan Is Nothing = False Then
                result.TorInformation.MaskedPan = response.TorInformation.MaskedPan
            End If
            If response.TorInformation.BatchNo Is Nothing = False Then
                result.TorInformation.BatchNo = response.TorInformation.BatchNo
            End If
            If response.TorInformation.ReversalAuthCode Is Nothing = False Then
                result.TorInformation.ReversalAuthCode = response.TorInformation.ReversalAuthCode
            End If
            ' The original type is assigned directly, as for credit.
            If response.TorInformation.OrigTransType <> -1 Then
                result.TorInformation.OrigTransType = response.TorInformation.OrigTransType
            End If
            If response.TorInformation.OrigTransDateTime Is Nothing = False Then
                result.TorInformation.OrigTransDateTime = response.TorInformation.OrigTransDateTime
            End If
            If response.TorInformation.OrigTransAuthCode Is Nothing = False Then
                result.TorInformation.OrigTransAuthCode = response.TorInformation.OrigTransAuthCode
            End If

        End If
        ' Table, guest and ticket numbers, as in the credit overload.
        If response.Restaurant Is Nothing = False Then
            If response.Restaurant.TableNumber Is Nothing = False Then
                result.Restaurant.TableNumber = response.Restaurant.TableNumber
            End If
            If response.Restaurant.GuestNumber Is Nothing = False Then
                result.Restaurant.GuestNumber = response.Restaurant.GuestNumber
            End If
            If response.Restaurant.TicketNumber Is Nothing = False Then
                result.Restaurant.TicketNumber = response.Restaurant.TicketNumber
            End If
        End If

        ' Card BIN fields, without conversion.
        If response.CardInfo Is Nothing = False Then
            If response.CardInfo.CardBin Is Nothing = False Then
                result.CardInfo.CardBin = response.CardInfo.CardBin
            End If
            If response.CardInfo.NewCardBin Is Nothing = False Then
                result.CardInfo.NewCardBin = response.CardInfo.NewCardBin
            End If
            If response.CardInfo.ProgramType Is Nothing = False Then
                result.CardInfo.ProgramType = response.CardInfo.ProgramType
            End If
        End If
        ' Debit fills the same extended payment fields as credit.
        If response.PaymentTransInfo Is Nothing = False Then

            If response.PaymentTransInfo.DiscountAmount Is Nothing = False Then
                result.PaymentTransInfo.DiscountAmount = response.PaymentTransInfo.DiscountAmount
            End If
            If response.PaymentTransInfo.ChargedAmount Is Nothing = False Then
                result.PaymentTransInfo.ChargedAmount = response.PaymentTransInfo.ChargedAmount
            End If
            If response.PaymentTransInfo.SignatureStatus Is Nothing = False Then
                result.PaymentTransInfo.SignatureStatus = response.PaymentTransInfo.SignatureStatus
            End If
            If response.PaymentTransInfo.Fps Is Nothing = False Then
                result.PaymentTransInfo.Fps = response.PaymentTransInfo.Fps
            End If
            If response.PaymentTransInfo.FpsSignature Is Nothing = False Then
                result.PaymentTransInfo.FpsSignature = response.PaymentTransInfo.FpsSignature
            End If
            If response.PaymentTransInfo.FpsReceipt Is Nothing = False Then
                result.PaymentTransInfo.FpsReceipt = response.PaymentTransInfo.FpsReceipt
            End If
            If response.PaymentTransInfo.Token Is Nothing = False Then
                result.PaymentTransInfo.Token = response.PaymentTransInfo.Token
            End If
            If response.PaymentTransInfo.HRef Is Nothing = False Then
                result.PaymentTransInfo.HRef = response.PaymentTransInfo.HRef
            End If
            If response.PaymentTransInfo.Sn Is Nothing = False Then
                result.PaymentTransInfo.Sn = response.PaymentTransInfo.Sn
            End If
            If response.PaymentTransInfo.SettlementDate Is Nothing = False Then
                result.PaymentTransInfo.SettlementDate = response.PaymentTransInfo.SettlementDate
            End If
            If response.PaymentTransInfo.HostEchoData Is Nothing = False Then
                result.PaymentTransInfo.HostEchoData = response.PaymentTransInfo.HostEchoData
            End If
            If response.PaymentTransInfo.PinStatusNum Is Nothing = False Then
                result.PaymentTransInfo.PinStatusNum = response.PaymentTransInfo.PinStatusNum
            End If
            If response.PaymentTransInfo.ValidationCode Is Nothing = False Then
                result.PaymentTransInfo.ValidationCode = response.PaymentTransInfo.ValidationCode
            End If
            If response.PaymentTransInfo.UserLanguageStatus Is Nothing = False Then
                result.PaymentTransInfo.UserLanguageStatus = response.PaymentTransInfo.UserLanguageStatus
            End If
            If response.PaymentTransInfo.GlobalUid Is Nothing = False Then
                result.PaymentTransInfo.GlobalUid = response.PaymentTransInfo.GlobalUid
            End If
            ' OrigTip, EdcType and the following fields are copied as for credit.
            If response.PaymentTransInfo.OrigTip Is Nothing = False Then
                result.PaymentTransInfo.OrigTip = response.PaymentTransInfo.OrigTip
            End If
            If response.PaymentTransInfo.EdcType Is Nothing = False Then
                result.PaymentTransInfo.EdcType = response.PaymentTransInfo.EdcType
            End If
            If response.PaymentTransInfo.PrintLine1 Is Nothing = False Then
                result.PaymentTransInfo.PrintLine1 = response.PaymentTransInfo.PrintLine1
            End If
            If response.PaymentTransInfo.PrintLine2 Is Nothing = False Then
                result.PaymentTransInfo.PrintLine2 = response.PaymentTransInfo.PrintLine2
            End If
            If response.PaymentTransInfo.PrintLine3 Is Nothing = False Then
                result.PaymentTransInfo.PrintLine3 = response.PaymentTransInfo.PrintLine3
            End If
            If response.PaymentTransInfo.PrintLine4 Is Nothing = False Then
                result.PaymentTransInfo.PrintLine4 = response.PaymentTransInfo.PrintLine4
            End If
            If response.PaymentTransInfo.PrintLine5 Is Nothing = False Then
                result.PaymentTransInfo.PrintLine5 = response.PaymentTransInfo.PrintLine5
            End If
            If response.PaymentTransInfo.EwicBenefitExpd Is Nothing = False Then
                result.PaymentTransInfo.EwicBenefitExpd = response.PaymentTransInfo.EwicBenefitExpd
            End If
            If response.PaymentTransInfo.EwicBalance Is Nothing = False Then
                result.PaymentTransInfo.EwicBalance = response.PaymentTransInfo.EwicBalance
            End If
            If response.PaymentTransInfo.EwicDetail Is Nothing = False Then
                result.PaymentTransInfo.EwicDetail = response.PaymentTransInfo.EwicDetail
            End If

            If response.PaymentTransInfo.ReverseAmount Is Nothing = False Then
                result.PaymentTransInfo.ReverseAmount = response.PaymentTransInfo.ReverseAmount
            End If
            If response.PaymentTransInfo.ReversalStatus Is Nothing = False Then
                result.PaymentTransInfo.ReversalStatus = response.PaymentTransInfo.ReversalStatus
            End If
            If response.PaymentTransInfo.TokenSerialNum Is Nothing = False Then
                result.PaymentTransInfo.TokenSerialNum = response.PaymentTransInfo.TokenSerialNum
            End If
            ' The debit signature data is copied, although only credit requests ask for capture.
            If response.PaymentTransInfo.SignatureData Is Nothing = False Then
                result.PaymentTransInfo.SignatureData = response.PaymentTransInfo.SignatureData
            End If


            If response.PaymentTransInfo.AddlRspDataInfo Is Nothing = False Then
                result.PaymentTransInfo.AddlRspDataInfo = response.PaymentTransInfo.AddlRspDataInfo
            End If
        End If
        ' The same 25 tags are copied as in the credit overload.
        If response.PaymentEmvTag Is Nothing = False Then

            If response.PaymentEmvTag.Tc Is Nothing = False Then
                result.PaymentEmvTag.Tc = response.PaymentEmvTag.Tc 'if there is Chip Card
            End If

            If response.PaymentEmvTag.Tvr Is Nothing = False Then
                result.PaymentEmvTag.Tvr = response.PaymentEmvTag.Tvr 'if there is Chip Card
            End If

            If response.PaymentEmvTag.Aid Is Nothing = False Then
                result.PaymentEmvTag.Aid = response.PaymentEmvTag.Aid 'if there is Chip Card
            End If

            If response.PaymentEmvTag.Tsi Is Nothing = False Then
                result.PaymentEmvTag.Tsi = response.PaymentEmvTag.Tsi 'if there is Chip Card
            End If

            If response.PaymentEmvTag.Atc Is Nothing = False Then
                result.PaymentEmvTag.Atc = response.PaymentEmvTag.Atc 'if there is Chip Card
            End If

            If response.PaymentEmvTag.AppLabel Is Nothing = False Then
                result.PaymentEmvTag.AppLabel = response.PaymentEmvTag.AppLabel 'if there is Chip Card
            End If

            If response.PaymentEmvTag.AppPreferName Is Nothing = False Then
                result.PaymentEmvTag.AppPreferName = response.PaymentEmvTag.AppPreferName 'if there is Chip Card
            End If

            If response.PaymentEmvTag.Iad Is Nothing = False Then
                result.PaymentEmvTag.Iad = response.PaymentEmvTag.Iad 'if there is Chip Card
            End If

            If response.PaymentEmvTag.Arc Is Nothing = False Then
                result.PaymentEmvTag.Arc = response.PaymentEmvTag.Arc 'if there is Chip Card
            End If

            If response.PaymentEmvTag.Cid Is Nothing = False Then
                result.PaymentEmvTag.Cid = response.PaymentEmvTag.Cid 'if there is Chip Card
            End If

            If response.PaymentEmvTag.Cvm Is Nothing = False Then
                result.PaymentEmvTag.Cvm = response.PaymentEmvTag.Cvm 'if the card is Chip Card Credit card
            End If

            If response.PaymentEmvTag.Arqc Is Nothing = False Then
                result.PaymentEmvTag.Arqc = response.PaymentEmvTag.Arqc 'if there is Chip Card
            End If
            ' These are the extra 13 tags, from Ac to Auc.
            If response.PaymentEmvTag.Ac Is Nothing = False Then
                result.PaymentEmvTag.Ac = response.PaymentEmvTag.Ac 'if there is Chip Card
            End If
            If response.PaymentEmvTag.Aip Is Nothing = False Then
                result.PaymentEmvTag.Aip = response.PaymentEmvTag.Aip 'if there is Chip Card
            End If
            If response.PaymentEmvTag.Avn Is Nothing = False Then
                result.PaymentEmvTag.Avn = response.PaymentEmvTag.Avn 'if there is Chip Card
            End If
            If response.PaymentEmvTag.IssuerAuthData Is Nothing = False Then
                result.PaymentEmvTag.IssuerAuthData = response.PaymentEmvTag.IssuerAuthData 'if there is Chip Card
            End If
            If response.PaymentEmvTag.Cdol2 Is Nothing = False Then
                result.PaymentEmvTag.Cdol2 = response.PaymentEmvTag.Cdol2 'if there is Chip Card
            End If
            If response.PaymentEmvTag.Hred Is Nothing = False Then
                result.PaymentEmvTag.Hred = response.PaymentEmvTag.Hred 'if there is Chip Card
            End If
            If response.PaymentEmvTag.TacDefault Is Nothing = False Then
                result.PaymentEmvTag.TacDefault = response.PaymentEmvTag.TacDefault 'if there is Chip Card
            End If
            If response.PaymentEmvTag.TacDenial Is Nothing = False Then
                result.PaymentEmvTag.TacDenial = response.PaymentEmvTag.TacDenial 'if there is Chip Card
            End If
            If response.PaymentEmvTag.TacOnline Is Nothing = False Then
                result.PaymentEmvTag.TacOnline = response.PaymentEmvTag.TacOnline 'if there is Chip Card
            End If
            If response.PaymentEmvTag.IacDefault Is Nothing = False Then
                result.PaymentEmvTag.IacDefault = response.PaymentEmvTag.IacDefault 'if there is Chip Card
            End If
            If response.PaymentEmvTag.IacDenial Is Nothing = False Then
                result.PaymentEmvTag.IacDenial = response.PaymentEmvTag.IacDenial 'if there is Chip Card
            End If
            If response.PaymentEmvTag.IacOnline Is Nothing = False Then
                result.PaymentEmvTag.IacOnline = response.PaymentEmvTag.IacOnline 'if there is Chip Card
            End If
            If response.PaymentEmvTag.Auc Is Nothing = False Then
                result.PaymentEmvTag.Auc = response.PaymentEmvTag.Auc 'if there is Chip Card
            End If


        End If
        ' The merchant fields are copied when present.
        If response.MultiMerchant Is Nothing = False Then
            If response.MultiMerchant.Id Is Nothing = False Then
                result.MultiMerchant.Id = response.MultiMerchant.Id
            End If
            If response.MultiMerchant.Name Is Nothing = False Then
                result.MultiMerchant.Name = response.MultiMerchant.Name
            End If

        End If
        ' Fleet fields, as in the credit overload.
        If response.FleetCard Is Nothing = False Then
            If response.FleetCard.Odometer Is Nothing = False Then
                result.FleetCard.Odometer = response.FleetCard.Odometer
            End If
            If response.FleetCard.VehicleNumber Is Nothing = False Then
                result.FleetCard.VehicleNumber = response.FleetCard.VehicleNumber
            End If
            If response.FleetCard.JobNumber Is Nothing = False Then
                result.FleetCard.JobNumber = response.FleetCard.JobNumber
            End If
            If response.FleetCard.DriverId Is Nothing = False Then
                result.FleetCard.DriverId = response.FleetCard.DriverId
            End If
            If response.FleetCard.EmployeeNumber Is Nothing = False Then
                result.FleetCard.EmployeeNumber = response.FleetCard.EmployeeNumber
            End If
            If response.FleetCard.LicenseNumber Is Nothing = False Then
                result.FleetCard.LicenseNumber = response.FleetCard.LicenseNumber
            End If
            If response.FleetCard.JobId Is Nothing = False Then
                result.FleetCard.JobId = response.FleetCard.JobId
            End If
            If response.FleetCard.DepartmentNumber Is Nothing = False Then
                result.FleetCard.DepartmentNumber = response.FleetCard.DepartmentNumber
            End If
            If response.FleetCard.CustomerData Is Nothing = False Then
                result.FleetCard.CustomerData = response.FleetCard.CustomerData
            End If
            If response.FleetCard.UserId Is Nothing = False Then
                result.FleetCard.UserId = response.FleetCard.UserId
            End If
            If response.FleetCard.VehicleId Is Nothing = False Then
                result.FleetCard.VehicleId = response.FleetCard.VehicleId
            End If
            If response.FleetCard.FleetPromptCode Is Nothing = False Then
                result.FleetCard.FleetPromptCode = response.FleetCard.FleetPromptCode
            End If

        End If

        ' The result has every group set, ready for the payment paths to read.
        Return result
    End Function

    ''' <summary>
    ''' Maps the terminal's card type number to a POS card name. Codes 1 to 4 are named. Any other
    ''' value, including 0 from an empty or non-numeric CardType, becomes "OtherCreditCard".
    ''' </summary>
    Function getPoslinkCardType(ByVal initIndex As Integer) As String
        ' The result starts empty, but every code takes a branch, so the function never returns
        ' "".
        Dim returnStr As String = ""
        ' The order of the cases does not matter, since each code appears once.
        Select Case initIndex
            Case 1
                returnStr = "Visa"
            Case 2
                returnStr = "MasterCard"
            Case 4
                returnStr = "Discover"
            Case 3
                returnStr = "Amex"
            Case Else
                ' Code 0 from Val("") falls here as well, so a missing card type is stored as
                ' "OtherCreditCard".
                returnStr = "OtherCreditCard"
        End Select
        ' Callers pass Val of a text code, which converts implicitly to Integer.
        Return returnStr
    End Function

    ''' <summary>
    ''' Sends a credit or debit return for the order, or recovers an earlier one. It returns True
    ''' only when an approved return (or a recovered one) is recorded. On True,
    ''' initOrder.vOrderCreditCardTran holds the new transaction when a new return was approved. On
    ''' False, vOrderCreditCardTran is cleared and the reason is appended to vErrorMsg.
    ''' </summary>
    Function posLinkCreditReturn(ByRef initOrder As order, ByVal initUserID As String, ByVal initTotalAmount As Double, Optional ByVal initUniqueTranSID As String = "", Optional ByVal initServerID As String = "",
                                Optional ByVal initCreditCardTran As creditCardTran = Nothing, Optional ByVal initTenderType As Integer = 0, Optional ByVal initTotalTip As Double = 0, Optional ByVal initTerminalInfo As terminalInfo = Nothing,
                                 Optional ByVal initAddOrderLog As addOrderLogPoslink = Nothing) As Boolean
        ' The guard reads the serial from rstTerminalInfo but runs the match on initTerminalInfo.
        ' Because AndAlso short-circuits, the match is tried only when that serial is empty.
        ' Returning here skips both log lines and leaves vErrorMsg and vOrderCreditCardTran
        ' exactly as the caller left them, because both are cleared only further down.
        If rstTerminalInfo.vPosLinkDeviceSn = "" AndAlso isMatchPaxDeviceSN("CreditReturn", initTerminalInfo) = False Then
            Return False
        End If
        ' This is the text that reaches vErrorMsg on failure. errString, declared below, carries
        ' the longer text, such as the serialized response, and goes only to the end log line.
        Dim errFinalDisplayStr As String = ""
        ' This stays False on every path except a fresh approval or a matched recovery. The final
        ' step then clears the transaction from the order.
        Dim doneTransferSuccess As Boolean = False
        Dim orderCopyStr = initOrder
        ' This is filled ByRef by posLinkGetDetailReportAndCloseOrder when the report call fails
        ' or throws. Only the try-count check below reads it.
        Dim isConnectionError As Boolean = False
        ' On the recovery-error path this holds the text, while errFinalDisplayStr stays empty.
        ' vErrorMsg then gains only a line break here, on top of what the recovery itself
        ' appended.
        Dim errString As String = ""
        ' This is cleared first so a failed call never leaves an earlier transaction attached to
        ' the order.
        initOrder.vOrderCreditCardTran = Nothing
        ' Nothing in this function raises this count. Of the code shown, only posLinkCreditSale
        ' raises it, after an approval. A return therefore looks up the report first only when the
        ' order's count was raised before this call.
        Dim tryCount As Double = initOrder.getCreditCardProcessingTryCount()
        ' A try count above zero means an earlier attempt on this order reached the terminal. The
        ' terminal's report is checked before anything is sent again.
        If tryCount > 0 Then
            ' An empty reference makes the report search by the ECR reference built from the
            ' invoice. An empty account skips the account check. The False for initIsShowMsg and
            ' the ByRef isConnectionError let this function see whether the report could be read
            ' at all. On success, the recovered transaction is attached to initOrder by the
            ' recovery itself, with tender type 0.
            Dim resultGetDetail As Boolean = posLinkGetDetailReportAndCloseOrder(initOrder, initUserID,
                                                                                 "",
                                                                                 "",
                                                                                 Nothing,
                                                                                 0, "", posLinkTranTypeReturn, initTerminalInfo, False,
                                                                                 isConnectionError, initAddOrderLog)
            ' On a match, execution jumps past the vErrorMsg reset below, so text from earlier
            ' steps on the order survives. The end log then records Done:True.
            If resultGetDetail = True Then
                errFinalDisplayStr = errFinalDisplayStr & "Get Detail Report and Close Order=Matched"
                doneTransferSuccess = True
                GoTo done
            Else
                ' If the report could not be read, the outcome of the earlier attempt is unknown,
                ' so no new return is sent. Sending one could refund the card twice.
                If isConnectionError = True Then
                    ' The report call already appended its own reason to vErrorMsg. This text goes
                    ' only into the end log line.
                    errString = errString & "Get Detail Report and Close Order= Error "
                    GoTo done
                End If
            End If
        End If
        ' A recovery that read the report but rejected the record (wrong amount, time or serial)
        ' appended its reason to vErrorMsg. That text is wiped here before a new return is sent.
        initOrder.vErrorMsg = ""
        Try
            ' The placeholder is read only when initUniqueTranSID is not empty, to copy the card
            ' type and masked number from the original transaction.
            If initCreditCardTran Is Nothing = True Then initCreditCardTran = New creditCardTran
            ' A comm type other than the four accepted values gives Nothing here. The start log
            ' line below is still written before the DoCredit or DoDebit call throws into the
            ' Catch.
            Dim _Terminal As Terminal = getPosLinkTerminal(initTerminalInfo)
            Dim amountInfo As New Util.AmountReq
            Dim accountInfo As New Util.AccountReq
            Dim checkInfo As New Util.CheckReq
            Dim traceInfo As New Util.TraceReq
            Dim avsInfo As New Util.AvsReq
            Dim cashierInfo As New Util.CashierReq
            Dim commercialInfo As New Util.CommercialReq
            Dim motoECommerce As New Util.MotoECommerceReq
            Dim restaurant As New Util.Restaurant
            Dim hostGateway As New Util.HostGateway
            Dim transactionBehavior As New Util.TransactionBehavior
            Dim original As New Util.Original
            Dim multiMerchant As New Util.MultiMerchant
            Dim fleetCard As New Util.FleetCard
            ' The same formatted name is used for vOperatorName and vTransactionReference, and
            ' again, trimmed by getPosLinkClerkID, as the clerk ID.
            Dim employeeName As String = takeOrderFunction.getEmployeeName(initUserID, nameAction.firstAndInitalLastName)
            ' The return amount leaves out the tip. With vTotal 30.00 and vTip 4.00, the terminal
            ' gets "2600".
            amountInfo.TransactionAmount = getPosLinkAmount(initOrder.vTotal - initOrder.vTip)
            ' getPosLinkClerkID removes spaces and keeps at most four characters, so the terminal
            ' sees the first four letters of the employee name.
            cashierInfo.ClerkID = getPosLinkClerkID(takeOrderFunction.getEmployeeName(initUserID, nameAction.firstAndInitalLastName))


            ' InvoiceNumber is always reformatted. EcrRefNum follows the terminal setting, and
            ' that matches how the detail report decodes it when this return has to be recovered.
            traceInfo.InvoiceNumber = getValidECRRefNum(initOrder.vInvoiceNo, initTerminalInfo, True)
            ' An empty initUniqueTranSID sends an empty original reference, and the terminal
            ' handles the return as unlinked. In that case the card details for the new
            ' transaction come from the response, below.
            traceInfo.OrigRefNum = initUniqueTranSID
            ' This value must decode back to vInvoiceNo through getValidInvoiceNoFromECRRefNum
            ' with the same terminal setting. Otherwise a later recovery by report rejects the
            ' record with "Not Match Invoice No".
            traceInfo.EcrRefNum = getValidECRRefNum(initOrder.vInvoiceNo, initTerminalInfo, False)

            ' The same flag is set on every sale and return request in this module.
            transactionBehavior.StatusReportFlag = 1
            ' Asks the terminal to accept a request that repeats an earlier one, instead of
            ' refusing it as a duplicate.
            If initTerminalInfo.vPosLinkOverideDuplicatedTran = True Then accountInfo.DupOverrideFlag = "T"
            ' Signature capture is requested only for credit, and never for Delivery orders.
            If initTerminalInfo.vPosLinkIsUseSignature And initTenderType = 0 And initOrder.vOrderType <> "Delivery" Then
                ' Capture and acquire are both set, so the response may carry SignatureStatus and
                ' SignatureData, which are stored on the new transaction below.
                transactionBehavior.SignatureCaptureFlag = 1
                transactionBehavior.SignatureAcquireFlag = 1
            End If
            ' This is logged before the request is sent, so the log shows a started payment even
            ' if the call never returns.
            initAddOrderLog(initUserID, "procssingPayment=T:" & initTerminalInfo.vTerminalNo, initOrder.vOrderID, "Return:OrderInvoice#" & initOrder.vInvoiceNo & "/Total:" & initOrder.vTotal, True, initTerminalInfo.vTerminalNo)
            ' When initTenderType is neither 0 nor 1, no request is sent, and the checks below see
            ' only this freshly created result and an empty response.
            Dim result As ExecutionResult = New ExecutionResult()
            ' This keeps the empty defaults of posLinkTransactionData until a successful SDK call
            ' replaces it. The failure message and the serialized log text therefore print blanks
            ' instead of throwing.
            Dim posLinkTransactionR As New posLinkTransactionData

            ' Tender type 0 is credit and 1 is debit. The void and add-tip functions select
            ' instead by defineVariable.paymentTenderType on the stored transaction.
            If initTenderType = 0 Then 'if CreditCard
                Dim creditReq = buildCreditRequest(amountInfo, accountInfo, checkInfo, traceInfo, avsInfo, cashierInfo, commercialInfo, motoECommerce, restaurant, hostGateway, transactionBehavior, original, multiMerchant, fleetCard, TransType.RETURN)
                Dim creditRsp = New Transaction.DoCreditRsp()
                result = _Terminal.Transaction.DoCredit(creditReq, creditRsp)
                If result.GetErrorCode() = ExecutionResult.Code.SUCCESS Then
                    posLinkTransactionR = GetResponse(creditRsp)
                End If

            ElseIf initTenderType = 1 Then
                Dim debitReq = buildDebitRequest(amountInfo, accountInfo, checkInfo, traceInfo, avsInfo, cashierInfo, commercialInfo, motoECommerce, restaurant, hostGateway, transactionBehavior, original,
                                                 multiMerchant, fleetCard, TransType.RETURN)
                Dim debitR = New Transaction.DoDebitRsp()
                result = _Terminal.Transaction.DoDebit(debitReq, debitR)
                If result.GetErrorCode() = ExecutionResult.Code.SUCCESS Then
                    posLinkTransactionR = GetResponse(debitR)
                End If
            End If
            ' An SDK-level failure (timeout, connect, LRC and similar) ends here. The response
            ' fields are still empty, so the message shows only the SDK result.
            If result.GetErrorCode() <> ExecutionResult.Code.SUCCESS Then
                ' The SDK result is the only meaningful part here. The response lines of the
                ' message print blank because posLinkTransactionR was never filled.
                errString = getTransactionResultMessage(result, posLinkTransactionR)
                errFinalDisplayStr = errFinalDisplayStr & errString
                GoTo done
            End If
            ' A return counts as approved only on code "000000" with a positive approved amount.
            If result.GetErrorCode() = ExecutionResult.Code.SUCCESS And posLinkTransactionR.ResponseCode = "000000" And Val(posLinkTransactionR.AmountInformation.ApproveAmount) > 0 Then
                ' This is built only for an approval with code "000000" and a positive approved
                ' amount. A recovery by report builds its own transaction instead.
                Dim newCardTran As New creditCardTran
                With newCardTran
                    ' Each approved return gets a new "c"-prefixed ID from buildNewID. It is not
                    ' reused from the original transaction, even when initUniqueTranSID names one.
                    .vID = buildNewID("c", "")
                    .vTerminalNo = initTerminalInfo.vTerminalNo
                    ' A return with no order ID is stored under invoice 0 and order ID "Return".
                    If initOrder.vOrderID <> "" Then
                        ' The invoice and order ID tie the return to the order, so a later
                        ' recovery can compare them with the report's ECR reference.
                        .vOrderInvoiceNo = initOrder.vInvoiceNo
                        .vOrderID = initOrder.vOrderID
                    Else
                        .vOrderInvoiceNo = 0
                        .vOrderID = "Return"
                    End If
                    .vCreditSeq = 0
                    .vTransactionTime = Date.Now
                    ' Without an original reference, the card type and masked number come from the
                    ' response. With one, they are copied from the original transaction.
                    If initUniqueTranSID = "" Then
                        ' Val reads the terminal's card type code. "2" gives "MasterCard", and an
                        ' empty or unknown code gives "OtherCreditCard".
                        .vAccountCardType = getPoslinkCardType(Val(posLinkTransactionR.accountInformation.CardType))
                        ' The stored number is twelve asterisks followed by what getMaskCreditCard
                        ' returns for the account the terminal sent.
                        .vMaskAccount = strDup(12, "*") & takeOrderFunction.getMaskCreditCard(posLinkTransactionR.accountInformation.Account)
                    Else
                        .vAccountCardType = initCreditCardTran.vAccountCardType
                        .vMaskAccount = initCreditCardTran.vMaskAccount
                    End If
                    ' vApprovedNum is the value posLinkCreditCardAddTip later compares with the
                    ' auth code an adjust returns.
                    .vApprovedNum = posLinkTransactionR.HostInformation.AuthCode
                    .vBillName = posLinkTransactionR.accountInformation.CardHolder.Trim
                    ' This reference is what posLinkCreditVoid and posLinkCreditCardAddTip send as
                    ' OrigRefNum, so it must stay with the stored transaction.
                    .vUniqueTranSID = posLinkTransactionR.traceInformation.RefNum
                    ' The type is always tranTypeCreditReturn here, whatever type the terminal
                    ' reports back. Only the recovery path lets the report's type override it.
                    .vTransactionType = tranTypeCreditReturn
                    ' The terminal reports cents, so "2600" is stored as 26.00.
                    .vAmountTotal = Val(posLinkTransactionR.AmountInformation.ApproveAmount) / 100
                    ' A tip on a return reads as 0 when the terminal sends none, because Val("")
                    ' is 0.
                    .vAmountTip = Val(posLinkTransactionR.AmountInformation.TipAmount) / 100
                    .vOperatorName = employeeName
                    .vTransactionReference = employeeName
                    ' The host message is stored for display. The host code goes into vHostCode
                    ' two fields below.
                    .vResultMessage = posLinkTransactionR.HostInformation.HostResponseMessage
                    .vServerID = initServerID
                    .vTenderType = initTenderType
                    .vResultCode = posLinkTransactionR.ResponseCode
                    .vHostCode = posLinkTransactionR.HostInformation.HostResponseCode

                    ' These EMV fields keep the defaults from posLinkTransactionData when the
                    ' response had no PaymentEmvTag group.
                    .vTC = posLinkTransactionR.PaymentEmvTag.Tc
                    .vAID = posLinkTransactionR.PaymentEmvTag.Aid

                    .vTVR = posLinkTransactionR.PaymentEmvTag.Tvr

                    .vIAD = posLinkTransactionR.PaymentEmvTag.Iad

                    .vTSI = posLinkTransactionR.PaymentEmvTag.Tsi

                    .vARC = posLinkTransactionR.PaymentEmvTag.Arc
                    .vATC = posLinkTransactionR.PaymentEmvTag.Atc
                    .vAPPLAB = posLinkTransactionR.PaymentEmvTag.AppLabel

                    ' An empty Cvm reads as 0 and is stored as "Fail CVM Procesing". It is not
                    ' left blank.
                    .vCardHolderVerificationMethod = getPosLinkTerminalCVMName(posLinkTransactionR.PaymentEmvTag.Cvm)
                    ' newPosLinkxmlTran is a scratch fragment that holds only the BatchNum tag. It
                    ' is then nested under ExtData in vXmlTran.
                    Dim newPosLinkxmlTran As String = ""
                    'ExtData
                    '<BatchNum>000017</BatchNum>
                    '</ExtData>

                    updateAndAddFieldForXml(newPosLinkxmlTran, "BatchNum", posLinkTransactionR.HostInformation.BatchNumber, True)
                    ' The batch number is kept in ExtData inside vXmlTran, where
                    ' posLinkCreditCardAddTip reads "BatchNum" for its mismatch message.
                    updateAndAddFieldForXml(.vXmlTran, "ExtData", newPosLinkxmlTran, True)
                    ' This copies the multiGiftCardTranID tag from the order's vXmlNote onto the
                    ' transaction, so the card payment carries the same tag the order has.
                    updateAndAddFieldForXml(.vXmlTran, "multiGiftCardTranID", getSingleTagXml(initOrder.vXmlNote, "multiGiftCardTranID"), True)
                    ' The 1 is never written to vXmlTran. Only the value 3 is stored, so a
                    ' transaction without a signatureType tag implies type 1.
                    Dim signatureType As Integer = 1 '1=image,2=dots data, 3 for both
                    ' A signature is stored when the terminal reports status 1 or returns
                    ' signature data, except for Delivery orders.
                    If ((CInt(Val(posLinkTransactionR.PaymentTransInfo.SignatureStatus)) = 1 Or posLinkTransactionR.PaymentTransInfo.SignatureData <> "")) And initOrder.vOrderType <> "Delivery" Then
                        ' With status 1 but no SignatureData, no image is stored. Only the
                        ' show-signature setting below can still mark the type.
                        If posLinkTransactionR.PaymentTransInfo.SignatureData <> "" Then
                            .vSignature = posLinkTransactionR.PaymentTransInfo.SignatureData
                            ' Only terminals whose serial is exactly 10 characters are marked with
                            ' signature type 3.
                            If posLinkTransactionR.PaymentTransInfo.Sn.Length = 10 Then
                                ' The tag is written whenever the serial length matches, and the
                                ' show-signature step below may write the same value again.
                                signatureType = 3
                                updateAndAddFieldForXml(.vXmlTran, "signatureType", signatureType, True)
                            End If

                        End If
                        ' This path can mark signature type 3 even when SignatureData was empty
                        ' and only SignatureStatus was 1.
                        If initTerminalInfo.vPosLinkIsShowSignature = True Then
                            If posLinkTransactionR.PaymentTransInfo.Sn.Length = 10 Then
                                signatureType = 3
                                updateAndAddFieldForXml(.vXmlTran, "signatureType", signatureType, True)
                            End If

                        End If
                    End If
                    ' Approved and printable are set together for a fresh return. A recovered
                    ' return gets the same two flags inside posLinkGetDetailReportAndCloseOrder.
                    .vIsApproved = True
                    .vIsPrintReceipt = True
                End With
                doneTransferSuccess = True
                ' This is the only place the new return is attached to the order. Every other path
                ' leaves vOrderCreditCardTran as Nothing or as the recovery set it.
                initOrder.vOrderCreditCardTran = newCardTran
            ElseIf result.GetErrorCode() = ExecutionResult.Code.SUCCESS And posLinkTransactionR.ResponseCode = "100011" Then

                ' On this response code, the result is taken from the detail report instead. It is
                ' looked up by the returned reference number and checked against the returned
                ' account.
                If posLinkGetDetailReportAndCloseOrder(orderCopyStr, initUserID,
                                                           posLinkTransactionR.traceInformation.RefNum, "",
                                                           Nothing,
                                                           0, posLinkTransactionR.accountInformation.Account, posLinkTranTypeReturn, initTerminalInfo, True, False, initAddOrderLog) = True Then

                    ' This branch does not set initOrder.vOrderCreditCardTran itself. The recovery
                    ' attaches its transaction to the order it was given. The literal False passed
                    ' ByRef for the connection flag is discarded, so a failed report read here
                    ' does not stop anything further.
                    doneTransferSuccess = True

                End If

            ElseIf (result.GetErrorCode() = ExecutionResult.Code.SUCCESS And posLinkTransactionR.ResponseCode = "100003" And posLinkTransactionR.ResponseMessage.ToUpper.Contains("REMOVE CARD")) Then
                ' Only response code "100003" whose message contains "REMOVE CARD" in any case
                ' gets this short prompt. Other "100003" responses take the general message.
                errFinalDisplayStr = errFinalDisplayStr & "Please remove the card first?"
            Else
                ' Responses with SDK success but a refusing code, such as a decline, land here
                ' with the response fields in the message.
                errFinalDisplayStr = errFinalDisplayStr & getTransactionResultMessage(result, posLinkTransactionR)
            End If
            ' The escaped angle brackets are restored so the nested XML reads as written in the
            ' order log.
            Dim serializedString As String = SerializeAnObject(posLinkTransactionR)
            serializedString = serializedString.Replace("&lt;", "<")
            serializedString = serializedString.Replace("&gt;", ">")
            ' The serialized response replaces errString. The end log therefore shows the full
            ' response on every path that reached the terminal.
            errString = serializedString
        Catch ex As Exception
            ' Exceptions include the NullReferenceException raised when getPosLinkTerminal
            ' returned Nothing. The exception message is both logged and shown.
            errString = ex.Message
            errFinalDisplayStr = errFinalDisplayStr & errString
        End Try
done:


        ' The end log line is written on every path that reaches done, including the recovery and
        ' SDK-failure jumps. It is not written when the serial guard at the top returned early.
        initAddOrderLog(initUserID, "endProcssingPayment=T:" & initTerminalInfo.vTerminalNo, initOrder.vOrderID, "Return:OrderInvoice#" & initOrder.vInvoiceNo & "/Total:" & initOrder.vTotal & " /Done:" & doneTransferSuccess & vbCrLf & errString, True, initTerminalInfo.vTerminalNo)
        ' On failure the message is appended after any text already in vErrorMsg, and no
        ' transaction is left on the order.
        If doneTransferSuccess = False Then
            ' vErrorMsg is appended, not replaced. After the reset above, it holds a line break
            ' and this attempt's message.
            initOrder.vErrorMsg = initOrder.vErrorMsg & vbCrLf & errFinalDisplayStr
            ' Clearing it here undoes the attachment made by a recovery in the "100011" branch
            ' when that recovery did not succeed.
            initOrder.vOrderCreditCardTran = Nothing
        End If
        ' True means the order has a return recorded, either newly approved here or recovered from
        ' the terminal report.
        Return doneTransferSuccess
    End Function


    ''' <summary>
    ''' Runs a credit or debit sale for the order. It can ask for a tip on the terminal first, and
    ''' it recovers an earlier attempt from the terminal report. It returns True only for a recorded
    ''' approval. After a partial approval or a voided approval, it returns False but leaves the
    ''' resulting transaction on the order.
    ''' </summary>
    Public Function posLinkCreditSale(ByRef initOrder As order, ByVal initUserID As String, ByVal initTotalAmount As Double, ByVal initTotalTip As Double, Optional ByVal initUniqueTranSID As String = "", Optional ByVal initServerID As String = "", Optional ByVal initCreditTran As creditCardTran = Nothing, Optional ByVal initTenderType As Integer = 0,
                                      Optional ByVal initTerminalInfo As terminalInfo = Nothing, Optional ByVal initAddOrderLog As addOrderLogPoslink = Nothing, Optional ByVal initReportStatusForCC As reportStatusForCC = Nothing, Optional ByVal initPayPartialOrderWithCreditCardTran As payPartialOrderWithCreditCardTran = Nothing) As Boolean

        ' This stays False except on a clean approval or a recovered sale. Partial, mismatched and
        ' serial-mismatch approvals set it back to False.
        Dim doneTransferSuccess As Boolean = False
        Dim errDisplayStr As String = ""
        Dim errFinalDisplayStr As String = ""
        ' When True, done keeps vOrderCreditCardTran and still appends the message to vErrorMsg.
        ' The caller can therefore show the voided or partial transaction.
        Dim isPartialAmount As Boolean = False

        Dim orderCopyStr = initOrder
        Dim isConnectionError As Boolean = False
        ' The value set here after the POS tip choice is overwritten before the request is built,
        ' so only vPosLinkPromptTipSelection decides the post-approval tip update.
        Dim isPrintClosedOrderCC As Boolean = False

        ' This is cleared so a failed sale never leaves an older transaction attached to the
        ' order.
        initOrder.vOrderCreditCardTran = Nothing
        ' A try count above zero means an earlier attempt on this order got as far as an approval.
        ' The terminal report is read first so the card is not charged twice.
        If initOrder.getCreditCardProcessingTryCount() > 0 Then
            ' The report is searched by the ECR reference built from the invoice.
            ' initReportStatusForCC lets the screen show "Get Query Detail Report" while the
            ' terminal is queried.
            Dim result = posLinkGetDetailReportAndCloseOrder(initOrder, initUserID,
                                                             "",
                                                             "",
                                                             Nothing,
                                                             0, "", posLinkTranTypeSale, initTerminalInfo, False, isConnectionError, initAddOrderLog, initReportStatusForCC)
            ' A match jumps past the vErrorMsg reset and the serial check. The order already
            ' carries the recovered transaction.
            If result = True Then
                errFinalDisplayStr = errFinalDisplayStr & "Get Detail Report and Close Order=Matched"
                doneTransferSuccess = True
                GoTo done
            Else
                ' If the report could not be read, the earlier outcome is unknown, so no new sale
                ' is sent; a new one could charge the card twice.
                If isConnectionError = True Then
                    ' Only the log text is set here. The recovery already appended its reason to
                    ' vErrorMsg, and done adds only a line break with the empty
                    ' errFinalDisplayStr.
                    errDisplayStr = errDisplayStr & "Get Detail Report and Close Order= Error "
                    GoTo done
                End If
            End If
        End If
        ' Text a rejected recovery appended to vErrorMsg is wiped here before the new sale. The
        ' end log still holds the recovery's own record.
        initOrder.vErrorMsg = ""

        ' Every sale requires the stored encrypted serial to match the configured serial.
        ' Otherwise nothing is sent and the sale fails with "Pos Link SN is not match".
        If isMatchPaxDeviceSN("CreditSale", initTerminalInfo) = False Then
            ' The sale stops here with no terminal call and no start log line. done still writes
            ' the end line, marked Done:False.
            errFinalDisplayStr = errFinalDisplayStr & "Pos Link SN is not match"
        Else
            ' Tip choice on the terminal is skipped for "noOrder" payments. Those go straight to
            ' the sale request.
            If initTerminalInfo.vUsePOSTipSelection = True And initOrder.vPaymentTypeID <> "noOrder" Then
                ' Starting at 0 means a dialog that returns 0 for a "No Tip" button gives a tip of
                ' 0.00 below.
                Dim tipAmount As Double = 0
                ' Percentages are taken on initTotalAmount as the caller passed it, not on vTotal.
                ' A 20% button on an amount of 50.00 offers 10.00.
                tipAmount = getPosLinkTipSelectionAmount(initTotalAmount, initTerminalInfo, errFinalDisplayStr, initReportStatusForCC)
                ' A failed dialog returns -1 with an error message. It is sent to done so the
                ' message reaches vErrorMsg.
                If errFinalDisplayStr <> "" Then
                    ' The order is still unchanged at this point. vTip and vPaidAmount are set
                    ' only after a tip is chosen, so done merely records the failure.
                    GoTo done

                End If


                ' -1 with no message means nothing was chosen: the customer cancelled, the dialog
                ' timed out, the button was not recognised or an exception was swallowed. Jumping
                ' to final returns False with the order unchanged and without the end log.
                If tipAmount = -1 Then


                    GoTo final
                ElseIf tipAmount = -2 Then
                    ' -2 comes from a button configured as "Other". It leads to free entry of the
                    ' tip on the terminal instead of a preset amount.
                    tipAmount = -1
                    ' getPosLinkInputTipAmount opens its own connection, so lastTerminal, and with
                    ' it CCTerminalCancel, now points at the input dialog.
                    tipAmount = getPosLinkInputTipAmount(initTotalAmount, initTerminalInfo, errFinalDisplayStr, initReportStatusForCC)
                    If errFinalDisplayStr <> "" Then
                        ' An entry that fails with a message ends the sale like the button dialog,
                        ' before any change to the order.
                        GoTo done

                    End If

                    ' -1 from free entry means the entry was cancelled or failed without a
                    ' message. The sale ends at final with nothing sent.
                    If tipAmount = -1 Then


                        GoTo final
                    End If
                End If
                ' The tip is set and the order recalculated before the request is built, because
                ' the sale amount below is vTotal - vTip.
                initOrder.vTip = Math.Abs(tipAmount)


                ' Both flags are cleared before calculateOrder runs. The same steps are repeated
                ' after approval when the terminal prompts for the tip itself.
                initOrder.vIsAutoTip = False
                initOrder.vIsTipByPercent = False
                initOrder.calculateOrder()
                ' Change is zeroed because the card is to cover the full total, with nothing
                ' handed back.
                initOrder.vChangeAmount = 0
                ' The order is marked fully paid by this card before the sale runs. Failure paths
                ' do not undo this, and vErrorMsg tells the caller.
                initOrder.vPaidAmount = initOrder.vTotal

                ' Math.Abs on the line above also turns any other negative button value positive,
                ' so a button configured as -5 gives a tip of 5.00.
                isPrintClosedOrderCC = True
            End If


            ' This is set by the post-tip total check below. When True, the approved sale is
            ' voided and kept on the order as the partial record.
            Dim isTotalNotMatch As Boolean = False
            ' This holds the approved amount in currency units. The void messages show it as the
            ' amount the card could cover.
            Dim fondOriginalTotal As Double = 0
            ' This decides vIsPrintReceipt on the new transaction. The void paths reset it, but
            ' only after the transaction has already copied it.
            Dim doneAddTipToCard As Boolean = False
            ' The placeholder is read only when initUniqueTranSID is not empty, to copy the card
            ' type and masked number.
            If initCreditTran Is Nothing = True Then initCreditTran = New creditCardTran
            Try
                ' An unknown comm type gives Nothing here. The start log line is still written
                ' before DoCredit or DoDebit throws into the Catch.
                Dim _TerminalCredit As Terminal = getPosLinkTerminal(initTerminalInfo)
                Dim amountInfo As New Util.AmountReq
                Dim accountInfo As New Util.AccountReq
                Dim checkInfo As New Util.CheckReq
                Dim traceInfo As New Util.TraceReq
                Dim avsInfo As New Util.AvsReq
                Dim cashierInfo As New Util.CashierReq
                Dim commercialInfo As New Util.CommercialReq
                Dim motoECommerce As New Util.MotoECommerceReq
                Dim restaurant As New Util.Restaurant
                Dim hostGateway As New Util.HostGateway
                Dim transactionBehavior As New Util.TransactionBehavior
                Dim original As New Util.Original
                Dim multiMerchant As New Util.MultiMerchant
                Dim fleetCard As New Util.FleetCard
                ' This single formatted name feeds vOperatorName and vTransactionReference on a
                ' clean approval. The partial path formats the name again for
                ' buildCreditCardTranForPaymentResponse.
                Dim employeeName As String = takeOrderFunction.getEmployeeName(initUserID, nameAction.firstAndInitalLastName)

                ' The ECR reference carries the invoice number.
                ' posLinkGetDetailReportAndCloseOrder searches by this value when the sale has to
                ' be recovered.
                traceInfo.EcrRefNum = getValidECRRefNum(initOrder.vInvoiceNo, initTerminalInfo)
                ' The base amount leaves out the tip, which travels separately in TipAmount. With
                ' vTotal 55.00 and vTip 5.00, the terminal gets "5000" and "500".
                amountInfo.TransactionAmount = getPosLinkAmount(initOrder.vTotal - initOrder.vTip)
                ' The clerk ID is at most four characters of the employee name with spaces
                ' removed.
                cashierInfo.ClerkID = getPosLinkClerkID(takeOrderFunction.getEmployeeName(initUserID, nameAction.firstAndInitalLastName))
                ' InvoiceNumber is always reformatted, while EcrRefNum above follows the setting.
                ' With the setting off and invoice 1234.01, the terminal gets InvoiceNumber
                ' "1234d01" and EcrRefNum "1234.01".
                traceInfo.InvoiceNumber = getValidECRRefNum(initOrder.vInvoiceNo, initTerminalInfo, True)
                ' An empty reference makes a plain sale. A non-empty one also makes the new
                ' transaction copy its card type and masked number from initCreditTran.
                traceInfo.OrigRefNum = initUniqueTranSID


                ' A tip of 0 still sends a formatted amount, because getPosLinkAmount always
                ' writes two decimals before stripping.
                amountInfo.TipAmount = getPosLinkAmount(initOrder.vTip)
                transactionBehavior.StatusReportFlag = 1
                ' Asks the terminal to accept a request that repeats an earlier one, instead of
                ' refusing it as a duplicate.
                If initTerminalInfo.vPosLinkOverideDuplicatedTran = True Then accountInfo.DupOverrideFlag = "T"
                ' Signature capture is requested only for credit, and never for Delivery orders.
                If initTerminalInfo.vPosLinkIsUseSignature And initTenderType = 0 And initOrder.vOrderType <> "Delivery" Then
                    transactionBehavior.SignatureCaptureFlag = 1
                    transactionBehavior.SignatureAcquireFlag = 1

                End If
                ' This reads the terminal setting. With it on, the tip already on the order is
                ' still sent, and whatever tip the terminal returns replaces it after approval.
                isPrintClosedOrderCC = initTerminalInfo.vPosLinkPromptTipSelection
                If isPrintClosedOrderCC = True Then
                    ' With this flag, the terminal asks for the tip itself. The tip it returns
                    ' replaces the order tip after approval.
                    transactionBehavior.TipRequestFlag = 1
                End If

                ' This is logged before the request is sent, so the log shows a started payment
                ' even if the call never returns.
                initAddOrderLog(initUserID, "procssingPayment=T:" & initTerminalInfo.vTerminalNo, initOrder.vOrderID, "Sale:OrderInvoice#" & initOrder.vInvoiceNo & "/Total:" & initOrder.vTotal, True, initTerminalInfo.vTerminalNo)
                Dim result As ExecutionResult = New ExecutionResult()
                Dim posLinkTransactionR As New posLinkTransactionData
                ' Only 0 and 1 send a request. Any other tender type leaves result and response
                ' fresh, and the failure branch below handles it.
                If initTenderType = 0 Then 'if CreditCard
                    Dim creditReq = buildCreditRequest(amountInfo, accountInfo, checkInfo, traceInfo, avsInfo, cashierInfo, commercialInfo, motoECommerce, restaurant, hostGateway, transactionBehavior, original, multiMerchant, fleetCard, TransType.SALE)
                    Dim creditRsp = New Transaction.DoCreditRsp()
                    ' The call returns only with the terminal's answer or an SDK error. During
                    ' that time CCTerminalCancel and getCCTerminalReportStatus act on this
                    ' connection through lastTerminal.
                    result = _TerminalCredit.Transaction.DoCredit(creditReq, creditRsp)
                    If result.GetErrorCode() = ExecutionResult.Code.SUCCESS Then
                        posLinkTransactionR = GetResponse(creditRsp)
                    End If

                ElseIf initTenderType = 1 Then
                    Dim debitReq = buildDebitRequest(amountInfo, accountInfo, checkInfo, traceInfo, avsInfo, cashierInfo, commercialInfo, motoECommerce, restaurant, hostGateway, transactionBehavior, original, multiMerchant, fleetCard, TransType.SALE)
                    Dim debitR = New Transaction.DoDebitRsp()
                    result = _TerminalCredit.Transaction.DoDebit(debitReq, debitR)
                    If result.GetErrorCode() = ExecutionResult.Code.SUCCESS Then
                        posLinkTransactionR = GetResponse(debitR)
                    End If
                End If
                ' An SDK-level failure ends here with only the SDK result in the message. The try
                ' count is not raised, so the next attempt sends a new sale.
                If result.GetErrorCode() <> ExecutionResult.Code.SUCCESS Then
                    errDisplayStr = getTransactionResultMessage(result, posLinkTransactionR)
                    errFinalDisplayStr = errFinalDisplayStr & errDisplayStr
                    GoTo done
                End If


                ' A sale counts as approved only on code "000000" with a positive approved amount.
                If result.GetErrorCode() = ExecutionResult.Code.SUCCESS And posLinkTransactionR.ResponseCode = "000000" And Val(posLinkTransactionR.AmountInformation.ApproveAmount) > 0 Then
                    ' The approval must cover the base that was sent plus the tip the terminal
                    ' returned. With a base of 50.00 and a tip of 7.50, any approved amount other
                    ' than 57.50 takes the partial-amount path.
                    Dim totalAmountUsed As Double = Val(amountInfo.TransactionAmount) / 100 + Val(posLinkTransactionR.AmountInformation.TipAmount) / 100
                    ' fondOriginalTotal is the approved amount in currency units. The void
                    ' messages later report it as what the card could cover.
                    fondOriginalTotal = Val(posLinkTransactionR.AmountInformation.ApproveAmount) / 100
                    If totalAmountUsed <> fondOriginalTotal Then
                        ' The jump lands on the partialAmount label, so the partial handling runs
                        ' with this response even though its code is "000000".
                        GoTo partialAmount
                    End If
                    ' This transaction is built field by field from the response. The partial path
                    ' builds its own through buildCreditCardTranForPaymentResponse instead.
                    Dim newCardTran As New creditCardTran
                    With newCardTran
                        .vID = buildNewID("c", "")

                        .vTerminalNo = initTerminalInfo.vTerminalNo
                        .vOrderInvoiceNo = initOrder.vInvoiceNo
                        .vCreditSeq = 0
                        .vOrderID = initOrder.vOrderID
                        .vTransactionTime = Date.Now
                        ' With an original reference, the card type and masked number are copied
                        ' from the original transaction. Without one, they come from the response.
                        If initUniqueTranSID <> "" Then
                            ' The copied card type must already be on initCreditTran. The fresh
                            ' placeholder created above has none.
                            .vAccountCardType = initCreditTran.vAccountCardType
                        Else
                            .vAccountCardType = getPoslinkCardType(Val(posLinkTransactionR.accountInformation.CardType))
                        End If


                        .vApprovedNum = posLinkTransactionR.HostInformation.AuthCode
                        .vBillName = posLinkTransactionR.accountInformation.CardHolder.Trim
                        If initUniqueTranSID <> "" Then
                            .vMaskAccount = initCreditTran.vMaskAccount
                        Else
                            .vMaskAccount = strDup(12, "*") & takeOrderFunction.getMaskCreditCard(posLinkTransactionR.accountInformation.Account)
                        End If
                        ' This reference is what posLinkCreditVoid sends as OrigRefNum when the
                        ' sale has to be voided below.
                        .vUniqueTranSID = posLinkTransactionR.traceInformation.RefNum
                        .vTransactionType = tranTypeCreditSale
                        ' The terminal reports cents, so "5750" is stored as 57.50.
                        .vAmountTotal = Val(posLinkTransactionR.AmountInformation.ApproveAmount) / 100
                        ' When the terminal prompted for the tip, this value becomes the order's
                        ' tip in the update below.
                        .vAmountTip = Val(posLinkTransactionR.AmountInformation.TipAmount) / 100
                        .vOperatorName = employeeName
                        .vTransactionReference = employeeName
                        .vResultMessage = posLinkTransactionR.HostInformation.HostResponseMessage
                        .vServerID = initServerID
                        .vTenderType = initTenderType
                        .vResultCode = posLinkTransactionR.ResponseCode
                        .vHostCode = posLinkTransactionR.HostInformation.HostResponseCode

                        .vTC = posLinkTransactionR.PaymentEmvTag.Tc
                        .vAID = posLinkTransactionR.PaymentEmvTag.Aid

                        .vTVR = posLinkTransactionR.PaymentEmvTag.Tvr

                        .vIAD = posLinkTransactionR.PaymentEmvTag.Iad

                        .vTSI = posLinkTransactionR.PaymentEmvTag.Tsi

                        .vARC = posLinkTransactionR.PaymentEmvTag.Arc
                        .vATC = posLinkTransactionR.PaymentEmvTag.Atc
                        .vAPPLAB = posLinkTransactionR.PaymentEmvTag.AppLabel

                        .vCardHolderVerificationMethod = getPosLinkTerminalCVMName(posLinkTransactionR.PaymentEmvTag.Cvm)
                        Dim newPosLinkxmlTran As String = ""
                        'ExtData
                        '<BatchNum>000017</BatchNum>
                        '</ExtData>

                        updateAndAddFieldForXml(newPosLinkxmlTran, "BatchNum", posLinkTransactionR.HostInformation.BatchNumber, True)
                        ' The batch number is kept in ExtData inside vXmlTran, where
                        ' posLinkCreditCardAddTip reads "BatchNum" for its mismatch message.
                        updateAndAddFieldForXml(.vXmlTran, "ExtData", newPosLinkxmlTran, True)

                        ' Table details are recorded only for Bar and DineIn orders.
                        If initOrder.vOrderType = "Bar" Or initOrder.vOrderType = "DineIn" Then
                            ' The table name, group ID and group name are read from the order
                            ' through takeOrderFunction. Other order types leave these fields at
                            ' their defaults.
                            .vTableName = takeOrderFunction.getTableName(initOrder.vTables)
                            .vTableGroupID = initOrder.vTableGroup
                            .vTableGroupName = takeOrderFunction.getTableGroupName(initOrder.vTableGroup, 0)
                        End If
                        .vInitialOrderByID = initOrder.vInitialOrderBy
                        .vInitialOrderByName = takeOrderFunction.getEmployeeName(initOrder.vInitialOrderBy, nameAction.firstAndInitalLastName)

                        ' The order's multiGiftCardTranID tag is carried onto the card
                        ' transaction, the same as on a return.
                        updateAndAddFieldForXml(.vXmlTran, "multiGiftCardTranID", getSingleTagXml(initOrder.vXmlNote, "multiGiftCardTranID"), True)

                        Dim signatureType As Integer = 1 '1=image,2=dots data, 3 for both
                        ' A signature is stored when the terminal reports status 1 or returns
                        ' signature data, except for Delivery orders.
                        If ((CInt(Val(posLinkTransactionR.PaymentTransInfo.SignatureStatus)) = 1 Or posLinkTransactionR.PaymentTransInfo.SignatureData <> "")) And initOrder.vOrderType <> "Delivery" Then
                            If posLinkTransactionR.PaymentTransInfo.SignatureData <> "" Then
                                .vSignature = posLinkTransactionR.PaymentTransInfo.SignatureData
                                ' Only terminals whose serial is exactly 10 characters are marked
                                ' with signature type 3.
                                If posLinkTransactionR.PaymentTransInfo.Sn.Length = 10 Then
                                    signatureType = 3
                                    updateAndAddFieldForXml(.vXmlTran, "signatureType", signatureType, True)
                                End If
                            End If
                            If initTerminalInfo.vPosLinkIsShowSignature = True Then
                                If posLinkTransactionR.PaymentTransInfo.Sn.Length = 10 Then
                                    signatureType = 3
                                    updateAndAddFieldForXml(.vXmlTran, "signatureType", signatureType, True)
                                End If
                            End If
                        End If
                        ' isTotalNotMatch can also be set by the total check after the tip update.
                        ' Either way the sale is voided below.
                        If totalAmountUsed <> fondOriginalTotal Then
                            isTotalNotMatch = True
                        End If

                        ' Both flags are True at this point, so the transaction is marked
                        ' printable and approved before any later check can void it.
                        doneAddTipToCard = True
                        doneTransferSuccess = True
                        ' The order's payment type follows the card brand the terminal reported.
                        initOrder.vPaymentType = takeOrderFunction.posLinkCardTypeToPaymentType(newCardTran.vAccountCardType)
                        ' The order records this transaction ID as its latest card payment even if
                        ' a void follows. The void updates the same transaction in place.
                        initOrder.setLastCreditCardTranID(newCardTran.vID)
                        ' When the terminal asked for the tip, the order takes the returned tip
                        ' and is recalculated as fully paid.
                        If isPrintClosedOrderCC = True Then
                            ' This takes the tip in currency units, so a returned "750" makes the
                            ' order tip 7.50.
                            initOrder.vTip = newCardTran.vAmountTip
                            initOrder.vIsAutoTip = False
                            initOrder.vIsTipByPercent = False
                            ' vIsClearForTable is set only on this terminal-prompted tip path. The
                            ' other approval paths leave it unchanged.
                            initOrder.vIsClearForTable = True
                            initOrder.calculateOrder()
                            initOrder.vChangeAmount = 0
                            initOrder.vPaidAmount = initOrder.vTotal

                        End If

                        ' The count is raised as soon as an approval exists, before the checks
                        ' below. A retry of this order then recovers from the terminal report
                        ' instead of charging again.
                        initOrder.setCreditCardProcessingTryCount(initOrder.getCreditCardProcessingTryCount() + 1)
                        ' The order total after the tip update must equal the approved amount.
                        ' With a total of 57.50, an approval of 57.00 gets the sale voided below.
                        If initOrder.vTotal <> Val(posLinkTransactionR.AmountInformation.ApproveAmount) / 100 Then
                            ' The comparison is exact on Double values. Any difference, however
                            ' small, leads to the void below.
                            isTotalNotMatch = True
                        End If

                        ' These two lines copy the flags as they stand now. The later mismatch and
                        ' serial paths do not reset them, but posLinkCreditVoid updates the
                        ' transaction in place.
                        newCardTran.vIsPrintReceipt = doneAddTipToCard
                        newCardTran.vIsApproved = doneTransferSuccess
                    End With
                    ' The transaction is attached before the mismatch and serial checks, so the
                    ' paths below only have to set isPartialAmount to keep it.
                    initOrder.vOrderCreditCardTran = newCardTran
                    ' After a mismatch, the voided transaction stays on the order. isPartialAmount
                    ' keeps done from clearing it, so the caller can see what happened on the
                    ' card.
                    If isTotalNotMatch = True Then

                        ' Clearing this after the flags were copied does not change newCardTran.
                        ' The void call below is what marks the transaction voided.
                        doneAddTipToCard = False
                        ' The void goes to the same terminal settings, using the reference number
                        ' just approved.
                        If posLinkCreditVoid(newCardTran, takeOrderFunction.getEmployeeName(initUserID, nameAction.firstAndInitalLastName), False, initTerminalInfo, initAddOrderLog) = True Then
                            ' The order log records the void with the transaction's vCreditSeq,
                            ' which is 0 for a transaction built here.
                            initAddOrderLog(initUserID, "Credit Void", initOrder.vOrderID, "CC Seq #" & newCardTran.vCreditSeq & "=Not Enough Found", True, initTerminalInfo.vTerminalNo)

                            ' fondOriginalTotal is the approved amount, so the message reports
                            ' what the card actually covered.
                            errFinalDisplayStr = errFinalDisplayStr & "The transaction was voided" & vbCrLf & "because the card doesn't have enough amount." & vbCrLf & "The card only has amount:" & FormatCurrency(fondOriginalTotal) & vbCrLf & "Please Split the check and pay with two payments type."
                        Else
                            initAddOrderLog(initUserID, "Credit Void-Fail", initOrder.vOrderID, "CC Seq #" & newCardTran.vCreditSeq & "=Not Enough Found", True, initTerminalInfo.vTerminalNo)
                            errFinalDisplayStr = errFinalDisplayStr & "The transaction voided failed because the card doesn't have enough amount." & vbCrLf & " the card only has amount only has" & FormatCurrency(fondOriginalTotal) & "Please Split the check and pay with two payments type." & vbCrLf & "Please void the transaction manually."

                        End If

                        ' This assignment repeats the attachment made above. The order carries the
                        ' same transaction, now updated by the void.
                        initOrder.vOrderCreditCardTran = newCardTran
                        isPartialAmount = True
                        doneTransferSuccess = False
                        GoTo done
                    End If

                    ' The approving terminal must be the configured one. A matching serial falls
                    ' through and the sale stands. Any other serial gets the sale voided.
                    If posLinkTransactionR.PaymentTransInfo.Sn = initTerminalInfo.vPosLinkDeviceSn Then
                    ElseIf posLinkTransactionR.PaymentTransInfo.Sn <> initTerminalInfo.vPosLinkDeviceSn Then
                        ' A serial mismatch voids the sale through initTerminalInfo. newCardTran
                        ' has no "SN" or "deviceSN" tag yet, so the void's own terminal check lets
                        ' it through.
                        doneAddTipToCard = False
                        errFinalDisplayStr = errFinalDisplayStr & "Pos Link SN is not match" & vbCrLf & "SN:" & posLinkTransactionR.PaymentTransInfo.Sn
                        ' The same operator name formatting is used as for the sale.
                        ' posLinkCreditVoid trims it to a clerk ID.
                        If posLinkCreditVoid(newCardTran, takeOrderFunction.getEmployeeName(initUserID, nameAction.firstAndInitalLastName), False, initTerminalInfo, initAddOrderLog) = True Then
                            initAddOrderLog(initUserID, "Credit Void", initOrder.vOrderID, "CC Seq #" & newCardTran.vCreditSeq & "=Credit Transaction Pass but Not Match SN" & vbCrLf & newCardTran.vErrorMessage, True, initTerminalInfo.vTerminalNo)
                        Else
                            initAddOrderLog(initUserID, "Credit Void-Fail", initOrder.vOrderID, "CC Seq #" & newCardTran.vCreditSeq & "=Credit Transaction Pass but Match SN" & vbCrLf & newCardTran.vErrorMessage, True, initTerminalInfo.vTerminalNo)
                            ' When the void fails, posLinkCreditVoid has written its reason to
                            ' vErrorMessage. It is shown after the serial mismatch text.
                            errFinalDisplayStr = errFinalDisplayStr & vbCrLf & newCardTran.vErrorMessage

                        End If
                        ' The voided or void-failed transaction stays on the order, and
                        ' isPartialAmount makes done keep it.
                        initOrder.vOrderCreditCardTran = newCardTran
                        isPartialAmount = True
                        doneTransferSuccess = False
                        GoTo done
                    End If
                ElseIf result.GetErrorCode() = ExecutionResult.Code.SUCCESS And posLinkTransactionR.ResponseCode = "100011" Then

                    ' On this response code, the result is taken from the detail report. It is
                    ' looked up by the returned reference number and checked against the returned
                    ' account.
                    If posLinkGetDetailReportAndCloseOrder(orderCopyStr, initUserID,
                                                                posLinkTransactionR.traceInformation.RefNum, "",
                                                                Nothing,
                                                               0, posLinkTransactionR.accountInformation.Account, posLinkTranTypeSale, initTerminalInfo, True, False, initAddOrderLog) = True Then

                        ' A recovered sale returns True, but this path does not raise the try
                        ' count. A retry of the order then sends a new sale instead of reading the
                        ' report again.
                        doneTransferSuccess = True
                    End If

                ElseIf (result.GetErrorCode() = ExecutionResult.Code.SUCCESS And posLinkTransactionR.ResponseCode = "100003" And posLinkTransactionR.ResponseMessage.ToUpper.Contains("REMOVE CARD")) Then
                    errFinalDisplayStr = errFinalDisplayStr & "Please remove the card first?"

                ElseIf (result.GetErrorCode() = ExecutionResult.Code.SUCCESS And posLinkTransactionR.ResponseCode = "000002") Then
' Reached on response "000002", and by the jump taken when an approval differs from base plus tip.
partialAmount:
                    ' The transaction is built from the response. vAmountTotal is the amount the
                    ' card actually covered.
                    Dim newCardTran As creditCardTran = buildCreditCardTranForPaymentResponse(initOrder, takeOrderFunction.getEmployeeName(initUserID, nameAction.firstAndInitalLastName), initTotalAmount, initTotalTip, initUniqueTranSID, initServerID, initCreditTran, initTenderType, False, False, False, posLinkTransactionR,
                                                             Nothing,
                                                             initTerminalInfo)
                    ' Set before the keep-or-void decision, so the partial transaction is kept on
                    ' the order whichever way it goes.
                    isPartialAmount = True
                    ' A partial payment is kept only when both the terminal and the restaurant
                    ' allow it. Otherwise the approved part is voided.
                    If initTerminalInfo.vPosLinkIsAllowPartialAmount And defineVariable.restaurant.vIsAllowPartialAmountPayment = True Then
                        ' The delegate gets the approved amount as both the paid amount and the
                        ' order total, with zero change. It receives rstTerminalInfo, not
                        ' initTerminalInfo. A Nothing delegate throws here into the outer Catch
                        ' before the transaction is attached, and done then leaves the order
                        ' without one.
                        Dim paymentTask As System.Threading.Tasks.Task(Of Integer) = initPayPartialOrderWithCreditCardTran(newCardTran.vAmountTotal, 0, initUserID, initOrder.vPaymentType, newCardTran.vAmountTotal, initOrder, rstTerminalInfo, newCardTran, 0)
                        ' Only exceptions from the task's wait are caught here. Creating the task
                        ' happened on the line above, outside this Try.
                        Try
                            ' Blocks until the caller's partial-payment handling finishes. Its
                            ' exceptions are ignored, so the order keeps the partial transaction
                            ' either way.
                            paymentTask.Wait()
                        Catch ex As Exception

                        End Try
                    Else
                        ' The void uses the reference from the partial response, and it updates
                        ' newCardTran in place.
                        If posLinkCreditVoid(newCardTran, takeOrderFunction.getEmployeeName(initUserID, nameAction.firstAndInitalLastName), False, initTerminalInfo, initAddOrderLog) = True Then
                            initAddOrderLog(initUserID, "Credit Void", initOrder.vOrderID, "CC Seq #" & newCardTran.vCreditSeq & "=Not Enough Found", True, initTerminalInfo.vTerminalNo)
                            errFinalDisplayStr = errFinalDisplayStr & "The transaction was voided" & vbCrLf & "because the card doesn't have enough amount." & vbCrLf & "The card only has amount:" & FormatCurrency(newCardTran.vAmountTotal) & vbCrLf & "Please Split the check and pay with two payments type."
                        Else
                            ' This branch adds no text to errFinalDisplayStr, so after a failed
                            ' void the caller's vErrorMsg gains only a line break. The reason is
                            ' in newCardTran.vErrorMessage.
                            initAddOrderLog(initUserID, "Credit Void-Fail", initOrder.vOrderID, "CC Seq #" & newCardTran.vCreditSeq & "=Partial amount does not support and aslo void the current credit card transaction fail", True, initTerminalInfo.vTerminalNo)
                        End If


                    End If
                    ' The transaction is attached on both the keep and the void branches, and
                    ' isPartialAmount keeps done from clearing it.
                    initOrder.vOrderCreditCardTran = newCardTran
                Else
                    ' Declines and other refusing codes land here, with the response fields shown
                    ' in the message.
                    errFinalDisplayStr = errFinalDisplayStr & getTransactionResultMessage(result, posLinkTransactionR)
                End If
                ' The escaped angle brackets are restored so the nested XML reads as written in
                ' the order log.
                Dim serializedString As String = SerializeAnObject(posLinkTransactionR)
                serializedString = serializedString.Replace("&lt;", "<")
                serializedString = serializedString.Replace("&gt;", ">")
                ' The serialized response replaces errDisplayStr. It reaches only the end log,
                ' while errFinalDisplayStr holds what the caller sees.
                errDisplayStr = serializedString

            Catch ex As Exception
                ' An exception discards the serialized text and shows the exception message both
                ' in the log and to the caller.
                errDisplayStr = ex.Message
                errFinalDisplayStr = errFinalDisplayStr & errDisplayStr
            End Try
        End If
done:
        ' The end line is written for every path through done, including the recovery jumps and
        ' the serial failure. Only the no-tip exit to final skips it.
        initAddOrderLog(initUserID, "endProcssingPayment=T:" & initTerminalInfo.vTerminalNo, initOrder.vOrderID, "Sale:OrderInvoice#" & initOrder.vInvoiceNo & "/Total:" & initOrder.vTotal & " /Done:" & doneTransferSuccess & vbCrLf & errDisplayStr, True, initTerminalInfo.vTerminalNo)
        ' A plain failure clears the transaction. A partial or voided approval keeps it, and both
        ' append the message to vErrorMsg.
        If doneTransferSuccess = False And isPartialAmount = False Then
            ' The message is appended after whatever vErrorMsg holds. After the reset above, that
            ' is a line break and this attempt's message.
            initOrder.vErrorMsg = initOrder.vErrorMsg & vbCrLf & errFinalDisplayStr
            initOrder.vOrderCreditCardTran = Nothing

        ElseIf isPartialAmount = True Then
            ' Partial and voided approvals still report their message through vErrorMsg, while the
            ' order keeps the transaction.
            initOrder.vErrorMsg = initOrder.vErrorMsg & vbCrLf & errFinalDisplayStr
        End If
' Reached directly only when no tip was chosen. The function returns False with nothing sent to
' the terminal.
final:
        ' False here covers plain failures, partial approvals, voided mismatches and the no-tip
        ' exit. Callers tell them apart by vOrderCreditCardTran and vErrorMsg.
        Return doneTransferSuccess
    End Function
    ''' <summary>
    ''' Voids the given transaction by its reference number and updates it in place. It returns True
    ''' only for a fresh void. On False, the reason is in vErrorMessage.
    ''' </summary>
    Function posLinkCreditVoid(ByRef initCreditTran As creditCardTran, ByVal initOperatorName As String, Optional ByVal initIsVoidDuplication As Boolean = False, Optional ByVal initTerminalInfo As terminalInfo = Nothing, Optional ByVal initAddOrderLog As addOrderLogPoslink = Nothing) As Boolean
        ' This becomes True only for a "000000" or "100021" response whose message is not "ALREADY
        ' VOIDED".
        Dim doneTransferSuccess As Boolean = False
        Dim errDisplayStr As String = ""
        Dim _posLinkTerminalNum As String = ""
        ' This refers to the same terminalInfo. It is used only for the terminal number in the log
        ' lines.
        Dim terminalInfoMasterTerminal = initTerminalInfo
        Try
            ' This configured serial is what the transaction's stored serial must equal. An empty
            ' configured serial matches only a transaction with no stored serial.
            _posLinkTerminalNum = initTerminalInfo.vPosLinkDeviceSn
            ' The serial saved with the transaction (tag "SN", otherwise "deviceSN") must match
            ' the configured terminal. A transaction without either tag is sent to whichever
            ' terminal is configured.
            Dim tranposLinkSn As String = getSingleTagXml(initCreditTran.vXmlTran, "SN")
            If tranposLinkSn = "" Then
                tranposLinkSn = getSingleTagXml(initCreditTran.vXmlTran, "deviceSN")
            End If
            If tranposLinkSn <> "" Then
                If _posLinkTerminalNum <> tranposLinkSn Then
                    errDisplayStr = errDisplayStr & "Wrong Terminal"
                    doneTransferSuccess = False
                    ' This jump skips the start log line. The end line at done then records the
                    ' failure with "Wrong Terminal".
                    GoTo done

                End If
            End If

            ' A new connection replaces lastTerminal. A cancel from the screen during the void
            ' reaches this call.
            Dim _Terminal As Terminal = getPosLinkTerminal(initTerminalInfo)

            Dim amountInfo As New Util.AmountReq
            Dim accountInfo As New Util.AccountReq
            Dim checkInfo As New Util.CheckReq
            Dim traceInfo As New Util.TraceReq
            Dim avsInfo As New Util.AvsReq
            Dim cashierInfo As New Util.CashierReq
            Dim commercialInfo As New Util.CommercialReq
            Dim motoECommerce As New Util.MotoECommerceReq
            Dim restaurant As New Util.Restaurant
            Dim hostGateway As New Util.HostGateway
            Dim transactionBehavior As New Util.TransactionBehavior
            Dim original As New Util.Original
            Dim multiMerchant As New Util.MultiMerchant
            Dim fleetCard As New Util.FleetCard
            ' The caller's name is used as is for vTransactionReference. The clerk ID below is
            ' derived from it.
            Dim employeeName As String = initOperatorName


            ' getPosLinkClerkID applied twice gives the same result as once: "Ann Lee" becomes
            ' "AnnL" and stays "AnnL".
            cashierInfo.ClerkID = getPosLinkClerkID(getPosLinkClerkID(initOperatorName))

            ' A void names the original by reference number only. No amount is sent.
            traceInfo.OrigRefNum = initCreditTran.vUniqueTranSID
            ' The invoice fields come from the stored transaction, not from any order. A
            ' transaction recovered with an empty order still carries its decoded invoice number.
            traceInfo.InvoiceNumber = getValidECRRefNum(initCreditTran.vOrderInvoiceNo, initTerminalInfo, True)
            traceInfo.EcrRefNum = getValidECRRefNum(initCreditTran.vOrderInvoiceNo, initTerminalInfo)

            Dim result As ExecutionResult = New ExecutionResult()
            Dim posLinkTransactionR As New posLinkTransactionData
            ' The start line is written just before the request. Paths that reach done before this
            ' point log only an end line.
            initAddOrderLog(initOperatorName, "procssingPayment=T:" & terminalInfoMasterTerminal.vTerminalNo, initCreditTran.vOrderID, "Voided:OrderInvoice#" & initCreditTran.vOrderInvoiceNo & "/Total:" & initCreditTran.vAmountTotal, True, initTerminalInfo.vTerminalNo)
            ' The stored tender type picks the request kind. A transaction with any other tender
            ' type sends nothing, and the fresh result leads to the failure branch.
            If initCreditTran.vTenderType = defineVariable.paymentTenderType.credit Then 'if CreditCard
                Dim creditReq = buildCreditRequest(amountInfo, accountInfo, checkInfo, traceInfo, avsInfo, cashierInfo, commercialInfo, motoECommerce, restaurant, hostGateway, transactionBehavior, original,
                                                 multiMerchant, fleetCard, TransType.VOID)
                Dim creditRsp = New Transaction.DoCreditRsp()
                result = _Terminal.Transaction.DoCredit(creditReq, creditRsp)
                If result.GetErrorCode() = ExecutionResult.Code.SUCCESS Then
                    posLinkTransactionR = GetResponse(creditRsp)
                End If

            ElseIf initCreditTran.vTenderType = defineVariable.paymentTenderType.debit Then
                Dim debitReq = buildDebitRequest(amountInfo, accountInfo, checkInfo, traceInfo, avsInfo, cashierInfo, commercialInfo, motoECommerce, restaurant, hostGateway, transactionBehavior, original,
                                                 multiMerchant, fleetCard, TransType.VOID)
                Dim debitR = New Transaction.DoDebitRsp()
                result = _Terminal.Transaction.DoDebit(debitReq, debitR)
                If result.GetErrorCode() = ExecutionResult.Code.SUCCESS Then
                    posLinkTransactionR = GetResponse(debitR)
                End If

            End If
            ' The SDK failure message is appended to "Wrong Terminal"-free text. It goes to both
            ' the end log and vErrorMessage.
            If result.GetErrorCode() <> ExecutionResult.Code.SUCCESS Then
                errDisplayStr = errDisplayStr & getTransactionResultMessage(result, posLinkTransactionR)
                GoTo done

            End If
            ' Code "000000" and code "100021" are both accepted here. The message text then
            ' decides the result.
            If result.GetErrorCode() = ExecutionResult.Code.SUCCESS And posLinkTransactionR.ResponseCode = "000000" Or result.GetErrorCode() = ExecutionResult.Code.SUCCESS And posLinkTransactionR.ResponseCode = "100021" Then
                ' The transaction is updated in place through ByRef. The caller's reference sees
                ' the void type, operator and time immediately.
                With initCreditTran
                    ' The transaction time is replaced with the void time. The original sale time
                    ' is not kept on the transaction.
                    .vTransactionTime = Date.Now
                    .vTransactionType = tranTypeCreditVoid
                    .vOperatorName = initOperatorName
                    .vTransactionReference = employeeName
                    ' Only the host message is updated. The amounts, auth code and reference of
                    ' the original sale stay as they were.
                    .vResultMessage = posLinkTransactionR.HostInformation.HostResponseMessage

                    ' If the terminal says the transaction was already voided, the call counts as
                    ' not done and no receipt is printed. The transaction type still changes to
                    ' void.
                    If posLinkTransactionR.ResponseMessage = "ALREADY VOIDED" Then
                        ' The transaction is left as a void that is neither approved nor
                        ' printable, and vErrorMessage receives the serialized response.
                        doneTransferSuccess = False
                        .vIsApproved = False
                        .vIsPrintReceipt = False
                    Else
                        ' Only this path returns True, and vErrorMessage keeps whatever it held
                        ' before.
                        doneTransferSuccess = True
                        .vIsApproved = True
                        .vIsPrintReceipt = True
                    End If
                End With
            Else
                ' Refusing codes other than "000000" and "100021" leave the transaction untouched.
                ' Only vErrorMessage changes, at the end.
                errDisplayStr = errDisplayStr & getTransactionResultMessage(result, posLinkTransactionR)
            End If
            Dim serializedString As String = SerializeAnObject(posLinkTransactionR)
            serializedString = serializedString.Replace("&lt;", "<")
            serializedString = serializedString.Replace("&gt;", ">")

            ' The serialized response is appended on success as well. It is logged, but it reaches
            ' vErrorMessage only when the void did not succeed.
            errDisplayStr = errDisplayStr & vbCrLf & serializedString

        Catch ex As Exception
            ' The exception message follows any text gathered so far, on a new line.
            errDisplayStr = errDisplayStr & vbCrLf & ex.Message
            initAddOrderLog(initOperatorName, "endProcssingPayment=T:" & terminalInfoMasterTerminal.vTerminalNo, initCreditTran.vOrderID, "Voided:OrderInvoice#" & initCreditTran.vOrderInvoiceNo & "/Total:" & initCreditTran.vAmountTotal & " /Done:" & doneTransferSuccess & vbCrLf & errDisplayStr, True, initTerminalInfo.vTerminalNo)
        End Try
done:
        ' The end line shows Done and everything gathered in errDisplayStr, including the
        ' serialized response.
        initAddOrderLog(initOperatorName, "endProcssingPayment=T:" & terminalInfoMasterTerminal.vTerminalNo, initCreditTran.vOrderID, "Voided:OrderInvoice#" & initCreditTran.vOrderInvoiceNo & "/Total:" & initCreditTran.vAmountTotal & " /Done:" & doneTransferSuccess & vbCrLf & errDisplayStr, True, initTerminalInfo.vTerminalNo)
        ' vErrorMessage is written only on failure, so a success leaves any older message in
        ' place.
        If doneTransferSuccess = False Then
            ' vErrorMessage is replaced, not appended, so it holds only this attempt's text.
            initCreditTran.vErrorMessage = errDisplayStr
        End If

        ' The caller decides what to do with a False. The sale, for example, adds vErrorMessage to
        ' its own message when the void fails.
        Return doneTransferSuccess
    End Function
    ''' <summary>
    ''' The clerk ID sent to the terminal is the name with spaces removed, cut to its first 4
    ''' characters. "Ann Lee" becomes "AnnL"; a name shorter than 4 characters is sent whole.
    ''' </summary>
    Function getPosLinkClerkID(ByVal initOperatorName As String) As String
        ' A Nothing name makes Replace throw. The empty Catch then returns Nothing unchanged.
        Dim result As String = initOperatorName
        Try
            result = result.Replace(" ", "")
            ' Names of four characters or more are cut to four, and shorter ones pass through
            ' whole, so "Al" is sent as "Al".
            If result.Length >= 4 Then
                result = result.Substring(0, 4)

            End If
        Catch ex As Exception
        End Try
        Return result
    End Function
    ''' <summary>
    ''' Builds the text shown and logged for a failed call. An SDK line appears only for the codes
    ''' listed below. Response fields that were never filled print as blank, because concatenating
    ''' Nothing adds nothing.
    ''' </summary>
    Function getTransactionResultMessage(ByVal initProcessTransResult As ExecutionResult, ByVal initPaymentResponse As posLinkTransactionData) As String
        ' The result always starts with "Process Trans Result:" followed by six response lines. An
        ' SDK line pair is added only for the codes listed.
        Dim resultString As String = ""
        Dim resultMessage As String = ""
        ' Each comparison calls GetErrorCode again. The chain stops at the first match, and
        ' unlisted codes leave resultMessage empty.
        If initProcessTransResult.GetErrorCode() = ExecutionResult.Code.RECEIVE_ACK_TIMEOUT Then
            resultMessage = "Receive ack timeout!"
        ElseIf initProcessTransResult.GetErrorCode() = ExecutionResult.Code.RECEIVE_DATA_TIMEOUT Then
            resultMessage = "Receive data timeout!"
        ElseIf initProcessTransResult.GetErrorCode() = ExecutionResult.Code.CONNECT_ERROR Then
            resultMessage = "Connect error!"
        ElseIf initProcessTransResult.GetErrorCode() = ExecutionResult.Code.SEND_DATA_ERROR Then
            resultMessage = "Send data error!"
        ElseIf initProcessTransResult.GetErrorCode() = ExecutionResult.Code.RECEIVE_ACK_ERROR Then
            resultMessage = "Receive ack error!"
        ElseIf initProcessTransResult.GetErrorCode() = ExecutionResult.Code.RECEIVE_DATA_ERROR Then
            resultMessage = "Receive data error!"
        ElseIf initProcessTransResult.GetErrorCode() = ExecutionResult.Code.EXCEPTIONAL_HTTP_STATUS_CODE Then
            resultMessage = "Exceptional http status code!"
        ElseIf initProcessTransResult.GetErrorCode() = ExecutionResult.Code.LRC_ERROR Then
            resultMessage = "Lrc error!"
        ElseIf initProcessTransResult.GetErrorCode() = ExecutionResult.Code.PACK_REQUEST_ERROR Then
            resultMessage = "Pack request error!"
        End If
        resultString = "Process Trans Result:"
        ' For SDK codes not listed, including SUCCESS with a refusing response, only the response
        ' fields are shown.
        If resultMessage <> "" Then
            resultString = resultString & System.Environment.NewLine & "Result Msg:" & resultMessage
            ' CInt prints the SDK code as its number, not its enum name.
            resultString = resultString & System.Environment.NewLine & "Result Code:" & CInt(initProcessTransResult.GetErrorCode())
        End If
        ' For a response never filled, these lines print the defaults of posLinkTransactionData,
        ' such as the empty ResponseCode.
        resultString = resultString & System.Environment.NewLine & "Result Txt:" & initPaymentResponse.ResponseMessage
        resultString = resultString & System.Environment.NewLine & "Result Code:" & initPaymentResponse.ResponseCode
        resultString = resultString & System.Environment.NewLine & "ECRRefNum:" & initPaymentResponse.traceInformation.EcrRefNum
        resultString = resultString & System.Environment.NewLine & "Host Response:" & initPaymentResponse.HostInformation.HostResponseCode
        resultString = resultString & System.Environment.NewLine & "Message:" & initPaymentResponse.HostInformation.HostResponseMessage
        resultString = resultString & System.Environment.NewLine & "Approved Code:" & initPaymentResponse.HostInformation.AuthCode

        Return resultString
    End Function
    ''' <summary>
    ''' The stored encrypted value must decrypt, with the plain serial as the key, back to that same
    ''' serial. An empty serial never matches.
    ''' </summary>
    Function isMatchPaxDeviceSN(ByVal initTitle As String, ByRef initTerminalInfo As terminalInfo) As Boolean
        ' False is the starting value, so an exception from Decrypt would propagate to the caller
        ' rather than return False here.
        Dim result As Boolean = False
        With initTerminalInfo
            ' The configured serial is the key. An encrypted value made under another serial does
            ' not decrypt to this one, and the check fails.
            Dim myObject As New myRijndael(.vPosLinkDeviceSn)
            Dim deStr As String = ""
            ' vPosLinkDeviceSnEncrypt is the stored value. Only its decryption is compared, never
            ' the raw stored text.
            deStr = myObject.Decrypt(.vPosLinkDeviceSnEncrypt)
            ' Both conditions are evaluated, since And does not short-circuit. An empty decryption
            ' result fails even when the serial is also empty.
            If .vPosLinkDeviceSn = deStr And deStr <> "" Then
                result = True
            Else
                result = False
            End If
        End With
        Return result

    End Function

    ''' <summary>
    ''' Returns Nothing when the call throws. initExecutionResult is then the fresh ExecutionResult
    ''' created at the start.
    ''' </summary>
    Function posLinkManageRequestResponse(ByVal initManageRequest As Manage.GetVariableReq, ByVal initOperatorName As String, Optional ByVal initTitle As String = "", Optional ByVal initIsShowMsg As Boolean = True,
                                                 Optional ByVal initTerminalInfo As terminalInfo = Nothing, Optional ByRef initExecutionResult As ExecutionResult = Nothing) As Manage.GetVariableRsp
        ' This stays Nothing unless GetVariable fills it. On an exception, callers get Nothing and
        ' must not read fields from it.
        Dim manageRsp As Manage.GetVariableRsp = Nothing
        ' The ByRef result is reset before the call, so a stale value from an earlier call never
        ' survives an exception here.
        initExecutionResult = New ExecutionResult()
        Try
            Dim result As ExecutionResult = New ExecutionResult()
            Dim _Terminal As Terminal = getPosLinkTerminal(initTerminalInfo)
            result = _Terminal.Manage.GetVariable(initManageRequest, manageRsp)
            ' This line is reached only when GetVariable returns. The caller reads the SDK code
            ' from initExecutionResult.
            initExecutionResult = result
        Catch ex As Exception

        End Try
        Return manageRsp

    End Function
    ''' <summary>
    ''' Asks the terminal for its serial. It returns "" on any failure or exception.
    ''' </summary>
    Function getPaxDeviceSerialNumber(ByVal initTerminalInfo As terminalInfo) As String
        ' Starting at "" means an SDK failure or exception returns an empty serial, which
        ' isMatchPaxDeviceSN never accepts.
        Dim result As String = ""
        Dim initRsp = New Manage.InitRsp()
        Try
            Dim _result = New ExecutionResult()
            ' The connection opened here replaces lastTerminal like any other call.
            Dim _Terminal As Terminal = getPosLinkTerminal(initTerminalInfo)
            _result = _Terminal.Manage.Init(initRsp)
            If _result.GetErrorCode() = ExecutionResult.Code.SUCCESS Then
                ' Only a successful Init fills the result. A non-success code leaves it "" without
                ' a message.
                result = initRsp.Sn
            End If

        Catch ex As Exception

        End Try
        Return result
    End Function
    ''' <summary>
    ''' Turns the terminal's CVM code into the label stored in vCardHolderVerificationMethod. The
    ''' value is read with Val and CInt and mapped through the listed codes.
    ''' </summary>
    Function getPosLinkTerminalCVMName(ByVal initValue As String) As String
        '0 = Fail CVM Procesing
        '1 = Plain Offline Pin
        '2 = Online Pin
        '3 = PlainText Offline Pin and Signature
        '4 = Enciphered Offline Pin Verification
        '5 = Enciphered Offline Pin Verification and Signature
        '6 = Signature
        '7 = No CVM Require
        Dim cvmName As String = initValue
        Try

            ' An empty or non-numeric value reads as 0 and is shown as "Fail CVM Procesing".
            ' Values above 7 are shown as "Unknown".
            Select Case CInt(Val(initValue))
                Case 0
                    cvmName = "Fail CVM Procesing"
                Case 1
                    cvmName = "Plain Offline Pin"
                Case 2
                    cvmName = "Online Pin"
                Case 3
                    cvmName = "PlainText Offline Pin and Signature"
                Case 4
                    cvmName = "Enciphered Offline Pin Verification"
                Case 5
                    cvmName = "Enciphered Offline Pin Verification and Signature"
                Case 6
                    cvmName = "Signature"
                Case 7
                    cvmName = "No CVM Require"
                Case Else
                    cvmName = "Unknown"
            End Select
        Catch ex As Exception

        End Try
        Return cvmName
    End Function
    ''' <summary>
    ''' Recovers a payment from the terminal's detail report and attaches it to the order. Before
    ''' accepting the record, it checks the invoice, the record count, the amount, the account, the
    ''' time and the serial. It returns True only when every check passes. initIsConectionError is
    ''' set when the report could not be read, and callers then send no new payment.
    ''' </summary>
    Function posLinkGetDetailReportAndCloseOrder(ByRef initOrder As order, ByVal initUserID As String, Optional ByVal initUniqueTranSID As String = "", Optional ByVal initServerID As String = "", Optional ByRef initCreditTran As creditCardTran = Nothing, Optional ByVal initTenderType As Integer = 0,
                                                 Optional ByVal initBogusAccountNum As String = "", Optional ByVal initPosLinkTranType As String = "", Optional ByVal initTerminalInfo As terminalInfo = Nothing, Optional ByVal initIsShowMsg As Boolean = True,
                                                 Optional ByRef initIsConectionError As Boolean = False, Optional ByVal initAddOrderLog As addOrderLogPoslink = Nothing,
                                                 Optional ByVal initReportStatusForCC As reportStatusForCC = Nothing) As Boolean
        ' This collects every reason. It goes to vErrorMsg on failure and to the end log line in
        ' every case.
        Dim errDisplayStr As String = ""
        Dim myThisOrder = initOrder
        ' This becomes True only after every check passes and the serial matches. Every jump to
        ' done before that returns False.
        Dim resultBoolean As Boolean = False
        Dim resultString As String = ""
        ' This is cleared so a failed recovery never leaves an older transaction on the order.
        initOrder.vOrderCreditCardTran = Nothing
        ' Exceptions anywhere below, including a missing report group, set the connection flag in
        ' the Catch. Callers then stop instead of sending a new payment.
        Try
            ' Only an empty configured serial stops here, because isMatchPaxDeviceSN never accepts
            ' one. A configured serial is compared with the report's serial further down.
            If initTerminalInfo.vPosLinkDeviceSn = "" AndAlso isMatchPaxDeviceSN("GetDetailReportAndClosed", initTerminalInfo) = False Then
                ' This happens only when no serial is configured. An empty serial also makes the
                ' serial comparison at the end fail.
                errDisplayStr = errDisplayStr & " Device Sn is not Match"
                ' The jump skips the report call. The connection flag stays False, so a caller may
                ' go on to send a new payment.
                GoTo done

            End If
            ' A new connection replaces lastTerminal, so a cancel from the screen reaches the
            ' report query.
            Dim _Terminal As Terminal = getPosLinkTerminal(initTerminalInfo)
            Dim req As New Report.LocalDetailReportReq


            ' Without a reference number, the search uses the ECR reference built from the
            ' invoice, the same way the sale and the return build it.
            If initUniqueTranSID = "" Then
                req.EcrRefNum = getValidECRRefNum(initOrder.vInvoiceNo, initTerminalInfo)
            Else
                ' With a reference number, the search uses it alone. The invoice is still checked
                ' against the returned ECR reference below.
                req.OrigRefNum = initUniqueTranSID
            End If
            ' Only credit EDC records are searched.
            req.EdcType = EdcType.CREDIT


            Dim rsp As New Report.LocalDetailReportRsp()
            ' Only this status is reported, with no cancel button. The sale passes the delegate,
            ' and the return passes none.
            If Not initReportStatusForCC Is Nothing Then
                initReportStatusForCC("Get Query Detail Report", False)
            End If
            Dim result = New ExecutionResult()
            ' The report is queried with the SDK defaults for every request field not set above.
            result = _Terminal.Report.LocalDetailReport(req, rsp)
            Dim posLinkTransactionR As New posLinkTransactionData
            If result.GetErrorCode() = ExecutionResult.Code.SUCCESS Then
                ' The converted copy is used only for the failure message. The record checks below
                ' read rsp directly.
                posLinkTransactionR = GetResponse(rsp)
            Else
                ' A failed report call is flagged as a connection error. The caller then stops
                ' instead of sending a new payment whose predecessor may have gone through.
                initIsConectionError = True
                ' The message shows only the SDK part, since the response was not filled.
                errDisplayStr = errDisplayStr & getTransactionResultMessage(result, posLinkTransactionR)

                ' The connection flag is already set, so the caller stops before sending any
                ' payment.
                GoTo done
            End If
            ' A record is accepted only with code "000000" and a positive approved amount.
            ' Anything else makes the recovery fail.
            If result.GetErrorCode() = ExecutionResult.Code.SUCCESS And rsp.ResponseCode = "000000" And Val(rsp.AmountInformation.ApproveAmount) > 0 Then
                ' The transaction is built first and then validated. Any failed check leaves it
                ' unattached, since vOrderCreditCardTran was cleared at the start.
                Dim newCardTran As New creditCardTran
                With newCardTran
                    ' A recovered transaction gets a new ID, like a fresh approval, rather than
                    ' one taken from the report.
                    .vID = buildNewID("c", "")
                    .vTerminalNo = initTerminalInfo.vTerminalNo
                    .vOrderInvoiceNo = initOrder.vInvoiceNo
                    .vCreditSeq = 0
                    .vOrderID = initOrder.vOrderID
                    .vTransactionTime = Date.Now
                    .vAccountCardType = getPoslinkCardType(Val(rsp.AccountInformation.CardType))
                    .vApprovedNum = rsp.HostInformation.AuthCode
                    .vBillName = rsp.AccountInformation.CardHolder.Trim
                    .vMaskAccount = strDup(12, "*") & takeOrderFunction.getMaskCreditCard(rsp.AccountInformation.Account)
                    .vUniqueTranSID = rsp.TraceInformation.RefNum
                    ' The requested type sets a first value. It stays when the report's type is
                    ' none of those handled next, such as ADJUST.
                    If initPosLinkTranType = posLinkTranTypeSale Then
                        .vTransactionType = tranTypeCreditSale
                    ElseIf initPosLinkTranType = posLinkTranTypeReturn Then
                        .vTransactionType = tranTypeCreditReturn
                    ElseIf initPosLinkTranType = posLinkTranTypeVoid Then
                        .vTransactionType = tranTypeCreditVoid
                    End If
                    ' The type in the report overrides the requested one. Report types not listed
                    ' here keep the mapping from the requested type.
                    If rsp.TransactionType = TransType.SALE Then
                        ' A sale requested but found as a RETURN in the report is stored as
                        ' tranTypeCreditReturn. The amount check below still uses the sale rule.
                        .vTransactionType = tranTypeCreditSale
                    ElseIf rsp.TransactionType = TransType.RETURN Then
                        .vTransactionType = tranTypeCreditReturn
                    ElseIf rsp.TransactionType = TransType.VOID_SALE Or rsp.TransactionType = TransType.VOID_RETURN Then
                        .vTransactionType = tranTypeCreditVoid
                    End If

                    ' The recovered amount includes the tip, because the terminal's approved
                    ' amount covers both.
                    .vAmountTotal = Val(rsp.AmountInformation.ApproveAmount) / 100
                    .vAmountTip = Val(rsp.AmountInformation.TipAmount) / 100
                    .vOperatorName = takeOrderFunction.getEmployeeName(initUserID, nameAction.firstAndInitalLastName)
                    .vTransactionReference = takeOrderFunction.getEmployeeName(initUserID, nameAction.firstAndInitalLastName)
                    .vResultMessage = rsp.HostInformation.HostResponseMessage
                    .vServerID = initServerID
                    ' All callers in this module pass tender type 0, so a recovered transaction is
                    ' stored as credit.
                    .vTenderType = initTenderType
                    .vResultCode = rsp.ResponseCode
                    .vHostCode = rsp.HostInformation.HostResponseCode
                    ' The EMV fields come from the report's ReportEmvTag. A missing group throws
                    ' here and is treated as a connection error.
                    .vTC = rsp.ReportEmvTag.Tc

                    .vAID = rsp.ReportEmvTag.Aid

                    .vTVR = rsp.ReportEmvTag.Tvr

                    .vIAD = rsp.ReportEmvTag.Iad

                    .vTSI = rsp.ReportEmvTag.Tsi

                    .vARC = rsp.ReportEmvTag.Arc
                    .vATC = rsp.ReportEmvTag.Atc
                    .vAPPLAB = rsp.ReportEmvTag.AppLabel

                    ' An empty report Cvm is stored as "Fail CVM Procesing", the same as on a
                    ' fresh approval.
                    .vCardHolderVerificationMethod = getPosLinkTerminalCVMName(rsp.ReportEmvTag.Cvm)
                    If initOrder.vOrderType = "Bar" Or initOrder.vOrderType = "DineIn" Then
                        .vTableName = takeOrderFunction.getTableName(initOrder.vTables)
                        .vTableGroupID = initOrder.vTableGroup
                        .vTableGroupName = takeOrderFunction.getTableGroupName(initOrder.vTableGroup, 0)
                    End If
                    .vInitialOrderByID = initOrder.vInitialOrderBy
                    .vInitialOrderByName = takeOrderFunction.getEmployeeName(initOrder.vInitialOrderBy, nameAction.firstAndInitalLastName)

                    ' The checks below add to this text, and any text at all rejects the record.
                    Dim errCreditTranDisplayStr As String = ""
                    ' The ECR reference is decoded with the same terminal setting that
                    ' getValidECRRefNum used when the payment was sent. The result must equal the
                    ' order's invoice number.
                    If getValidInvoiceNoFromECRRefNum(rsp.TraceInformation.EcrRefNum, initTerminalInfo) <> initOrder.vInvoiceNo.ToString Then
                        ' The ECR reference is decoded with the terminal setting and compared as a
                        ' number with the order's invoice.
                        errCreditTranDisplayStr = errCreditTranDisplayStr & "Not Match Invoice No:" & initOrder.vInvoiceNo & " V.S Return ECR RefNum:" & rsp.TraceInformation.EcrRefNum & vbCrLf
                    End If
                    ' Exactly one record must match. Zero records, or several, make the recovery
                    ' fail instead of picking one.
                    If rsp.TotalRecord <> 1 Then
                        ' This line replaces the text instead of appending, so an invoice mismatch
                        ' found just above is no longer listed. The record is still rejected.
                        errCreditTranDisplayStr = "Total Record:" & rsp.TotalRecord & vbCrLf & "Order Invoice No:" & initOrder.vInvoiceNo & vbCrLf
                    End If
                    ' A sale must equal the order total. A return or void is compared with the
                    ' absolute total, so an order total of -20.00 matches an approval of 20.00.
                    If initPosLinkTranType = posLinkTranTypeSale Then
                        ' The comparison is exact on Double values. A total of 57.50 rejects an
                        ' approval of 57.49.
                        If .vAmountTotal <> initOrder.vTotal Then
                            errCreditTranDisplayStr = errCreditTranDisplayStr & "Not Match Amount:" & FormatCurrency(.vAmountTotal) & vbCrLf & "Order Invoice No:" & initOrder.vInvoiceNo & vbCrLf

                        End If
                    ElseIf initPosLinkTranType = posLinkTranTypeReturn Then
                        ' A return order with a total of -20.00 matches a report amount of 20.00.
                        If .vAmountTotal <> Math.Abs(initOrder.vTotal) Then
                            errCreditTranDisplayStr = errCreditTranDisplayStr & "Not Match Amount:" & FormatCurrency(.vAmountTotal) & vbCrLf & "Order Invoice No:" & initOrder.vInvoiceNo & vbCrLf

                        End If
                    ElseIf initPosLinkTranType = posLinkTranTypeVoid Then
                        ' The void rule is the same as the return rule. The absolute order total
                        ' must equal the approved amount.
                        If .vAmountTotal <> Math.Abs(initOrder.vTotal) Then
                            errCreditTranDisplayStr = errCreditTranDisplayStr & "Not Match Amount:" & FormatCurrency(.vAmountTotal) & vbCrLf & "Order Invoice No:" & initOrder.vInvoiceNo & vbCrLf

                        End If
                    End If
                    ' The account is checked only when the caller passes one, as it does after
                    ' response code "100011".
                    If initBogusAccountNum <> "" Then
                        ' The account is compared as text, exactly as the terminal returned it in
                        ' both responses.
                        If initBogusAccountNum <> rsp.AccountInformation.Account Then
                            errCreditTranDisplayStr = errCreditTranDisplayStr & "Not Match Accout Num:" & rsp.AccountInformation.Account & vbCrLf & "Order Invoice No:" & initOrder.vInvoiceNo & vbCrLf
                        End If
                    End If

                    ' This inner Try keeps a bad timestamp from reaching the outer Catch. It fails
                    ' the match instead of being flagged as a connection error.
                    Try
                        ' The terminal time must fall within 90 minutes of the order's check-in
                        ' when restaurant invoice numbers are in use, and within 240 minutes
                        ' otherwise. A check-in at 18:00 and a terminal time of 19:45 fail the
                        ' first rule and pass the second.
                        Dim formatTimeStamp As Date = Date.ParseExact(rsp.TraceInformation.TimeStamp, "yyyyMMddHHmmss", Nothing)
                        ' The window depends on the restaurant setting, not on the terminal
                        ' settings.
                        If restaurant.vIsUseRestInvoiceNo = True Then
                            ' DateDiff counts whole minute boundaries. A terminal time 91 minutes
                            ' after check-in fails, and 90 passes.
                            If DateDiff(DateInterval.Minute, initOrder.vCheckInTime, formatTimeStamp) > 90 Or DateDiff(DateInterval.Minute, initOrder.vCheckInTime, formatTimeStamp) < -90 Then
                                errCreditTranDisplayStr = errCreditTranDisplayStr & "Not Match Time Stamp:" & vbCrLf & "Order Check Time In:" & initOrder.vCheckInTime & " V.S" & vbCrLf & " CC Transaction Time At " & formatTimeStamp.ToString & vbCrLf & "Order Invoice No:" & initOrder.vInvoiceNo
                            End If
                        Else 'use POS time
                            ' Under this rule a record from up to four hours before or after
                            ' check-in is accepted.
                            If DateDiff(DateInterval.Minute, initOrder.vCheckInTime, formatTimeStamp) > 240 Or DateDiff(DateInterval.Minute, initOrder.vCheckInTime, formatTimeStamp) < -240 Then
                                errCreditTranDisplayStr = errCreditTranDisplayStr & "Not Match Time Stamp:" & vbCrLf & "Order Check Time In:" & initOrder.vCheckInTime & " V.S" & vbCrLf & " CC Transaction Time At " & formatTimeStamp.ToString & vbCrLf

                            End If
                        End If
                    Catch ex As Exception
                        ' An empty or malformed TimeStamp makes ParseExact throw. The record is
                        ' then rejected with the "Empty" text.
                        errCreditTranDisplayStr = errCreditTranDisplayStr & "Not Match Time Stamp:" & vbCrLf & "Order Check Time In:" & initOrder.vCheckInTime & " V.S" & vbCrLf & " CC Transaction Time At Empty" & vbCrLf
                    End Try
                    ' All the mismatch reasons reach vErrorMsg together, so one message can list
                    ' invoice, amount, account and time at once.
                    If errCreditTranDisplayStr <> "" Then
                        errDisplayStr = errDisplayStr & errCreditTranDisplayStr
                        resultBoolean = False
                        GoTo done

                    End If

                    ' The record must come from the configured terminal. Otherwise the recovery
                    ' fails.
                    Dim posLinkDeviceSN As String = rsp.ReportTransInfo.Sn
                    ' A record from another terminal, or one with no serial, fails here even after
                    ' every other check passed.
                    If posLinkDeviceSN <> initTerminalInfo.vPosLinkDeviceSn Then
                        resultBoolean = False
                        errDisplayStr = errDisplayStr & "Pos Link SN is not match" & vbCrLf & "SN:" & posLinkDeviceSN
                        GoTo done
                    End If
                    ' This saved serial is what posLinkCreditVoid and posLinkCreditCardAddTip
                    ' compare against before they act.
                    updateAndAddFieldForXml(newCardTran.vXmlTran, "deviceSN", rsp.ReportTransInfo.Sn, True)
                    ' The signature status is read from the report, but no signature image is
                    ' stored on a recovered transaction.
                    Dim hasSigFromTerminal As Boolean = (CInt(Val(rsp.ReportTransInfo.SignatureStatus)) = 1) And (initOrder.vOrderType <> "Delivery")
                    ' The full report, with nested XML brackets restored, goes into the end log on
                    ' success.
                    Dim serialized As String = SerializeAnObject(rsp)
                    serialized = serialized.Replace("&lt;", "<")
                    serialized = serialized.Replace("&gt;", ">")
                    resultString = resultString & serialized
                    errDisplayStr = errDisplayStr & resultString
                    ' Only at this point does the function count as successful. All checks above
                    ' have passed.
                    resultBoolean = True
                    ' A recovered transaction is marked printable and approved, the same as a
                    ' fresh approval.
                    newCardTran.vIsPrintReceipt = True
                    newCardTran.vIsApproved = True

                    ' The order's payment type follows the card brand, as it does on a fresh sale.
                    initOrder.vPaymentType = takeOrderFunction.posLinkCardTypeToPaymentType(newCardTran.vAccountCardType)
                    initOrder.setLastCreditCardTranID(newCardTran.vID)
                    ' This is the only place the recovered transaction is attached to the order.
                    initOrder.vOrderCreditCardTran = newCardTran

                End With
            Else
                ' A readable report with no approved record is not a connection error. The caller
                ' may therefore send a new payment after this.
                errDisplayStr = errDisplayStr & getTransactionResultMessage(result, posLinkTransactionR)
                GoTo done
            End If

        Catch ex As Exception
            ' Any exception, including one raised while reading the record, is flagged as a
            ' connection error. Callers then stop rather than send a new payment.
            initIsConectionError = True
            ' The exception message is appended, so any reason gathered before the exception is
            ' kept.
            errDisplayStr = errDisplayStr & ex.Message
        End Try
done:
        ' vErrorMsg is appended, not replaced.
        If resultBoolean = False Then
            ' On failure, the reason is appended to vErrorMsg. On success, the full serialized
            ' report is logged instead.
            initOrder.vErrorMsg = initOrder.vErrorMsg & vbCrLf & errDisplayStr
        End If
        ' The end line is written on every path, including the early serial guard, and it shows
        ' the final result.
        initAddOrderLog(initUserID, "endProcssingPayment=T:" & initTerminalInfo.vTerminalNo, initOrder.vOrderID, "GetDetailReportAndClosedOrder:OrderInvoice#" & initOrder.vInvoiceNo & "/Total:" & initOrder.vTotal & " /Done:" & resultBoolean & vbCrLf & errDisplayStr, True, initTerminalInfo.vTerminalNo)
        ' On True, vOrderCreditCardTran holds the recovered transaction, and the order's payment
        ' type and last transaction ID have been updated.
        Return resultBoolean

    End Function
    ''' <summary>
    ''' Looks up one transaction by reference number and returns it unattached to any order. Callers
    ''' must check vIsApproved: a missing serial, or a record that is not approved, returns a blank
    ''' transaction with no vErrorMessage. Only SDK failures and exceptions set "Error".
    ''' </summary>
    Function posLinkGetDetailTransactionByCreditCardTran(ByVal initUserID As String, Optional ByVal initUniqueTranSID As String = "", Optional ByVal initTerminalInfo As terminalInfo = Nothing) As creditCardTran
        ' The transaction starts blank. Every early exit returns it as it is, with vIsApproved at
        ' its default.
        Dim result As New creditCardTran()
        Dim errString As String = ""
        Try

            If initTerminalInfo.vPosLinkDeviceSn = "" AndAlso isMatchPaxDeviceSN("GetDetailReportAndClosed", initTerminalInfo) = False Then
                errString = errString & " Device Sn is not Match"
                ' This leaves the result blank and sets no vErrorMessage. The reason in errString
                ' is not returned.
                GoTo final

            End If
            Dim _Terminal As Terminal = getPosLinkTerminal(initTerminalInfo)
            Dim req As New Report.LocalDetailReportReq()
            ' An empty reference is sent as is. The search then depends on how the terminal treats
            ' an empty OrigRefNum.
            req.OrigRefNum = initUniqueTranSID
            req.EdcType = EdcType.CREDIT

            Dim rsp As New Report.LocalDetailReportRsp()
            Dim res = New ExecutionResult()
            res = _Terminal.Report.LocalDetailReport(req, rsp)
            If res.GetErrorCode() <> ExecutionResult.Code.SUCCESS Then
                ' Only SDK failures set this marker. The reason from the SDK is not included.
                result.vErrorMessage = "Error"
                GoTo final
            End If

            If res.GetErrorCode() = ExecutionResult.Code.SUCCESS And rsp.ResponseCode = "000000" And Val(rsp.AmountInformation.ApproveAmount) > 0 Then

                With result
                    .vID = buildNewID("c", "")
                    .vTerminalNo = initTerminalInfo.vTerminalNo
                    ' The order is not known here, so the invoice is decoded from the ECR
                    ' reference and the order ID stays empty.
                    .vOrderInvoiceNo = getValidInvoiceNoFromECRRefNum(rsp.TraceInformation.EcrRefNum, initTerminalInfo)
                    .vCreditSeq = 0
                    .vOrderID = ""
                    .vTransactionTime = Date.Now
                    .vAccountCardType = getPoslinkCardType(Val(rsp.AccountInformation.CardType))
                    .vApprovedNum = rsp.HostInformation.AuthCode
                    .vBillName = rsp.AccountInformation.CardHolder.Trim
                    .vMaskAccount = strDup(12, "*") & takeOrderFunction.getMaskCreditCard(rsp.AccountInformation.Account)
                    .vUniqueTranSID = rsp.TraceInformation.RefNum
                    If rsp.TransactionType = TransType.SALE Then
                        .vTransactionType = tranTypeCreditSale
                    ElseIf rsp.TransactionType = TransType.RETURN Then
                        .vTransactionType = tranTypeCreditReturn
                    ElseIf rsp.TransactionType = TransType.VOID_SALE Or rsp.TransactionType = TransType.VOID_RETURN Then
                        .vTransactionType = tranTypeCreditVoid
                    End If
                    .vAmountTotal = Val(rsp.AmountInformation.ApproveAmount) / 100
                    .vAmountTip = Val(rsp.AmountInformation.TipAmount) / 100
                    .vOperatorName = takeOrderFunction.getEmployeeName(initUserID, nameAction.firstAndInitalLastName)
                    ' With no order known, the decoded invoice number serves as the reference
                    ' text.
                    .vTransactionReference = .vOrderInvoiceNo
                    .vResultMessage = rsp.HostInformation.HostResponseMessage
                    .vResultCode = rsp.ResponseCode
                    .vHostCode = rsp.HostInformation.HostResponseCode
                    .vTC = rsp.ReportEmvTag.Tc

                    .vAID = rsp.ReportEmvTag.Aid

                    .vTVR = rsp.ReportEmvTag.Tvr

                    .vIAD = rsp.ReportEmvTag.Iad

                    .vTSI = rsp.ReportEmvTag.Tsi

                    .vARC = rsp.ReportEmvTag.Arc
                    .vATC = rsp.ReportEmvTag.Atc
                    .vAPPLAB = rsp.ReportEmvTag.AppLabel
                    .vCardHolderVerificationMethod = getPosLinkTerminalCVMName(rsp.ReportEmvTag.Cvm)

                    .vIsPrintReceipt = True
                    .vIsApproved = True

                End With
            Else
                ' A refusing report code builds a message, but the message is not placed on the
                ' result.
                errString = errString & getTransactionResultMessage(res, New posLinkTransactionData)
                GoTo final
            End If

        Catch ex As Exception
            ' Any fields set before the exception are discarded, and a fresh transaction carries
            ' only the "Error" marker.
            result = New creditCardTran
            result.vErrorMessage = "Error"
        End Try
final:
        Return result
    End Function
    ''' <summary>
    ''' Adjusts the tip on an approved transaction, in place. It returns True only when the
    ''' terminal's answer can be tied to the original transaction. On any failure the reason goes to
    ''' vErrorMessage.
    ''' </summary>
    Function posLinkCreditCardAddTip(ByRef initCreditCardTran As creditCardTran, ByVal initOperatorName As String, ByVal initTotalTip As Double, ByVal initTotalAmount As Double, Optional ByVal initTerminalInfo As terminalInfo = Nothing, Optional ByVal initAddOrderLog As addOrderLogPoslink = Nothing) As Boolean
        ' This holds the configured serial and is compared with the serial stored on the
        ' transaction.
        Dim _posLinkTerminalNum As String = ""
        Dim errDisplayStr As String = ""
        ' This stays False unless the adjust is approved and tied to the original by auth code or
        ' ECR reference.
        Dim doneTransferSuccessAddTip As Boolean = False

        _posLinkTerminalNum = initTerminalInfo.vPosLinkDeviceSn
        ' With no serial configured, nothing is sent and the function returns False without an
        ' error message.
        If _posLinkTerminalNum <> "" OrElse isMatchPaxDeviceSN("AddTip", initTerminalInfo) = True Then
            ' With this setting on, the auth code comparison below is skipped from the start.
            Dim isDoNotCheckAuthCode As Boolean = initTerminalInfo.vPosLinkDoNotCheckAuthCodeForAddingTip
            ' The "SN" tag is checked first. "deviceSN", which recovered transactions carry, is
            ' used only when "SN" is missing.
            Dim tranposLinkSn As String = getSingleTagXml(initCreditCardTran.vXmlTran, "SN")
            If tranposLinkSn = "" Then
                tranposLinkSn = getSingleTagXml(initCreditCardTran.vXmlTran, "deviceSN")
            End If
            ' The serial saved with the transaction (tag "SN", otherwise "deviceSN") must match
            ' the configured terminal. A transaction without either tag is adjusted on whichever
            ' terminal is configured.
            If tranposLinkSn <> "" Then
                ' The adjust is refused before any connection is opened, so no log line is written
                ' for it.
                If _posLinkTerminalNum <> tranposLinkSn Then
                    errDisplayStr = errDisplayStr & "Wrong Terminal"
                    initCreditCardTran.vErrorMessage = errDisplayStr
                    GoTo Done
                End If
            End If
            Try

                ' One connection serves both credit and debit adjusts. It replaces lastTerminal
                ' like any other call.
                Dim _TerminalDebit As Terminal = getPosLinkTerminal(initTerminalInfo)

                Dim amountInfo As New Util.AmountReq
                Dim accountInfo As New Util.AccountReq
                Dim checkInfo As New Util.CheckReq
                Dim traceInfo As New Util.TraceReq
                Dim avsInfo As New Util.AvsReq
                Dim cashierInfo As New Util.CashierReq
                Dim commercialInfo As New Util.CommercialReq
                Dim motoECommerce As New Util.MotoECommerceReq
                Dim restaurant As New Util.Restaurant
                Dim hostGateway As New Util.HostGateway
                Dim transactionBehavior As New Util.TransactionBehavior
                Dim original As New Util.Original
                Dim multiMerchant As New Util.MultiMerchant
                Dim fleetCard As New Util.FleetCard


                ' The ECR reference is rebuilt from the stored invoice with the current terminal
                ' setting. The returned value is decoded the same way below.
                traceInfo.EcrRefNum = getValidECRRefNum(initCreditCardTran.vOrderInvoiceNo, initTerminalInfo)
                ' The operator name is cut to the four-character clerk ID. Unlike the void, it is
                ' not passed through getPosLinkClerkID twice.
                cashierInfo.ClerkID = getPosLinkClerkID(initOperatorName)
                ' The adjust targets the original by its stored reference number.
                traceInfo.OrigRefNum = initCreditCardTran.vUniqueTranSID
                ' ADJUST sends the new tip alone, in cents. A tip of 8.00 is sent as "800".
                amountInfo.TransactionAmount = getPosLinkAmount(initTotalTip)
                ' The start line shows the transaction's total before the adjust.
                initAddOrderLog(initOperatorName, "procssingPayment=T:" & initTerminalInfo.vTerminalNo, initCreditCardTran.vOrderID, "AddTip:OrderInvoice#" & initCreditCardTran.vOrderInvoiceNo & "/Total:" & initCreditCardTran.vAmountTotal, True, initTerminalInfo.vTerminalNo)
                Dim result As ExecutionResult = New ExecutionResult()
                Dim posLinkTransactionR As New posLinkTransactionData
                ' Only credit and debit transactions are adjusted. Any other tender type sends
                ' nothing and fails with the fresh result.
                If initCreditCardTran.vTenderType = defineVariable.paymentTenderType.credit Then 'if CreditCard
                    Dim creditReq = buildCreditRequest(amountInfo, accountInfo, checkInfo, traceInfo, avsInfo, cashierInfo, commercialInfo, motoECommerce, restaurant, hostGateway, transactionBehavior, original,
                                                     multiMerchant, fleetCard, TransType.ADJUST)
                    Dim creditRsp = New Transaction.DoCreditRsp()
                    result = _TerminalDebit.Transaction.DoCredit(creditReq, creditRsp)
                    If result.GetErrorCode() = ExecutionResult.Code.SUCCESS Then
                        posLinkTransactionR = GetResponse(creditRsp)
                    End If

                ElseIf initCreditCardTran.vTenderType = defineVariable.paymentTenderType.debit Then
                    Dim debitReq = buildDebitRequest(amountInfo, accountInfo, checkInfo, traceInfo, avsInfo, cashierInfo, commercialInfo, motoECommerce, restaurant, hostGateway, transactionBehavior, original,
                                                     multiMerchant, fleetCard, TransType.ADJUST)
                    Dim debitR = New Transaction.DoDebitRsp()
                    result = _TerminalDebit.Transaction.DoDebit(debitReq, debitR)
                    If result.GetErrorCode() = ExecutionResult.Code.SUCCESS Then
                        posLinkTransactionR = GetResponse(debitR)
                    End If
                End If
                If result.GetErrorCode() <> ExecutionResult.Code.SUCCESS Then
                    ' The message names the terminal number before the SDK result.
                    errDisplayStr = errDisplayStr & "Terminal No:" & initTerminalInfo.vTerminalNo & vbCrLf & getTransactionResultMessage(result, posLinkTransactionR)

                    ' This jump bypasses the end log line inside the Try, so the order log holds
                    ' only the start line for this attempt.
                    GoTo Done
                End If


                ' Approval needs code "000000" and a positive approved amount. Anything else
                ' replaces errDisplayStr with the failure message.
                If result.GetErrorCode() = ExecutionResult.Code.SUCCESS And posLinkTransactionR.ResponseCode = "000000" And Val(posLinkTransactionR.AmountInformation.ApproveAmount) > 0 Then
                    With initCreditCardTran
                        ' When the terminal returns no auth code, the answer is accepted only if
                        ' its ECR reference equals the transaction's invoice number.
                        If posLinkTransactionR.HostInformation.AuthCode.Trim = "" Then 'tip transaction didn't send the authcode back
                            ' The decoded ECR reference is rounded to six places and compared with
                            ' the stored invoice. With reformatting on, "1234d01" matches invoice
                            ' 1234.01.
                            If .vOrderInvoiceNo = myMathRound(getValidInvoiceNoFromECRRefNum(posLinkTransactionR.traceInformation.EcrRefNum, initTerminalInfo), 6) Then
                                isDoNotCheckAuthCode = True
                            Else
                                ' On this path the auth code test below can still pass when the
                                ' setting turns the check off.
                                errDisplayStr = errDisplayStr & "Not Match Order Invoice No" & vbCrLf & "Original Order Invoice No:" & initCreditCardTran.vOrderInvoiceNo & " V.S Return ECR RefNum:" & posLinkTransactionR.traceInformation.EcrRefNum
                            End If
                        End If
                        ' Otherwise the returned auth code must equal the original one, unless the
                        ' terminal setting turns this check off.
                        If .vApprovedNum = posLinkTransactionR.HostInformation.AuthCode Or isDoNotCheckAuthCode = True Then
                            ' The transaction type changes to add-tip, and the terminal's figures
                            ' replace the stored total and tip.
                            .vTransactionType = tranTypeCreditAddTip
                            .vOperatorName = initOperatorName
                            ' The transaction takes the new total and tip from the terminal, in
                            ' cents divided by 100.
                            .vAmountTotal = Val(posLinkTransactionR.AmountInformation.ApproveAmount) / 100
                            .vAmountTip = Val(posLinkTransactionR.AmountInformation.TipAmount) / 100
                            ' The host message of the adjust replaces that of the original sale.
                            .vResultMessage = posLinkTransactionR.HostInformation.HostResponseMessage
                            doneTransferSuccessAddTip = True
                            ' vIsPrintReceipt is left as it was. Only approval is set here.
                            .vIsApproved = True

                        Else
                            doneTransferSuccessAddTip = False
                            errDisplayStr = errDisplayStr & "Not Match Authcode" & vbCrLf & "Original AuthCode:" & initCreditCardTran.vApprovedNum & " V.S Return Authcode:" & posLinkTransactionR.HostInformation.AuthCode
                            ' The batch number saved in ExtData at the time of the sale is shown
                            ' next to the batch the adjust reports.
                            errDisplayStr = errDisplayStr & vbCrLf & "The Original Tran Batch Num:" & getSingleTagXml(initCreditCardTran.vXmlTran, "BatchNum") & " V.S Return Tran Batch Num:" & posLinkTransactionR.HostInformation.BatchNumber
                        End If
                    End With
                Else
                    ' This replaces, not appends, any earlier text, so only the refusal message
                    ' remains.
                    errDisplayStr = getTransactionResultMessage(result, posLinkTransactionR)
                End If
                Dim serializedString As String = SerializeAnObject(posLinkTransactionR)
                serializedString = serializedString.Replace("&lt;", "<")
                serializedString = serializedString.Replace("&gt;", ">")
                ' The end line shows the total as it stands after the update above.
                initAddOrderLog(initOperatorName, "endProcssingPayment=T:" & initTerminalInfo.vTerminalNo, initCreditCardTran.vOrderID, "AddTip:OrderInvoice#" & initCreditCardTran.vOrderInvoiceNo & "/Total:" & initCreditCardTran.vAmountTotal & " /Done:" & doneTransferSuccessAddTip & vbCrLf & serializedString, True, initTerminalInfo.vTerminalNo)

            Catch ex As Exception
                initAddOrderLog(initOperatorName, "endProcssingPayment=T:" & initTerminalInfo.vTerminalNo, initCreditCardTran.vOrderID, "AddTip:OrderInvoice#" & initCreditCardTran.vOrderInvoiceNo & "/Total:" & initCreditCardTran.vAmountTotal & " /Done:" & doneTransferSuccessAddTip & vbCrLf & ex.Message, True, initTerminalInfo.vTerminalNo)
                ' The stack trace is included, so vErrorMessage gets the full exception text.
                errDisplayStr = ex.Message & Environment.NewLine & ex.StackTrace

            End Try
        End If
Done:
        ' vErrorMessage is written only when there is text. An approved adjust leaves any older
        ' message in place.
        If errDisplayStr <> "" Then
            initCreditCardTran.vErrorMessage = errDisplayStr
        End If
        ' A configured serial with a failed adjust and no message is not possible here, because
        ' every failure path sets errDisplayStr.
        Return doneTransferSuccessAddTip
    End Function
    ''' <summary>
    ''' Shows four tip buttons on the terminal and returns the chosen amount. -1 means nothing was
    ''' chosen or the call failed, with a message only when the call failed. -2 is returned for a
    ''' button configured as "Other".
    ''' </summary>
    Function getPosLinkTipSelectionAmount(ByVal initTotalAmount As Double, Optional ByVal initTerminalInfo As terminalInfo = Nothing, Optional ByRef initErrorMessage As String = "", Optional initReportStatusForCC As reportStatusForCC = Nothing) As Double
        ' -1 is the starting value. Any path that does not reach a recognised button keeps it.
        Dim resultDouble As Double = -1
        Dim errString As String = ""
        Dim terminalInfoTable = initTerminalInfo
        Try
            Dim button1 As New buttonLayout
            Dim button2 As New buttonLayout
            Dim button3 As New buttonLayout
            Dim button4 As New buttonLayout


            ' The four buttons are always shown, even when fewer values are meaningful. A fifth
            ' configured value is never used.
            Dim buttonList() As buttonLayout = New buttonLayout() {button1, button2, button3, button4}
            Dim stringResult As String()
            ' Totals at or above the threshold use the percentage list. Smaller totals use the
            ' fixed-amount list.
            If initTotalAmount >= terminalInfoTable.vUseTipPercentageIfEqualGreatAmount Then
                ' Split on "," keeps spaces around entries. " 18%" still contains "%" and still
                ' reads as a percentage.
                stringResult = terminalInfoTable.vPOSPoslinkTipPercentageStr.Split(",")
            Else
                stringResult = terminalInfoTable.vPOSPoslinkTipAmountStr.Split(",")
            End If
            ' The setting needs at least four comma-separated entries. Only the first four are
            ' used.
            If stringResult.Count < 4 Then
                ' A list shorter than four ends the dialog before any connection is opened, and
                ' the sale stops on this message.
                errString = "POS Tip Amount is Not Setup Yet"
                GoTo done
            End If
            buttonList(0).vStrTip = stringResult(0)
            buttonList(1).vStrTip = stringResult(1)
            buttonList(2).vStrTip = stringResult(2)
            buttonList(3).vStrTip = stringResult(3)

            ' The number shown on each button counts only the filled entries, so the first filled
            ' entry shows "1)".
            Dim idx As Integer = 1
            For Each buttonItem In buttonList
                If buttonItem.vStrTip <> "" Then
                    ' Any entry containing "%" is treated as a percentage wherever the sign
                    ' appears.
                    If buttonItem.vStrTip.Contains("%") = True Then
                        ' A percentage entry is applied to the total and rounded to cents. If
                        ' getPercentageOff gives 18 for "18%", a total of 80.00 offers 14.40.
                        Dim percentage As Double = initTotalAmount * myMathRound(Val(getPercentageOff(buttonItem.vStrTip)) / 100, 5)
                        ' The offered amount is rounded to cents, and that rounded value is what
                        ' the sale uses as the tip.
                        buttonItem.vTotalPrice = myMathRound(percentage, 2)
                        buttonItem.vName(0) = idx & ") " & vbCrLf & " " & buttonItem.vStrTip & "=" & FormatCurrency(buttonItem.vTotalPrice)
                    Else
                        ' A fixed entry is read with Val, so "2.5" offers 2.50 and text that is
                        ' not a number offers 0.00, which shows "No Tip".
                        buttonItem.vTotalPrice = myMathRound(Val(buttonItem.vStrTip), 2)
                        buttonItem.vName(0) = idx & ") " & vbCrLf & "   " & FormatCurrency(buttonItem.vTotalPrice)
                    End If
                    ' A configured value of 0 shows "No Tip" and -2 shows "Other". The value
                    ' itself is what gets returned.
                    If buttonItem.vTotalPrice = 0 Then
                        ' A percentage of "0%" also gives 0 and shows "No Tip".
                        buttonItem.vName(0) = idx & ") " & vbCrLf & "  No Tip"
                    ElseIf buttonItem.vTotalPrice = -2 Then
                        ' Only exactly -2 shows "Other". The sale then opens free tip entry.
                        buttonItem.vName(0) = idx & ") " & vbCrLf & "   Other"
                    End If
                    ' Empty entries do not advance the numbering shown on the buttons.
                    idx = idx + 1
                End If

            Next

            Dim result = New ExecutionResult()
            Dim req As New Form.ShowDialogReq()
            Dim rsp As New Form.ShowDialogRsp()
            ' On terminals with a serial of 10 or more characters, models other than "PaxAndroid"
            ' get the "\3" prefix on the title and every button. Shorter serials never get it.
            If initTerminalInfo.vPosLinkDeviceSn.Length >= 10 Then
                ' The model check ignores case, so "paxandroid" also skips the prefix.
                If initTerminalInfo.vPosLinkDeviceModel.ToLower = "PaxAndroid".ToLower Then
                    req.Title = FormatCurrency(initTotalAmount) & " For Tip"
                    req.ButtonName1 = buttonList(0).vName(0).Replace(vbCrLf, "")
                    req.ButtonName2 = buttonList(1).vName(0).Replace(vbCrLf, "")
                    req.ButtonName3 = buttonList(2).vName(0).Replace(vbCrLf, "")
                    req.ButtonName4 = buttonList(3).vName(0).Replace(vbCrLf, "")
                Else
                    ' The title shows the amount the percentages were taken on, which is the
                    ' caller's amount and not the order total.
                    req.Title = "\3" & FormatCurrency(initTotalAmount) & " For Tip"
                    req.ButtonName1 = "\3" & buttonList(0).vName(0).Replace(vbCrLf, "")
                    req.ButtonName2 = "\3" & buttonList(1).vName(0).Replace(vbCrLf, "")
                    req.ButtonName3 = "\3" & buttonList(2).vName(0).Replace(vbCrLf, "")
                    req.ButtonName4 = "\3" & buttonList(3).vName(0).Replace(vbCrLf, "")
                End If
            Else
                ' Serials shorter than ten characters get plain text whatever the model.
                req.Title = FormatCurrency(initTotalAmount) & " For Tip"
                req.ButtonName1 = buttonList(0).vName(0).Replace(vbCrLf, "")
                req.ButtonName2 = buttonList(1).vName(0).Replace(vbCrLf, "")
                req.ButtonName3 = buttonList(2).vName(0).Replace(vbCrLf, "")
                req.ButtonName4 = buttonList(3).vName(0).Replace(vbCrLf, "")

            End If
            ' The dialog timeout is the connection timeout divided by 100, so a setting of 12000
            ' gives 120.
            req.Timeout = terminalInfoTable.vPosLinkTimeOut / 100
            ' The screen offers a cancel button while the customer chooses, which CCTerminalCancel
            ' serves through lastTerminal.
            If Not initReportStatusForCC Is Nothing Then
                initReportStatusForCC("Please Select Tip", True)
            End If
            ' The dialog opens its own connection, which becomes lastTerminal, so a cancel from
            ' the screen reaches this dialog.
            result = getPosLinkTerminal(initTerminalInfo).Form.ShowDialog(req, rsp)
            Dim posLinkTransactionR As New posLinkTransactionData
            If result.GetErrorCode() = ExecutionResult.Code.SUCCESS Then
                posLinkTransactionR = GetResponse(rsp)
            Else
                ' An SDK failure sets a message, and the sale treats it as a failed payment rather
                ' than as no choice.
                errString = errString & getTransactionResultMessage(result, posLinkTransactionR)
                GoTo done
            End If

            ' A response code other than "000000" also sets a message, so the sale stops with that
            ' message instead of treating it as no choice.
            If result.GetErrorCode() = ExecutionResult.Code.SUCCESS And rsp.ResponseCode = "000000" Then
                ' Any button number other than 1 to 4 leaves the result at -1.
                Dim proceedOption As String = rsp.ButtonNumber
                ' The button number is compared as text, so "01" matches no case and leaves -1.
                Select Case proceedOption
                    Case "1"
                        resultDouble = buttonList(0).vTotalPrice
                    Case "2"
                        resultDouble = buttonList(1).vTotalPrice
                    Case "3"
                        resultDouble = buttonList(2).vTotalPrice
                    Case "4"
                        resultDouble = buttonList(3).vTotalPrice
                End Select
            Else
                ' errString is replaced here, not appended.
                errString = getTransactionResultMessage(result, posLinkTransactionR)
            End If

        Catch ex As Exception

        End Try
done:
        ' The ByRef message is always written, and an empty one tells the sale that nothing
        ' failed.
        initErrorMessage = errString
        ' A swallowed exception, such as an unknown comm type, returns -1 with an empty message,
        ' which the sale treats as no choice.
        Return resultDouble
    End Function

    ''' <summary>
    ''' Lets the customer type a tip on the terminal. It returns the amount, or -1 when the entry
    ''' was cancelled or failed.
    ''' </summary>
    Function getPosLinkInputTipAmount(ByVal initTotalAmount As Double, Optional ByVal initTerminalInfo As terminalInfo = Nothing, Optional ByRef initErrorMessage As String = "", Optional initReportStatusForCC As reportStatusForCC = Nothing) As Double
        ' -1 is returned for every cancelled, failed or swallowed entry.
        Dim resultDouble As Double = -1
        Dim errString As String = ""
        Dim terminalInfoTable = initTerminalInfo
        Try
            Dim result = New ExecutionResult()
            Dim req As New Form.InputTextReq()
            Dim rsp As New Form.InputTextRsp()
            req.Title = "Enter Tip"
            ' The terminal accepts a decimal entry. The text it returns is read as cents below.
            req.InputType = Form.InputTextReq.InputTypeCode.DECIMAL
            ' The entry timeout follows the same rule as the tip dialog: the connection timeout
            ' divided by 100.
            req.Timeout = terminalInfoTable.vPosLinkTimeOut / 100
            req.ContinuousScreen = "1"
            If Not initReportStatusForCC Is Nothing Then
                ' The status shows "Enter Tip" with a cancel button for as long as the entry is
                ' open.
                initReportStatusForCC(req.Title, True)
            End If
            ' A new connection replaces lastTerminal, so a cancel reaches this entry screen.
            result = getPosLinkTerminal(terminalInfoTable).Form.InputText(req, rsp)
            Dim posLinkTransactionR As New posLinkTransactionData
            If result.GetErrorCode() = ExecutionResult.Code.SUCCESS Then
                posLinkTransactionR = GetResponse(rsp)
            Else
                errString = errString & getTransactionResultMessage(result, posLinkTransactionR)
                GoTo done
            End If

            ' A non-"000000" code with SDK success sets a message and leaves the result at -1.
            If result.GetErrorCode() = ExecutionResult.Code.SUCCESS And rsp.ResponseCode = "000000" Then

                ' The typed text is read as cents, so "550" becomes 5.50.
                resultDouble = myMathRound(Val(rsp.Text) / 100, 2)

            Else
                ' The message is appended to any text already gathered.
                errString = errString & getTransactionResultMessage(result, posLinkTransactionR)
            End If
        Catch ex As Exception
        End Try
done:
        ' The message is always written back, and is empty when the entry succeeded or the call
        ' threw.
        initErrorMessage = errString
        Return resultDouble

    End Function
    ''' <summary>
    ''' Reads the terminal's running credit, debit and EBT totals without closing the batch. Errors
    ''' go to vErrorMsg.
    ''' </summary>
    Function posLinkTotalCloseBatchQuery(initOperatorName As String, initTerminalInfo As terminalInfo) As closeBatchData
        ' A fresh closeBatchData is returned even on failure, with only vErrorMsg set.
        Dim result As New closeBatchData
        Dim tempErrstring As String = ""
        Try

            Dim _Terminal As Terminal = getPosLinkTerminal(initTerminalInfo)

            Dim req As New Report.LocalTotalReportReq()
            ' The request names the credit EDC type, yet the debit and EBT totals in the response
            ' are read as well.
            req.EdcType = EdcType.CREDIT
            Dim rsp As New Report.LocalTotalReportRsp()
            Dim res = New ExecutionResult()
            Dim posLinkTransactionR As New posLinkTransactionData
            res = _Terminal.Report.LocalTotalReport(req, rsp)
            If res.GetErrorCode() = ExecutionResult.Code.SUCCESS Then
                posLinkTransactionR = GetResponse(rsp)
            Else
                tempErrstring = tempErrstring & getTransactionResultMessage(res, posLinkTransactionR)
                GoTo done
            End If

            If res.GetErrorCode() = ExecutionResult.Code.SUCCESS And rsp.ResponseCode = "000000" Then
                With result
                    ' vIsClosed is True for a successful query too, even though no batch was
                    ' closed.
                    .vIsClosed = True
                    ' A totals query has no batch number, so it is left empty.
                    .vBatchNo = ""
                    ' Count is sales plus returns.
                    .vCreditCount = myMathRound(Val(rsp.Totals.CreditTotals.SaleCount) + Val(rsp.Totals.CreditTotals.ReturnCount), 2)
                    ' Settled is sales minus returns, in cents divided by 100. Sale amount "12000"
                    ' and return amount "2500" give "95.00".
                    .vCreditSettled = (myMathRound(Val(rsp.Totals.CreditTotals.SaleAmount) / 100 - Val(rsp.Totals.CreditTotals.ReturnAmount) / 100, 2)).ToString("0.00")
                    ' The result and submitted fields are blank for every group in a query.
                    .vCreditResultMessage = ""
                    .vCreditSubmitted = ""

                    .vDebitResultMessage = ""

                    .vDebitSubmitted = ""

                    ' Debit follows the credit rule: count is sales plus returns, and settled is
                    ' sales minus returns in currency units.
                    .vDebitCount = myMathRound(Val(rsp.Totals.DebitTotals.SaleCount) + Val(rsp.Totals.DebitTotals.ReturnCount), 2)
                    .vDebitSettled = (myMathRound(Val(rsp.Totals.DebitTotals.SaleAmount) / 100 - Val(rsp.Totals.DebitTotals.ReturnAmount) / 100, 2)).ToString("0.00")

                    .vGiftSubmitted = ""

                    .vGiftSettled = ""

                    .vGiftCount = ""

                    ' EBT follows the same rule. Gift fields stay blank because the report has no
                    ' gift totals read here.
                    .vEBTCount = myMathRound(Val(rsp.Totals.EbtTotals.SaleCount) + Val(rsp.Totals.EbtTotals.ReturnCount), 2)
                    .vEBTSettled = (myMathRound(Val(rsp.Totals.EbtTotals.SaleAmount) / 100 - Val(rsp.Totals.EbtTotals.ReturnAmount) / 100, 2)).ToString("0.00")

                    .vEBTSubmitted = ""

                    ' The net figures add the three card groups.
                    .vNetCount = myMathRound(Val(.vCreditCount) + Val(.vDebitCount) + Val(.vEBTCount), 2)
                    ' With credit 95.00, debit 20.00 and EBT 0.00, the net settled is "115.00".
                    .vNetSettled = myMathRound(Val(.vCreditSettled) + Val(.vDebitSettled) + Val(.vEBTSettled), 2).ToString("0.00")

                    .vNetResultMessage = ""

                End With

            Else
                tempErrstring = tempErrstring & getTransactionResultMessage(res, posLinkTransactionR)

            End If
        Catch ex As Exception
            ' The stack trace is included in vErrorMsg for exceptions.
            tempErrstring = tempErrstring & ex.Message & vbCrLf & ex.StackTrace
        End Try
done:
        ' vErrorMsg is always written, and is empty on success.
        result.vErrorMsg = tempErrstring

        Return result
    End Function
    ''' <summary>
    ''' Closes the batch on the terminal and returns its totals. Errors go to vErrorMsg.
    ''' </summary>
    Function posLinkCloseBatch(ByVal initOperatorName As String, Optional ByVal initTerminalInfo As terminalInfo = Nothing) As closeBatchData
        Dim result As New closeBatchData
        Dim tempErrstring As String = ""
        Try
            Dim _Terminal As Terminal = getPosLinkTerminal(initTerminalInfo)

            Dim req As New Batch.BatchCloseReq()
            Dim rsp As New Batch.BatchCloseRsp()
            Dim res = New ExecutionResult()
            ' The batch is closed on the terminal before its totals are read, so a failure reading
            ' the totals does not undo the close.
            res = _Terminal.Batch.BatchClose(req, rsp)
            Dim posLinkTransactionR As New posLinkTransactionData
            If res.GetErrorCode() = ExecutionResult.Code.SUCCESS Then
                ' GetResponse for a batch close calls ToString on every host field. A missing
                ' field throws here into the Catch.
                posLinkTransactionR = GetResponse(rsp)
            Else

                tempErrstring = tempErrstring & getTransactionResultMessage(res, posLinkTransactionR)
                GoTo done
            End If

            If res.GetErrorCode() = ExecutionResult.Code.SUCCESS And rsp.ResponseCode = "000000" Then
                With result
                    ' TotalCount and TotalAmount arrive as "="-separated lists, read here as
                    ' credit, debit and EBT in that order. "5=2=0" gives 5 credit, 2 debit and 0
                    ' EBT. Fewer than three parts throws, and the exception ends up in vErrorMsg.
                    Dim EMVTotalCountWithoutComma As String() = rsp.TotalCount.Split("=")
                    ' TotalAmount follows the same order. "12000=2500=0" gives 120.00 credit,
                    ' 25.00 debit and 0.00 EBT.
                    Dim EMVTotalAmountWithoutComma As String() = rsp.TotalAmount.Split("=")
                    .vIsClosed = True
                    ' The batch number comes from the host group of the close response.
                    .vBatchNo = rsp.HostInformation.BatchNumber
                    ' The count is stored as the text part itself, without Val, so "5" stays "5".
                    .vCreditCount = EMVTotalCountWithoutComma(0)
                    .vCreditSettled = (myMathRound(Val(EMVTotalAmountWithoutComma(0)) / 100, 2)).ToString("0.00")
                    .vCreditResultMessage = ""
                    .vCreditSubmitted = ""


                    .vDebitSettled = (myMathRound(Val(EMVTotalAmountWithoutComma(1)) / 100, 2)).ToString("0.00")
                    .vDebitCount = EMVTotalCountWithoutComma(1)

                    .vDebitResultMessage = ""

                    .vDebitSubmitted = ""


                    .vEBTCount = EMVTotalCountWithoutComma(2)
                    .vEBTSettled = (myMathRound(Val(EMVTotalAmountWithoutComma(2)) / 100, 2)).ToString("0.00")
                    .vEBTSubmitted = ""

                    ' Net count and net settled add the three groups. With the amounts above, net
                    ' settled is "145.00".
                    .vNetCount = myMathRound(Val(.vCreditCount) + Val(.vDebitCount) + Val(.vEBTCount), 2)
                    .vNetSettled = myMathRound(Val(.vCreditSettled) + Val(.vDebitSettled) + Val(.vEBTSettled), 2).ToString("0.00")
                    .vNetResultMessage = ""
                End With

            Else
                tempErrstring = tempErrstring & getTransactionResultMessage(res, posLinkTransactionR)

            End If
        Catch ex As Exception
            ' The message and stack trace are joined with no line break between them.
            tempErrstring = tempErrstring & ex.Message & ex.StackTrace
        End Try
done:
        result.vErrorMsg = tempErrstring
        Return result
    End Function

    ''' <summary>
    ''' Reads the last batch close from the terminal's history. Its totals are reported the same way
    ''' as posLinkCloseBatch.
    ''' </summary>
    Function posLinkHistoryQuery(ByVal initOperatorName As String, Optional ByVal initTerminalInfo As terminalInfo = Nothing) As closeBatchData
        Dim result As New closeBatchData
        Dim tempErrstring As String = ""
        Try
            Dim _Terminal As Terminal = getPosLinkTerminal(initTerminalInfo)

            Dim rsp As New Report.HistoryReportRsp()
            Dim res = New ExecutionResult()
            Dim posLinkTransactionR As New posLinkTransactionData
            ' The history report takes no request object and returns the last batch close.
            res = _Terminal.Report.HistoryReport(rsp)
            If res.GetErrorCode() = ExecutionResult.Code.SUCCESS Then
                posLinkTransactionR = GetResponse(rsp)
            Else

                tempErrstring = tempErrstring & getTransactionResultMessage(res, posLinkTransactionR)
                GoTo done
            End If

            If res.GetErrorCode() = ExecutionResult.Code.SUCCESS And rsp.ResponseCode = "000000" Then
                With result


                    ' vIsClosed marks the history result as a close, the same as a real batch
                    ' close.
                    .vIsClosed = True
                    ' The terminal time is kept next to the POS time at which it was read.
                    .vCloseBatchTime = getTimeStampFromPosLink(rsp.TimeStamp)
                    ' The POS time of reading is stored next to the terminal time, so the two can
                    ' be compared.
                    .vCloseBatchTimePosTime = Date.Now
                    ' The batch number is taken from the top level of the history response.
                    .vBatchNo = rsp.BatchNumber

                    ' The credit count is read with Val, while the debit and EBT counts below are
                    ' assigned as returned.
                    .vCreditCount = Val(rsp.EdcTotalCount.CreditCount)
                    .vCreditSettled = myMathRound(Val(rsp.EdcTotalAmount.CreditAmount) / 100, 2)
                    .vCreditResultMessage = ""
                    .vCreditSubmitted = ""

                    .vDebitResultMessage = ""
                    .vDebitSubmitted = ""

                    .vDebitCount = rsp.EdcTotalCount.DebitCount
                    .vDebitSettled = myMathRound(Val(rsp.EdcTotalAmount.DebitAmount) / 100, 2)

                    .vGiftSubmitted = ""

                    .vGiftSettled = ""

                    .vGiftCount = ""


                    .vEBTCount = rsp.EdcTotalCount.EbtCount
                    .vEBTSettled = myMathRound(Val(rsp.EdcTotalAmount.EbtAmount) / 100, 2)
                    .vEBTSubmitted = ""

                    .vNetCount = myMathRound(Val(.vCreditCount) + Val(.vDebitCount) + Val(.vEBTCount), 2)
                    ' Net settled here is a number rounded to two places, without the "0.00" text
                    ' format the other two functions use.
                    .vNetSettled = myMathRound(Val(.vCreditSettled) + Val(.vDebitSettled) + Val(.vEBTSettled), 2)
                    .vNetResultMessage = ""
                    ' Type 3 marks this result as a history close batch.
                    .vType = 3 'history close batch

                End With

            Else
                tempErrstring = tempErrstring & getTransactionResultMessage(res, posLinkTransactionR)

            End If

        Catch ex As Exception
            tempErrstring = tempErrstring & ex.Message & vbCrLf & ex.StackTrace
        End Try
done:
        result.vErrorMsg = tempErrstring
        Return result
    End Function
    ''' <summary>
    ''' Prints the given data on the terminal. It returns True only when the SDK call succeeds and
    ''' the response code is "000000". Any error is shown through the alert delegate when one is
    ''' given.
    ''' </summary>
    Function poslinkPrint(ByVal initPrintData As String, ByVal initPrintCopy As Integer, ByVal initTerminalInfo As terminalInfo, Optional ByRef initErrorMsg As String = "", Optional ByVal initAlertDisplayDel As displayAlertDelegate = Nothing) As Boolean
        Dim result As Boolean = False
        Dim errString As String = ""
        Dim errOptionalDisplay As displayAlertDelegate = initAlertDisplayDel
        Try

            Dim res = New ExecutionResult()
            Dim _Terminal As Terminal = getPosLinkTerminal(initTerminalInfo)
            Dim require As New Device.PrinterReq
            ' The number of copies and the data are passed to the terminal as given.
            require.PrintCopy = initPrintCopy
            require.PrintData = initPrintData
            Dim rsp As New Device.PrinterRsp
            res = _Terminal.Device.Printer.Print(require, rsp)
            Dim posLinkTransactionR As New posLinkTransactionData
            If res.GetErrorCode() = ExecutionResult.Code.SUCCESS Then
                posLinkTransactionR = GetResponse(rsp)
                ' SDK success alone is not enough. The response code must also be "000000".
                If rsp.ResponseCode = "000000" Then
                    result = True
                Else
                    errString = errString & getTransactionResultMessage(res, posLinkTransactionR)
                End If
            Else
                errString = errString & getTransactionResultMessage(res, posLinkTransactionR)

            End If

        Catch ex As Exception
            errString = errString & ex.Message & vbCrLf & ex.StackTrace

        End Try
        ' The ByRef message is always written and is empty on success.
        initErrorMsg = errString
        If errString <> "" And errOptionalDisplay IsNot Nothing Then
            ' The alert is shown only when there is an error and a delegate was passed. Title
            ' "Error" and button "Ok" are fixed.
            errOptionalDisplay.Invoke("Error", errString, "Ok")
        End If
        Return result
    End Function
    ''' <summary>
    ''' Expects a 14-character timestamp of year, month, day, hour, minute and second. The text is
    ''' rebuilt as "yyyy/MM/dd HH:mm:ss" and converted to a Date. Shorter or unparsable text returns
    ''' the default Date.
    ''' </summary>
    Function getTimeStampFromPosLink(ByVal initTimeStamp As String) As Date
        ' The default Date is returned when the text is too short or cannot be converted.
        Dim result As Date = Nothing
        Try
            ' The rebuilt text is converted to Date implicitly, so the conversion follows the
            ' current culture's parsing of "yyyy/MM/dd HH:mm:ss".
            result = initTimeStamp.Substring(0, 4) & "/" & initTimeStamp.Substring(4, 2) & "/" & initTimeStamp.Substring(6, 2) & " " & initTimeStamp.Substring(8, 2) & ":" & initTimeStamp.Substring(10, 2) & ":" & initTimeStamp.Substring(12, 2)
        Catch ex As Exception

        End Try
        Return result

    End Function
    Function getPoslinkLinkTransactionType(ByVal initTranType As Integer) As String
        ' The index is the row of posLinkTransType, not the TransType value. 1 gives "SALE", 16
        ' gives "VOID", and anything outside 0 to 39 throws.
        Return posLinkTransType(initTranType, 0).ToString.ToUpper
    End Function
    ''' <summary>
    ''' Returns -1 when no connection has been created yet. Otherwise it reports on the connection
    ''' opened most recently by any caller.
    ''' </summary>
    Function getCCTerminalReportStatus() As Integer
        Dim result As Integer
        If lastTerminal Is Nothing = False Then
            ' The status comes from the connection opened most recently, which may belong to
            ' another call than the one on screen.
            result = lastTerminal.GetReportStatus
        Else
            result = -1
        End If

        Return result
    End Function
    ''' <summary>
    ''' Cancels on the connection opened most recently, which is the one the payment currently in
    ''' progress uses only if no other call has opened a connection since.
    ''' </summary>
    Sub CCTerminalCancel()
        If lastTerminal IsNot Nothing Then
            ' Cancel goes to whichever connection is stored. A dialog opened by the tip functions
            ' replaces the sale's connection until the sale opens its own.
            lastTerminal.Cancel()
        End If
    End Sub
    ''' <summary>
    ''' With reformatting on, or when the caller forces it, the dot in the invoice number becomes
    ''' "d", so "1234.01" is sent as "1234d01". getValidInvoiceNoFromECRRefNum reverses this and
    ''' must use the same setting.
    ''' </summary>
    Public Function getValidECRRefNum(ByVal initInvoiceNo As String, ByVal initTerminalInfo As terminalInfo, Optional ByVal initIsOverSetting As Boolean = False) As String
        ' The invoice number arrives as text. A whole number such as 1234 passes through
        ' unchanged, because there is no dot to replace.
        Dim result As String = initInvoiceNo
        Dim isPosLinkUseReform As Boolean = initTerminalInfo.vPoslinkUseReformatInvoiceNoForECRNum
        If isPosLinkUseReform = True Or initIsOverSetting = True Then
            ' Every dot is replaced, so the result contains no dot whenever reformatting applies.
            result = result.Replace(".", "d")
        End If

        Return result
    End Function
    ''' <summary>
    ''' Builds a sale transaction straight from a terminal response, without validating it. It is
    ''' used for partial approvals before they are kept or voided.
    ''' </summary>
    Public Function buildCreditCardTranForPaymentResponse(ByRef initOrder As order, ByVal initUserID As String, ByVal initTotalAmount As Double, ByVal initTotalTip As Double, Optional ByVal initUniqueTranSID As String = "", Optional ByVal initServerID As String = "", Optional ByVal initCreditTran As creditCardTran = Nothing, Optional ByVal initTenderType As Integer = 0,
                                    Optional ByVal initDoNotShowCancelButton As Boolean = False, Optional ByVal initIsPrintToSelfOrderPrinter As Boolean = False, Optional ByVal initIsAllowOffline As Boolean = False,
                                     Optional ByVal initPaymentResponse As posLinkTransactionData = Nothing, Optional ByVal initPaymentRequest As Object = Nothing, Optional ByVal initTerminalInfo As terminalInfo = Nothing) As creditCardTran
        ' The response is used as given. A Nothing response makes the first field read throw to
        ' the caller.
        Dim posLinkRsp = initPaymentResponse
        Dim myThisOrder = initOrder
        Dim posLinkSignatureFile As String = strTempPath & "\" & "posLinkSignature"
        Dim resultCreditTran As New creditCardTran
        ' The placeholder is read only when initUniqueTranSID is not empty, for the card type and
        ' masked number.
        If initCreditTran Is Nothing = True Then initCreditTran = New creditCardTran

        With resultCreditTran
            .vID = buildNewID("c", "")
            .vTerminalNo = initTerminalInfo.vTerminalNo
            .vOrderInvoiceNo = initOrder.vInvoiceNo
            .vCreditSeq = 0
            .vOrderID = initOrder.vOrderID
            .vTransactionTime = Date.Now
            If initUniqueTranSID <> "" Then
                .vAccountCardType = initCreditTran.vAccountCardType
            Else
                ' An empty card type code gives "OtherCreditCard".
                .vAccountCardType = getPoslinkCardType(Val(posLinkRsp.accountInformation.CardType))
            End If

            .vApprovedNum = posLinkRsp.HostInformation.AuthCode
            .vBillName = posLinkRsp.accountInformation.CardHolder.Trim
            If initUniqueTranSID <> "" Then
                .vMaskAccount = initCreditTran.vMaskAccount
            Else
                .vMaskAccount = strDup(12, "*") & takeOrderFunction.getMaskCreditCard(posLinkRsp.accountInformation.Account)
            End If

            .vUniqueTranSID = posLinkRsp.traceInformation.RefNum
            ' The type is always sale, even when the response came from a different request.
            .vTransactionType = tranTypeCreditSale
            ' This is what the partial path reports as the amount the card covered.
            .vAmountTotal = Val(posLinkRsp.AmountInformation.ApproveAmount) / 100
            .vAmountTip = Val(posLinkRsp.AmountInformation.TipAmount) / 100

            ' The operator and reference get whatever the caller passes as initUserID. The sale
            ' passes the employee name here.
            .vOperatorName = initUserID
            .vTransactionReference = initUserID
            .vResultMessage = posLinkRsp.HostInformation.HostResponseMessage

            .vServerID = initServerID
            .vTenderType = initTenderType

            .vResultCode = posLinkRsp.ResponseCode


            .vHostCode = posLinkRsp.HostInformation.HostResponseCode

            .vTC = posLinkRsp.PaymentEmvTag.Tc

            .vAID = posLinkRsp.PaymentEmvTag.Aid

            .vTVR = posLinkRsp.PaymentEmvTag.Tvr

            .vIAD = posLinkRsp.PaymentEmvTag.Iad

            .vTSI = posLinkRsp.PaymentEmvTag.Tsi

            .vARC = posLinkRsp.PaymentEmvTag.Arc
            .vATC = posLinkRsp.PaymentEmvTag.Atc
            .vAPPLAB = posLinkRsp.PaymentEmvTag.AppLabel

            .vCardHolderVerificationMethod = getPosLinkTerminalCVMName(posLinkRsp.PaymentEmvTag.Cvm)
            'set Extra data
            Dim newPosLinkxmlTran As String = ""
            'ExtData
            '<BatchNum>000017</BatchNum>
            '</ExtData>

            updateAndAddFieldForXml(newPosLinkxmlTran, "BatchNum", posLinkRsp.HostInformation.BatchNumber, True)
            ' The batch number goes into ExtData the same way as on a full approval, so
            ' posLinkCreditCardAddTip can report it.
            updateAndAddFieldForXml(.vXmlTran, "ExtData", newPosLinkxmlTran, True)

            If initOrder.vOrderType = "Bar" Or initOrder.vOrderType = "DineIn" Then
                .vTableName = takeOrderFunction.getTableName(initOrder.vTables)
                .vTableGroupID = initOrder.vTableGroup
                .vTableGroupName = takeOrderFunction.getTableGroupName(initOrder.vTableGroup, 0)
            End If
            .vInitialOrderByID = initOrder.vInitialOrderBy
            .vInitialOrderByName = takeOrderFunction.getEmployeeName(initOrder.vInitialOrderBy, nameAction.firstAndInitalLastName)
            ' The result is not marked approved or printable here. vIsApproved and vIsPrintReceipt
            ' keep their creditCardTran defaults.
            updateAndAddFieldForXml(.vXmlTran, "multiGiftCardTranID", getSingleTagXml(initOrder.vXmlNote, "multiGiftCardTranID"), True)
            .vCreditSeq = 0
        End With
        ' Signature data is not stored on a transaction built here, even when the response carries
        ' it.
        Return resultCreditTran
    End Function


    ''' <summary>
    ''' Turns an ECR reference back into an invoice number: "1234d01" becomes 1234.01 when
    ''' reformatting is on. The value is rounded to 10 places before callers compare it with the
    ''' order's invoice.
    ''' </summary>
    Function getValidInvoiceNoFromECRRefNum(ByVal initECRRefNum As String, ByVal initTerminalInfo As terminalInfo, Optional ByVal initIsOverSetting As Boolean = False) As Double
        ' The reference arrives as text from the terminal. With reformatting off, it is read as it
        ' stands.
        Dim result As String = initECRRefNum
        Dim isPosLinkUseReform As Boolean = initTerminalInfo.vPoslinkUseReformatInvoiceNoForECRNum
        If isPosLinkUseReform = True Or initIsOverSetting = True Then
            ' Every "d" becomes a dot, so the reformatted value must contain only the one "d" that
            ' getValidECRRefNum wrote.
            result = result.Replace("d", ".")
        End If

        ' Val reads the leading number. With the setting on, "1234d01" gives 1234.01, and "" gives
        ' 0.
        Return myMathRound(Val(result), 10)
    End Function

End Module

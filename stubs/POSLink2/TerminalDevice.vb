' Stands in for the PAX card terminal itself (a device that cannot be had here). One terminal lives
' in this process for each port of this machine's address. It keeps the open batch (every payment
' since the last batch close, numbered from 1 in its reference numbers) and the last close, and
' answers each request from that request and that batch.
Imports POSLink2.Const

Namespace POSLink2
    Friend Class TerminalRecord
        Public RefNum As String
        Public TransactionType As TransType
        Public EdcType As EdcType
        ''' <summary>Approved amount in cents, tip included.</summary>
        Public Amount As Long
        Public Tip As Long
        Public EcrRefNum As String
        Public InvoiceNumber As String
        Public AuthCode As String
        Public CardNumber As String
        Public CardHolder As String
        Public TimeStamp As Date
        ''' <summary>The reference number of the payment a void undoes, or a return refunds.</summary>
        Public OrigRefNum As String
        Public IsVoided As Boolean
    End Class

    Friend Class TerminalDevice
        Public Const responseApproved As String = "000000"
        Public Const responseNoAnswer As String = "100001"
        Public Const responseNotAccepted As String = "100004"
        Public Const responseDuplicate As String = "100011"
        Public Const responseAlreadyVoided As String = "100021"
        Public Const responseNotFound As String = "100023"
        Public Const responseDeclined As String = "000100"

        Private Shared ReadOnly devices As New Dictionary(Of Integer, TerminalDevice)
        Private Shared ReadOnly randomNumber As New Random()
        Public ReadOnly Serial As String
        Public ReportStatus As Integer
        Public IsCancelled As Boolean
        ''' <summary>Card number and holder of the card waiting on the reader, or Nothing.</summary>
        Public PresentedCard As String()
        Private batchNumber As Integer = 1
        Private ReadOnly records As New List(Of TerminalRecord)
        Private lastCloseTime As Date
        Private lastCloseBatchNumber As Integer
        Private lastCloseTotals As Long()()

        Private Sub New(ByVal initPort As Integer)
            ' The serial is made from the port, so the terminal keeps it across runs.
            Serial = "53" & initPort.ToString("00000000")
        End Sub

        ''' <summary>The terminal at this address, or Nothing when the address is not this machine's.</summary>
        Public Shared Function Find(ByVal initIp As String, ByVal initPort As String) As TerminalDevice
            Dim port As Integer
            If Not {"127.0.0.1", "localhost", "::1"}.Contains(initIp) OrElse Not Integer.TryParse(initPort, port) OrElse port < 1 OrElse port > 65535 Then
                Return Nothing
            End If
            SyncLock devices
                If Not devices.ContainsKey(port) Then devices(port) = New TerminalDevice(port)
                Return devices(port)
            End SyncLock
        End Function

        ''' <summary>
        ''' A sale or return charges the presented card (a return with OrigRefNum refunds the card of
        ''' that payment); a void undoes the payment OrigRefNum names; an adjust puts a new tip on it.
        ''' </summary>
        Public Function Pay(ByVal initEdcType As EdcType, ByVal initRequest As Transaction.DoDebitReq, ByVal initResponse As Transaction.DoDebitRsp, ByVal initTimeoutSeconds As Integer) As String
            Dim trace As Util.TraceReq = initRequest.TraceInformation
            Dim original As TerminalRecord = records.Find(Function(r) trace.OrigRefNum <> "" AndAlso r.RefNum = trace.OrigRefNum)
            Dim record As TerminalRecord = Nothing
            Select Case initRequest.TransactionType
                Case TransType.SALE, TransType.RETURN
                    Dim amount As Long = CLng(Val(initRequest.AmountInformation.TransactionAmount))
                    Dim tip As Long = 0
                    If initRequest.TransactionType = TransType.SALE Then
                        tip = CLng(Val(initRequest.AmountInformation.TipAmount))
                        If initRequest.TransactionBehavior.TipRequestFlag = "1" Then
                            Dim tipText As String = AskCustomer("Tip in cents for " & amount & "?", initTimeoutSeconds)
                            If tipText IsNot Nothing AndAlso IsNumeric(tipText) Then tip = CLng(tipText)
                        End If
                        ' A sale repeating an open one (same ECR reference and amount) is refused
                        ' unless the request allows duplicates; the answer names the earlier one.
                        Dim earlier As TerminalRecord = records.Find(Function(r) r.TransactionType = TransType.SALE AndAlso Not r.IsVoided AndAlso r.EcrRefNum = trace.EcrRefNum AndAlso r.Amount = amount + tip)
                        If earlier IsNot Nothing AndAlso initRequest.AccountInformation.DupOverrideFlag <> "T" Then
                            initResponse.TraceInformation.RefNum = earlier.RefNum
                            initResponse.AccountInformation.Account = Right(earlier.CardNumber, 4)
                            Return Answer(initResponse, responseDuplicate, "DUP TRANSACTION")
                        End If
                    End If
                    If amount + tip <= 0 Then Return Answer(initResponse, responseNotAccepted, "INVALID AMOUNT")
                    Dim card As String() = PresentedCard
                    If trace.OrigRefNum <> "" AndAlso initRequest.TransactionType = TransType.RETURN Then
                        If original Is Nothing Then Return Answer(initResponse, responseNotFound, "TRANS NOT FOUND")
                        card = {original.CardNumber, original.CardHolder}
                    ElseIf card Is Nothing Then
                        Return Answer(initResponse, responseDeclined, "DECLINED")
                    Else
                        PresentedCard = Nothing
                    End If
                    record = New TerminalRecord With {.TransactionType = initRequest.TransactionType, .EdcType = initEdcType, .Amount = amount + tip, .Tip = tip,
                        .EcrRefNum = trace.EcrRefNum, .InvoiceNumber = trace.InvoiceNumber, .CardNumber = card(0), .CardHolder = card(1), .OrigRefNum = trace.OrigRefNum}
                Case TransType.VOID
                    If original Is Nothing Then Return Answer(initResponse, responseNotFound, "TRANS NOT FOUND")
                    If original.IsVoided Then Return Answer(initResponse, responseAlreadyVoided, "ALREADY VOIDED")
                    original.IsVoided = True
                    record = New TerminalRecord With {.TransactionType = If(original.TransactionType = TransType.RETURN, TransType.VOID_RETURN, TransType.VOID_SALE), .EdcType = original.EdcType,
                        .Amount = original.Amount, .Tip = original.Tip, .EcrRefNum = original.EcrRefNum, .InvoiceNumber = original.InvoiceNumber,
                        .CardNumber = original.CardNumber, .CardHolder = original.CardHolder, .OrigRefNum = original.RefNum}
                Case TransType.ADJUST
                    If original Is Nothing OrElse original.TransactionType <> TransType.SALE OrElse original.IsVoided Then Return Answer(initResponse, responseNotFound, "TRANS NOT FOUND")
                    Dim tip As Long = CLng(Val(initRequest.AmountInformation.TransactionAmount))
                    original.Amount = original.Amount - original.Tip + tip
                    original.Tip = tip
                    original.TimeStamp = Date.Now
                    Describe(original, initResponse.HostInformation, initResponse.AmountInformation, initResponse.AccountInformation, initResponse.TraceInformation)
                    initResponse.TransactionType = TransType.ADJUST
                    initResponse.PaymentTransInfo.Sn = Serial
                    Return Answer(initResponse, responseApproved, "OK")
                Case Else
                    Return Answer(initResponse, responseNotAccepted, "NOT SUPPORTED")
            End Select
            record.RefNum = (records.Count + 1).ToString
            record.AuthCode = randomNumber.Next(0, 1000000).ToString("000000")
            record.TimeStamp = Date.Now
            records.Add(record)
            Describe(record, initResponse.HostInformation, initResponse.AmountInformation, initResponse.AccountInformation, initResponse.TraceInformation)
            initResponse.TransactionType = record.TransactionType
            initResponse.Restaurant = initRequest.Restaurant
            initResponse.PaymentTransInfo.Sn = Serial
            Return Answer(initResponse, responseApproved, "OK")
        End Function

        ''' <summary>
        ''' Finds the open batch's records by OrigRefNum and/or EcrRefNum and EDC type, and answers
        ''' with the first of them and how many there are.
        ''' </summary>
        Public Function DetailReport(ByVal initRequest As Report.LocalDetailReportReq, ByVal initResponse As Report.LocalDetailReportRsp) As String
            Dim found = records.Where(Function(r) (initRequest.OrigRefNum = "" OrElse r.RefNum = initRequest.OrigRefNum) AndAlso (initRequest.EcrRefNum = "" OrElse r.EcrRefNum = initRequest.EcrRefNum) AndAlso
                                          (initRequest.EdcType = EdcType.ALL OrElse r.EdcType = initRequest.EdcType)).ToList()
            initResponse.TotalRecord = found.Count
            If found.Count = 0 Then Return Answer(initResponse, responseNotFound, "NOT FOUND")
            Describe(found(0), initResponse.HostInformation, initResponse.AmountInformation, initResponse.AccountInformation, initResponse.TraceInformation)
            initResponse.TransactionType = found(0).TransactionType
            initResponse.ReportTransInfo.Sn = Serial
            Return Answer(initResponse, responseApproved, "OK")
        End Function

        ''' <summary>Sale and return counts and amounts of the open batch, voided payments left out.</summary>
        Public Function TotalReport(ByVal initRequest As Report.LocalTotalReportReq, ByVal initResponse As Report.LocalTotalReportRsp) As String
            For Each edc In {EdcType.CREDIT, EdcType.DEBIT}
                If initRequest.EdcType <> EdcType.ALL AndAlso initRequest.EdcType <> edc Then Continue For
                Dim totals As Report.CardTotals = If(edc = EdcType.CREDIT, initResponse.Totals.CreditTotals, initResponse.Totals.DebitTotals)
                Dim sales = Kept(edc, TransType.SALE)
                Dim returns = Kept(edc, TransType.RETURN)
                totals.SaleCount = sales.Count.ToString
                totals.SaleAmount = sales.Sum(Function(r) r.Amount).ToString
                totals.ReturnCount = returns.Count.ToString
                totals.ReturnAmount = returns.Sum(Function(r) r.Amount).ToString
            Next
            Return Answer(initResponse, responseApproved, "OK")
        End Function

        ''' <summary>
        ''' Settles the open batch: counts (sales and returns) and net amounts (sales less returns)
        ''' per credit, debit and EBT, written "credit=debit=ebt". The batch is then emptied, its
        ''' reference numbers start again from 1 and the batch number goes up.
        ''' </summary>
        Public Function CloseBatch(ByVal initResponse As Batch.BatchCloseRsp) As String
            lastCloseTotals = New Long()() {Settled(EdcType.CREDIT), Settled(EdcType.DEBIT), New Long() {0, 0}}
            lastCloseTime = Date.Now
            lastCloseBatchNumber = batchNumber
            initResponse.TotalCount = String.Join("=", lastCloseTotals.Select(Function(t) t(0)))
            initResponse.TotalAmount = String.Join("=", lastCloseTotals.Select(Function(t) t(1)))
            initResponse.HostInformation.BatchNumber = batchNumber.ToString("000000")
            initResponse.HostInformation.HostResponseCode = "00"
            initResponse.HostInformation.HostResponseMessage = "BATCH CLOSED"
            records.Clear()
            batchNumber += 1
            Return Answer(initResponse, responseApproved, "OK")
        End Function

        ''' <summary>The totals of the last batch close.</summary>
        Public Function HistoryReport(ByVal initResponse As Report.HistoryReportRsp) As String
            If lastCloseTotals Is Nothing Then Return Answer(initResponse, responseNotFound, "NOT FOUND")
            initResponse.TimeStamp = lastCloseTime.ToString("yyyyMMddHHmmss")
            initResponse.BatchNumber = lastCloseBatchNumber.ToString("000000")
            initResponse.EdcTotalCount.CreditCount = lastCloseTotals(0)(0).ToString
            initResponse.EdcTotalCount.DebitCount = lastCloseTotals(1)(0).ToString
            initResponse.EdcTotalCount.EbtCount = lastCloseTotals(2)(0).ToString
            initResponse.EdcTotalAmount.CreditAmount = lastCloseTotals(0)(1).ToString
            initResponse.EdcTotalAmount.DebitAmount = lastCloseTotals(1)(1).ToString
            initResponse.EdcTotalAmount.EbtAmount = lastCloseTotals(2)(1).ToString
            Return Answer(initResponse, responseApproved, "OK")
        End Function

        ''' <summary>
        ''' Shows the prompt on the terminal's screen (standard output) and waits up to
        ''' initTimeoutSeconds for the customer's entry (a line on standard input). Returns Nothing
        ''' when nothing was entered in time or the wait was cancelled.
        ''' </summary>
        Public Function AskCustomer(ByVal initPrompt As String, ByVal initTimeoutSeconds As Integer) As String
            IsCancelled = False
            ReportStatus = 1
            Console.Out.WriteLine("[PAX " & Serial & "] " & initPrompt)
            Dim reading As Task(Of String) = Task.Run(Function() Console.In.ReadLine())
            Dim waited As Integer = 0
            While Not reading.Wait(100) AndAlso Not IsCancelled AndAlso waited < initTimeoutSeconds * 1000
                waited += 100
            End While
            ReportStatus = 0
            If reading.IsCompleted AndAlso Not IsCancelled Then Return reading.Result
            Return Nothing
        End Function

        ''' <summary>Prints the text on the terminal's printer (standard output); "\n" starts a new line.</summary>
        Public Function Print(ByVal initRequest As Device.PrinterReq, ByVal initResponse As Device.PrinterRsp) As String
            For copy As Integer = 1 To Math.Max(1, initRequest.PrintCopy)
                Console.Out.WriteLine("[PAX " & Serial & " printer, copy " & copy & "]")
                Console.Out.WriteLine(initRequest.PrintData.Replace("\n", Environment.NewLine))
            Next
            Return Answer(initResponse, responseApproved, "OK")
        End Function

        Private Function Kept(ByVal initEdcType As EdcType, ByVal initTransType As TransType) As List(Of TerminalRecord)
            Return records.FindAll(Function(r) r.EdcType = initEdcType AndAlso r.TransactionType = initTransType AndAlso Not r.IsVoided)
        End Function

        ''' <summary>{count, net amount in cents} of one EDC type in the open batch.</summary>
        Private Function Settled(ByVal initEdcType As EdcType) As Long()
            Dim sales = Kept(initEdcType, TransType.SALE)
            Dim returns = Kept(initEdcType, TransType.RETURN)
            Return {sales.Count + returns.Count, sales.Sum(Function(r) r.Amount) - returns.Sum(Function(r) r.Amount)}
        End Function

        Private Sub Describe(ByVal initRecord As TerminalRecord, ByVal initHost As Util.HostRsp, ByVal initAmount As Util.AmountRsp, ByVal initAccount As Util.AccountRsp, ByVal initTrace As Util.TraceRsp)
            initHost.HostResponseCode = "00"
            initHost.HostResponseMessage = "APPROVED"
            initHost.AuthCode = initRecord.AuthCode
            initHost.HostRefNum = initRecord.RefNum
            initHost.BatchNumber = batchNumber.ToString("000000")
            initAmount.ApproveAmount = initRecord.Amount.ToString
            initAmount.TipAmount = initRecord.Tip.ToString
            initAccount.Account = Right(initRecord.CardNumber, 4)
            initAccount.CardHolder = initRecord.CardHolder
            ' 1 Visa, 2 MasterCard, 3 Amex, 4 Discover, read from the card number's first digit.
            initAccount.CardType = " 4536".IndexOf(Left(initRecord.CardNumber, 1)).ToString
            initTrace.RefNum = initRecord.RefNum
            initTrace.EcrRefNum = initRecord.EcrRefNum
            initTrace.InvoiceNumber = initRecord.InvoiceNumber
            initTrace.TimeStamp = initRecord.TimeStamp.ToString("yyyyMMddHHmmss")
        End Sub

        Private Function Answer(ByVal initResponse As Object, ByVal initCode As String, ByVal initMessage As String) As String
            initResponse.ResponseCode = initCode
            initResponse.ResponseMessage = initMessage
            Return initCode
        End Function
    End Class
End Namespace

' The card terminal tests set the shared store settings, so they run alone.
<CollectionDefinition("PosLinkTerminal", DisableParallelization:=True)>
Public Class PosLinkTerminalCollection
End Class

''' <summary>
''' Every test in this class rebuilds the shared store settings and current terminal in newTerminal,
''' so the tests depend on the collection above running them one at a time.
''' </summary>
<Collection("PosLinkTerminal")>
Public Class PosLinkTerminalTests
    ''' <summary>
    ''' The log delegate ignores all of its arguments and returns an already completed task holding
    ''' True, so every log call from the payment and void code succeeds without recording anything.
    ''' </summary>
    Private ReadOnly myLog As PosLinkTerminal.addOrderLogPoslink = Function(employeeID, action, orderID, remark, isAddToLog, terminalNo) Task.FromResult(True)

    ''' <summary>
    ''' A terminal reached over TCP at this machine's address; each test takes its own port, so its
    ''' own terminal. The serial is read from the terminal and saved the way the settings keep it.
    ''' </summary>
    Private Shared Function newTerminal(initPort As String) As terminalInfo
        ' A fresh storeInfo replaces whatever an earlier test left behind, and its credit method
        ' is set to POSLink.
        defineVariable.restaurant = New storeInfo
        defineVariable.restaurant.vCreditCardMethod = defineVariable.creditMethod.POSLink
        Dim myTerminal As New terminalInfo
        myTerminal.vTerminalNo = 1
        myTerminal.vPosLinkCommType = "TCP"
        myTerminal.vPosLinkDestIP = "127.0.0.1"
        myTerminal.vPosLinkDestPort = initPort
        myTerminal.vPosLinkTimeOut = 30000
        ' The serial is asked of the terminal itself, so the connection settings above must be set
        ' first; the test with the port swap relies on this serial coming from the first port.
        myTerminal.vPosLinkDeviceSn = PosLinkTerminal.getPaxDeviceSerialNumber(myTerminal)
        ' The encrypted copy uses the serial both as the key for myRijndael and as the text it
        ' encrypts.
        myTerminal.vPosLinkDeviceSnEncrypt = New myRijndael(myTerminal.vPosLinkDeviceSn).Encrypt(myTerminal.vPosLinkDeviceSn)
        ' The terminal also becomes the current terminal in the shared settings, not only the
        ' returned object.
        defineVariable.rstTerminalInfo = myTerminal
        Return myTerminal
    End Function

    Private Shared Function newOrder(initInvoiceNo As Double, initTotal As Double) As order
        ' Each order's invoice number and total are overwritten after it is built, so sales can be
        ' told apart in the terminal's records, as when the second sale is later found by its
        ' invoice number 402.
        Dim myOrder As order = takeOrderFunction.buildNewOrder("1", defineVariable.orderTypePickUp)
        myOrder.vInvoiceNo = initInvoiceNo
        myOrder.vTotal = initTotal
        Return myOrder
    End Function

    Private Function pay(initTerminal As terminalInfo, initOrder As order, Optional initTenderType As defineVariable.paymentTenderType = defineVariable.paymentTenderType.credit) As Boolean
        ' The amount and tip come from the order itself, with employee "1" and blanks or Nothing
        ' elsewhere; on failure the reason is left in the order's vErrorMsg.
        Return takeOrderFunction.payByCreditCardSaleByOrder(initOrder, "1", initOrder.vTotal, initOrder.vTip, "", Nothing, initTenderType, "", initTerminal, myLog)
    End Function

    ''' <summary>The customer presents a Visa card, then the order is paid with it.</summary>
    Private Function sale(initTerminal As terminalInfo, initOrder As order, Optional initTenderType As defineVariable.paymentTenderType = defineVariable.paymentTenderType.credit) As Boolean
        ' The card is queued at the same host and port as the terminal before paying; without it
        ' the terminal declines, as the last test shows.
        POSLink2.CardReader.PresentCard("127.0.0.1", initTerminal.vPosLinkDestPort, "4111111111111111", "ANN LEE")
        Return pay(initTerminal, initOrder, initTenderType)
    End Function

    <Fact>
    Public Sub aCreditSaleAndAReturnAreApprovedForTheAmountsAsked()
        Dim myTerminal As terminalInfo = newTerminal("10101")
        Dim mySaleOrder As order = newOrder(101, 20.5)
        Dim myReturnOrder As order = newOrder(102, 5)

        Assert.True(sale(myTerminal, mySaleOrder), mySaleOrder.vErrorMsg)
        ' A second card is queued before the return, which is why the return reports MasterCard
        ' while the sale reports Visa.
        POSLink2.CardReader.PresentCard("127.0.0.1", "10101", "5500000000000004", "ANN LEE")
        ' The return amount is the order total of 5, and it goes through an instance method rather
        ' than the shared pay helper.
        Assert.True(New takeOrderFunction().payByOrderWithCreditReturn(myReturnOrder, "", "1", Nothing, defineVariable.paymentTenderType.credit, "", myTerminal, myLog), myReturnOrder.vErrorMsg)

        Dim mySale As creditCardTran = mySaleOrder.vOrderCreditCardTran
        Dim myReturn As creditCardTran = myReturnOrder.vOrderCreditCardTran
        Assert.Equal(defineVariable.tranTypeCreditSale, mySale.vTransactionType)
        Assert.Equal(20.5, mySale.vAmountTotal)
        Assert.Equal("Visa", mySale.vAccountCardType)
        Assert.EndsWith("1111", mySale.vMaskAccount)
        Assert.Equal(defineVariable.tranTypeCreditReturn, myReturn.vTransactionType)
        Assert.Equal(5.0, myReturn.vAmountTotal)
        Assert.Equal("MasterCard", myReturn.vAccountCardType)
        Assert.Equal(6, mySale.vApprovedNum.Length)
        Assert.Equal(6, myReturn.vApprovedNum.Length)
        ' Sale and return each get their own unique transaction ID.
        Assert.NotEqual(mySale.vUniqueTranSID, myReturn.vUniqueTranSID)
    End Sub

    <Fact>
    Public Sub anEarlierSaleIsVoidedOnceOnly()
        Dim myTerminal As terminalInfo = newTerminal("10102")
        Dim myOrder As order = newOrder(201, 12)
        Assert.True(sale(myTerminal, myOrder), myOrder.vErrorMsg)
        Dim mySale As creditCardTran = myOrder.vOrderCreditCardTran

        ' The void updates the same transaction object, turning its type into a void.
        Assert.True(PosLinkTerminal.posLinkCreditVoid(mySale, "Ann Lee", False, myTerminal, myLog), mySale.vErrorMessage)
        Assert.Equal(defineVariable.tranTypeCreditVoid, mySale.vTransactionType)
        ' After the void the open credit total is back to 0.00, so the voided sale no longer
        ' counts in the batch.
        Assert.Equal("0.00", PosLinkTerminal.posLinkTotalCloseBatchQuery("Ann Lee", myTerminal).vCreditSettled)

        ' Voiding the same transaction again fails, and the terminal's reason is written into that
        ' transaction's vErrorMessage.
        Assert.False(PosLinkTerminal.posLinkCreditVoid(mySale, "Ann Lee", False, myTerminal, myLog))
        Assert.Contains("ALREADY VOIDED", mySale.vErrorMessage)
    End Sub

    <Fact>
    Public Sub aDebitSaleIsApproved()
        Dim myTerminal As terminalInfo = newTerminal("10103")
        Dim myOrder As order = newOrder(301, 7.25)

        Assert.True(sale(myTerminal, myOrder, defineVariable.paymentTenderType.debit), myOrder.vErrorMsg)

        ' The debit tender is recorded as 1 in vTenderType.
        Assert.Equal(1, myOrder.vOrderCreditCardTran.vTenderType)
        Assert.Equal(7.25, myOrder.vOrderCreditCardTran.vAmountTotal)
    End Sub

    <Fact>
    Public Sub theReportsAndTheBatchCloseCountTheSalesSinceTheLastClose()
        Dim myTerminal As terminalInfo = newTerminal("10104")
        Assert.True(sale(myTerminal, newOrder(401, 20)))
        Assert.True(sale(myTerminal, newOrder(402, 10)))
        Assert.True(sale(myTerminal, newOrder(403, 7), defineVariable.paymentTenderType.debit))

        Dim myTotals As closeBatchData = PosLinkTerminal.posLinkTotalCloseBatchQuery("Ann Lee", myTerminal)
        ' Only the two credit sales are counted, 20 + 10 = 30.00; the 7 debit sale is left out.
        Assert.Equal("2", myTotals.vCreditCount)
        Assert.Equal("30.00", myTotals.vCreditSettled)
        ' Looking up with "2" returns the second sale, invoice 402 for 10.
        Dim mySecondSale As creditCardTran = PosLinkTerminal.posLinkGetDetailTransactionByCreditCardTran("1", "2", myTerminal)
        Assert.Equal(402, mySecondSale.vOrderInvoiceNo)
        Assert.Equal(10.0, mySecondSale.vAmountTotal)

        Dim myClose As closeBatchData = PosLinkTerminal.posLinkCloseBatch("Ann Lee", myTerminal)
        Assert.Equal("", myClose.vErrorMsg)
        ' The close reports the credit and debit sides separately, with amounts to two decimals.
        Assert.Equal({"2", "30.00", "1", "7.00"}, {myClose.vCreditCount, myClose.vCreditSettled, myClose.vDebitCount, myClose.vDebitSettled})
        Dim myHistory As closeBatchData = PosLinkTerminal.posLinkHistoryQuery("Ann Lee", myTerminal)
        ' The history holds the same batch number, but its amounts have no decimals, "30" and "7".
        Assert.Equal({myClose.vBatchNo, "2", "30", "1", "7"}, {myHistory.vBatchNo, myHistory.vCreditCount, myHistory.vCreditSettled, myHistory.vDebitCount, myHistory.vDebitSettled})
        ' Once the batch is closed, the open credit total starts again at 0.00.
        Assert.Equal("0.00", PosLinkTerminal.posLinkTotalCloseBatchQuery("Ann Lee", myTerminal).vCreditSettled)
    End Sub

    <Fact>
    Public Sub aTextIsPrintedOnTheTerminal()
        ' The error text starts as "unset", so the later check that it equals "" proves the print
        ' call cleared it.
        Dim myError As String = "unset"

        ' Visual Basic strings have no escape sequences, so "\n" here is a backslash followed by
        ' n.
        Assert.True(PosLinkTerminal.poslinkPrint("Table 4\nThank you", 1, newTerminal("10105"), myError))
        Assert.Equal("", myError)
    End Sub

    <Fact>
    Public Sub aRetriedSaleTakesTheEarlierApprovalFromTheTerminalInsteadOfChargingAgain()
        Dim myTerminal As terminalInfo = newTerminal("10107")
        Dim myOrder As order = newOrder(701, 15)
        Assert.True(sale(myTerminal, myOrder))
        Dim myFirstSale As creditCardTran = myOrder.vOrderCreditCardTran

        ' The same order is paid again with the card presented again; the same transaction ID and
        ' a credit count of 1 show that the terminal was not charged twice.
        Assert.True(sale(myTerminal, myOrder), myOrder.vErrorMsg)

        Assert.Equal(myFirstSale.vUniqueTranSID, myOrder.vOrderCreditCardTran.vUniqueTranSID)
        Assert.Equal("1", PosLinkTerminal.posLinkTotalCloseBatchQuery("Ann Lee", myTerminal).vCreditCount)
    End Sub

    <Fact>
    Public Sub aSaleApprovedByAnotherTerminalThanTheConfiguredOneIsVoided()
        Dim myTerminal As terminalInfo = newTerminal("10108")
        Dim myOrder As order = newOrder(801, 11)
        ' The settings keep this terminal's serial, but the port now leads to another terminal.
        myTerminal.vPosLinkDestPort = "10109"

        Assert.False(sale(myTerminal, myOrder))

        Assert.Contains("Pos Link SN is not match", myOrder.vErrorMsg)
        ' The payment fails, but the approval the other terminal gave is voided and stays attached
        ' to the order, leaving a count of 0.
        Assert.Equal(defineVariable.tranTypeCreditVoid, myOrder.vOrderCreditCardTran.vTransactionType)
        Assert.Equal("0", PosLinkTerminal.posLinkTotalCloseBatchQuery("Ann Lee", myTerminal).vCreditCount)
    End Sub

    <Fact>
    Public Sub aSaleTheTerminalDeclinesOrCannotReachLeavesTheOrderUnpaidWithTheReason()
        Dim myTerminal As terminalInfo = newTerminal("10106")
        Dim myDeclinedOrder As order = newOrder(601, 9)
        Dim myUnreachedOrder As order = newOrder(602, 9)
        Dim myError As String = ""

        ' No card is presented to this sale.
        Assert.False(pay(myTerminal, myDeclinedOrder))
        ' The terminal's port setting now points where no terminal answers.
        myTerminal.vPosLinkDestPort = "0"
        ' With the port set to "0" no connection is made, so both the sale and the print below
        ' fail with "Connect error!".
        Assert.False(pay(myTerminal, myUnreachedOrder))
        Assert.False(PosLinkTerminal.poslinkPrint("Table 4", 1, myTerminal, myError))

        ' A declined or unreached sale attaches no transaction to the order; only the reason is
        ' kept in vErrorMsg.
        Assert.Null(myDeclinedOrder.vOrderCreditCardTran)
        Assert.Contains("DECLINED", myDeclinedOrder.vErrorMsg)
        Assert.Null(myUnreachedOrder.vOrderCreditCardTran)
        Assert.Contains("Connect error!", myUnreachedOrder.vErrorMsg)
        Assert.Contains("Connect error!", myError)
    End Sub
End Class

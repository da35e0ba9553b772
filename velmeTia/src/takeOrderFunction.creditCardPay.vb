' Maps table groups and card brands to display names and sends credit-card sales and returns to a
' payment terminal. Both payment methods read the shared restaurant setting vCreditCardMethod.
' Only the POSLink setting reaches the terminal, and only after the terminal info passes an IP and
' timeout check. Failures return False and append text to the order's vErrorMsg, and the caller
' sees it because the order is passed ByRef.
Partial Public Class takeOrderFunction

    ''' <summary>
    ''' Scans allTableGroupGloble in order and takes the first group whose vID equals initGroupID.
    ''' If none matches, the name comes from a newly constructed tableGroup instead.
    ''' </summary>
    Shared Function getTableGroupName(ByVal initGroupID As String, initLang As Integer) As String
        Dim result As String = ""
        Dim tempGroup As New tableGroup()
        For Each tg As tableGroup In defineVariable.allTableGroupGloble
            If tg.vID = initGroupID Then
                tempGroup = tg
                Exit For
            End If
        Next
        ' Language 0 selects vName1, and any other value, such as 1 or -1, selects vName2.
        If initLang = 0 Then
            result = tempGroup.vName1
        Else
            result = tempGroup.vName2
        End If
        Return result
    End Function
    ''' <summary>
    ''' Turns the account type text reported by the terminal into the payment type name used here.
    ''' </summary>
    Shared Function posLinkCardTypeToPaymentType(ByVal initAccountType As String) As String
        Dim result As String = "OtherCreditCard"

        ' Trimming and upper-casing make the match ignore case and padding, so " visa " gives
        ' "Visa". Any unlisted text, including an empty string, gives "OtherCreditCard".
        Select Case initAccountType.ToUpper.Trim
            Case "AMEX"
                result = "Amex"
            Case "DISCOVER"
                result = "Discover"
            Case "MASTERCARD"
                result = "MasterCard"
            Case "VISA"
                result = "Visa"
            Case "DEBIT"
                result = "Debit"
            Case Else
                result = "OtherCreditCard"
        End Select

        Return result
    End Function


    ''' <summary>
    ''' Refunds the order's full vTotal through the terminal and returns True only when
    ''' posLinkCreditReturn reports success.
    ''' </summary>
    Function payByOrderWithCreditReturn(ByRef initOrder As order, initCreditCardServerID As String, initUserID As String, Optional initCreditCardTran As creditCardTran = Nothing, Optional initTenderType As defineVariable.paymentTenderType = defineVariable.paymentTenderType.credit, Optional initServerID As String = "", Optional initTerminalInfo As terminalInfo = Nothing, Optional initAddOrderLog As PosLinkTerminal.addOrderLogPoslink = Nothing) As Boolean
        Dim result As Boolean = False
        Dim tempCardType As defineVariable.paymentTenderType = initTenderType

        ' A setting other than the three checked here falls through, returning False with no error
        ' message.
        If defineVariable.restaurant.vCreditCardMethod = defineVariable.creditMethod.WithoutCard Then
            result = False
            initOrder.vErrorMsg = initOrder.vErrorMsg + " Not Support"
        ElseIf defineVariable.restaurant.vCreditCardMethod = defineVariable.creditMethod.POSLink Then
            ' A timeout under 30000 counts as not set up, so 29999 fails here while 30000 goes on
            ' to the terminal. This message is appended without the leading space that " Not
            ' Support" has.
            If initTerminalInfo.vPosLinkDestIP = "" Or initTerminalInfo.vPosLinkTimeOut < 30000 Then
                result = False
                initOrder.vErrorMsg = initOrder.vErrorMsg + "Not Setup Yet"
            Else
                If PosLinkTerminal.posLinkCreditReturn(initOrder, initUserID, initOrder.vTotal, "", initServerID, Nothing, CType(tempCardType, Integer), 0, initTerminalInfo, initAddOrderLog) Then
                    result = True
                End If
            End If
        ElseIf defineVariable.restaurant.vCreditCardMethod = defineVariable.creditMethod.MercuryInternal Then
            result = False
            initOrder.vErrorMsg = initOrder.vErrorMsg + " Not Support"
        End If

        Return result
    End Function


    ''' <summary>
    ''' Charges a sale on the terminal and passes the logging, status-report and partial-payment
    ''' callbacks straight through to posLinkCreditSale. It returns True only when that call reports
    ''' success.
    ''' </summary>
    Shared Function payByCreditCardSaleByOrder(ByRef initOrder As order, initUserID As String, initTotalAmount As Double, initTotalTip As Double, Optional initUniqueTranSID As String = "", Optional initCreditCardTran As creditCardTran = Nothing, Optional initTenderType As defineVariable.paymentTenderType = defineVariable.paymentTenderType.credit, Optional initServerID As String = "", Optional initTerminalInfo As terminalInfo = Nothing, Optional initAddOrderLog As PosLinkTerminal.addOrderLogPoslink = Nothing, Optional initReportStatusForCC As PosLinkTerminal.reportStatusForCC = Nothing, Optional initPayPartialOrderWithCreditCardTran As PosLinkTerminal.payPartialOrderWithCreditCardTran = Nothing) As Boolean
        Dim result As Boolean = False
        Dim tempCardType As defineVariable.paymentTenderType = initTenderType

        If defineVariable.restaurant.vCreditCardMethod = defineVariable.creditMethod.WithoutCard Then
            result = False
            initOrder.vErrorMsg = initOrder.vErrorMsg + " Not Support"
        ElseIf defineVariable.restaurant.vCreditCardMethod = defineVariable.creditMethod.POSLink Then
            ' Uses the same IP and timeout check as the return path, so both fail the same way
            ' when the terminal is not set up.
            If initTerminalInfo.vPosLinkDestIP = "" Or initTerminalInfo.vPosLinkTimeOut < 30000 Then
                result = False
                initOrder.vErrorMsg = initOrder.vErrorMsg + "Not Setup Yet"
            Else
                ' The charge and tip are taken from initTotalAmount and initTotalTip. The tender type
                ' is passed as its integer value.
                If PosLinkTerminal.posLinkCreditSale(initOrder, initUserID, initTotalAmount, initTotalTip, "", "", Nothing, CType(tempCardType, Integer), initTerminalInfo, initAddOrderLog, initReportStatusForCC, initPayPartialOrderWithCreditCardTran) Then
                    result = True
                End If
            End If
        ElseIf defineVariable.restaurant.vCreditCardMethod = defineVariable.creditMethod.MercuryInternal Then
            result = False
            initOrder.vErrorMsg = initOrder.vErrorMsg + " Not Support"
        End If

        Return result
    End Function

End Class

' What the ordering app (solvaRa) calls in the library and the library did not hold, written from those calls.
Partial Public Class defineVariable

    ''' <summary>
    ''' The kind of app the store runs (storeInfo.vTypeStoreApp). The catering manager (1) shows the
    ''' QR code buttons on the main page.
    ''' </summary>
    Public Enum TypeStoreApp
        CateringManager = 1
    End Enum

    ''' <summary>
    ''' How much of a list the web API returns; 0 is all of it.
    ''' </summary>
    Public Enum loadDataLevel
        All = 0
    End Enum

    ''' <summary>
    ''' The food type shown at each level of a linked menu, and the level now shown.
    ''' </summary>
    Public Shared linkMenuNowMenuFoodTypeList(9) As String
    Public Shared linkMenuLevel As Integer = 0

End Class

Partial Public Class takeOrderFunction

    ''' <summary>
    ''' An order started more than initHours before initNow has expired.
    ''' </summary>
    Public Shared Function isOrderExpire(ByVal initOrder As order, ByVal initNow As DateTime, ByVal initHours As Double) As Boolean
        Return initOrder.vInitialOrderTime.AddHours(initHours) < initNow
    End Function

    ''' <summary>
    ''' A part of the order's total paid with one payment (for example an e-gift card's balance),
    ''' not yet charged.
    ''' </summary>
    Public Shared Function buildPartialPayment(ByVal initOrderID As String, ByVal initInvoiceNo As Double, ByVal initPaymentType As String, ByVal initPaymentTypeID As String, ByVal initPayAmount As Double) As partialPayment
        Dim newPartialPayment As New partialPayment
        newPartialPayment.vID = posCommonApi.buildNewID("p", "")
        newPartialPayment.vOrderID = initOrderID
        newPartialPayment.vInvoiceNo = initInvoiceNo
        newPartialPayment.vPaymentType = initPaymentType
        newPartialPayment.vPaymentTypeID = initPaymentTypeID
        newPartialPayment.vPayAmount = initPayAmount
        newPartialPayment.vTransactionTime = DateTime.Now
        Return newPartialPayment
    End Function

End Class

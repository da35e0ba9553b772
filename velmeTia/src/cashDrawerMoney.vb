''' <summary>
''' Represents one counted entry in a cash drawer, such as a cash denomination, a check or a card
''' slip, and derives its total and its display label from type, unit price, quantity and number.
''' </summary>
Public Class cashDrawerMoney
    Private type As String

    Private unitPrice As Double
    Private quantity As Double
    Private number As Integer
    Private name As String


    ''' <summary>
    ''' Plain product with no rounding, e.g. a unit price of 20 and a quantity of 3 give 60.
    ''' </summary>
    Public Function getTotal() As Double
        getTotal = unitPrice * quantity
    End Function

    ''' <summary>
    ''' The label depends on type. Cash with number -1 gives "Other Cash:", and any other Cash entry
    ''' gives the currency-formatted unit price, "x " and the quantity. Check and OtherCreditCard
    ''' give the number padded to three digits plus ")", so 7 gives "007)". Any other type, or
    ''' Nothing, gives an empty string.
    ''' </summary>
    Public Function getName() As String
        getName = ""
        If type = "Cash" Then
            getName = FormatCurrency(unitPrice) & "x " & quantity
            If number = -1 Then
                getName = "Other Cash:"
            Else
                getName = FormatCurrency(unitPrice) & "x " & quantity
            End If
        ElseIf type = "Check" Then
            getName = Format(number, "000") & ")"
        ElseIf type = "OtherCreditCard" Then
            getName = Format(number, "000") & ")"
        End If
    End Function

    Public Property vNumber() As Integer
        Get
            Return number
        End Get
        Set(ByVal value As Integer)
            number = value
        End Set
    End Property
    Public Property vQuantity() As Double
        Get
            Return quantity
        End Get
        Set(ByVal value As Double)
            quantity = value
        End Set
    End Property

    Public Property vType() As String
        Get
            Return type
        End Get
        Set(ByVal value As String)
            type = value
        End Set
    End Property

    Public Property vUnitPrice() As Double
        Get
            Return unitPrice
        End Get
        Set(ByVal value As Double)
            unitPrice = value
        End Set
    End Property
End Class

''' <summary>
''' Turns text into dash-separated character codes shifted by the constructor's offset and back
''' again; Encrypt and Decrypt just forward to these, so both ends need the same offset.
''' </summary>
Public Class securityMobile
    Dim localValueToAdd As Integer = 0

    Sub New(ByVal initValueToAdd As Integer)
        localValueToAdd = initValueToAdd
    End Sub


    Public Function Encrypt(ByVal initString As String) As String
        Return stringToASC(initString)
    End Function

    Public Function Decrypt(ByVal initString As String) As String
        Return ASCToString(initString)
    End Function

    Public Function stringToASC(ByVal initText As String) As String
        Dim myReturn As String
        Dim resultString As String = ""
        For Each s As Char In initText
            ' + binds before &: with offset 3, "AB" builds "68-69-", then the trailing dash is
            ' cut.
            resultString += Convert.ToInt32(Convert.ToChar(s)) + localValueToAdd & "-"
        Next
        If resultString.Length > 0 Then resultString = resultString.Substring(0, resultString.Length - 1)
        myReturn = resultString
        Return myReturn
    End Function

    Public Function ASCToString(ByVal initHexString As String) As String
        Dim myReturn As String
        Dim words As String() = initHexString.Split(New Char() {"-"c})

        Dim resultString As String = ""
        Try
            For Each word As String In words
                resultString &= Convert.ToChar(CInt(word) - localValueToAdd)
            Next
        Catch ex As Exception
            ' Any unparsable piece, such as the empty piece from empty input, or an out-of-range
            ' code empties the whole result.
            resultString = ""
        End Try
        myReturn = resultString
        Return myReturn
    End Function

End Class

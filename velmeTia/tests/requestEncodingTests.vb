''' <summary>
''' Checks two round trips on shared helpers: the security object turns a card number into different
''' text and decrypts it back, and the Web API parameter encoder returns slashes, spaces, plus signs
''' and an empty value unchanged.
''' </summary>
Public Class requestEncodingTests

    <Fact>
    Public Sub theSecurityKeyEncryptsAndDecryptsBack()
        Dim myCipher As String = defineVariable.mySecurity.Encrypt("4111111111111111")

        Assert.NotEqual("4111111111111111", myCipher)
        Assert.Equal("4111111111111111", defineVariable.mySecurity.Decrypt(myCipher))
    End Sub

    <Fact>
    Public Sub aWebApiParameterRoundTrips()
        Assert.Equal("a/b c+d", posCommonApi.getWebApiParamDecodeString(posCommonApi.getWebApiParamEncodeString("a/b c+d")))
        ' An empty value travels as "Null" and comes back empty.
        Assert.Equal("", posCommonApi.getWebApiParamDecodeString(posCommonApi.getWebApiParamEncodeString("")))
    End Sub
End Class

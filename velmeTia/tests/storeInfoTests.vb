''' <summary>
''' Reads settings back from a store's XML text: the slide image list drops empty entries and adds
''' the folder, and getSingleTagXml returns one tag's text as it is.
''' </summary>
Public Class storeInfoTests

    <Fact>
    Public Sub aSettingKeptInTheXmlIsReadBack()
        Dim myStore As New storeInfo
        myStore.vXmlSetting = "<appSlideImageList>a.jpg,,b.png,</appSlideImageList><typeGiftCardHostService>1</typeGiftCardHostService>"

        Assert.Equal(New List(Of String) From {"img/a.jpg", "img/b.png"}, myStore.getAppSlideImage("img"))
        Assert.Equal("1", getSingleTagXml(myStore.vXmlSetting, "typeGiftCardHostService"))
    End Sub
End Class

''' <summary>
''' The keys and defaults of the schema that dbService's SQL relies on, on a new SQLite store.
''' </summary>
Public Class dbServiceSchemaTests
    Implements IClassFixture(Of dbServiceSqliteStore)

    ''' <summary>
    ''' The fixture instance, and so this dbService, is shared by every test in the class. Rows
    ''' written by one test stay visible to the others, which is why each test uses IDs that no
    ''' other test here uses.
    ''' </summary>
    Private ReadOnly db As dbService

    Public Sub New(initStore As dbServiceSqliteStore)
        db = initStore.db
    End Sub

    <Fact>
    Public Sub aCardIsSoldOnceUnderItsID()
        Dim now As Date = Date.Now
        Assert.True(db.addNewGiftCardAndTransaction(New giftCard With {.vID = "GC-600", .vPurchaseAmount = 10, .vBalance = 10, .vIssueTime = now},
                                                    New giftCardTran With {.vID = "GT600", .vGiftCardID = "GC-600", .vPurchaseAmount = 10, .vTranAction = "Issue", .vInvoiceTime = now}))
        ' A second sale under the same card ID returns False even though its amount and
        ' transaction ID differ. The first card keeps its balance of 10, and no second history row
        ' appears, so the card and its transaction are written together or not at all.
        Assert.False(db.addNewGiftCardAndTransaction(New giftCard With {.vID = "GC-600", .vPurchaseAmount = 99, .vBalance = 99, .vIssueTime = now},
                                                     New giftCardTran With {.vID = "GT601", .vGiftCardID = "GC-600", .vPurchaseAmount = 99, .vTranAction = "Issue", .vInvoiceTime = now}))
        Assert.Equal(10.0, db.getGiftcard("GC-600").vBalance)
        Assert.Single(db.getGiftcardTranHistory("GC-600"))

        Assert.True(db.addNewRewardAndTransaction(New reward With {.vID = "RW600", .vRewardID = "R-600"}, New rewardTran With {.vID = "RT600", .vRewardID = "R-600"}))
        ' The duplicate is detected on vRewardID, not on the row's vID. RW601 is new, but R-600 is
        ' already taken, so the call is refused and the history keeps one entry.
        Assert.False(db.addNewRewardAndTransaction(New reward With {.vID = "RW601", .vRewardID = "R-600"}, New rewardTran With {.vID = "RT601", .vRewardID = "R-600"}))
        Assert.Single(db.getRewardCardHistory("R-600"))
    End Sub

    <Fact>
    Public Sub aSavedOrderIsOnTheKitchenScreenUntilBumped()
        Dim checkIn As Date = Date.Now
        Assert.True(db.saveOrderDB(New order With {.vOrderID = "K600", .vInvoiceNo = 600, .vCheckInTime = checkIn, .vPrintNumKitchen = 1}))
        ' The window is one hour either side of the check-in, so only K600 falls in it. A freshly
        ' saved order is listed before any screen status has been set.
        Assert.Equal({"K600"}, db.getKitchenOrderID(checkIn.AddHours(-1), checkIn.AddHours(1), 0, False, True))
        Assert.True(db.updateOrderKitchenScreenStatus("K600", 1))
        ' Setting the kitchen screen status to 1 removes K600 from the same query, so that status
        ' value is what takes an order off the list.
        Assert.Empty(db.getKitchenOrderID(checkIn.AddHours(-1), checkIn.AddHours(1), 0, False, True))
    End Sub
End Class

Imports System.Net
Imports System.Net.Sockets

''' <summary>
''' The store server stand-in (stubs/storeApi) on 127.0.0.1, and the POS pointed at it as its
''' settings say: the cloud host's address, client ID and secret, gift cards and rewards served
''' by it.
''' </summary>
Public Class storeApiServerFixture
    Implements IDisposable

    Public server As storeApi.storeApiServer
    Public baseUrl As String

    ''' <summary>
    ''' Binding a listener to port 0 makes the OS pick a free loopback port; the listener is stopped
    ''' right away so the stub server can bind that same port.
    ''' </summary>
    Public Sub New()
        Dim tempListener As New TcpListener(IPAddress.Loopback, 0)
        tempListener.Start()
        Dim tempPort As Integer = CType(tempListener.LocalEndpoint, IPEndPoint).Port
        tempListener.Stop()
        ' The seed file is read from the test output folder, and the counts and names the tests
        ' expect (menu sizes, the store name, the client ID and secret) come from it.
        server = New storeApi.storeApiServer(tempPort, IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "storeApiSeed.json"))
        server.start()
        ' The base URL is built from the port picked above; useCloudHost and the wrong-secret test
        ' both use it to reach the stub.
        baseUrl = "http://127.0.0.1:" & tempPort
    End Sub

    ''' <summary>
    ''' The stub must be running before this is called, because the client ID and secret are copied
    ''' from the stub's seeded store; the shared client is then built from the settings just set.
    ''' </summary>
    Public Sub useCloudHost()
        With defineVariable.restaurant
            .vHeroHostServiceWebApiUri = baseUrl
            .vHeroHostServiceClientID = server.data.store.vStoreAppClientID
            .vHeroHostserviceClientSecret = server.data.store.vStoreAppClientSecret
            .vTypeGiftCardHostService = defineVariable.enumServerType.restfulServer
            .vTypeRewardPointHostService = defineVariable.enumServerType.restfulServer
            ' This shared client is the one the tests call directly, and the reward and gift card
            ' calls on db are expected to reach the stub through it.
            defineVariable.globleRewardHostServices = New heroWebApiServices(.vHeroHostServiceWebApiUri, .vHeroHostServiceClientID, .vHeroHostserviceClientSecret)
        End With
    End Sub

    ''' <summary>
    ''' Puts both host types back to the local server and drops the shared client, so later tests
    ''' that read the same shared settings do not go to a stub that may already be stopped.
    ''' </summary>
    Public Sub useLocalDatabase()
        defineVariable.restaurant.vTypeGiftCardHostService = defineVariable.enumServerType.localServer
        defineVariable.restaurant.vTypeRewardPointHostService = defineVariable.enumServerType.localServer
        defineVariable.globleRewardHostServices = Nothing
    End Sub

    ''' <summary>
    ''' xUnit disposes the class fixture once, after every test in the class has run, so the stub
    ''' serves all of them.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        server.stop()
    End Sub
End Class

''' <summary>
''' xUnit builds a new instance for each test, so the constructor sets up the cloud host again
''' before every test; this also undoes the wrong-secret client that the last test leaves behind.
''' </summary>
Public Class heroWebApiServicesTests
    Implements IClassFixture(Of storeApiServerFixture), IDisposable

    Private fixture As storeApiServerFixture
    ''' <summary>
    ''' The connection values are empty; every call on this object in these tests is expected to be
    ''' answered by the stub because useCloudHost set both host types to the REST server.
    ''' </summary>
    Private db As New dbService("System.Data.SqlClient", "", "", "")

    Public Sub New(initFixture As storeApiServerFixture)
        fixture = initFixture
        fixture.useCloudHost()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        fixture.useLocalDatabase()
    End Sub

    ''' <summary>
    ''' Each transaction gets a new ID from buildNewID and the current time, so it falls inside the
    ''' one-minute windows the summary queries use; the store is always s1.
    ''' </summary>
    Private Function newRewardTran(initRewardID As String, initTranAction As String, initPoint As Double) As rewardTran
        Return New rewardTran With {.vID = posCommonApi.buildNewID("t"), .vRewardID = initRewardID, .vTranAction = initTranAction, .vPoint = initPoint, .vInvoiceTime = Date.Now, .vStoreID = "s1"}
    End Function

    ''' <summary>
    ''' The payment type is always Cash, which is the row that the sell-by-payment summary is
    ''' checked against.
    ''' </summary>
    Private Function newGiftCardTran(initGiftCardID As String, initTranAction As String, initAmount As Double) As giftCardTran
        Return New giftCardTran With {.vID = posCommonApi.buildNewID("g"), .vGiftCardID = initGiftCardID, .vTranAction = initTranAction, .vPurchaseAmount = initAmount, .vPaymentType = "Cash", .vInvoiceTime = Date.Now, .vStoreID = "s1"}
    End Function

    <Fact>
    Public Sub rewardsAreKeptOnTheCloudHost()
        ' The window starts a minute back, so transactions made during the test fall inside it
        ' however fast they run.
        Dim tempStart As Date = Date.Now.AddMinutes(-1)
        Assert.False(db.isRewardExist("R-100"))
        Dim tempReward As New reward With {.vID = posCommonApi.buildNewID("r"), .vRewardID = "R-100", .vFirstName = "Ann", .vIssueTime = Date.Now, .vStoreID = "s1"}
        Assert.True(db.addNewRewardAndTransaction(tempReward, newRewardTran("R-100", "Issue", 0)))
        Assert.True(db.isRewardExist("R-100"))

        ' Worked example: the 120-point "Redim" raises the points to 120, then the 20-point "Sale"
        ' takes them to 100; the previous points stay at 120, as checked below.
        Dim tempEarn As rewardTran = newRewardTran("R-100", "Redim", 120)
        Assert.True(db.updateRewardAndRewardTran(tempEarn))
        Assert.True(db.updateRewardAndRewardTran(newRewardTran("R-100", "Sale", 20)))
        tempReward.vFirstName = "Anna"
        Assert.True(db.updateRewardInfo(tempReward))

        Dim tempStored As reward = db.getReward("R-100")
        Assert.Equal("Anna", tempStored.vFirstName)
        Assert.Equal(100.0, tempStored.vCurrentPoint)
        Assert.Equal(120.0, tempStored.vPreviousPoint)
        ' The three history rows are the Issue, the Redim and the Sale.
        Assert.Equal(3, db.getRewardCardHistory("R-100").Count)
        ' The earn transaction is read straight from the host by its ID, which shows it was stored
        ' on the stub.
        Assert.Equal(120.0, defineVariable.globleRewardHostServices.getRewardTranWs(tempEarn.vID).vPoint)
        Assert.Contains(db.getRewardCardTranSummary(tempStart, Date.Now.AddMinutes(1)), Function(x) x.vID = tempEarn.vID)
        ' The total summary groups by action, so the Sale row holds only the 20 points.
        Assert.Equal(20.0, db.getRewardCardTranSummaryTotal(tempStart, Date.Now.AddMinutes(1)).Single(Function(x) x.vTranAction = "Sale").vPoint)
        Assert.Single(db.getAllReward("[rewardID] = 'R-100'"))

        Dim tempCodeTime As Date = Date.Now
        ' The code is stored together with its time, and the same time has to be passed back when
        ' the code is verified.
        Assert.True(defineVariable.globleRewardHostServices.updateRewardOneTimeCode("R-100", "4321", tempCodeTime))
        Assert.Equal("R-100", defineVariable.globleRewardHostServices.getVerifyRewardOneTimeCode("R-100", "4321", tempCodeTime).vRewardID)
    End Sub

    <Fact>
    Public Sub aOneTimeCodeVerifiesOnceAndOnlyWhenRight()
        db.addNewRewardAndTransaction(New reward With {.vID = posCommonApi.buildNewID("r"), .vRewardID = "R-200"}, newRewardTran("R-200", "Issue", 0))
        Dim tempCodeTime As Date = Date.Now
        defineVariable.globleRewardHostServices.updateRewardOneTimeCode("R-200", "1111", tempCodeTime)

        ' A wrong code returns a reward with an empty ID and does not use up the right code; the
        ' right code works once, and reusing it returns empty again.
        Assert.Equal("", defineVariable.globleRewardHostServices.getVerifyRewardOneTimeCode("R-200", "9999", tempCodeTime).vRewardID)
        Assert.Equal("R-200", defineVariable.globleRewardHostServices.getVerifyRewardOneTimeCode("R-200", "1111", tempCodeTime).vRewardID)
        Assert.Equal("", defineVariable.globleRewardHostServices.getVerifyRewardOneTimeCode("R-200", "1111", tempCodeTime).vRewardID)
    End Sub

    <Fact>
    Public Sub giftCardsAreKeptOnTheCloudHost()
        Dim tempStart As Date = Date.Now.AddMinutes(-1)
        Assert.False(db.isGiftCardExist("G-100"))
        Dim tempGiftCard As New giftCard With {.vID = "G-100", .vPurchaseAmount = 50, .vBalance = 50, .vIssueTime = Date.Now, .vStoreID = "s1"}
        Assert.True(db.addNewGiftCardAndTransaction(tempGiftCard, newGiftCardTran("G-100", "Issue", 50)))
        Assert.True(db.isGiftCardExist("G-100"))

        ' Worked example: the 20.00 "Redim" raises the balance from 50 to 70 and the purchase
        ' amount to 70; the 30.00 Sale then lowers only the balance, to 40.
        Assert.True(db.updateGiftCardAndAddTransaction(newGiftCardTran("G-100", "Redim", 20)))
        Dim tempRedeem As giftCardTran = newGiftCardTran("G-100", "Sale", 30)
        Assert.True(db.updateGiftCardAndAddTransaction(tempRedeem))
        Assert.Equal(40.0, db.getGiftcard("G-100").vBalance)
        Assert.Equal(70.0, db.getGiftcard("G-100").vPurchaseAmount)

        ' A void rewrites the transaction's action in place, so the history still has three rows:
        ' Issue, Redim and the voided Sale.
        Assert.True(db.voidGiftCardTransactionOnly(tempRedeem.vID))
        Assert.Equal(defineVariable.tranTypeCreditVoid, db.getGiftcardTranOnly(tempRedeem.vID).vTranAction)
        Assert.Equal(3, db.getGiftcardTranHistory("G-100").Count)

        Dim tempStop As Date = Date.Now.AddMinutes(1)
        ' The Cash total of 70 is the 50 Issue plus the 20 Redim; the Sale is not a sell.
        Assert.Equal(70.0, db.getSumGiftCardSellAmountByPaymentSummary(tempStart, tempStop).Single(Function(x) x.vPaymentType = "Cash").vPurchaseAmount)
        ' Two add-value transactions (Issue and Redim) are counted, and no redeems once the only
        ' Sale has been voided.
        Assert.Equal(2, db.getSumGiftCardTransactionAddValueSummary(tempStart, tempStop).vCount)
        Assert.Equal(0, db.getSumGiftCardTransactionRedeemOrMinusValueSummary(tempStart, tempStop).vCount)
        Assert.Equal(3, db.getGiftcardTranSummary(tempStart, tempStop).Count)
        Assert.Contains(db.getAllGiftcard(tempStart, tempStop), Function(x) x.vID = "G-100")
    End Sub

    <Fact>
    Public Sub aRedeemLargerThanTheBalanceIsRefused()
        db.addNewGiftCardAndTransaction(New giftCard With {.vID = "G-200", .vBalance = 10, .vPurchaseAmount = 10}, newGiftCardTran("G-200", "Issue", 10))

        ' 10.01 is over the 10.00 balance by one cent, so the redeem is refused; issuing G-200 a
        ' second time is refused too, and the balance and the one-row history stay as they were.
        Assert.False(db.updateGiftCardAndAddTransaction(newGiftCardTran("G-200", "Sale", 10.01)))
        Assert.False(db.addNewGiftCardAndTransaction(New giftCard With {.vID = "G-200", .vBalance = 99}, newGiftCardTran("G-200", "Issue", 99)))
        Assert.Equal(10.0, db.getGiftcard("G-200").vBalance)
        Assert.Single(db.getGiftcardTranHistory("G-200"))
    End Sub

    <Fact>
    Public Sub theMenuIsKeptOnTheServer()
        Dim tempHost As heroWebApiServices = defineVariable.globleRewardHostServices
        ' Only the dish food types come back here, and each is compared by its first name; the
        ' other counts below are the seeded numbers.
        Assert.Equal({"Appetizers", "Noodles"}, tempHost.getAllFoodType(defineVariable.foodType.dish, False, "s1").Select(Function(x) x.vFoodTypeName(0)))
        Assert.Equal(5, tempHost.getFoodTypeID("s1").Count)
        Assert.Equal(2, tempHost.getMenuRequest("s1").Count)
        Assert.Equal("Well Done", tempHost.getMenuCookingStyle(False, "s1").Single().vDishName(0))

        Dim tempDish As New menuDish With {.vItemID = "d9", .vFoodTypeID = "ft2", .vStoreID = "s1", .vIsWebOrder = True}
        ' Index 0 of vDishName is the name read back and compared; the second entry is the Chinese
        ' name.
        tempDish.vDishName.AddRange({"Dan Dan Noodles", "担担面"})
        Assert.True(tempHost.saveMenuDishWs(tempDish))
        Assert.Equal("Dan Dan Noodles", tempHost.getMenuDish("d9", "s1").vDishName(0))
        ' After the save there are five dishes, so saving d9 adds one to the seeded dishes; the
        ' accessory count below grows in the same way after a9 is saved.
        Assert.Equal(5, tempHost.getRstMenuDish("s1").Count)

        Dim tempSubDish As New menuSubDish With {.vItemID = "a9", .vFoodTypeID = "ft3", .vType = defineVariable.subDishType.accessory, .vStoreID = "s1"}
        tempSubDish.vDishName.AddRange({"Egg Roll", "蛋卷"})
        Assert.True(tempHost.saveMenuSubDishWs(tempSubDish))
        Assert.Equal("Egg Roll", tempHost.getMenuSubDish("a9", "s1").vDishName(0))
        Assert.Equal(3, tempHost.getMenuAccessory("s1").Count)
    End Sub

    <Fact>
    Public Sub tablesAreSavedAndDeletedOnTheServer()
        Dim tempHost As heroWebApiServices = defineVariable.globleRewardHostServices
        Assert.True(tempHost.saveTableSectionWs(New tableSection With {.vSectionID = "sec9", .vName1 = "Bar", .vOrderType = "Bar"}))
        Assert.True(tempHost.saveTableWs(New table With {.vID = "t9", .vName = "B1", .vSection = "sec9", .vOrderType = "Bar"}))
        ' The stub's in-memory data is checked directly, not through the client.
        Assert.Contains(fixture.server.data.listTable, Function(x) x.vID = "t9")

        ' Deleting by order type and store removes the Bar tables and sections, while the DineIn
        ' tables in the seed stay.
        Assert.True(tempHost.deleleteAllTableSectionAndTableWs("Bar", "s1"))
        Assert.DoesNotContain(fixture.server.data.listTable, Function(x) x.vOrderType = "Bar")
        Assert.DoesNotContain(fixture.server.data.listTableSection, Function(x) x.vOrderType = "Bar")
        Assert.Contains(fixture.server.data.listTable, Function(x) x.vOrderType = "DineIn")
    End Sub

    <Fact>
    Public Sub theHostAnswersTheStoresOwnClientOnly()
        ' The answer is "Authorized: " followed by the store name; the same client is also
        ' answered for s2, and an unknown store gives an empty string.
        Assert.Equal("Authorized: Maple Cup", defineVariable.globleRewardHostServices.testAuthorization())
        Assert.Equal("Authorized: Maple Cup", defineVariable.globleRewardHostServices.testAuthorization("s2"))
        Assert.Equal("", defineVariable.globleRewardHostServices.testAuthorization("no-such-store"))

        ' Replacing the shared client with a bad secret turns every answer into an empty result
        ' instead of an exception; the next test's constructor builds a good client again.
        defineVariable.globleRewardHostServices = New heroWebApiServices(fixture.baseUrl, defineVariable.restaurant.vHeroHostServiceClientID, "wrongSecret")
        Assert.Equal("", defineVariable.globleRewardHostServices.testAuthorization())
        Assert.Empty(defineVariable.globleRewardHostServices.getRstMenuDish("s1"))
    End Sub
End Class

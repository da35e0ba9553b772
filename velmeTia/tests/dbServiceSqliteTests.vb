Imports System.IO

''' <summary>
''' A new store on SQLite: the eleven databases made from the schema files in a fresh folder, shared
''' by the tests of one class.
''' </summary>
Public Class dbServiceSqliteStore
    ''' <summary>
    ''' The GUID in "N" format gives each fixture instance its own empty folder. The trailing
    ''' separator lets connectionString append a database name straight onto it.
    ''' </summary>
    Public ReadOnly folder As String = Path.Combine(Path.GetTempPath(), "velmeTia-" & Guid.NewGuid().ToString("N")) & Path.DirectorySeparatorChar
    Public ReadOnly db As dbService

    Public Sub New()
        Directory.CreateDirectory(folder)
        db = New dbService("System.Data.SQLite", folder, "", "")
        ' Each .sql file under "schema" beside the test binaries is run against a database named
        ' after the file. For example, restaurantPos.sql builds restaurantPos.db in the folder.
        For Each schemaFile In Directory.GetFiles(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "schema"), "*.sql")
            db.runSqlScript(File.ReadAllText(schemaFile), connectionString(Path.GetFileNameWithoutExtension(schemaFile)))
        Next
        ' defineVariable.rstTerminalInfo is shared state. It is replaced here with a default
        ' terminalInfo, and every test that runs after this constructor sees that object.
        defineVariable.rstTerminalInfo = New terminalInfo
    End Sub

    Public Function connectionString(database As String) As String
        ' For database "transactionPos" this yields "Data
        ' Source=<folder>transactionPos.db;Version=3;UseUTF16Encoding=True;". SQLite creates the
        ' file on first open if it is missing.
        Return "Data Source=" & folder & database & ".db;Version=3;UseUTF16Encoding=True;"
    End Function
End Class

Public Class dbServiceSqliteTests
    Implements IClassFixture(Of dbServiceSqliteStore)

    ''' <summary>
    ''' Kept so the helpers below can build connection strings to the same folder that dbService
    ''' uses.
    ''' </summary>
    Private ReadOnly store As dbServiceSqliteStore
    Private ReadOnly db As dbService

    Public Sub New(initStore As dbServiceSqliteStore)
        store = initStore
        db = initStore.db
    End Sub

    ''' <summary>
    ''' Puts in a row that dbService reads but has no call to write (another program writes it).
    ''' </summary>
    Private Sub insertRow(database As String, sql As String, ParamArray values() As Object)
        ' The connection comes from the same provider factory dbService resolves, so the raw SQL
        ' here runs on the same ADO.NET provider.
        Using connection = db.DbProviderFactoriesGetFactory("System.Data.SQLite").CreateConnection()
            connection.ConnectionString = store.connectionString(database)
            connection.Open()
            Dim command = connection.CreateCommand()
            command.CommandText = sql
            ' The parameters are unnamed, so the "?" placeholders are bound by position. The
            ' values must be passed in the same order and number as the placeholders.
            For Each value In values
                Dim parameter = command.CreateParameter()
                parameter.Value = value
                command.Parameters.Add(parameter)
            Next
            ' Any non-query statement works here, not only INSERT; the open-order test uses it for
            ' an UPDATE.
            command.ExecuteNonQuery()
        End Using
    End Sub

    Private Function readValue(database As String, sql As String) As Object
        Using connection = db.DbProviderFactoriesGetFactory("System.Data.SQLite").CreateConnection()
            connection.ConnectionString = store.connectionString(database)
            connection.Open()
            Dim command = connection.CreateCommand()
            command.CommandText = sql
            ' ExecuteScalar returns the first column of the first row, or Nothing when no row
            ' matches. The value comes straight from the column, without dbService's reading code.
            Return command.ExecuteScalar()
        End Using
    End Function

    <Fact>
    Public Sub menuFoodTypesDishesSubDishesCombosAndImages()
        ' The food type carries two names, and the test later reads the first one back.
        Dim foodType As New menuFoodType With {.vFoodTypeID = "FT1", .vType = defineVariable.foodType.dish, .vFoodTypeName = New List(Of String) From {"Soup", "Tang"}}
        Assert.True(db.saveFoodType(foodType))
        Dim dish As New menuDish With {.vItemID = "D1", .vFoodTypeID = "FT1", .vDishName = New List(Of String) From {"Wonton", "Huntun"},
                                       .vDishPrice = Enumerable.Repeat(4.5, 11).ToList()}
        Assert.True(db.saveDish(dish))
        Dim subDish As New menuSubDish With {.vItemID = "S1", .vFoodTypeID = "FT1", .vDishName = New List(Of String) From {"Extra", "Jia"},
                                             .vDishPrice = Enumerable.Repeat(1.0, 11).ToList()}
        Assert.True(db.saveSubDish(subDish))
        ' Links dish D1 to sub dish S1; getMenuDishCombo("D1") then returns S1 as its vSubDishID.
        Assert.True(db.addDishCombo("D1", "S1"))
        Assert.True(db.saveItemImage(New itemImage With {.vID = "I1", .vItemID = "D1", .vType = 1}))

        Assert.Equal("Soup", db.getSingleFoodType("FT1").vFoodTypeName(0))
        Assert.Equal("FT1", Assert.Single(db.getAllFoodType(defineVariable.foodType.dish)).vFoodTypeID)
        Assert.Equal(4.5, db.getMenuDish("D1").vDishPrice(2))
        Assert.Equal("D1", Assert.Single(db.getMenuDishByFoodType("FT1")).vItemID)
        Assert.Equal("S1", Assert.Single(db.getSubDishItemByFoodType("FT1")).vItemID)
        Assert.Equal("S1", Assert.Single(db.getMenuDishCombo("D1")).vSubDishID)
        Assert.Equal("D1", db.getItemImage("I1", 1).vItemID)

        Assert.True(db.deleteMenuDish("D1"))
        ' After the delete, the food type's dish list is empty, so deleteMenuDish removes the row
        ' rather than leaving it listed.
        Assert.Empty(db.getMenuDishByFoodType("FT1"))
    End Sub

    <Fact>
    Public Sub ordersSaveChangePayVoidAndRead()
        ' Noon today keeps the one-hour windows below inside a single day, away from the other
        ' tests' orders, which are dated days earlier.
        Dim checkIn As Date = Date.Today.AddHours(12)
        Dim dish As New orderDish With {.vOrderDishID = "OD1", .vOrderID = "O1", .vItemID = "D1", .vQuantity = 1, .vPrice = 9.5}
        dish.vSubDish.Add(New orderSubDish With {.vOrderSubDishID = "OS1", .vOrderDishID = "OD1", .vItemID = "S1", .vQuantity = 1, .vPrice = 1})
        Dim anOrder As New order With {.vOrderID = "O1", .vInvoiceNo = 7, .vCheckInTime = checkIn, .vOrderStatus = defineVariable.statusSendToKitchen, .vTotal = 10.5}
        anOrder.vDish.Add(dish)
        Assert.True(db.saveOrderDB(anOrder))

        dish.vQuantity = 2
        anOrder.vTip = 2
        anOrder.vPaidAmount = 23
        anOrder.vPaymentType = "Cash"
        anOrder.vOrderStatus = defineVariable.statusPaid
        Assert.True(db.saveOrderDB(anOrder))

        Dim fromTables As order = db.getOrderDB("O1", initDoNotUseSerialObject:=True)
        Assert.Equal(defineVariable.statusPaid, fromTables.vOrderStatus)
        Assert.Equal(2.0, fromTables.vTip)
        Assert.Equal(2.0, Assert.Single(fromTables.vDish).vQuantity)
        Assert.Equal("OS1", Assert.Single(fromTables.vDish(0).vSubDish).vOrderSubDishID)
        ' getOrderID finds the order from its invoice number 7 and a time window around the
        ' check-in.
        Assert.Equal("O1", db.getOrderID(7, checkIn.AddHours(-1), checkIn.AddHours(1)))

        anOrder.vOrderStatus = defineVariable.statusVoid
        Assert.True(db.saveOrderDB(anOrder))
        Assert.Equal(defineVariable.statusVoid, db.getOrderDB("O1").vOrderStatus)
        ' With an empty order type, the list still includes the voided O1.
        Assert.Equal("O1", Assert.Single(db.getAllOrderAndCustomerInfo("", checkIn.AddHours(-1), checkIn.AddHours(1))).vOrderID)
    End Sub

    <Fact>
    Public Sub customersNotesRemarksDeliveryTripsAndCallerIDLog()
        ' The customer ID and the phone number are the same string here, and getCustomerInfofromDB
        ' is queried with it.
        Assert.True(db.saveCustomer(New customerInfo With {.vCustomerID = "5551234", .vFirstName = "Ann", .vPhoneNo = "5551234"}))
        Assert.Equal("Ann", db.getCustomerInfofromDB("5551234").vFirstName)
        Assert.True(db.addNewCustomerNote(New customerNote With {.vID = "N1", .vCustomerID = "5551234", .vNote = "No onions", .vCreatedDate = Date.Now}))
        ' The note is found by its created date falling between today and tomorrow.
        Assert.Equal("No onions", Assert.Single(db.getListCustomerNote("5551234", initStartTime:=Date.Today, initStopTime:=Date.Today.AddDays(1))).vNote)
        Assert.True(db.addCustomerRemarkDb(New customerRemark With {.vID = "R1", .vCustomerID = "5551234", .vRA = "Gate code 12"}))
        Assert.Equal("Gate code 12", db.getCustomerRemarkDB("R1").vRA)
        Dim departTime As Date = Date.Today.AddHours(18)
        Assert.True(db.addNewDeliveryTrip(New deliveryTrip With {.vID = "T1", .vAssignDriverID = "E1", .vDeliveryDepartTime = departTime, .vOrderCount = 2}))
        Assert.Equal(2, Assert.Single(db.getListDeliveryTrip(departTime.AddHours(-1), departTime.AddHours(1))).vOrderCount)
        Assert.True(db.addCallerIDLogDB(New callerIDLog With {.vPhoneLineNo = "1", .vPhoneNo = "5551234", .vPhoneStatus = "Ring", .vPhoneTime = Date.Now}))
        Assert.True(db.isExistCallerIDLogDB("Ring"))
    End Sub

    <Fact>
    Public Sub employeesRightsTimeCardsAndLog()
        Assert.True(db.saveUserInfo(New userInfo With {.vID = "E1", .vLoginID = "ann", .vPassword = "1234", .vFirstName = "Ann", .vDoCashier = True}))
        Dim user As userInfo = db.getSingleUser("E1")
        Assert.True(user.vDoCashier)
        ' vDoVoidOrder was never set, so it reads back False; only the right given at save time is
        ' on.
        Assert.False(user.vDoVoidOrder)
        Dim signIn As Date = Date.Today.AddHours(9)
        Assert.True(db.saveTimeCard(New timeCard With {.vID = "TC1", .vEmployeeID = "E1", .vSignInTime = signIn, .vLastActionStatus = defineVariable.statusSignIn}))
        ' While the card has a sign-in status and no sign-out time, isNeedSignOut reports True for
        ' a window around the sign-in.
        Assert.True(db.isNeedSignOut("E1", signIn.AddHours(-1), signIn.AddHours(1)))
        Dim card As timeCard = db.getSingleTimeSession("TC1")
        card.vSignOutTime = signIn.AddHours(8)
        card.vLastActionStatus = "SignOut"
        ' The card read back by ID is changed and saved again under TC1, which updates that
        ' session instead of adding a second one.
        Assert.True(db.saveTimeCard(card))
        Assert.False(db.isNeedSignOut("E1", signIn.AddHours(-1), signIn.AddHours(1)))
        ' The window covers only the sign-in hour, yet the session is found and carries the
        ' sign-out eight hours later.
        Assert.Equal(signIn.AddHours(8), Assert.Single(db.getAllEmployeeTimeSession(signIn.AddHours(-1), signIn.AddHours(1), "E1")).vSignOutTime)
        Assert.True(db.addEmployeeLogDB(New posLog With {.vID = "L1", .vEmployeeID = "E1", .vAction = "SignIn", .vActionTime = signIn}))
        Assert.Equal("SignIn", db.getEmployeeLog("L1").vAction)
        Assert.True(db.addEmployeeLogDB(New posLog With {.vID = "L2", .vEmployeeID = "E1", .vAction = "SignIn", .vActionTime = signIn, .vTerminalNo = 2}))
        ' The summary is filtered to terminal 2. L1 was saved without a terminal number, so only
        ' L2 is returned.
        Assert.Equal("L2", Assert.Single(db.getAllEmployeeLogSummary(signIn.AddHours(-1), signIn.AddHours(1), 2)).vID)
    End Sub

    <Fact>
    Public Sub giftCardsAndRewardsOnTheLocalDatabase()
        Dim now As Date = Date.Now
        Assert.True(db.addNewGiftCardAndTransaction(New giftCard With {.vID = "G1", .vPurchaseAmount = 50, .vBalance = 50, .vIssueTime = now},
                                                    New giftCardTran With {.vID = "GT1", .vGiftCardID = "G1", .vPurchaseAmount = 50, .vTranAction = "Add", .vInvoiceTime = now}))
        Assert.True(db.updateGiftCardAndAddTransaction(New giftCardTran With {.vID = "GT2", .vGiftCardID = "G1", .vPurchaseAmount = 20, .vTranAction = "Redim", .vInvoiceTime = now}))
        Assert.True(db.updateGiftCardAndAddTransaction(New giftCardTran With {.vID = "GT3", .vGiftCardID = "G1", .vPurchaseAmount = 30, .vTranAction = "Sale", .vInvoiceTime = now}))
        ' Traced: the card starts at 50, and the first "Add" transaction does not change that
        ' given balance. "Redim" of 20 takes it to 70, and "Sale" of 30 brings it to 40.
        Assert.Equal(40.0, db.getGiftcard("G1").vBalance)
        Assert.Equal(3, db.getGiftcardTranHistory("G1").Count)
        Assert.Equal(3, db.getGiftcardTranSummary(now.AddMinutes(-1), now.AddMinutes(1)).Count)
        ' Only the "Sale" of 30 counts toward this redeem-or-minus sum; the 50 and the 20 are not
        ' included.
        Assert.Equal(30.0, db.getSumGiftCardTransactionRedeemOrMinusValueSummary(now.AddMinutes(-1), now.AddMinutes(1)).vPurchaseAmount)

        Assert.True(db.addNewRewardAndTransaction(New reward With {.vID = "RW1", .vRewardID = "5551234", .vCurrentPoint = 10},
                                                  New rewardTran With {.vID = "RT1", .vRewardID = "5551234", .vPoint = 10, .vTranAction = "Redim"}))
        Assert.True(db.updateRewardAndRewardTran(New rewardTran With {.vID = "RT2", .vRewardID = "5551234", .vPoint = 4, .vTranAction = "Sale"}))
        ' The reward starts at the 10 points given on the reward row. The "Sale" transaction of 4
        ' leaves 10 − 4 = 6.
        Assert.Equal(6.0, db.getReward("5551234").vCurrentPoint)
    End Sub

    <Fact>
    Public Sub inventoryIngredientsItemsDeductionsVendorsAndPurchaseOrders()
        Assert.True(db.saveInvIngredient(New invIngredient With {.vID = "ING1", .vName = {"Rice", "Mi"}}))
        Assert.True(db.restockingIngredientItemQtyDB("ING1", 10, 10, 0, Date.Now))
        Assert.True(db.updateIngredientInventoryDB("ING1", 3))
        ' The restock brings ING1 to 10, and updateIngredientInventoryDB with 3 takes 3 off: 10 −
        ' 3 = 7.
        Assert.Equal(7.0, db.getInvIngredient("ING1").vInStock)
        Assert.True(db.addNewInventoryItem(New inventoryItem With {.vItemID = "D1", .vInStock = 5}))
        Assert.Equal(5.0, db.getInventoryItem("D1").vInStock)
        Assert.True(db.addNewItemDeduct(New itemDeduct With {.vID = "DED1", .vItemID = "C1", .vType = 1, .vAmount = 2}))
        ' The deduction is looked up by item ID and type together, here C1 and 1.
        Assert.Equal(2.0, db.getItemDeduct("C1", 1).vAmount)
        Assert.True(db.addNewVendor(New vendor With {.vID = "V1", .vCompanyName = "Fresh Co"}))
        Assert.Equal("Fresh Co", db.getVendor("V1").vCompanyName)
        Assert.True(db.savePO(New PO With {.vID = "PO1", .vVendorCompanyName = "Fresh Co"}))
        Assert.True(db.savePOItem(New poItem With {.vID = "POI1", .vPOID = "PO1", .vQty = 4}))
        Assert.Equal("PO1", db.getPO("PO1").vID)
        Assert.Equal(4.0, Assert.Single(db.getALLPOItemByPOID("PO1")).vQty)
    End Sub

    <Fact>
    Public Sub inventorySaleBeyondStockLeavesNoHistory()
        Dim day As Date = Date.Today.AddDays(-20)
        Assert.True(db.addNewInventoryItem(New inventoryItem With {.vItemID = "D20", .vInStock = 5}))
        ' A sale of 7 against a stock of 5 is refused.
        Assert.False(db.addInventoryTran(New inventoryTran With {.vItemID = "D20", .vQuantity = 7, .vTransactionType = "Sale", .vTransactionTime = day}))
        Assert.True(db.addInventoryTran(New inventoryTran With {.vItemID = "D20", .vQuantity = 3, .vTransactionType = "Sale", .vTransactionTime = day}))
        Assert.Equal(2.0, db.getInventoryItem("D20").vInStock)
        ' Stock goes from 5 to 2 after the sale of 3. The summary's sale total is 3, so the
        ' refused sale of 7 left no transaction row behind.
        Assert.Equal(3.0, db.getInventoryTransactionSummary(day.AddHours(-1), day.AddHours(1)).Sum(Function(r) r.vSale))
    End Sub

    <Fact>
    Public Sub itemStatusKeepsAPartOfAUnitInStock()
        Assert.True(db.addNewItemStatus(New itemStatus With {.vID = "IS1", .vItemID = "D21", .vInStock = 2.5}))
        ' The stock of 2.5 reads back exactly, so the column keeps fractions of a unit.
        Assert.Equal(2.5, db.getItemStatus("IS1").vInStock)
        Assert.True(db.updateItemStatus(New itemStatus With {.vID = "IS1", .vItemID = "D21", .vInStock = 0.5}))
        Assert.Equal(0.5, db.getItemStatus("IS1").vInStock)
    End Sub

    <Fact>
    Public Sub newStoreKeepsCityAndZipCodeApart()
        Assert.True(db.addNewStoreInfo(New storeInfo With {.vID = "20", .vStoreID = "ST20", .vCity = "Springfield", .vZipCode = "62701"}))
        ' Read as stored: getStoreInfo decrypts these columns.
        Assert.Equal("Springfield", readValue("restaurantPos", "SELECT city FROM storeInfo WHERE ID = '20'"))
        ' Each column is checked on its own, so the city and the zip code must land in their own
        ' columns.
        Assert.Equal("62701", readValue("restaurantPos", "SELECT zipCode FROM storeInfo WHERE ID = '20'"))
    End Sub

    <Fact>
    Public Sub purchaseOrderItemKeepsItsOriginalPriceAndBottleCreditWhenChanged()
        Assert.True(db.savePOItem(New poItem With {.vID = "POI7", .vPOID = "PO7", .vQty = 2, .vOriginalUnitPrice = 3.5, .vCreditBottle = 1.25}))
        ' The row is read back from the database before it is changed. The saved object therefore
        ' carries the stored price and bottle credit into the update.
        Dim item As poItem = db.getPOItem("POI7")
        item.vQty = 5
        Assert.True(db.savePOItem(item))
        Dim saved As poItem = Assert.Single(db.getALLPOItemByPOID("PO7"))
        Assert.Equal(5.0, saved.vQty)
        Assert.Equal(3.5, saved.vOriginalUnitPrice)
        ' Only the quantity was changed, from 2 to 5; the unit price of 3.5 and the bottle credit
        ' of 1.25 survive the second save.
        Assert.Equal(1.25, saved.vCreditBottle)
    End Sub

    <Fact>
    Public Sub generatedIngredientReportIsFoundByItsCreatedTime()
        Dim created As Date = Date.Today.AddDays(-15).AddHours(6)
        Assert.True(db.addAutoGeneratorReport(New autoGeneratorReport With {.vID = "AR1", .vHtmlReport = "<p>Rice</p>", .vCreatedTime = created}))
        ' The created time is a whole hour with no sub-second part, so exact Date equality holds
        ' after the round trip. The report is found by that time within one hour either side.
        Assert.Equal(created, Assert.Single(db.getListSendAutoGenerateReport(created.AddHours(-1), created.AddHours(1))).vCreatedTime)
    End Sub

    <Fact>
    Public Sub reservationsAppointmentsAndTables()
        Dim arrive As Date = Date.Today.AddHours(19)
        Assert.True(db.saveReservation(New reservation With {.vID = "RS1", .vFirstName = "Bo", .vArriveTime = arrive, .vStatus = "Booked"}))
        Assert.Equal("Bo", db.getSingleReservation("RS1").vFirstName)
        Assert.Equal("RS1", Assert.Single(db.getAllReservation(arrive.AddHours(-1), arrive.AddHours(1))).vID)

        ' The values bind in order to ID, startTime, endTime and firstName, and the appointment
        ' falls inside the same window as the reservation.
        insertRow("transactionPos", "INSERT INTO appointment (ID, startTime, endTime, firstName) VALUES (?, ?, ?, ?)", "AP1", arrive, arrive.AddHours(1), "Cy")
        Assert.Equal("Cy", db.getAppointment("AP1").vFirstName)
        Assert.Equal("AP1", Assert.Single(db.getListAppointment(arrive.AddHours(-1), arrive.AddHours(1))).vID)

        Assert.True(db.saveTableSection(New tableSection With {.vSectionID = "SEC1", .vName1 = "Patio", .vOrderType = "DineIn"}))
        ' Sections are listed by their order type, so "DineIn" returns SEC1.
        Assert.Equal("Patio", Assert.Single(db.getAllTableSection("DineIn")).vName1)
        Assert.True(db.addNewTableDB(New table With {.vID = "TB1", .vName = "12", .vSection = "SEC1"}))
        Assert.Equal("12", db.getSingleTable("TB1").vName)
        ' getTableSetting takes a section ID and returns the tables in it.
        Assert.Equal("TB1", Assert.Single(db.getTableSetting("SEC1")).vID)
        Assert.True(db.saveTableGroup(New tableGroup With {.vID = "7", .vName1 = "Bar"}))
        Assert.Equal("Bar", db.getSingleTableGroup("7").vName1)
        Assert.True(db.addTableStatus("TB1", "SEC1", "O9"))
        ' The table status row is found by a one-minute window around now, with an empty string as
        ' the last filter.
        Assert.Equal("O9", Assert.Single(db.getListTableStatus(Date.Now.AddMinutes(-1), Date.Now.AddMinutes(1), "")).vOrderID)
    End Sub

    <Fact>
    Public Sub reportsBatchesCloseOutCashDrawerAndPayOuts()
        Dim day As Date = Date.Today.AddDays(-2)
        Assert.True(db.saveOrderDB(New order With {.vOrderID = "O2", .vCheckInTime = day.AddHours(12), .vOrderStatus = defineVariable.statusPaid, .vTotal = 20, .vTip = 3}))
        Dim sales As returnData = db.getTotalOrderSaleReport(day, day.AddDays(1))
        Assert.Equal(1, sales.vCount)
        ' One paid order in the day, with a total of 20, gives a count of 1 and a total of 20.
        Assert.Equal(20D, sales.vTotal)

        Assert.True(db.saveCreditCardTran(New creditCardTran With {.vID = "CC1", .vAmountTotal = 20, .vAmountTip = 3, .vTransactionType = defineVariable.tranTypeCreditSale, .vTransactionTime = day.AddHours(12)}))
        ' The open-batch summary picks up the tip of 3 from CC1. After
        ' closeBatchAllOpenBatchCreditCardTran it reads 0, so closing moves that transaction out
        ' of the open batch.
        Assert.Equal(3.0, db.getAllOpenBatchCreditCardSummarySale().vTip)
        Assert.True(db.closeBatchAllOpenBatchCreditCardTran())
        Assert.Equal(0.0, db.getAllOpenBatchCreditCardSummarySale().vTip)
        Assert.True(db.addNewCreditBatch(New creditBatch With {.vID = "B1", .vBatchTime = day.AddHours(23), .vTotalBatchAmount = 23}))
        Assert.Equal(23.0, Assert.Single(db.getListCreditBatch(day, day.AddDays(1))).vTotalBatchAmount)
        ' The update under the same ID replaces the amount, 23 becoming 30, rather than adding a
        ' second batch.
        Assert.True(db.updateCreditBatch(New creditBatch With {.vID = "B1", .vBatchTime = day.AddHours(23), .vTotalBatchAmount = 30}))
        Assert.Equal(30.0, Assert.Single(db.getListCreditBatch(day, day.AddDays(1))).vTotalBatchAmount)

        Assert.True(db.saveClosedOut(New closedOut With {.vID = "CO1", .vIsCashIn = True, .vTerminalNo = 1, .vCashInAmount = 100, .vStartTime = day}))
        ' After a cash-in record for terminal 1, isCashInDB(1) returns 1.
        Assert.Equal(1, db.isCashInDB(1))
        Assert.Equal(100.0, db.getLastCashIn(1).vCashInAmount)

        Assert.True(db.savePayOut(New payOut With {.vID = "P1", .vPayAmount = 12, .vPayOutTime = day.AddHours(13), .vPaymentType = "Cash"}))
        ' The pay-out is found by its time inside the day, with its amount of 12.
        Assert.Equal(12.0, Assert.Single(db.payOutSummary(day, day.AddDays(1))).vPayAmount)
    End Sub

    <Fact>
    Public Sub saleByOrderTypeTotalsEveryOrderTypeWhenNoneIsGiven()
        Dim day As Date = Date.Today.AddDays(-20)
        Assert.True(db.saveOrderDB(New order With {.vOrderID = "O20", .vOrderType = "DineIn", .vCheckInTime = day.AddHours(12), .vOrderStatus = defineVariable.statusPaid, .vTotal = 10, .vTip = 2}))
        Assert.True(db.saveOrderDB(New order With {.vOrderID = "O21", .vOrderType = "ToGo", .vCheckInTime = day.AddHours(13), .vOrderStatus = defineVariable.statusPaid, .vTotal = 5, .vTip = 1}))
        Dim sales As returnData = db.getTotalSaleOrderType(day, day.AddDays(1))
        Assert.Equal(2, sales.vCount)
        ' With no order type given, both orders count: 10 + 5 = 15 in total, 2 + 1 = 3 in tips,
        ' and a count of 2.
        Assert.Equal(15.0, sales.vTotal)
        Assert.Equal(3.0, sales.vTip)
        ' Naming "DineIn" keeps only O20, so the total drops to 10.
        Assert.Equal(10.0, db.getTotalSaleOrderType(day, day.AddDays(1), initOrderType:="DineIn").vTotal)
    End Sub

    <Fact>
    Public Sub tipRateOfWorkingEmployeesForTheWholeDay()
        Assert.True(db.saveUserInfo(New userInfo With {.vID = "E5", .vLoginID = "bo", .vFirstName = "Bo", .vDinnerTipRate = 0.05}))
        Dim signIn As Date = Date.Today.AddDays(-25).AddHours(17)
        Assert.True(db.saveTimeCard(New timeCard With {.vID = "TC5", .vEmployeeID = "E5", .vSignInTime = signIn, .vLastActionStatus = defineVariable.statusSignIn}))
        Dim rate As returnData = db.getAverageOfTotalTipRateForTotalWorkingEmployee(signIn.AddHours(-1), signIn.AddHours(1))
        Assert.Equal(1, rate.vCount)
        ' One employee is on the clock in the window with vDinnerTipRate 0.05. The reported total
        ' tip rate is 5.0, which is the rate times 100.
        Assert.Equal(5.0, rate.vTotalTipRate)
    End Sub

    <Fact>
    Public Sub storeAndTerminalSettingsPrintersLicencesSystemCallsKitchenDisplayAndLogs()
        Dim storeSettings As New storeInfo
        storeSettings.vPhone1 = "555-0100"
        Assert.True(db.saveStoreDB(storeSettings))
        ' getStoreInfo takes no ID and returns the phone just saved from a storeInfo with no ID
        ' set.
        Assert.Equal("555-0100", db.getStoreInfo().vPhone1)
        Assert.True(db.saveStoreTerminalSetting(New terminalInfo With {.vID = 0, .vTerminalNo = 3, .vReceiptPrinterName = "Front"}))
        ' The terminal setting is saved with vID 0 and read back by getStoreTerminalSetting with
        ' no arguments.
        Assert.Equal(3, db.getStoreTerminalSetting().vTerminalNo)
        Assert.True(db.savePrinter(New printerInfo With {.vID = "PR1", .vDeviceName = "Kitchen"}))
        Assert.Equal("Kitchen", Assert.Single(db.getPrinterSetting()).vDeviceName)
        Assert.True(db.saveDeviceLicense(New deviceLicense With {.vID = "DL1", .vDeviceID = "PAD1", .vIsRegistered = True}))
        Assert.Equal("DL1", db.getDeviceLicense("PAD1").vID)
        ' The True value is bound as a Boolean parameter to isUseStoreForInventory.
        insertRow("restaurantPos", "INSERT INTO multiStoreInfo (storeID, storeName, isUseStoreForInventory) VALUES (?, ?, ?)", "ST2", "Uptown", True)
        Assert.Equal("Uptown", Assert.Single(db.getAllMultiStoreInfo()).vStoreName)

        Dim now As Date = Date.Now
        Assert.True(db.addNewSystemCall(New systemCall With {.vID = "SC1", .vTypeCall = 1, .vTransactionTime = now}))
        Assert.True(db.updateSystemCallStatus("SC1", 2, now, "E1", "Ann"))
        ' updateSystemCallStatus stores the status of 2, with the time and the employee ID and
        ' name given.
        Assert.Equal(2, db.getSystemCall("SC1").vStatus)
        Assert.True(db.addNewKitchenDisplayTran(New kitchenDisplayTran With {.vID = "K1", .vOrderID = "O1", .vPrinterName = "Kitchen", .vCheckInTime = now}))
        Assert.Equal("O1", Assert.Single(db.getListKitchenDisplayTran(now.AddMinutes(-1), now.AddMinutes(1))).vOrderID)
        Assert.True(db.addSystemLogDB(New posLog With {.vID = "SL1", .vAction = "Start", .vActionTime = now}))
        Assert.Equal("Start", db.getSystemLog("SL1").vAction)
        Assert.True(db.addOrderLogDB(New posLog With {.vID = "OL1", .vOrderID = "O1", .vAction = "Print", .vActionTime = now}))
        ' getLogForAOrder is given the log's own ID, OL1, and returns that log row.
        Assert.Equal("Print", db.getLogForAOrder("OL1").vAction)
    End Sub

    <Fact>
    Public Sub rulesAndErrorPathsTheJobsRestOn()
        ' A Boolean setting given as text is stored as 1/0, so it reads back as set.
        Assert.True(db.saveFoodType(New menuFoodType With {.vFoodTypeID = "FT9", .vType = defineVariable.foodType.request, .vFoodTypeName = New List(Of String) From {"Tea", "Cha"}, .vPopUpAlphaSelect = "True"}))
        ' The string "True" comes back unchanged through the food type's getter.
        Assert.Equal("True", db.getSingleFoodType("FT9").vPopUpAlphaSelect)

        ' A redeem above the balance is refused and its transaction rolled back.
        Dim day As Date = Date.Today.AddDays(-5)
        Assert.True(db.addNewGiftCardAndTransaction(New giftCard With {.vID = "G2", .vPurchaseAmount = 5, .vBalance = 5, .vIssueTime = day},
                                                    New giftCardTran With {.vID = "GT5", .vGiftCardID = "G2", .vPurchaseAmount = 5, .vTranAction = "Add", .vInvoiceTime = day}))
        Assert.False(db.updateGiftCardAndAddTransaction(New giftCardTran With {.vID = "GT6", .vGiftCardID = "G2", .vPurchaseAmount = 9, .vTranAction = "Sale", .vInvoiceTime = day}))
        Assert.Equal(5.0, db.getGiftcard("G2").vBalance)
        ' The refused redeem of 9 against a balance of 5 leaves the balance at 5 and the history
        ' at its single "Add" row.
        Assert.Single(db.getGiftcardTranHistory("G2"))

        ' Void orders stay out of the sales total.
        Assert.True(db.saveOrderDB(New order With {.vOrderID = "O5", .vCheckInTime = day.AddHours(12), .vOrderStatus = defineVariable.statusVoid, .vTotal = 8}))
        ' The only order in that day is void, so the count is 0.
        Assert.Equal(0, db.getTotalOrderSaleReport(day, day.AddDays(1)).vCount)

        ' A call that also names another database's table (the order log) does its work in one
        ' transaction: deleteOrderDB removes the order.
        Assert.True(db.deleteOrderDB("O5"))
        ' Reading a deleted order gives an order with an empty vOrderID, not Nothing.
        Assert.Equal("", db.getOrderDB("O5", initDoNotUseSerialObject:=True).vOrderID)
    End Sub

    <Fact>
    Public Sub dishSaleReportJoinsTheMenuAndTheOrdersOfTwoDatabases()
        Dim day As Date = Date.Today.AddDays(-9)
        Assert.True(db.saveDish(New menuDish With {.vItemID = "D7", .vFoodTypeID = "FT7", .vDishName = New List(Of String) From {"Dumpling", "Jiaozi"},
                                                   .vDishPrice = Enumerable.Repeat(6.0, 11).ToList()}))
        For i = 1 To 2
            Dim anOrder As New order With {.vOrderID = "O7" & i, .vCheckInTime = day.AddHours(11 + i), .vOrderStatus = defineVariable.statusPaid}
            anOrder.vDish.Add(New orderDish With {.vOrderDishID = "OD7" & i, .vOrderID = anOrder.vOrderID, .vItemID = "D7", .vQuantity = i, .vPrice = 6 * i})
            Assert.True(db.saveOrderDB(anOrder))
        Next
        ' Both orders fall in the day. The report folds them into one row for D7, with the name
        ' taken from the menu dish's first entry.
        Dim sale As returnData = Assert.Single(db.getDishSale(day, day.AddDays(1)))
        Assert.Equal("Dumpling", sale.vDishName1)
        Assert.Equal(3.0, sale.vQuantity)
        ' The quantities are 1 and 2 and the prices 6 and 12, giving 3 and 18.
        Assert.Equal(18.0, sale.vPrice)
    End Sub

    <Fact>
    Public Sub cardNumbersClearedFromOrderCommentsThroughTheRegisteredCharindex()
        Dim anOrder As New order With {.vOrderID = "O8", .vCheckInTime = Date.Today.AddDays(-12), .vOrderStatus = defineVariable.statusPaid}
        anOrder.vCustomerInfo.vComment = "Door<cc>4111111111111111</cc><ccExpDate>0127</ccExpDate>"
        Assert.True(db.saveOrderDB(anOrder))
        ' The cut-off is eleven days back, and the order was checked in twelve days back, so it is
        ' old enough to be cleared.
        Assert.True(db.emptyOrderTranCreditCardInfoDB(Date.Today.AddDays(-11)))
        ' Only the text between the card tags goes. "Door", which is outside the tags, and the
        ' empty tag pairs stay.
        Assert.Equal("Door<cc></cc><ccExpDate></ccExpDate>", db.getOrderDB("O8", initDoNotUseSerialObject:=True).vCustomerInfo.vComment)
    End Sub

    <Fact>
    Public Sub cardExpiryClearedOnlyBetweenItsTagsAndCardsOfCustomersBeforeTheCutOff()
        Dim anOrder As New order With {.vOrderID = "O9", .vCheckInTime = Date.Today.AddDays(-12), .vOrderStatus = defineVariable.statusPaid}
        anOrder.vCustomerInfo.vComment = "Gate 0127<ccExpDate>0127</ccExpDate>"
        Assert.True(db.saveOrderDB(anOrder))
        Assert.True(db.emptyOrderTranCreditCardInfoDB(Date.Today.AddDays(-11)))
        ' The same "0127" outside the tags survives; only the copy inside <ccExpDate> is removed.
        Assert.Equal("Gate 0127<ccExpDate></ccExpDate>", db.getOrderDB("O9", initDoNotUseSerialObject:=True).vCustomerInfo.vComment)

        Assert.True(db.addCustomerDb(New customerInfo With {.vCustomerID = "5550009", .vFirstComingDate = Date.Today.AddDays(-30), .vComment = "<cc>4111111111111111</cc>"}))
        Assert.True(db.emptyCustomerInfoCreditCard(Date.Today.AddDays(-11)))
        ' The customer first came thirty days back, before the cut-off, so the card number inside
        ' <cc> is cleared.
        Assert.Equal("<cc></cc>", db.getCustomerInfofromDB("5550009").vComment)
    End Sub

    <Fact>
    Public Sub itemDiscountTotalsFollowTheStoreAndTheInvoiceTime()
        Dim day As Date = Date.Today.AddDays(-15)
        For Each storeID In {"ST1", "ST2"}
            ' Check-in is the day before the window and invoice time is at noon inside it. Both
            ' orders are therefore found only because isInvoiceTime selects by invoice time.
            Dim anOrder As New order With {.vOrderID = "O-" & storeID, .vStoreID = storeID, .vCheckInTime = day.AddDays(-1), .vInvoiceOrderTime = day.AddHours(12), .vOrderStatus = defineVariable.statusPaid}
            Dim dish As New orderDish With {.vOrderDishID = "OD-" & storeID, .vOrderID = anOrder.vOrderID, .vItemID = "D1", .vQuantity = 1, .vPrice = 10, .vStatus = "Sent"}
            ' The sub dish's item ID carries the <Disc> tag, its price of −2 is the discount, and
            ' its comment holds discount type 3.
            dish.vSubDish.Add(New orderSubDish With {.vOrderSubDishID = "OS-" & storeID, .vOrderDishID = dish.vOrderDishID, .vItemID = "<Disc>Disc</Disc>", .vQuantity = 1, .vPrice = -2, .vStatus = "Sent", .vComment = "<DiscType>3</DiscType>"})
            anOrder.vDish.Add(dish)
            Assert.True(db.saveOrderDB(anOrder))
        Next
        Dim totals As returnData = Assert.Single(db.getSumOfAllOrderDiscount(day, day.AddDays(1), isInvoiceTime:=True, initStoreID:="ST1"))
        Assert.Equal(-2.0, totals.vItemDiscount)
        ' The ST1 filter keeps one of the two discounts: a total of −2 and a count of 1.
        Assert.Equal(1, totals.vItemDiscountCount)
        ' Without a store filter, both stores' discount rows are returned.
        Assert.Equal(2, db.getAllOrderItemDiscountDetail(day, day.AddDays(1), isInvoiceTime:=True).Count)
        ' The store filter names the order's storeID, which the joined menuDish also has.
        Assert.Single(db.getAllOrderItemDiscountDetail(day, day.AddDays(1), isInvoiceTime:=True, initStoreID:="ST1"))
        ' The ST1 discount is grouped under its discount type, giving a single group that totals
        ' −2.
        Assert.Equal(-2.0, Assert.Single(db.getGroupDiscountTypeOrderItemDiscountTotal(day, day.AddDays(1), isInvoiceTime:=True, initStoreID:="ST1")).vTotal)
    End Sub

    <Fact>
    Public Sub webOrderInvoicesAndTheirCleanUp()
        Dim invoiceNo As Double = db.getMaxWebOrderInvoiceNo()
        ' On an empty store, the next web invoice number is 70001.
        Assert.Equal(70001.0, invoiceNo)
        Assert.True(db.addWebOrderInvoice(New webOrderInvoice With {.vID = "W1", .vOrderID = "WO1", .vWebOrderInvoice = invoiceNo, .vCheckInTime = Date.Now}))
        Assert.True(db.isExistWebOrderInvoice("W1"))
        Assert.True(db.updateWebOrderInvoice(New webOrderInvoice With {.vID = "W1", .vOrderID = "WO1", .vWebOrderInvoice = invoiceNo, .vTotal = 18}))
        ' With 70001 now in use, getMaxWebOrderInvoiceNo returns 70002, one past the highest
        ' stored number.
        Assert.Equal(70002.0, db.getMaxWebOrderInvoiceNo())
        Assert.False(db.isDuplicateWebOrderInvoiceNo(invoiceNo))

        ' The web order is placed ten days back, before the cut-off of one day back used by the
        ' clean-up below.
        insertRow("webOrderPos", "INSERT INTO [order] (orderID, checkInTime) VALUES (?, ?)", "WO1", Date.Now.AddDays(-10))
        Assert.True(db.clearWebOrderTransactionDB(Date.Now.AddDays(-1)))
        Assert.True(db.addNewClientMessage(New clientMessage With {.vID = "M1", .vOrderID = "WO1", .vCreatedTime = Date.Now}))
        Assert.Equal("WO1", db.getClientMessage("M1").vOrderID)
    End Sub

    <Fact>
    Public Sub orderListsByTypeAndOpenOrdersWithoutAStatus()
        Dim day As Date = Date.Today.AddDays(-20)
        For Each row In {Tuple.Create("O21", day.AddDays(-10), "DineIn"), Tuple.Create("O22", day.AddHours(12), "Delivery"), Tuple.Create("O23", day.AddHours(13), "Delivery")}
            Assert.True(db.saveOrderDB(New order With {.vOrderID = row.Item1, .vCheckInTime = row.Item2, .vOrderType = row.Item3, .vOrderStatus = defineVariable.statusPaid}))
        Next
        ' Sets orderStatus to NULL for O21 and O23, a state the order objects saved above do not
        ' carry.
        insertRow("transactionPos", "UPDATE [order] SET [orderStatus] = NULL WHERE [orderID] IN (?, ?)", "O21", "O23")

        ' A type's list keeps to the time window; an order without a status counts as open.
        Assert.Equal({"O22", "O23"}, db.getAllOrderAndCustomerInfo("Delivery", day, day.AddDays(1)).Select(Function(o) o.vOrderID).OrderBy(Function(id) id))
        ' O21 also has no status but was checked in ten days before the window, so only O23 is
        ' listed as open.
        Assert.Equal("O23", Assert.Single(db.getAllOrderAndCustomerInfo("OpenOrder", day, day.AddDays(1))).vOrderID)
    End Sub

    <Fact>
    Public Sub giftCardSaleKeepsItsTip()
        Dim now As Date = Date.Now
        Assert.True(db.addNewGiftCardAndTransaction(New giftCard With {.vID = "G3", .vPurchaseAmount = 30, .vBalance = 30, .vIssueTime = now},
                                                    New giftCardTran With {.vID = "GT7", .vGiftCardID = "G3", .vPurchaseAmount = 30, .vTranAction = "Add", .vInvoiceTime = now}))
        Assert.True(db.updateGiftCardAndAddTransaction(New giftCardTran With {.vID = "GT8", .vGiftCardID = "G3", .vPurchaseAmount = 12, .vTipAmount = 2, .vTranAction = "Sale", .vInvoiceTime = now}))
        ' The tip of 2 given with the sale is stored on that transaction row and read back from
        ' the history.
        Assert.Equal(2.0, db.getGiftcardTranHistory("G3").Single(Function(t) t.vID = "GT8").vTipAmount)
    End Sub

    <Fact>
    Public Sub itemDeductNumbersGoOnPastFourDigits()
        Assert.True(db.addNewItemDeduct(New itemDeduct With {.vID = "DED8", .vItemID = "9999", .vType = 8}))
        Assert.True(db.addNewItemDeduct(New itemDeduct With {.vID = "DED9", .vItemID = "10000", .vType = 8}))
        ' The IDs are compared as numbers: 10000 is taken as the highest, giving 10001. A text
        ' comparison would have ranked "9999" highest instead.
        Assert.Equal("10001", db.getMaxItemDeductItemID(8))
    End Sub
End Class

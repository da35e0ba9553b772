using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Net;
using System.Net.Sockets;
using System.Threading;
using System.Threading.Tasks;
using solvaRa.Services;
using velmeTia;
using Xunit;

namespace solvaRa.Tests
{
    // The store server stand-in (stubs/storeApi) on 127.0.0.1 with its own copy of the seed file,
    // and the app's client pointed at it as PageMain does: the store settings first, then the
    // store's client ID and secret they hand over.
    public class storeApiServerFixture : IDisposable
    {
        public storeApi.storeApiServer server;
        public string baseUrl;
        /// <summary>
        /// Each fixture works on its own temp copy, so edits made through this path never touch the
        /// shipped seed file; Dispose deletes it.
        /// </summary>
        public string seedPath = Path.GetTempFileName();
        public webServicesApi posWcf;
        public storeInfo store;

        public storeApiServerFixture()
        {
            // Overwrite is needed because GetTempFileName has already created the file.
            File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "storeApiSeed.json"), seedPath, true);
            // Binding port 0 lets the OS choose a free port; the listener is stopped right away so
            // the server can take that port.
            TcpListener tempListener = new TcpListener(IPAddress.Loopback, 0);
            tempListener.Start();
            int tempPort = ((IPEndPoint)tempListener.LocalEndpoint).Port;
            tempListener.Stop();
            server = new storeApi.storeApiServer(tempPort, seedPath);
            server.start();
            baseUrl = "http://127.0.0.1:" + tempPort;
            posWcf = new webServicesApi(baseUrl);
            // Blocks on Result because a constructor cannot await; setCredentials must follow,
            // since the client ID and secret come from this reply.
            store = posWcf.getOnlineStoreInfo("").Result;
            posWcf.setCredentials(store.vStoreAppClientID, store.vStoreAppClientSecret);
        }

        public heroWebApiServices getPosClient()
        {
            // A fresh POS-side client on each call, with the credentials the store info handed
            // over.
            return new heroWebApiServices(baseUrl, store.vStoreAppClientID, store.vStoreAppClientSecret);
        }

        public async Task<string> registerAsync(string initLoginID, string initPassword)
        {
            // The password is sent already encrypted, as in every account call here; the returned
            // login ID is empty when the ID is taken, as aWrongPasswordGivesNoUser checks.
            webLoginUser tempUser = await posWcf.registerNewAccountWs(new webLoginUser { vLoginID = initLoginID, vPassword = defineVariable.mySecurity.Encrypt(initPassword), vFirstName = "Ann", vLastName = "Lee" });
            return tempUser.vLoginID;
        }

        // A pick-up order priced by the velmeTia rules, paid with the given payment type.
        public order buildOrder(double initPrice, string initPaymentType)
        {
            order tempOrder = takeOrderFunction.buildNewOrder("w", "PickUp");
            orderDish tempDish = takeOrderFunction.buildCustomizeOrderDish(tempOrder, "Beef Noodle Soup", 1, initPrice, 0, "", 0, "Beef Noodle Soup", "Beef Noodle Soup", "webOrder");
            tempOrder.addDish(tempDish, tempDish.vOrderDishID);
            // Totals such as vSubTotal and vTotal are worked out here, after the dish is added;
            // the reward and gift-card tests read them.
            tempOrder.calculateOrder();
            // The comment carries tagged fields, an encrypted value under cc and the card type;
            // cardType steers how the server takes payment, for example Cash passes with real-time
            // charging on and eGiftCard uses vPaymentTypeID.
            tempOrder.vCustomerInfo.vComment = "<Remark1></Remark1><cc>" + defineVariable.mySecurity.Encrypt("4111111111111111") + "</cc><cardType>" + initPaymentType + "</cardType>";
            return tempOrder;
        }

        public void Dispose()
        {
            server.stop();
            File.Delete(seedPath);
        }
    }

    public class webServicesApiTests : IClassFixture<storeApiServerFixture>
    {
        private storeApiServerFixture fixture;
        private webServicesApi posWcf;

        /// <summary>
        /// xUnit makes a new instance for every test but passes the same fixture, so server state
        /// carries over between tests.
        /// </summary>
        public webServicesApiTests(storeApiServerFixture initFixture)
        {
            fixture = initFixture;
            posWcf = fixture.posWcf;
            // Filled with an empty terminalInfo only while still null, so a value set elsewhere in
            // the process is kept.
            if (defineVariable.rstTerminalInfo == null)
            {
                defineVariable.rstTerminalInfo = new terminalInfo();
            }
        }

        [Fact]
        public async Task theStoreSettingsHoursTablesAndClockLoad()
        {
            Assert.NotEqual("", fixture.store.vXmlSetting);
            Assert.False(fixture.store.vDoNotUsePickupForWebOrder);
            Assert.Contains(await posWcf.getAllMisc((int)defineVariable.typeMisc.printingAndSystemName), x => x.vID == "PickUpP" && x.vName[0] == "Pick Up");
            // Asked right after a fetch with that fetch's update time, the server must report
            // nothing newer; aSettingChangedOnTheServerIsPickedUp checks the opposite.
            Assert.False(await posWcf.getIsRequireGetNewStoreSettingWs((await posWcf.getOnlineStoreInfo("")).vLastUpdateTime));
            // Same hours checked at noon and at 23:00, with the time passed in so the result does
            // not hang on the real clock.
            Assert.True(await posWcf.isOnlineStoreAppOpenNow(fixture.store.vWebOrderOpenTime, fixture.store.vWebOrderCloseTime, false, fixture.store.vWebOrderTimeZone, false, new DateTime(2026, 1, 1, 12, 0, 0)));
            Assert.False(await posWcf.isOnlineStoreAppOpenNow(fixture.store.vWebOrderOpenTime, fixture.store.vWebOrderCloseTime, false, fixture.store.vWebOrderTimeZone, false, new DateTime(2026, 1, 1, 23, 0, 0)));
            Assert.True(Math.Abs((await posWcf.getServerTime("") - DateTime.Now).TotalMinutes) < 1);

            Assert.Equal(new[] { "Maple Cup Downtown", "Maple Cup Westside" }, (await posWcf.getAllMultiStoreInfo()).Select(x => x.vStoreName));
            Assert.Equal("Maple Cup Westside", (await posWcf.getOnlineStoreInfo("s2")).vStoreName);
            // Single fails unless store s1 has exactly one dine-in section; that section must hold
            // three tables.
            tableSection tempSection = (await posWcf.getAllTableSection("DineIn", "s1")).Single();
            Assert.Equal(3, (await posWcf.getTableSetting(tempSection.vSectionID, "DineIn")).Count);
        }

        [Fact]
        public async Task aSettingChangedOnTheServerIsPickedUp()
        {
            storeInfo tempBefore = await posWcf.getOnlineStoreInfo("");
            // Pauses over a second so the edit lands at a later second than tempBefore's update
            // time.
            Thread.Sleep(1100);
            // Edits the fixture's seed copy on disk, which the asserts expect the server to pick
            // up; later tests in the class see the changed announcement.
            File.WriteAllText(fixture.seedPath, File.ReadAllText(fixture.seedPath).Replace("Order ahead and skip the line.", "Closed on Monday."));

            Assert.True(await posWcf.getIsRequireGetNewStoreSettingWs(tempBefore.vLastUpdateTime));
            Assert.Equal("Closed on Monday.", (await posWcf.getOnlineStoreInfo("")).vWebAnnouncement);
        }

        [Fact]
        public async Task theMenuLoads()
        {
            Assert.Equal(new[] { "Appetizers", "Noodles" }, (await posWcf.getAllFoodType(defineVariable.foodType.dish, false, "s1", "")).Select(x => x.vFoodTypeName[0]));
            List<menuDish> tempNoodles = await posWcf.getListMenuDishByFoodType("ft2", false, true);
            Assert.Equal(new[] { "d3", "d4" }, tempNoodles.Select(x => x.vItemID));
            Assert.Equal(12.5, (await posWcf.getMenuDish("d3")).vDishPrice[(int)defineVariable.ItemPrice.large]);
            // The first noodle dish's accessory and request food type IDs each lead to two items.
            Assert.Equal(2, (await posWcf.getAccessoryItemByFoodTypeForWeb(tempNoodles[0].vAccessoryFT)).Count);
            Assert.Equal(2, (await posWcf.getRequestItemByFoodTypeForWeb(tempNoodles[0].vRequestFT)).Count);
            Assert.Equal("Extra Spicy", (await posWcf.getMenuSubDish("r1")).vDishName[0]);
        }

        [Fact]
        public async Task anAccountIsRegisteredChangedResetAndDeleted()
        {
            Assert.Equal("amy@example.com", await fixture.registerAsync("amy@example.com", "pw1"));
            webLoginUser tempUser = await posWcf.getWebLoginUser("amy@example.com", "pw1");
            Assert.Equal("Ann", tempUser.vFirstName);

            tempUser.vFirstName = "Amy";
            Assert.Equal("Amy", (await posWcf.updateWebUserProfileWs(tempUser)).vFirstName);
            // A password change sends the old password as well as the new one, both encrypted.
            tempUser.vOldPassword = defineVariable.mySecurity.Encrypt("pw1");
            tempUser.vPassword = defineVariable.mySecurity.Encrypt("pw2");
            Assert.Equal("amy@example.com", (await posWcf.updateWebUserPasswordtWs(tempUser)).vLoginID);
            Assert.Equal("amy@example.com", (await posWcf.getWebLoginUser("amy@example.com", "pw2")).vLoginID);

            Assert.True(await posWcf.restEmailPassword("amy@example.com"));
            string tempNewPassword = storeApi.mailOutbox.listMail.Last()[2].Split(' ').Last();
            Assert.Equal("amy@example.com", (await posWcf.getWebLoginUser("amy@example.com", tempNewPassword)).vLoginID);

            Assert.True(await posWcf.requestDeleteAccountOneTimeCode("amy@example.com"));
            // The one-time code is the fifth word of that element with a trailing comma cut, so
            // this line depends on the mail's wording; a wrong code must not delete the account.
            string tempCode = storeApi.mailOutbox.listMail.Last()[2].Split(' ')[4].TrimEnd(',');
            Assert.False(await posWcf.deleteAccount("amy@example.com", "000000"));
            Assert.True(await posWcf.deleteAccount("amy@example.com", tempCode));
            // After deletion, logging in gives a user with an empty login ID instead of throwing.
            Assert.Equal("", (await posWcf.getWebLoginUser("amy@example.com", tempNewPassword)).vLoginID);
        }

        [Fact]
        public async Task aWrongPasswordGivesNoUser()
        {
            await fixture.registerAsync("ben@example.com", "right");
            webLoginUser tempUser = await posWcf.getWebLoginUser("ben@example.com", "wrong");

            // A failed login returns a user with an empty login ID and an error message, not null.
            Assert.Equal("", tempUser.vLoginID);
            Assert.NotEqual("", tempUser.vErrorMsg);
            Assert.Equal("", (await posWcf.registerNewAccountWs(new webLoginUser { vLoginID = "ben@example.com" })).vLoginID);
        }

        [Fact]
        public async Task deliveryAddressesAndTheFeeByDistance()
        {
            deliveryAddress tempHome = new deliveryAddress { vID = "h1", vCustomerID = "cat@example.com", vStreetNumber = "5", vStreetName = "Elm St", vCity = "Springfield", vState = "IL", vZip = "62704" };
            deliveryAddress tempWork = new deliveryAddress { vID = "w1", vCustomerID = "cat@example.com", vStreetNumber = "1", vStreetName = "Lake St", vCity = "Chicago", vState = "IL", vZip = "60601" };
            Assert.True(await posWcf.saveDeliveryAddressWs(tempHome));
            Assert.True(await posWcf.saveDeliveryAddressWs(tempWork));
            // Default is set to w1 and then h1, so the later call must win.
            Assert.True(await posWcf.setDeliveryAddressDefaultAddress(tempWork));
            Assert.True(await posWcf.setDeliveryAddressDefaultAddress(tempHome));

            Assert.Equal("h1", (await posWcf.getDefaultDeliveryAddress("cat@example.com")).vID);
            Assert.Equal(2, (await posWcf.getListDeliveryAddress("cat@example.com")).Count);
            Assert.Equal("Lake St", (await posWcf.getDeliveryAddress("w1")).vStreetName);
            // 62701 to 62704 is 3.13 miles, at the store's 1.50 a mile; Chicago is past its 8 miles.
            Assert.Equal(4.7, await posWcf.getDeliveryFeeByDistance(fixture.store.getStoreMapAddress(), tempHome.getMapAddress()));
            Assert.Equal(-2, await posWcf.getDeliveryFeeByDistance(fixture.store.getStoreMapAddress(), tempWork.getMapAddress()));
        }

        [Fact]
        public async Task paymentMethodsAreAddedMadeDefaultAndDeleted()
        {
            paymentMethod tempVisa = new paymentMethod { vID = "p1", vCustomerID = "dan@example.com", vMaskAccount = "XXXX1111", vCardType = "Visa" };
            paymentMethod tempAmex = new paymentMethod { vID = "p2", vCustomerID = "dan@example.com", vMaskAccount = "XXXX0005", vCardType = "Amex" };
            // Visa goes through the token call and Amex through the plain one; once Amex is
            // deleted the remaining Visa must still hold a token.
            Assert.True(await posWcf.savePaymentMethodAsTokenWs(tempVisa));
            Assert.True(await posWcf.savePaymentMethodWs(tempAmex));
            Assert.True(await posWcf.setPaymentMethodDefaultPayment(tempAmex));
            Assert.Equal("p2", (await posWcf.getDefaultPaymentMethod("dan@example.com")).vID);

            Assert.True(await posWcf.deletePaymentMethod("p2", "dan@example.com"));
            Assert.Equal("p1", (await posWcf.getListPaymentMethod("dan@example.com")).Single().vID);
            Assert.NotEqual("", (await posWcf.getListPaymentMethod("dan@example.com")).Single().vToken);
        }

        [Fact]
        public async Task aClientMessageIsHeldOnlyWithTextFromAnAccount()
        {
            await fixture.registerAsync("liz@example.com", "pw");
            Assert.True(await posWcf.saveClientMessageWs(new clientMessage { vLoginID = "liz@example.com", vTitle = "Curbside 3", vRequestMessage = "Blue car" }));
            Assert.Equal("Blue car", fixture.server.data.listClientMessage.Single(x => x.vLoginID == "liz@example.com").vRequestMessage);

            // Refused for empty text and for a login ID never registered.
            Assert.False(await posWcf.saveClientMessageWs(new clientMessage { vLoginID = "liz@example.com", vRequestMessage = "" }));
            Assert.False(await posWcf.saveClientMessageWs(new clientMessage { vLoginID = "nobody@example.com", vRequestMessage = "Red car" }));
        }

        [Fact]
        public async Task anOrderIsPlacedAndShowsInTheHistory()
        {
            await fixture.registerAsync("eve@example.com", "pw");
            // The returned order carries the server's error message, empty on success, and the web
            // invoice number it assigned.
            order tempPaid = await posWcf.payWebOrder("eve@example.com", 1, fixture.buildOrder(12.5, "Visa"));

            Assert.Equal("", tempPaid.vErrorMsg);
            Assert.True(tempPaid.vWebOrderInvoiceNo > 0);
            Assert.Equal(1.0, await posWcf.getWebLoginUserNumOfComing("eve@example.com"));
            Assert.Equal(tempPaid.vWebOrderInvoiceNo, (await posWcf.getOrderHistory("eve@example.com")).Single().vWebOrderInvoiceNo);
            // A cutoff one minute after now keeps the just-placed order inside the range.
            string tempOrderID = (await posWcf.getWebOrderHistoryListOfOrderID("eve@example.com", DateTime.Now.AddMinutes(1), "")).Single();
            Assert.Equal(tempPaid.vDish.Single().vItemID, (await posWcf.getWebOrder(tempOrderID)).vDish.Single().vItemID);
            Assert.Equal("Received", (await posWcf.getWebOrderPaymentStatus(tempOrderID, "eve@example.com", "")).vOrderStatus);
        }

        [Fact]
        public async Task aCardChargedInRealTimeIsDeclined()
        {
            await fixture.registerAsync("fay@example.com", "pw");
            // Switches on real-time charging in the server's in-memory settings; finally switches
            // it off even if an assert fails, since later tests share the fixture.
            fixture.server.data.store.vIsRealTimeWebOrderPayment = true;
            try
            {
                order tempOrder = await posWcf.payWebOrder("fay@example.com", 1, fixture.buildOrder(12.5, "Visa"));

                Assert.StartsWith("Declined", tempOrder.vErrorMsg);
                Assert.Empty(await posWcf.getOrderHistory("fay@example.com"));
                Assert.Equal("", (await posWcf.payWebOrder("fay@example.com", 1, fixture.buildOrder(12.5, "Cash"))).vErrorMsg);
            }
            finally
            {
                fixture.server.data.store.vIsRealTimeWebOrderPayment = false;
            }
        }

        [Fact]
        public async Task rewardPointsAreEarnedScannedRedeemedAndSeenByThePos()
        {
            await fixture.registerAsync("gus@example.com", "pw");
            await posWcf.payWebOrder("gus@example.com", 1, fixture.buildOrder(12.5, "Visa"));
            // One 12.5 dish earns 12.5 points.
            Assert.Equal(12.5, await posWcf.getRewardCurrentPoint("gus@example.com"));

            heroWebApiServices tempPos = fixture.getPosClient();
            // The POS records scan transaction scan1 worth 50 points; the customer claims it by
            // scanning a URL whose data parameter is that ID, and a second scan of it is refused.
            Assert.True(tempPos.addNewRewardTranScanByCustomerWs(new rewardTran { vID = "scan1", vPoint = 50, vInvoiceTime = DateTime.Now }));
            Assert.StartsWith("Added 50", await posWcf.addRewardPointByScanQRCode("gus@example.com", "https://maple.example/reward?data=scan1"));
            Assert.Equal("The QR code was used already.", await posWcf.addRewardPointByScanQRCode("gus@example.com", "https://maple.example/reward?data=scan1"));
            // 12.5 + 50 = 62.5, the repeated scan adding nothing; history holds two entries.
            Assert.Equal(62.5, (await posWcf.getReward("gus@example.com")).vCurrentPoint);
            Assert.Equal(2, tempPos.getRewardCardHistoryWs("gus@example.com").Count);

            order tempOrder = fixture.buildOrder(20, "Visa");
            // The redeem request rides in the order's XML note, 50 points for a 0.5 coupon; saving
            // with pass2_redeemReward applies it to vCoupon.
            string tempSetting = "<initPointUse>50</initPointUse><initRedeemCouponAmt>0.5</initRedeemCouponAmt><initCustomerID>gus@example.com</initCustomerID>";
            tempOrder.vXmlNote += "<tempParameterSetting>" + tempSetting + "</tempParameterSetting>";
            tempOrder = await posWcf.saveWebOrder((int)typeSaveWebOrder.pass2_redeemReward, tempOrder);
            Assert.Equal(0.5, tempOrder.vCoupon);
            await posWcf.payWebOrder("gus@example.com", 1, tempOrder);
            // Summing with Sale entries negated and all others positive must give 62.5, less the
            // 50 redeemed, plus the new order's subtotal.
            Assert.Equal(62.5 - 50 + tempOrder.vSubTotal, (await posWcf.getRewardCardHistory("gus@example.com")).Sum(x => x.vTranAction == "Sale" ? -x.vPoint : x.vPoint));

            DateTime tempCodeTime = DateTime.Now;
            // A code saved by the app with its time must be found by the POS client given the same
            // code and time.
            Assert.True(await posWcf.updateRewardOneTimeCode("gus@example.com", "2468", tempCodeTime));
            Assert.Equal("gus@example.com", tempPos.getVerifyRewardOneTimeCode("gus@example.com", "2468", tempCodeTime).vRewardID);
        }

        [Fact]
        public async Task aScannedCodeWhoseBase64HoldsASlashAddsItsPoints()
        {
            await fixture.registerAsync("max@example.com", "pw");
            // Checks the premise: the encoded form of this URL must contain a slash, and the scan
            // must still credit its 30 points.
            Assert.Contains("/", posCommonApi.getWebApiParamEncodeString("https://store.example/r?data=scan001"));
            Assert.True(fixture.getPosClient().addNewRewardTranScanByCustomerWs(new rewardTran { vID = "scan001", vPoint = 30, vInvoiceTime = DateTime.Now }));

            Assert.StartsWith("Added 30", await posWcf.addRewardPointByScanQRCode("max@example.com", "https://store.example/r?data=scan001"));
            Assert.Equal(30.0, await posWcf.getRewardCurrentPoint("max@example.com"));
        }

        [Fact]
        public async Task eGiftCardsAreBoughtSpentPassedOnAndRedeemedAtThePos()
        {
            await fixture.registerAsync("hal@example.com", "pw");
            giftCardSell tempSell = (await posWcf.getListGiftCardSell("s1", "")).First(x => x.vCardValue == 25);
            tempSell.vQty = 2;
            order tempOrder = takeOrderFunction.buildNewOrderGiftCard("g", "eGiftCard", "1");
            // The serialized card offer goes in the web order note, and the dish line carries
            // quantity 2 at 25.
            tempOrder.vWebOrderXmlNote = "<eGiftCardSellOrder>" + posCommonApi.SerializeAnObject(tempSell) + "</eGiftCardSellOrder>";
            orderDish tempDish = takeOrderFunction.buildCustomizeOrderDish(tempOrder, "GiftCard Value:25.00", 2, 25, 0, "", 0, "GiftCard", "GiftCard", "webOrder");
            tempOrder.addDish(tempDish, tempDish.vOrderDishID);
            tempOrder.calculateOrder();
            tempOrder.vCustomerInfo.vComment = "<cardType>Visa</cardType>";
            Assert.Equal("", (await posWcf.payWebOrder("hal@example.com", 1, tempOrder)).vErrorMsg);
            List<giftCard> tempCards = await posWcf.getListEGiftCard("hal@example.com");
            // Quantity 2 issues two separate cards of 25 each.
            Assert.Equal(new[] { 25.0, 25.0 }, tempCards.Select(x => x.vBalance));

            order tempMeal = fixture.buildOrder(10, "eGiftCard");
            // For an eGiftCard payment the card is named by vPaymentTypeID.
            tempMeal.vPaymentTypeID = tempCards[0].vID;
            Assert.Equal("Paid", (await posWcf.payWebOrder("hal@example.com", 1, tempMeal)).vOrderStatus);

            // Transfer is enabled on the second card first; in the next test a card never enabled
            // fails to transfer.
            Assert.True(await posWcf.setIsAllowGiftCardTransferWs(tempCards[1].vID, "hal@example.com", true));
            Assert.True(await posWcf.transferGiftCardOwnerWs(tempCards[1].vID, "hal@example.com", "ivy@example.com"));
            Assert.Equal(tempCards[1].vID, (await posWcf.getListEGiftCard("ivy@example.com")).Single().vID);

            heroWebApiServices tempPos = fixture.getPosClient();
            // The first card paid for the meal, so its POS balance is 25 less the meal total, to
            // two decimal places.
            Assert.Equal(25 - tempMeal.vTotal, tempPos.getGiftcardWs(tempCards[0].vID).vBalance, 2);
            // A POS Sale of 5 on the passed-on card shows in the new owner's list: 25 - 5 = 20.
            Assert.True(tempPos.updateGiftCardAndAddTransactionWs(new giftCardTran { vID = "gt1", vGiftCardID = tempCards[1].vID, vTranAction = "Sale", vPurchaseAmount = 5, vInvoiceTime = DateTime.Now }));
            Assert.Equal(20.0, (await posWcf.getListEGiftCard("ivy@example.com")).Single().vBalance);
        }

        [Fact]
        public async Task anEGiftCardPaysOnlyForItsOwnerAndWithinItsBalance()
        {
            await fixture.registerAsync("jon@example.com", "pw");
            fixture.getPosClient().addNewGiftCardAndTransactionWs(new giftCard { vID = "E-50", vBalance = 5, vXmlSetting = "<customerID>jon@example.com</customerID>" }, new giftCardTran { vID = "gt2", vGiftCardID = "E-50", vTranAction = "Issue", vPurchaseAmount = 5 });
            order tempOrder = fixture.buildOrder(10, "eGiftCard");
            tempOrder.vPaymentTypeID = "E-50";

            // A 10 order exceeds the card's balance of 5; the next order, from an account not
            // owning E-50, names no card and must fail too.
            Assert.NotEqual("", (await posWcf.payWebOrder("jon@example.com", 1, tempOrder)).vErrorMsg);
            Assert.NotEqual("", (await posWcf.payWebOrder("kim@example.com", 1, fixture.buildOrder(1, "eGiftCard"))).vErrorMsg);
            Assert.False(await posWcf.transferGiftCardOwnerWs("E-50", "jon@example.com", "kim@example.com"));
            Assert.Equal(5.0, (await posWcf.getListEGiftCard("jon@example.com")).Single().vBalance);
        }

        [Fact]
        public async Task couponsAndPromotionsLoad()
        {
            // Two deduct items exist, yet only SAVE10 is listed as a coupon.
            Assert.Equal("SAVE10", (await posWcf.getListOfCoupon(1, "", "", fixture.store.vWebOrderTimeZone)).Single().vItemID);
            Assert.Equal(2, (await posWcf.getAllItemDeduct(1)).Count);
            // The code is given in lower case and must still yield a rate of 0.1.
            Assert.Equal(0.1, (await posWcf.getItemDeduct("save10", 1, "", fixture.store.vWebOrderTimeZone, "s1")).vAmountRate);
            itemDeduct tempEnded = await posWcf.getItemDeduct("OLD5", 1, "", fixture.store.vWebOrderTimeZone, "s1");
            // An expired coupon comes back as an item with an empty ID and an error message, not
            // as null.
            Assert.Equal("", tempEnded.vID);
            Assert.StartsWith("The coupon expired", tempEnded.vErrorMsg);
        }
    }
}

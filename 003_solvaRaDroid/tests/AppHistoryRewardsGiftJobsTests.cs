using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Text.RegularExpressions;
using System.Threading;
using System.Threading.Tasks;
using AndroidHost;
using solvaRa.Tests;
using solvaRa.Views;
using velmeTia;
using Xamarin.Forms.Platform.Android;
using Xunit;

namespace solvaRa.Droid.Tests
{
    // Issue 7's jobs 10-13 (order history and reorder, rewards, promotions, e-gift cards), driven from MainActivity's start on the phone
    // stand-in against the store server stand-in. The customer signs in with the calls PageLoginIn makes; past orders are paid through
    // webServicesApi as PagePayment pays them. A store setting a job needs is changed in the server's seed file, which the app takes
    // in when a tab page shows.
    public class AppHistoryRewardsGiftJobsTests : IClassFixture<storeApiServerFixture>, IDisposable
    {
        readonly Phone phone = new Phone();
        readonly storeApiServerFixture fixture;

        public AppHistoryRewardsGiftJobsTests(storeApiServerFixture initFixture)
        {
            fixture = initFixture;
            Xamarin.Essentials.Preferences.Set("primaryWebUriEndPoint", fixture.baseUrl);
            phone.Start(typeof(MainActivity).Assembly);
        }

        // The phone as found: no server named, no store loaded, no one signed in.
        public void Dispose()
        {
            Xamarin.Essentials.Preferences.Set("primaryWebUriEndPoint", null);
            globalVariable.globleLoginUserInfo = new webLoginUser();
            globalVariable.setPreferencesUserInfo(globalVariable.globleLoginUserInfo);
            defineVariable.restaurant = new storeInfo();
        }

        [Fact]
        public void orderHistoryShowsThePastOrdersAndTheirDetailsAndAddsAPastDishToTheNewOrder()
        {
            changeStoreSetting("\"vTypeListMenuLayout\": 0", "\"vTypeListMenuLayout\": 5");
            signIn("olga@example.com");
            order tempFirst = placeOrder("olga@example.com", "d4");
            order tempSecond = placeOrder("olga@example.com", "d1", "d4");

            tapOn("tab: More");
            tapOn("row: Order History");
            Assert.Matches("row: #" + tempSecond.vWebOrderInvoiceNo + " - [^\\n]*\\| Received \\| " + Regex.Escape(posCommonApi.FormatCurrency(tempSecond.vTotal))
                + "\\s+\\[\\d+\\] row: #" + tempFirst.vWebOrderInvoiceNo + " ", phone.Screen.Text);
            tapOn("row: #" + tempFirst.vWebOrderInvoiceNo + " ");
            Assert.Contains("Total:" + posCommonApi.FormatCurrency(tempFirst.vTotal), phone.Screen.Text);
            answer("Ok");
            tapOn("goBack.png");

            tapOn("tab: Main");
            goToMenu();
            tapOn("tappable: History");
            Assert.Contains("row: 1 | [A1] SPRING ROLLS | 3.95", phone.Screen.Text);
            Assert.Contains(posCommonApi.FormatCurrency(tempSecond.vTotal), phone.Screen.Text);
            tapOn("row: 1 | [A1] SPRING ROLLS");
            tapOn("button: Add a Dish");
            answer("Ok");
            tapOn("button: Cancel");
            Assert.Contains("tappable: Cart (1)", phone.Screen.Text);
            Assert.Equal("d1", globalVariable.currentOrder.vDish.Single().vItemID);
        }

        [Fact]
        public void rewardPointsTheirHistoryAScannedCodeAndMyQRCode()
        {
            changeStoreSetting("\"vIsUseCustomerSelfScanForGettingRewardPoint\": true,", "\"vIsUseCustomerSelfScanForGettingRewardPoint\": true, \"vIsShowRedeemRewardPointInStoreButtonForClient\": true,");
            signIn("quinn@example.com");
            placeOrder("quinn@example.com", "d4");
            Assert.True(fixture.getPosClient().addNewRewardTranScanByCustomerWs(new rewardTran { vID = "scan-quinn", vPoint = 50, vInvoiceTime = DateTime.Now }));

            tapOn("tab: Reward");
            Assert.Contains("Total Reward Point(s): 10.95 | Total Redeem Amount: " + posCommonApi.FormatCurrency(0.11), phone.Screen.Text);
            tapOn("Reward History");
            Assert.Contains("Add Value | 10.95 Point(s)", phone.Screen.Text);
            phone.Back();
            phone.Settle();
            tapOn("Scan to Earn Point");
            scan("https://maple.example/reward?data=scan-quinn");
            Assert.Contains("Added 50 point(s).", phone.Screen.Text);
            answer("Ok");
            Assert.Contains("Total Reward Point(s): 60.95", phone.Screen.Text);

            tapOn("Gain Points At Store");
            Assert.Contains("label: quinn@example.com", phone.Screen.Text);
            Assert.Equal("quinn@example.com", ((ZXing.Net.Mobile.Forms.ZXingBarcodeImageView)((PageMyID)Platform.Current.ShownPage).FindByName("imgQrCode")).BarcodeValue);
        }

        [Fact]
        public void promotionsShowTheGiftCardsForSaleTheFreeItemsAndTheCoupons()
        {
            changeStoreSetting("\"vIsShowCouponList\": true,", "\"vIsShowCouponList\": true, \"vFreeCouponItemFoodTypeID\": \"ft9\",");
            fixture.server.data.listDish.Add(new menuDish { vItemID = "f1", vFoodTypeID = "ft9", vDishName = new List<string> { "Egg Tart", "蛋挞" }, vXmlDish = "<freeItemForOrderTotal>30</freeItemForOrderTotal>", vIsWebOrder = true, vStoreID = "s1" });

            tapOn("tab: Promos");

            Assert.Contains("eGiftCard: 2     Coupon: 2", phone.Screen.Text);
            Assert.Contains("row: eGiftCard | " + posCommonApi.FormatCurrency(45) + " | " + posCommonApi.FormatCurrency(50) + " | Discount: -5.00", phone.Screen.Text);
            Assert.Contains("row: Coupon | Over \n" + posCommonApi.FormatCurrency(30) + "+ | Egg Tart | Purchase Over", phone.Screen.Text.Replace("\r", ""));
            Assert.Contains("row: Coupon | 10% | Coupon Code:SAVE10", phone.Screen.Text);
            Assert.DoesNotContain("OLD5", phone.Screen.Text);
        }

        [Fact]
        public void eGiftCardsAreBoughtListedAndPassedOnToAFriend()
        {
            changeStoreSetting("\"vIsUseEGiftCard\": true,", "\"vIsUseEGiftCard\": true, \"vWebOrderVisa\": true,");
            signIn("rosa@example.com");
            paymentMethod tempCard = new paymentMethod { vID = "p-rosa", vCustomerID = "rosa@example.com", vCardName = defineVariable.mySecurity.Encrypt("Rosa Diaz"), vCardType = "Visa",
                vAccount = defineVariable.mySecurity.Encrypt("4111111111111111"), vExpireDate = defineVariable.mySecurity.Encrypt("1230"), vMaskAccount = takeOrderFunction.getHideCreditCard("4111111111111111") };
            Assert.True(call(() => fixture.posWcf.savePaymentMethodAsTokenWs(tempCard)));
            Assert.True(call(() => fixture.posWcf.setPaymentMethodDefaultAddress(tempCard)));

            tapOn("tab: Promos");
            tapOn("row: eGiftCard | " + posCommonApi.FormatCurrency(45));
            tapOn("tappable: Add");
            Assert.Contains("label: " + posCommonApi.FormatCurrency(90), phone.Screen.Text);
            tapOn("button: Pay");
            typeInto("picker (Select a Payment Method)", "Visa");
            tapOn("confirm.png");
            Assert.Contains("Total Paid:" + posCommonApi.FormatCurrency(90), phone.Screen.Text);
            answer("Ok");

            tapOn("tab: More");
            tapOn("row: eGiftCard Wallet");
            List<giftCard> tempCards = call(() => fixture.posWcf.getListEGiftCard("rosa@example.com"));
            Assert.Equal(2, Regex.Matches(phone.Screen.Text, "Balance:" + Regex.Escape(posCommonApi.FormatCurrency(50))).Count);
            tapOn("Card#:" + tempCards[0].vID);
            answer("Send eGiftcard to your friend");
            answer("Ok");
            tapOn("goBack.png");

            signIn("sam@example.com");
            tapOn("row: eGiftCard Wallet");
            tapOn("button: Get Free eGiftCard");
            typeInto("entry", "rosa@example.com");
            answer("OK");
            typeInto("entry", tempCards[0].vID);
            answer("OK");
            Assert.Contains("You got the giftcard.", phone.Screen.Text);
            answer("Ok");
            Assert.Contains("Card#:" + tempCards[0].vID, phone.Screen.Text);
            Assert.Equal(tempCards[1].vID, call(() => fixture.posWcf.getListEGiftCard("rosa@example.com")).Single().vID);
        }

        [Fact]
        public void aReorderTakesTodaysPricesAndLeavesOutWhatIsNoLongerSold()
        {
            changeStoreSetting("\"vTypeListMenuLayout\": 0", "\"vTypeListMenuLayout\": 5");
            signIn("uma@example.com");
            placeOrder("uma@example.com", "d1", "d4");
            menuDish tempSpringRolls = fixture.server.data.listDish.Single(x => x.vItemID == "d1");
            menuDish tempLoMein = fixture.server.data.listDish.Single(x => x.vItemID == "d4");
            tempSpringRolls.vIsOutOfStock = true;
            tempLoMein.vDishPrice[5] = 11.5;
            try
            {
                tapOn("tab: More");
                tapOn("tab: Main");
                goToMenu();
                tapOn("tappable: History");
                tapOn("button: Add All");

                Assert.Contains("Spring Rolls - Out Of Stock", phone.Screen.Text);
                answer("Ok");
                orderDish tempDish = globalVariable.currentOrder.vDish.Single();
                Assert.Equal("d4", tempDish.vItemID);
                Assert.Equal(11.5, tempDish.vPrice);
                Assert.Contains("tappable: Cart (1)", phone.Screen.Text);
            }
            finally
            {
                tempSpringRolls.vIsOutOfStock = false;
                tempLoMein.vDishPrice[5] = 10.95;
            }
        }

        [Fact]
        public void aScannedCodeGivesItsPointsOnceAndOnlyWithItsData()
        {
            signIn("vic@example.com");
            Assert.True(fixture.getPosClient().addNewRewardTranScanByCustomerWs(new rewardTran { vID = "scan-vic", vPoint = 20, vInvoiceTime = DateTime.Now }));
            tapOn("tab: Reward");

            tapOn("Scan to Earn Point");
            scan("scan-vic");
            Assert.Contains("Invalid QR Code", phone.Screen.Text);
            answer("Ok");
            tapOn("Scan to Earn Point");
            scan("https://maple.example/reward?data=scan-vic");
            answer("Ok");
            tapOn("Scan to Earn Point");
            scan("https://maple.example/reward?data=scan-vic");

            Assert.Contains("The QR code was used already.", phone.Screen.Text);
            answer("Ok");
            Assert.Contains("Total Reward Point(s): 20", phone.Screen.Text);
        }

        [Fact]
        public void aGiftCardIsNotTakenOnceItsOwnerCancelsSendingIt()
        {
            signIn("wes@example.com");
            Assert.True(fixture.getPosClient().addNewGiftCardAndTransactionWs(new giftCard { vID = "E-wes", vBalance = 30, vXmlSetting = "<customerID>wes@example.com</customerID>" },
                new giftCardTran { vID = "gt-wes", vGiftCardID = "E-wes", vTranAction = "Issue", vPurchaseAmount = 30 }));
            tapOn("tab: More");
            tapOn("row: eGiftCard Wallet");
            tapOn("Card#:E-wes");
            answer("Send eGiftcard to your friend");
            answer("Ok");
            tapOn("Card#:E-wes");
            Assert.Contains("Status: Waiting For Receiving", phone.Screen.Text);
            answer("Cancel Sending eGiftcard");
            answer("Ok");
            tapOn("goBack.png");

            signIn("xia@example.com");
            tapOn("row: eGiftCard Wallet");
            tapOn("button: Get Free eGiftCard");
            typeInto("entry", "wes@example.com");
            answer("OK");
            typeInto("entry", "E-wes");
            answer("OK");

            Assert.Contains("Failed to Get it.", phone.Screen.Text);
            answer("Ok");
            Assert.Equal("E-wes", call(() => fixture.posWcf.getListEGiftCard("wes@example.com")).Single().vID);
        }

        // Signs the customer in with the calls PageLoginIn makes, the account first registered as PageLoginIn registers it.
        void signIn(string initLoginID)
        {
            call(() => fixture.registerAsync(initLoginID, "pw"));
            globalVariable.globleLoginUserInfo = call(() => fixture.posWcf.getWebLoginUser(initLoginID, "pw"));
            globalVariable.setPreferencesUserInfo(globalVariable.globleLoginUserInfo);
        }

        // A pick-up order of one of each dish, priced by the velmeTia rules, paid with a card as PagePayment sends it.
        order placeOrder(string initLoginID, params string[] initItemIDs)
        {
            order tempOrder = takeOrderFunction.buildNewOrder("a", "PickUp");
            tempOrder.vTaxRate = takeOrderFunction.getRstTax(tempOrder.vOrderType);
            tempOrder.vStoreID = fixture.store.vStoreID;
            foreach (string tempItemID in initItemIDs)
            {
                menuDish tempMenuDish = call(() => fixture.posWcf.getMenuDish(tempItemID));
                orderDish tempDish = takeOrderFunction.buildNewOrderDish(tempMenuDish, 1, (defineVariable.ItemPrice)tempMenuDish.vDefaultSize, tempMenuDish.vDefaultSize, "", "", tempOrder, "appUser");
                tempOrder.addDish(tempDish, tempDish.vOrderDishID);
            }
            tempOrder.calculateOrder();
            tempOrder.vCustomerInfo.vComment = "<Remark1></Remark1><cc>" + defineVariable.mySecurity.Encrypt("4111111111111111") + "</cc><cardType>Visa</cardType>";
            order tempPaid = call(() => fixture.posWcf.payWebOrder(initLoginID, 1, tempOrder));
            Assert.Equal("", tempPaid.vErrorMsg);
            return tempPaid;
        }

        // From the main page to the menu with the calls PageMain makes once a pick-up order is chosen.
        void goToMenu()
        {
            PageMain tempPageMain = (PageMain)Platform.Current.ShownPage;
            tempPageMain.startNewOrder("PickUp", globalVariable.currentStoreID);
            run(tempPageMain.getOrderSetting());
            run(globalVariable.gotoPageChooseItem());
        }

        // The store changes a setting in its seed file (unless an earlier test has). The server takes it in with the time of a new
        // second, so the app finds the store's settings newer than its own.
        void changeStoreSetting(string initOldSetting, string initNewSetting)
        {
            string tempSeed = File.ReadAllText(fixture.seedPath);
            if (!tempSeed.Contains(initNewSetting))
            {
                Thread.Sleep(1100);
                File.WriteAllText(fixture.seedPath, tempSeed.Replace(initOldSetting, initNewSetting));
            }
        }

        // The store server's calls run off the phone's main thread, whose looper waits while a test runs.
        static T call<T>(Func<Task<T>> initCall)
        {
            return Task.Run(initCall).Result;
        }

        // Runs the app's call on the phone's main thread until it is done.
        void run(Task initTask)
        {
            phone.Settle();
            Assert.True(initTask.IsCompleted);
            initTask.Wait();
        }

        // On the scanner page: the code typed as the camera would read it, then scanned.
        void scan(string initCode)
        {
            typeInto("Type the scanned code", initCode);
            tapOn("button: Scan");
        }

        void tapOn(string initText)
        {
            phone.Screen.Tap(findOnScreen(initText));
            phone.Settle();
        }

        void typeInto(string initText, string initValue)
        {
            phone.Screen.Type(findOnScreen(initText), initValue);
            phone.Settle();
        }

        void answer(string initButton)
        {
            phone.Screen.Answer(initButton);
            phone.Settle();
        }

        // The number of the first thing on the screen whose line holds the text.
        int findOnScreen(string initText)
        {
            string tempScreen = phone.Screen.Text;
            Match tempMatch = Regex.Match(tempScreen, "\\[(\\d+)\\] [^\\n]*" + Regex.Escape(initText));
            Assert.True(tempMatch.Success, "No \"" + initText + "\" on the screen:" + Environment.NewLine + tempScreen);
            return int.Parse(tempMatch.Groups[1].Value);
        }
    }
}

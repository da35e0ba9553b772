/*
 * Drives the order history, rewards, promotions and eGiftCard flows through the app's screen and
 * checks both the screen text and the store server's data. placeOrder makes past orders directly
 * through the server client, and the tests then look at them through the app. goToTheMenuOfHistory
 * changes the menu layout and starts a pick-up order to reach the History view. scan and
 * getAGiftCard wrap the screen steps for a reward code and for taking a friend's card. The
 * fixture's data lasts for the class, so each test uses its own login IDs, and the reorder test
 * puts its menu changes back in a finally block.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text.RegularExpressions;
using solvaRa.Tests;
using solvaRa.Views;
using velmeTia;
using Xamarin.Forms.Platform.Android;
using Xunit;

namespace solvaRa.Droid.Tests
{
    // Order history and reorder, rewards, promotions and e-gift cards, each driven from the app's start on the phone stand-in against
    // the store server stand-in, through the screen as a customer uses it. Past orders are sent by the call the pay page makes.
    public class AppHistoryRewardsGiftJobsTests : AppJobTests
    {
        /// <summary>
        /// The base constructor starts the app against the shared store server fixture.
        /// </summary>
        public AppHistoryRewardsGiftJobsTests(storeApiServerFixture initServer) : base(initServer)
        {
        }

        [Fact]
        public void aCustomerSeesThePastOrdersAndTheirDetailsAndAddsAPastDishToTheNewOrder()
        {
            signIn("olga@example.com");
            // Two past orders are placed first; the second holds both the spring rolls and d4.
            order first = placeOrder("olga@example.com", "d4");
            order second = placeOrder("olga@example.com", "d1", "d4");

            tap("row: Order History");
            waitFor("row: #" + first.vWebOrderInvoiceNo + " ");
            // Newest first: the second order's row, with status Received and its total, comes
            // right before the first order's numbered row.
            Assert.Matches("row: #" + second.vWebOrderInvoiceNo + " - [^\\n]*\\| Received \\| " + Regex.Escape(posCommonApi.FormatCurrency(second.vTotal))
                + "\\s+\\[\\d+\\] row: #" + first.vWebOrderInvoiceNo + " ", phone.Screen.Text);
            tap("row: #" + first.vWebOrderInvoiceNo + " ");
            // Tapping a row shows that order's details with its total.
            waitFor("Total:" + posCommonApi.FormatCurrency(first.vTotal));
            answer("Ok");
            tap("goBack.png");

            goToTheMenuOfHistory();
            tap("tappable: History");
            // The History view lists each dish of a past order with its quantity, code, name and
            // price.
            waitFor("row: 1  | [A1] SPRING ROLLS | 3.95");
            Assert.Contains("label: " + posCommonApi.FormatCurrency(second.vTotal), phone.Screen.Text);
            tap("row: 1  | [A1] SPRING ROLLS");
            tap("button: Add a Dish");
            answer("Ok");
            tap("button: Cancel");
            waitFor("tappable: Cart (1)");
            // Adding the past dish puts it alone into the new order: the cart shows 1, and its
            // only dish is d1.
            Assert.Equal("d1", globalVariable.currentOrder.vDish.Single().vItemID);
        }

        [Fact]
        public void aCustomerSeesThePointsAndTheirHistoryAddsPointsByAScannedCodeAndShowsMyQRCode()
        {
            // The setting is turned on before signing in, so the Reward tab is built with it.
            changeStoreSetting(store => store.vIsShowRedeemRewardPointInStoreButtonForClient = true);
            signIn("quinn@example.com");
            placeOrder("quinn@example.com", "d4");
            // The scan code worth 50 points is registered on the server first, as the store would
            // register it.
            Assert.True(storeServer.getPosClient().addNewRewardTranScanByCustomerWs(new rewardTran { vID = "scan-quinn", vPoint = 50, vInvoiceTime = DateTime.Now }));

            tap("tab: Reward");
            // The 10.95 order earns 10.95 points.
            waitFor("Total Reward Point(s): 10.95 | Total Redeem Amount: " + posCommonApi.FormatCurrency(0.11));
            tap("Reward History");
            waitFor("Add Value | 10.95 Point(s)");
            tap("tappable: Cancel");
            // The code is scanned in URL form, with the code as its data value; a bare code is
            // refused in another test.
            scan("https://maple.example/reward?data=scan-quinn");
            waitFor("Added 50 point(s).");
            answer("Ok");
            // 10.95 plus the 50 scanned points makes 60.95.
            waitFor("Total Reward Point(s): 60.95");

            tap("Gain Points At Store");
            waitFor("label: quinn@example.com");
            // The QR image on the My ID page must encode the login ID.
            Assert.Equal("quinn@example.com", ((ZXing.Net.Mobile.Forms.ZXingBarcodeImageView)((PageMyID)Platform.Current.ShownPage).FindByName("imgQrCode")).BarcodeValue);
        }

        [Fact]
        public void aCustomerSeesTheGiftCardsForSaleTheFreeItemsAndTheCoupons()
        {
            // A free item is added to the menu: its XML gives the order total of 30 above which it
            // is free, and its food type becomes the store's free coupon type.
            storeServer.server.data.listDish.Add(new menuDish { vItemID = "f1", vFoodTypeID = "ft9", vDishName = new List<string> { "Egg Tart", "蛋挞" },
                vXmlDish = "<freeItemForOrderTotal>30</freeItemForOrderTotal>", vIsWebOrder = true, vStoreID = "s1" });
            changeStoreSetting(store => store.vFreeCouponItemFoodTypeID = "ft9");

            tap("tab: Promos");

            waitFor("eGiftCard: 2     Coupon: 2");
            // The 50 card sells for 45, and the row shows its discount of 5.
            Assert.Contains("row: eGiftCard | " + posCommonApi.FormatCurrency(45) + " | " + posCommonApi.FormatCurrency(50) + " | Discount: -5.00", phone.Screen.Text);
            Assert.Contains("+ | Egg Tart | Purchase Over " + posCommonApi.FormatCurrency(30) + "+", phone.Screen.Text);
            Assert.Contains("row: Coupon | 10% | Coupon Code:SAVE10", phone.Screen.Text);
            // OLD5 is a coupon in the server data that must not be listed.
            Assert.DoesNotContain("OLD5", phone.Screen.Text);
        }

        [Fact]
        public void aCustomerBuysEGiftCardsSeesThemAndPassesOneOnToAFriend()
        {
            signIn("rosa@example.com");
            addCard("rosa@example.com");

            tap("tab: Promos");
            tap("row: eGiftCard | " + posCommonApi.FormatCurrency(45));
            tap("tappable: Add");
            // Add puts a second 45 card into the order, so the total is 90.
            waitFor("label: " + posCommonApi.FormatCurrency(90));
            tap("button: Pay");
            type("(Select a Payment Method)", "Visa");
            waitFor("button: ************1111");
            tap("confirm.png");
            waitFor("Total Paid:" + posCommonApi.FormatCurrency(90));
            answer("Ok");

            tap("tab: More");
            tap("row: eGiftCard Wallet");
            // The two cards bought are read from the server; both must show a balance of 50, the
            // face value and not the 45 paid.
            List<giftCard> cards = storeServer.posWcf.getListEGiftCard("rosa@example.com").Result;
            waitFor("Card#:" + cards[1].vID);
            Assert.Equal(2, Regex.Matches(phone.Screen.Text, "Balance:" + Regex.Escape(posCommonApi.FormatCurrency(50))).Count);
            tap("Card#:" + cards[0].vID);
            // The first card is put up for sending, then the owner signs out so a second customer
            // can take it.
            answer("Send eGiftcard to your friend");
            answer("Ok");
            tap("goBack.png");
            tap("row: Sign Out");
            answer("Sign Out");

            signIn("sam@example.com");
            // The friend gives the owner's login ID and then the card number.
            getAGiftCard("rosa@example.com", cards[0].vID);
            waitFor("You got the giftcard.");
            answer("Ok");
            waitFor("Card#:" + cards[0].vID);
            // Afterwards the owner holds only the second card.
            Assert.Equal(cards[1].vID, storeServer.posWcf.getListEGiftCard("rosa@example.com").Result.Single().vID);
        }

        [Fact]
        public void aReorderTakesTodaysPricesAndLeavesOutWhatIsNoLongerSold()
        {
            signIn("uma@example.com");
            placeOrder("uma@example.com", "d1", "d4");
            menuDish springRolls = storeServer.server.data.listDish.Single(x => x.vItemID == "d1");
            menuDish loMein = storeServer.server.data.listDish.Single(x => x.vItemID == "d4");
            springRolls.vIsOutOfStock = true;
            // After the order is placed, spring rolls go out of stock and d4's price at index 5
            // rises, both in the server's menu data.
            loMein.vDishPrice[5] = 11.5;
            try
            {
                goToTheMenuOfHistory();
                tap("tappable: History");
                // Add All adds every dish of the past order back from today's menu.
                tap("button: Add All");

                waitFor("Spring Rolls - Out Of Stock");
                answer("Ok");
                waitFor("tappable: Cart (1)");
                orderDish dish = globalVariable.currentOrder.vDish.Single();
                Assert.Equal("d4", dish.vItemID);
                // The out-of-stock dish is reported and left out, and d4 comes in at 11.5 rather
                // than the 10.95 it was ordered at.
                Assert.Equal(11.5, dish.vPrice);
            }
            finally
            {
                // Both changes are undone even when an assertion fails, since later tests in the
                // class share this menu data.
                springRolls.vIsOutOfStock = false;
                loMein.vDishPrice[5] = 10.95;
            }
        }

        [Fact]
        public void aScannedCodeGivesItsPointsOnceAndOnlyWithItsData()
        {
            signIn("vic@example.com");
            Assert.True(storeServer.getPosClient().addNewRewardTranScanByCustomerWs(new rewardTran { vID = "scan-vic", vPoint = 20, vInvoiceTime = DateTime.Now }));
            tap("tab: Reward");

            // A bare code without the URL form is refused as invalid.
            scan("scan-vic");
            waitFor("Invalid QR Code");
            answer("Ok");
            scan("https://maple.example/reward?data=scan-vic");
            answer("Ok");
            // The first scan in URL form adds the points; a second scan of the same code is
            // refused.
            scan("https://maple.example/reward?data=scan-vic");

            waitFor("The QR code was used already.");
            answer("Ok");
            // The total stays at 20, so the code was counted once.
            waitFor("Total Reward Point(s): 20");
        }

        [Fact]
        public void aGiftCardIsNotTakenOnceItsOwnerCancelsSendingIt()
        {
            signIn("wes@example.com");
            // An eGiftCard of 30 is issued on the server directly, its owner given in the card's
            // XML setting.
            Assert.True(storeServer.getPosClient().addNewGiftCardAndTransactionWs(new giftCard { vID = "E-wes", vBalance = 30, vXmlSetting = "<customerID>wes@example.com</customerID>" },
                new giftCardTran { vID = "gt-wes", vGiftCardID = "E-wes", vTranAction = "Issue", vPurchaseAmount = 30 }));
            tap("row: eGiftCard Wallet");
            tap("Card#:E-wes");
            answer("Send eGiftcard to your friend");
            answer("Ok");
            tap("Card#:E-wes");
            waitFor("Status: Waiting For Receiving");
            // While the card waits to be received, its owner can cancel sending it.
            answer("Cancel Sending eGiftcard");
            answer("Ok");
            tap("goBack.png");
            tap("row: Sign Out");
            answer("Sign Out");

            signIn("xia@example.com");
            getAGiftCard("wes@example.com", "E-wes");

            waitFor("Failed to Get it.");
            answer("Ok");
            // The friend's attempt fails, and the card remains the owner's only one.
            Assert.Equal("E-wes", storeServer.posWcf.getListEGiftCard("wes@example.com").Result.Single().vID);
        }

        // A pick-up order of one of each dish, priced by the velmeTia rules, sent with a card as the pay page sends it.
        order placeOrder(string loginID, params string[] itemIDs)
        {
            order newOrder = takeOrderFunction.buildNewOrder("a", "PickUp");
            // The tax rate for the order's type is set before any dish is added and before
            // calculateOrder figures the totals.
            newOrder.vTaxRate = takeOrderFunction.getRstTax(newOrder.vOrderType);
            newOrder.vStoreID = storeServer.store.vStoreID;
            foreach (string itemID in itemIDs)
            {
                menuDish dish = storeServer.posWcf.getMenuDish(itemID).Result;
                // Each dish is added once, at its default size and that size's price, entered as
                // appUser, and keyed by its new order dish ID.
                orderDish newDish = takeOrderFunction.buildNewOrderDish(dish, 1, (defineVariable.ItemPrice)dish.vDefaultSize, dish.vDefaultSize, "", "", newOrder, "appUser");
                newOrder.addDish(newDish, newDish.vOrderDishID);
            }
            newOrder.calculateOrder();
            // The card number goes into the customer comment encrypted, inside a cc tag beside the
            // card type.
            newOrder.vCustomerInfo.vComment = "<Remark1></Remark1><cc>" + defineVariable.mySecurity.Encrypt("4111111111111111") + "</cc><cardType>Visa</cardType>";
            order paid = storeServer.posWcf.payWebOrder(loginID, 1, newOrder).Result;
            // An empty vErrorMsg on the returned order means the server took the payment; any
            // message fails the test here.
            Assert.Equal("", paid.vErrorMsg);
            return paid;
        }

        // The store lists its menu in the layout with an order history button (PageChooseItem5) and asks for no pick-up spot; a pick-up
        // order is started now and its menu shown.
        void goToTheMenuOfHistory()
        {
            changeStoreSetting(store =>
            {
                store.vTypeListMenuLayout = 5;
                store.vIsUsePickUpOption1 = false;
            });
            startOrder("Pick Up");
            tap("tappable: Order Now");
            // The History tappable appears only once the layout change has reached the app, so
            // waiting for it also confirms the new settings were loaded.
            waitFor("tappable: History");
        }

        // On the Reward tab, the code typed as the camera would read it, then scanned.
        void scan(string code)
        {
            tap("Scan to Earn Point");
            type("(Type the scanned code)", code);
            // The Scan button hands the typed code on as if the camera had read it.
            tap("button: Scan");
        }

        // In the eGiftCard wallet (the More tab's), the friend's e-mail and the card's number given for the card passed on.
        void getAGiftCard(string ownerID, string giftCardID)
        {
            tap("row: eGiftCard Wallet");
            tap("button: Get Free eGiftCard");
            type("entry ()", ownerID);
            answer("OK");
            waitFor("Enter a eGiftCard #");
            type("entry ()", giftCardID);
            // The two prompts come in turn, the owner's login ID and then the card number; the
            // dialog with the result is left for the caller to check.
            answer("OK");
        }
    }
}

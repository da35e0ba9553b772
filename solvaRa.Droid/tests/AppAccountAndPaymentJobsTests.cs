/*
 * Drives the account, card, address and payment flows through the app's screen by finding items by
 * their text, then checks the outcome in the store server's data. Each test gets a new instance
 * whose base constructor starts the app afresh, while the store server fixture and its data last
 * for the whole class. For that reason every test uses its own login ID, and the one test that
 * changes a store setting puts it back in a finally block. startOrderInTheCart reaches the cart by
 * screen taps through the order type and location pages, then adds a dish in code before showing
 * the cart page.
 */
using System;
using System.Linq;
using System.Runtime.CompilerServices;
using System.Text.RegularExpressions;
using solvaRa.Tests;
using solvaRa.Views;
using velmeTia;
using AndroidHost;
using Preferences = Xamarin.Essentials.Preferences;
using Xamarin.Forms;
using Xamarin.Forms.Platform.Android;
using Xunit;

namespace solvaRa.Droid.Tests
{
    // The customer's account, delivery addresses, payment methods and paying, each driven from the app's start on the phone
    // stand-in against the store server stand-in, through the screen as a customer uses it.
    public class AppAccountAndPaymentJobsTests : AppJobTests
    {
        /// <summary>
        /// xUnit passes in the class-wide fixture; the base constructor points the app at it and
        /// starts the app, so nothing else is needed here.
        /// </summary>
        public AppAccountAndPaymentJobsTests(storeApiServerFixture initServer) : base(initServer)
        {
        }

        [Fact]
        public void aCustomerRegistersSignsInResetsChangesAndDeletesTheAccount()
        {
            // The whole account life cycle is one test because each step needs the state the step
            // before left: registered, signed out, reset, edited, then deleted.
            tap("tab: More");
            tap("row: Sign In");
            tap("Register New Account");
            type("(First Name)", "Ann");
            type("(Last Name)", "Lee");
            type("(Phone No)", "217-555-0111");
            type("(Email)", "ann@example.com");
            type("(New Password)", "secret1");
            type("(Confirm Password)", "secret1");
            tap("button: Register");
            // Registering signs the new customer in, and the Profile row on the More tab shows
            // that.
            waitFor("row: Profile");

            tap("row: Sign Out");
            answer("Sign Out");
            tap("row: Sign In");
            type("(Email)", "ann@example.com");
            // A wrong password must bring up the error dialog; the sign-in page stays open for the
            // reset that follows.
            type("(Password)", "wrong");
            tap("button: Login");
            waitFor("Invalid login ID or password.");
            answer("Ok");

            tap("Forget Password");
            waitFor("The password sent to your email already.");
            answer("Ok");
            // Forget Password mails a new password; the test takes the last mail to this address
            // from the server's outbox and uses the first run of digits in its third field.
            string mailedPassword = Regex.Match(storeApi.mailOutbox.listMail.Last(x => x[0] == "ann@example.com")[2], @"\d+").Value;
            type("(Password)", mailedPassword);
            tap("button: Login");
            waitFor("row: Profile");

            tap("row: Profile");
            type("(First Name)", "Anna");
            tap("button: Update");
            waitFor("Updated Sucessed.");
            tap("Change Password");
            // The mailed password is now the current one, so the change is made from it.
            type("(Current Password)", mailedPassword);
            type("(New Password)", "secret2");
            type("(Confirm Password)", "secret2");
            tap("button: Update Password");
            waitFor("Updated Sucessed.");
            // Both edits are checked in the server's stored account; the password is stored
            // encrypted, so it is decrypted with the app's own security object before comparing.
            webLoginUser account = storeServer.server.data.getWebLoginUser("ann@example.com");
            Assert.Equal("Anna", account.vFirstName);
            Assert.Equal("secret2", defineVariable.mySecurity.Decrypt(account.vPassword));

            tap("Cancel Update Password");
            // Deleting takes two rounds: the first, with the password, sends a code by mail; the
            // second takes the password again and then that code.
            tap("Delete Account");
            type("entry ()", "secret2");
            answer("Request code for delete account");
            waitFor("Check your email for request code");
            answer("Ok");
            // The latest mail to the address now holds the delete code, and \d{6} takes its first
            // run of six digits.
            string mailedCode = Regex.Match(storeApi.mailOutbox.listMail.Last(x => x[0] == "ann@example.com")[2], @"\d{6}").Value;
            tap("Delete Account");
            type("entry ()", "secret2");
            answer("Enter Code for delete account");
            type("(One Time Code)", mailedCode);
            answer("OK");
            waitFor("Account Deleted");
            answer("Ok");
            waitFor("row: Sign In");
            // A null from the server shows the account is removed there, not only signed out of
            // the app.
            Assert.Null(storeServer.server.data.getWebLoginUser("ann@example.com"));
        }

        [Fact]
        public void aCustomerAddsCardsMakesOneTheDefaultAndDeletesOne()
        {
            signIn("bo@example.com");
            tap("row: Payment Method");
            tap("Add Another Card");
            type("(Card Name)", "Bo Chen");
            type("(Card Type)", "Visa");
            type("(1234 5678 9012 3456)", "4111111111111111");
            type("(CVV)", "123");
            type("(Zip Code)", "62704");
            tap("button: Done");
            // The first card is saved with no expiry date, so Done is refused until month and year
            // are filled in.
            waitFor("Invalid Expire Date");
            answer("ok");
            type("(Month)", "12");
            type("(Year)", "28");
            tap("button: Done");
            // Saved cards show only their last four digits behind twelve asterisks, so the new
            // card is found by its masked number.
            waitFor("************1111");

            tap("Add Another Card");
            type("(Card Name)", "Bo Chen");
            type("(Card Type)", "Mastercard");
            type("(1234 5678 9012 3456)", "5555555555554444");
            type("(Month)", "01");
            type("(Year)", "30");
            type("(CVV)", "456");
            type("(Zip Code)", "62704");
            tap("button: Done");
            waitFor("row: ************4444");
            tap("row: ************4444");
            // The server's default card, decrypted, must be the second card's number after its row
            // is tapped.
            Assert.Equal("5555555555554444", defineVariable.mySecurity.Decrypt(storeServer.posWcf.getDefaultPaymentMethod("bo@example.com").Result.vAccount));

            // In edit mode a tapped row offers Delete instead of choosing the card.
            tap("tappable: Edit");
            tap("row: ************1111");
            answer("Delete");
            waitForGone("************1111");
            // After the first card's row is gone, the server must hold only the second card.
            Assert.Equal(new[] { "************4444" }, storeServer.posWcf.getListPaymentMethod("bo@example.com").Result.Select(x => x.vMaskAccount));
        }

        [Fact]
        public void aCustomerAddsAddressesChoosesTheDefaultAndTheCartChargesDeliveryByTheDistance()
        {
            signIn("cy@example.com");
            startOrderInTheCart("Delivery");
            // The address button is found by what a new, empty deliveryAddress prints, since no
            // address exists yet.
            tap("button: " + new deliveryAddress());
            tap("Add Another Address");
            // The new address page covers the address book, which disappears as on Android: the cart looks for the default
            // address, finds none yet and says so.
            answer("Ok");
            type("(House Number)", "12");
            type("(Street Name)", "Oak St");
            type("(City)", "Springfield");
            type("(State)", "IL");
            type("(Zip Code)", "62704");
            tap("button: Done");
            // A saved address row reads house number and street, two spaces, then city, state and
            // zip.
            waitFor("row: 12 Oak St  Springfield IL 62704");
            tap("Add Another Address");
            type("(House Number)", "5");
            type("(Street Name)", "Elm St");
            type("(City)", "Springfield");
            type("(State)", "IL");
            type("(Zip Code)", "62703");
            tap("button: Done");
            tap("row: 5 Elm St");
            tap("button: Done");
            // Tapping the second row and Done makes it the cart's address, which the address
            // button then shows in full.
            waitFor("button: 5 Elm St  Springfield IL 62703");
            // 2.82 miles from the store (62701) to 62703 at 1.50 a mile; the rules tax the fee with the food.
            waitFor("row: Delivery Fee: | " + posCommonApi.FormatCurrency(4.23));
            // Only the fee and the total are checked; both come from the store server's rules for
            // the one dish startOrderInTheCart adds.
            waitFor("row: Total: | " + posCommonApi.FormatCurrency(16.13));
        }

        [Fact]
        public void aCustomerPaysWithTheCardOnFileAndWithAnEGiftCard()
        {
            signIn("di@example.com");
            // addCard saves a Visa ending in 1111 as this customer's default, so choosing Visa on
            // the pay page shows it.
            addCard("di@example.com");
            startOrderInTheCart("Pick Up");
            tap("button: Pay");
            type("(Select a Payment Method)", "Visa");
            waitFor("button: ************1111");
            // The confirm image sends the order.
            tap("confirm.png");
            waitFor("The order was submited.");
            // The last order in the server's list is taken as the one just paid; its invoice
            // number and total must show in the receipt text.
            order paid = storeServer.server.data.listOrder.Last();
            Assert.Contains("Web order#:" + paid.vWebOrderInvoiceNo + Environment.NewLine + "Total Paid:" + posCommonApi.FormatCurrency(11.63), phone.Screen.Text);
            Assert.Equal("di@example.com", paid.vCustomerID);
            tap("button: Cancel");
            waitFor("tappable: Pick Up");

            // Buying the 25 eGiftCard from Promos charges the same card on file and gives this
            // customer a card worth 25 to pay with below.
            tap("tab: Promos");
            tap("row: eGiftCard | " + posCommonApi.FormatCurrency(25));
            tap("button: Pay");
            waitFor("button: ************1111");
            tap("confirm.png");
            answer("Ok");
            startOrderInTheCart("Pick Up");
            tap("button: Pay");
            tap("giftCard.png");
            // The gift card is picked by its balance, then Done and Yes confirm paying with it.
            tap("Balance:" + posCommonApi.FormatCurrency(25));
            tap("button: Done");
            answer("Yes");
            // Single fails the test unless exactly one card on the server has dropped below 25.
            giftCard card = storeServer.server.data.listGiftCard.Single(x => x.vBalance < 25);
            waitFor("Your eGiftCard#:" + takeOrderFunction.getHideCreditCard(card.vID));
            // 25 less the 11.63 order leaves 13.37; the precision of 2 compares after rounding
            // both to two decimals.
            Assert.Equal(25 - 11.63, card.vBalance, 2);
        }

        [Fact]
        public void aCardChargedInRealTimeIsDeclinedAndTheCustomerCanPayAnotherWay()
        {
            signIn("ed@example.com");
            addCard("ed@example.com");
            startOrderInTheCart("Pick Up");
            // The store starts charging cards in real time; the cart loads the changed settings before paying.
            storeApi.storeData data = storeServer.server.data;
            changeStoreSetting(store => store.vIsRealTimeWebOrderPayment = true);
            try
            {
                tap("button: Pay");
                type("(Select a Payment Method)", "Other Credit Card");
                waitFor("button: ************1111");
                tap("confirm.png");
                // The decline message carries the order total, and no order may be stored for this
                // customer after it.
                waitFor("Declined: the card was not charged 11.63.");
                tap("button: Cancel");
                // Cancel leaves the customer on the pay page, where the confirm button is back, so
                // another way to pay can be chosen.
                waitFor("image button: confirm.png");
                Assert.DoesNotContain(data.listOrder, x => x.vCustomerID == "ed@example.com");

                type("(Select a Payment Method)", "Cash");
                tap("confirm.png");
                waitFor("The order was submited.");
                // Paying by Cash instead stores exactly one order for the customer, with status
                // Received.
                Assert.Equal("Received", data.listOrder.Single(x => x.vCustomerID == "ed@example.com").vOrderStatus);
            }
            finally
            {
                // The store data outlives this test in the class fixture, so the flag is put back
                // even when an assertion fails.
                data.store.vIsRealTimeWebOrderPayment = false;
            }
        }

        [Fact]
        public void anAddressBeyondTheDeliveryMilesIsRefusedAndTheOrderIsNotPaid()
        {
            signIn("fay@example.com");
            startOrderInTheCart("Delivery");
            tap("plusQty.png");
            tap("button: " + new deliveryAddress());
            tap("Add Another Address");
            answer("Ok");
            type("(House Number)", "5");
            type("(Street Name)", "Lake St");
            type("(City)", "Chatham");
            type("(State)", "IL");
            // This address is the one outside the store's delivery range.
            type("(Zip Code)", "62629");
            tap("button: Done");
            waitFor("row: 5 Lake St");
            tap("button: Done");
            answer("Ok");
            tap("button: Pay");
            waitFor("We do not delivery this area");
            answer("Ok");
            Assert.IsType<PageOrderDetail>(Platform.Current.ShownPage);
            // Pay is refused: the app stays on the cart page, and no delivery fee is shown.
            Assert.DoesNotContain("Delivery Fee", phone.Screen.Text);
        }

        [Fact]
        public void anAccountIsNotDeletedWithAWrongPasswordOrCode()
        {
            signIn("gus@example.com");
            tap("row: Profile");
            tap("Change Password");
            type("(Current Password)", "secret1");
            type("(New Password)", "secret2");
            type("(Confirm Password)", "secret3");
            tap("button: Update Password");
            // Mismatched new and confirm passwords are refused with their own message.
            waitFor("New Password is not matched");
            tap("Cancel Update Password");
            tap("Delete Account");
            type("entry ()", "wrong");
            // A wrong password is refused with its own message.
            waitFor("Wrong Password");
            answer("Ok");
            tap("Delete Account");
            type("entry ()", "secret1");
            answer("Enter Code for delete account");
            // A code that was never mailed must fail, and the account must remain on the server.
            type("(One Time Code)", "123456");
            answer("OK");
            waitFor("Failed for delete account.");
            answer("Ok");
            Assert.NotNull(storeServer.server.data.getWebLoginUser("gus@example.com"));
        }

        // An order of the type in the cart, built by the calls the main page and a dish's page make, and the cart shown as the
        // menu pages show it.
        void startOrderInTheCart(string orderType)
        {
            startOrder(orderType);
            // The dish is read through the app's own server client, so it arrives as the app would
            // get it.
            menuDish dish = globalVariable.posWcf.getMenuDish("d4").Result;
            // The order change and the page push run inside phone.Run, as every screen step does.
            phone.Run(() =>
            {
                // One of the dish at its default size and that size's price, with no options or
                // notes, added to the order startOrder began.
                globalVariable.currentOrder.addDish(takeOrderFunction.buildNewOrderDish(dish, 1, (defineVariable.ItemPrice)dish.vDefaultSize, dish.vDefaultSize, "", "", globalVariable.currentOrder, ""), "");
                // calculateOrder fills the totals the cart page shows, so it runs after addDish
                // and before the page is pushed.
                globalVariable.currentOrder.calculateOrder();
                Platform.Current.ShownPage.Navigation.PushAsync(new PageOrderDetail());
            });
        }
    }
}

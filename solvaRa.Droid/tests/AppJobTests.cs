using System;
using System.Linq;
using System.Runtime.CompilerServices;
using System.Text.RegularExpressions;
using solvaRa.Tests;
using velmeTia;
using AndroidHost;
using Preferences = Xamarin.Essentials.Preferences;
using Xamarin.Forms.Platform.Android;
using Xunit;

namespace solvaRa.Droid.Tests
{
    // What the job tests share: the app started from MainActivity on the phone stand-in, pointed at the store server stand-in, and
    // the customer's hands on the screen (an item found by its text, tapped, typed into, a dialog answered, the app waited for).
    public abstract class AppJobTests : IClassFixture<storeApiServerFixture>
    {
        protected readonly Phone phone = new Phone();
        protected readonly storeApiServerFixture storeServer;

        protected AppJobTests(storeApiServerFixture initServer)
        {
            storeServer = initServer;
            Preferences.Set("primaryWebUriEndPoint", storeServer.baseUrl);
            Preferences.Set("loginID", "");
            Preferences.Set("loginPassword", "");
            // The store location chosen in an earlier test is not this run's: a new process starts with none.
            Preferences.Set("currentStoreID", "");
            // The store takes web orders around the clock, so that a job does not hang on the hour it runs.
            storeServer.server.data.store.vWebOrderOpenTime = storeServer.server.data.listMultiStoreInfo[0].vWebOrderOpenTime = DateTime.MinValue;
            storeServer.server.data.store.vWebOrderCloseTime = storeServer.server.data.listMultiStoreInfo[0].vWebOrderCloseTime = DateTime.MinValue.AddDays(1).AddSeconds(-1);
            phone.Start(typeof(MainActivity).Assembly);
            forgetTheLastRun();
        }

        // A new run of the app starts with no customer signed in and no order, as a new process would.
        [MethodImpl(MethodImplOptions.NoInlining)]
        void forgetTheLastRun()
        {
            globalVariable.globleLoginUserInfo = new webLoginUser();
            globalVariable.currentOrder = new order();
            globalVariable.currentStoreID = "";
        }

        // The store changes its settings; the app loads them when a page next asks the server whether they changed.
        protected void changeStoreSetting(Action<storeInfo> change)
        {
            change(storeServer.server.data.store);
            storeServer.server.data.store.vLastUpdateTime = storeServer.server.data.store.vLastUpdateTime.AddSeconds(1);
        }

        // A customer with an account (made as the sign-in page's register would) signs in from the More tab.
        protected void signIn(string loginID)
        {
            storeServer.posWcf.registerNewAccountWs(new webLoginUser { vLoginID = loginID, vPassword = defineVariable.mySecurity.Encrypt("secret1"), vFirstName = "Bo", vLastName = "Chen", vPhoneNo = "2175550122" }).Wait();
            tap("tab: More");
            tap("row: Sign In");
            type("(Email)", loginID);
            type("(Password)", "secret1");
            tap("button: Login");
            waitFor("row: Profile");
        }

        // A card on file, saved by the call the new payment method page makes.
        protected void addCard(string loginID)
        {
            paymentMethod card = new paymentMethod { vID = posCommonApi.buildNewID("d", ""), vCustomerID = loginID, vIsUseDefault = true, vCardType = "Visa",
                vMaskAccount = takeOrderFunction.getHideCreditCard("4111111111111111") };
            card.vCardName = defineVariable.mySecurity.Encrypt("Di Wu");
            card.vAccount = defineVariable.mySecurity.Encrypt("4111111111111111");
            card.vExpireDate = defineVariable.mySecurity.Encrypt("1228");
            card.vCVV = defineVariable.mySecurity.Encrypt("123");
            card.vZipCode = defineVariable.mySecurity.Encrypt("62704");
            Assert.True(storeServer.posWcf.savePaymentMethodAsTokenWs(card).Result);
        }

        // From the main page, an order of the type for the store's first location, up to the page that asks for its time.
        protected void startOrder(string orderType)
        {
            tap("tab: Main");
            tap("tappable: " + orderType);
            answer("Ok");
            type("search (", "Springfield");
            tap("100 Main St");
            answer("Ok");
            waitFor("Choose A Time");
        }

        // The numbered item on the screen whose line holds the text.
        protected int find(string text)
        {
            string screenText = phone.Screen.Text;
            Match item = Regex.Matches(screenText, @"\[(\d+)\] (.*)").Cast<Match>().FirstOrDefault(x => x.Groups[2].Value.Contains(text));
            Assert.True(item != null, "No \"" + text + "\" on the screen:" + Environment.NewLine + screenText);
            return int.Parse(item.Groups[1].Value);
        }

        protected void tap(string text)
        {
            int number = find(text);
            phone.Run(() => phone.Screen.Tap(number));
        }

        protected void type(string text, string value)
        {
            int number = find(text);
            phone.Run(() => phone.Screen.Type(number, value));
        }

        protected void answer(string button)
        {
            waitFor("button: " + button);
            phone.Run(() => phone.Screen.Answer(button));
        }

        protected void waitFor(string text) => waitUntil(screenText => screenText.Contains(text), "No \"" + text + "\" on the screen:");

        protected void waitForGone(string text) => waitUntil(screenText => !screenText.Contains(text), "\"" + text + "\" stays on the screen:");

        // Lets the app work (its calls to the server) until the screen is as awaited.
        void waitUntil(Func<string, bool> isAwaited, string failure)
        {
            for (int attempt = 0; attempt < 20 && !isAwaited(phone.Screen.Text); attempt++)
            {
                phone.Run(() => { });
            }
            Assert.True(isAwaited(phone.Screen.Text), failure + Environment.NewLine + phone.Screen.Text);
        }
    }
}

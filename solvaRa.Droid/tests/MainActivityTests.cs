using System.Globalization;
using solvaRa.Tests;
using solvaRa.Views;
using velmeTia;
using AndroidHost;
using Xamarin.Forms;
using Xamarin.Forms.Platform.Android;
using Xunit;

// One phone a process (its main looper, the platform, the app's statics): the test classes run one at a time.
[assembly: CollectionBehavior(DisableTestParallelization = true)]

namespace solvaRa.Droid.Tests
{
    public class MainActivityTests : IClassFixture<storeApiServerFixture>
    {
        readonly Phone phone = new Phone();

        // Started before a test's body is compiled, since the app's statics (globalVariable) need Xamarin.Forms set up first.
        public MainActivityTests(storeApiServerFixture storeServer)
        {
            // The app pointed at the store server stand-in, as the host's --pref does.
            Xamarin.Essentials.Preferences.Set("primaryWebUriEndPoint", storeServer.baseUrl);
            phone.Start(typeof(MainActivity).Assembly);
        }

        [Fact]
        public void StartShowsPageMainWithTheOrderTypesFromMainActivity()
        {
            Assert.IsType<MainActivity>(phone.Activity);
            Assert.IsType<PageMain>(Platform.Current.ShownPage);
            Assert.Contains("tappable: Pick Up", phone.Screen.Text);
            Assert.Contains("tappable: Delivery", phone.Screen.Text);
        }

        [Fact]
        public void BackIsIgnoredWhileDisabledElseGoesBack()
        {
            phone.Run(() => Platform.Current.Application.MainPage.Navigation.PushAsync(new ContentPage()));

            globalVariable.globleIsDisableBackButton = true;
            phone.Execute("back");
            Assert.IsType<ContentPage>(Platform.Current.ShownPage);

            globalVariable.globleIsDisableBackButton = false;
            phone.Execute("back");
            Assert.IsType<PageMain>(Platform.Current.ShownPage);
        }

        [Fact]
        public void GooglePayIsHiddenAndARequestEndsCancelled()
        {
            defineVariable.restaurant.vIsSupportGooglePayForApp = true;
            PagePayment page = new PagePayment { BindingContext = new order { vOrderID = "1", vTotal = 12.5 } };
            phone.Run(() => Platform.Current.Application.MainPage.Navigation.PushModalAsync(page));
            string[] answer = null;
            MessagingCenter.Subscribe<App, string[]>(this, "googlePayRequestConfirm", (sender, arg) => answer = arg);

            phone.Run(((IButtonController)page.FindByName<ImageButton>("btnGooglePay")).SendClicked);
            MessagingCenter.Unsubscribe<App, string[]>(this, "googlePayRequestConfirm");

            Assert.False(page.FindByName<Frame>("sLGooglePay").IsVisible);
            Assert.Equal(new[] { "", "", "" }, answer);
            Assert.Null(Platform.Current.Dialog);
            Assert.True(page.IsEnabled);
            Assert.False(globalVariable.globleIsDisableBackButton);
        }

        [Fact]
        public void AGooglePayPriceIsWrittenWithAPointWhereTheLanguageWritesAComma()
        {
            CultureInfo culture = CultureInfo.CurrentCulture;
            CultureInfo.CurrentCulture = new CultureInfo("de-DE");
            try
            {
                Assert.Equal("12.50", PaymentsUtil.priceToString(12.5));
            }
            finally
            {
                CultureInfo.CurrentCulture = culture;
            }
        }
    }
}

using solvaRa.Views;
using velmeTia;
using AndroidHost;
using Xamarin.Forms;
using Xamarin.Forms.Platform.Android;
using Xunit;

// The phone's main looper and the app's statics are one per process: the tests start the app one at a time.
[assembly: CollectionBehavior(DisableTestParallelization = true)]

namespace solvaRa.Droid.Tests
{
    public class MainActivityTests : IClassFixture<solvaRa.Tests.storeApiServerFixture>
    {
        readonly Phone phone = new Phone();

        // Started before a test's body is compiled, since the app's statics (globalVariable) need Xamarin.Forms set up first; the app
        // is pointed at the store server stand-in on this machine.
        public MainActivityTests(solvaRa.Tests.storeApiServerFixture initFixture)
        {
            Xamarin.Essentials.Preferences.Set("primaryWebUriEndPoint", initFixture.baseUrl);
            phone.Start(typeof(MainActivity).Assembly);
        }

        [Fact]
        public void StartShowsPageMainFromMainActivity()
        {
            Assert.IsType<MainActivity>(phone.Activity);
            Assert.IsType<PageMain>(Platform.Current.ShownPage);
        }

        [Fact]
        public void BackIsIgnoredWhileDisabledElseGoesBack()
        {
            Platform.Current.Application.MainPage.Navigation.PushAsync(new ContentPage());
            phone.Settle();

            globalVariable.globleIsDisableBackButton = true;
            phone.Back();
            phone.Settle();
            Assert.IsType<ContentPage>(Platform.Current.ShownPage);

            globalVariable.globleIsDisableBackButton = false;
            phone.Back();
            phone.Settle();
            Assert.IsType<PageMain>(Platform.Current.ShownPage);
        }

        [Fact]
        public void GooglePayIsHiddenAndARequestEndsCancelled()
        {
            defineVariable.restaurant.vIsSupportGooglePayForApp = true;
            PagePayment page = new PagePayment { BindingContext = new order { vOrderID = "1", vTotal = 12.5 } };
            Platform.Current.Application.MainPage.Navigation.PushModalAsync(page);
            phone.Settle();
            string[] answer = null;
            MessagingCenter.Subscribe<App, string[]>(this, "googlePayRequestConfirm", (sender, arg) => answer = arg);

            ((IButtonController)page.FindByName<ImageButton>("btnGooglePay")).SendClicked();
            phone.Settle();
            MessagingCenter.Unsubscribe<App, string[]>(this, "googlePayRequestConfirm");

            Assert.False(page.FindByName<Frame>("sLGooglePay").IsVisible);
            Assert.Equal(new[] { "", "", "" }, answer);
            Assert.Null(Platform.Current.Dialog);
            Assert.True(page.IsEnabled);
            Assert.False(globalVariable.globleIsDisableBackButton);
        }
    }
}

using solvaRa.Views;
using velmeTia;
using AndroidHost;
using Xamarin.Forms;
using Xamarin.Forms.Platform.Android;
using Xunit;

namespace solvaRa.Droid.Tests
{
    // One phone: the classes that start the app share its statics and main thread, so they run in one collection, one after another,
    // with one store server stand-in for the app to be pointed at.
    [CollectionDefinition("phone")]
    public class phoneCollection : ICollectionFixture<solvaRa.Tests.storeApiServerFixture>
    {
    }

    [Collection("phone")]
    public class MainActivityTests
    {
        readonly Phone phone = new Phone();

        // Started before a test's body is compiled, since the app's statics (globalVariable) need Xamarin.Forms set up first.
        public MainActivityTests()
        {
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

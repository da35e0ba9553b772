/*
 * Checks that creating App in a plain unit-test process gives an AppShell with four tabs in the
 * order Main, Reward, Promos, More, and that the content shown at start is the first tab's first
 * item and yields a PageMain. Xamarin.Forms needs platform services and a system resource provider
 * in place before the app is built, so the test installs minimal ones first.
 */
using System;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Threading;
using System.Threading.Tasks;
using solvaRa.Views;
using Xamarin.Forms;
using Xamarin.Forms.Internals;
using Xunit;

namespace solvaRa.Tests
{
    public class AppStartTests
    {
        [Fact]
        public void NewAppShowsAppShellWithItsFourTabsAndPageMainOpens()
        {
            // Set before App is constructed, since building the shell runs against these services.
            Device.PlatformServices = new TestPlatformServices();
            DependencyService.Register<ISystemResourcesProvider, TestSystemResourcesProvider>();

            var app = new App();

            var shell = Assert.IsType<AppShell>(app.MainPage);
            var tabs = shell.Items.Single().Items;
            Assert.Equal(new[] { "Main", "Reward", "Promos", "More" }, tabs.Select(tab => tab.Title));
            // Walks the shell's current item, section and content down to the ShellContent shown
            // at start.
            var mainContent = (IShellContentController)shell.CurrentItem.CurrentItem.CurrentItem;
            Assert.Same(tabs[0].Items[0], mainContent);
            // GetOrCreateContent returns the page this shell content shows, creating it if it has
            // not been made yet.
            Assert.IsType<PageMain>(mainContent.GetOrCreateContent());
        }

        // Xamarin.Forms' platform services, as the Android head's Forms.Init sets them up.
        class TestPlatformServices : IPlatformServices
        {
            public bool IsInvokeRequired => false;
            public string RuntimePlatform => Device.Android;
            public OSAppTheme RequestedTheme => OSAppTheme.Light;
            public void BeginInvokeOnMainThread(Action action) => action();
            /// <summary>
            /// A member that throws here fails the test with NotSupportedException if the start-up
            /// path ever calls it.
            /// </summary>
            public Ticker CreateTicker() => throw new NotSupportedException();
            public Assembly[] GetAssemblies() => AppDomain.CurrentDomain.GetAssemblies();
            public string GetHash(string input) => input;
            public string GetMD5Hash(string input) => input;
            public double GetNamedSize(NamedSize size, Type targetElementType, bool useOldSizes) => 14;
            public Color GetNamedColor(string name) => Color.Default;
            public Task<Stream> GetStreamAsync(Uri uri, CancellationToken cancellationToken) => throw new NotSupportedException();
            public IIsolatedStorageFile GetUserStoreForApplication() => throw new NotSupportedException();
            public void OpenUriAction(Uri uri) => throw new NotSupportedException();
            public void StartTimer(TimeSpan interval, Func<bool> callback) => throw new NotSupportedException();
            public void QuitApplication() => throw new NotSupportedException();
            public SizeRequest GetNativeSize(VisualElement view, double widthConstraint, double heightConstraint) => new SizeRequest();
        }

        class TestSystemResourcesProvider : ISystemResourcesProvider
        {
            public IResourceDictionary GetSystemResources() => new ResourceDictionary();
        }
    }
}

// Stands in for Xamarin.Forms.Platform.Android's Forms class: sets up Xamarin.Forms' platform services for this phone stand-in,
// whose main thread is Android.OS.Looper.MainLooper.
using System;
using System.IO;
using System.IO.IsolatedStorage;
using System.Net.Http;
using System.Reflection;
using System.Security.Cryptography;
using System.Text;
using System.Threading;
using System.Threading.Tasks;
using Android.Content;
using Android.OS;
using Xamarin.Forms.Internals;

namespace Xamarin.Forms
{
    public static class Forms
    {
        public static Context Context { get; private set; }

        public static bool IsInitialized { get; private set; }

        public static void SetFlags(params string[] flags)
        {
            Device.SetFlags(flags);
        }

        public static void Init(Context activity, Bundle bundle)
        {
            Context = activity;
            Device.PlatformServices = new AndroidPlatformServices();
            // The idiom is fixed to Phone here, where Xamarin.Forms on Android picks Phone or
            // Tablet from the screen's size.
            Device.SetIdiom(TargetIdiom.Phone);
            DependencyService.Register<ISystemResourcesProvider, AndroidSystemResourcesProvider>();
            IsInitialized = true;
        }

        sealed class AndroidSystemResourcesProvider : ISystemResourcesProvider
        {
            /// <summary>
            /// The dictionary is empty here, so no system styles are looked up through it, unlike
            /// Xamarin.Forms on Android, which fills in its device styles.
            /// </summary>
            public IResourceDictionary GetSystemResources() => new ResourceDictionary();
        }

        sealed class AndroidPlatformServices : IPlatformServices
        {
            static readonly HttpClient httpClient = new HttpClient();

            public bool IsInvokeRequired => !Looper.MainLooper.IsCurrentThread;

            public string RuntimePlatform => Device.Android;

            /// <summary>
            /// The theme is always Light here, where Xamarin.Forms on Android reads it from the
            /// system's night mode.
            /// </summary>
            public OSAppTheme RequestedTheme => OSAppTheme.Light;

            public void BeginInvokeOnMainThread(Action action) => Looper.MainLooper.Post(action);

            public Ticker CreateTicker() => new LooperTicker();

            public Assembly[] GetAssemblies() => AppDomain.CurrentDomain.GetAssemblies();

            public string GetHash(string input) => GetMD5Hash(input);

            public string GetMD5Hash(string input)
            {
                using (MD5 md5 = MD5.Create())
                {
                    StringBuilder hash = new StringBuilder();
                    foreach (byte b in md5.ComputeHash(Encoding.UTF8.GetBytes(input)))
                    {
                        hash.Append(b.ToString("x2"));
                    }
                    return hash.ToString();
                }
            }

            // Android's text sizes in sp.
            public double GetNamedSize(NamedSize size, Type targetElementType, bool useOldSizes)
            {
                switch (size)
                {
                    case NamedSize.Micro: return 10;
                    case NamedSize.Medium: return 17;
                    case NamedSize.Large: return 22;
                    case NamedSize.Body: return 16;
                    case NamedSize.Header: return 96;
                    case NamedSize.Title: return 24;
                    case NamedSize.Subtitle: return 16;
                    case NamedSize.Caption: return 12;
                    default: return 14;
                }
            }

            /// <summary>
            /// Every name gives Color.Default here, where Xamarin.Forms on Android looks up the
            /// named system colour.
            /// </summary>
            public Color GetNamedColor(string name) => Color.Default;

            public async Task<Stream> GetStreamAsync(Uri uri, CancellationToken cancellationToken)
            {
                HttpResponseMessage response = await httpClient.GetAsync(uri, cancellationToken).ConfigureAwait(false);
                return response.IsSuccessStatusCode ? await response.Content.ReadAsStreamAsync().ConfigureAwait(false) : null;
            }

            public IIsolatedStorageFile GetUserStoreForApplication() => new ApplicationStorage(IsolatedStorageFile.GetUserStoreForAssembly());

            /// <summary>
            /// The link is only written to standard output here, where Xamarin.Forms on Android
            /// starts an activity to view it.
            /// </summary>
            public void OpenUriAction(Uri uri) => Console.WriteLine("(open) " + uri);

            public void StartTimer(TimeSpan interval, Func<bool> callback)
            {
                Timer timer = null;
                timer = new Timer(state => Looper.MainLooper.Post(() =>
                {
                    if (callback())
                    {
                        timer.Change(interval, Timeout.InfiniteTimeSpan);
                    }
                    else
                    {
                        timer.Dispose();
                    }
                }), null, interval, Timeout.InfiniteTimeSpan);
            }

            public void QuitApplication() => (Context as Android.App.Activity)?.Finish();

            // Measures a view's text as the phone's font would take it: 0.55 of the font size a character, 1.2 a line.
            public SizeRequest GetNativeSize(VisualElement view, double widthConstraint, double heightConstraint)
            {
                string text = (view as Label)?.Text ?? (view as Button)?.Text ?? (view as InputView)?.Placeholder ?? "";
                double fontSize = (view as IFontElement)?.FontSize ?? 14;
                double width = Math.Min(text.Length * fontSize * 0.55, double.IsInfinity(widthConstraint) ? double.MaxValue : widthConstraint);
                int lines = width > 0 ? (int)Math.Ceiling(text.Length * fontSize * 0.55 / width) : 1;
                return new SizeRequest(new Size(width, Math.Max(1, lines) * fontSize * 1.2));
            }
        }

        // The app's own storage (where UriImageSource keeps its image cache), on the machine's isolated storage as on Android (the
        // assembly's store: a program run here has no application identity).
        sealed class ApplicationStorage : IIsolatedStorageFile
        {
            readonly IsolatedStorageFile storage;

            public ApplicationStorage(IsolatedStorageFile initStorage)
            {
                storage = initStorage;
            }

            public Task CreateDirectoryAsync(string path) => Task.Run(() => storage.CreateDirectory(path));

            public Task<bool> GetDirectoryExistsAsync(string path) => Task.FromResult(storage.DirectoryExists(path));

            public Task<bool> GetFileExistsAsync(string path) => Task.FromResult(storage.FileExists(path));

            public Task<DateTimeOffset> GetLastWriteTimeAsync(string path) => Task.FromResult(storage.GetLastWriteTime(path));

            public Task<Stream> OpenFileAsync(string path, FileMode mode, FileAccess access) => Task.FromResult<Stream>(storage.OpenFile(path, mode, access));

            public Task<Stream> OpenFileAsync(string path, FileMode mode, FileAccess access, FileShare share) => Task.FromResult<Stream>(storage.OpenFile(path, mode, access, share));
        }

        // Drives animations from the main thread, about 60 frames a second.
        sealed class LooperTicker : Ticker
        {
            Timer timer;

            protected override void EnableTimer()
            {
                timer = new Timer(state => Looper.MainLooper.Post(() => SendSignals()), null, 16, 16);
            }

            protected override void DisableTimer()
            {
                timer?.Dispose();
                timer = null;
            }
        }
    }
}

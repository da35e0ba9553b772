// Stands in for the phone: starts an Android head as Android does (its [Application] class, then its MainLauncher activity, each
// through the framework's calls), runs its main thread, and takes the user's commands on the page shown (see Screen).
using System;
using System.Linq;
using System.Reflection;
using Android.App;
using Android.Content;
using Android.OS;
using Xamarin.Forms.Platform.Android;

namespace AndroidHost
{
    public sealed class Phone
    {
        readonly Instrumentation instrumentation = new Instrumentation();

        public Application Application { get; private set; }

        public Activity Activity { get; private set; }

        // How long the main thread must be without work before the phone takes it as settled.
        public TimeSpan QuietPeriod { get; set; } = TimeSpan.FromMilliseconds(500);

        public Screen Screen => new Screen(Platform.Current);

        // Starts the app in the package (the head's assembly) on a main thread run by the calling thread, and waits until it has
        // settled.
        public void Start(Assembly package)
        {
            Looper.PrepareMainLooper();
            Run(() =>
            {
                Type applicationType = package.GetTypes().FirstOrDefault(type => type.GetCustomAttribute<ApplicationAttribute>() != null) ?? typeof(Application);
                Type launcherType = package.GetTypes().Single(type => type.GetCustomAttribute<ActivityAttribute>()?.MainLauncher == true);
                Application = instrumentation.NewApplication(applicationType);
                instrumentation.CallApplicationOnCreate(Application);
                Activity = instrumentation.NewActivity(launcherType, Application, new Intent(Intent.ActionMain));
                instrumentation.CallActivityOnCreate(Activity, null);
                instrumentation.CallActivityOnStart(Activity);
                instrumentation.CallActivityOnResume(Activity);
            });
        }

        // Runs the action on the main thread and waits until the app has settled.
        public void Run(Action action)
        {
            Looper.MainLooper.Post(action);
            Looper.MainLooper.RunUntilIdle(QuietPeriod);
        }

        // Runs one typed command on the main thread (see RunCommand) and waits until the app has settled.
        public bool Execute(string command)
        {
            bool isRunning = true;
            Run(() => isRunning = RunCommand(command));
            return isRunning;
        }

        // Runs one typed command, on the main thread: "tap N", "type N TEXT", "answer BUTTON", "back"; false for "quit" or once the
        // activity has finished.
        internal bool RunCommand(string command)
        {
            try
            {
                return Perform(command);
            }
            catch (CommandException e)
            {
                Console.WriteLine("(" + e.Message + ")");
                return true;
            }
        }

        bool Perform(string command)
        {
            string[] words = command.Trim().Split(new[] { ' ' }, 3, StringSplitOptions.RemoveEmptyEntries);
            string verb = words.Length > 0 ? words[0].ToLowerInvariant() : "";
            switch (verb)
            {
                case "":
                case "show":
                    break;
                case "quit":
                    return false;
                case "back":
                    Activity.OnBackPressed();
                    break;
                case "tap" when words.Length == 2 && int.TryParse(words[1], out int tapNumber):
                    Screen.Tap(tapNumber);
                    break;
                case "type" when words.Length >= 2 && int.TryParse(words[1], out int typeNumber):
                    Screen.Type(typeNumber, words.Length == 3 ? words[2] : "");
                    break;
                case "answer" when words.Length >= 2:
                    Screen.Answer(command.Trim().Substring(words[0].Length).Trim());
                    break;
                default:
                    Console.WriteLine("Commands: tap N | type N TEXT | answer BUTTON | back | show | quit");
                    break;
            }
            return !Activity.IsFinishing;
        }
    }
}

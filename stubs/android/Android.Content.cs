// Stands in for Android's Android.Content and Android.Content.PM (Mono.Android): contexts, intents, permissions.
namespace Android.Content
{
    public abstract class Context
    {
        public abstract Context ApplicationContext { get; }
    }

    /// <summary>
    /// An intent here carries only its action, with no extras, data or component, unlike Android's
    /// Intent.
    /// </summary>
    public class Intent
    {
        public const string ActionMain = "android.intent.action.MAIN";

        public Intent(string action)
        {
            Action = action;
        }

        public string Action { get; }
    }
}

namespace Android.Content.PM
{
    [System.Flags]
    public enum ConfigChanges
    {
        Orientation = 128,
        ScreenSize = 1024
    }

    public enum Permission
    {
        Denied = -1,
        Granted = 0
    }
}

namespace Android
{
    public static class Manifest
    {
        public static class Permission
        {
            public const string PostNotifications = "android.permission.POST_NOTIFICATIONS";
        }
    }
}

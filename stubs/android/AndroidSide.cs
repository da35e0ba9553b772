// Stands in for the Android side of ZXing.Net.Mobile, Xamarin.Essentials, Plugin.FirebasePushNotification and Plugin.LocalNotification.
// The phone stand-in has no camera, no push service and no notification tray: the scanner page takes a typed code (stubs/ZXing.Net.Mobile),
// no push message or notification tap ever arrives, and permissions are granted when asked.
using System.Collections.Generic;
using Android.App;
using Android.Content;
using Android.Content.PM;
using Android.OS;

namespace ZXing.Net.Mobile.Forms.Android
{
    public static class Platform
    {
        // The scanner page needs no native renderer here.
        public static void Init()
        {
        }
    }
}

namespace ZXing.Net.Mobile.Android
{
    public static class PermissionsHandler
    {
        // The scanner stand-in asks for no camera, so no request of its own waits for this answer.
        public static void OnRequestPermissionsResult(int requestCode, string[] permissions, Permission[] grantResults)
        {
        }
    }
}

namespace Xamarin.Essentials
{
    public static class Platform
    {
        public static Activity CurrentActivity { get; private set; }

        public static void Init(Activity activity, Bundle bundle)
        {
            CurrentActivity = activity;
        }

        // Permissions (stubs/Xamarin.Essentials) are granted without asking the activity, so no request waits for this answer.
        public static void OnRequestPermissionsResult(int requestCode, string[] permissions, Permission[] grantResults)
        {
        }
    }
}

namespace Plugin.FirebasePushNotification
{
    public static class FirebasePushNotificationManager
    {
        public static string DefaultNotificationChannelId { get; set; }

        public static string DefaultNotificationChannelName { get; set; }

        // The notification channels made on this phone, by id.
        internal static Dictionary<string, string> NotificationChannels { get; } = new Dictionary<string, string>();

        public static void Initialize(Context context, bool resetToken, bool createNotificationChannel = true, bool autoRegistration = true)
        {
            if (createNotificationChannel && DefaultNotificationChannelId != null)
            {
                NotificationChannels[DefaultNotificationChannelId] = DefaultNotificationChannelName;
            }
        }

        // A launch from a tapped push message carries its data in the intent; no push message reaches this phone, so no intent does.
        public static void ProcessIntent(Activity activity, Intent intent, bool enableDelayedResponse = true)
        {
        }
    }
}

namespace Plugin.LocalNotification
{
    public static class LocalNotificationCenter
    {
        public static Activity MainActivity { get; set; }

        public static void CreateNotificationChannel()
        {
        }

        // A notification tap reaches the activity as an intent; nothing is shown in a tray here, so none is ever tapped.
        public static void NotifyNotificationTapped(Intent intent)
        {
        }
    }
}

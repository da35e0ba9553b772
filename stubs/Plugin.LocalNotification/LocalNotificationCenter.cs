// Stands in for Plugin.LocalNotification (the phone's notification tray): there is no tray here, so notifications are not enabled
// and a shown one goes nowhere.
using System.Threading.Tasks;

namespace Plugin.LocalNotification
{
    public class NotificationRequest
    {
        public int NotificationId { get; set; }
        public string Title { get; set; }
        public string Description { get; set; }
        public int BadgeNumber { get; set; }
        public string ReturningData { get; set; }
        public iOSOptions iOS { get; set; } = new iOSOptions();
    }

    public class iOSOptions
    {
        public iOSOption.iOSPriority Priority { get; set; }
    }

    public static class iOSOption
    {
        public enum iOSPriority
        {
            Passive,
            Active,
            TimeSensitive,
            Critical
        }
    }

    public interface INotificationService
    {
        Task<bool> AreNotificationsEnabled();
        Task<bool> RequestNotificationPermission();
        Task<bool> Show(NotificationRequest request);
    }

    public static class LocalNotificationCenter
    {
        public static INotificationService Current { get; } = new NotificationService();

        // The Android head's calls (its activity, its channel, a tapped notification's intent): with no tray, nothing to hand them to.
        public static object MainActivity { get; set; }

        public static void CreateNotificationChannel()
        {
        }

        public static void NotifyNotificationTapped(object intent)
        {
        }

        class NotificationService : INotificationService
        {
            public Task<bool> AreNotificationsEnabled() => Task.FromResult(false);

            public Task<bool> RequestNotificationPermission() => Task.FromResult(false);

            public Task<bool> Show(NotificationRequest request) => Task.FromResult(false);
        }
    }
}

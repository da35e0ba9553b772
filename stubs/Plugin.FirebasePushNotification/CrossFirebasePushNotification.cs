// Stands in for Plugin.FirebasePushNotification's cross-platform part (the cloud push service): no push message reaches this machine,
// so OnNotificationReceived is never raised.
using System;
using System.Collections.Generic;

namespace Plugin.FirebasePushNotification
{
    public class FirebasePushNotificationDataEventArgs : EventArgs
    {
        public FirebasePushNotificationDataEventArgs(IDictionary<string, object> data)
        {
            Data = data;
        }

        public IDictionary<string, object> Data { get; }
    }

    public delegate void FirebasePushNotificationDataEventHandler(object source, FirebasePushNotificationDataEventArgs e);

    public interface IFirebasePushNotification
    {
        event FirebasePushNotificationDataEventHandler OnNotificationReceived;
    }

    public static class CrossFirebasePushNotification
    {
        public static IFirebasePushNotification Current { get; } = new FirebasePushNotificationService();

        class FirebasePushNotificationService : IFirebasePushNotification
        {
            public event FirebasePushNotificationDataEventHandler OnNotificationReceived;
        }
    }
}

// Stands in for Google Play services' Android.Gms.Tasks (Xamarin.GooglePlayServices.Tasks): a task finished with success or failure,
// whose listeners are told on the activity's main thread; and Android.Gms.Common.Apis: the status a failed call carries.
using Android.App;
using Android.Gms.Common.Apis;
using Android.OS;

namespace Android.Gms.Tasks
{
    public interface IOnCompleteListener
    {
        void OnComplete(Task task);
    }

    public class Task
    {
        internal Task(Statuses failure)
        {
            Failure = failure;
        }

        public bool IsSuccessful => Failure == null;

        // Why the task failed; null when it succeeded.
        internal Statuses Failure { get; }

        // What the task gave; these tasks all fail, so none.
        public Java.Lang.Object Result => null;

        public Task AddOnCompleteListener(Activity activity, IOnCompleteListener listener)
        {
            Looper.MainLooper.Post(() => listener.OnComplete(this));
            return this;
        }
    }
}

namespace Android.Gms.Common.Apis
{
    public class Api
    {
    }

    public class Statuses
    {
        internal Statuses(int statusCode)
        {
            StatusCode = statusCode;
        }

        public int StatusCode { get; }
    }
}

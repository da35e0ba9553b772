// Stands in for Android's Android.App (Mono.Android): the application object, activities and the framework's calls into them,
// all run on the phone stand-in's main thread (Android.OS.Looper).
using System;
using System.Collections.Generic;
using Android.Content;
using Android.Content.PM;
using Android.OS;
using Android.Runtime;
using Android.Views;

namespace Android.App
{
    public enum Result
    {
        Canceled = 0,
        FirstUser = 1,
        Ok = -1
    }

    [AttributeUsage(AttributeTargets.Class)]
    public sealed class ActivityAttribute : Attribute
    {
        public string Label { get; set; }
        public string Icon { get; set; }
        public string Theme { get; set; }
        public bool MainLauncher { get; set; }
        public ConfigChanges ConfigurationChanges { get; set; }
    }

    [AttributeUsage(AttributeTargets.Class)]
    public sealed class ApplicationAttribute : Attribute
    {
    }

    public class Application : Context
    {
        public Application(IntPtr javaReference, JniHandleOwnership transfer)
        {
        }

        public override Context ApplicationContext => this;

        public virtual void OnCreate()
        {
        }
    }

    public class Activity : Context
    {
        // The phone's user answers every permission request with "allow"; what was granted stays granted.
        static readonly HashSet<string> grantedPermissions = new HashSet<string>();

        public Application Application { get; internal set; }

        public override Context ApplicationContext => Application;

        public Intent Intent { get; set; }

        public Window Window { get; } = new Window();

        public bool IsFinishing { get; private set; }

        internal int ThemeResourceId { get; private set; }

        internal event EventHandler Finished;

        public void SetTheme(int resid)
        {
            ThemeResourceId = resid;
        }

        public void Finish()
        {
            IsFinishing = true;
            Finished?.Invoke(this, EventArgs.Empty);
        }

        public Permission CheckSelfPermission(string permission)
        {
            lock (grantedPermissions)
            {
                return grantedPermissions.Contains(permission) ? Permission.Granted : Permission.Denied;
            }
        }

        public void RequestPermissions(string[] permissions, int requestCode)
        {
            // The array's elements default to 0, which is Permission.Granted, so every requested
            // permission is reported granted without asking; Android shows the user a dialog and
            // reports each answer.
            Permission[] grantResults = new Permission[permissions.Length];
            lock (grantedPermissions)
            {
                grantedPermissions.UnionWith(permissions);
            }
            Looper.MainLooper.Post(() => OnRequestPermissionsResult(requestCode, permissions, grantResults));
        }

        public virtual void OnBackPressed()
        {
            Finish();
        }

        public virtual void OnRequestPermissionsResult(int requestCode, string[] permissions, [GeneratedEnum] Permission[] grantResults)
        {
        }

        protected virtual void OnCreate(Bundle savedInstanceState)
        {
        }

        protected virtual void OnStart()
        {
        }

        protected virtual void OnResume()
        {
        }

        protected virtual void OnNewIntent(Intent intent)
        {
        }

        protected virtual void OnActivityResult(int requestCode, [GeneratedEnum] Result resultCode, Intent data)
        {
        }

        internal void DeliverActivityResult(int requestCode, Result resultCode, Intent data)
        {
            OnActivityResult(requestCode, resultCode, data);
        }

        internal void PerformCreate(Bundle savedInstanceState) => OnCreate(savedInstanceState);

        internal void PerformStart() => OnStart();

        internal void PerformResume() => OnResume();

        internal void PerformNewIntent(Intent intent) => OnNewIntent(intent);
    }

    // The framework's calls into the application and its activities, as the phone makes them.
    public class Instrumentation
    {
        public Application NewApplication(Type applicationType)
        {
            return (Application)Activator.CreateInstance(applicationType, IntPtr.Zero, JniHandleOwnership.DoNotTransfer);
        }

        public Activity NewActivity(Type activityType, Application application, Intent intent)
        {
            Activity activity = (Activity)Activator.CreateInstance(activityType);
            activity.Application = application;
            activity.Intent = intent;
            return activity;
        }

        public void CallApplicationOnCreate(Application application) => application.OnCreate();

        public void CallActivityOnCreate(Activity activity, Bundle icicle) => activity.PerformCreate(icicle);

        public void CallActivityOnStart(Activity activity) => activity.PerformStart();

        public void CallActivityOnResume(Activity activity) => activity.PerformResume();

        public void CallActivityOnNewIntent(Activity activity, Intent intent) => activity.PerformNewIntent(intent);
    }
}

// Stands in for Xamarin.Forms.Platform.Android's FormsAppCompatActivity: the activity that holds a Xamarin.Forms application,
// shows its pages through Platform and hands the back button to them.
using Android.App;
using Android.OS;

namespace Xamarin.Forms.Platform.Android
{
    public class FormsAppCompatActivity : Activity
    {
        Platform platform;
        bool isApplicationStarted;

        /// <summary>
        /// This stub only stores the value, whereas Xamarin.Forms inflates the tab layout from this
        /// resource id.
        /// </summary>
        public static int TabLayoutResource { get; set; }

        public static int ToolbarResource { get; set; }

        protected void LoadApplication(Xamarin.Forms.Application application)
        {
            Xamarin.Forms.Application.Current = application;
            platform = Platform.Show(application, this);
        }

        protected override void OnCreate(Bundle savedInstanceState)
        {
            base.OnCreate(savedInstanceState);
        }

        protected override void OnStart()
        {
            base.OnStart();
            if (platform != null && !isApplicationStarted)
            {
                isApplicationStarted = true;
                platform.Application.SendStart();
            }
        }

        public override void OnBackPressed()
        {
            if (platform != null && platform.SendBackButtonPressed())
            {
                return;
            }
            base.OnBackPressed();
        }
    }
}

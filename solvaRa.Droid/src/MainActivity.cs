/*
 * Serves as the launcher activity. OnCreate initializes ZXing, Essentials, Forms and Google Maps
 * in order, with a caching marker factory for Maps. It then creates the shared CheckoutActivity,
 * handles push and local notification intents and loads App. It also receives Google Pay results
 * for request code 991 and turns each one into a "googlePayRequestConfirm" message carrying three
 * strings: token, card description and error code. Back presses can be blocked by a global flag,
 * and on Android 13 and later it asks for notification permission at start.
 */
using Android.App;
using Android.Content;
using Android.Content.PM;
using Android.Gms.Tasks;
using Android.Gms.Wallet;
using Android.OS;
using Android.Runtime;
using Xamarin.Forms;
using Plugin.FirebasePushNotification;
using Android.Views;
using Android.Widget;
using System;
using System.Collections.Generic;
using System.Threading.Tasks;
using Xamarin.Essentials;
using ZXing.Net.Mobile.Forms.Android;
using Xamarin.Forms.Platform.Android;
using Android.Gms.Common.Apis;
using Android.Gms.Maps;
using Xamarin.Forms.GoogleMaps.Android.Factories;
using Plugin.LocalNotification;

namespace solvaRa.Droid
{
    [Activity(Label = "Harbor Leaf Cafe", Icon = "@mipmap/icon", Theme = "@style/MainTheme", MainLauncher = true, ConfigurationChanges = ConfigChanges.ScreenSize | ConfigChanges.Orientation)]
    public class MainActivity : FormsAppCompatActivity
    {
        /// <summary>
        /// Same value as CheckoutActivity's code, because ResolveTask called with this activity as
        /// host delivers the result here.
        /// </summary>
        private const int LOAD_PAYMENT_DATA_REQUEST_CODE = 991;
        private bool IsNotification;
        private IDictionary<string, object> NotificationData;
        protected override void OnCreate(Bundle savedInstanceState)
        {
            Window.RequestFeature(WindowFeatures.ActionBar);
            SetTheme(Resource.Style.MainTheme);

            // FormsAppCompatActivity reads these layouts during base.OnCreate, so they must be set
            // before it.
            TabLayoutResource = Resource.Layout.Tabbar;
            ToolbarResource = Resource.Layout.Toolbar;
            base.OnCreate(savedInstanceState);
            AppDomain.CurrentDomain.UnhandledException += new UnhandledExceptionEventHandler(CurrentDomain_UnhandledException);
            ZXing.Net.Mobile.Forms.Android.Platform.Init();
            // Forms flags must be set before Forms.Init or they have no effect.
            Xamarin.Forms.Forms.SetFlags("CollectionView_Experimental");
            Xamarin.Essentials.Platform.Init(this, savedInstanceState);
            Forms.Init(this, savedInstanceState);
            // Maps gets the caching factory so markers that share a descriptor Id reuse one native
            // bitmap.
            var platformConfig = new Xamarin.Forms.GoogleMaps.Android.PlatformConfig
            {
                BitmapDescriptorFactory = new CachingNativeBitmapDescriptorFactory()
            };
            Xamarin.FormsGoogleMaps.Init(this, savedInstanceState, platformConfig);
       
            try
            {
                // This activity is the host, so readiness callbacks and the payment sheet run
                // against it; an exception leaves Constants.googlePaymentActivity null.
                Constants.googlePaymentActivity = new CheckoutActivity(this);
            }
            catch(Exception)
            {

            }

            FirebasePushNotificationManager.ProcessIntent(this, Intent, true);
            // Runs after LoadApplication, so a tap that launched the activity is reported once App
            // is loaded.
            LocalNotificationCenter.MainActivity = this;
            LocalNotificationCenter.CreateNotificationChannel();
            LoadApplication(new App());
            LocalNotificationCenter.NotifyNotificationTapped(Intent);
        }

        protected override void OnNewIntent(Intent intent)
        {
            // Taps that arrive while the activity already exists come in through OnNewIntent
            // instead of OnCreate.
            LocalNotificationCenter.NotifyNotificationTapped(intent);

            base.OnNewIntent(intent);
        }
        public override void OnRequestPermissionsResult(int requestCode, string[] permissions, [GeneratedEnum] Android.Content.PM.Permission[] grantResults)
        {
            // Forwards the result to Essentials and ZXing so their pending permission requests can
            // complete.
            Xamarin.Essentials.Platform.OnRequestPermissionsResult(requestCode, permissions, grantResults);
            ZXing.Net.Mobile.Android.PermissionsHandler.OnRequestPermissionsResult(requestCode, permissions, grantResults);
            base.OnRequestPermissionsResult(requestCode, permissions, grantResults);
        }

        void CurrentDomain_UnhandledException(object sender, UnhandledExceptionEventArgs e)
        {
            Android.Widget.Toast.MakeText(ApplicationContext, e.ToString(), Android.Widget.ToastLength.Long).Show();
        }

        static void TaskSchedulerOnUnobservedTaskException(object sender,
                                     UnobservedTaskExceptionEventArgs unobservedTaskExceptionEventArgs)
        {
            var exception = new Exception("TaskSchedulerOnUnobservedTaskException", unobservedTaskExceptionEventArgs.Exception);
        }

        static void CurrentDomainOnUnhandledException(object sender,
                                     UnhandledExceptionEventArgs unhandledExceptionEventArgs)
        {
            var exception = new Exception("CurrentDomainOnUnhandledException",
                                       unhandledExceptionEventArgs.ExceptionObject as Exception);
        }

        public override void OnBackPressed()
        {
            // While globalVariable.globleIsDisableBackButton is set, back presses are ignored
            // entirely.
            if (globalVariable.globleIsDisableBackButton)
            {
                return;

            }
            base.OnBackPressed();
        }

        protected override void OnActivityResult(int requestCode, [GeneratedEnum] Result resultCode, Intent data)
        {
            base.OnActivityResult(requestCode, resultCode, data);
            // Only the Google Pay request code is handled; other codes fall through after the base
            // call.
            switch (requestCode)
            {
                case LOAD_PAYMENT_DATA_REQUEST_CODE:
                    switch (resultCode)
                    {
                        case Result.Ok:
                            PaymentData paymentData = PaymentData.GetFromIntent(data);
                            handlePaymentSuccess(paymentData);
                            break;
                        case Result.Canceled:
                            cancelPayment();
                            break;
                        // ResultError is a plain int outside the Result enum, hence the cast; the
                        // failure Status is read from the intent.
                        case (Result)AutoResolveHelper.ResultError:
                            Statuses status = AutoResolveHelper.GetStatusFromIntent(data);
                            handleError(status.StatusCode);
                            break;

                        default:
                            break;
                    }

                    break;
            }

         
        }

        private void cancelPayment()
        {
            // Cancel sends three empty strings, so listeners can tell it apart from success (first
            // slot set) and error (third slot set).
            string[] returnMessage = new string[3] { "", "", "" };
            MessagingCenter.Send<App, string[]>((App)Xamarin.Forms.Application.Current, "googlePayRequestConfirm", returnMessage);
        }

        private void handlePaymentSuccess(PaymentData paymentData)
        {
            PaymentMethodToken token = paymentData.PaymentMethodToken;
            // With a null token, no message is sent at all.
            if (token != null)
            {
                string responseToken = paymentData.PaymentMethodToken.Token;
                // Slot 0 holds the tokenized payment data, slot 1 the card description, and slot 2
                // stays empty on success.
                string[] returnMessage = new string[3] { responseToken, paymentData.CardInfo.CardDescription, "" };
                MessagingCenter.Send<App, string[]>((App)Xamarin.Forms.Application.Current, "googlePayRequestConfirm", returnMessage);
                Android.Util.Log.Info("PaymentData", "PaymentMethodToken received");
            }
        }
        private void handleError(int statusCode)
        {
            // The status code goes into slot 2 as text, so a code of 8 is sent as "8".
            string[] returnMessage = new string[3] { "", "", statusCode.ToString() };
            MessagingCenter.Send<App, string[]>((App)Xamarin.Forms.Application.Current, "googlePayRequestConfirm", returnMessage);

            Android.Util.Log.Error("loadPaymentData failed", String.Format("Error code: {0}", statusCode));
        }
        protected override void OnStart()
        {
            base.OnStart();
            try
            {

                // Runtime POST_NOTIFICATIONS exists only from API 33, hence the version check; any
                // exception here is discarded.
                string[] PERMISSIONS = { Android.Manifest.Permission.PostNotifications };
            if (Build.VERSION.SdkInt >= BuildVersionCodes.Tiramisu)
            {
                if (CheckSelfPermission(Android.Manifest.Permission.PostNotifications) != Permission.Granted)
                {
                    RequestPermissions(PERMISSIONS, 0);
                }
            }
         }
        catch(Exception)
            {

            }
        }
    }
}

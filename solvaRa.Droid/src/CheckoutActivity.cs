/*
 * Lets a host activity check Google Pay readiness and start a payment, using that host as context
 * rather than running as a launched activity. getGoogleButtonShowUp creates the payments client
 * from PaymentsUtil and then runs IsReadyToPay. The answer comes back to OnComplete, which
 * broadcasts availability through MessagingCenter. requestPayment needs that client, so the
 * readiness call must come first. It hands the payment sheet to AutoResolveHelper, and the host
 * activity's OnActivityResult receives the outcome under request code 991.
 */
using System;
using Android.App;
using Android.Content;
using Android.Content.PM;
using Android.Gms.Common.Apis;
using Android.Gms.Tasks;
using Android.Gms.Wallet;
using Android.Runtime;
using Android.Util;
using Xamarin.Forms;
using Xamarin.Forms.Platform.Android;


namespace solvaRa.Droid
{
    public class CheckoutActivity : FormsAppCompatActivity, IOnCompleteListener   
    {
       
        /// <summary>
        /// Null until getGoogleButtonShowUp runs; requestPayment and possiblyShowGooglePayButton
        /// both read it.
        /// </summary>
        private  PaymentsClient mPaymentsClient;
        /// <summary>
        /// Must equal the code MainActivity switches on, because ResolveTask reports to the host
        /// activity, not to this object.
        /// </summary>
        private const int LOAD_PAYMENT_DATA_REQUEST_CODE = 991;
        Activity localActivity;
        /// <summary>
        /// The host supplies the context for the payments client, the completion listener and
        /// ResolveTask.
        /// </summary>
        public CheckoutActivity(Activity initActivity)
        {
            localActivity = initActivity;
        }
        protected override void OnActivityResult(int requestCode, [GeneratedEnum] Result resultCode, Intent data)
        {
            base.OnActivityResult(requestCode, resultCode, data);
        }
        [Java.Lang.Override]
        public void onActivityResult(int requestCode, int resultCode, Android.Content.Intent data)
        {
        }

        private void handlePaymentSuccess(PaymentData paymentData)
        {
            
            PaymentMethodToken token = paymentData.PaymentMethodToken;
            if (token != null)
            {
                String googlePaySource = paymentData.CardInfo.BillingAddress.Name;

                Log.Info("PaymentData", "PaymentMethodToken received");
            }
        }

        private void handleError(int statusCode)
        {
            Log.Error("loadPaymentData failed", String.Format("Error code: {0}", statusCode));
        }
        private void possiblyShowGooglePayButton()
        {
            IsReadyToPayRequest request = PaymentsUtil.getIsReadyToPayRequest();
            if (request == null)
            {
                return;
            }

            Task task = mPaymentsClient.IsReadyToPay(request);
            task.AddOnCompleteListener(localActivity, this);
        }
        private void OnClick(object sender, EventArgs e)
        {
        }

        public void getGoogleButtonShowUp()
        {
            mPaymentsClient = PaymentsUtil.createPaymentsClient(localActivity);
            possiblyShowGooglePayButton();
        }

        public void requestPayment(double initRequestPrice)
        {
           // Formats with invariant culture and two decimals, so 12.5 becomes "12.50".
           string price = PaymentsUtil.priceToString(initRequestPrice);
            TransactionInfo transaction = PaymentsUtil.createTransaction(price);
            
            PaymentDataRequest request = PaymentsUtil.createPaymentDataRequest(transaction);
            if (request != null)
            {
                // ResolveTask shows the Google Pay sheet and returns its result to localActivity's
                // OnActivityResult with code 991.
                AutoResolveHelper.ResolveTask(mPaymentsClient.LoadPaymentData(request), localActivity, LOAD_PAYMENT_DATA_REQUEST_CODE);
            };
        }

     

        public void OnComplete(Task task)
        {
            // Reports available only when the task succeeded and its result is a Java Boolean set
            // to true; a failure or any other result reports unavailable.
            if (task.IsSuccessful && task.Result is Java.Lang.Boolean ready && ready.BooleanValue())
            {
                setGooglePayAvailable(true);
            }
            else
            {
                setGooglePayAvailable(false);
            }
        }

        private void setGooglePayAvailable(bool available)
        {
            // Subscribers must register with App as sender type and this exact message name to
            // receive the bool.
            MessagingCenter.Send<App, bool>((App)Xamarin.Forms.Application.Current, "googlePayButtonAvaiable",available);
        }

    }
}

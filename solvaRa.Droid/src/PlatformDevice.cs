/*
 * Implements the shared IPlatformDevice service on Android and registers it with Xamarin.Forms
 * DependencyService. The Apple Pay members and test do nothing here. The Google Pay members copy
 * the store's payment settings into Constants and pass work to the shared CheckoutActivity. The
 * button check must run before a payment request, since it is what creates the payments client.
 */
using Android.App;
using Android.Content;
using Android.Gms.Wallet;
using Android.OS;
using velmeTia;
using System;
using Xamarin.Forms;
using static Android.Gms.Wallet.WalletConstants;

[assembly: Dependency(typeof(solvaRa.Droid.PlatformDevice))]

namespace solvaRa.Droid
{
    class PlatformDevice : IPlatformDevice
    {
        public void getApplePayRequestPayment(storeInfo initStoreInfo, order initOrder, string initLoginID, int initTypeTransaction, string initPayeeName)
        {
          
            }

        public void test()
        {

        }

       
        public void getAppleButtonShowUp(storeInfo initStoreInfo)
        {
          
        }




        public void getGooglePayRequestPayment(double initPrice)
        {
        
            // No try block here, so a null shared activity or an error from requestPayment reaches
            // the caller.
            Constants.googlePaymentActivity.requestPayment(initPrice);
        }
      
        public void getGoogleButtonShowUp(storeInfo initStoreInfo)
        {
            try
            {
                // Environment is reset to production on every call, before CheckoutActivity builds
                // its client from it.
                Constants.PAYMENTS_ENVIRONMENT = WalletConstants.EnvironmentProduction;

                Constants.GATEWATE_MERCHANT_ID = initStoreInfo.vPaymentMerchantID;
                Constants.GATEWATE_NAME = initStoreInfo.vPaymentGatewateName;
                Constants.MERCHANT_NAME = initStoreInfo.vPaymentMerchantName;
                Constants.DIRECT_TOKENIZATION_PUBLIC_KEY = initStoreInfo.vPaymentDirectTokenizationPublicKey;

                // Use CheckoutActivity context to get PaymentsClient.
                Constants.googlePaymentActivity.getGoogleButtonShowUp();
            }
            catch(System.Exception)
            {

            }
        }
    }
}

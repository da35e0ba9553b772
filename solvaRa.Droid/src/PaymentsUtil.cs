/*
 * Provides static builders for Google Pay Wallet objects, all filled from Constants at the moment
 * of the call. CheckoutActivity first calls createPaymentsClient and getIsReadyToPayRequest. For a
 * payment it then goes through priceToString, createTransaction and the single-argument
 * createPaymentDataRequest. Because the values are read live, settings that PlatformDevice writes
 * for a store take effect on the next build. Both tokenization variants end in the two-argument
 * overload, which sets the request requirements.
 */
using System.Linq;
using System.Globalization;
using Android.App;
using Android.Gms.Common;
using Android.Gms.Wallet;
using static Android.Gms.Common.Apis.Api;
using static Android.Gms.Wallet.WalletConstants;
using static Android.Gms.Wallet.WalletClass;
using Org.Json;
using Java.Util;
using Java.Lang;
using static AndroidX.Core.App.NotificationCompat;

namespace solvaRa.Droid
{
    public class PaymentsUtil
    {
        private const int RESULT_OK = 1;

        public static PaymentsClient createPaymentsClient(Activity activity)
        {
            // Uses PAYMENTS_ENVIRONMENT as it stands when called, so the client reflects the value
            // PlatformDevice last set.
            WalletOptions walletOptions = new WalletOptions.Builder().SetEnvironment(Constants.PAYMENTS_ENVIRONMENT).Build();
            return GetPaymentsClient(activity, walletOptions);

        }

        public static PaymentDataRequest createPaymentDataRequest(TransactionInfo transactionInfo,
                                                          PaymentMethodTokenizationParameters param)
        {
            // Email and billing address are required, phone and shipping are not, prepaid cards
            // are refused and the Google Pay UI is always shown.
            PaymentDataRequest request =
                    PaymentDataRequest.NewBuilder()
                            .SetPhoneNumberRequired(false)
                            .SetEmailRequired(true)
                            .SetShippingAddressRequired(false)
                            .SetShippingAddressRequirements(ShippingAddressRequirements.NewBuilder().AddAllowedCountryCodes(Constants.SHIPPING_SUPPORTED_COUNTRIES).Build())
                            .SetTransactionInfo(transactionInfo)
                            .AddAllowedPaymentMethods(Constants.SUPPORTED_METHODS.Cast<Integer>().ToList())
                            .SetCardRequirements(
                                    CardRequirements.NewBuilder()
                                            .AddAllowedCardNetworks(Constants.SUPPORTED_NETWORKS.Cast<Integer>().ToList())
                                            .SetAllowPrepaidCards(false)
                                            .SetBillingAddressRequired(true)
                                            .Build())
                            .SetPaymentMethodTokenizationParameters(param)
                            .SetUiRequired(true)
                            .Build();
            return request;
        }

        public static TransactionInfo createTransaction(string price)
        {
                
             // Final status marks the price as the exact charge; the price must already be a
             // decimal string such as "12.50".
             return TransactionInfo.NewBuilder()
                            .SetTotalPriceStatus(WalletConstants.TotalPriceStatusFinal)
                            .SetTotalPrice(price)
                            .SetCurrencyCode(Constants.CURRENCY_CODE)
                            .Build();
            
        }
      
        public static PaymentDataRequest createPaymentDataRequest(TransactionInfo transactionInfo)
        {
            // Gateway tokenization sends the gateway name and the merchant Id that PlatformDevice
            // copied from store info.
            PaymentMethodTokenizationParameters.Builder paramsBuilder =
                    PaymentMethodTokenizationParameters.NewBuilder()
                          .SetPaymentMethodTokenizationType(WalletConstants.PaymentMethodTokenizationTypePaymentGateway)
                            .AddParameter("gateway", Constants.PAYMENT_GATEWAY_TOKENIZATION_NAME)
                            .AddParameter("gatewayMerchantId", Constants.GATEWATE_MERCHANT_ID);
            return createPaymentDataRequest(transactionInfo,paramsBuilder.Build());
        }

        public static string priceToString(double initRequestPrice)
        {
            // Invariant culture keeps a dot separator on every device locale, with two decimals
            // rounded and no grouping: 1234.567 becomes "1234.57".
            return string.Format(CultureInfo.InvariantCulture, "{0:0.00}", initRequestPrice);
        }

        public static PaymentDataRequest createPaymentDataRequestDirect(TransactionInfo transactionInfo)
        {
            // Direct tokenization, using DIRECT_TOKENIZATION_PUBLIC_KEY as set by PlatformDevice.
            PaymentMethodTokenizationParameters.Builder paramsBuilder =
     PaymentMethodTokenizationParameters.NewBuilder()
           .SetPaymentMethodTokenizationType(WalletConstants.PaymentMethodTokenizationTypeDirect)
             .AddParameter("publicKey", Constants.DIRECT_TOKENIZATION_PUBLIC_KEY);
            PaymentMethodTokenizationParameters parameters = paramsBuilder.Build();
            return createPaymentDataRequest(transactionInfo, parameters);

        }
        public static IsReadyToPayRequest getIsReadyToPayRequest()
        {
            IsReadyToPayRequest.Builder builder = IsReadyToPayRequest.NewBuilder();
            // The foreach casts each element to Java.Lang.Integer, then unwraps it to the int the
            // builder takes.
            foreach (Java.Lang.Integer integer in Constants.SUPPORTED_METHODS)
            {
                builder.AddAllowedPaymentMethod(integer.IntValue());
            }
            return builder.Build();
        }
    }
}

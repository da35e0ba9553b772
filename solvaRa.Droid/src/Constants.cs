/*
 * Holds the static, mutable Google Pay settings shared by the Android project. PlatformDevice
 * overwrites the gateway and merchant fields for each store, and PaymentsUtil reads them whenever
 * it builds a client or request. The class also carries the single CheckoutActivity that
 * MainActivity creates and PlatformDevice calls.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using Android.Gms.Common.Apis;
using Android.Gms.Maps.Model;
using Android.Gms.Tasks;
using Android.Gms.Wallet;
using Java.Util;
using static Android.Widget.GridLayout;

namespace solvaRa.Droid
{
    class Constants
    {
        public static int PAYMENTS_ENVIRONMENT = WalletConstants.EnvironmentProduction;
        /// <summary>
        /// Java lists of boxed integers; PaymentsUtil casts each element to Java.Lang.Integer, so
        /// only Wallet constant ints belong here.
        /// </summary>
        public static IList SUPPORTED_NETWORKS = Arrays.AsList(WalletConstants.CardNetworkAmex, WalletConstants.CardNetworkDiscover, WalletConstants.CardNetworkVisa, WalletConstants.CardNetworkMastercard);
        public static IList SUPPORTED_METHODS = Arrays.AsList(WalletConstants.PaymentMethodCard, WalletConstants.PaymentMethodTokenizedCard);
        public static String COUNTRY_CODE = "US";
        public static String CURRENCY_CODE = "USD";
        /// <summary>
        /// Passed as allowed shipping countries even though shipping address is not required.
        /// </summary>
        public static List<String> SHIPPING_SUPPORTED_COUNTRIES = new List<string>() { "US" };
        public static String PAYMENT_GATEWAY_TOKENIZATION_NAME = "firstdata";
        public static Dictionary<String, String> PAYMENT_GATEWAY_TOKENIZATION_PARAMETERS = new Dictionary<string, string>();
        public static String DIRECT_TOKENIZATION_PUBLIC_KEY = "REPLACE_ME";
        public static Dictionary<String, String> DIRECT_TOKENIZATION_PARAMETERS = new Dictionary<string, string>();
        public static string GATEWATE_NAME = "";
        public static string GATEWATE_MERCHANT_ID = "";
        public static string MERCHANT_NAME = "";

        /// <summary>
        /// Assigned in MainActivity.OnCreate; it stays null if that construction throws.
        /// </summary>
        public static CheckoutActivity googlePaymentActivity;

        /// <summary>
        /// Private constructor keeps the class a holder of statics only.
        /// </summary>
        private Constants()
        {
        }
    }
}

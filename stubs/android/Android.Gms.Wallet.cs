// Stands in for Google Pay (Xamarin.GooglePlayServices.Wallet): a payment service, and this phone has no Google Pay: IsReadyToPay
// fails (not available) and a payment sheet is closed unpaid (cancelled). No payment data is ever made.
using System.Collections.Generic;
using Android.App;
using Android.Content;
using Android.Gms.Common.Apis;
using Android.Gms.Identity.Intents.Model;
using Android.Gms.Tasks;
using Android.OS;
using Java.Lang;

namespace Android.Gms.Wallet
{
    public static class WalletConstants
    {
        public const int EnvironmentProduction = 1;
        public const int CardNetworkAmex = 1;
        public const int CardNetworkDiscover = 2;
        public const int CardNetworkMastercard = 4;
        public const int CardNetworkVisa = 5;
        public const int PaymentMethodCard = 1;
        public const int PaymentMethodTokenizedCard = 2;
        public const int TotalPriceStatusFinal = 3;
        public const int PaymentMethodTokenizationTypePaymentGateway = 1;
        public const int PaymentMethodTokenizationTypeDirect = 3;
        // Status code of a Google Pay call on a phone that has no Google Pay.
        internal const int ErrorCodeServiceUnavailable = 409;
    }

    public static class WalletClass
    {
        /// <summary>
        /// The activity argument is not used here, unlike Google Pay, which ties the client to that
        /// activity.
        /// </summary>
        public static PaymentsClient GetPaymentsClient(Activity activity, WalletOptions options) => new PaymentsClient(options);

        public class WalletOptions
        {
            WalletOptions(int environment)
            {
                Environment = environment;
            }

            internal int Environment { get; }

            public class Builder
            {
                int environment = WalletConstants.EnvironmentProduction;

                public Builder SetEnvironment(int initEnvironment)
                {
                    environment = initEnvironment;
                    return this;
                }

                public WalletOptions Build() => new WalletOptions(environment);
            }
        }
    }

    public class PaymentsClient
    {
        internal PaymentsClient(WalletClass.WalletOptions initOptions)
        {
            Options = initOptions;
        }

        internal WalletClass.WalletOptions Options { get; }

        /// <summary>
        /// The request is not read: the task fails with the unavailable status for any allowed
        /// payment methods, where Google Pay checks them against the user's cards.
        /// </summary>
        public Task IsReadyToPay(IsReadyToPayRequest request) => new Task(new Statuses(WalletConstants.ErrorCodeServiceUnavailable));

        // The payment sheet is opened by AutoResolveHelper.ResolveTask.
        public Task LoadPaymentData(PaymentDataRequest request) => new PaymentSheetTask(request);

        internal sealed class PaymentSheetTask : Task
        {
            public PaymentSheetTask(PaymentDataRequest initRequest) : base(null)
            {
                Request = initRequest;
            }

            public PaymentDataRequest Request { get; }
        }
    }

    public static class AutoResolveHelper
    {
        public const int ResultError = 1;

        // Shows the payment sheet for the task, and hands its outcome to the activity's OnActivityResult: the sheet finds no
        // Google Pay account on this phone and closes without paying, so the outcome is always Canceled.
        public static void ResolveTask(Task task, Activity activity, int requestCode)
        {
            Looper.MainLooper.Post(() => activity.DeliverActivityResult(requestCode, Result.Canceled, null));
        }

        /// <summary>
        /// The intent is not read: the unavailable status comes back for any intent, including
        /// null, where Google Pay takes the status the result intent carries.
        /// </summary>
        public static Statuses GetStatusFromIntent(Intent data) => new Statuses(WalletConstants.ErrorCodeServiceUnavailable);
    }

    public class IsReadyToPayRequest
    {
        readonly List<int> allowedPaymentMethods = new List<int>();

        public static Builder NewBuilder() => new Builder();

        internal IList<int> AllowedPaymentMethods => allowedPaymentMethods;

        public class Builder
        {
            readonly IsReadyToPayRequest request = new IsReadyToPayRequest();

            public Builder AddAllowedPaymentMethod(int paymentMethod)
            {
                request.allowedPaymentMethods.Add(paymentMethod);
                return this;
            }

            public IsReadyToPayRequest Build() => request;
        }
    }

    public class PaymentDataRequest
    {
        internal bool PhoneNumberRequired { get; private set; }
        internal bool EmailRequired { get; private set; }
        internal bool ShippingAddressRequired { get; private set; }
        internal ShippingAddressRequirements ShippingAddressRequirements { get; private set; }
        internal TransactionInfo TransactionInfo { get; private set; }
        internal List<Integer> AllowedPaymentMethods { get; } = new List<Integer>();
        internal CardRequirements CardRequirements { get; private set; }
        internal PaymentMethodTokenizationParameters PaymentMethodTokenizationParameters { get; private set; }
        internal bool UiRequired { get; private set; }

        public static Builder NewBuilder() => new Builder();

        public class Builder
        {
            readonly PaymentDataRequest request = new PaymentDataRequest();

            public Builder SetPhoneNumberRequired(bool value)
            {
                request.PhoneNumberRequired = value;
                return this;
            }

            public Builder SetEmailRequired(bool value)
            {
                request.EmailRequired = value;
                return this;
            }

            public Builder SetShippingAddressRequired(bool value)
            {
                request.ShippingAddressRequired = value;
                return this;
            }

            public Builder SetShippingAddressRequirements(ShippingAddressRequirements value)
            {
                request.ShippingAddressRequirements = value;
                return this;
            }

            public Builder SetTransactionInfo(TransactionInfo value)
            {
                request.TransactionInfo = value;
                return this;
            }

            public Builder AddAllowedPaymentMethods(ICollection<Integer> values)
            {
                request.AllowedPaymentMethods.AddRange(values);
                return this;
            }

            public Builder SetCardRequirements(CardRequirements value)
            {
                request.CardRequirements = value;
                return this;
            }

            public Builder SetPaymentMethodTokenizationParameters(PaymentMethodTokenizationParameters value)
            {
                request.PaymentMethodTokenizationParameters = value;
                return this;
            }

            public Builder SetUiRequired(bool value)
            {
                request.UiRequired = value;
                return this;
            }

            public PaymentDataRequest Build() => request;
        }
    }

    public class ShippingAddressRequirements
    {
        internal List<string> AllowedCountryCodes { get; } = new List<string>();

        public static Builder NewBuilder() => new Builder();

        public class Builder
        {
            readonly ShippingAddressRequirements requirements = new ShippingAddressRequirements();

            public Builder AddAllowedCountryCodes(ICollection<string> countryCodes)
            {
                requirements.AllowedCountryCodes.AddRange(countryCodes);
                return this;
            }

            public ShippingAddressRequirements Build() => requirements;
        }
    }

    public class CardRequirements
    {
        internal List<Integer> AllowedCardNetworks { get; } = new List<Integer>();
        internal bool AllowPrepaidCards { get; private set; } = true;
        internal bool BillingAddressRequired { get; private set; }

        public static Builder NewBuilder() => new Builder();

        public class Builder
        {
            readonly CardRequirements requirements = new CardRequirements();

            public Builder AddAllowedCardNetworks(ICollection<Integer> cardNetworks)
            {
                requirements.AllowedCardNetworks.AddRange(cardNetworks);
                return this;
            }

            public Builder SetAllowPrepaidCards(bool value)
            {
                requirements.AllowPrepaidCards = value;
                return this;
            }

            public Builder SetBillingAddressRequired(bool value)
            {
                requirements.BillingAddressRequired = value;
                return this;
            }

            public CardRequirements Build() => requirements;
        }
    }

    public class TransactionInfo
    {
        internal int TotalPriceStatus { get; private set; }
        internal string TotalPrice { get; private set; }
        internal string CurrencyCode { get; private set; }

        public static Builder NewBuilder() => new Builder();

        public class Builder
        {
            readonly TransactionInfo transaction = new TransactionInfo();

            public Builder SetTotalPriceStatus(int value)
            {
                transaction.TotalPriceStatus = value;
                return this;
            }

            public Builder SetTotalPrice(string value)
            {
                transaction.TotalPrice = value;
                return this;
            }

            public Builder SetCurrencyCode(string value)
            {
                transaction.CurrencyCode = value;
                return this;
            }

            public TransactionInfo Build() => transaction;
        }
    }

    public class PaymentMethodTokenizationParameters
    {
        internal int PaymentMethodTokenizationType { get; private set; }
        internal Dictionary<string, string> Parameters { get; } = new Dictionary<string, string>();

        public static Builder NewBuilder() => new Builder();

        public class Builder
        {
            readonly PaymentMethodTokenizationParameters parameters = new PaymentMethodTokenizationParameters();

            public Builder SetPaymentMethodTokenizationType(int value)
            {
                parameters.PaymentMethodTokenizationType = value;
                return this;
            }

            public Builder AddParameter(string name, string value)
            {
                parameters.Parameters[name] = value;
                return this;
            }

            public PaymentMethodTokenizationParameters Build() => parameters;
        }
    }

    public class PaymentData
    {
        PaymentData()
        {
        }

        public PaymentMethodToken PaymentMethodToken { get; }

        public CardInfo CardInfo { get; }

        // A payment sheet here never ends paid, so no result intent carries payment data.
        public static PaymentData GetFromIntent(Intent data) => null;
    }

    public class PaymentMethodToken
    {
        public string Token { get; }
    }

    public class CardInfo
    {
        public string CardDescription { get; }

        public UserAddress BillingAddress { get; }
    }
}

namespace Android.Gms.Identity.Intents.Model
{
    public class UserAddress
    {
        public string Name { get; }
    }
}

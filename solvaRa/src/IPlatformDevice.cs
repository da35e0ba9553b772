using velmeTia;

namespace solvaRa
{
    // The phone's own services (Apple Pay, Google Pay), given by each platform's head through DependencyService.
    public interface IPlatformDevice
    {
        void getApplePayRequestPayment(storeInfo initStoreInfo, order initOrder, string initLoginID, int initTypeTransaction, string initPayeeName);

        void getAppleButtonShowUp(storeInfo initStoreInfo);

        void getGooglePayRequestPayment(double initPrice);

        void getGoogleButtonShowUp(storeInfo initStoreInfo);
    }
}

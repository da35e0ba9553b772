// Stands in for the card gateway that the store's web API charges a card through in real time
// (billing): every charge is declined unless a test's own call sets isApproveCharge.
namespace storeApi
{
    public static class cardChargeGateway
    {
        public static bool isApproveCharge = false;

        // The error message of the charge, "" when it is approved.
        public static string charge(string initAccount, double initAmount)
        {
            if (isApproveCharge)
            {
                return "";
            }
            return "Declined: the card was not charged " + initAmount.ToString("0.00") + ".";
        }
    }
}

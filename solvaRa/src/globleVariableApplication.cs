namespace solvaRa
{
    // Codes the app shares with the store's web API and the phone's Google Pay.
    public static class globleVariableApplication
    {
        // Google Pay's status for a merchant account it does not accept.
        public enum errorCode
        {
            ERROR_CODE_MERCHANT_ACCOUNT_ERROR = 405
        }

        // How payWebOrderWs is told the order is paid: 1 the card, 2 Google Pay, 3 Apple Pay.
        public enum transactionType
        {
            PayWithGooglePay = 2
        }
    }

    // What saveWebOrderWs is asked to do with the order it is sent.
    public enum typeSaveWebOrder
    {
        pass2_redeemReward = 2
    }
}

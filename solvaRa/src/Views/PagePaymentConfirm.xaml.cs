/*
 * Lets a signed-in customer pay the shared globalVariable.currentOrder by card, cash, eGiftCard,
 * Google Pay or Apple Pay, and shows the outcome. OnAppearing sends away expired or empty orders,
 * loads the default address, payment method and payment-type picker, and subscribes to the
 * platform's wallet messages. Each pay path checks inputs with isValidForPayment, disables
 * controls with setLockForPayment, rebuilds vCustomerInfo with getFromScreen, then hands off to
 * payOrder or takeActionAfterPay. Those show a 90-second waiting panel that polls the server and
 * record an outcome code in localWaitingPaymentResult. displayPaymentResult and
 * cancelWaitingPaymentResult read that code to decide what the user sees and where they go next.
 */
using System;
using System.Collections.Generic;
using System.Linq;

using Xamarin.Forms;
using Xamarin.Forms.Xaml;
using Xamarin.Forms.PlatformConfiguration;
using Xamarin.Forms.PlatformConfiguration.iOSSpecific;
using Page = Xamarin.Forms.Page;

using Plugin.FirebasePushNotification;

using velmeTia;
using System.Threading.Tasks;

namespace solvaRa.Views
{
    [XamlCompilation(XamlCompilationOptions.Compile)]
    public partial class PagePaymentConfirm : ContentPage
    {
        /// <summary>
        /// Display data for the go-back button; filled in initialSystemControl and handed to
        /// imgBtnGoBack.setData.
        /// </summary>
        public itemDisplay localGoBackImgButton = new itemDisplay();
        /// <summary>
        /// Maps a payment-type key to its picker label, filled once by loadPaymentType. The
        /// selected label is turned back into a key by a value lookup, so labels must be distinct.
        /// Dictionary.Add throws if the same key is added twice.
        /// </summary>
        private Dictionary<string, string> listPaymentType = new Dictionary<string, string>();
        /// <summary>
        /// Default delivery address fetched in the background by initialSystemControl; an empty vID
        /// counts as "no address" in isValidForPayment for delivery orders.
        /// </summary>
        deliveryAddress localDeliveryAddress = new deliveryAddress();
        /// <summary>
        /// Default saved card; its account, expiry, zip and profile IDs feed the credit-card branch
        /// of getFromScreen, and an empty vID fails the card check in isValidForPayment.
        /// </summary>
        paymentMethod localPaymentMethod = new paymentMethod();
        /// <summary>
        /// Seconds elapsed on the waiting panel, incremented once per timer tick;
        /// cancelWaitingPaymentResult sets it to 999999 so any pending tick takes the expiry
        /// branch.
        /// </summary>
        long localSecond;
        /// <summary>
        /// When true, the next timer tick returns false, which ends the Device.StartTimer loop.
        /// </summary>
        bool localStopTime;
        /// <summary>
        /// Captured at initialisation so status polling still targets this order after currentOrder
        /// is replaced by a new, empty order on success.
        /// </summary>
        string localOrderID = "";
        string localWebOrderTimeZone = "";

        /// <summary>
        /// Text accumulated in lblPaymentResult; cleared at the start of each attempt, and each
        /// displayPaymentResult call appends one line to it.
        /// </summary>
        string tempReturnMsg = "";
        /// <summary>
        /// Outcome code for the current attempt: 0 waiting, 1 paid, 2 failed and the order is
        /// discarded, 3 failed with reward points cancelled, 4 partial payment leaves a balance, 5
        /// other failure, 6 failure shown with a close button. It is set before
        /// displayPaymentResult is called and is read again by cancelWaitingPaymentResult.
        /// </summary>
        int localWaitingPaymentResult = 0;
        /// <summary>
        /// Counts applePayRequestConfirm messages since the last Apple Pay tap; only the first one
        /// is acted on.
        /// </summary>
        int intApplePayCount = 0;

        /// <summary>
        /// setPageSetting runs before InitializeComponent, and the handlers are wired here once.
        /// Data loading waits until OnAppearing.
        /// </summary>
        public PagePaymentConfirm()
        {
            globalVariable.setPageSetting(this);
            InitializeComponent();
            On<iOS>().SetUseSafeArea(true);

            imgBtnGoBack.itemClick += ImgBtnGoBack_itemClick;
            btnPayConfirm.Clicked += BtnPayConfirm_Clicked;
            cboPaymethod.SelectedIndexChanged += CboPaymethod_SelectedIndexChanged;
            btnPaymentMethod.Clicked += BtnPaymentMethod_Clicked;
            btnGooglePay.Clicked += BtnGooglePay_Clicked;
            btnApplePay.Clicked += BtnApplePay_Clicked;
            btnEGiftCard.Clicked += BtnEGiftCard_Clicked;
            btnCancelWaitingPayment.Clicked += BtnCancelWaitingPayment_Clicked;
        }

        /// <summary>
        /// Closes the waiting panel; what happens next depends on the stored outcome code.
        /// </summary>
        private async void BtnCancelWaitingPayment_Clicked(object sender, EventArgs e)
        {
            await cancelWaitingPaymentResult();
        }

        private async void BtnEGiftCard_Clicked(object sender, EventArgs e)
        {
            await payByEGiftCardButton();
        }

        private async Task payByEGiftCardButtonOld()
        {
            this.btnEGiftCard.IsEnabled = false;
            Page tempPage = new PagePaymentGiftCardList();
            tempPage.BindingContext = "selectPayment";
            tempPage.Disappearing += async (sender2, e2) =>
            {
                if(tempPage.BindingContext != null)
                {
                    string tempS = "";
                    giftCard tempGiftcard = tempPage.BindingContext as giftCard;
                    tempS = "eGiftCard#:" + takeOrderFunction.getHideCreditCard(tempGiftcard.vID) + Environment.NewLine
                            + "Balance:" + posCommonApi.FormatCurrency(tempGiftcard.vBalance);
                    if(tempGiftcard.vBalance >= globalVariable.currentOrder.vTotal)
                    {
                        tempS += Environment.NewLine + "Are you sure want this eGiftCard?";
                    }
                    else
                    {
                        tempS += Environment.NewLine + "The balance is not enough for this order" + Environment.NewLine
                              + "Are you still want to partial pay?";
                    }
                    if (await DisplayAlert("eGifCard",tempS,"Yes","No"))
                    {
                        await confirmOrderPay("eGiftCard",tempGiftcard.vID);
                    }
                }
                this.btnEGiftCard.IsEnabled = true;
            };
            await Navigation.PushModalAsync(tempPage);
        }
        /// <summary>
        /// Opens the gift-card list modally, passing "selectPayment" as its BindingContext. When
        /// that page closes, its BindingContext is read back as the chosen giftCard, or null if
        /// nothing was chosen. The handler is attached before PushModalAsync so it is in place when
        /// the page disappears. The button stays disabled until the handler re-enables it.
        /// </summary>
        private async Task payByEGiftCardButton()
        {
            this.btnEGiftCard.IsEnabled = false;
            Page tempPage = new PagePaymentGiftCardList();
            tempPage.BindingContext = "selectPayment";
            tempPage.Disappearing += async (sender2, e2) =>
            {
                if (tempPage.BindingContext != null)
                {
                    string tempS = "";
                    giftCard tempGiftCard = tempPage.BindingContext as giftCard;
                    // A card already in the partial-payment list cannot be used again for the same
                    // order.
                    if(globalVariable.currentOrder.isExistEGiftcardInPartialPayment(tempGiftCard.vID))
                    {
                        await DisplayAlert("eGifCard",
                                            "This EGiftCard was added in payment already." + Environment.NewLine +
                                            "Please use another one EGiftcard",
                                            "Ok");
                    }
                    else
                    {
                        tempS = "eGiftCard#:" + takeOrderFunction.getHideCreditCard(tempGiftCard.vID) + Environment.NewLine
                                + "Balance:" + posCommonApi.FormatCurrency(tempGiftCard.vBalance);
                        // Recomputes the partial total first, so the remaining-due comparison
                        // below uses current amounts.
                        globalVariable.currentOrder.calculatePartialAmountTotal();
                        // Compares the balance with what is still owed, rounded to 2 places.
                        // Example: total 30.00 and partial payments 10.00 leave 20.00 due. A 25.00
                        // balance goes to the full-payment confirmation; a 15.00 balance goes to
                        // the partial branch.
                        if (tempGiftCard.vBalance >= posCommonApi.myMathRound(globalVariable.currentOrder.vTotal - globalVariable.currentOrder.getTotalPartialPaymentAmount(), 2))
                        {
                            tempS += Environment.NewLine + "Are you sure want this eGiftCard?";
                            if (await DisplayAlert("eGifCard", tempS, "Yes", "No"))
                            {
                                await confirmOrderPay("eGiftCard", tempGiftCard.vID);
                            }
                        }
                        else
                        {
                            // Adds the card's whole balance as a local partial payment; nothing is
                            // sent to the server here, so the order is only paid once a later
                            // payOrder succeeds.
                            partialPayment tempPartial = takeOrderFunction.buildPartialPayment(globalVariable.currentOrder.vOrderID,
                                                                                              globalVariable.currentOrder.vInvoiceNo,
                                                                                              "eGiftCard",
                                                                                              tempGiftCard.vID,
                                                                                              tempGiftCard.vBalance);
                            globalVariable.currentOrder.vListPartialPayement.Add(tempPartial);
                            globalVariable.currentOrder.calculatePartialAmountTotal();
                            // Refreshes the title so it shows the reduced amount still due.
                            displayTotal();
                            tempS += Environment.NewLine + "The balance is not enough for this order" + Environment.NewLine
                                  + "you still need to pay remaind balance:" + posCommonApi.FormatCurrency(globalVariable.currentOrder.vTotal - globalVariable.currentOrder.getTotalPartialPaymentAmount());
                            await DisplayAlert("eGifCard", tempS,"Ok");
                        }
                    }
                }
                // Runs on every outcome, including when no card was chosen, so the button never
                // stays disabled.
                this.btnEGiftCard.IsEnabled = true;
            };
            await Navigation.PushModalAsync(tempPage);
        }

        /// <summary>
        /// Starts an Apple Pay request. The card check is skipped because the wallet supplies the
        /// card, and the result arrives later through the applePayRequestConfirm subscription set
        /// up in OnAppearing.
        /// </summary>
        private async void BtnApplePay_Clicked(object sender, EventArgs e)
        {
            if (!await isValidForPayment(true)) { return; }
            // Reset so the first confirmation message after this tap passes the check in the
            // subscriber.
            intApplePayCount = 0;
            try
            {
                tempReturnMsg = "";
                localWaitingPaymentResult = 0;
                setLockForPayment(true,0);
                // takeActionAfterPay branches on this field, so it starts at 0 for each attempt
                // instead of keeping an earlier attempt's code.
                globalVariable.currentOrder.vHostResponseCodeWebOrder = 0;
                // Built from the picker's type, then the card type is set to OtherCreditCard,
                // since the wallet rather than the picker decides the card.
                globalVariable.currentOrder.vCustomerInfo = getFromScreen(defineVariable.restaurant, getSelectPaymentType());
                globalVariable.currentOrder.vCustomerInfo.vCustomerID = globalVariable.currentOrder.vOrderID;
                globalVariable.currentOrder.vCustomerInfo.setPaymentCardType("OtherCreditCard");
                globalVariable.posPlatform.getApplePayRequestPayment(defineVariable.restaurant, globalVariable.currentOrder, globalVariable.globleLoginUserInfo.vLoginID, 3, defineVariable.restaurant.vTitle);
            }
            catch(Exception ex)
            {
                globalVariable.displayError(ex, defineVariable.errorType.application, true, "Apple Pay Error");
            }
            finally
            {
                // Re-enables controls as soon as the platform call returns or throws; completion
                // of the payment itself is handled by the message subscriber.
                setLockForPayment(false,0);
            }
        }

        /// <summary>
        /// Starts a Google Pay request for the amount still due; the token comes back through the
        /// googlePayRequestConfirm message.
        /// </summary>
        private async void BtnGooglePay_Clicked(object sender, EventArgs e)
        {
            if (!await isValidForPayment(true)) { return; }
            try
            {
                tempReturnMsg = "";
                localWaitingPaymentResult = 0;
                setLockForPayment(true,0);
                globalVariable.currentOrder.vHostResponseCodeWebOrder = 0;
                globalVariable.currentOrder.vCustomerInfo = getFromScreen(defineVariable.restaurant, getSelectPaymentType());
                globalVariable.currentOrder.vCustomerInfo.vCustomerID = globalVariable.currentOrder.vOrderID;
                globalVariable.currentOrder.vCustomerInfo.setPaymentCardType("OtherCreditCard");
                // Charges only the remainder. Example: a total of 42.50 with 10.00 already covered
                // by partial payments requests 32.50.
                globalVariable.posPlatform.getGooglePayRequestPayment(globalVariable.currentOrder.vTotal- globalVariable.currentOrder.getTotalPartialPaymentAmount());
            }
            catch (Exception ex)
            {
                globalVariable.displayError(ex, defineVariable.errorType.application, true, "Google Pay Error");
            }
            finally
            {
                setLockForPayment(false,0);
            }
        }

        /// <summary>
        /// Runs three checks in order; the first to fail shows an alert and returns false. Delivery
        /// orders need a saved address. Credit-card types need a saved card unless
        /// initIsSkipCreditCardCheck is set. The order's chosen time must pass
        /// isValidWebOrderSelectTime, which writes its reason into the returnData message.
        /// </summary>
        private async Task<bool> isValidForPayment(bool initIsSkipCreditCardCheck = false)
        {
            if(localDeliveryAddress.vID == "" && globalVariable.currentOrder.vOrderType == "Delivery")
            {
                await DisplayAlert("Require","Delivery Address","Ok");
                return false;
            }
            if(!initIsSkipCreditCardCheck && localPaymentMethod.vID == "" && takeOrderFunction.isCreditCard(getSelectPaymentType()))
            {
                await DisplayAlert("Require", "Credit Card Infomaton", "Ok");
                return false;
            }
            returnData tempReturnData = new returnData();
            if (!await globalVariable.isValidWebOrderSelectTime(defineVariable.restaurant, globalVariable.currentOrder.vAutoSendTime, tempReturnData))
            {
                await DisplayAlert("Invalided", tempReturnData.vMsg, "Ok");
                return false;
            }
            return true;
        }

        /// <summary>
        /// Submits with the picker's payment type, but only while sLGooglePayMethod is hidden. On
        /// success the controls stay locked and the waiting panel's button drives the next step; on
        /// failure they are unlocked for another try.
        /// </summary>
        private async void BtnPayConfirm_Clicked(object sender, EventArgs e)
        {
            if(!sLGooglePayMethod.IsVisible)
            {
                bool tempSkipCreditCard = false;
                // A zero total needs no card, so the saved-card check is skipped.
                if (globalVariable.currentOrder.vTotal == 0)
                {
                    tempSkipCreditCard = true;
                }
                if (!await isValidForPayment(tempSkipCreditCard)) { return; }
                setLockForPayment(true,0);
                globalVariable.currentOrder.vHostResponseCodeWebOrder = 0;
                globalVariable.currentOrder.vCustomerInfo = getFromScreen(defineVariable.restaurant, getSelectPaymentType());
                globalVariable.currentOrder.vCustomerInfo.vCustomerID = globalVariable.currentOrder.vOrderID;
                // This local is what reaches payOrder as initMsg; the field of the same name is
                // cleared separately inside payOrder.
                string tempReturnMsg = "";
                if (!takeOrderFunction.isCreditCard(getSelectPaymentType()))
                {
                    tempReturnMsg = "";
                }
                else
                {
                    if (defineVariable.restaurant.vIsRealTimeWebOrderPayment)
                    {
                        // The charge line is prepared only for real-time card payment. It combines
                        // the result of mySecurity.Decrypt on the saved card type with the masked
                        // account shown on btnPaymentMethod.
                        tempReturnMsg = "Your " + defineVariable.mySecurity.Decrypt(localPaymentMethod.vCardType) + btnPaymentMethod.Text + Environment.NewLine + " was  succesfully charged." + Environment.NewLine;
                    }
                }
                if (!await payOrder(globalVariable.globleLoginUserInfo.vLoginID, 1, globalVariable.currentOrder, tempReturnMsg))
                {
                    setLockForPayment(false,0);
                }
            }
        }

        /// <summary>
        /// Same flow as the confirm button, but for an explicit payment type (used for eGiftCard).
        /// It records initPaymentTypeID on the order and returns true only when payOrder reports a
        /// finished payment.
        /// </summary>
        private async Task<bool> confirmOrderPay(string initPaymentType,string initPaymentTypeID = "")
        {
            bool tempSkipCreditCard = false;
            bool tempIsConfirmPay = false;
            // Gift cards and zero totals do not need a saved credit card.
            if (globalVariable.currentOrder.vTotal == 0 || initPaymentType == "eGiftCard")
            {
                tempSkipCreditCard = true;
            }
            if (!await isValidForPayment(tempSkipCreditCard)) { return false; }
            setLockForPayment(true,0);
            globalVariable.currentOrder.vCustomerInfo = getFromScreen(defineVariable.restaurant, initPaymentType);
            globalVariable.currentOrder.vCustomerInfo.vCustomerID = globalVariable.currentOrder.vOrderID;
            globalVariable.currentOrder.vPaymentTypeID = initPaymentTypeID;
            string tempReturnMsg = "";
            if(initPaymentType == "eGiftCard")
            {
                // The gift-card number appears only in masked form, via getHideCreditCard.
                tempReturnMsg = "Your eGiftCard#:" + takeOrderFunction.getHideCreditCard(initPaymentTypeID) + Environment.NewLine + " was  succesfully charged." + Environment.NewLine;
            }
            else if (!takeOrderFunction.isCreditCard(initPaymentType))
            {
                tempReturnMsg = "";
            }
            else
            {
                if (defineVariable.restaurant.vIsRealTimeWebOrderPayment)
                {
                    tempReturnMsg = "Your " + defineVariable.mySecurity.Decrypt(localPaymentMethod.vCardType) + btnPaymentMethod.Text + Environment.NewLine + " was  succesfully charged." + Environment.NewLine;
                }
            }
            if (await payOrder(globalVariable.globleLoginUserInfo.vLoginID, 1, globalVariable.currentOrder, tempReturnMsg))
            {
                tempIsConfirmPay = true;
            }
            else
            {
                setLockForPayment(false,0);
            }
            return tempIsConfirmPay;
        }

        /// <summary>
        /// Shows the waiting panel, starts its timer, then submits through posWcf.payWebOrder.
        /// Success requires a non-empty vOrderID and an empty vErrorMsg. With a balance still open,
        /// the order is kept and false is returned; when fully paid, the order is cleared and true
        /// is returned. Failures map vHostResponseCodeWebOrder to outcome codes.
        /// </summary>
        private async Task<bool> payOrder(string initLoginID, int initTypeTransaction, order initOrder, string initMsg = "")
        {
            localWaitingPaymentResult = 0;
            loadingProgressing.IsRunning = true;
            await startWaitingPaymentResult();
            // Cleared after the panel starts, so the result text holds only this attempt's
            // messages.
            tempReturnMsg = "";
            bool tempStatus = false;
            order tempOrder = await globalVariable.posWcf.payWebOrder(initLoginID, initTypeTransaction, initOrder);
            if ((tempOrder.vOrderID != "") && (tempOrder.vErrorMsg == ""))
            {
                // Partial payments that don't yet cover the total leave the order open. Example:
                // total 50.00 and partials 30.00 give code 4 and "remaind balance" 20.00; the
                // server's returned order replaces the local one.
                if(tempOrder.isUsePartialPayment() && tempOrder.vTotal != posCommonApi.myMathRound(tempOrder.getTotalPartialPaymentAmount(), 2))
                {
                    globalVariable.currentOrder = tempOrder;
                    displayTotal();
                    tempStatus = false;
                    localWaitingPaymentResult = 4;
                    displayPaymentResult("Please continue to pay remaind balance:" + posCommonApi.FormatCurrency(globalVariable.currentOrder.vTotal - globalVariable.currentOrder.getTotalPartialPaymentAmount()));
                }
                else
                {
                    this.BindingContext = true;
                    // The shared order is emptied; later status polling uses localOrderID captured
                    // at initialisation.
                    globalVariable.currentOrder = new order();
                    globalVariable.globleIsFinishSubmitOrder = true;
                    string tempMsg = "The order was submited."
                                     + Environment.NewLine + "Web order#:" + tempOrder.vWebOrderInvoiceNo.ToString()
                                     + Environment.NewLine + "Total Paid:" + posCommonApi.FormatCurrency(tempOrder.vTotal);
                    if (tempOrder.isUsePartialPayment())
                    {
                        // Adds one line per partial payment and skips empty strings.
                        List<string> tempPaymentMsg = tempOrder.getPartialPaymentInfoInList();
                        tempMsg += Environment.NewLine;
                        foreach (string iMsg in tempPaymentMsg)
                        {
                            if (iMsg != "")
                            {
                                tempMsg = tempMsg + Environment.NewLine + iMsg;
                            }
                        }
                    }
                    tempMsg += Environment.NewLine + Environment.NewLine + "You can check order status in order history."
                                + Environment.NewLine + "Thank You.";

                    // The caller's charge line is prefixed only for single-payment orders; partial
                    // orders already list each payment above.
                    if ((initMsg != "") && (!tempOrder.isUsePartialPayment()))
                    {
                        tempMsg = initMsg + Environment.NewLine + tempMsg;
                    }
                    tempStatus = true;
                    localWaitingPaymentResult = 1;
                    displayPaymentResult(tempMsg);
                }
            }
            else
            {
                tempStatus = false;
                // Host code 1 discards the order (outcome 2), so closing the panel returns to the
                // root page.
                if (tempOrder.vHostResponseCodeWebOrder == 1)
                {
                    globalVariable.currentOrder = new order();
                    localWaitingPaymentResult = 2;
                    displayPaymentResult(tempOrder.vErrorMsg);
                }
                else if(tempOrder.vHostResponseCodeWebOrder == 2)
                {
                    localWaitingPaymentResult = 3;
                    displayPaymentResult(tempOrder.vErrorMsg 
                                        + Environment.NewLine + "Cancel Redeem Points for this order");
                    globalVariable.currentOrder.cancelReedemPointsForReward();
                    displayTotal();
                }
                else if (tempOrder.vHostResponseCodeWebOrder == 3)
                {
                    localWaitingPaymentResult = 6;
                    displayPaymentResult(tempOrder.vErrorMsg);
                }
                else
                {
                    // Outcome 5 hides the result label and leaves the timer running, so the
                    // countdown continues and the close button appears only at expiry.
                    localWaitingPaymentResult = 5;
                    displayPaymentResult(tempOrder.vErrorMsg);
                }
            }
            return tempStatus;
        }
        /// <summary>
        /// Handles the Apple Pay result passed by the platform as a status string and a message. It
        /// uses the same outcome codes as payOrder, but the failure branch reads
        /// vHostResponseCodeWebOrder from currentOrder, which BtnApplePay_Clicked resets to 0
        /// before each request.
        /// </summary>
        private async Task<bool> takeActionAfterPay(string initStatus,string initMsg)
        {
            loadingProgressing.IsRunning = true;
            await startWaitingPaymentResult();
            bool tempStatus = false;
            string tempMsg = initMsg;
            // Only the exact string "Success" counts as paid; any other status goes to the failure
            // branches.
            if (initStatus == "Success")
            {
                this.BindingContext = true;
                globalVariable.currentOrder = new order();
                globalVariable.globleIsFinishSubmitOrder = true;
                tempStatus = true;
                localWaitingPaymentResult = 1;
                displayPaymentResult(tempMsg);
            }
            else
            {
                tempStatus = false;
                if (globalVariable.currentOrder.vHostResponseCodeWebOrder == 1)
                {
                    globalVariable.currentOrder = new order();
                    localWaitingPaymentResult = 2;
                    displayPaymentResult(tempMsg);
                }
                else if (globalVariable.currentOrder.vHostResponseCodeWebOrder == 2)
                {
                    localWaitingPaymentResult = 3;
                    displayPaymentResult(tempMsg
                                        + Environment.NewLine + "Cancel Redeem Points for this order");
                    globalVariable.currentOrder.cancelReedemPointsForReward();
                    displayTotal();
                }
                else if (globalVariable.currentOrder.vHostResponseCodeWebOrder == 3)
                {
                    localWaitingPaymentResult = 6;
                    displayPaymentResult(tempMsg);
                }
                else
                {
                    // A wallet-not-set-up message uses outcome 6 rather than 5, so the text stays
                    // visible and the timer stops instead of counting down.
                    if (initMsg.Contains("The apple pay's wallet may not setup yet"))
                    {
                        localWaitingPaymentResult = 6;
                    }
                    else
                    {
                        localWaitingPaymentResult = 5;
                    }
                    displayPaymentResult(tempMsg);
                }
            }
            return tempStatus;
        }
        /// <summary>
        /// Opens the payment-method page. On return, it fetches the default method again from the
        /// server instead of reading a selection from that page, then shows the masked account.
        /// </summary>
        private async void BtnPaymentMethod_Clicked(object sender, EventArgs e)
        {
            Page tempPage = new PagePaymentMethods();
            this.btnPaymentMethod.IsEnabled = false;
            tempPage.Disappearing += async (sender2, e2) =>
            {
                this.localPaymentMethod = await globalVariable.posWcf.getDefaultPaymentMethod(globalVariable.globleLoginUserInfo.vLoginID);
                this.btnPaymentMethod.Text = this.localPaymentMethod.vMaskAccount;
                this.btnPaymentMethod.IsEnabled = true;
            };
            await Navigation.PushModalAsync(tempPage);
        }
        /// <summary>
        /// Resolves the chosen label back to its key. The saved-card section is shown only for
        /// credit-card types, and the cash-coupon rule is re-applied for the new type.
        /// </summary>
        private void CboPaymethod_SelectedIndexChanged(object sender, EventArgs e)
        {
            if(cboPaymethod.SelectedItem != null)
            {
                // If no label matches, FirstOrDefault yields a default pair whose Key is null.
                string tempPaymentID = this.listPaymentType.FirstOrDefault(x => x.Value == cboPaymethod.SelectedItem.ToString()).Key;
                if (takeOrderFunction.isCreditCard(tempPaymentID))
                {
                    sLPaymentMethod.IsVisible = true;
                }
                else
                {
                    sLPaymentMethod.IsVisible = false;
                }
                setCashDiscountCoupon(tempPaymentID);
            }
        }
        /// <summary>
        /// Requires cboPaymethod.SelectedItem to be non-null, because ToString is called on it.
        /// </summary>
        string getSelectPaymentType()
        {
            return this.listPaymentType.FirstOrDefault(x => x.Value == cboPaymethod.SelectedItem.ToString()).Key;
        }

        /// <summary>
        /// Disabled first so a second tap cannot start a second pop while the first is running.
        /// </summary>
        private void ImgBtnGoBack_itemClick(object sender, EventArgs e)
        {
            this.imgBtnGoBack.IsEnabled = false;
            Navigation.PopAsync();
        }

        /// <summary>
        /// Shows the amount still due. Example: a total of 40.00 with 15.00 in partial payments
        /// displays "Payment" followed by 25.00 in currency format.
        /// </summary>
        void displayTotal()
        {
            this.lblTitle.Text = "Payment " + posCommonApi.FormatCurrency(globalVariable.currentOrder.vTotal - globalVariable.currentOrder.getTotalPartialPaymentAmount());
        }

        /// <summary>
        /// Captures the order ID and time zone used by polling, sets up the go-back button and
        /// shows the address section only for delivery orders. The default address and card load on
        /// a background task, so they may still be empty while loadPaymentType fills the picker.
        /// </summary>
        void initialSystemControl()
        {
            try
            {
                localOrderID = globalVariable.currentOrder.vOrderID;
                localWebOrderTimeZone = globalVariable.currentOrder.getWebOrderTimeZone();
                displayTotal();

                localGoBackImgButton.vText = "Go Back";
                localGoBackImgButton.vIsShowText = defineVariable.restaurant.vClientMobileSystemButtonIsShowText;
                localGoBackImgButton.vUrlImage = "goBack.png";
                imgBtnGoBack.setData(localGoBackImgButton);

                if(globalVariable.currentOrder.vOrderType == "Delivery")
                {
                    sLDeliveryAddress.IsVisible = true;
                }
                else
                {
                    sLDeliveryAddress.IsVisible = false;
                }

                Task.Run(async () =>
                {
                    this.localDeliveryAddress = await globalVariable.posWcf.getDefaultDeliveryAddress(globalVariable.globleLoginUserInfo.vLoginID);
                    this.localPaymentMethod = await globalVariable.posWcf.getDefaultPaymentMethod(globalVariable.globleLoginUserInfo.vLoginID);
                    // Control text is updated on the main thread, because this continuation runs
                    // on the background task.
                    Device.BeginInvokeOnMainThread(() =>
                    {
                        btnDeliveryAddress.Text = localDeliveryAddress.ToString();
                        btnPaymentMethod.Text = localPaymentMethod.vMaskAccount;
                    });
                });
                loadPaymentType(defineVariable.restaurant);
            }
            catch (Exception)
            {

            }
        }
        /// <summary>
        /// Adds payment types in a fixed order (Cash, Amex, Discover, Visa, MasterCard,
        /// OtherCreditCard) according to the store flags. tempIndexSet ends as the index of the
        /// last item added. Example: with Cash, Visa and Other enabled, the indexes are 0, 1 and 2,
        /// and tempIndexNow becomes 2.
        /// </summary>
        void loadPaymentType(storeInfo initRst)
        {
            int tempIndexNow = -1;
            int tempIndexSet = -1;
            if (initRst.vWebOrderCash)
            {
                this.listPaymentType.Add("Cash","Cash");
                tempIndexSet++;
            }
            if(initRst.vWebOrderAmex)
            {
                this.listPaymentType.Add("Amex","Amex");
                tempIndexSet++;
            }
            if(initRst.vWebOrderDiscover)
            {
                this.listPaymentType.Add("Discover","Discover");
                tempIndexSet++;
            }
            if(initRst.vWebOrderVisa)
            {
                this.listPaymentType.Add("Visa","Visa");
                tempIndexSet++;
            }
            if(initRst.vWebOrderMaster)
            {
                this.listPaymentType.Add("MasterCard","Mastercard");
                tempIndexSet++;
            }
            // Other Credit Card is also added whenever real-time payment is on, even if its own
            // flag is off.
            if (initRst.vWebOrderOtherCreditCard || defineVariable.restaurant.vIsRealTimeWebOrderPayment)
            {
                this.listPaymentType.Add("OtherCreditCard", "Other Credit Card");
                tempIndexSet++;
                tempIndexNow = tempIndexSet;
            }
            // The index computed above is applied to the picker, so the picker items must appear
            // in the order they were added.
            foreach (KeyValuePair<string, string> myPair in listPaymentType)
            {
                cboPaymethod.Items.Add(myPair.Value);
            }
            try
            {
                // In real-time mode, Other Credit Card is preselected. The type row is shown only
                // when cash is also offered, since otherwise there is no choice to make. Setting
                // SelectedIndex raises SelectedIndexChanged, which applies the cash-coupon rule.
                if (defineVariable.restaurant.vIsRealTimeWebOrderPayment)
                {
                    if (tempIndexNow != -1)
                    {
                        cboPaymethod.SelectedIndex = tempIndexNow;
                        if (initRst.vWebOrderCash)
                        {
                            slPaymethodType.IsVisible = true;
                        }
                        else
                        {
                            slPaymethodType.IsVisible = false;
                        }
                    }
                    else
                    {
                        cboPaymethod.SelectedIndex = 0;
                    }
                }
                else
                {
                    cboPaymethod.SelectedIndex = 0;
                }
            }
            catch (Exception)
            {

            }
            // The eGiftCard section is only ever made visible here; it is not hidden when the flag
            // is off.
            if(defineVariable.restaurant.vIsUseEGiftCard)
            {
                sLEGiftCard.IsVisible = true;
            }

        }

        /// <summary>
        /// Hides the tab bar. Expired orders, judged by isOrderExpire against the current time and
        /// the hour limit, and orders without an ID both go back to the root page. Otherwise the
        /// page is initialised, the order is tagged with its platform, and the four wallet messages
        /// are subscribed; OnDisappearing removes them.
        /// </summary>
        protected override async void OnAppearing()
        {
            base.OnAppearing();
            Shell.SetTabBarIsVisible(this,false);
            if (takeOrderFunction.isOrderExpire(globalVariable.currentOrder, DateTime.Now, globalVariable.globleNHourOrderExpire))
            {
                await DisplayAlert("Expired", "The order was expired", "Ok");
                await Navigation.PopToRootAsync();
            }
            else
            {
                if (globalVariable.currentOrder.vOrderID == "")
                {
                    await Navigation.PopToRootAsync();
                }
                else
                {
                    initialSystemControl();
                    if (Device.RuntimePlatform== "iOS")
                    {
                        globalVariable.currentOrder.setOrderFromPlatform((int)defineVariable.typeOrderFromPlatform.apple);
                    }
                    else if (Device.RuntimePlatform == "Android")
                    {
                        globalVariable.currentOrder.setOrderFromPlatform((int)defineVariable.typeOrderFromPlatform.android);
                    }
                    
                    // The platform reports whether Google Pay can be offered; the section is shown
                    // or hidden to match.
                    MessagingCenter.Subscribe<App, bool>(this, "googlePayButtonAvaiable", (sender, arg) =>
                    {
                        sLGooglePay.IsVisible = arg;
                    });
                    // arg[0] is the payment token, arg[1] the card description and arg[2] an error
                    // code. With an empty token, arg[2] must exist; a non-empty code shows an
                    // alert, and both cases unlock the controls. With a token, it is stored on the
                    // vCustomerInfo built in BtnGooglePay_Clicked and the order is paid as a
                    // Google Pay transaction.
                    MessagingCenter.Subscribe<App, string[]>(this, "googlePayRequestConfirm", async (sender, arg) =>
                    {
                        string tempCardInfo = "";
                        if (arg[0] == "")
                        {
                            if (arg[2] != "")
                            {
                                string tempMsg = "";
                                // The merchant-account error code gets a readable label; any other
                                // code is shown as raw digits.
                                if(arg[2] == ((int)globleVariableApplication.errorCode.ERROR_CODE_MERCHANT_ACCOUNT_ERROR).ToString())
                                {
                                    tempMsg = "ERROR_CODE_MERCHANT_ACCOUNT_ERROR (405)";
                                }
                                else
                                {
                                    tempMsg = "ERROR CODE:" + arg[2];
                                }
                                await DisplayAlert("Error", tempMsg, "Cancel");
                            }
                            setLockForPayment(false,0);
                        }
                        else
                        {
                            try
                            {
                                string tempGooglePayResult = arg[0];
                                globalVariable.currentOrder.vCustomerInfo.setGooglePayPaymentToken(tempGooglePayResult);
                                tempCardInfo = arg[1];
                            }
                            catch (Exception)
                            {
                            }
                            string tempMsg = "Your " + tempCardInfo + Environment.NewLine + " with Google Pay was  succesfully charged." + Environment.NewLine;
                            if (!await payOrder(globalVariable.globleLoginUserInfo.vLoginID, (int)globleVariableApplication.transactionType.PayWithGooglePay, globalVariable.currentOrder, tempMsg))
                            {
                                setLockForPayment(false,0);
                            }
                        }
                    });

                    // Asks the platform whether to show Google Pay, only when the store supports
                    // it; the answer arrives through googlePayButtonAvaiable.
                    if (defineVariable.restaurant.vIsSupportGooglePayForApp)
                    {
                        globalVariable.posPlatform.getGoogleButtonShowUp(defineVariable.restaurant);
                    }

                    MessagingCenter.Subscribe<App, bool>(this, "applePayButtonAvaiable", (sender, arg) =>
                    {
                        sLApplePay.IsVisible = arg;
                    });

                    // Only the first message after a tap is processed (2 > 1 holds, 2 > 2 does
                    // not). A repeat delivery for the same tap only unlocks the controls.
                    MessagingCenter.Subscribe<App, string[]>(this, "applePayRequestConfirm", async (sender, arg) =>
                    {
                        intApplePayCount++;
                        if (2 > intApplePayCount)
                        {
                            await takeActionAfterPay(arg[0], arg[1]);
                        }
                        setLockForPayment(false,0);
                    });
                    // Asks the platform whether to show Apple Pay, only when the store supports
                    // it; the answer arrives through applePayButtonAvaiable.
                    if (defineVariable.restaurant.vIsSupportApplePayForApp)
                    {
                        globalVariable.posPlatform.getAppleButtonShowUp(defineVariable.restaurant);
                    }
                }
            }
        }
        /// <summary>
        /// Removes all four subscriptions. The type arguments match those used in Subscribe, which
        /// is what makes the unsubscribe hit the same entries.
        /// </summary>
        protected override void OnDisappearing()
        {
            base.OnDisappearing();
            MessagingCenter.Unsubscribe<App, bool>(this, "googlePayButtonAvaiable");
            MessagingCenter.Unsubscribe<App, string[]>(this, "googlePayRequestConfirm");
            MessagingCenter.Unsubscribe<App, bool>(this, "applePayButtonAvaiable");
            MessagingCenter.Unsubscribe<App, string[]>(this, "applePayRequestConfirm");
        }
        /// <summary>
        /// Builds a fresh customerInfo from the login's phone and the saved delivery address, and
        /// copies the first and last name onto currentOrder. vComment carries tagged fields: the
        /// credit-card branch adds account, expiry, card type, billing zip and profile IDs. The
        /// eGiftCard and other branches store only Remark1 and cardType and blank the profile IDs.
        /// </summary>
        customerInfo getFromScreen(storeInfo initStoreInfo, string initPaymentType)
        {
            customerInfo tempCustomerInfo = new customerInfo();
            tempCustomerInfo.vPhoneNo = posCommonApi.getPhoneFormat(globalVariable.globleLoginUserInfo.vPhoneNo);
            tempCustomerInfo.vPhoneNoExtension = globalVariable.globleLoginUserInfo.vPhoneNoExtension;
            tempCustomerInfo.vFirstName = localDeliveryAddress.vFirstName;
            tempCustomerInfo.vLastName = localDeliveryAddress.vLastName;
            tempCustomerInfo.vCompanyName = "";
            tempCustomerInfo.vStreetNumber = localDeliveryAddress.vStreetNumber;
            tempCustomerInfo.vStreetName = localDeliveryAddress.vStreetName;
            tempCustomerInfo.vAddress = localDeliveryAddress.vAddress;
            tempCustomerInfo.vCity = localDeliveryAddress.vCity;
            tempCustomerInfo.vState = localDeliveryAddress.vState;
            tempCustomerInfo.vZip = localDeliveryAddress.vZip;
            string tempPaymentType = initPaymentType;
            // Read from the existing customer info before callers replace it with this method's
            // result, so Remark1 carries over to the new info.
            string tempRemark1 = globalVariable.currentOrder.vCustomerInfo.getRemark1();
            globalVariable.currentOrder.vCustomerFName = tempCustomerInfo.vFirstName;
            globalVariable.currentOrder.vCustomerLName = tempCustomerInfo.vLastName;
            if (takeOrderFunction.isCreditCard(tempPaymentType))
            {
                tempCustomerInfo.vComment = "<Remark1>" + tempRemark1 + "</Remark1><cc>" + this.localPaymentMethod.vAccount + "</cc><ccExpDate>" + this.localPaymentMethod.vExpireDate + "</ccExpDate><kitchenRemark></kitchenRemark>";
                tempCustomerInfo.vComment += "<cardType>" + tempPaymentType + "</cardType>";

                tempCustomerInfo.vComment += "<billingZipCode>" + this.localPaymentMethod.vZipCode + "</billingZipCode>";
                tempCustomerInfo.setCCBillingName(this.localPaymentMethod.vCardName);
                tempCustomerInfo.setCCCardType(this.localPaymentMethod.vCardType);
                tempCustomerInfo.setCustomerProfileId(this.localPaymentMethod.getCustomerProfileId());
                tempCustomerInfo.setCustomerPaymentProfileId(this.localPaymentMethod.getCustomerPaymentProfileId());
                tempCustomerInfo.setCustomerShippingAddressId(this.localPaymentMethod.getCustomerShippingAddressId());
            }
            else if(tempPaymentType == "eGiftCard")
            {
                tempCustomerInfo.vComment = "<Remark1>" + tempRemark1 + "</Remark1>";
                tempCustomerInfo.vComment += "<cardType>" + tempPaymentType + "</cardType>";
                tempCustomerInfo.setCustomerProfileId("");
                tempCustomerInfo.setCustomerPaymentProfileId("");
                tempCustomerInfo.setCustomerShippingAddressId("");
            }
            else
            {
                tempCustomerInfo.vComment = "<Remark1>" + tempRemark1 + "</Remark1>";
                tempCustomerInfo.vComment += "<cardType>" + tempPaymentType + "</cardType>";
                tempCustomerInfo.setCustomerProfileId("");
                tempCustomerInfo.setCustomerPaymentProfileId("");
                tempCustomerInfo.setCustomerShippingAddressId("");
            }

            return tempCustomerInfo;
        }
        /// <summary>
        /// Enables or disables every payment control together; btnEGiftCard is not included.
        /// Locking also sets globleIsDisableBackButton, but unlocking leaves that flag alone; it is
        /// cleared on timer expiry or by cancelWaitingPaymentResult.
        /// </summary>
        void setLockForPayment(bool initIsLock,int initType)
        {
            if (!initIsLock)
            {
                btnPayConfirm.IsEnabled = true;
                btnGooglePay.IsEnabled = true;
                btnDeliveryAddress.IsEnabled = true;
                btnPaymentMethod.IsEnabled = true;
                cboPaymethod.IsEnabled = true;
                btnApplePay.IsEnabled = true;
                imgBtnGoBack.IsEnabled = true;
            }
            else
            {
                btnPayConfirm.IsEnabled = false;
                btnGooglePay.IsEnabled = false;
                btnDeliveryAddress.IsEnabled = false;
                btnPaymentMethod.IsEnabled = false;
                cboPaymethod.IsEnabled = false;
                globalVariable.globleIsDisableBackButton = true;
                btnApplePay.IsEnabled = false;
                imgBtnGoBack.IsEnabled = false;
            }
        }
        /// <summary>
        /// Acts only when cash coupons are enabled and the order's coupon is regular or
        /// cash-discount; other coupon types are left unchanged. Cash applies the store's cash
        /// coupon, and any other type clears the coupon back to regular. The order is then
        /// recalculated.
        /// </summary>
        void setCashDiscountCoupon(string initPaymentID)
        {
            if (defineVariable.restaurant.vIsUseCashCoupon)
            {
                int tempTypeCoupon = globalVariable.currentOrder.getCouponType();
                if (tempTypeCoupon == (int)defineVariable.typeCoupon.regularCoupon || tempTypeCoupon == (int)defineVariable.typeCoupon.CashDiscountCoupon)
                {
                    if (initPaymentID == "Cash")
                    {
                        if (defineVariable.restaurant.vStrCashCouponAmount.Contains("%"))
                        {
                            globalVariable.currentOrder.vCoupon = 0;
                            // Percent form: the value from getPercentageOff divided by 100,
                            // rounded to 2 places, so a value of 10 gives a rate of 0.10.
                            globalVariable.currentOrder.vCouponRate = posCommonApi.myMathRound(posCommonApi.Val(posCommonApi.getPercentageOff(defineVariable.restaurant.vStrCashCouponAmount)) / 100, 2);
                            globalVariable.currentOrder.vCouponID = "";
                            globalVariable.currentOrder.vIsCouponByPercent = true;
                        }
                        else
                        {
                            // Fixed form: the value divided by 100 and rounded, so "500" becomes a
                            // 5.00 coupon.
                            globalVariable.currentOrder.vCoupon = posCommonApi.myMathRound(posCommonApi.Val(defineVariable.restaurant.vStrCashCouponAmount) / 100, 2);
                            globalVariable.currentOrder.vCouponRate = 0;
                            globalVariable.currentOrder.vCouponID = "";
                            globalVariable.currentOrder.vIsCouponByPercent = false;
                        }
                        globalVariable.currentOrder.setCouponType((int)defineVariable.typeCoupon.CashDiscountCoupon);
                    }
                    else
                    {
                        globalVariable.currentOrder.vCoupon = 0;
                        globalVariable.currentOrder.vCouponRate = 0;
                        globalVariable.currentOrder.vCouponID = "";
                        globalVariable.currentOrder.vIsCouponByPercent = false;
                        globalVariable.currentOrder.setCouponType((int)defineVariable.typeCoupon.regularCoupon);
                    }
                    globalVariable.currentOrder.calculateOrder();
                    // Shows the full recalculated total; unlike displayTotal, partial payments are
                    // not subtracted here.
                    this.lblTitle.Text = "Payment " + posCommonApi.FormatCurrency(globalVariable.currentOrder.vTotal);
                    this.lblCboPaymethod.Text = "Pay in cash and get " + defineVariable.restaurant.vStrCashCouponAmount + " " + takeOrderFunction.getTypeCouponName("", (int)defineVariable.typeCoupon.CashDiscountCoupon);
                    this.lblCboPaymethod.IsVisible = true;
                }
            }
        }

        /// <summary>
        /// Resets counters and the outcome code, swaps the confirm grid for the waiting panel and
        /// starts a one-second timer. The timer keeps running while OnTimerTickForProcessingPayment
        /// returns true.
        /// </summary>
        async Task startWaitingPaymentResult()
        {
            globalVariable.globleIsDisableBackButton = true;
            localWaitingPaymentResult = 0;
            localSecond = 0;
            gridConfirmPayment.IsVisible = false;
            sLWaitingPayment.IsVisible = true;
            btnCancelWaitingPayment.IsVisible = false;
            localStopTime = false;

            lblCountDown.Text = "";
            lblPaymentResult.Text = "";
            lblCountDown.IsVisible = true;
            Device.StartTimer(TimeSpan.FromSeconds(1), () =>
            {
                return OnTimerTickForProcessingPayment();
            });
        }
        /// <summary>
        /// Each tick counts one second up to a 90-second limit. At 90 it shows the result and close
        /// button, re-enables the back button and stops. Before that it updates the countdown and
        /// polls the server at 20, 40, 60, 80 and 88 seconds. A poll that returns a paid order
        /// records outcome 1, which stops the timer on the following tick.
        /// </summary>
        bool OnTimerTickForProcessingPayment()
        {
            int expireNSecond = 90;
            localSecond++;
            if (localSecond >= expireNSecond)
            {
                Device.BeginInvokeOnMainThread(() =>
                {
                    lblCountDown.IsVisible = false;
                    lblPaymentResult.IsVisible = true;
                    btnCancelWaitingPayment.IsVisible = true;
                    globalVariable.globleIsDisableBackButton = false;
                    
                });
                return false;
            }
            else
            {
                Device.BeginInvokeOnMainThread(async () =>
                {
                    // Example: after 20 ticks the label shows 70 seconds remaining, and that tick
                    // also polls.
                    lblCountDown.Text = "**Do Not Interrupt**" + Environment.NewLine + "Please Wait........." + Environment.NewLine + "Processing Payment: " + Environment.NewLine + (expireNSecond - localSecond) + " Second(s)";
                    if (localSecond % 20 == 0 || localSecond == 88)
                    {
                        // Polls with the ID and time zone captured at initialisation, so it still
                        // works after currentOrder has been replaced.
                        order tempOrder = await globalVariable.posWcf.getWebOrderPaymentStatus(localOrderID, globalVariable.globleLoginUserInfo.vLoginID, localWebOrderTimeZone);
                        if (tempOrder != null)
                        {
                            if ((tempOrder.vOrderID != "") && (tempOrder.vErrorMsg == ""))
                            {
                                localWaitingPaymentResult = 1;
                                displayPaymentResult(getOrderPaidMessage(tempOrder));
                            }
                        }
                    }
                });
            }
            // Returning false ends Device.StartTimer; localStopTime is set by displayPaymentResult
            // or cancelWaitingPaymentResult.
            return !localStopTime;
        }

        /// <summary>
        /// Appends the message and stops the spinner. Outcomes 1, 2, 3, 4 and 6 show the text, stop
        /// the timer and show the close button. Outcomes 5 and 0 hide the text and leave the
        /// countdown running.
        /// </summary>
        void displayPaymentResult(string initMsg)
        {
            tempReturnMsg = tempReturnMsg + Environment.NewLine + initMsg;
            lblPaymentResult.Text = tempReturnMsg;
            loadingProgressing.IsRunning = false;
            if (localWaitingPaymentResult == 1)
            {
                lblPaymentResult.IsVisible = true;
                localStopTime = true;
                lblCountDown.IsVisible = false;
                btnCancelWaitingPayment.IsVisible = true;
            }
            else if (localWaitingPaymentResult == 2)
            {
                lblPaymentResult.IsVisible = true;
                localStopTime = true;
                lblCountDown.IsVisible = false;
                btnCancelWaitingPayment.IsVisible = true;
            }
            else if (localWaitingPaymentResult == 3)
            {
                lblPaymentResult.IsVisible = true;
                localStopTime = true;
                lblCountDown.IsVisible = false;
                btnCancelWaitingPayment.IsVisible = true;
            }
            else if (localWaitingPaymentResult == 4)
            {
                lblPaymentResult.IsVisible = true;
                localStopTime = true;
                lblCountDown.IsVisible = false;
                btnCancelWaitingPayment.IsVisible = true;
            }
            else if (localWaitingPaymentResult == 5)
            {
                lblPaymentResult.IsVisible = false;
            }
            else if (localWaitingPaymentResult == 6)
            {
                lblPaymentResult.IsVisible = true;
                localStopTime = true;
                lblCountDown.IsVisible = false;
                btnCancelWaitingPayment.IsVisible = true;
            }
            else
            {
                lblPaymentResult.IsVisible = false;
            }
        }

        /// <summary>
        /// Returns to the confirm grid and stops the timer. Outcome 1 goes to the root page.
        /// Outcome 2 also discards the order before doing so. Every other outcome unlocks the
        /// controls so the user can try again.
        /// </summary>
        async Task cancelWaitingPaymentResult()
        {
            globalVariable.globleIsDisableBackButton = false;
            // A huge count makes any tick already queued take the expiry branch and stop.
            localSecond = 999999;
            sLWaitingPayment.IsVisible = false;
            gridConfirmPayment.IsVisible = true;
            btnCancelWaitingPayment.IsVisible = true;
            localStopTime = true;
            if (localWaitingPaymentResult == 1)
            {
                await Navigation.PopToRootAsync();
            }
            else if(localWaitingPaymentResult == 2)
            {
                globalVariable.currentOrder = new order();
                await Navigation.PopToRootAsync();
            }
            else if(localWaitingPaymentResult == 3)
            {
                setLockForPayment(false, 0);
            }
            else if (localWaitingPaymentResult == 4)
            {
                setLockForPayment(false, 0);
            }
            else if (localWaitingPaymentResult == 5)
            {
                setLockForPayment(false, 0);
            }
            else if (localWaitingPaymentResult == 6)
            {
                setLockForPayment(false, 0);
            }
            else
            {
                setLockForPayment(false, 0);
            }
        }
        /// <summary>
        /// Builds the paid message for an order found by polling. A masked charge line is added
        /// only when a payment ID exists, and it is prefixed only for single-payment orders.
        /// Partial payments are listed line by line. The finish flag is also set as a side effect.
        /// </summary>
        string getOrderPaidMessage(order initOrder)
        {
            string tempMsg = "";
            if (initOrder.getWebOrderPaymentID() != "")
            {
                tempMsg = "Your " + (takeOrderFunction.getPaymentTypeName(initOrder.vPaymentType, globalVariable.maskLang)) + " " + takeOrderFunction.getHideCreditCard(initOrder.getWebOrderPaymentID()) + Environment.NewLine + " was  succesfully charged." + Environment.NewLine;
            }
            globalVariable.globleIsFinishSubmitOrder = true;

            string tempMsgForOrderInfo = "The order was submited."
                                            + Environment.NewLine + "Web order#:" + initOrder.vWebOrderInvoiceNo.ToString()
                                            + Environment.NewLine + "Total Paid:" + posCommonApi.FormatCurrency(initOrder.vTotal);
            if (initOrder.isUsePartialPayment())
            {
                List<string> tempPaymentMsg = initOrder.getPartialPaymentInfoInList();
                tempMsgForOrderInfo += Environment.NewLine;
                foreach(string iMsg in tempPaymentMsg)
                {
                    if(iMsg != "")
                    {
                        tempMsgForOrderInfo = tempMsgForOrderInfo + Environment.NewLine + iMsg;
                    }
                }
            }
            tempMsgForOrderInfo += Environment.NewLine + Environment.NewLine + "You can check order status in order history."
                                        + Environment.NewLine + "Thank You.";
            if (tempMsg != "" && !initOrder.isUsePartialPayment())
            {
                tempMsgForOrderInfo = tempMsg + Environment.NewLine + tempMsgForOrderInfo;
            }
            return tempMsgForOrderInfo;
        }
    }
}

/*
 * Drives the checkout payment screen for a web order, taking the order handed in through
 * BindingContext, letting the user pick a payment type and saved card, and submitting payment
 * through a server call or through Google Pay or Apple Pay. The confirm and wallet handlers lock
 * the screen, build customer info from the default delivery address and payment method, and either
 * submit directly with payOrder or start a platform wallet request. Wallet results come back
 * asynchronously as MessagingCenter messages subscribed in OnAppearing and removed in
 * OnDisappearing. A successful payment clears the local order, sets the global finished flag and
 * returns to the root page; a failure unlocks the controls.
 */
using Xamarin.Forms;

using System.Net.Http;
using Newtonsoft.Json;
using System;
using System.Threading.Tasks;
using Xamarin.Forms.Xaml;
using System.Collections.Generic;
using velmeTia;
using System.Linq;

namespace solvaRa.Views
{
    [XamlCompilation(XamlCompilationOptions.Compile)]
    public partial class PagePayment : ContentPage
    {
        /// <summary>
        /// Display settings for the go-back image button, filled in by initialSystemControl and
        /// passed to imgBtnGoBack.setData.
        /// </summary>
        public itemDisplay localGoBackImgButton = new itemDisplay();
        /// <summary>
        /// Maps an internal payment-type ID (key) to the text shown in the picker (value), e.g.
        /// "MasterCard" to "Mastercard"; lookups by the picker's selected text go from value back
        /// to key.
        /// </summary>
        Dictionary<string, string> listPaymentType = new Dictionary<string, string>();

        /// <summary>
        /// Default delivery address and payment method for the logged-in user, replaced by server
        /// fetches; until a fetch completes they hold the initial new instances.
        /// </summary>
        deliveryAddress localDeliveryAddress = new deliveryAddress();
        paymentMethod localPaymentMethod = new paymentMethod();

        /// <summary>
        /// The order being paid; replaced from BindingContext in OnAppearing and reset to a new
        /// order after a successful payment.
        /// </summary>
        order localOrder = new order();
        public PagePayment()
        {
            // Page settings are applied before InitializeComponent builds the XAML controls.
            globalVariable.setPageSetting(this);

            InitializeComponent();

            Xamarin.Forms.PlatformConfiguration.iOSSpecific.Page.SetUseSafeArea(On< Xamarin.Forms.PlatformConfiguration.iOS>(), true);


            imgBtnGoBack.itemClick += ImgBtnGoBack_itemClick;
            btnPayConfirm.Clicked += BtnPayConfirm_Clicked;
            cboPaymethod.SelectedIndexChanged += CboPaymethod_SelectedIndexChanged;

            btnPaymentMethod.Clicked += BtnPaymentMethod_Clicked;

            btnGooglePay.Clicked += BtnGooglePay_Clicked;
            btnApplePay.Clicked += BtnApplePay_Clicked;
           
        }

        /// <summary>
        /// Starts an Apple Pay request; the result arrives later through the
        /// "applePayRequestConfirm" message, whose handler unlocks the screen.
        /// </summary>
        private async void BtnApplePay_Clicked(object sender, EventArgs e)
        {
            // Passing true skips the card check, so isValidForPayment always returns true here.
            if ( await isValidForPayment(true)==false)
            {
                return;
            }
            try
            {
                // Controls stay locked until the confirm message arrives or the request throws.
                setLockForPayment(true, 0);
                localOrder.vCustomerInfo = getFromScreen(defineVariable.restaurant);
                // The customer ID is set to the order ID before the wallet request goes out.
                localOrder.vCustomerInfo.vCustomerID = localOrder.vOrderID;
                localOrder.vCustomerInfo.setPaymentCardType("OtherCreditCard");
                globalVariable.posPlatform.getApplePayRequestPayment(defineVariable.restaurant, localOrder, globalVariable.globleLoginUserInfo.vLoginID, 3, defineVariable.restaurant.vTitle);

            }
            catch (Exception ex)
            {
                globalVariable.displayError(ex, defineVariable.errorType.application,true , "Apple Pay Error");
                setLockForPayment(false, 0);

            }
        }

        /// <summary>
        /// Starts a Google Pay request for the order total; the token comes back through the
        /// "googlePayRequestConfirm" message, which then calls payOrder.
        /// </summary>
        private async void BtnGooglePay_Clicked(object sender, EventArgs e)
        {
            if (await isValidForPayment(true) == false)
            {
                return;
            }
            try
            {
                setLockForPayment(true, 0);
                localOrder.vCustomerInfo = getFromScreen(defineVariable.restaurant);
                localOrder.vCustomerInfo.vCustomerID = localOrder.vOrderID;
                localOrder.vCustomerInfo.setPaymentCardType("OtherCreditCard");
                globalVariable.posPlatform.getGooglePayRequestPayment(localOrder.vTotal);
            }
            catch (Exception ex)
            {
            globalVariable.displayError(ex, defineVariable.errorType.application,true, "Google Pay Error");
                setLockForPayment(false, 0);

            }

        }
        /// <summary>
        /// Returns false only when the card check is not skipped, no saved payment method ID exists
        /// and the selected payment type is a credit card; the alert is shown before returning
        /// false.
        /// </summary>
        async Task<bool> isValidForPayment(bool initIsSkipCreditCardCheck=false)
        {
            if (initIsSkipCreditCardCheck == false)
            {
                if (localPaymentMethod.vID==""&&takeOrderFunction.isCreditCard(getSelectPaymentType())==true)
                {
                    await this.DisplayAlert("Require", "Credit Card Infomaton", "Ok");
                    return false;
                }
            }
            return true;
        }
        /// <summary>
        /// Submits payment through the server for the selected payment type; nothing happens while
        /// the Google Pay method section is visible.
        /// </summary>
        private async void BtnPayConfirm_Clicked(object sender, EventArgs e)
        {

            if ( sLGooglePayMethod.IsVisible==false)
            {

                bool tempIsSkipCreditCardCheck = false;
                // A zero total needs no card, so the saved-card check is skipped.
                if (localOrder.vTotal == 0)
                {
                    tempIsSkipCreditCardCheck = true;
                }
                if (await isValidForPayment(tempIsSkipCreditCardCheck) == false)
                {
                    return;
                }

                setLockForPayment(true,0);
                // getFromScreen reads the previous customer info's remark before this assignment
                // replaces it.
                localOrder.vCustomerInfo = getFromScreen(defineVariable.restaurant);
                localOrder.vCustomerInfo.vCustomerID = localOrder.vOrderID;



                string tempPayMsg = "";
                // A success line naming the decrypted card type and masked account is prefixed
                // only for credit cards when the store charges web orders in real time; otherwise
                // no prefix is added.
                if (takeOrderFunction.isCreditCard(getSelectPaymentType()))
                {
                    if (defineVariable.restaurant.vIsRealTimeWebOrderPayment==true)
                    {
                        tempPayMsg = "Your " + defineVariable.mySecurity.Decrypt(localPaymentMethod.vCardType) + btnPaymentMethod.Text + Environment.NewLine + " was  succesfully charged." + Environment.NewLine;
                    }
                    
                }
                else
                {
                    tempPayMsg = "";
                }

                // Transaction type 1 is used for this direct payment; on success payOrder leaves
                // the page, so only failure needs the controls unlocked.
                if (await payOrder(globalVariable.globleLoginUserInfo.vLoginID, 1, localOrder, tempPayMsg)==false)
                {
                    setLockForPayment(false, 0);

                }
                
            }
            

        }
        /// <summary>
        /// Sends the order to payWebOrder and treats the result as paid only when the returned
        /// order has a non-empty order ID and an empty error message.
        /// </summary>
        async Task<bool> payOrder(string initLoginID, int initTypeTransaction, order initOrder, string initMsg="")
        {
            loadingProgressing.IsRunning = true;
            bool tempIsPay = false;
            order tempOrder = await globalVariable.posWcf.payWebOrder(initLoginID, initTypeTransaction,initOrder);
            if ((tempOrder.vOrderID != "")&&(tempOrder.vErrorMsg==""))
            {

                // A non-null BindingContext is set before the order is cleared and the page pops
                // to root.
                BindingContext = true;
                localOrder = new order();
                // Global flag that tells other pages the order was submitted.
                globalVariable.globleIsFinishSubmitOrder = true;
                string tempMsg = "The order was submited." + Environment.NewLine
                + "Web order#:" + tempOrder.vWebOrderInvoiceNo.ToString() + Environment.NewLine
                + "Total Paid:" + posCommonApi.FormatCurrency( tempOrder.vTotal) + Environment.NewLine
                + "You can check order status in order history." + Environment.NewLine
                + "Thank You.";
                // A caller-supplied message, such as the card charge line, is placed above the
                // standard confirmation text.
                if (initMsg!="")
                {
                    tempMsg = initMsg + Environment.NewLine + tempMsg;
                }
                tempIsPay = true;
                await this.DisplayAlert("Success", tempMsg, "Ok");
                // Navigation waits for the alert to be dismissed, so the user sees the invoice
                // number and total before leaving.
                await this.Navigation.PopToRootAsync();
                loadingProgressing.IsRunning = false;
            }
            else
            {
                tempIsPay = false;
                // On failure the server's error message is shown; the caller is responsible for
                // unlocking the controls.
                await this.DisplayAlert("Failed to Confirm Order", tempOrder.vErrorMsg, "Ok");


                loadingProgressing.IsRunning = false;
            }
            return tempIsPay;
        }
        /// <summary>
        /// Handles the Apple Pay outcome reported by the platform: the status "Success" shows the
        /// supplied message and finishes the order like payOrder; any other status shows the
        /// message only when it is non-empty.
        /// </summary>
        async Task<bool> takeActionAfterPay(string initStatus, string initMsg)
        {
            loadingProgressing.IsRunning = true;
            bool tempIsPay = false;
            if (initStatus == "Success")
            {

                BindingContext = true;
                localOrder = new order();
                globalVariable.globleIsFinishSubmitOrder = true;
                string tempMsg = initMsg;
                tempIsPay = true;
                await this.DisplayAlert("Success", tempMsg, "Ok");
                await this.Navigation.PopToRootAsync();
                loadingProgressing.IsRunning = false;
            }
            else
            {
                tempIsPay = false;
                if (initMsg != "")
                {
                    await this.DisplayAlert("Failed", initMsg, "Ok");
                }
                loadingProgressing.IsRunning = false;
            }
            return tempIsPay;
        }
        /// <summary>
        /// Opens the payment-method page modally and, once it disappears, reloads the user's
        /// default payment method so a newly chosen card is used.
        /// </summary>
        private async void BtnPaymentMethod_Clicked(object sender, EventArgs e)
        {

            Page tempPage = new PagePaymentMethods();
            // The button is disabled so the modal cannot be opened twice; the Disappearing handler
            // re-enables it.
            btnPaymentMethod.IsEnabled = false;
            tempPage.Disappearing += new EventHandler(async (object sender2, EventArgs e2) =>
            {
                localPaymentMethod = await globalVariable.posWcf.getDefaultPaymentMethod(globalVariable.globleLoginUserInfo.vLoginID);
                btnPaymentMethod.Text = localPaymentMethod.vMaskAccount;
                btnPaymentMethod.IsEnabled = true;
            });
            await Navigation.PushModalAsync(tempPage);
            
        }

        /// <summary>
        /// Reverse-looks up the selected display text to get the payment-type ID, shows the
        /// saved-card section only for credit-card types, then reapplies the cash discount rule.
        /// </summary>
        private void CboPaymethod_SelectedIndexChanged(object sender, EventArgs e)
        {


            if (cboPaymethod.SelectedItem != null)
            {
                string tempID = listPaymentType.FirstOrDefault(x => x.Value == cboPaymethod.SelectedItem.ToString()).Key;
                if (takeOrderFunction.isCreditCard(tempID))
                {
                    sLPaymentMethod.IsVisible = true;
                }
                else
                {
                    sLPaymentMethod.IsVisible = false;

                }
                setCashDiscountCoupon(tempID);
            }

        }
        /// <summary>
        /// Returns "" when nothing is selected; if the text matches no entry, FirstOrDefault yields
        /// a default pair whose Key is null.
        /// </summary>
        string getSelectPaymentType()
        {
            if (cboPaymethod.SelectedItem == null)
            {
                return "";
            }
            return listPaymentType.FirstOrDefault(x => x.Value == cboPaymethod.SelectedItem.ToString()).Key;
        }
        /// <summary>
        /// Disabling the button first keeps a second tap from popping another page.
        /// </summary>
        private void ImgBtnGoBack_itemClick(object sender, EventArgs e)
        {
            imgBtnGoBack.IsEnabled = false;
            Navigation.PopAsync();
        }

        /// <summary>
        /// Fills the title with the order total, sets up the go-back button, shows the delivery
        /// address section only for "Delivery" orders, starts loading the default address and
        /// payment method, and fills the payment-type picker; exceptions are swallowed.
        /// </summary>
        void initialSystemControl()
        {
            try
            {
                
                lblTitle.Text = "Payment " + posCommonApi.FormatCurrency(localOrder.vTotal);


                localGoBackImgButton.vText = "Go Back";
                localGoBackImgButton.vIsShowText = defineVariable.restaurant.vClientMobileSystemButtonIsShowText;
                localGoBackImgButton.vUrlImage = "goBack.png";
                imgBtnGoBack.setData(localGoBackImgButton);


                if (localOrder.vOrderType == "Delivery")
                {
                    sLDeliveryAddress.IsVisible = true;
                }
                else
                {
                    sLDeliveryAddress.IsVisible = false;

                }

                // The two fetches run on a background task without being awaited, so the picker is
                // filled before they finish; button text is changed back on the main thread.
                Task.Run(async () =>
                {
                    localDeliveryAddress = await globalVariable.posWcf.getDefaultDeliveryAddress(globalVariable.globleLoginUserInfo.vLoginID);
                    localPaymentMethod = await globalVariable.posWcf.getDefaultPaymentMethod(globalVariable.globleLoginUserInfo.vLoginID);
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
        /// Adds an entry for each card type the store accepts, then selects a default; setting
        /// SelectedIndex raises SelectedIndexChanged, which updates card visibility and the cash
        /// coupon.
        /// </summary>
        void loadPaymentType(storeInfo initRst)
        {
            int tempIndex = -1;
            // tempCount starts at -1 and increases with each added entry, so it holds the
            // zero-based position of the last entry added; e.g. Visa, Mastercard and Other Credit
            // Card give -1, 0, 1, 2, and tempIndex becomes 2.
            int tempCount = -1;
            if (initRst.vWebOrderAmex == true)
            {
                listPaymentType.Add("Amex", "Amex");
                tempCount += 1;
            }


            if (initRst.vWebOrderDiscover == true)
            {
                listPaymentType.Add("Discover", "Discover");
                tempCount += 1;
            }

            if (initRst.vWebOrderVisa == true)
            {
                listPaymentType.Add("Visa", "Visa");
                tempCount += 1;
            }

            if (initRst.vWebOrderMaster == true)
            {
                listPaymentType.Add("MasterCard", "Mastercard");
                tempCount += 1;
            }


            // Other Credit Card is added when the store accepts it or charges web orders in real
            // time, and its position is recorded in tempIndex.
            if (initRst.vWebOrderOtherCreditCard == true || defineVariable.restaurant.vIsRealTimeWebOrderPayment==true)
            {
                listPaymentType.Add("OtherCreditCard", "Other Credit Card");
                tempCount += 1;
                tempIndex = tempCount;
            }





            foreach (KeyValuePair<string, string> I in listPaymentType)
            {
                cboPaymethod.Items.Add(I.Value);
            }

            try
            {
                // With real-time payment, Other Credit Card is preselected when present, and the
                // payment-type section is shown only if the store accepts cash; otherwise the
                // first entry is selected.
                if (defineVariable.restaurant.vIsRealTimeWebOrderPayment)
                {
                    if (tempIndex != -1)
                    {
                        cboPaymethod.SelectedIndex = tempIndex;
                        if (initRst.vWebOrderCash == true)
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


        }

        /// <summary>
        /// Takes the order passed in BindingContext, leaves for the root page if it has no order
        /// ID, sets up the controls, tags the order with the platform, subscribes to the wallet
        /// messages and asks the platform whether each wallet button can be shown.
        /// </summary>
        protected override void OnAppearing()
        {
            base.OnAppearing();
            Shell.SetTabBarIsVisible(this, false);
         

            if (BindingContext!=null)
            {
                localOrder = (order)BindingContext;
                // BindingContext is cleared after reading, so a later appearance without a new
                // order keeps the current localOrder.
                BindingContext = null;
            }
            if (localOrder.vOrderID == "")
            {
                Navigation.PopToRootAsync();
                return;
            }
            initialSystemControl();
            // The platform is recorded only for iOS and Android; on other platforms the order is
            // left unchanged.
            if (Device.RuntimePlatform=="iOS")
            {
                localOrder.setOrderFromPlatform((int)defineVariable.typeOrderFromPlatform.apple);
            }
            else if (Device.RuntimePlatform == "Android")
            {
                localOrder.setOrderFromPlatform((int)defineVariable.typeOrderFromPlatform.android);
            }
            // The platform answers the availability checks below through these messages, toggling
            // the wallet sections.
            MessagingCenter.Subscribe<App,bool>(this, "googlePayButtonAvaiable", (sender,arg)=>
            {
                sLGooglePay.IsVisible = arg;
            });
            // arg holds the payment token at 0, a charge description at 1 and an error code at 2;
            // an empty token means no payment, and an error alert is shown only when a code is
            // present.
            MessagingCenter.Subscribe<App,string[]>(this, "googlePayRequestConfirm", async (sender, arg) =>
            {
                string tempMsg = "";

                if (arg[0]=="")
                {
                    if (arg[2]!="")
                    {
                        string tempErrorMsg = "";
                       // The merchant account error code gets its own text; any other code is
                       // shown as a number.
                       if (arg[2]== ((int)globleVariableApplication.errorCode.ERROR_CODE_MERCHANT_ACCOUNT_ERROR).ToString())
                        {
                            tempErrorMsg = "ERROR_CODE_MERCHANT_ACCOUNT_ERROR (405)";
                        }
                       else
                        {
                            tempErrorMsg = "ERROR CODE:" + arg[2];
                        }
                        await this.DisplayAlert("Error", tempErrorMsg, "Cancel");
                        

                    }
                    setLockForPayment(false, 0);

                    return;
                }

                // Exceptions from reading the token or description are swallowed, and payment
                // still goes ahead with whatever was set.
                try
                {
                    string tempTokenId = arg[0];
                    
                    localOrder.vCustomerInfo.setGooglePayPaymentToken(tempTokenId);

                    tempMsg = arg[1];


                }
                catch (Exception)
                {

                }

                string tempPayMsg = "Your " + tempMsg + Environment.NewLine + " with Google Pay was  succesfully charged." + Environment.NewLine;
                // Google Pay payments use the PayWithGooglePay transaction type rather than the 1
                // used by the confirm button.
                if (await payOrder(globalVariable.globleLoginUserInfo.vLoginID, (int)globleVariableApplication.transactionType.PayWithGooglePay, localOrder, tempPayMsg) == false)
                {
                    setLockForPayment(false, 0);

                }
            });
            if (defineVariable.restaurant.vIsSupportGooglePayForApp==true)
            {
                globalVariable.posPlatform.getGoogleButtonShowUp(defineVariable.restaurant);
            }



            MessagingCenter.Subscribe<App, bool>(this, "applePayButtonAvaiable", (sender, arg) =>
            {
                sLApplePay.IsVisible = arg;
            });
            // arg holds the status at 0 and the message at 1; controls are unlocked after
            // takeActionAfterPay whatever the outcome.
            MessagingCenter.Subscribe<App, string[]>(this, "applePayRequestConfirm", async (sender, arg) =>
            {

                await takeActionAfterPay(arg[0], arg[1]);
                setLockForPayment(false, 0);
            });
            if (defineVariable.restaurant.vIsSupportApplePayForApp == true)
            {
                globalVariable.posPlatform.getAppleButtonShowUp(defineVariable.restaurant);
            }
        }
        /// <summary>
        /// Removes all four subscriptions so wallet results are not handled while the page is
        /// hidden; OnAppearing subscribes again on return.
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
        /// Builds a new customerInfo from the login phone and the default delivery address, and
        /// copies the address names onto localOrder as a side effect.
        /// </summary>
        customerInfo getFromScreen(storeInfo initStoreInfo)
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


            string tempCardType = getSelectPaymentType();


            // The remark is read from the order's existing customer info, which callers replace
            // with this method's result right after.
            string tempRemark1 = localOrder.vCustomerInfo.getRemark1();

            localOrder.vCustomerFName = tempCustomerInfo.vFirstName;
            localOrder.vCustomerLName = tempCustomerInfo.vLastName;

            // For credit-card types the comment carries tagged account, expiry, card type and
            // billing zip, plus the saved card's customer profile IDs; other types carry only the
            // remark and card type, and the profile IDs are set to "".
            if (takeOrderFunction.isCreditCard(tempCardType))
            {


                tempCustomerInfo.vComment = "<Remark1>" + tempRemark1 + "</Remark1>"
                    + "<cc>" + localPaymentMethod.vAccount + "</cc>"
                    + "<ccExpDate>" + localPaymentMethod.vExpireDate + "</ccExpDate>"
                    + "<kitchenRemark></kitchenRemark>";

                tempCustomerInfo.vComment = tempCustomerInfo.vComment + "<cardType>" + tempCardType + "</cardType>";
                tempCustomerInfo.vComment = tempCustomerInfo.vComment + "<billingZipCode>" + localPaymentMethod.vZipCode + "</billingZipCode>";

                tempCustomerInfo.setCCBillingName(localPaymentMethod.vCardName);
                tempCustomerInfo.setCCCardType(localPaymentMethod.vCardType);

                tempCustomerInfo.setCustomerProfileId(localPaymentMethod.getCustomerProfileId());
                tempCustomerInfo.setCustomerPaymentProfileId(localPaymentMethod.getCustomerPaymentProfileId());
                tempCustomerInfo.setCustomerShippingAddressId(localPaymentMethod.getCustomerShippingAddressId());
            }
            else
            {
                tempCustomerInfo.vComment = "<Remark1>" + tempRemark1 + "</Remark1>";
                tempCustomerInfo.vComment = tempCustomerInfo.vComment + "<cardType>" + tempCardType + "</cardType>";
                tempCustomerInfo.setCustomerProfileId("");
                tempCustomerInfo.setCustomerPaymentProfileId("");
                tempCustomerInfo.setCustomerShippingAddressId("");

            }

            return tempCustomerInfo;
        }

        /// <summary>
        /// Enables or disables every payment control, the page and the global back-button flag
        /// together; handlers lock before a payment call and unlock on failure.
        /// </summary>
        void setLockForPayment(bool initIsLock, int initType)
        {
            if (initIsLock==false)
            {
                btnPayConfirm.IsEnabled = true;
                btnGooglePay.IsEnabled = true;
                btnDeliveryAddress.IsEnabled = true;
                btnPaymentMethod.IsEnabled = true;
                cboPaymethod.IsEnabled = true;
                globalVariable.globleIsDisableBackButton = false;
                btnApplePay.IsEnabled = true;
                IsEnabled = true;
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
                IsEnabled = false;
                imgBtnGoBack.IsEnabled = false;


            }
        }

        /// <summary>
        /// Applies the store's cash discount only when the store uses cash coupons and the order's
        /// coupon is regular or already a cash discount; any coupon of another type is left alone.
        /// </summary>
        void setCashDiscountCoupon(string initPaymentID)
        {
            if (defineVariable.restaurant.vIsUseCashCoupon == true)
            {
                int tempCouponType = localOrder.getCouponType();
                if ((tempCouponType == (int)defineVariable.typeCoupon.regularCoupon) || (tempCouponType == (int)defineVariable.typeCoupon.CashDiscountCoupon))
                {
                    if (initPaymentID == "Cash")
                    {
                        // An amount containing "%" becomes a rate: the number from
                        // getPercentageOff divided by 100 and rounded to 2 places, with the fixed
                        // coupon set to 0.
                        if (defineVariable.restaurant.vStrCashCouponAmount.Contains("%") == true)
                        {
                            localOrder.vCoupon = 0;
                            localOrder.vCouponRate = posCommonApi.myMathRound(
                                posCommonApi.Val(posCommonApi.getPercentageOff(defineVariable.restaurant.vStrCashCouponAmount))/100
                                    , 2);
                            localOrder.vCouponID = "";
                            localOrder.vIsCouponByPercent = true;




                        }
                        else
                        {
                             // A plain amount is divided by 100 and rounded to 2 places; e.g.
                             // "500" gives a coupon of 5.00.
                             localOrder.vCoupon = posCommonApi.myMathRound(posCommonApi.Val(defineVariable.restaurant.vStrCashCouponAmount)/100, 2);
                            localOrder.vCouponRate = 0;
                            localOrder.vCouponID = "";
                            localOrder.vIsCouponByPercent = false;

                        }
                        localOrder.setCouponType((int)defineVariable.typeCoupon.CashDiscountCoupon);
                    }
                    else
                    {
                        // Choosing any non-cash type removes the discount and turns the coupon
                        // back into a regular one.
                        localOrder.vCoupon = 0;
                        localOrder.vCouponRate = 0;
                        localOrder.vCouponID = "";
                        localOrder.vIsCouponByPercent = false;
                        localOrder.setCouponType((int)defineVariable.typeCoupon.regularCoupon);
                    }
                    // The order is recalculated so the title shows the total with the new coupon,
                    // and the label shows the cash offer.
                    localOrder.calculateOrder();
                    lblTitle.Text = "Payment " + posCommonApi.FormatCurrency(localOrder.vTotal);
                    lblCboPaymethod.Text = "Pay in cash and get " + defineVariable.restaurant.vStrCashCouponAmount + " " + takeOrderFunction.getTypeCouponName("", (int)defineVariable.typeCoupon.CashDiscountCoupon);
                    
                    lblCboPaymethod.IsVisible = true;

                    

                }


            }

        }
    }
}

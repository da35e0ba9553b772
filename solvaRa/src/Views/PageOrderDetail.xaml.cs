/*
 * Order review page. The constructor builds the controls, shows listOrderDisplay and
 * listOrderTotalDisplay in the two lists, and wires the button handlers. The handlers change the
 * shared globalVariable.currentOrder (coupon, reward redemption, tip, note, delivery address) and
 * then call displayOrderTotalDetail or displayNote. Several of them open a modal page and do the
 * rest of their work in its Disappearing handler, reading a result from the page's BindingContext,
 * globalVariable.globleInputString or the service. That handler also re-enables the button that
 * was disabled before the page opened. Most click handlers are async void wrappers that await a
 * Task method doing the work.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Threading.Tasks;
using Xamarin.Forms;
using velmeTia;
using System.Collections.ObjectModel;
using Xamarin.Forms.Xaml;
using Newtonsoft.Json;
using Xamarin.Forms.PlatformConfiguration;

namespace solvaRa.Views
{
    [XamlCompilation(XamlCompilationOptions.Compile)]
    public partial class PageOrderDetail : ContentPage
    {
        private string msgEnterQuantity = "Enter the Quantity";
        private string msgPleaseSelect4CookingStyle = "Please Select More, No , Only or Less First";
        private string msgItemCanNotChange = "The item could not be changed";
        private string msgAreYouSure = "Are You Sure ?";
        private string msgVoidOrder = "Please Enter Password For Void Order";
        private string msgDoNotHavePrivilege = "You do not have privilege";
        private string msgTryAgain = "Please Try it Again";
        private string msgEnterQuuantityForSelectDish = "Enter the quantity for the current select dish";
        private string msgEnterPrice = "Please Enter the Price";
        private string msgSplitOrderCannotModify = "This is splited order and the order can't modify";
        private string msgEnterPasswordForModifyOrder = "Please Enter Password For Modify Order";
        private string msgOrderSentKitchen = "The order sent to Kitchen";
        private string msgFailSaveOrder = "Fail to Save Order";
        private string msgSelectYourReason = "Please Select Your Reason";
        private string msgUseCanelButton = "Please use cancel button";
        private string msgFailToDeleteTableStatus = "Fail To delete Table Status";
        private string msgOrderWasSave = "The order was saved";
        private string msgFailToRestoreTable = "Fail to restore table status";
        private string msgVipReturn = "Vip Discount is not going to return.";
        private string msgCouponReturn = "Coupon discount is not going to return.";
        private string msgRewardPointReturn = "Reward Point is going to return.";
        private string msgGiftCardReturn = "Gift Card is not going to return.";
        private string msgCreditCardReturn = "Credit Card is not going to return.";
        private string msgAllDataGoingRemove = "All these infomation will going to remove from order.";
        private string msgReturnToCustomerManually = "Please return to Customer manually for above infomation.";

        private string msgEnterPassword = "Please Enter the Password";
        /// <summary>
        /// Environment.NewLine splits the message over two lines, using the running platform's line
        /// break.
        /// </summary>
        private string msgTakeOrder = "Other Person Took Over the order." + Environment.NewLine + " You Must Cancel the Order Now.";
        private string msgEnterDiscountAmountOrPercentage = "Please Enter Discount Amount or Percentage";
        private string msgNotAllowToPayAtThisTerminal = "Do Not Allow to Pay at This Terminal";
        private string msgTheOrderCouldNotVoidUseOriginalOne = "This is split order could not void. Please void original order";
        private string msgDoYouWantToReturnInventory = "Do you want to return the item's quantity to inventory database?";
        private string msgNotEnoughtQtandchkInventory = "There is not enough quantity." + Environment.NewLine + "Please check your inventory.";
        private string msgfailToReturnItem = "Fail to return the item's quantity to inventory database";
        private string msgTheItemHas = "The item has ";
        private string msgEnterPasswordForReprint = "Please Enter the password for reprint";

        private string msgDoNotAllowSave = "The bar order do not allow to save." + Environment.NewLine + "Please use send kitchen button.";
        private string msgDoNotAllowToModifyVoidSplitCheck = "The system does not allow to modify void split check.";
        private string msgPleaseOpenOriginalCheckForPayModify = "Please reopen original check for paying or modification";
        private string msgTheSystemDotNotAllowToChangeAfterSendToKitchen = "The system does not allow to change after the order send to kitchen.";
        private string msgPleaseEnterTheWeight = "Please enter an amount of weight.";
        private string msgTheSystemfailtoReadtheWeight = "The System fail to read the weight.";
        private string msgPleaseTryitAgain = "Please try it again";
        private string msgTheCurrentDishDoesntHavePropety = "The current dish does not have the property";
        private string msgEnterGuestNo = "Please Enter Guest No";
        private string msgNotFound = "Not Found";
        private string msgTheOrderDoesNotSendToKitchenYet = "The order does not send to kitchen yet";
        private string msgDoYouwantToSendToKitchen = "Do you want to send to kitchen now?";
        private string msgOutOfStock = "Out of Stock";
        private string msgTheSystemDoesNotAllow = "The System does not allow.";
        private string msgTheSystemIsNotAllowDiscMoreThan = "The System is not allow discount more than ";
        private string displayFontNameForButton = "Times New Roman";

        private string msgEnterAmountDeliveryFee = "Please Enter the Amount For Delivery Fee";
        private string msgTotalOrderAmountIsUnderThe = "The total order amount is under the";
        private string msgDoYouStillWantToDeliver = "Do you still want to deliver?";
        private string msgOrderCanNotModifyIt = "The order can not modify it.";
        private string msgOrderWasCloseOutOrCashOutAlready = "The order was closed out or cash out already.";

        private string msgTheOrderWasPaidByCreditCard = "The order was paid by credit card.";
        private string msgPleaseVoidTheCreditCardTransactionFirst = "Please void the credit card transaction first.";
        private string msgTheContinueModifyTheOrder = "then continue modify the order";


        private string msgBankReportNo = "Bank Report#";
        private string msgPleaseCashInFirst = "Please Cash In First";
        private string msgTheOrderIsNotCerifiedBuffetDish = "The order does not certified by the system";

        private string msgPleaseEnterQtyDiscount = "Please enter the quantity discount";

        /// <summary>
        /// Meant to be joined around a count, e.g. msgSpitTo + 3 + msgOrder reads "Do you want to
        /// split to 3 Orders?"; the spaces inside the strings supply the gaps.
        /// </summary>
        private string msgSpitTo = "Do you want to split to ";
        private string msgOrder = " Orders?";
        private string msgFailToSave = "Fail to Save";
        private string msgTable = "Table";
        private string msgGuest = "Guest";
        private string msgTotal = "Total";
        private string msgInvoiceNo = "Invoice";

        private string msgOrderType = "Order Type";
        private string msgCheckInDate = "Check In Date";
        private string msgCheckInTime = "Check In Time";
        private string msgMinutes = "Minutes";
        private string msgInitialBy = "Initial By";
        private string msgOrderStatus = "Order Status";
        private string msgSubtotal = "Subtotal";
        private string msgDiscount = "Discount";
        private string msgVipDiscount = "Vip Discount";
        private string msgCoupon = "Coupon";
        private string msgDeliveryFee = "Delivery Fee";
        private string msgTax = "Tax";
        private string msgTaxExemption = "Tax Exemption";
        private string msgTaxIncluded = "Tax Included";
        private string msgTip = "Tip";
        private string msgSplitAmount = "Split Amount";
        private string msgRoundOffAmount = "Round Off Amount";

        private string msgYouReachTheMaximumQtyForThisItem = "You've reached the maximum quantities for this item.";

        bool isStartCategory = false;
        bool isShowDishSendTime = false;

        bool isChangeSelectItem = false;

        bool isAutoSubDishFollowByOrderDishScreenVisible = false;

        int currentSelectDishRow = -1;
        string currentSelectDishRowID = "";

        string currentdgRowIndex = "";

        bool localIsReturnMode = false;

        int localMaxRowLength = 30;

        int localMaskLang = -1;
        int localScaleItemCount = 0;

        public itemDisplay selectCurrentRowForDisplayOrderDetail = new itemDisplay(null, "");

        /// <summary>
        /// Item source of lvOrderDetailDisplay. As an ObservableCollection, its adds and removes
        /// show up in the list without reassigning ItemsSource. Each item must expose the paths the
        /// row template binds.
        /// </summary>
        public ObservableCollection<itemDisplay> listOrderDisplay = new ObservableCollection<itemDisplay>();


        /// <summary>
        /// These initializers run before the constructor body, so Application.Current must exist
        /// and its Resources must hold lableTextForeColor and importantColor when the page is
        /// created, or construction throws.
        /// </summary>
        Color dishSendKitchenColor = (Color)Application.Current.Resources["lableTextForeColor"];
        Color dishNotSendKitchenColor = (Color)Application.Current.Resources["lableTextForeColor"];
        Color dishBackgroundColor = Color.Gray;

        Color lastSelectColorForListView = Color.Orange;

        /// <summary>
        /// Item source of lvOrderTotalDisplay, read by the totals row template through vStrQty,
        /// vText, vStrPrice and the colour paths.
        /// </summary>
        public ObservableCollection<itemDisplay> listOrderTotalDisplay = new ObservableCollection<itemDisplay>();

        public itemDisplay localDeleteImgButton = new itemDisplay();
        public itemDisplay localGoBackImgButton = new itemDisplay();
        public itemDisplay localMinusImageButton = new itemDisplay();
        public itemDisplay localAddImageButton = new itemDisplay();
        public itemDisplay localSepLineImageButton = new itemDisplay();
        public itemDisplay localConfirmImgButton = new itemDisplay();

        /// <summary>
        /// Replaced each time the address book closes; its ToString text is shown on
        /// btnDeliveryAddress.
        /// </summary>
        deliveryAddress localDeliveryAddress = new deliveryAddress();

        double localDeliveryFeeStatus = -1;

        Color localImportColor = (Color)Application.Current.Resources["importantColor"];

        public PageOrderDetail()
        {
            globalVariable.setPageSetting(this);
            // Must come before the lines below, since it assigns the control fields they use.
            InitializeComponent();

            // On iOS, keeps the page content inside the safe area insets.
            Xamarin.Forms.PlatformConfiguration.iOSSpecific.Page.SetUseSafeArea(On<iOS>(), true);
            lvOrderDetailDisplay.ItemsSource = this.listOrderDisplay;
            lvOrderTotalDisplay.ItemsSource = this.listOrderTotalDisplay;

            // The image buttons raise their own itemClick event rather than Clicked.
            imgBtnConfirm.itemClick += ImgBtnConfirm_itemClick;

            imgBtnGoBack.itemClick += ImgBtnGoBack_itemClick;

            btnTip.Clicked += BtnTip_Clicked;
            btnNote.Clicked += BtnNote_Clicked;
            btnCoupon.Clicked += BtnCoupon_Clicked;
            btnDeliveryAddress.Clicked += BtnDeliveryAddress_Clicked;
            btnUseRewardForRedeem.Clicked += BtnUseRewardForRedeem_Clicked;
        }

        private async void BtnUseRewardForRedeem_Clicked(object sender, EventArgs e)
        {
            await useRewardForRedeemButton();
        }
        private async Task useRewardForRedeemButton() {
            // A coupon amount already on the order blocks redemption before the reward page opens.
            if (globalVariable.currentOrder.vCoupon > 0) {
                await this.DisplayAlert("Coupon", "Coupon was in used", "Ok");
                return;
            }
            // Stays disabled while the reward page is open; only the Disappearing handler below
            // re-enables it.
            this.btnUseRewardForRedeem.IsEnabled = false;
            Page tempPage = new PageRewardInfo();
            // Starts non-null, and redemption runs on return only if the reward page leaves its
            // BindingContext non-null.
            tempPage.BindingContext = 1;

            tempPage.Disappearing += async (sender2, e2) => {
                if (tempPage.BindingContext != null) {
                    await this.redeemRewardPoint();
                }
                this.btnUseRewardForRedeem.IsEnabled = true; 
            };


            // PushModalAsync completes once the page is shown, not when it closes, so the
            // follow-up work lives in Disappearing.
            await this.Navigation.PushModalAsync(tempPage);
        }
        private async Task redeemRewardPoint() {
            // Checked again because the order may have changed while the reward page was open. A
            // reward-redeem coupon type means points were already applied.
            if(globalVariable.currentOrder.vCoupon>0) {
                await this.DisplayAlert("Coupon", "Coupon was in used", "Ok"); 
                return;
            } 
            if(globalVariable.currentOrder.getCouponType()==(int)defineVariable.typeCoupon.rewardReedemCoupon) {
                await this.DisplayAlert("Redeem Point", "The order was redeem already", "Ok");
                return;
            }
            // Current point balance of the logged-in user, fetched from the service; zero or less
            // ends with the "No Point" alert.
            double rewardPoint = await globalVariable.posWcf.getRewardCurrentPoint(globalVariable.globleLoginUserInfo.vLoginID);
            if (rewardPoint > 0) {
                double maxRewardPoint = takeOrderFunction.getMaxRewardPointForUseOrder(globalVariable.currentOrder, rewardPoint, defineVariable.restaurant);
                // Converts points to an amount rounded to 2 decimals, e.g. 250 points at a rate of
                // 100 gives 2.5.
                double maxDirRedeem = posCommonApi.myMathRound(maxRewardPoint / defineVariable.restaurant.vRewardConvertRate,2);

                string tempString = "The max points can be use for this order is";

                // Either value at or below zero means nothing can be redeemed, so the method only
                // reports the maximum and stops.
                if (maxRewardPoint <= 0|| maxDirRedeem<=0) {
                    await this.DisplayAlert("Max Point", tempString + ":" + maxRewardPoint.ToString(), "Ok");
                    return;
                }
                
                order currentOrder = await globalVariable.redeemRewardPointForWebOrder(globalVariable.currentOrder, globalVariable.globleLoginUserInfo.vLoginID, maxRewardPoint, maxDirRedeem, defineVariable.restaurant, "webOrder",0);
                // An empty vErrorMsg marks success, and the returned order replaces the global
                // one. On failure the global order is left as it was.
                if (currentOrder.vErrorMsg == "")
                {
                    globalVariable.currentOrder = currentOrder;
                    displayOrderTotalDetail();
                }
                else
                {
                    await this.DisplayAlert("Failed", currentOrder.vErrorMsg, "Ok");
                }
            }
            else {
                await this.DisplayAlert("Redeem Point","No Point for redeem", "Ok");
            }
        }
        private async void BtnDeliveryAddress_Clicked(object sender, EventArgs e)
        {
            await deliveryButton();
        }
        private async Task deliveryButton()
        {
            // Re-enabled only by the address book's Disappearing handler below.
            this.btnDeliveryAddress.IsEnabled = false;
            // An empty login ID means nobody is signed in, so login is requested instead of
            // opening the address book.
            if (globalVariable.globleLoginUserInfo.vLoginID == "") {
                await requestLogin(1);
            }
            else {
                await openAddressBook();
            }
        }
        private async Task openAddressBook() {
            this.btnDeliveryAddress.IsEnabled = false;
            Page tempPage = new PageAddressBook();
            tempPage.Disappearing += async (sender2, e2) =>  {
                // The default delivery address of the logged-in user is fetched again from the
                // service whenever the address book closes, whether or not it was changed there.
                localDeliveryAddress = await globalVariable.posWcf.getDefaultDeliveryAddress(globalVariable.globleLoginUserInfo.vLoginID);
                btnDeliveryAddress.Text = localDeliveryAddress.ToString();
                // The delivery fee is recomputed from the map form of the new address before
                // displayOrderTotalDetail runs.
                await setDeliveryFeeByMile(localDeliveryAddress.getMapAddress(), true);
                displayOrderTotalDetail();
                this.btnDeliveryAddress.IsEnabled = true;
            };
            await this.Navigation.PushModalAsync(tempPage);
        }
        private async void BtnCoupon_Clicked(object sender, EventArgs e)
        {
            await couponButton();

        }
        private async Task couponButton()
        {
            // A reward-redeem coupon blocks both removing a code and entering one.
            if(globalVariable.currentOrder.getCouponType()==(int)defineVariable.typeCoupon.rewardReedemCoupon) { 
                await this.DisplayAlert("Coupon", "Reward Redeem Coupon was in used", "Ok");
                return;
            }
            this.btnCoupon.IsEnabled = false;
            // A non-empty coupon ID means a coupon is applied, so the button offers removal
            // instead of entry.
            if (globalVariable.currentOrder.vCouponID != "") {
                var tempRespond = await this.DisplayAlert("Remove", "Do you want to remove coupon code", "Yes", "No");
                if (tempRespond) {
                    // Resets the ID, rate, amount, percent flag and type to regularCoupon;
                    // calculateOrder then recomputes the order from the cleared fields.
                    globalVariable.currentOrder.vCouponID = "";
                    globalVariable.currentOrder.vCouponRate = 0;
                    globalVariable.currentOrder.vCoupon = 0;
                    globalVariable.currentOrder.vIsCouponByPercent = false;
                    globalVariable.currentOrder.setCouponType((int)defineVariable.typeCoupon.regularCoupon);
                    globalVariable.currentOrder.calculateOrder();
                    displayOrderTotalDetail();
                }
            }
            else {
                // maxLength -1 sets no limit and null keeps the default keyboard. Cancel returns
                // null, which the next line turns into "", so nothing else happens.
                string couponName = await this.DisplayPromptAsync("Coupon", "Please enter coupon code", "Ok", "Cancel","Enter Coupon Code Here",-1,null, globalVariable.currentOrder.vCouponID) ;
                if (couponName == null) couponName = "";
                if (couponName != "") {
                    itemDeduct tempItemDeduct = await globalVariable.posWcf.getItemDeduct(couponName, (int)defineVariable.itemDeductType.coupon, "", defineVariable.restaurant.vWebOrderTimeZone, defineVariable.restaurant.vStoreID);
                    // An empty vID means no match, and the alert then appends the service's
                    // vErrorMsg.
                    if (tempItemDeduct.vID != "") {
                        globalVariable.currentOrder.vCoupon = tempItemDeduct.vAmount;
                        globalVariable.currentOrder.vCouponRate = tempItemDeduct.vAmountRate;
                        // The order stores the deduct's vItemID, not its vID, as its coupon ID.
                        globalVariable.currentOrder.vCouponID = tempItemDeduct.vItemID;
                        globalVariable.currentOrder.vIsCouponByPercent = tempItemDeduct.vIsPercentage;
                        globalVariable.currentOrder.setCouponType((int)defineVariable.typeCoupon.CouponID);
                        globalVariable.currentOrder.calculateOrder();
                        displayOrderTotalDetail();
                    }
                    else {
                        await this.DisplayAlert("Coupon", "Not Found." + Environment.NewLine + tempItemDeduct.vErrorMsg, "Ok");
                    }
                }
            }
            // Reached after a removal, an entry, a cancel or a not-found alert alike.
            this.btnCoupon.IsEnabled = true;


        }
        private async void BtnNote_Clicked(object sender, EventArgs e)
        {
            // The prompt starts with the current remark. Null means Cancel and leaves the note
            // unchanged, while an empty entry sets it to empty.
            string remark = await this.DisplayPromptAsync("Order Note", "Please input a note", "Ok", "Cancel", "Input Note", -1, null, globalVariable.currentOrder.vCustomerInfo.getRemark1());
            if (remark == null) return;
            globalVariable.currentOrder.vCustomerInfo.setRemark1(remark);
            displayNote();
        }

        private async Task tipButton()
        {
            btnTip.IsEnabled = false; 
            // Comma-split suggestion values. Option i maps to tempSplit[i], so getTipGuideLines
            // must return one option per suggestion in the same order, followed by a final custom
            // entry.
            string[] tempSplit = defineVariable.restaurant.vTipSuggestionText.Split(",".ToCharArray());
            List<string> tempListTipString = takeOrderFunction.getTipGuideLines(globalVariable.currentOrder, defineVariable.restaurant.vTipSuggestionIncludeTax, defineVariable.restaurant.vTipSuggestionText, true);
            var tempRespond = await this.DisplayActionSheet("Tip Option", "Cancel", null, tempListTipString.ToArray());
            int tempRespondIndex = -1;
            // Finds the picked option's index. A result matching no option, such as Cancel, leaves
            // -1, and the method then only re-enables the button.
            for (int i = 0; i < tempListTipString.Count(); i++) {
                if (tempListTipString[i] == tempRespond) {
                    tempRespondIndex = i;
                    break;
                }
            }
            
            try
            {
                if (tempRespondIndex != -1)
                {
                    string tempPercentage = "";
                    // The last option opens the custom tip page, whose Disappearing handler
                    // applies the entered value.
                    if (tempRespondIndex == tempListTipString.Count() - 1)
                    {
                        await setCustomTip(); 
                    }
                    else {
                        // E.g. suggestion text "15,18,20" with the second option picked gives
                        // index 1 and passes "18".
                        tempPercentage = tempSplit[tempRespondIndex].ToString();
                    }
                    
                    takeOrderFunction.setTipForOrder(ref globalVariable.currentOrder, tempPercentage, true);
                    displayOrderTotalDetail();
                    btnTip.IsEnabled = true;
                }
                else
                {
                    btnTip.IsEnabled = true;
                    return;
                }
            }
            catch (Exception exceptionError)
            {
                // Any exception, such as an index beyond tempSplit, is reported through
                // displayError, and the button is re-enabled.
                globalVariable.displayError(exceptionError, defineVariable.errorType.application, true, "Tip Option", true);
                btnTip.IsEnabled = true;
            }
        }
        private async Task setCustomTip() {
            Page tempPage = new PageInputStringDigit();
            // Settings for the input page: a title, a percentage option and search type 0.
            passDataBindingContext tempBindingPassDate = new passDataBindingContext();

            tempBindingPassDate.title = "Please enter tip amount or %";
            tempBindingPassDate.isShowPercentage = true;
            tempBindingPassDate.showSearchType = 0;
            
            tempPage.BindingContext = tempBindingPassDate;

            tempPage.Disappearing += (sender2, e2) => {
                // The input page's result is read from the shared
                // globalVariable.globleInputString, and an empty string applies no tip.
                if (globalVariable.globleInputString != "")
                {
                    takeOrderFunction.setTipForOrder(ref globalVariable.currentOrder, globalVariable.globleInputString, true);
                    displayOrderTotalDetail();
                }
                btnTip.IsEnabled = true;
            };
            await this.Navigation.PushModalAsync(tempPage);


        }
        private async void BtnTip_Clicked(object sender, EventArgs e)
        {
            await tipButton();

        }

        /// <summary>
        /// Disabled before popping and not re-enabled here, since the page is leaving the stack.
        /// </summary>
        private void ImgBtnGoBack_itemClick(object sender, EventArgs e)
        {
            this.imgBtnGoBack.IsEnabled = false;
            closeForm();
        }
        public void closeForm() 
        {
            // Pops the navigation stack, not the modal stack. The task isn't awaited, so closeForm
            // returns before the pop ends.
            this.Navigation.PopAsync();
        }
        private async void ImgBtnConfirm_itemClick(object sender, EventArgs e)
        {
            // The confirm button runs payButton; the Pay button's own handler,
            // btnPayWCreditCard_Clicked, is attached in InitializeComponent.
            await payButton();
        }
    }
}

/*
 * Shows the signed-in customer's reward points and the actions available for them, switching
 * buttons and their frames on or off from restaurant settings and login state. On each appearance,
 * OnAppearing loads store data, reads an optional int passed in BindingContext into
 * localTypeAction, then calls displayRewardInfo to set visibility and fetch the balance. The
 * buttons open modal pages (sign-in, QR scanner, history list, PageMyID), and sign-in and scanning
 * call displayRewardInfo again afterwards so the page reflects the new state. The redeem and
 * cancel buttons leave 1 or null in BindingContext before popping, so the page that opened this
 * one can read which was chosen.
 */
using velmeTia;
using System;
using Xamarin.Essentials;

using ZXing;
using ZXing.Net.Mobile.Forms;

using Xamarin.Forms;
using System.Threading.Tasks;
using System.Linq;
using System.Collections.Generic;

namespace solvaRa.Views
{
    public partial class PageRewardInfo : ContentPage
    {
        /// <summary>
        /// Mode taken from the caller's BindingContext in OnAppearing: 1 shows the redeem and
        /// cancel buttons, and any other value, including this default, shows the scan, in-store
        /// and history buttons.
        /// </summary>
        int localTypeAction = -1;

        public PageRewardInfo()
        {
            
            globalVariable.setPageSetting(this);
            InitializeComponent();

            // Keeps the layout inside the iOS safe area, clear of the notch and home indicator.
            Xamarin.Forms.PlatformConfiguration.iOSSpecific.Page.SetUseSafeArea(On<Xamarin.Forms.PlatformConfiguration.iOS>(), true);
            btnCancel.Clicked += BtnCancel_Clicked;
            btnUseRewardForRedeem.Clicked += BtnUseRewardForRedeem_Clicked;
            btnUseScanRewardPoint.Clicked += BtnUseScanRewardPoint_Clicked;
            btnLoginIn.Clicked += BtnLoginIn_Clicked;
            btnUseRewardForRedeemAtStore.Clicked += BtnUseRewardForRedeemAtStore_Clicked;
            btnRewardPointHistory.Clicked += BtnRewardPointHistory_Clicked;
            btnUseRewardForGainAtStore.Clicked += BtnUseRewardForGainAtStore_Clicked;
        }

        private async void BtnRewardPointHistory_Clicked(object sender, EventArgs e)
        {
            await rewardPointHistoryButton();
        }

        async Task rewardPointHistoryButton()
        {
            // Disabled until the history page's Disappearing handler re-enables it, so repeated
            // taps cannot push several history pages.
            btnRewardPointHistory.IsEnabled = false;
            List<rewardTran> currentTran = await globalVariable.posWcf.getRewardCardHistory(globalVariable.globleLoginUserInfo.vLoginID);
            Page newPage = new PageSelectItemDisplay();

            passDataBindingContext localbindingContext = new passDataBindingContext();
            localbindingContext.isShowConfirmButton = false;
            localbindingContext.title = "Reward History" + Environment.NewLine + globalVariable.globleLoginUserInfo.vLoginID;
            localbindingContext.type = 2;
            // The list is converted to object items and handed to PageSelectItemDisplay through
            // passDataBindingContext; the confirm button is turned off, so the list is only for
            // viewing.
            localbindingContext.ListSelectItem = currentTran.ToList<object>();
            newPage.BindingContext = localbindingContext;
            newPage.Disappearing += (sender2,e2) => {
                btnRewardPointHistory.IsEnabled = true;
            };

            await Navigation.PushModalAsync(newPage);

        }

        private void BtnUseRewardForRedeemAtStore_Clicked(object sender, EventArgs e)
        {
            Page newPage = new PageMyID();
            // Redeem-at-store passes 1 to PageMyID, while the gain-at-store handler below opens
            // the same page with no BindingContext.
            newPage.BindingContext = 1;
            Navigation.PushModalAsync(newPage);
        }

        private void BtnUseRewardForGainAtStore_Clicked(object sender, EventArgs e)
        {
            Page newPage = new PageMyID();
            Navigation.PushModalAsync(newPage);
        }

        private async void BtnLoginIn_Clicked(object sender, EventArgs e)
        {
            await requestSignIn();
        }

        private async void BtnUseScanRewardPoint_Clicked(object sender, EventArgs e)
        {
            // An empty login ID means no one is signed in. In that case the sign-in page opens
            // instead, and the scan does not start by itself after signing in.
            if (globalVariable.globleLoginUserInfo.vLoginID != "")
            {
                await scanQRCode();
            }
            else {
                await requestSignIn();
            }
            
        }

        private void BtnUseRewardForRedeem_Clicked(object sender, EventArgs e)
        {
            // The value left in BindingContext is the result the calling page can read once this
            // modal is popped: 1 for redeem, null for cancel.
            BindingContext = 1;
            closeForm();
        }

        private void BtnCancel_Clicked(object sender, EventArgs e)
        {
            BindingContext = null;
            closeForm();
        }
        async Task displayRewardInfo() {
            double currentPoint=0;

            // When rewards for web orders are off, the whole section is hidden and the method
            // returns before touching the buttons or labels.
            if (defineVariable.restaurant.vIsUseRewardPointforWebOrder)
            {
                sLRewardInfo.IsVisible = true;
            }
            else {
                sLRewardInfo.IsVisible = false;
                return;
            }
            // Signed out: only the login button is shown. currentPoint stays 0, so the label below
            // reads a total of 0.
            if (globalVariable.globleLoginUserInfo.vLoginID == "")
            {
                btnLoginIn.IsVisible = true;
                fLoginIn.IsVisible = true;
                btnUseScanRewardPoint.IsVisible = false;
                fUseScanRewardPoint.IsVisible = false;
                btnUseRewardForRedeem.IsVisible = false;
                fUseRewardForRedeem.IsVisible = false;
                btnCancel.IsVisible = false;
                btnUseRewardForRedeemAtStore.IsVisible = false;
                fUseRewardForRedeemAtStore.IsVisible = false;
                btnRewardPointHistory.IsVisible = false;
                fRewardPointHistory.IsVisible = false;
                btnUseRewardForGainAtStore.IsVisible = false;
                fUseRewardForGainAtStore.IsVisible = false;
            }
            else {
                btnLoginIn.IsVisible = false;
                fLoginIn.IsVisible = false;
                // Buttons in these branches are only switched on. The checks after the balance
                // lookup hide the scan and in-store buttons whenever their settings are off,
                // whichever branch ran.
                if (this.localTypeAction == 1)
                {
                    if (defineVariable.restaurant.vIsUseRewardPointforWebOrder)
                    {
                        btnUseRewardForRedeem.IsVisible = true;
                        fUseRewardForRedeem.IsVisible = true;
                    }
                        btnCancel.IsVisible = true;
                }
                else {
                    if (defineVariable.restaurant.vIsUseCustomerSelfScanForGettingRewardPoint)
                    {
                        btnUseScanRewardPoint.IsVisible = true;
                        fUseScanRewardPoint.IsVisible = true;
                    }
                    if (defineVariable.restaurant.vIsShowRedeemRewardPointInStoreButtonForClient) {
                        btnUseRewardForRedeemAtStore.IsVisible = true;
                        fUseRewardForRedeemAtStore.IsVisible = true;
                        btnUseRewardForGainAtStore.IsVisible = true;
                        fUseRewardForGainAtStore.IsVisible = true;
                    }
                    btnRewardPointHistory.IsVisible = true;
                    fRewardPointHistory.IsVisible = true;
                }
                // The balance is fetched only for a signed-in user.
                currentPoint = await globalVariable.posWcf.getRewardCurrentPoint(globalVariable.globleLoginUserInfo.vLoginID);

            }

            // The label shows currentPoint after it is passed through posCommonApi.myMathRound
            // with 2 as the second argument.
            lblRewardPoint.Text = "Total Reward Point(s): "+ posCommonApi.myMathRound(currentPoint, 2);
            lblRewardPoint.IsVisible = true;

            if (defineVariable.restaurant.vIsPrintRewardPointCostValueOnReceipt)
            {
                // {0:C} formats the amount returned by getCouponAmountFromRewardPoint as currency
                // in the current culture.
                lblRewardPointRedeemAmount.Text = "Total Redeem Amount: " + string.Format("{0:C}", takeOrderFunction.getCouponAmountFromRewardPoint(currentPoint, defineVariable.restaurant));
                lblRewardPointRedeemAmount.IsVisible = true;
            }
            if (!defineVariable.restaurant.vIsUseCustomerSelfScanForGettingRewardPoint)
            {
                btnUseScanRewardPoint.IsVisible = false;
                fUseScanRewardPoint.IsVisible = false;
            }

            if (!defineVariable.restaurant.vIsShowRedeemRewardPointInStoreButtonForClient)
            {
                btnUseRewardForRedeemAtStore.IsVisible = false;
                fUseRewardForRedeemAtStore.IsVisible = false;
                btnUseRewardForGainAtStore.IsVisible = false;
                fUseRewardForGainAtStore.IsVisible = false;
            }
        }

        async Task requestSignIn() {
            Page newPage = new PageLoginIn();
            // The handler refreshes this page when the login page closes, so the controls switch
            // from the signed-out set to the signed-in set after a login.
            newPage.Disappearing += async (sender2, e2) => {
                await displayRewardInfo();
            };
            await Navigation.PushModalAsync(newPage);                
        }

        protected override async void OnAppearing()
        {
            base.OnAppearing();

            // Store data is loaded before the mode is read, so that displayRewardInfo sees the
            // restaurant settings.
            await loadData();
            if (BindingContext != null)
            {
                // The cast requires the caller to pass a boxed int. Clearing BindingContext
                // afterwards means later appearances keep the current mode unless the caller
                // supplies a new value.
                localTypeAction = (int)BindingContext;
                BindingContext = null;
            }
            await displayRewardInfo();


        }

        public void closeForm()
        {
            Navigation.PopModalAsync();
        }


        public async Task scanQRCode()
        {
            // The overlay holds a Cancel button at the bottom of the scanner view. That button
            // stops scanning and pops the scanner on the main thread.
            var overlay = new StackLayout
            {
                HorizontalOptions = LayoutOptions.FillAndExpand,
                VerticalOptions = LayoutOptions.EndAndExpand,
            };
            // A null first argument leaves the scanner's options unset; the overlay is the custom
            // layer drawn over the camera view.
            ZXingScannerPage scan = new ZXingScannerPage(null, overlay);
            var abort = new Button
            {
                Text = "Cancel"
            };
            abort.Clicked += (s, e) =>
            {
                abort.IsEnabled = false;
                Device.BeginInvokeOnMainThread(async () =>
                {
                    scan.IsScanning = false;
                    await Navigation.PopModalAsync();
                });
            };
            overlay.Children.Add(abort);
            NavigationPage.SetHasBackButton(scan, true);
            // The scanner can raise OnScanResult several times and off the UI thread.
            // Interlocked.Exchange lets only the first call set the flag from 0 to 1, so one
            // result is handled and the scanner is popped once.
            int scanHandled = 0;
            scan.OnScanResult += (result) =>
            {
                if (System.Threading.Interlocked.Exchange(ref scanHandled, 1) == 1) return;
                scan.IsScanning = false;
                // Page navigation, the alert and the reward refresh must run on the main thread,
                // so the work is marshalled there.
                Device.BeginInvokeOnMainThread(async () =>
                {
                    await Navigation.PopModalAsync();
                    string vBarcode = result.Text;
                    // An empty barcode produces no alert and no refresh.
                    if (vBarcode != "")
                    {

                        string resultInfo = "";
                        try
                        {
                            // Only codes containing "?data=" are sent to the server together with
                            // the login ID. The server's reply, or the local "Invalid QR Code"
                            // message, is shown, and then the balance and buttons are refreshed.
                            if (vBarcode.Contains("?data="))
                            {
                                resultInfo =await globalVariable.posWcf.addRewardPointByScanQRCode(globalVariable.globleLoginUserInfo.vLoginID, vBarcode);

                            }
                            else {
                                resultInfo = "Invalid QR Code";
                            }

                            await DisplayAlert("Result", resultInfo, "Ok");
                            await displayRewardInfo();
                        }
                        catch (Exception exc)
                        {
                        }
                    }

                });
            };

            await Navigation.PushModalAsync(scan);
        }

        private async Task loadData()
        {
            try
            {
                // The spinner is visible only while loadStoreData runs.
                loadingProgressing.IsRunning = true;
                loadingProgressing.IsVisible = true;

                await globalVariable.loadStoreData();

                loadingProgressing.IsRunning = false;
                loadingProgressing.IsVisible = false;

            }
            catch (Exception exc)
            {
            }
        }




    }
}

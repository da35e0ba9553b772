/*
 * Lets the signed-in user view and edit their profile, change their password and delete their
 * account, all working on the shared login record in globalVariable.globleLoginUserInfo.
 * OnAppearing fills the fields from that record and starts a background reward-point lookup. The
 * update handlers write edited values back into the same record before sending it to the posWcf
 * service. Account deletion runs in stages: a modal password prompt, a match of the encrypted
 * entry against the stored password, then an action sheet to request or redeem an emailed one-time
 * code.
 */
using velmeTia;
using Xamarin.Forms;
using Xamarin.Forms.PlatformConfiguration;
using Xamarin.Forms.PlatformConfiguration.iOSSpecific;
using System;
using System.Threading.Tasks;
using static velmeTia.defineVariable;

namespace solvaRa.Views
{

    public partial class PageUserProfile : ContentPage
    {
        public PageUserProfile()
        {
            globalVariable.setPageSetting(this);

            InitializeComponent();
            On<iOS>().SetUseSafeArea(true); //iPhone X

            // Handlers are attached once, in the constructor, so they stay attached however many
            // times the page reappears.
            btnChangePassword.Clicked += BtnChangePassword_Clicked;
            btnUpdatePassword.Clicked += BtnUpdatePassword_Clicked;
            btnCancelUpdatePassword.Clicked += BtnCancelUpdatePassword_Clicked;
            btnUpdate.Clicked += BtnUpdate_Clicked;
            imgBtnGoBack.itemClick += ImgBtnGoBack_itemClick;
            btnDeleteAccount.Clicked += BtnDeleteAccount_Clicked;
        }

        /// <summary>
        /// Deletion only reaches the request/redeem menu after verifyPassword's check passes.
        /// </summary>
        async void BtnDeleteAccount_Clicked(object sender, EventArgs e)
        {
            await verifyPassword();
        }

        void ImgBtnGoBack_itemClick(object sender, EventArgs e)
        {
            goBack();
        }
        /// <summary>
        /// Requesting a code and redeeming it are separate choices, so the user opens this menu
        /// twice: first to have the code emailed, then to enter it. A successful delete replaces
        /// the shared login record with a fresh webLoginUser, dropping the deleted account's data,
        /// and then closes the page.
        /// </summary>
        async Task<bool> deleteAccount()
        {
            bool tempIsDelete = false;
            string[] tempList = new string[] { "Request code for delete account","Enter Code for delete account" };
            // DisplayActionSheet returns the text of the tapped button, so the result is matched
            // against the array entries; Cancel or dismissal matches neither branch and nothing
            // happens.
            string action = await DisplayActionSheet("Delete Account", "Cancel", null, tempList);
            if (action == tempList[0])
            {
                if (await globalVariable.posWcf.requestDeleteAccountOneTimeCode(globalVariable.globleLoginUserInfo.vLoginID))
                {
                    await this.DisplayAlert("Success", "Check your email for request code", "Ok");
                }
                else
                {
                    await this.DisplayAlert("Failed", "Failed for request code." + Environment.NewLine + "Try again or try it later", "Ok");
                }
            }
            else if (action == tempList[1])
            {
                string tempOneTimeCode = await this.DisplayPromptAsync("Delete Account", "Enter One Time Code", "OK", "Cancel", "One Time Code");
                // The prompt yields null on Cancel; both null and an empty entry skip the server
                // call.
                if (!String.IsNullOrEmpty(tempOneTimeCode))
                {
                    if (await globalVariable.posWcf.deleteAccount(globalVariable.globleLoginUserInfo.vLoginID, tempOneTimeCode))
                    {
                        globalVariable.globleLoginUserInfo = new webLoginUser();
                        await this.DisplayAlert("Success", "Account Deleted", "Ok");
                        goBack();
                    }
                    else
                    {
                        await this.DisplayAlert("Failed", "Failed for delete account."+Environment.NewLine+"or the code was expired."+Environment.NewLine+"Try again or try it later", "Ok");
                    }
                }

            }
            return tempIsDelete;
        }
        /// <summary>
        /// Shows PageinputString modally, set up through passDataBindingContext as a password
        /// entry. The answer is read when that page disappears: the handler casts its
        /// BindingContext to string, so the input page is expected to replace the context with the
        /// entered text, and a null context means no entry.
        /// </summary>
        async Task verifyPassword()
        {
            Xamarin.Forms.Page page = new PageinputString();
            passDataBindingContext p = new passDataBindingContext();
            p.isPassword = true;
            p.title = "Please enter your password.";
            page.BindingContext = p;
            page.Disappearing += async (sender, e) =>
            {
                if (page.BindingContext != null)
                {
                    string tempValue = (String)page.BindingContext;
                    // The stored vPassword holds the encrypted form, so the entry goes through the
                    // same mySecurity.Encrypt before the two are compared.
                    if (mySecurity.Encrypt(tempValue) == globalVariable.globleLoginUserInfo.vPassword)
                    {
                        await deleteAccount();
                    }
                    else
                    {
                        await this.DisplayAlert("Failed", "Wrong Password", "Ok");
                    }

                }
            };
            // The awaited push finishes once the modal is shown, not when it closes; the rest of
            // the flow runs in the Disappearing handler above.
            await Navigation.PushModalAsync(page);
        }

        /// <summary>
        /// The back button is disabled so a second tap cannot start another pop while this one is
        /// in progress; OnAppearing enables it again.
        /// </summary>
        void goBack()
        {
            imgBtnGoBack.IsEnabled = false;
            Navigation.PopModalAsync();
        }

        async void BtnUpdate_Clicked(object sender, EventArgs e)
        {
            await updateProfile();
        }

        void BtnCancelUpdatePassword_Clicked(object sender, EventArgs e)
        {
            setChangePasswordLayout(false);
        }

        async void BtnUpdatePassword_Clicked(object sender, EventArgs e)
        {
            // Disabling the button while the call runs keeps repeated taps from sending
            // overlapping password updates.
            btnUpdatePassword.IsEnabled = false;

            await updateChangePassword();

            btnUpdatePassword.IsEnabled = true;
        }

        /// <summary>
        /// The edited values are written into the shared record before the server call, so they
        /// stay changed locally even when the service reports an error.
        /// </summary>
        async Task<bool> updateProfile()
        {
            lblStatus.Text = "";
            if (this.txtFirstName.Text == "" || this.txtLastName.Text == "" || this.txtPhoneNo.Text == "")
            {
                lblStatus.Text = "Request First Name or Last Name or Phone No";
                return false;
            }
            globalVariable.globleLoginUserInfo.vFirstName = this.txtFirstName.Text;
            globalVariable.globleLoginUserInfo.vLastName = this.txtLastName.Text;
            // The phone number is stored after posCommonApi.getOnlyNumeric, and OnAppearing
            // formats it back for display with getPhoneFormat.
            globalVariable.globleLoginUserInfo.vPhoneNo = posCommonApi.getOnlyNumeric(this.txtPhoneNo.Text);
            var temp = await globalVariable.posWcf.updateWebUserProfileWs(globalVariable.globleLoginUserInfo);
            // A non-empty vLoginID in the returned record counts as success; otherwise its
            // vErrorMsg is shown.
            if (temp.vLoginID != "")
            {
                lblStatus.Text = "Updated Sucessed.";
                return true;
            }
            lblStatus.Text = temp.vErrorMsg;

            return false;
        }

        /// <summary>
        /// Checks run in order (login ID, old, new, confirm password), and only the first missing
        /// item is reported.
        /// </summary>
        async Task<bool> updateChangePassword()
        {
            bool isUpdate = false;
            if (globalVariable.globleLoginUserInfo.vLoginID == "")
            {
                lblChangePasswordStatus.Text = "Require Email";
                return false;
            }
            if (String.IsNullOrEmpty(txtOldPassword.Text))
            {
                lblChangePasswordStatus.Text = "Require Old Password";
                return false;
            }
            if (String.IsNullOrEmpty(txtNewPassword.Text))
            {
                lblChangePasswordStatus.Text = "Require New Password";
                return false;
            }
            if (String.IsNullOrEmpty(txtConfirmPassword.Text))
            {
                lblChangePasswordStatus.Text = "Require Confirm Password";
                return false;
            }
            // The whole record is sent to the service, so the encrypted old and new passwords are
            // placed in it before the call.
            globalVariable.globleLoginUserInfo.vOldPassword = mySecurity.Encrypt(this.txtOldPassword.Text);
            string tempPreviousPassword = globalVariable.globleLoginUserInfo.vPassword;

            if (this.txtNewPassword.Text == this.txtConfirmPassword.Text)
            {
                globalVariable.globleLoginUserInfo.vPassword = mySecurity.Encrypt(this.txtNewPassword.Text);
                webLoginUser temp = await globalVariable.posWcf.updateWebUserPasswordtWs(globalVariable.globleLoginUserInfo);
                if (temp.vLoginID != "")
                {
                    this.txtOldPassword.Text = "";
                    this.txtNewPassword.Text = "";
                    this.txtConfirmPassword.Text = "";
                    globalVariable.globleLoginUserInfo.vOldPassword = "";

                    lblChangePasswordStatus.Text = "Updated Sucessed.";
                }
                else
                {
                    // On failure vPassword goes back to its previous encrypted value, so the local
                    // record still matches what verifyPassword compares against.
                    globalVariable.globleLoginUserInfo.vPassword = tempPreviousPassword;
                    lblChangePasswordStatus.Text = temp.vErrorMsg;
                }
            }
            else
            {
                lblChangePasswordStatus.Text = "New Password is not matched";
            }
            return isUpdate;
        }

        void BtnChangePassword_Clicked(object sender, EventArgs e)
        {
            setChangePasswordLayout(true);
        }
        /// <summary>
        /// Exactly one of the two stacks is visible at a time: true shows the password form, false
        /// shows the profile form.
        /// </summary>
        void setChangePasswordLayout(Boolean initIsVisible)
        {
            if (initIsVisible)
            {
                this.sLChangePassword.IsVisible = true;
                this.sLProfile.IsVisible = false;
            }
            else
            {
                this.sLChangePassword.IsVisible = false;
                this.sLProfile.IsVisible = true;
            }
        }

        /// <summary>
        /// Runs each time the page is shown, refreshing the fields from the shared login record.
        /// </summary>
        protected override void OnAppearing()
        {
            base.OnAppearing();
            this.imgBtnGoBack.IsEnabled = true;

            this.txtUserID.Text = globalVariable.globleLoginUserInfo.vLoginID;
            this.txtFirstName.Text = globalVariable.globleLoginUserInfo.vFirstName;
            this.txtLastName.Text = globalVariable.globleLoginUserInfo.vLastName;
            this.txtPhoneNo.Text = posCommonApi.getPhoneFormat(globalVariable.globleLoginUserInfo.vPhoneNo);
            loadData();
        }
        /// <summary>
        /// The reward lookup runs on a worker task. The label updates are posted back with
        /// Device.BeginInvokeOnMainThread because UI elements must be changed on the main thread.
        /// </summary>
        private void loadData()
        {
            try
            {
                
                Task.Run(async () =>
                {
                    var reward = await globalVariable.posWcf.getReward(globalVariable.globleLoginUserInfo.vLoginID);
                    Device.BeginInvokeOnMainThread(() =>
                    {
                        // An empty vID means no reward record, so both labels are left as they
                        // are.
                        if (reward.vID != "")
                        {
                            lblRewardPoint.Text = "Total Reward Point(s): " + reward.vCurrentPoint;
                            // The redeem amount is shown only when the restaurant's flag is set;
                            // takeOrderFunction.getCouponAmountFromRewardPoint converts the points
                            // to an amount, which is then formatted as currency.
                            if (defineVariable.restaurant.vIsPrintRewardPointCostValueOnReceipt)
                            {
                                lblRewardPointRedeemAmount.Text = "Total Redeem Amount: " + velmeTia.posCommonApi.FormatCurrency(takeOrderFunction.getCouponAmountFromRewardPoint(reward.vCurrentPoint, defineVariable.restaurant));
                            }
                        }
                    });
                });
            }
            catch (Exception)
            {

            }
        }
    }
}

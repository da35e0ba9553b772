/*
 * Runs the sign-in, registration and password-email screen, shown as a modal page. Two panels,
 * slLoginIn and SlRegisterNew, share the page, and only one is visible at a time. Login and
 * registration can first refresh the store record when
 * globalVariable.globleisRequestGetStoreSetting is set. The user returned by the web service goes
 * into globalVariable.globleLoginUserInfo and into preferences. closeForm then exposes that user
 * as the page's BindingContext and pops the modal.
 */
using velmeTia;
using Plugin.LocalNotification;
using System;
using System.Threading.Tasks;
using Xamarin.Forms;
using Xamarin.Forms.PlatformConfiguration.iOSSpecific;
using Xamarin.Forms.Xaml;

namespace solvaRa.Views
{
    [XamlCompilation(XamlCompilationOptions.Compile)]
    public partial class PageLoginIn : ContentPage
    {
        public PageLoginIn()
        {
            // Applies the shared page settings before InitializeComponent creates the XAML
            // controls.
            globalVariable.setPageSetting(this);
            InitializeComponent();
            On<Xamarin.Forms.PlatformConfiguration.iOS>().SetUseSafeArea(true);

            // Each handler is attached once, here, so every button click runs its handler exactly
            // once.
            btnCancel.Clicked += BtnCancel_Clicked;
            btnLogin.Clicked += BtnLogin_Clicked;
            btnRegister.Clicked += BtnRegister_Clicked;
            btnLoginExistAccount.Clicked += BtnLoginExistAccount_Clicked;
            btnRegisterCancel.Clicked += BtnRegisterCancel_Clicked;
            btnRegisterNewAccount.Clicked += BtnRegisterNewAccount_Clicked;
            btnForgetPassword.Clicked += BtnForgetPassword_Clicked;
        }

        private async void BtnForgetPassword_Clicked(object sender, EventArgs e)
        {
            await forgotPasswordButton();
        }

        /// <summary>
        /// A null entry and an address rejected by posCommonApi.isValidEmailAddress both produce
        /// the same message. An empty string is not caught by the null test and goes to the
        /// validator instead.
        /// </summary>
        private async Task forgotPasswordButton()
        {
            if (txtUserID.Text == null)
            {
                lblStatus.Text = "Please enter valid email address.";
                await DisplayAlert("Password", lblStatus.Text, "Ok");
                return;
            }
            if (!posCommonApi.isValidEmailAddress(txtUserID.Text))
            {
                lblStatus.Text = "Please enter valid email address.";
                await DisplayAlert("Password", lblStatus.Text, "Ok");
                return;
            }

            // The button is disabled only while the service call runs. Both outcomes turn it back
            // on, so the user can try again.
            btnForgetPassword.IsEnabled = false;
            if (await globalVariable.posWcf.restEmailPassword(txtUserID.Text))
            {
                lblStatus.Text = "The password sent to your email already.";
                await DisplayAlert("Password", lblStatus.Text, "Ok");
                btnForgetPassword.IsEnabled = true;
            }
            else
            {
                lblStatus.Text = "The system failed to rest password.";
                await DisplayAlert("Password", lblStatus.Text, "Ok");
                btnForgetPassword.IsEnabled = true;
            }

            
        }

        private void BtnRegisterNewAccount_Clicked(object sender, EventArgs e)
        {
            setRegisterAccount(true);            
        }

        /// <summary>
        /// Returns true only when the service sends back a user with a non-empty vLoginID. Checks
        /// run in order: any null field, any empty field, email format, then password match. Each
        /// check stops at the first failure and puts its message in lblRegisterNewAccount.
        /// </summary>
        private async Task<bool> registerNewAccount()
        {
            bool rs = false;
            if (txtRegisterEmail.Text == null || txtRegisterPassword.Text == null || txtRegisterConfirm.Text == null ||
                txtFirstName.Text == null || txtLastName.Text == null || txtPhoneNo.Text == null)
            {
                lblRegisterNewAccount.Text = "Please enter all fields";
                rs = false;
                return rs;
            }
            if (txtRegisterEmail.Text == "" || txtRegisterPassword.Text == "" || txtRegisterConfirm.Text == "" ||
                txtFirstName.Text == "" || txtLastName.Text == "" || txtPhoneNo.Text == "")
            {
                lblRegisterNewAccount.Text = "Please enter all fields";
                rs = false;
                return rs;
            }

            
            if (!posCommonApi.isValidEmailAddress(txtRegisterEmail.Text))
            {
                // The two field checks above only set the text, while these later failures also
                // make the label visible.
                lblRegisterNewAccount.IsVisible = true;
                lblRegisterNewAccount.Text = "Please enter valid email address.";
                return rs;
            }
            if (txtRegisterPassword.Text != txtRegisterConfirm.Text)
            {
                lblRegisterNewAccount.IsVisible = true;
                lblRegisterNewAccount.Text = "The password was not matched." + System.Environment.NewLine + "Please re-enter password again.";
                return rs;
            }
            // The password is encrypted with defineVariable.mySecurity before it is sent. The
            // phone number is sent as whatever posCommonApi.getOnlyNumeric returns, and only the
            // email is trimmed.
            webLoginUser newLoginUser = new webLoginUser();
            newLoginUser.vLoginID = txtRegisterEmail.Text.Trim();
            newLoginUser.vPassword = defineVariable.mySecurity.Encrypt(txtRegisterPassword.Text);
            newLoginUser.vFirstName = txtFirstName.Text;
            newLoginUser.vLastName = txtLastName.Text;
            newLoginUser.vPhoneNo = posCommonApi.getOnlyNumeric(txtPhoneNo.Text);


            webLoginUser registerUser = await globalVariable.posWcf.registerNewAccountWs(newLoginUser);
            // An empty vLoginID marks a rejected registration, and the reason comes back in
            // vErrorMsg. On success the returned user, not the locally built one, is stored
            // globally and in preferences.
            if (registerUser.vLoginID != "")
            {
                rs = true;
                globalVariable.globleLoginUserInfo = registerUser;
                globalVariable.setPreferencesUserInfo(globalVariable.globleLoginUserInfo);
            }
            else
            {
                lblRegisterNewAccount.Text = registerUser.vErrorMsg;
                rs = false;
            }
            return rs;
        }

        private void BtnRegisterCancel_Clicked(object sender, EventArgs e)
        {
            btnRegisterCancel.IsEnabled = false;
            closeForm();
        }

        private void BtnLoginExistAccount_Clicked(object sender, EventArgs e)
        {
            setRegisterAccount(false);
        }

        private async void BtnRegister_Clicked(object sender, EventArgs e)
        {
            await registerButton();
        }

        /// <summary>
        /// The button stays disabled after success because the page closes. It is turned back on
        /// only when registration fails.
        /// </summary>
        private async Task registerButton()
        {
            btnRegister.IsEnabled = false;

            if (globalVariable.globleisRequestGetStoreSetting)
            {
                storeInfo rs = await globalVariable.posWcf.getOnlineStoreInfo(globalVariable.currentStoreID);
                // The refreshed store record replaces defineVariable.restaurant only if its
                // vXmlSetting is non-empty. An empty setting leaves the current store data in
                // place.
                if (rs.vXmlSetting != "")
                {
                    defineVariable.restaurant = rs;
                }
            }

            if (await registerNewAccount())
            {
                closeForm();
            }
            else {
                btnRegister.IsEnabled = true;
            }
        }

        /// <summary>
        /// true shows the registration panel and hides login, and false does the reverse. This way
        /// exactly one panel is visible.
        /// </summary>
        private void setRegisterAccount(bool initIsVisible)
        {
            if (initIsVisible)
            {
                SlRegisterNew.IsVisible = true;
                slLoginIn.IsVisible = false;
            }
            else {
                SlRegisterNew.IsVisible = false;
                slLoginIn.IsVisible = true;
            }
        }

        private async void BtnLogin_Clicked(object sender, EventArgs e)
        {
            await loginButton();
        }

        /// <summary>
        /// Null or empty credentials return silently, with no message and with the button still
        /// enabled. Unlike registerButton, this method assigns the refreshed store record without
        /// checking vXmlSetting.
        /// </summary>
        private async Task loginButton()
        {
            if (txtUserID.Text == null || txtPassword.Text == null)
            {
                return;
            }

            if (txtUserID.Text == "" || txtPassword.Text == "")
            {
                return;
            }
            btnLogin.IsEnabled = false;
            ActivityIndicator1.IsRunning = true;

            // check if system need to get new store Paremeter;
            if (globalVariable.globleisRequestGetStoreSetting)
            {
                defineVariable.restaurant = await globalVariable.posWcf.getOnlineStoreInfo(globalVariable.currentStoreID);
            }

            try
            {
                // If this call throws, the exception message is shown. The steps below then work
                // with whatever globleLoginUserInfo already held.
                globalVariable.globleLoginUserInfo = await globalVariable.posWcf.getWebLoginUser(txtUserID.Text, txtPassword.Text);
            }
            catch (Exception ex)
            {
                await DisplayAlert("", ex.Message, "Ok");
            }
            // Preferences are written before the result is checked, so a failed login's user
            // record is saved as well.
            globalVariable.setPreferencesUserInfo(globalVariable.globleLoginUserInfo);
            ActivityIndicator1.IsRunning = false;
            // An empty vLoginID means the login was refused, and vErrorMsg holds the text to show.
            if (globalVariable.globleLoginUserInfo.vLoginID == "")
            {
                await DisplayAlert("Failed Login", globalVariable.globleLoginUserInfo.vErrorMsg, "Ok");
                btnLogin.IsEnabled = true;

            }
            else
            {
                closeForm();
            }
        }

        private void BtnCancel_Clicked(object sender, EventArgs e)
        {
            btnCancel.IsEnabled = false;
            closeForm();
        }

        /// <summary>
        /// PopModalAsync is not awaited, so this method returns before the navigation finishes.
        /// BindingContext carries the current global user at the moment of closing.
        /// </summary>
        private void closeForm()
        {
            BindingContext = globalVariable.globleLoginUserInfo;
            Navigation.PopModalAsync();
        }
        /// <summary>
        /// The forgot-password button is shown only when the current store has
        /// vIsUseEmailForWebOrder set. Because this runs on every appearance, a store record
        /// refreshed elsewhere takes effect the next time the page shows.
        /// </summary>
        protected override void OnAppearing()
        {
            base.OnAppearing();
            if (defineVariable.restaurant.vIsUseEmailForWebOrder)
            {
                btnForgetPassword.IsVisible = true;
            }
            else {
                btnForgetPassword.IsVisible = false;
            }
        }

        /// <summary>
        /// Asks for notification permission only when notifications are disabled. It then shows one
        /// time-sensitive notification with badge number 1.
        /// </summary>
        public async Task testNotification()
        {
            if (!await LocalNotificationCenter.Current.AreNotificationsEnabled())
            {
                await LocalNotificationCenter.Current.RequestNotificationPermission();
            }

            NotificationRequest notif = new NotificationRequest
            {
                iOS = { Priority = iOSOption.iOSPriority.TimeSensitive }, BadgeNumber = 1, NotificationId = 137, Title = "Test", Description="Test Description",
                ReturningData = "Dummy data"
            };
            Random rnd = new Random();
            // The id 137 and title set in the initializer are overwritten. Each call gets a random
            // id and title in the range 0 to 999,999,999, for example "Title:48213" when Next
            // returns 48213.
            notif.NotificationId = rnd.Next(0, 1000000000);
            notif.Title = "Title:" + rnd.Next(0, 1000000000).ToString();
            await LocalNotificationCenter.Current.Show(notif);
        }

    }
}

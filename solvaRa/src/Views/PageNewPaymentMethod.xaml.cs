/*
 * Runs a modal page where the user enters or edits a payment card and saves it. When it appears,
 * it takes a paymentMethod from BindingContext into localPaymentMethod, shows its fields, then
 * clears BindingContext. Done validates the inputs, encrypts them into localPaymentMethod and
 * sends it through posWcf. On success the saved object goes back on BindingContext and the modal
 * closes; on failure the user is alerted and can retry.
 */
using System;
using System.Collections.Generic;
using Xamarin.Forms;
using Xamarin.Forms.Xaml;
using velmeTia;
using static velmeTia.defineVariable;
using Xamarin.Forms.PlatformConfiguration;
using Xamarin.Forms.PlatformConfiguration.iOSSpecific;
using Page = Xamarin.Forms.PlatformConfiguration.iOSSpecific.Page;

namespace solvaRa.Views
{
    [XamlCompilation(XamlCompilationOptions.Compile)]
    public partial class PageNewPaymentMethod : ContentPage
    {
        private paymentMethod localPaymentMethod = new paymentMethod();

        public PageNewPaymentMethod()
        {
            globalVariable.setPageSetting(this);
            InitializeComponent();
            Page.SetUseSafeArea(On<iOS>(), true);
            btnCancel.Clicked += new EventHandler(BtnCancel_Clicked);
            btnDone.Clicked += new EventHandler(BtnDone_Clicked);
            loadCombox();
        }

        /// <summary>
        /// Fills the month list with "01" to "12" and the year list with forty two-digit years
        /// starting at the current one.
        /// </summary>
        private void loadCombox()
        {
            int iYear;
            for (int iI = 1; iI <= 12; iI++)
            {
                cboExpireDateMonth.Items.Add(iI.ToString().PadLeft(2, '0'));
            }

            // Takes the last two digits of the current year, so 2025 becomes "25" and the loop
            // adds "25" through "64".
            iYear = (int)posCommonApi.Val(DateTime.Now.Year.ToString().Substring(2));
            for (int iI = 0; iI < 40; iI++)
            {
                cboExpireDateYear.Items.Add((iYear + iI).ToString().PadLeft(2, '0'));
            }
        }

        private async void BtnDone_Clicked(object sender, EventArgs e)
        {
            bool rtn = false;

            // Validation must pass first, because getfromScreen calls ToString on the combo
            // selections and would fail on a null selection.
            if (! await validTextField())
            {
                return;
            }

            // Disabled while the save is awaited so repeated taps cannot send the card twice; it
            // is turned back on only when the save is rejected.
            btnDone.IsEnabled = false;

            getfromScreen();
            rtn = await globalVariable.posWcf.savePaymentMethodAsTokenWs(localPaymentMethod);
            if (rtn)
            {
                // The saved method is left on BindingContext so it can still be reached after the
                // modal closes.
                BindingContext = localPaymentMethod;
                closeForm();
            }
            else
            {
                await DisplayAlert("Not Approved", "Please check your card infomation again", "ok");
                btnDone.IsEnabled = true;
            }
        }

        private void BtnCancel_Clicked(object sender, EventArgs e)
        {
            closeForm();
        }

        public void closeForm()
        {
            Navigation.PopModalAsync();
        }

        protected override void OnAppearing()
        {
            base.OnAppearing();
            // The card type list has to be loaded before displayToScreen, because setting
            // SelectedItem needs the items in place.
            fillCboCardType();
            // The caller must set BindingContext to a paymentMethod before the page appears.
            localPaymentMethod = BindingContext as paymentMethod;
            displayToScreen();
            // Clearing BindingContext here means a later non-null BindingContext comes only from a
            // successful save.
            BindingContext = null;
        }

        private void displayToScreen()
        {
            txtAccountNo.Text = localPaymentMethod.vAccount;
            txtCVV.Text = localPaymentMethod.vCVV;
            txtZipCode.Text = localPaymentMethod.vZipCode;
            txtCardName.Text = localPaymentMethod.vCardName;

            cboCardType.SelectedItem = localPaymentMethod.vCardType;

            txtPhoneNo.Text = posCommonApi.getPhoneFormat(localPaymentMethod.getPhoneNo());
            try
            {
                // Reads the expiry as four characters, month then year; if the value is shorter or
                // null, the exception is swallowed and both pickers stay unselected.
                cboExpireDateMonth.SelectedItem = localPaymentMethod.vExpireDate.Substring(0, 2);
                cboExpireDateYear.SelectedItem = localPaymentMethod.vExpireDate.Substring(2, 2);
            }
            catch (Exception) { }
        }

        private void fillCboCardType()
        {
            List<string> cboCardTypes = new List<string>() { "Visa", "Mastercard", "American Express", "Discover", "JCB", "Diners Club" };
            cboCardType.ItemsSource = cboCardTypes;
        }

        private void getfromScreen()
        {
            // Joins the two pickers with no separator, so "03" and "27" become "0327", while
            // validation checks the form "03/27".
            string vExpireDate = cboExpireDateMonth.SelectedItem.ToString() + cboExpireDateYear.SelectedItem.ToString();
            localPaymentMethod.vCardName = mySecurity.Encrypt(txtCardName.Text);
            localPaymentMethod.vAccount = mySecurity.Encrypt(txtAccountNo.Text);
            localPaymentMethod.vExpireDate = mySecurity.Encrypt(vExpireDate);
            localPaymentMethod.vCVV = mySecurity.Encrypt(txtCVV.Text);
            localPaymentMethod.vZipCode = mySecurity.Encrypt(txtZipCode.Text);
            // The masked number is built from the plain text before encryption, so it stays
            // readable.
            localPaymentMethod.vMaskAccount = takeOrderFunction.getHideCreditCard(txtAccountNo.Text);
            localPaymentMethod.vCardType = cboCardType.SelectedItem.ToString();
            localPaymentMethod.setPhoneNo(posCommonApi.getOnlyNumeric(txtPhoneNo.Text));
        }

        private async System.Threading.Tasks.Task<bool> validTextField()
        {
            if (txtCardName.Text == "")
            {
                await DisplayAlert("Request", "Card Name", "ok");
                return false;
            }

            if (cboCardType.SelectedIndex == -1)
            {
                await DisplayAlert("Request", "Select a Card Type", "ok");
                return false;
            }

            if (txtAccountNo.Text == "")
            {
                await DisplayAlert("Request", "Card No", "ok");
                return false;
            }

            if (cboExpireDateMonth.SelectedItem == null)
            {
                await DisplayAlert("Invalid", "Invalid Expire Date", "ok");
                return false; 
            }

            if (cboExpireDateYear.SelectedItem == null)
            {
                await DisplayAlert("Invalid", "Invalid Expire Date", "ok");
                return false;
            }

            if (!posCommonApi.isValidExpireDate(cboExpireDateMonth.SelectedItem.ToString() + "/" + cboExpireDateYear.SelectedItem.ToString()))
            {
                await DisplayAlert("Invalid", "Invalid Expire Date", "ok");
                return false;
            }

            if (txtCVV.Text == "")
            {
                await DisplayAlert("Request", "CVV", "ok");
                return false;
            }

            if (txtZipCode.Text == "")
            {
                await DisplayAlert("Request", "Zip Code", "ok");
                return false;
            }

            // Counts only the digits, so "(555) 123-4567" yields ten and passes.
            if (posCommonApi.getOnlyNumeric(txtPhoneNo.Text).Length < 10)
            {
                await DisplayAlert("Request", "Invalid Phone No", "ok");
                return false;
            }
            
            return true;
        }

        
    }
}

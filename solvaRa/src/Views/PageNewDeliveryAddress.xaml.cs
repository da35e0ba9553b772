/*
 * Modal page for entering a delivery address and saving it through the web-service call on
 * globalVariable.posWcf. On appearing, it takes its deliveryAddress from BindingContext, copies
 * the fields into the entry boxes and clears BindingContext. Done validates the boxes, copies them
 * back into the same object and saves it. On success the object is put back into BindingContext
 * before the modal is popped, while Cancel pops without touching it.
 */
using System;
using System.Threading.Tasks;
using Xamarin.Forms;
using Xamarin.Forms.PlatformConfiguration;
using Xamarin.Forms.PlatformConfiguration.iOSSpecific;
using Xamarin.Forms.Xaml;
using velmeTia;

namespace solvaRa.Views {
    [XamlCompilation(XamlCompilationOptions.Compile)]
    public partial class PageNewDeliveryAddress : ContentPage {
        /// <summary>
        /// Address being edited. OnAppearing replaces it with the object passed in through
        /// BindingContext, so edits land on the caller's instance.
        /// </summary>
        deliveryAddress localDeliveryAddress = new deliveryAddress();

        public PageNewDeliveryAddress() {
            globalVariable.setPageSetting(this);
            InitializeComponent();
            On<iOS>().SetUseSafeArea(true);
            btnCancel.Clicked += BtnCancel_Clicked;
            btnDone.Clicked += BtnDone_Clicked;

        }//constructor
        /// <summary>
        /// Checks the required boxes in order and stops at the first one equal to an empty string,
        /// showing an alert for it. The extra address line is not checked.
        /// </summary>
        async Task<bool> validTextField() {

            if (txtStreetNumber.Text=="") { await DisplayAlert("Request", "House Number", "ok"); return false; }
            if (txtStreetName.Text=="") { await DisplayAlert("Request", "Street Name", "ok"); return false; }
            
            if( txtCity.Text=="" ) { await DisplayAlert("Request", "Require City", "ok"); return false;   }
            if( txtState.Text=="") { await DisplayAlert("Request", "Require State", "ok"); return false; }
            if( txtZipCode.Text=="") { await DisplayAlert("Request", "Require Zip Code", "ok"); return false; }
            return true;
        }//validtextField
        async void BtnDone_Clicked(object sender, EventArgs e)
        {
            if (!await validTextField()) { return; }
            // Disabling Done before the awaited save stops a second tap from starting another
            // save. It is re-enabled only when the save fails.
            btnDone.IsEnabled = false;
            getfromScreen();
            if( await globalVariable.posWcf.saveDeliveryAddressWs(localDeliveryAddress)) {
                // Handing the saved object back through BindingContext lets code holding this page
                // read the result.
                BindingContext = localDeliveryAddress;
                closeForm();
            }
            else {
                await DisplayAlert("Fail to Save", "", "ok");
                btnDone.IsEnabled = true;
            }
        }//BtnDone_Clicked

        /// <summary>
        /// Copies every entry box into the address object. It must run before the save so the
        /// service receives the current text.
        /// </summary>
        void getfromScreen()
        {
            localDeliveryAddress.vStreetNumber = txtStreetNumber.Text;
            localDeliveryAddress.vStreetName= txtStreetName.Text;
            localDeliveryAddress.vAddress = txtAddress.Text;
            localDeliveryAddress.vCity = txtCity.Text;
            localDeliveryAddress.vState = txtState.Text;
            localDeliveryAddress.vZip = txtZipCode.Text;
        }//getFromScreen
        
        void displayToScreen()
        {
            txtStreetNumber.Text = localDeliveryAddress.vStreetNumber;
            txtStreetName.Text = localDeliveryAddress.vStreetName;
            txtAddress.Text= localDeliveryAddress.vAddress;
            txtCity.Text = localDeliveryAddress.vCity ;
            txtState.Text = localDeliveryAddress.vState;
            txtZipCode.Text = localDeliveryAddress.vZip;
        }//displayToScreen
        void BtnCancel_Clicked(object sender, EventArgs e)
        {
            closeForm();
        }//BtnCancel_Clicked

        /// <summary>
        /// PopModalAsync is not awaited, so closeForm returns before the page is removed.
        /// </summary>
        public void closeForm() { Navigation.PopModalAsync(); }
        protected override void OnAppearing()
        {
            base.OnAppearing();
            localDeliveryAddress = (BindingContext as deliveryAddress);
            displayToScreen();
            // After this, BindingContext stays null unless a successful save sets it again.
            BindingContext = null;


        }//onAppearing
    }//class
}//namespace

using System;

using Xamarin.Forms;
using Xamarin.Forms.PlatformConfiguration;
using Xamarin.Forms.PlatformConfiguration.iOSSpecific;
using Xamarin.Forms.Xaml;

namespace solvaRa.Views
{
    // Shows the signed-in customer's ID as a QR code, for the store to scan to add or redeem reward points
    // (BindingContext 1: redeem).
    [XamlCompilation(XamlCompilationOptions.Compile)]
    public partial class PageMyID : ContentPage
    {
        public PageMyID()
        {
            globalVariable.setPageSetting(this);
            InitializeComponent();
            On<iOS>().SetUseSafeArea(true);

            btnClose.Clicked += BtnClose_Clicked;
        }

        protected override void OnAppearing()
        {
            base.OnAppearing();

            if (BindingContext is int tempType && tempType == 1)
            {
                lblTitle.Text = "Redeem Points At Store";
            }
            lblLoginID.Text = globalVariable.globleLoginUserInfo.vLoginID;
            imgQrCode.BarcodeValue = globalVariable.globleLoginUserInfo.vLoginID;
        }

        private async void BtnClose_Clicked(object sender, EventArgs e)
        {
            await Navigation.PopModalAsync();
        }
    }
}

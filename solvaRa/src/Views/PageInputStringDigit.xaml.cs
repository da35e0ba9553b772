using System;
using System.Threading.Tasks;

using Xamarin.Forms;
using Xamarin.Forms.PlatformConfiguration;
using Xamarin.Forms.PlatformConfiguration.iOSSpecific;
using Xamarin.Forms.Xaml;

namespace solvaRa.Views
{
    // Asks for a number (a tip may also be a percentage); the number typed is left in globalVariable.globleInputString, "" when cancelled.
    [XamlCompilation(XamlCompilationOptions.Compile)]
    public partial class PageInputStringDigit : ContentPage
    {
        public PageInputStringDigit()
        {
            globalVariable.setPageSetting(this);

            InitializeComponent();
            On<iOS>().SetUseSafeArea(true);

            globalVariable.globleInputString = "";

            btnCancel.Clicked += BtnCancel_Clicked;
            btnConfirm.Clicked += BtnConfirm_Clicked;
            btnPercentage.Clicked += BtnPercentage_Clicked;
            txtInputString.Completed += TxtInputString_Completed;
        }

        async void TxtInputString_Completed(object sender, EventArgs e)
        {
            await enterInput();
        }

        async void BtnConfirm_Clicked(object sender, EventArgs e)
        {
            await enterInput();
        }

        void BtnPercentage_Clicked(object sender, EventArgs e)
        {
            txtInputString.Text = (txtInputString.Text ?? "").Replace("%", "") + "%";
        }

        async Task enterInput()
        {
            globalVariable.globleInputString = txtInputString.Text ?? "";
            await Navigation.PopModalAsync();
        }

        async void BtnCancel_Clicked(object sender, EventArgs e)
        {
            globalVariable.globleInputString = "";
            await Navigation.PopModalAsync();
        }

        protected override void OnAppearing()
        {
            base.OnAppearing();

            if (BindingContext != null)
            {
                passDataBindingContext tempPassData = (passDataBindingContext)BindingContext;
                lblTitle.Text = tempPassData.title;
                btnPercentage.IsVisible = tempPassData.isShowPercentage;

                BindingContext = null;
                txtInputString.Focus();
            }
        }
    }
}

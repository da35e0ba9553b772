/*
 * Shows a modal prompt for one line of text. On appearing it takes the title and password masking
 * from a passDataBindingContext in BindingContext, then clears it; Enter or Confirm puts the typed
 * string into BindingContext and closes the modal, while Cancel just closes it.
 */
using System;
using System.Threading.Tasks;

using Xamarin.Forms;
using Xamarin.Forms.PlatformConfiguration;
using Xamarin.Forms.PlatformConfiguration.iOSSpecific;
using Xamarin.Forms.Xaml;



namespace solvaRa.Views
{
    [XamlCompilation(XamlCompilationOptions.Compile)]
    public partial class PageinputString : ContentPage
    {
        public PageinputString()
        {
            //For clase nativeGlobalMessage.cs
            //if this command is not set, the function not work to display the message.
            globalVariable.setPageSetting(this);

            InitializeComponent();
            On<iOS>().SetUseSafeArea(true);

            //設定button事件
            btnCancel.Clicked += BtnCancel_Clicked;
            // Confirm and the entry's Enter (Completed) both go through enterInput.
            btnConfirm.Clicked += BtnConfirm_Clicked;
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

        async Task enterInput()
        {
            //回傳輸入字串
            BindingContext = txtInputString.Text;
            //關閉此畫面
            await Navigation.PopModalAsync();
           
        }

        /// <summary>
        /// Cancel writes nothing, so BindingContext stays null when OnAppearing cleared a supplied
        /// context.
        /// </summary>
        async void BtnCancel_Clicked(object sender, EventArgs e)
        {
            //關閉此畫面
            await Navigation.PopModalAsync();
        }

        protected override async void OnAppearing()
        {
            base.OnAppearing();

            // Emptied on every appearance so an earlier entry is not shown again.
            txtInputString.Text = "";

            if (BindingContext != null)
            {
                
               // BindingContext must be a passDataBindingContext here; any other non-null value
               // makes this cast throw.
               passDataBindingContext t = (passDataBindingContext)BindingContext;
                lblTitle.Text =  t.title;
                txtInputString.IsPassword = t.isPassword;
            
                //清除上一次資料記錄
                BindingContext = null;

                //延遲0.1秒
                await Task.Delay(100);

                //set focus
                txtInputString.Focus();
            }

        }
    }
}

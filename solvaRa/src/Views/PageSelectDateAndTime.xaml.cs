/*
 * Lets the user pick a date and time, stores the choice as a string in the shared
 * globalVariable.globleInputString, and returns to the previous page. Confirm builds that string,
 * moves a past time up to the server time, and leaves the page only if the time passes the web
 * order validation. Cancel clears the shared string and leaves.
 */
namespace solvaRa.Views
{
    using velmeTia;
    using System;
    using Xamarin.Forms;
    using Xamarin.Forms.Xaml;
    using solvaRa.Views;

    [XamlCompilation(XamlCompilationOptions.Compile)]
    public partial class PageSelectDateAndTime : ContentPage
    {
        public PageSelectDateAndTime()
        {
            globalVariable.setPageSetting(this);
            InitializeComponent();
            Xamarin.Forms.PlatformConfiguration.iOSSpecific.Page.SetUseSafeArea(this.On<Xamarin.Forms.PlatformConfiguration.iOS>(), true);
            this.btnCancel.Clicked += this.BtnCancel_Clicked;
            this.btnConfirmDateAndTime.Clicked += this.BtnConfirmDateAndTime_Clicked;
            // The pickers start at the device's current date and time of day.
            this.dPPickDate.Date = DateTime.Now.Date;
            this.tpTime.Time = DateTime.Now.TimeOfDay;
        }

        private async void BtnConfirmDateAndTime_Clicked(object sender, EventArgs e)
        {
            DateTime tempDateTime; returnData tempReturnData;
            // The date and the TimeOfDay text are joined and parsed back by Convert.ToDateTime
            // below, so this format must parse in the current culture.
            globalVariable.globleInputString = posCommonApi.FormatDateTime(this.dPPickDate.Date, posCommonApi.DateFormat.ShortDate) + " " + this.tpTime.Time.ToString();
            tempReturnData = new returnData();
            tempDateTime = Convert.ToDateTime(globalVariable.globleInputString);
            DateTime localTime = await globalVariable.posWcf.getServerTime(
                defineVariable.restaurant.vWebOrderTimeZone);
            // A negative minute difference replaces the picked time with the server time and
            // rewrites the shared string to match.
            if (posCommonApi.DateDiff(posCommonApi.DateInterval.Minute, localTime, tempDateTime) < 0)
            {
                tempDateTime = localTime;
                globalVariable.globleInputString = tempDateTime.ToString();
            }
            if (await globalVariable.isValidWebOrderSelectTime(defineVariable.restaurant, tempDateTime, tempReturnData))
            {
                // Disabling the button stops a second tap from popping again while PopAsync is
                // awaited.
                this.btnConfirmDateAndTime.IsEnabled = false;
                await this.Navigation.PopAsync();
            }
            else
            {
                // vMsg is the message the validation call filled in.
                await DisplayAlert("Invalided", tempReturnData.vMsg, "Ok");
            }
        }

        private async void BtnCancel_Clicked(object sender, EventArgs e)
        {
            globalVariable.globleInputString = "";
            this.btnCancel.IsEnabled = false;
            await this.Navigation.PopAsync();
        }

        protected override void OnAppearing()
        {
            base.OnAppearing();
            // Hides the Shell tab bar while this page is shown.
            Shell.SetTabBarIsVisible(this, false);
        }
    }
}

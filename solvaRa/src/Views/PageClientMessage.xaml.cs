/*
 * Modal page that shows a client message record and sends the user's edited request text through a
 * web service call. OnAppearing takes the record from BindingContext into a field, fills the
 * entries and clears BindingContext. Done then copies the request text into that field and sends
 * it. A caller must set a clientMessage as BindingContext before the page appears.
 */
using velmeTia;
using System;
using System.Threading.Tasks;
using Xamarin.Forms;
using Xamarin.Forms.PlatformConfiguration;
using Xamarin.Forms.PlatformConfiguration.iOSSpecific;
using Xamarin.Forms.Xaml;

namespace solvaRa.Views
{
    [XamlCompilation(XamlCompilationOptions.Compile)]
    public partial class PageClientMessage : ContentPage
    {
        clientMessage localClientMessage;
        public PageClientMessage()
        {
            globalVariable.setPageSetting(this);
            InitializeComponent();
            this.On<iOS>().SetUseSafeArea(true);
            btnCancel.Clicked += BtnCancel_Clicked;
            btnDone.Clicked += BtnDone_Clicked;
        }

        private async void BtnDone_Clicked(object sender, EventArgs e)
        {
            await addclientMessage();
        }

        private async Task addclientMessage()
        {
            // Disabled while the send is pending so repeated taps cannot start a second send; it
            // is enabled again after either outcome.
            btnDone.IsEnabled = false;
            localClientMessage.vRequestMessage = txtRequestMessage.Text;

            if (await globalVariable.posWcf.saveClientMessageWs(localClientMessage))
            {
                // Puts the sent record back as BindingContext, which OnAppearing had cleared.
                BindingContext = localClientMessage;
                await DisplayAlert("Message Sent", "", "ok");
                closeForm();
            }
            else {
                await DisplayAlert("Fail to Send and Try Again", "", "ok");
            }
            btnDone.IsEnabled = true;
        }

        private void BtnCancel_Clicked(object sender, EventArgs e)
        {
            closeForm();
        }
        public void closeForm()
        {
            // Not awaited, so closeForm returns before the modal page is removed.
            Navigation.PopModalAsync();
        }

        protected override void OnAppearing()
        {
            base.OnAppearing();
            // The cast throws if BindingContext is not a clientMessage. Clearing it afterwards
            // means a later reappearance with no new context keeps the current entries.
            if (BindingContext != null)
            {
                localClientMessage = (clientMessage)BindingContext;
                displayClientMessage();
                BindingContext = null;
            }
        }

        private void displayClientMessage()
        {
            txtTitle.Text = localClientMessage.vTitle;
            txtFirstName.Text = localClientMessage.vFirstName;
            txtLastName.Text = localClientMessage.vLastName;
            // Only the request text is read back when sending, so these fields are shown for
            // display only.
            txtPhoneNo.Text = posCommonApi.getPhoneFormat(localClientMessage.vPhoneNo);
            txtRequestMessage.Text = localClientMessage.vRequestMessage;
        }
    }
}

/*
 * Shows one image full screen on a modal page: imageTapped puts the tapped Image's source in a new
 * page's BindingContext and pushes it, OnAppearing copies that context into img, and the cancel
 * button pops the page.
 */
using System;
using Xamarin.Forms;
using Xamarin.Forms.PlatformConfiguration;
using Xamarin.Forms.PlatformConfiguration.iOSSpecific;
using Xamarin.Forms.Xaml;
using Xamarin.Forms.Internals;

namespace solvaRa.Views
{
    [XamlCompilation(XamlCompilationOptions.Compile)]
    public partial class PageFullImage : ContentPage
    {
        public PageFullImage()
        {
            globalVariable.setPageSetting(this);
            
            InitializeComponent();
            this.On<iOS>().SetUseSafeArea(true);

            btnCancel.Clicked += BtnCancel_Clicked;

        }

        // Shows the picture tapped (an Image's tap handler) full screen.
        public static async void imageTapped(object sender, EventArgs e)
        {
            PageFullImage tempPage = new PageFullImage();
            // The sender must be an Image, because both its Source and its Navigation are used.
            tempPage.BindingContext = (sender as Image).Source;
            await (sender as Image).Navigation.PushModalAsync(tempPage);
        }

        void BtnCancel_Clicked(object sender, EventArgs e)
        {
            
            (sender as Button).IsEnabled = false;
            
            // The button is disabled first so repeated taps cannot start a second pop.
            Navigation.PopModalAsync();
        }

        protected override void OnAppearing()
        {
            base.OnAppearing();

            
            // A context that is neither an ImageSource nor a string makes the cast throw; the
            // exception is swallowed and img keeps its source.
            try
            {
                // Content inherits the page's BindingContext, which imageTapped set.
                if (this.Content.BindingContext is ImageSource)
                {
                    img.Source = this.Content.BindingContext as ImageSource;
                }
                else
                {
                    img.Source = (string)this.Content.BindingContext;
                }
            }
            catch (Exception)
            {

            }

        }
    }
}

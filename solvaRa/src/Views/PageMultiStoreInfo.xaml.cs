using System;
using System.Collections.ObjectModel;
using System.Threading.Tasks;
using velmeTia;

using Xamarin.Forms;
using Xamarin.Forms.PlatformConfiguration;
using Xamarin.Forms.PlatformConfiguration.iOSSpecific;
using Xamarin.Forms.Xaml;

namespace solvaRa.Views
{
    // Lists the store's locations; the one tapped is left in BindingContext (null when cancelled).
    [XamlCompilation(XamlCompilationOptions.Compile)]
    public partial class PageMultiStoreInfo : ContentPage
    {
        public ObservableCollection<itemDisplay> listItemDisplay = new ObservableCollection<itemDisplay>();

        public PageMultiStoreInfo()
        {
            globalVariable.setPageSetting(this);
            InitializeComponent();
            On<iOS>().SetUseSafeArea(true);

            lvStore.ItemsSource = listItemDisplay;
            lvStore.ItemTapped += LvStore_ItemTapped;
            txtSearch.SearchButtonPressed += TxtSearch_SearchButtonPressed;
            btnCancel.Clicked += BtnCancel_Clicked;
        }

        protected override async void OnAppearing()
        {
            base.OnAppearing();

            if (defineVariable.restaurant.vIsShowAllMultiStoreLocationOnPageLoad && listItemDisplay.Count == 0)
            {
                await loadStore("");
            }
        }

        private async void TxtSearch_SearchButtonPressed(object sender, EventArgs e)
        {
            await loadStore(txtSearch.Text ?? "");
        }

        private async Task loadStore(string initSearchText)
        {
            loadingProgressing.IsRunning = true;
            loadingProgressing.IsVisible = true;

            listItemDisplay.Clear();
            foreach (multiStoreInfo tempStore in await globalVariable.posWcf.getAllMultiStoreInfo(initSearchText: initSearchText))
            {
                itemDisplay tempItemDisplay = new itemDisplay(tempStore);
                tempItemDisplay.vText = tempStore.vTitle;
                tempItemDisplay.vText1 = tempStore.vAddressNumber + " " + tempStore.vStreetName + ", " + tempStore.vCity + " " + tempStore.vState + " " + tempStore.vZipCode;
                tempItemDisplay.vText2 = tempStore.vPhone1;
                listItemDisplay.Add(tempItemDisplay);
            }

            loadingProgressing.IsRunning = false;
            loadingProgressing.IsVisible = false;
        }

        private async void LvStore_ItemTapped(object sender, ItemTappedEventArgs e)
        {
            BindingContext = ((itemDisplay)e.Item).vObjItem;
            await Navigation.PopModalAsync();
        }

        private async void BtnCancel_Clicked(object sender, EventArgs e)
        {
            BindingContext = null;
            await Navigation.PopModalAsync();
        }
    }
}

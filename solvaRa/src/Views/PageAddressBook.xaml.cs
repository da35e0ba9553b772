/*
 * Shows the logged-in user's delivery addresses and lets them either choose a default address or
 * open an address in an editor. The page switches between two modes held in localSelectMode: 1 is
 * edit mode, and any other value is default-selection mode. displaySelectIcon applies the current
 * mode to the header icons and to every row. loadData fetches the addresses through
 * globalVariable.posWcf and rebuilds listItemDisplay, the list view's source, on the main thread.
 * It runs each time the page appears, and again when an editor page closes with a non-null binding
 * context.
 */
using solvaRa;
using solvaRa.Views;
using velmeTia;
using System.Threading.Tasks;
using Xamarin.Forms;
using Xamarin.Forms.PlatformConfiguration;
using Xamarin.Forms.Xaml;
using System.Collections.ObjectModel;
using System;

namespace solvaRa.Views
{
    [XamlCompilation(XamlCompilationOptions.Compile)]
    public partial class PageAddressBook : ContentPage
    {
        /// <summary>
        /// A value of 1 means tapping a row opens it for editing; any other value means tapping a
        /// row makes it the default address.
        /// </summary>
        public int localSelectMode;
        /// <summary>
        /// Bound once as the list view's ItemsSource, so it is cleared and refilled in place rather
        /// than replaced.
        /// </summary>
        public ObservableCollection<itemDisplay> listItemDisplay = new ObservableCollection<itemDisplay>();

        public PageAddressBook()
        {
            globalVariable.setPageSetting(this);

            InitializeComponent();
            Xamarin.Forms.PlatformConfiguration.iOSSpecific.Page.SetUseSafeArea(On<iOS>(), true);

            btnAddAnotherAddress.Clicked += BtnAddAnotherAddress_Clicked;
            btnDone.Clicked += BtnDone_Clicked;
            imgBtnGoBack.itemClick += ImgBtnGoBack_itemClick;
            lvAddress.ItemsSource = listItemDisplay;
            lvAddress.ItemSelected += LvAddress_ItemSelected;
            imgBtnEdit.itemClick += ImgBtnEdit_itemClick;
            imgBtnLocation.itemClick += ImgBtnLocation_itemClick;
        }

        /// <summary>
        /// Returns to default-selection mode; the location icon is shown only while in edit mode,
        /// so it serves as the way back.
        /// </summary>
        private void ImgBtnLocation_itemClick(object sender, System.EventArgs e)
        {
            localSelectMode = 0;

            displaySelectIcon();
        }

        private void ImgBtnEdit_itemClick(object sender, System.EventArgs e)
        {
            localSelectMode = 1;

            displaySelectIcon();
        }

        /// <summary>
        /// In edit mode every row shows its action button and hides its tick. Otherwise the action
        /// button is hidden and a tick is shown only on rows whose vIsCheck is set.
        /// </summary>
        private void displaySelectIcon()
        {
            if(localSelectMode == 1)
            {
                imgBtnLocation.IsVisible = true;
                imgBtnEdit.IsVisible = false;

                foreach (itemDisplay iDisplay in listItemDisplay)
                {
                    iDisplay.vIsVisibleCheckButton = false;
                    iDisplay.vIsVisibleButton = true;                    
                }
            }
            else
            {
                imgBtnLocation.IsVisible = false;
                imgBtnEdit.IsVisible = true;

                foreach (itemDisplay iDisplay in listItemDisplay)
                {
                    iDisplay.vIsVisibleButton = false;

                    if (iDisplay.vIsCheck)
                    {

                        iDisplay.vIsCheck = true;
                        iDisplay.vIsVisibleCheckButton = true;
                    }
                    else
                    {
                        iDisplay.vIsCheck = false;
                        iDisplay.vIsVisibleCheckButton = false;
                    }
                }
            }
        }

        private async void LvAddress_ItemSelected(object sender, SelectedItemChangedEventArgs e)
        {
            itemDisplay tempItemDisplay = e.SelectedItem as itemDisplay;
            if (tempItemDisplay != null)
            {
                if (localSelectMode == 1)
                {
                    Page tempPage = new PageNewDeliveryAddress();
                    // The editor gets the row's own address object as its binding context. When
                    // the editor closes with a non-null context, the list is reloaded and the
                    // current mode is reapplied.
                    tempPage.BindingContext = tempItemDisplay.vObjItem;

                    tempPage.Disappearing += (sender2, e2) => {
                        if (tempPage.BindingContext != null)
                        {
                            loadData();
                            displaySelectIcon();
                        }
                    };

                    await Navigation.PushModalAsync(tempPage);
                }
                else
                {
                    // The tick still moves to the tapped row after a failed call; the alert only
                    // reports the failure.
                    if (!await setDefaultDeliveryAddress(tempItemDisplay.vObjItem as deliveryAddress))
                    {
                        await DisplayAlert("Update Fail","Fail to set Default Address","Ok");
                    }

                    // Clearing every tick before setting one leaves exactly one row marked as the
                    // default.
                    foreach (itemDisplay iDisplay in listItemDisplay)
                    {
                        iDisplay.vIsCheck = false;
                        iDisplay.vIsVisibleCheckButton = false;
                    }

                    tempItemDisplay.vIsCheck = true;
                    tempItemDisplay.vIsVisibleCheckButton = true;

                }

            }

            // Resetting the selection lets the same row be tapped again, because ItemSelected
            // fires only when the selection changes.
            lvAddress.SelectedItem = null;
        }

        private void ImgBtnGoBack_itemClick(object sender, System.EventArgs e)
        {
            imgBtnGoBack.IsEnabled = false;

            closeForm();
        }

        private async Task<bool> setDefaultDeliveryAddress(deliveryAddress initDeliveryAddress)
        {
            return await globalVariable.posWcf.setDeliveryAddressDefaultAddress(initDeliveryAddress);
        }

        private void BtnDone_Clicked(object sender, System.EventArgs e)
        {
            // Disabled before popping, so a second tap cannot start a second close while the page
            // is leaving.
            btnDone.IsEnabled = false;

            closeForm();
        }

        private void BtnAddAnotherAddress_Clicked(object sender, System.EventArgs e)
        {
            // Re-enabled in the Disappearing handler below, so only one editor can be opened from
            // this button at a time.
            btnAddAnotherAddress.IsEnabled = false;

            Page tempPage = new PageNewDeliveryAddress();

            deliveryAddress newDeliveryAddress = new deliveryAddress();
            // Substring(0,1) needs a login ID of at least one character.
            newDeliveryAddress.vID = posCommonApi.buildNewID(globalVariable.globleLoginUserInfo.vLoginID.Substring(0,1),"");
            newDeliveryAddress.vCustomerID = globalVariable.globleLoginUserInfo.vLoginID;

            // For example, with an empty list the new address starts with vIsUseDefault set true,
            // which makes a user's first address the default.
            if (listItemDisplay.Count == 0)
            {
                newDeliveryAddress.vIsUseDefault = true;
            }

            tempPage.BindingContext = newDeliveryAddress;

            tempPage.Disappearing += (sender2, e2) =>
            {
                if (tempPage.BindingContext != null)
                {
                    // After an address is added, the page goes back to default-selection mode
                    // before it reloads.
                    localSelectMode = 0;

                    loadData();

                }

                btnAddAnotherAddress.IsEnabled = true;
            };

            Navigation.PushModalAsync(tempPage);
        }

        public void closeForm()
        {
            Navigation.PopModalAsync();
        }

        protected override void OnAppearing()
        {
            base.OnAppearing();
            loadData();
        }

        private void loadData()
        {           

            try
            {
                // The fetch runs on a background task. The bound collection is changed only inside
                // BeginInvokeOnMainThread.
                Task.Run(async () => {
                    var getAddress = await globalVariable.posWcf.getListDeliveryAddress(globalVariable.globleLoginUserInfo.vLoginID);

                    Device.BeginInvokeOnMainThread(() =>
                    {
                        listItemDisplay.Clear();

                        foreach (deliveryAddress item in getAddress)
                        {
                            listItemDisplay.Add(new itemDisplay(item, 90, 90, "",90,90,false, null, "logo.png"));
                        }

                        // Rows are rebuilt on every load, so edit mode has to be reapplied to
                        // them; in default-selection mode the rows keep the state they were built
                        // with.
                        if (localSelectMode == 1)
                        {
                             displaySelectIcon();
                        }
                    });

                });
               
            }
            catch (System.Exception)
            {
            }
        }
    }
}

/*
 * Shows the logged-in user's saved payment methods in a list, where tapping a row either makes it
 * the default or, in delete mode, offers to remove it. A modal page opened from here adds another
 * card. The mode field is shared by the header icons, the list's selection handler and the reload
 * routine, and displaySelectIcon redraws the row flags and icons to match it. loadData fetches
 * methods from the remote service on a background task and rebuilds the bound collection on the
 * main thread, each time the page appears and after a delete or add.
 */
using System;
using System.Collections.ObjectModel;
using System.Threading.Tasks;
using Xamarin.Forms;
using Xamarin.Forms.PlatformConfiguration;
using Xamarin.Forms.PlatformConfiguration.iOSSpecific;
using Xamarin.Forms.Xaml;
using velmeTia;
using Page = Xamarin.Forms.Page;

namespace solvaRa.Views
{
    [XamlCompilation(XamlCompilationOptions.Compile)]
    public partial class PagePaymentMethods : ContentPage
    {
        /// <summary>
        /// Bound once as the list's ItemsSource, so clearing and refilling this same instance
        /// updates the view without rebinding.
        /// </summary>
        public ObservableCollection<itemDisplay> listItemDisplay = new ObservableCollection<itemDisplay>();
        /// <summary>
        /// 1 means a tap asks to delete the row. Every check here compares against 1, so any other
        /// value acts as the default-selection mode.
        /// </summary>
        public int localSelectMode = 0;

        public PagePaymentMethods()
        {
            globalVariable.setPageSetting(this);
            InitializeComponent();
            
            On<iOS>().SetUseSafeArea(true);
           
            imgBtnGoBack.itemClick += ImgBtnGoBack_itemClick;
            btnAddAnotherCard.Clicked += BtnAddAnotherCard_Clicked;
            btnDone.Clicked += BtnDone_Clicked;
            imgBtnSelect.itemClick += ImgBtnSelect_itemClick;
            imgBtnDel.itemClick += ImgBtnDel_itemClick;
            lvPaymentMethod.ItemSelected += LvPaymentMethod_ItemSelected;
            lvPaymentMethod.ItemsSource = listItemDisplay;

        }

        private async void LvPaymentMethod_ItemSelected(object sender, SelectedItemChangedEventArgs e)
        {
            itemDisplay tempItemDisplay = e.SelectedItem as itemDisplay;
            if (tempItemDisplay != null)
            {
                if (localSelectMode == 1)
                {
                    paymentMethod tempPaymentMethod = tempItemDisplay.vObjItem as paymentMethod;
                    // The action sheet returns the tapped button's text, so only an exact "Delete"
                    // proceeds. Cancel or dismissal leaves everything unchanged.
                    if (await DisplayActionSheet($"Delete {tempItemDisplay.vText}", "Cancel", "", "Delete") == "Delete")
                    {
                        // The list is reloaded only when the service reports success; a failed
                        // delete shows nothing.
                        if (await globalVariable.posWcf.deletePaymentMethod(tempPaymentMethod.vID, tempPaymentMethod.vCustomerID))
                        {
                            loadData();
                        }
                    }
                }
                else
                {
                    // The checkmarks below move to the tapped row whether or not this call
                    // succeeded.
                    if (await setDefaultPaymentMethod(tempItemDisplay.vObjItem as paymentMethod) == false)
                    {
                        await DisplayAlert("Update Fail", $"Fail to set Default Payment", "Ok");
                    }
                    foreach (itemDisplay tempItem in listItemDisplay)
                    {
                        tempItem.vIsCheck = false;
                        tempItem.vIsVisibleCheckButton = false;
                    }
                    tempItemDisplay.vIsCheck = true;
                    tempItemDisplay.vIsVisibleCheckButton = true;
                }
            }
            // Clearing the selection lets the same row be tapped again. It also raises
            // ItemSelected with a null item, which the null check above ignores.
            lvPaymentMethod.SelectedItem = null;
        }

        private void ImgBtnDel_itemClick(object sender, EventArgs e)
        {
            localSelectMode = 1;
            displaySelectIcon();
        }

        private void ImgBtnSelect_itemClick(object sender, EventArgs e)
        {
            localSelectMode = 0;
            displaySelectIcon();
        }

        private void BtnAddAnotherCard_Clicked(object sender, EventArgs e)
        {
            string localProfileID = "";
            try
            {
                // The new card reuses the customer profile id of the first existing method. With
                // no methods, or if the cast or lookup throws, it stays empty.
                if (listItemDisplay.Count > 0)
                {
                    localProfileID = (listItemDisplay[0].vObjItem as paymentMethod).getCustomerProfileId();
                }
            }
            catch (Exception)
            {

            }

            // Kept disabled until the modal page disappears, so the add page cannot be opened
            // twice.
            btnAddAnotherCard.IsEnabled = false;
            Page tempPage = new PageNewPaymentMethod();
            paymentMethod localPaymentMethod = new paymentMethod();
            // This line is outside the try, so an empty login ID makes Substring throw here.
            localPaymentMethod.vID = posCommonApi.buildNewID(globalVariable.globleLoginUserInfo.vLoginID.Substring(0, 1), "");
            localPaymentMethod.vCustomerID = globalVariable.globleLoginUserInfo.vLoginID;
            localPaymentMethod.setPhoneNo(globalVariable.globleLoginUserInfo.vPhoneNo);
            localPaymentMethod.setCustomerProfileId(localProfileID);
            // With no saved methods, the first card added becomes the default.
            if (listItemDisplay.Count == 0)
            {
                localPaymentMethod.vIsUseDefault = true;
            }

            tempPage.BindingContext = localPaymentMethod;
            tempPage.Disappearing += (sender2, e2) =>
            {
                // The list is refreshed and delete mode reset only if the add page still has a
                // BindingContext when it closes.
                if (tempPage.BindingContext != null)
                {
                    localSelectMode = 0;
                    loadData();
                }
                btnAddAnotherCard.IsEnabled = true;
            };

            // The push is not awaited, so the handler returns before the modal page is shown.
            Navigation.PushModalAsync(tempPage);
        }

        private void ImgBtnGoBack_itemClick(object sender, EventArgs e)
        {
            imgBtnGoBack.IsEnabled = false;
            closeForm();
        }

        private void BtnDone_Clicked(object sender, EventArgs e)
        {
            btnDone.IsEnabled = false;
            closeForm();
        }

        /// <summary>
        /// Delete mode shows per-row buttons and hides the checkmarks. Select mode hides the row
        /// buttons and shows a checkmark only on rows whose vIsCheck is set.
        /// </summary>
        private void displaySelectIcon()
        {
            if (localSelectMode == 1)
            {
                imgBtnSelect.IsVisible = true;
                imgBtnDel.IsVisible = false;

                foreach (itemDisplay tempItemDisplay in listItemDisplay)
                {
                    tempItemDisplay.vIsVisibleCheckButton = false;
                    tempItemDisplay.vIsVisibleButton = true;
                }

            }
            else
            {
                imgBtnSelect.IsVisible = false;
                imgBtnDel.IsVisible = true;

                foreach (itemDisplay tempItemDisplay in listItemDisplay)
                {
                    tempItemDisplay.vIsVisibleButton = false;
                    if (tempItemDisplay.vIsCheck)
                    {
                        tempItemDisplay.vIsCheck = true;
                        tempItemDisplay.vIsVisibleCheckButton = true;
                    }
                    else
                    {
                        tempItemDisplay.vIsCheck = false;
                        tempItemDisplay.vIsVisibleCheckButton = false;
                    }
                }
            }
        }

        /// <summary>
        /// Used by both the back icon and Done. Each disables its own control first so the pop is
        /// not requested twice.
        /// </summary>
        public void closeForm()
        {
            Navigation.PopModalAsync();
        }

        protected override void OnAppearing()
        {
            base.OnAppearing();
            // Reloads from the service on every appearance.
            loadData();
        }

        private async Task<bool> setDefaultPaymentMethod(paymentMethod initPaymentMethod)
        {
            return await globalVariable.posWcf.setPaymentMethodDefaultPayment(initPaymentMethod);
        }

        private void loadData()
        {
            try
            {
                // The task is not awaited, so the catch below covers only scheduling. Exceptions
                // from the service call stay inside the task.
                Task.Run(async () =>
                {
                    var paymentMethods = await globalVariable.posWcf.getListPaymentMethod(globalVariable.globleLoginUserInfo.vLoginID);

                    // The collection is bound to the UI, so it is cleared and refilled on the main
                    // thread.
                    Device.BeginInvokeOnMainThread(() =>
                    {
                        listItemDisplay.Clear();
                        foreach (paymentMethod tempPaymentMethod in paymentMethods)
                        {
                            listItemDisplay.Add(new itemDisplay(tempPaymentMethod, 90, 90, "", 90, 90, false, null, "logo.png"));
                        }

                        // New rows are built with default flags, so delete mode has to reapply its
                        // row buttons after a reload.
                        if (localSelectMode == 1)
                        {
                            displaySelectIcon();
                        }

                    }
                    );
                });
            }
            catch(Exception)
            {

            }
        }
    }
}

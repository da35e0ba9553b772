/*
 * Shows the logged-in user's order history in a list and closes the modal page when the back
 * button is tapped. Each time the page appears, it re-enables the back button and clears the list.
 * It then fetches orders on a background task and adds one display row per order on the main
 * thread while a spinner runs. Tapping a row shows an alert with that order's details and clears
 * the selection.
 */
using System;
using System.Collections.ObjectModel;
using System.Collections.Generic;
using System.Threading.Tasks;
using Xamarin.Forms;
using Xamarin.Forms.Xaml;
using velmeTia;

namespace solvaRa.Views
{
    [XamlCompilation(XamlCompilationOptions.Compile)]
    public partial class PageOrderHistory : ContentPage
    {
        /// <summary>
        /// Bound as the list's ItemsSource in the constructor, so rows added or cleared here show
        /// up in the list directly; additions are queued on the main thread.
        /// </summary>
        public ObservableCollection<itemDisplay> listItemDisplay = new ObservableCollection<itemDisplay>();

        public PageOrderHistory()
        {
            globalVariable.setPageSetting(this);
            InitializeComponent();
            Xamarin.Forms.PlatformConfiguration.iOSSpecific.Page.SetUseSafeArea(On<Xamarin.Forms.PlatformConfiguration.iOS>(), true);
            lvOrderHistory.ItemsSource = listItemDisplay;
            lvOrderHistory.ItemSelected += LvOrderHistory_ItemSelected;
            imgBtnGoBack.itemClick += ImgBtnGoBack_itemClick;
        }
        private void ImgBtnGoBack_itemClick(object sender, EventArgs e)
        {
            goBack();
        }
        private void goBack()
        {
            // Disabled so repeated taps cannot pop more than one modal; OnAppearing enables it
            // again.
            imgBtnGoBack.IsEnabled = false;
            this.Navigation.PopModalAsync();
        }
        private void LvOrderHistory_ItemSelected(object sender, SelectedItemChangedEventArgs e)
        {
            itemDisplay _item = e.SelectedItem as itemDisplay;
            if (_item != null)
            {
                // Each row built in loadOrderHistoryData carries its order as the object, which
                // this cast reads back.
                order _order = _item.vObjItem as order;
                string _message = "Web Order #:" + _order.vWebOrderInvoiceNo.ToString() + System.Environment.NewLine
                    + "Order Time:" + _order.vCheckInTime.ToString() + System.Environment.NewLine
                    + "Order Type: " + takeOrderFunction.getOrderTypeName(_order.vOrderType, globalVariable.maskLang) + System.Environment.NewLine
                    + "Status:" + _order.vOrderStatus + System.Environment.NewLine
                    + "Payment Type:" + takeOrderFunction.getPaymentStatus(_order.vPaymentType, _order.vOrderStatus, 0) + System.Environment.NewLine
                    + "Total:" + posCommonApi.FormatCurrency(_order.vTotal) + System.Environment.NewLine
                    + "Send To Kitchen At:" + _order.vAutoSendTime.ToString() + System.Environment.NewLine
                    + "Remark:" + _order.vRemark;
                DisplayAlert("Web Order#"+ _order.vWebOrderInvoiceNo.ToString(), _message, "Ok");
                // Clearing the selection lets the same row be tapped again; the resulting null
                // selection re-enters this handler and is skipped by the null check.
                lvOrderHistory.SelectedItem = null;
            }
        }
        private void loadData()
        {
            try
            {
                loadingProgressing.IsRunning = true;
                listItemDisplay.Clear();
                // The fetch runs off the UI thread; the spinner is stopped back on the main thread
                // once every order's row has been queued.
                Task.Run(async () =>
                {
                    await loadOrderHistoryData();
                    Device.BeginInvokeOnMainThread(() => {
                        loadingProgressing.IsRunning = false;
                    });
                });

                
            }
            catch (Exception)
            {

            }
        }
        public async Task<bool> loadOrderHistoryData()
        {
            List<order> _orderlist = await globalVariable.posWcf.getOrderHistory(globalVariable.globleLoginUserInfo.vLoginID);
            itemDisplay _itemDisplay = new itemDisplay();
            foreach(order _items in _orderlist)
            {
                _itemDisplay= new itemDisplay(_items, 90, 90, "", 90, 90, false, null, "logo.png");
                // For invoice number 1042 the left text reads "#1042 - " followed by the check-in
                // time in general date format.
                _itemDisplay.vLeftText ="#" + _items.vWebOrderInvoiceNo.ToString()+" - "+ posCommonApi.FormatDateTime(_items.vCheckInTime, posCommonApi.DateFormat.GeneralDate);
                _itemDisplay.vCenterText = _items.vOrderStatus;
                _itemDisplay.vRightText = posCommonApi.FormatCurrency(_items.vTotal);
                // _itemDisplay is reassigned on every pass, so each queued Add captures this
                // per-iteration copy instead of the shared variable.
                itemDisplay _add = _itemDisplay;
                Device.BeginInvokeOnMainThread(() => listItemDisplay.Add(_add));
            }
            return true;
        }
        protected override void OnAppearing()
        {
            base.OnAppearing();
            imgBtnGoBack.IsEnabled = true;
            // Runs on every appearance, so returning to the page reloads the whole list from the
            // service.
            loadData();
        }
    }
}

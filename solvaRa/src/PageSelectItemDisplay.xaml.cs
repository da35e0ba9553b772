/*
 * Shows a passed-in list of records as read-only rows in a modal page, then closes and hands a
 * result list back. OnAppearing reads a passDataBindingContext from BindingContext and passes its
 * title, list, type and confirm flag to showForm. showForm sets up the Cancel and Done buttons,
 * then fills the bound collection by type: 1 treats elements as menuDish coupons, 2 as rewardTran
 * history. Tapping a row shows its detail in an alert. Either button disables itself and calls
 * closeForm, which puts localReturnResult into a new passDataBindingContext and pops the modal.
 */
using Plugin.LocalNotification;
using System;
using System.Net.Http;
using System.Transactions;

using Xamarin.Forms;
using Xamarin.Forms.Xaml;
using Xamarin.Forms.PlatformConfiguration;
using Xamarin.Forms.PlatformConfiguration.iOSSpecific;
using velmeTia;
using Newtonsoft.Json;
using Xamarin.Essentials;
using Newtonsoft.Json.Linq;
using System.Collections.Generic;


using System.Net.Mail;
using System.Threading.Tasks;

using ZXing.PDF417.Internal;
using System.Collections.ObjectModel;
using Application = Xamarin.Forms.Application;

namespace solvaRa
{
    [XamlCompilation(XamlCompilationOptions.Compile)]
    public partial class PageSelectItemDisplay : ContentPage
    {
        /// <summary>
        /// Bound as FlowItemsSource in the constructor, so rows added later appear without
        /// rebinding the list.
        /// </summary>
        private ObservableCollection<itemDisplay> listItemDisplay = new ObservableCollection<itemDisplay>(); 
        /// <summary>
        /// Each element is cast by the display method that localType selects, so elements must be
        /// menuDish for type 1 or rewardTran for type 2, or the foreach cast throws.
        /// </summary>
        private List<Object> localListItemObj = new List<object>();
        private List<Object> localReturnResult = new List<object>();
        public itemDisplay localGoBackImgButton = new itemDisplay()
        {
        };
        public itemDisplay localConfirmImgButton = new itemDisplay()
        {
        };
        private int localType = 0;
        private Color localSelectionColor = Color.Pink;
        public PageSelectItemDisplay()
        {
            globalVariable.setPageSetting(this);
            InitializeComponent();
            On<iOS>().SetUseSafeArea(true);
            localSelectionColor = (Color)Application.Current.Resources["selectionColor"];
            lvDish2.FlowItemTapped += LvDish2_FlowItemTapped;
            lvDish2.FlowItemsSource = listItemDisplay;
            lvDish2.FlowColumnCount = 1;
            imgBtnGoBack.itemClick += ImgBtnGoBack_itemClick;
            imgBtnConfirm.itemClick += ImgBtnConfirm_itemClick;

        }

        private void ImgBtnConfirm_itemClick(object sender, EventArgs e)
        {
            // Disabling first stops a repeated tap from calling closeForm again while the pop is
            // under way.
            imgBtnConfirm.IsEnabled = false;
            closeForm();
        }

        private void ImgBtnGoBack_itemClick(object sender, EventArgs e)
        {
            imgBtnGoBack.IsEnabled = false;
            closeForm();
        }
        async void LvDish2_FlowItemTapped(object sender, ItemTappedEventArgs e)
        {
            await takeItemAction((itemDisplay)e.Item);
        }
        private async Task takeItemAction(itemDisplay initItemDisplay) {
            // rewardTran rows fill vText1 with remark and store ID, so their alert shows that
            // fuller text; otherwise the row's main text is shown.
            if (initItemDisplay.vText1 != "")
            {
                await DisplayAlert("", initItemDisplay.vText1, "Ok");
            }
            else
            {
                await DisplayAlert("", initItemDisplay.vText, "Ok");
            }
        }

        /// <summary>
        /// close form and return list
        /// </summary>
        private void closeForm() {
            // The result is handed back by replacing BindingContext before the pop, so code
            // holding this page can read ListSelectItem after it closes.
            passDataBindingContext vControlToDisplay = new passDataBindingContext();
            vControlToDisplay.ListSelectItem = localReturnResult;
            BindingContext = vControlToDisplay;
            // Not awaited, so closeForm returns before the modal has finished closing.
            Navigation.PopModalAsync();
        }
        protected override void OnAppearing()
        {
            base.OnAppearing();
            try
            {
                // If BindingContext is not a passDataBindingContext, the cast or the member reads
                // throw, the catch absorbs it, and the page stays empty.
                passDataBindingContext vData = (passDataBindingContext)BindingContext;
                showForm(vData.title, vData.ListSelectItem, vData.type, vData.isShowConfirmButton);
            }
            catch (Exception vEx)
            {
            }
        }
        private void showForm(String initTitle, List<Object> initListItem, int initType, Boolean initIsShowComfirmButton)
        {
            lblTitle.Text = initTitle;
            imgBtnConfirm.IsVisible = initIsShowComfirmButton;

            localListItemObj = initListItem;
            localType = initType;
            // Button data is set before any rows are added, whichever type follows.
            initialSystemControl();

            // Any type other than 1 or 2 leaves the list with no rows.
            if (initType == 1)
            {
                displayFreeCouponItem();
            }
            else if (initType == 2)
            {
                displayRewardTran();
            }
        }
        private void displayRewardTran() {
            itemDisplay vItemDisplay = null;
            foreach (rewardTran vList in localListItemObj)
            {
                vItemDisplay = new itemDisplay(vList, 90, 90, "", 90, 90, false, null, "logo.png");
                // The short row text is the invoice date, " - ", then the action name; vText1
                // repeats it and adds the remark and "Store ID:" on new lines.
                vItemDisplay.vText = posCommonApi.FormatDateTime(vList.vInvoiceTime, posCommonApi.DateFormat.ShortDate) + " - " + takeOrderFunction.getTranActionName(vList.vTranAction, 0);
                vItemDisplay.vText1 = posCommonApi.FormatDateTime(vList.vInvoiceTime, posCommonApi.DateFormat.ShortDate) + " - " + takeOrderFunction.getTranActionName(vList.vTranAction, 0) + Environment.NewLine+vList.vRemark + Environment.NewLine+"Store ID:"+ vList.vStoreID;
                // A vPoint of 50 gives "50 Point(s)".
                vItemDisplay.vStrPrice = vList.vPoint.ToString() + " Point(s)";
                vItemDisplay.vBackgroundColorObject = Color.Transparent;

                listItemDisplay.Add(vItemDisplay);
            }
        }
        private void displayFreeCouponItem() {
            itemDisplay vItemDisplay = null;
            foreach (menuDish vList in localListItemObj) {
                // Null entries are skipped, so the row count can be lower than the list count.
                if (vList != null) { 
                vItemDisplay = new itemDisplay(vList, 90, 90, "", 90, 90, false, null, "logo.png");
                // Appends to the text the itemDisplay constructor took from the dish, so the row
                // reads as that text followed by " w purchase of ".
                vItemDisplay.vText = vItemDisplay.vText + " w purchase of ";
                    // The price column shows the dish's order total in currency format with a
                    // trailing "+", completing the " w purchase of " phrase.
                    vItemDisplay.vStrPrice = posCommonApi.FormatCurrency(vList.getfreeItemForOrderTotal()) + "+";
                    vItemDisplay.vBackgroundColorObject = Color.Transparent;

                    listItemDisplay.Add(vItemDisplay);
                }
            }
        }
        private void initialSystemControl()
        {
            try
            {
                localGoBackImgButton.vText = "Cancel";
                    // Whether labels show beside the icons comes from the restaurant setting, the
                    // same value for both buttons.
                    localGoBackImgButton.vIsShowText = velmeTia.defineVariable.restaurant.vClientMobileSystemButtonIsShowText;

                    localGoBackImgButton.vUrlImage = "cancel.png";
                    imgBtnGoBack.setData(localGoBackImgButton);

                    localConfirmImgButton.vText = "Done";
                    localConfirmImgButton.vIsShowText = velmeTia.defineVariable.restaurant.vClientMobileSystemButtonIsShowText;

                localConfirmImgButton.vUrlImage = "done.png";
                    imgBtnConfirm.setData(localConfirmImgButton);

                    imgBtnConfirm.IsVisible = false;
            }
            catch (Exception vEx)
            {
            }
        }
    }
}

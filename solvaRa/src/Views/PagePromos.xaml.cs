/*
 * Shows a promotions list of eGiftCards for sale, free-item offers from one menu food type, and
 * coupons. Each time the page appears it reloads store data, then rebuilds the list from the POS
 * service calls and updates a summary label. Tapping an item needs a logged-in user, and a login
 * page opens first if nobody is logged in. Only gift card entries open a follow-up cart page.
 */
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Threading.Tasks;
using velmeTia;
using Xamarin.Forms;
using Xamarin.Forms.PlatformConfiguration;
using Xamarin.Forms.PlatformConfiguration.iOSSpecific;
using Plugin.LocalNotification;
using Plugin.FirebasePushNotification;
using Page = Xamarin.Forms.Page;


namespace solvaRa.Views
{
    public partial class PagePromos : ContentPage
    {
        /// <summary>
        /// Bound to cvItemDisplay in the constructor, so adding or clearing entries here updates
        /// the view directly.
        /// </summary>
        ObservableCollection<itemDisplay> listItemDisplay = new ObservableCollection<itemDisplay>();

        public PagePromos()
        {
            globalVariable.setPageSetting(this);
            InitializeComponent();
            On<iOS>().SetUseSafeArea(true);
            cvItemDisplay.ItemsSource = listItemDisplay;
            cvItemDisplay.SelectionChanged += CvItemDisplay_SelectionChanged;
        }

        private async void CvItemDisplay_SelectionChanged(object sender, SelectionChangedEventArgs e)
        {
            if (cvItemDisplay.SelectedItem != null)
            {
                itemDisplay initItemDisplay = (itemDisplay)cvItemDisplay.SelectedItem;
                // An empty vLoginID means no user is logged in.
                if (globalVariable.globleLoginUserInfo.vLoginID != "")
                {
                    viewListItem(initItemDisplay);
                }
                else
                {
                    await requestLogin(initItemDisplay);
                }
            }
            // Clearing the selection lets the same item be tapped again to raise SelectionChanged.
            cvItemDisplay.SelectedItem = null;
        }

        void viewListItem(itemDisplay initItemDisplay)
        {
            // Coupons and free-item dishes fail this check, so tapping them does nothing.
            if (initItemDisplay.vObjItem is giftCardSell)
            {
                Page sellGiftCardPage = new PageGiftCardSellCart();
                sellGiftCardPage.BindingContext = initItemDisplay;
                Navigation.PushAsync(sellGiftCardPage);
            }

        }

        /// <summary>
        /// Rebuilds the list in a fixed order: gift cards, then free-item dishes, then coupons.
        /// </summary>
        private async Task loadItems()
        {
            string listInfo = "";
            itemDisplay tempDisplay = null;
            // OnAppearing calls this on every appearance, so clearing first keeps entries from
            // being duplicated.
            listItemDisplay.Clear();
            List<giftCardSell> lstgiftCardSell = new List<giftCardSell>();
            // If eGiftCards are off, the list stays empty and the label reports "eGiftCard: 0".
            if (defineVariable.restaurant.vIsUseEGiftCard)
                lstgiftCardSell = await globalVariable.posWcf.getListGiftCardSell(defineVariable.restaurant.vStoreID, defineVariable.restaurant.vWebOrderTimeZone);
            foreach (giftCardSell item in lstgiftCardSell)
            {
                tempDisplay = new itemDisplay(item, 90, 90, "", 90, 90, false, null, "logo.png");
                tempDisplay.vImage = "giftCard.png";
                tempDisplay.vText = "eGiftCard";
                tempDisplay.vText1 = posCommonApi.FormatCurrency(item.vCardValue);
                if (item.vDiscount > 0)
                    tempDisplay.vText2 = "Discount: -" + string.Format("{0:0.00}", item.vDiscount);
                // The shown price is the card value minus the discount: a 50.00 card with a 5.00
                // discount shows 45.00, and vPrice gets the same 45.
                tempDisplay.vStrPrice = posCommonApi.FormatCurrency(item.vCardValue - item.vDiscount);
                tempDisplay.vBackgroundColorObject = Color.Transparent;
                tempDisplay.vPrice = item.vCardValue - item.vDiscount;
                tempDisplay.vIsVisibleButton = true;
                tempDisplay.vCenterText = item.getRemark();
                // A non-empty remark from getRemark also shows the check button.
                if (tempDisplay.vCenterText != "")
                {
                    tempDisplay.vIsVisibleCheckButton = true;
                }
                listItemDisplay.Add(tempDisplay);
            }
            listInfo = "eGiftCard: " + lstgiftCardSell.Count.ToString();
            List<menuDish> lstMenuDish = new List<menuDish>();
            // An empty food type ID skips the free-item section, and lstMenuDish stays empty so it
            // adds nothing to the coupon count.
            if (defineVariable.restaurant.vFreeCouponItemFoodTypeID != "")
            {
                lstMenuDish = await globalVariable.posWcf.getListMenuDishByFoodType(defineVariable.restaurant.vFreeCouponItemFoodTypeID, false, false);
                foreach (menuDish item in lstMenuDish)
                {
                    tempDisplay = new itemDisplay(item, 90, 90, "", 90, 90, false, null,"logo.png");
                    tempDisplay.vImage = "coupon.png";
                    tempDisplay.vText = tempDisplay.vText;
                    tempDisplay.vIsVisibleButton1 = true;
                    // getfreeItemForOrderTotal gives the order total needed to get the free item.
                    tempDisplay.vText1 = "Purchase Over " + posCommonApi.FormatCurrency(item.getfreeItemForOrderTotal()) + "+";
                    tempDisplay.vStrPrice = "Over " + Environment.NewLine + posCommonApi.FormatCurrency(item.getfreeItemForOrderTotal()) + "+";
                    tempDisplay.vBackgroundColorObject = Color.Transparent;
                    listItemDisplay.Add(tempDisplay);
                }
            }
            List<itemDeduct> lstCoupon = await globalVariable.posWcf.getListOfCoupon((int)defineVariable.itemDeductType.coupon, "", "", defineVariable.restaurant.vWebOrderTimeZone);
            foreach (itemDeduct coupon in lstCoupon)
            {
                tempDisplay = new itemDisplay(coupon, 90, 90, "", 90, 90, false, null, "logo.png");
                tempDisplay.vImage = "coupon.png";
                tempDisplay.vText = "Coupon Code:" + coupon.vItemID;
                tempDisplay.vIsVisibleButton1 = true;
                tempDisplay.vText1 = "Expire at:" + coupon.vExpireTime.ToString() + Environment.NewLine + "Total Number of Used:" + coupon.vTotalUse.ToString();
                if (coupon.vItemDescription != "")
                    tempDisplay.vText1 += Environment.NewLine + coupon.vItemDescription;
                if (coupon.vIsPercentage)
                    tempDisplay.vStrPrice = (coupon.vAmountRate * 100).ToString() + "%";
                else
                    tempDisplay.vStrPrice = posCommonApi.FormatCurrency(coupon.vAmount);
                tempDisplay.vBackgroundColorObject = Color.Transparent;
                listItemDisplay.Add(tempDisplay);
            }
            // Free-item dishes count as coupons. For example, 2 gift cards, 1 dish and 3 coupons
            // give "eGiftCard: 2     Coupon: 4".
            listInfo += "     Coupon: " + (lstCoupon.Count + lstMenuDish.Count).ToString();
            lblList.Text = listInfo;
        }

        async Task requestLogin(itemDisplay initItemDispaly)
        {
            Page tempPage = new PageLoginIn();
            // The handler runs whenever the login page goes away, whether or not the login worked,
            // so it checks vLoginID again.
            tempPage.Disappearing += async (sender2, e2) =>
            {
                if (tempPage.BindingContext == null)
                    return;
                if (globalVariable.globleLoginUserInfo.vLoginID != "")
                {
                    tempPage.BindingContext = null;
                    viewListItem(initItemDispaly);
                }
            };
            await Navigation.PushModalAsync(tempPage);
        }
        async Task loadData()
        {
            try
            {
                // Shows the loading indicator while loadStoreData runs.
                loadingProgressing.IsRunning = true;
                loadingProgressing.IsVisible = true;
                // An exception from the store load is caught and ignored, so OnAppearing still
                // goes on to loadItems.
                await globalVariable.loadStoreData();
                loadingProgressing.IsRunning = false;
                loadingProgressing.IsVisible = false;
            }
            catch (Exception)
            {
            }

        }

        protected async override void OnAppearing()
        {
            base.OnAppearing();
            // loadItems starts only after loadData has returned, so the store load has finished or
            // failed before the list is built from the restaurant settings.
            await loadData();
            await loadItems();
        }
    }
}

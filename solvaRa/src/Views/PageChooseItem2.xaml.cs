/*
 * Runs the menu-browsing step of an order: it checks the current order, loads the store's food
 * types from the server, and shows the top-level categories in gvCategory. Picking a category
 * fills gvitemFlv with its sub-categories and active dishes. lastClickFoodTypeList keeps the path
 * of opened food types so Go Back can step back one level. Picking a dish opens PageItemDetail
 * modally. Next requires a login, may apply a first-order coupon, offers an eligible free item and
 * then opens PageOrderDetail. Menu data and the order live in the shared globalVariable and
 * defineVariable state, which later pages also read.
 */
using System;
using System.Collections.Generic;
using velmeTia;
using Xamarin.Forms;
using Xamarin.Forms.Xaml;
using DLToolkit.Forms.Controls;
using System.Linq;
using System.Collections.ObjectModel;
using System.Threading.Tasks;

namespace solvaRa.Views
{
    [XamlCompilation(XamlCompilationOptions.Compile)]
    public partial class PageChooseItem2 : ContentPage
    {
        string msgAreYouSure = "Are you sure?";
        string msgTheSystemDoesNotAllow = "The System does not allow.";
        string msgTheItemisNotAvailableAtThisTime = "The item is not available at this time";
        /// <summary>
        /// Path of food type IDs opened in gvitemFlv, in order; displayDishFoodType appends to it
        /// and goBackButton trims it.
        /// </summary>
        List<string> lastClickFoodTypeList = new List<string>();
        /// <summary>
        /// Filled by getCurFoodTypeToItemList with the child menuFoodType entries first and then
        /// the matching menuDish entries; displayDishFoodType turns it into tiles.
        /// </summary>
        List<object> itemList = new List<object>();
        bool localIsBusy;
        string localStoreLogo = "logo.png";
        string msgCount = "Count";
        string msgTotal = "Total";

        /// <summary>
        /// Items shown in gvitemFlv; takeItemAction also passes the whole collection to
        /// PageItemDetail as its BindingContext.
        /// </summary>
        public ObservableCollection<itemDisplay> listMenuDishItemDisplay = new ObservableCollection<itemDisplay>();
        /// <summary>
        /// Top-level category tiles shown in gvCategory, rebuilt by loadFoodType.
        /// </summary>
        public ObservableCollection<itemDisplay> listMenuFoodTypeItemDisplay = new ObservableCollection<itemDisplay>();
        Size uiSizeForMenuFoodTypeItem = new Size(90, 90);
        Size uiSizeForMenuDishItem = new Size(140, 130);
        Size uiSizeForMenuDishImage = new Size(90, 90);
        /// <summary>
        /// Set from globalVariable.globleWebUriEndPoint in loadData; every tile image URL starts
        /// with it, so tiles built before loadData runs get relative URLs.
        /// </summary>
        string localBaseUri = "";

        public itemDisplay localGoBackImgButton = new itemDisplay();
        public itemDisplay localOrderDetailImageButton = new itemDisplay();
        public itemDisplay localNextImgButton = new itemDisplay();
        /// <summary>
        /// User ID recorded on a free item when it is added to the order.
        /// </summary>
        string localUserID = "appUser";
        public int localTopColumnSpan = 3;

        #region User Gesture
        /// <summary>
        /// Both grids use two-column vertical layouts; tapping a tile raises SelectionChanged, and
        /// that is the only way browsing moves forward.
        /// </summary>
        public PageChooseItem2()
        {
            globalVariable.setPageSetting(this);
            InitializeComponent();
            Xamarin.Forms.PlatformConfiguration.iOSSpecific.Page.SetUseSafeArea(On<Xamarin.Forms.PlatformConfiguration.iOS>(), true);
            gvCategory.ItemsSource = listMenuFoodTypeItemDisplay;
            gvCategory.ItemsLayout = new GridItemsLayout(2, ItemsLayoutOrientation.Vertical);
            gvCategory.SelectionChanged += GvCategory_SelectionChanged;
            gvitemFlv.ItemsSource = listMenuDishItemDisplay;
            gvitemFlv.ItemsLayout = new GridItemsLayout(2, ItemsLayoutOrientation.Vertical);
            gvitemFlv.SelectionChanged += GvitemFlv_SelectionChanged;

            imgBtnGoBack.itemClick += ImgBtnGoBack_itemClick;
            imgBtnNext.itemClick += ImgBtnNext_itemClick;
            btnCouponList.Clicked += btnGetCouponItem_Clicked;
        }

        /// <summary>
        /// Opens the read-only list of free coupon items.
        /// </summary>
        private async void btnGetCouponItem_Clicked(object sender, EventArgs e)
        {
            await showFreeItemList();
        }

        private async void ImgBtnNext_itemClick(object sender, EventArgs e)
        {
            await nextPageButton();
        }

        /// <summary>
        /// Next stays disabled until the order detail page closes or the login attempt fails.
        /// Without a login, the flow goes through requestLogin, which calls this method again after
        /// a successful login.
        /// </summary>
        async Task nextPageButton()
        {
            imgBtnNext.IsEnabled = false;
            if (globalVariable.globleLoginUserInfo.vLoginID == "")
            {
                await requestLogin();
            }
            else
            {
                // The first-order coupon is applied only when the order has no coupon yet, the
                // store enables it, the coupon type is not already first-order, and the server
                // reports zero previous visits for this user. Because of && short-circuiting, the
                // server call is made only when the coupon-type check passes.
                if (globalVariable.currentOrder.vCoupon == 0
                    && defineVariable.restaurant.vIsFirstOrderUseCouponForNewUser)
                {
                    if (globalVariable.currentOrder.getCouponType() != (int)defineVariable.typeCoupon.firstOrderCouponForNewUser
                        && await globalVariable.posWcf.getWebLoginUserNumOfComing(globalVariable.globleLoginUserInfo.vLoginID) == 0)
                    {
                        velmeTia.takeOrderFunction.setFirstOrderUseCouponFOrNewUser(ref globalVariable.currentOrder, defineVariable.restaurant);
                    }
                }
                // The free-item prompt must finish before the order detail page opens, so any
                // chosen item is already in the order.
                await popUpFreeItemChoice();

                Page orderDetailPage = new PageOrderDetail();
                // Passing true refreshes the cart label without recalculating the order.
                orderDetailPage.Disappearing += (sender2, e2) =>
                {
                    imgBtnNext.IsEnabled = true;
                    displayOrderInfo(true);
                };
                await Navigation.PushAsync(orderDetailPage);
            }
        }

        /// <summary>
        /// Shows the login page modally and uses its closing to either continue checkout or restore
        /// the Next button.
        /// </summary>
        private async Task requestLogin()
        {
            Page tempPage = new PageLoginIn();
            tempPage.Disappearing += async (sender2, e2) =>
            {
                // The handler acts only while the login page's BindingContext is non-null. The
                // success path clears it, so any later Disappearing event for the same page does
                // nothing.
                if (tempPage.BindingContext == null) { return; }

                if (globalVariable.globleLoginUserInfo.vLoginID != "")
                {
                    tempPage.BindingContext = null;
                    // Short pause after the modal closes, then checkout restarts and now passes
                    // the login check.
                    await Task.Delay(100);
                    await nextPageButton();
                }
                else
                {
                    imgBtnNext.IsEnabled = true;
                    displayOrderInfo(true);
                }
            };
            await Navigation.PushModalAsync(tempPage);
        }

        private async void ImgBtnGoBack_itemClick(object sender, EventArgs e)
        {
            await goBackButton();
        }

        /// <summary>
        /// Steps back one level. An empty path leaves the page, with the button left disabled. A
        /// path of one returns to the category grid.
        /// </summary>
        async Task goBackButton()
        {
            imgBtnGoBack.IsEnabled = false;
            if (lastClickFoodTypeList.Count == 0)
            {
                await Navigation.PopAsync();
            }
            else if (lastClickFoodTypeList.Count == 1)
            {
                gvitemFlv.IsVisible = false;
                gvCategory.IsVisible = true;
                lastClickFoodTypeList.Clear();
                imgBtnGoBack.IsEnabled = true;
            }
            else
            {
                try
                {
                    // displayDishFoodType appends the ID it shows, so the last two entries are
                    // removed afterwards. For example, [A,B,C] shows B and becomes [A,B,C,B], and
                    // RemoveRange(2,2) leaves [A,B].
                    string tempLastFoodTypeID = lastClickFoodTypeList[lastClickFoodTypeList.Count - 2];
                    await displayDishFoodType(tempLastFoodTypeID);
                    lastClickFoodTypeList.RemoveRange(lastClickFoodTypeList.Count - 2, 2);
                }
                catch (Exception ex)
                {
                    // If redisplaying fails, the page is popped instead of leaving the grid
                    // half-loaded.
                    await Navigation.PopAsync();
                }
                imgBtnGoBack.IsEnabled = true;
            }
        }

        /// <summary>
        /// Clearing SelectedItem afterwards lets the same tile be tapped again. The
        /// SelectionChanged event that the reset raises hits the null check and does nothing.
        /// </summary>
        private async void GvitemFlv_SelectionChanged(object sender, SelectionChangedEventArgs e)
        {
            if (gvitemFlv.SelectedItem != null)
            {
                itemDisplay tempItemDisplay = (itemDisplay)gvitemFlv.SelectedItem;
                await takeItemAction(tempItemDisplay.vObjItem);
                gvitemFlv.SelectedItem = null;
            }
        }

        private async void GvCategory_SelectionChanged(object sender, SelectionChangedEventArgs e)
        {
            if (gvCategory.SelectedItem != null)
            {
                // A top-level category starts a fresh back-navigation path.
                lastClickFoodTypeList = new List<string>();
                itemDisplay tempItemDisplay = (itemDisplay)gvCategory.SelectedItem;
                await takeItemAction(tempItemDisplay.vObjItem);
                gvCategory.SelectedItem = null;
            }
        }

        /// <summary>
        /// Builds one category tile per food type in defineVariable.menuFoodTypeID that is enabled
        /// for web ordering. It relies on loadData having set localBaseUri and filled that list.
        /// </summary>
        private void loadFoodType()
        {
            listMenuFoodTypeItemDisplay.Clear();
            foreach (menuFoodType tempItem in defineVariable.menuFoodTypeID)
            {
            if (tempItem.vIsWebOrder == false)
                {
                    continue;
                }
                var tempItemDisplay = new itemDisplay(tempItem, uiSizeForMenuFoodTypeItem.Width,
                   uiSizeForMenuFoodTypeItem.Height, "",
                   90, 90,
                   defineVariable.restaurant.vClientMobileMenuItemDonotUsebackGroundColor,
                   Color.Transparent,
                   "logo.png");
                tempItemDisplay.vUrlImage = localBaseUri + "/images/foodtype/" + tempItemDisplay.vImage;
                if (defineVariable.restaurant.vIsUseDualName == true
                    && defineVariable.restaurant.vIsUseDualName == true)
                {
                    tempItemDisplay.vText = globalVariable.getItemNameForDualName(tempItemDisplay.vName, tempItemDisplay.vText);
                }
                listMenuFoodTypeItemDisplay.Add(tempItemDisplay);
            }
        }

        /// <summary>
        /// Returns false when the tap leads nowhere: an empty food type ID, a dish outside its
        /// schedule, or a dish whose index is unknown. Otherwise it returns true.
        /// </summary>
        async Task<bool> takeItemAction(object initObject)
        {
            string tempLocalGoTo = "";
            menuDish tempCurrentDishForOrder = new menuDish();
            menuSubDish tempCurrentSubDishForOrder = new menuSubDish();
            object tempInitObject = initObject;
            if (!tempLocalGoTo.Contains("<ftPageDown>") && !tempLocalGoTo.Contains("<cookingStyleAction>") && !tempLocalGoTo.Contains("<with>"))
            {
                if (tempInitObject is menuFoodType)
                {
                    menuFoodType tempMenuFoodType = (menuFoodType)tempInitObject;
                    if (tempMenuFoodType.vFoodTypeID == "")
                    {
                        return false;
                    }
                    // A food type can point to another food type ID; when it does, that linked
                    // type is shown instead of this one.
                    string tempNewFoodTypeID = tempMenuFoodType.getLinkMenuItemFoodType();
                    if (!string.IsNullOrEmpty(tempNewFoodTypeID))
                    {
                        await displayDishFoodType(tempNewFoodTypeID);
                    }
                    else
                    {
                        await displayDishFoodType("", tempMenuFoodType);
                    }

                    // The category grid is hidden only after the items grid has been filled, so
                    // the user sees the new level.
                    gvCategory.IsVisible = false;
                }
                else if (tempLocalGoTo.Contains("<subFt>"))
                {
                }
                else if (tempInitObject is menuDish)
                {
                    globalVariable.currentDish = (menuDish)tempInitObject;
                    tempCurrentDishForOrder = globalVariable.currentDish;
                    // A dish with a time section is refused outside that section, and the alert
                    // shows the schedule name.
                    if (tempCurrentDishForOrder.getTimeSectionID() != ""
                        && takeOrderFunction.isAllowForTimeSection(defineVariable.restaurant, tempCurrentDishForOrder.getTimeSectionID()) == false)
                    {
                        await DisplayAlert(msgTheItemisNotAvailableAtThisTime, takeOrderFunction.getTimeSectionScheduleName(defineVariable.restaurant, tempCurrentDishForOrder.getTimeSectionID(), ""), "Ok");
                        return false;
                    }
                    var tempFoodType = new menuFoodType();
                    // The dish's food type schedule is checked against the server time in the
                    // store's web-order time zone. If neither condition holds, tempFoodType stays
                    // an empty menuFoodType.
                    if (defineVariable.restaurant.vIsEnableUseTimesessionForMenu || tempCurrentDishForOrder.vIsWebOrder)
                    {
                        tempFoodType = takeOrderFunction.getMenuDishFoodTypeByID(globalVariable.currentDish.vFoodTypeID);
                        if (tempFoodType.vTimeSectionXml != "")
                        {
                            if (tempFoodType.isShowFoodType((await globalVariable.posWcf.getServerTime(defineVariable.restaurant.vWebOrderTimeZone))) == false)
                            {
                                await DisplayAlert(msgTheItemisNotAvailableAtThisTime, takeOrderFunction.getTimeSectionScheduleName(defineVariable.restaurant, "", tempFoodType.vTimeSectionXml), "Ok");
                                return false;
                            }
                        }
                    }

                    // Finds the tapped dish's position in the displayed list by item ID.
                    // PageItemDetail gets the whole list, and this index tells it which entry is
                    // current.
                    for (int i = 0; i < listMenuDishItemDisplay.Count; i++)
                    {
                        if (listMenuDishItemDisplay[i].vItemID == globalVariable.currentDish.vItemID)
                        {
                            globalVariable.currentDisplayDishIndex = i;
                            break;
                        }
                    }

                    // The loop writes currentDisplayDishIndex only on a match, so a -1 value left
                    // from elsewhere stops here.
                    if (globalVariable.currentDisplayDishIndex == -1)
                    {
                        return false;
                    }

                    listMenuDishItemDisplay[globalVariable.currentDisplayDishIndex].vUrlLargeImage = listMenuDishItemDisplay[globalVariable.currentDisplayDishIndex].vUrlImage;
                    listMenuDishItemDisplay[globalVariable.currentDisplayDishIndex].vDishMenuFoodType = tempFoodType;
                    Page tempPageItemDetail = new PageItemDetail();
                    tempPageItemDetail.BindingContext = listMenuDishItemDisplay;
                    tempPageItemDetail.Disappearing += (sender2, e2) =>
                    {
                        // Passing false recalculates the order, because the detail page may have
                        // added dishes.
                        displayOrderInfo(false);
                    };
                    await Navigation.PushModalAsync(tempPageItemDetail);
                }
            }

            return true;
        }

        /// <summary>
        /// Shows the sub-categories and dishes of one food type in gvitemFlv. If initMenuFoodType
        /// is given it is used directly; otherwise the type is looked up by initFoodTypeID.
        /// </summary>
        async Task<bool> displayDishFoodType(string initFoodTypeID, menuFoodType initMenuFoodType = null, bool initDoNotTurnOffSubFtPanel = false, Button initButton = null)
        {
            loadProgressItem.IsRunning = true;
            loadProgressItem.IsVisible = true;
            gvitemFlv.IsVisible = true;
            this.listMenuDishItemDisplay.Clear();
            itemDisplay tempItemDisplayMenuFoodType = null;
            menuFoodType tempMenuFoodType = new menuFoodType();
            string tempMenuItemName = "";
            string tempMenuItemPrice = "";
            string tempImageUrl = "";
            if (initMenuFoodType == null)
            {
                tempMenuFoodType = takeOrderFunction.getMenuDishFoodTypeByID(initFoodTypeID);
                // If the lookup finds nothing, the requested ID is kept, so the dish query and the
                // back path still use it.
                if (tempMenuFoodType.vFoodTypeID == "")
                {
                    tempMenuFoodType.vFoodTypeID = initFoodTypeID;
                }
            }
            else
            {
                tempMenuFoodType = initMenuFoodType;
            }

            string tempLinkMenuSubItemFoodType = tempMenuFoodType.getLinkMenuSubItemFoodType();
            await getCurFoodTypeToItemList(tempMenuFoodType.vFoodTypeID);
            // Save Last Click Food Type
            globalVariable.lastDishFoodTypeID = tempMenuFoodType.vFoodTypeID;
            lastClickFoodTypeList.Add(globalVariable.lastDishFoodTypeID);

            this.listMenuDishItemDisplay.Clear();
            var tempFoodType = new menuFoodType();
            var tempMenu = new menuDish();
            #region Item
            // Food types come before dishes in itemList and tempMenuItemPrice starts empty, so
            // category tiles carry no price. Names and prices are indexed by
            // globalVariable.maskLang, the current language index.
            foreach (object tempItem in itemList)
            {
                tempItemDisplayMenuFoodType = null;
                tempItemDisplayMenuFoodType = new itemDisplay(tempItem,
                    uiSizeForMenuDishItem.Width, uiSizeForMenuDishItem.Height, "",
                    uiSizeForMenuDishImage.Width, uiSizeForMenuDishImage.Height,
                    defineVariable.restaurant.vClientMobileMenuItemDonotUsebackGroundColor,
                    Color.Transparent,
                    localStoreLogo);
                if (tempItem is menuFoodType)
                {
                    tempFoodType = (menuFoodType)tempItem;
                    if (tempFoodType.vIsWebOrder == false)
                    {
                        continue;
                    }
                    tempMenuItemName = tempFoodType.vFoodTypeName[globalVariable.maskLang];
                    tempImageUrl = localBaseUri + "/images/foodtype/" + tempItemDisplayMenuFoodType.vImage;
                }
                else if (tempItem is menuDish)
                {
                    tempMenu = (menuDish)tempItem;
                    if (tempMenu.vIsWebOrder == false)
                    {
                        continue;
                    }
                    tempMenuItemName = tempMenu.vDishName[globalVariable.maskLang];
                    tempMenuItemPrice = takeOrderFunction.getDishPriceForClient(tempMenu, globalVariable.currentOrder.vOrderType, (defineVariable.Language)globalVariable.maskLang, "");
                    tempImageUrl = localBaseUri + "/images/dish/" + tempItemDisplayMenuFoodType.vImage;
                }

                // A store setting can hide all prices, and it overrides any computed price.
                if (defineVariable.restaurant.vClientMobileIsShowPriceOnEmenu == false)
                {
                    tempMenuItemPrice = "";
                }
                tempItemDisplayMenuFoodType.vText = tempMenuItemName;
                tempItemDisplayMenuFoodType.vStrPrice = tempMenuItemPrice;
                tempItemDisplayMenuFoodType.vUrlImage = tempImageUrl;
                tempItemDisplayMenuFoodType.vImageHeight = defineVariable.restaurant.vAppListItemImageRequestHeight;
                if (defineVariable.restaurant.vIsUseDualName == true)
                {
                    tempItemDisplayMenuFoodType.vText = globalVariable.getItemNameForDualName(tempItemDisplayMenuFoodType.vName, tempItemDisplayMenuFoodType.vText);
                }
                this.listMenuDishItemDisplay.Add(tempItemDisplayMenuFoodType);
            }
            loadProgressItem.IsRunning = false;
            loadProgressItem.IsVisible = false;
            gvitemFlv.IsVisible = true;
            #endregion
            return true;
        }

        /// <summary>
        /// Any true argument skips calculateOrder and only refreshes the label. For example, an
        /// order with 3 dishes shows "Cart (3)".
        /// </summary>
        void displayOrderInfo(bool initIsNoRequireCalculate = false)
        {
            if (initIsNoRequireCalculate == false)
            {
                globalVariable.currentOrder.calculateOrder();
            }
            imgBtnNext.Text = "Cart (" + globalVariable.currentOrder.vTotalOrderDishCount.ToString() + ")";
        }

        /// <summary>
        /// Loads everything the category grid needs. It is run once per page instance from
        /// OnAppearing.
        /// </summary>
        async Task loadData()
        {

            loadProgressCategory.IsRunning = true;
            loadProgressCategory.IsVisible = true;
            gvCategory.IsVisible = true;

            // Any error while configuring the two system buttons is ignored, and loading
            // continues.
            try
            {
                localBaseUri = globalVariable.globleWebUriEndPoint;
                localGoBackImgButton.vText = "Go Back";
                localGoBackImgButton.vIsShowText = defineVariable.restaurant.vClientMobileSystemButtonIsShowText;
                localGoBackImgButton.vUrlImage = "goBack.png";
                imgBtnGoBack.setData(localGoBackImgButton);

                localNextImgButton.vText = "Cart (" + globalVariable.currentOrder.vTotalOrderDishCount.ToString() + ")";
                localNextImgButton.vIsShowText = defineVariable.restaurant.vClientMobileSystemButtonIsShowText;
                localNextImgButton.vUrlImage = "cart.png";
                imgBtnNext.setData(localNextImgButton);
            }
            catch (Exception ex)
            {

            }

            // When the coupon list button is visible, the app-wide title column span resource is
            // set to 2; otherwise it is set to 3.
            if (defineVariable.restaurant.vIsShowCouponList)
            {
                btnCouponList.IsVisible = true;
                Application.Current.Resources["myChooseItemPageColumnSpanTitle"] = 2;
            }
            else
            {
                btnCouponList.IsVisible = false;
                Application.Current.Resources["myChooseItemPageColumnSpanTitle"] = 3;
            }

            // Three sequential server calls fill the shared food type lists for dishes,
            // accessories and requests; other pages also read these lists.
            defineVariable.menuAllDishFoodTypeID = await globalVariable.posWcf.getAllFoodType(defineVariable.foodType.dish, false,
                   defineVariable.restaurant.vMenuStoreID, "");
            defineVariable.menuAccessoryFoodType = await globalVariable.posWcf.getAllFoodType(defineVariable.foodType.accessory, true,
                defineVariable.restaurant.vMenuStoreID, "");
            defineVariable.menuRequestFoodType = await globalVariable.posWcf.getAllFoodType(defineVariable.foodType.request, true,
               defineVariable.restaurant.vMenuStoreID, "");
            defineVariable.menuFoodTypeID.Clear();
            foreach (menuFoodType tempItem in defineVariable.menuAllDishFoodTypeID)
            {
                // Top-level categories are web-orderable food types with an empty group.
                if (tempItem.vFoodTypeGroup == "" && tempItem.vIsWebOrder == true)
                {
                    defineVariable.menuFoodTypeID.Add(tempItem);
                }
            }

            gvitemFlv.IsVisible = false;
            loadFoodType();
            loadProgressCategory.IsRunning = false;
            loadProgressCategory.IsVisible = false;
            gvCategory.IsVisible = true;
        }

        /// <summary>
        /// Rebuilds itemList for one food type: first its web-orderable child food types (those
        /// whose group equals the ID), then its active dishes from the server. It overwrites
        /// defineVariable.menu with the server result.
        /// </summary>
        async Task<bool> getCurFoodTypeToItemList(string initFoodTypeID)
        {
            List<object> tempMenuDish = new List<object>();
            menuFoodType tempMenuFoodType = new menuFoodType();
            globalVariable.lastDishFoodTypeID = initFoodTypeID;
            itemList.Clear();
            foreach (var tempFoodType in defineVariable.menuAllDishFoodTypeID)
            {
                if (initFoodTypeID == tempFoodType.vFoodTypeGroup && tempFoodType.vIsWebOrder == true)
                {
                    itemList.Add(tempFoodType);
                }
            }

            defineVariable.menu = await globalVariable.posWcf.getListMenuDishByFoodType(initFoodTypeID, false, true);
            for (int i = 0; i < defineVariable.menu.Count; i++)
            {
                // Only dishes belonging directly to this food type and not inactive are kept.
                if (defineVariable.menu[i].vFoodTypeID == initFoodTypeID && defineVariable.menu[i].vInActive == false)
                {
                    tempMenuDish.Add(defineVariable.menu[i]);
                }
            }
            foreach (menuDish tempItem in tempMenuDish)
            {
                itemList.Add(tempItem);
            }

            return true;
        }
        #endregion

        #region override function    
        protected override async void OnAppearing()
        {
            base.OnAppearing();

            // An expired order or an order without an ID sends the user back to the root page
            // instead of loading the menu.
            Shell.SetTabBarIsVisible(this, false);
            if (takeOrderFunction.isOrderExpire(globalVariable.currentOrder, DateTime.Now, globalVariable.globleNHourOrderExpire))
            {
                await DisplayAlert("Expired", "The order was expired", "Ok");
                await Navigation.PopToRootAsync();
            }
            else if (globalVariable.currentOrder.vOrderID == "")
            {
                await Navigation.PopToRootAsync();
            }
            else
            {
                // BindingContext works as a one-time load flag: it is cleared after loading, so
                // returning from child pages does not reload the menu.
                if (BindingContext != null)
                {
                    await loadData();
                    BindingContext = null;
                }
            }
        }
        #endregion

        #region Free Coupon Item
        /// <summary>
        /// Offers one free item the order qualifies for and returns true only if one was added.
        /// Nothing happens when the store has no free-coupon food type.
        /// </summary>
        async Task<bool> popUpFreeItemChoice()
        {
            localIsBusy = true;
            bool isAddFreeItem = false;
            if (defineVariable.restaurant.vFreeCouponItemFoodTypeID == "")
            {
                localIsBusy = false;
                return isAddFreeItem;
            }
            // Free items added earlier are removed first, so the choice is made again against the
            // current order total.
            globalVariable.currentOrder.removeFreeCouponItem();
            List<menuDish> tempListFreeItem = await globalVariable.posWcf.getListMenuDishByFoodType(defineVariable.restaurant.vFreeCouponItemFoodTypeID, false, false);
            List<string> listTempFreeItem = new List<string>();
            double tempEligibleTotal = globalVariable.currentOrder.getEligibleTotalForCouponAmount();
            foreach (var freeItem in tempListFreeItem)
            {
                if (takeOrderFunction.isFreeItemEligibleForOrder(globalVariable.currentOrder, freeItem, tempEligibleTotal))
                {
                    // Items are listed by their first-language name and matched back by that name,
                    // so with duplicate names the first match wins.
                    listTempFreeItem.Add(freeItem.vDishName[0]);
                }
            }

            if (listTempFreeItem.Count == 0)
            {
                return isAddFreeItem;
            }
            string userResponse = await DisplayActionSheet("Free Item", "Cancel", "", listTempFreeItem.ToArray());
            // Cancel returns its own button text, which normally matches no dish name, so nothing
            // is added.
            if (userResponse != "")
            {
                menuDish tempMenuDish = null;
                foreach (var freeItem in tempListFreeItem)
                {
                    if ((freeItem.vDishName[0]) == userResponse)
                    {
                        tempMenuDish = freeItem;
                        break;
                    }
                }

                if (tempMenuDish != null)
                {
                    isAddFreeItem = velmeTia.takeOrderFunction.addFreeItemToCurrentOrder(ref globalVariable.currentOrder, tempMenuDish, localUserID);
                }
            }
            localIsBusy = false;
            return isAddFreeItem;
        }

        /// <summary>
        /// Shows the free coupon items in PageSelectItemDisplay with no confirm button. The coupon
        /// button is disabled until that page closes.
        /// </summary>
        private async Task showFreeItemList()
        {
            btnCouponList.IsEnabled = false;
            List<menuDish> tempListFreeItem = await globalVariable.posWcf.getListMenuDishByFoodType(defineVariable.restaurant.vFreeCouponItemFoodTypeID, false, false);
            ObservableCollection<itemDisplay> tempListItemDisplay = new ObservableCollection<itemDisplay>();
            itemDisplay tempItemDisplayFreeDish = null;
            foreach (var freeItem in tempListFreeItem)
            {
                if (freeItem != null)
                {
                    tempItemDisplayFreeDish = new itemDisplay(freeItem, 90, 90, "",
                        90, 90, false, null,
                        "logo.png");
                    // Caption built from the order total each item needs, formatted as currency
                    // with a trailing "+".
                    tempItemDisplayFreeDish.vText1 = "w purchase of " + posCommonApi.FormatCurrency(freeItem.getfreeItemForOrderTotal()) + "+";
                    tempListItemDisplay.Add(tempItemDisplayFreeDish);
                }
            }
            Page tempChoosePage = new PageSelectItemDisplay();
            var tempPassData = new passDataBindingContext();
            tempPassData.isShowConfirmButton = false;
            tempPassData.title = "Coupon List";
            tempPassData.ListItemDisplay = tempListItemDisplay;
            // The same free dishes are passed twice: as display tiles and as the raw objects
            // behind them.
            tempPassData.type = 1;
            tempPassData.ListSelectItem = tempListFreeItem.ToList<object>();
            tempChoosePage.BindingContext = tempPassData;
            tempChoosePage.Disappearing += (sender2, e2) =>
            {

                btnCouponList.IsEnabled = true;
            };
            await Navigation.PushModalAsync(tempChoosePage);
        }
        #endregion
    }
}

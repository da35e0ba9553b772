/*
 * Lets a user browse the menu and build an order. On first appearance it loads food-type lists
 * from the POS service, fills a category strip with top-level web-order food types and shows the
 * first one. A tap on a category or sub-category goes through takeItemAction, which either
 * rebuilds the item grid (displayDishFoodType, fed by getCurFoodTypeToItemList through itemList)
 * or opens a dish detail page. A history of displayed food type IDs drives Go Back. The Cart
 * button requires a login, may apply a first-order coupon and offer a free item, then opens the
 * order detail page. State is shared through static globalVariable and defineVariable members,
 * mainly currentOrder and the menu lists.
 */
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Linq;
using System.Net.Http;
using System.Threading.Tasks;
using solvaRa.Services;
using velmeTia;
using Xamarin.Essentials;
using Xamarin.Forms;
using Xamarin.Forms.Xaml;
using ZXing.Net.Mobile.Forms;
using Plugin.FirebasePushNotification;

namespace solvaRa.Views
{
    [XamlCompilation(XamlCompilationOptions.Compile)]
    public partial class PageChooseItem : ContentPage
    {
        /// <summary>
        /// Set to true while the free-item prompt in popUpFreeItemChoice is running.
        /// </summary>
        bool localIsBusy;
        string msgAreYouSure = "Are you sure?";
        string msgTheSystemDoesNotAllow = "The System does not allow.";
        string msgTheItemisNotAvailableAtThisTime = "The item is not available at this time";
        /// <summary>
        /// Food type IDs in the order they were displayed. displayDishFoodType appends one on every
        /// call, goBackButton trims entries off the end, and a category tap resets the list.
        /// </summary>
        List<string> lastClickFoodTypeList = new List<string>();
        /// <summary>
        /// Mixed list of sub-category menuFoodType objects followed by menuDish objects for the
        /// food type being shown. getCurFoodTypeToItemList rebuilds it and displayDishFoodType
        /// turns it into grid items.
        /// </summary>
        List<object> itemList = new List<object>();
        string localStoreLogo = "logo.png";
        string msgCount = "Count";
        string msgTotal = "Total";

        /// <summary>
        /// Bound to the dish grid in the constructor. It is also handed whole to PageItemDetail as
        /// its BindingContext.
        /// </summary>
        public ObservableCollection<itemDisplay> listMenuDishItemDisplay = new ObservableCollection<itemDisplay>();
        public ObservableCollection<itemDisplay> listMenuFoodTypeItemDisplay = new ObservableCollection<itemDisplay>();

        /// <summary>
        /// Width and height values passed to the itemDisplay constructor for category tiles, dish
        /// tiles and dish images.
        /// </summary>
        Size uiSizeForMenuFoodTypeItem = new Size(90, 90);
        Size uiSizeForMenuDishItem = new Size(140, 130);
        Size uiSizeForMenuDishImage = new Size(90, 90);
        /// <summary>
        /// Filled from globalVariable.globleWebUriEndPoint in loadData and used as the prefix of
        /// every image URL built on this page.
        /// </summary>
        string localBaseUri = "";

        /// <summary>
        /// Data objects handed to the image buttons through setData in loadData.
        /// </summary>
        public itemDisplay localGoBackImgButton = new itemDisplay();
        public itemDisplay localOrderDetailImageButton = new itemDisplay();
        public itemDisplay localNextImgButton = new itemDisplay();

        string localUserID = "appUser";

        public int localTopColumnSpan = 3;


        /// <summary>
        /// Rebuilds the dish grid for one food type. The food type comes from initMenuFoodType when
        /// given, otherwise it is looked up by ID. The grid is hidden and a spinner runs until
        /// every web-order item has been turned into an itemDisplay with its text, price and image
        /// URL. Returns true once the grid is filled.
        /// </summary>
        async Task<bool> displayDishFoodType(string initFoodTypeID, menuFoodType initMenuFoodType = null, bool initDoNotTurnOffSubFtPanel = false, Button initButton = null)
        {
            loadProgressItem.IsRunning = true;
            gvitemFlv.IsVisible = false;
            listMenuDishItemDisplay.Clear();
            itemDisplay tempItem = null;
            menuFoodType tempMenuFoodType = new menuFoodType();

            string tempPriceColor = "";
            string tempUrl = "";


            if (initMenuFoodType == null)
            {
                // If the lookup yields a food type with an empty ID, the requested ID is written
                // into it so the fetch below still uses that ID.
                tempMenuFoodType = takeOrderFunction.getMenuDishFoodTypeByID(initFoodTypeID);
                if (tempMenuFoodType.vFoodTypeID == "")
                {
                    tempMenuFoodType.vFoodTypeID = initFoodTypeID;
                }
            }
            else {
                tempMenuFoodType = initMenuFoodType;
            }
            // Both branches call getLinkMenuSubItemFoodType. The else branch also clears
            // globalTemporaryDishID, so a pending value is used for one display only.
            if (globalVariable.globalTemporaryDishID == "")
            {
                tempMenuFoodType.getLinkMenuSubItemFoodType();
            }
            else
            {
                tempMenuFoodType.getLinkMenuSubItemFoodType();
                globalVariable.globalTemporaryDishID = "";
            }
            // Fills itemList with this food type's sub-categories and dishes. It also sets
            // lastDishFoodTypeID, which the next line sets again.
            await getCurFoodTypeToItemList(tempMenuFoodType.vFoodTypeID);
            globalVariable.lastDishFoodTypeID = tempMenuFoodType.vFoodTypeID;
            // Appended on every call, including calls made by goBackButton. That is why
            // goBackButton removes two entries after redisplaying.
            lastClickFoodTypeList.Add(globalVariable.lastDishFoodTypeID);
            listMenuDishItemDisplay.Clear();
            menuFoodType tempFoodType = new menuFoodType();
            menuDish tempDish = new menuDish();

            foreach (object curItem in itemList)
            {
                tempItem = null;
                // The constructor supplies vImage and vName, which are used below to build the
                // image URL and the dual name.
                tempItem = new itemDisplay(curItem, uiSizeForMenuDishItem.Width, uiSizeForMenuDishItem.Height, "", uiSizeForMenuDishImage.Width, uiSizeForMenuDishImage.Height, defineVariable.restaurant.vClientMobileMenuItemDonotUsebackGroundColor, Color.Transparent, localStoreLogo);

                if (curItem is menuFoodType)
                {
                    tempFoodType = (menuFoodType)curItem;
                    // Sub-categories not flagged for web ordering are skipped and never reach the
                    // grid.
                    if (tempFoodType.vIsWebOrder == false)
                    {
                        continue;
                    }

                    tempItem.vText = tempFoodType.vFoodTypeName[globalVariable.maskLang];
                    // Example: with base B and vImage a.jpg, the URL becomes
                    // B/images/foodtype/a.jpg. Dishes use /images/dish/ instead.
                    tempUrl = localBaseUri + "/images/foodtype/" + tempItem.vImage;
                }
                else if (curItem is menuDish)
                {
                    tempDish = (menuDish)curItem;
                    if (tempDish.vIsWebOrder == false)
                    {
                        continue;
                    }
                    tempItem.vText = tempDish.vDishName[globalVariable.maskLang];
                    // The price text depends on the current order type and on the language index
                    // maskLang.
                    tempPriceColor = takeOrderFunction.getDishPriceForClient(tempDish, globalVariable.currentOrder.vOrderType, (defineVariable.Language)globalVariable.maskLang);
                    tempUrl = localBaseUri + "/images/dish/" + tempItem.vImage;
                }

                // When the restaurant hides prices on the menu, the price text is blanked just
                // before it is assigned.
                if (defineVariable.restaurant.vClientMobileIsShowPriceOnEmenu == false)
                {
                    tempPriceColor = "";
                }
                tempItem.vStrPrice = tempPriceColor;
                tempItem.vUrlImage = tempUrl;
                tempItem.vImageHeight = defineVariable.restaurant.vAppListItemImageRequestHeight;

                if (defineVariable.restaurant.vIsUseDualName)
                {
                    // Combines the item's vName with the language-specific text when the
                    // restaurant uses dual names.
                    tempItem.vText = globalVariable.getItemNameForDualName(tempItem.vName, tempItem.vText);
                }


                listMenuDishItemDisplay.Add(tempItem);
            }
            loadProgressItem.IsRunning = false;
            gvitemFlv.IsVisible = true;
            return true;
        }

        /// <summary>
        /// Offers the customer one free item from the restaurant's free-coupon food type. Returns
        /// false when no such food type is configured, when no dish qualifies, or when nothing is
        /// added. Returns true when addFreeItemToCurrentOrder reports success.
        /// </summary>
        async Task<bool> popUpFreeItemChoice()
        {
            localIsBusy = true;
            bool isAddFreeItem = false;
            if (defineVariable.restaurant.vFreeCouponItemFoodTypeID == "") {
                localIsBusy = false;
                return isAddFreeItem;
            }
            
            // Any free coupon item already on the order is removed first, so eligibility and the
            // new choice start from an order without one.
            globalVariable.currentOrder.removeFreeCouponItem();
            List<menuDish> tempListFreeItem = await globalVariable.posWcf.getListMenuDishByFoodType(defineVariable.restaurant.vFreeCouponItemFoodTypeID, false,false);
            List<string> tempNameList = new List<string>();

            // Computed once and reused for every candidate dish's eligibility check.
            double eligibleTotal = globalVariable.currentOrder.getEligibleTotalForCouponAmount();

            foreach (menuDish tempDish in tempListFreeItem) {
                if (takeOrderFunction.isFreeItemEligibleForOrder(globalVariable.currentOrder, tempDish, eligibleTotal))
                {
                    // Names are shown in language index 0. The chosen name is matched back against
                    // the same index below, and the first dish with that name wins.
                    tempNameList.Add(tempDish.vDishName[0]);
                }
            }

            if (tempNameList.Count == 0) {
                return isAddFreeItem;
            }


            // The sheet has a Cancel button and an empty destruction label. It returns the tapped
            // text.
            string result = await DisplayActionSheet("Free Item", "Cancel", "", tempNameList.ToArray());
            

            if (result != "") {

                menuDish tempMenuDish = null;

                // Finds the first dish whose language-0 name equals the tapped text. Cancel
                // matches no dish unless a dish has that name.
                foreach (var dishItem in tempListFreeItem) {
                    if (dishItem.vDishName[0] == result)
                    {
                        tempMenuDish = dishItem;
                        break;
                    }
                }

                if (tempMenuDish!=null) {
                    // currentOrder is passed by ref, so the helper can change the shared order
                    // directly.
                    isAddFreeItem = takeOrderFunction.addFreeItemToCurrentOrder(ref globalVariable.currentOrder, tempMenuDish, localUserID);
                }
            }


            localIsBusy = false;

            return isAddFreeItem;
        }

        /// <summary>
        /// Acts on a tapped menu object. A food type refreshes the grid; if getLinkMenuItemFoodType
        /// returns an ID, the linked food type is shown instead. A dish is checked against its time
        /// section and its food type's schedule, located in the grid, then opened in
        /// PageItemDetail. Returns false when the item has an empty ID, is unavailable or is not
        /// found in the grid.
        /// </summary>
        async Task<bool> takeItemAction(object initObject)
        {
            string tempCommand = "";
            menuDish tempMenuDish = new menuDish();
            menuSubDish tempSubMenuDish = new menuSubDish();

            object tempObject = initObject;

            if (tempCommand.Contains("<ftPageDown>") || tempCommand.Contains("<cookingStyleAction>")
                || tempCommand.Contains("<with>"))
            {
                
            }
            else
            {
                if (tempObject is menuFoodType)
                {
                    menuFoodType tempMenu = (menuFoodType)tempObject;
                    // A food type with an empty ID does nothing and returns false.
                    if (tempMenu.vFoodTypeID == "")
                    {
                        return false;
                    }

                    string tempMenuFoodTypeID = tempMenu.getLinkMenuItemFoodType();
                    if (!string.IsNullOrEmpty(tempMenuFoodTypeID))
                    {
                        await displayDishFoodType(tempMenuFoodTypeID);
                    } else {
                        await displayDishFoodType("", tempMenu);
                    }
                    
                }
                else if (!tempCommand.Contains("<subFt>"))
                {
                    if (tempObject is menuDish)
                    {
                        globalVariable.currentDish = (menuDish)tempObject;
                        tempMenuDish = globalVariable.currentDish;
                        // Checks the dish's own time section. If the section does not allow
                        // ordering now, the alert shows the schedule name and the dish is not
                        // opened.
                        if (tempMenuDish.getTimeSectionID() != "")
                        {
                            if (takeOrderFunction.isAllowForTimeSection(defineVariable.restaurant, tempMenuDish.getTimeSectionID()) == false)
                            {
                                
                                await DisplayAlert(msgTheItemisNotAvailableAtThisTime, takeOrderFunction.getTimeSectionScheduleName(defineVariable.restaurant, tempMenuDish.getTimeSectionID()), "Ok");
                                return false;
                            }
                        }
                        menuFoodType tempFoodType = new menuFoodType();
                        // The food type's schedule is checked against server time in the
                        // restaurant's web-order time zone, not the device clock.
                        if (defineVariable.restaurant.vIsEnableUseTimesessionForMenu || tempMenuDish.vIsWebOrder)
                        {
                            tempFoodType = takeOrderFunction.getMenuDishFoodTypeByID(globalVariable.currentDish.vFoodTypeID);
                            if (tempFoodType.vTimeSectionXml != "") {
                                if (tempFoodType.isShowFoodType(await globalVariable.posWcf.getServerTime(defineVariable.restaurant.vWebOrderTimeZone)) == false) {
                                    
                                    await DisplayAlert(msgTheItemisNotAvailableAtThisTime, takeOrderFunction.getTimeSectionScheduleName(defineVariable.restaurant,"", tempFoodType.vTimeSectionXml), "Ok");
                                    return false;
                                }
                            }

                        }


                        // Takes the first grid entry with the same vItemID as the dish and stores
                        // its index globally.
                        for (int i = 0; i < listMenuDishItemDisplay.Count; i++)
                        {
                            if (listMenuDishItemDisplay[i].vItemID == globalVariable.currentDish.vItemID)
                            {
                                globalVariable.currentDisplayDishIndex = i;
                                break;
                            }
                        }
                        if (globalVariable.currentDisplayDishIndex == -1)
                        {
                            return false;
                        }
                        // The large image reuses the thumbnail URL.
                        listMenuDishItemDisplay[globalVariable.currentDisplayDishIndex].vUrlLargeImage = listMenuDishItemDisplay[globalVariable.currentDisplayDishIndex].vUrlImage;
                        listMenuDishItemDisplay[globalVariable.currentDisplayDishIndex].vDishMenuFoodType = tempFoodType;

                        Page tempPage = new PageItemDetail();
                        // The detail page gets the whole grid list. The chosen entry is identified
                        // by globalVariable.currentDisplayDishIndex.
                        tempPage.BindingContext = listMenuDishItemDisplay;

                        // When the detail page closes, passing false recalculates the order before
                        // the cart label is refreshed.
                        tempPage.Disappearing += (sender2, e2) =>
                        {
                            displayOrderInfo(false);
                        };

                        await Navigation.PushModalAsync(tempPage);
                    }
                }
            }
            return true;
        }

        /// <summary>
        /// Builds the category strip from defineVariable.menuFoodTypeID, which loadData fills with
        /// top-level web-order food types. The web-order check is applied again here.
        /// </summary>
        void loadFoodType()
        {
            listMenuFoodTypeItemDisplay.Clear();
            itemDisplay tempItem;


            foreach (menuFoodType tempFt in defineVariable.menuFoodTypeID)
            {
                if (tempFt.vIsWebOrder)
                {
                    tempItem = new itemDisplay(tempFt, uiSizeForMenuFoodTypeItem.Width, uiSizeForMenuFoodTypeItem.Height, "", 90, 90, defineVariable.restaurant.vClientMobileMenuItemDonotUsebackGroundColor, Color.Transparent, "logo.png");
                    tempItem.vUrlImage = localBaseUri + "/images/foodtype/" + tempItem.vImage;

                    if (defineVariable.restaurant.vIsUseDualName && defineVariable.restaurant.vIsUseDualName) {
                        tempItem.vText = globalVariable.getItemNameForDualName(tempItem.vName, tempItem.vText);
                    }

                    listMenuFoodTypeItemDisplay.Add(tempItem);
                }
            }
        }

        /// <summary>
        /// setPageSetting runs before InitializeComponent. The observable collections are bound
        /// once here, so later Clear and Add calls update both views without setting ItemsSource
        /// again.
        /// </summary>
        public PageChooseItem()
        {
            globalVariable.setPageSetting(this);
            InitializeComponent();
            Xamarin.Forms.PlatformConfiguration.iOSSpecific.Page.SetUseSafeArea(On<Xamarin.Forms.PlatformConfiguration.iOS>(), true);

            gvCategory.ItemsSource = listMenuFoodTypeItemDisplay;
            gvCategory.SelectionChanged += GvCategory_SelectionChanged;

            gvitemFlv.ItemsSource = listMenuDishItemDisplay;

            // The dish grid is laid out as a vertical grid with 2 columns.
            gvitemFlv.ItemsLayout = new GridItemsLayout(2,ItemsLayoutOrientation.Vertical);
            gvitemFlv.SelectionChanged += GvitemFlv_SelectionChanged;


            imgBtnGoBack.itemClick += ImgBtnGoBack_itemClick;
            imgBtnNext.itemClick += ImgBtnNext_itemClick;

            btnCouponList.Clicked += BtnCouponList_Clicked;
        }

        private async void BtnCouponList_Clicked(object sender, EventArgs e)
        {
            await showFreeItemList();
        }

        private async void ImgBtnNext_itemClick(object sender, EventArgs e)
        {
            await nextPageButton();
        }

        /// <summary>
        /// Handles Cart. The button stays disabled until a pushed page closes. Without a login it
        /// opens the login page and returns false; requestLogin then either runs this method again
        /// or re-enables the button. Otherwise it may apply a first-order coupon, offers a free
        /// item and pushes the order detail page.
        /// </summary>
        async Task<bool> nextPageButton() {
            imgBtnNext.IsEnabled = false;

            if (globalVariable.globleLoginUserInfo.vLoginID == "")
            {
                await requestLogin();
                return false;
            }

            //修正第一次使用這餐廳, 而且Order裡沒有Coupon, 客戶第一次購物
            if (globalVariable.currentOrder.vCoupon == 0 && defineVariable.restaurant.vIsFirstOrderUseCouponForNewUser) {
                // The coupon is set only when the order does not already carry the new-user coupon
                // type and the server reports zero visits for this login. Because of &&, the
                // service call happens only when the first test passes.
                if (globalVariable.currentOrder.getCouponType() != (int)defineVariable.typeCoupon.firstOrderCouponForNewUser && await globalVariable.posWcf.getWebLoginUserNumOfComing(globalVariable.globleLoginUserInfo.vLoginID) == 0) {
                    takeOrderFunction.setFirstOrderUseCouponFOrNewUser(ref globalVariable.currentOrder, defineVariable.restaurant);
                }
            }


            // The result is not checked; the order detail page opens whether or not a free item
            // was added.
            await popUpFreeItemChoice();

            Page tempPage = new PageOrderDetail();



            // On return from order detail, the button is re-enabled and the cart count is shown
            // without recalculating.
            tempPage.Disappearing += (sender2, e2) =>
            {
                imgBtnNext.IsEnabled = true;
                displayOrderInfo(true);
            };

            await Navigation.PushAsync(tempPage);
            return true;
        }

        /// <summary>
        /// Opens the login page modally. Its close handler acts only while the page's
        /// BindingContext is non-null. After a successful login it nulls BindingContext and runs
        /// nextPageButton again, so a later Disappearing of the same page does nothing.
        /// </summary>
        async Task<bool> requestLogin()
        {
            Page tempPage = new PageLoginIn();

            tempPage.Disappearing += async (sender2, e2) =>
            {
                if (tempPage.BindingContext == null)
                {
                    return;
                }
                if (globalVariable.globleLoginUserInfo.vLoginID != "")
                {
                    tempPage.BindingContext = null;
                    await Task.Delay(100);
                    await nextPageButton();
                }
                else
                {
                    // No login was made, so only the label is refreshed and Cart is enabled again.
                    displayOrderInfo(true);
                    imgBtnNext.IsEnabled = true;
                }
            };
            await Navigation.PushModalAsync(tempPage);
            return true;
        }

        private async void ImgBtnGoBack_itemClick(object sender, EventArgs e)
        {
            await goBackButton();
        }



        /// <summary>
        /// Steps back one food type in history, or leaves the page. Example: history [A, B, C]
        /// picks B; displaying B appends it, giving [A, B, C, B], and RemoveRange(2, 2) leaves [A,
        /// B]. With 0 or 1 entries, or if the redisplay throws, the page is popped.
        /// </summary>
        async Task<bool> goBackButton() {
            imgBtnGoBack.IsEnabled = false;
            string popCommand = "";
            if (lastClickFoodTypeList.Count == 0)
            {
                popCommand = "";
            }
            else if (lastClickFoodTypeList.Count == 1)
            {
                popCommand = "";
            }
            else
            {
                popCommand = lastClickFoodTypeList[lastClickFoodTypeList.Count - 2];
            }

            bool tempIsContinueToNext = false;
            if (popCommand != "")
            {
                try
                {
                    await displayDishFoodType(popCommand);
                    lastClickFoodTypeList.RemoveRange(lastClickFoodTypeList.Count - 2, 2);
                }
                catch (Exception ex)
                {
                    await Navigation.PopAsync();
                }
                // Re-enabled only on the history path; on the pop path the page is leaving anyway.
                imgBtnGoBack.IsEnabled = true;
            }
            else
            {
                await Navigation.PopAsync();
            }
            return tempIsContinueToNext;
        }

        /// <summary>
        /// The selection is cleared after the action so the same dish can be tapped again. The null
        /// selection this causes is ignored by the check at the top.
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
            if (gvCategory.SelectedItem != null) {
                // A category tap starts a new history. A later Go Back from the first level
                // therefore leaves the page.
                lastClickFoodTypeList = new List<string>();
                itemDisplay tempItemDisplay = (itemDisplay)gvCategory.SelectedItem;
                await takeItemAction(tempItemDisplay.vObjItem);
            }
        }


        /// <summary>
        /// Rebuilds itemList for one food type. First come web-order food types whose
        /// vFoodTypeGroup equals the given ID. Then come the active dishes fetched from the service
        /// whose vFoodTypeID matches. Also replaces the global defineVariable.menu with the fetched
        /// list.
        /// </summary>
        async Task<bool> getCurFoodTypeToItemList(string initFoodTypeID)
        {
            List<object> tempMenuDish = new List<object>();
            menuFoodType tempMenuFoodType = new menuFoodType();
            globalVariable.lastDishFoodTypeID = initFoodTypeID;
            itemList.Clear();


            foreach (menuFoodType currentMenuFoodType in defineVariable.menuAllDishFoodTypeID)
            {
                if (initFoodTypeID == currentMenuFoodType.vFoodTypeGroup)
                {
                    if (currentMenuFoodType.vIsWebOrder)
                    {
                        itemList.Add(currentMenuFoodType);
                    }
                    
                }
                if (initFoodTypeID == currentMenuFoodType.vFoodTypeID)
                {
                    if (currentMenuFoodType.vIsWebOrder) {
                        
                    }
                }
            }

            
            // Overwrites the shared defineVariable.menu. The fetched dishes are then filtered
            // again by food type ID and active state.
            defineVariable.menu = await globalVariable.posWcf.getListMenuDishByFoodType(initFoodTypeID,false,true);

            #region

            
            for (int i = 0; i <= defineVariable.menu.Count - 1; i++)
            {
                if (defineVariable.menu[i].vFoodTypeID == initFoodTypeID && defineVariable.menu[i].vInActive == false)
                {
                    tempMenuDish.Add(defineVariable.menu[i]);
                }
            }
            
            foreach (menuDish tempPkMenu in tempMenuDish)
            {
                itemList.Add(tempPkMenu);
            }
            #endregion
            return true;
        }

        /// <summary>
        /// 0表示只是顯示出來, 不用Calculate
        /// </summary>
        void displayOrderInfo(bool initIsNoRequireCalculate = false)
        {
            // With the default false, the order is recalculated before its dish count is read for
            // the label.
            if (initIsNoRequireCalculate == false)
            {
                globalVariable.currentOrder.calculateOrder();
            }
            if (globalVariable.currentOrder.vTotalOrderDishCount > 0)
            {
                imgBtnNext.Text = "Cart (" + globalVariable.currentOrder.vTotalOrderDishCount.ToString() + ")";
            }
            else
            {
                imgBtnNext.Text = "Cart (" + globalVariable.currentOrder.vTotalOrderDishCount.ToString() + ")";
            }
        }

        /// <summary>
        /// Runs the first load. It sets the base URI and button data, shows or hides the coupon
        /// button, fetches dish, accessory and request food types, then fills and shows the
        /// category strip. Exceptions from button setup, and from opening the first category, are
        /// swallowed. For example, an empty category list makes index 0 throw, and the page shows
        /// an empty grid.
        /// </summary>
        async Task<bool> loadData()
        {
            loadProgressCategory.IsRunning = true;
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

            if (defineVariable.restaurant.vIsShowCouponList)
            {
                btnCouponList.IsVisible = true;
                // The title column span resource is set to 2 while the coupon button is visible
                // and to 3 otherwise.
                Application.Current.Resources["myChooseItemPageColumnSpanTitle"] = 2;

            }
            else {
                btnCouponList.IsVisible = false;
                Application.Current.Resources["myChooseItemPageColumnSpanTitle"] = 3;
            }

            gvCategory.IsVisible = false;
            // The three food-type lists are fetched one after another. Dish types pass false as
            // the second argument; accessory and request types pass true.
            defineVariable.menuAllDishFoodTypeID = await globalVariable.posWcf.getAllFoodType(defineVariable.foodType.dish, false, defineVariable.restaurant.vMenuStoreID);
            defineVariable.menuAccessoryFoodType = await globalVariable.posWcf.getAllFoodType(defineVariable.foodType.accessory, true, defineVariable.restaurant.vMenuStoreID);
            defineVariable.menuRequestFoodType = await globalVariable.posWcf.getAllFoodType(defineVariable.foodType.request, true, defineVariable.restaurant.vMenuStoreID);
            defineVariable.menuFoodTypeID.Clear();

            foreach (var currentItem in defineVariable.menuAllDishFoodTypeID)
            {
                // A food type with an empty group is top-level. Sub-categories name their parent's
                // ID in vFoodTypeGroup, which getCurFoodTypeToItemList matches on.
                if (currentItem.vFoodTypeGroup == "" && currentItem.vIsWebOrder)
                {
                    defineVariable.menuFoodTypeID.Add(currentItem);
                }
            }

            loadFoodType();
            try {
                lastClickFoodTypeList = new List<string>();
                // Opens the first top-level category so the grid is not empty on arrival.
                await takeItemAction(defineVariable.menuFoodTypeID[0]);
            } catch (Exception ex) {
            
            }
            loadProgressCategory.IsRunning = false;
            gvCategory.IsVisible = true;

            return true;
            
        }



        /// <summary>
        /// Runs on every appearance, including returns from pushed pages. An expired order or an
        /// order with an empty ID sends the user to the root page. The data loads only while
        /// BindingContext is non-null, and BindingContext is then cleared, so later appearances
        /// skip the reload.
        /// </summary>
        protected override async void OnAppearing()
        {
            base.OnAppearing();
            
            // Hides the shell tab bar on this page.
            Shell.SetTabBarIsVisible(this, false);

            //如果Order已經Expire, 就回到HomePage
            if (takeOrderFunction.isOrderExpire(globalVariable.currentOrder, DateTime.Now, globalVariable.globleNHourOrderExpire) == true)
            {
                await DisplayAlert("Expired", "The order was expired", "Ok");
                await Navigation.PopToRootAsync();
                return;
            }

            if (globalVariable.currentOrder.vOrderID == "") {
                await Navigation.PopToRootAsync();
                return;
            }

            if (BindingContext != null)
            {
                await loadData();
                BindingContext = null;
                return;
            }
        }

        /// <summary>
        /// Shows the free-coupon dishes in PageSelectItemDisplay as a list with no confirm button.
        /// The list is passed through passDataBindingContext with type 1. The coupon button stays
        /// disabled until that modal closes.
        /// </summary>
        private async Task<bool> showFreeItemList()
        {
            btnCouponList.IsEnabled = false;
            List<menuDish> tempListFreeItem = await globalVariable.posWcf.getListMenuDishByFoodType(defineVariable.restaurant.vFreeCouponItemFoodTypeID, false, false);

            Page tempPage = new PageSelectItemDisplay();


            ObservableCollection<itemDisplay> displayList = new ObservableCollection<itemDisplay>();
            

            foreach (var item in tempListFreeItem) {
                itemDisplay d = null;
                if (item != null) {
                    d = new itemDisplay(item, 90, 90, "", 90,90,false,null ,"logo.png");
                    // Shows the order total the item requires, formatted by
                    // posCommonApi.FormatCurrency and followed by a plus sign.
                    d.vText1 = "w purchase of " + posCommonApi.FormatCurrency(item.getfreeItemForOrderTotal()) + "+";
                    displayList.Add(d);
                }
            }

            
            passDataBindingContext p = new passDataBindingContext();
            p.isShowConfirmButton = false;
            p.title = "Coupon List";
            p.ListItemDisplay = displayList;
            p.type = 1;
            // ListSelectItem holds the fetched dishes as returned, while the display list leaves
            // out null entries.
            p.ListSelectItem = tempListFreeItem.ToList<object>();

            tempPage.BindingContext = p;

            tempPage.Disappearing += (sender2, e2) =>
            {
                btnCouponList.IsEnabled = true;
            };

            await Navigation.PushModalAsync(tempPage);
            return true;
        }

        
    }
}

/*
 * Drives a menu-browsing page: a one-column category grid and a two-column grid of sub-categories
 * and dishes, both filled from server calls through globalVariable.posWcf and shared state in
 * defineVariable and globalVariable. OnAppearing validates the current order and calls loadData,
 * which fetches the food types and shows the first category. A tap on a grid goes through
 * takeItemAction, which either redraws the item grid with displayDishFoodType or opens the dish
 * detail page. lastClickFoodTypeList records the categories shown so that Go Back can step back
 * through them. The cart button checks login, applies a first-order coupon, offers eligible free
 * items and then opens the order detail page.
 */
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Threading.Tasks;
using Xamarin.Forms;
using Xamarin.Forms.PlatformConfiguration;
using Xamarin.Forms.Xaml;
using velmeTia;
using Xamarin.Essentials;
using System.Linq;

using System.Net.Http;
using Plugin.FirebasePushNotification;

namespace solvaRa.Views
{
    [XamlCompilation(XamlCompilationOptions.Compile)]
    public partial class PageChooseItem3 : ContentPage
    {
        /// <summary>
        /// Set while popUpFreeItemChoice runs and cleared on its exits; no other shown code reads
        /// it.
        /// </summary>
        bool localIsBusy;
        /// <summary>
        /// Items in the right-hand grid (gvitemFlv). displayDishFoodType rebuilds it for each
        /// category, and takeItemAction hands the whole collection to the detail page.
        /// </summary>
        public ObservableCollection<itemDisplay> listMenuDishItemDisplay = new ObservableCollection<itemDisplay>();
        /// <summary>
        /// Top-level categories for gvCategory, rebuilt by loadFoodType.
        /// </summary>
        public ObservableCollection<itemDisplay> listMenuFoodTypeItemDisplay = new ObservableCollection<itemDisplay>();
        /// <summary>
        /// Size passed to each category tile; dish tiles use the two sizes below for the tile and
        /// its image.
        /// </summary>
        Size uiSizeForMenuFoodTypeItem = new Size(90, 90);
        Size uiSizeForMenuDishItem = new Size(140, 130);
        Size uiSizeForMenuDishImage = new Size(90, 90);

        string msgAreYouSure = "Are you sure?";

        string msgTheSystemDoesNotAllow = "The System does not allow.";
        string msgTheItemisNotAvailableAtThisTime = "The item is not available at this time";
        string localBaseUri = "";

        /// <summary>
        /// History of displayed category IDs, newest last. displayDishFoodType appends,
        /// goBackButton trims two entries after re-showing one, and a category tap or loadData
        /// starts a fresh list.
        /// </summary>
        List<string> lastClickFoodTypeList = new List<string>();
        public itemDisplay localGoBackImgButton = new itemDisplay();
        public itemDisplay localOrderDetailImageButton = new itemDisplay();
        public itemDisplay localNextImgButton = new itemDisplay();


        List<object> itemList = new List<object>();

        /// <summary>
        /// Fallback image name passed to each dish tile's itemDisplay.
        /// </summary>
        string localStoreLogo = "logo.png";
        public int localTopColumnSpan = 3;

        string msgCount = "Count";
        string msgTotal = "Total";
        /// <summary>
        /// User ID recorded with a free item when addFreeItemToCurrentOrder puts it in the order.
        /// </summary>
        private string localUserID = "appUser";
        public PageChooseItem3()
        {
            // Page settings are applied before InitializeComponent builds the XAML controls.
            globalVariable.setPageSetting(this);


            InitializeComponent();
            // On iOS the content is kept inside the safe area, clear of the notch and home
            // indicator.
            Xamarin.Forms.PlatformConfiguration.iOSSpecific.Page.SetUseSafeArea(this.On<iOS>(), true);

            //======
            gvCategory.ItemsSource = listMenuFoodTypeItemDisplay;
            // One tile per row for categories, while the dish grid below lays out two per row.
            gvCategory.ItemsLayout = new GridItemsLayout(1, ItemsLayoutOrientation.Vertical);
            gvCategory.SelectionChanged += GvCategory_SelectionChanged;


            //======
            gvitemFlv.ItemsSource = listMenuDishItemDisplay;
            gvitemFlv.ItemsLayout = new GridItemsLayout(2, ItemsLayoutOrientation.Vertical);
            gvitemFlv.SelectionChanged += GvitemFlv_SelectionChanged;

            //==========
            
            imgBtnGoBack.itemClick += ImgBtnGoBack_itemClick;
            imgBtnNext.itemClick += ImgBtnNext_itemClick;
            btnCouponList.Clicked += BtnCouponList_Clicked;
        }

        /// <summary>
        /// Each handler wraps an async Task method so that awaits run and the page's own flow stays
        /// in Task methods.
        /// </summary>
        private async void BtnCouponList_Clicked(object sender, EventArgs e)
        {
            await showFreeItemList();
        }

        private async void ImgBtnNext_itemClick(object sender, EventArgs e)
        {
            await nextPageButton();
        }

        /// <summary>
        /// The Next button is disabled at once so repeated taps cannot start a second flow. It is
        /// enabled again only when the login or order detail page disappears.
        /// </summary>
        private async Task nextPageButton()
        {
            imgBtnNext.IsEnabled = false;

            // Without a login ID the user goes to the login page, whose Disappearing handler calls
            // this method again once a login exists.
            if (globalVariable.globleLoginUserInfo.vLoginID == "")
            {
                await requestLogin();
                return;
            }

            // The first-order coupon is applied only when the order has no coupon, the restaurant
            // enables it and it is not already set. It also needs the server to report zero past
            // visits for the user, so that call is made only when the cheaper checks pass.
            if (globalVariable.currentOrder.vCoupon == 0 &&  velmeTia.defineVariable.restaurant.vIsFirstOrderUseCouponForNewUser)
            {
                if (globalVariable.currentOrder.getCouponType() != (int)velmeTia.defineVariable.typeCoupon.firstOrderCouponForNewUser)
                {
                    if (await globalVariable.posWcf.getWebLoginUserNumOfComing(globalVariable.globleLoginUserInfo.vLoginID) == 0)
                    {
                        velmeTia.takeOrderFunction.setFirstOrderUseCouponFOrNewUser(ref globalVariable.currentOrder, velmeTia.defineVariable.restaurant);
                    }
                }
            }

            // The user may add a free item before the order detail page opens, so that page shows
            // it.
            await popUpFreeItemChoice();


            Page tempPage = new PageOrderDetail();
            // On return the button is enabled again and the cart label is refreshed without
            // recalculating the order.
            tempPage.Disappearing += (sender2, e2) =>
            {
                imgBtnNext.IsEnabled = true;
                displayOrderInfo(true);
            };

            await Navigation.PushAsync(tempPage);

        }

        /// <summary>
        /// Login is shown modally. Its Disappearing handler decides whether to retry checkout or
        /// restore the Next button.
        /// </summary>
        private async Task requestLogin()
        {
            Page tempPage = new PageLoginIn();
            tempPage.Disappearing += async (sender2, e2) =>
            {
                // The handler acts only while the login page still has a binding context. Clearing
                // it before the retry makes a later Disappearing of the same page return at once.
                if (tempPage.BindingContext == null) { return; }
                if (globalVariable.globleLoginUserInfo.vLoginID != "")
                {
                    tempPage.BindingContext = null;
                    // The short delay lets the modal dismissal finish before nextPageButton pushes
                    // the next page.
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
        /// The button stays disabled when the page is popped, since the page leaves; it is enabled
        /// again only after an in-page step back.
        /// </summary>
        private async Task goBackButton()
        {
            imgBtnGoBack.IsEnabled = false;

            // With one or no categories in history there is nothing to step back to, so the page
            // itself is closed.
            if (lastClickFoodTypeList.Count <= 1)
            {
                await Navigation.PopAsync();
            }
            else
            {
                try
                {
                    // Example: history [A, B, C] re-shows B. displayDishFoodType appends B, giving
                    // [A, B, C, B]. RemoveRange then drops the last two, leaving [A, B], with B
                    // again the newest entry.
                    string tempDishFoodTypeID = lastClickFoodTypeList[lastClickFoodTypeList.Count - 2];
                    await displayDishFoodType(tempDishFoodTypeID,null,false,null);
                    lastClickFoodTypeList.RemoveRange(lastClickFoodTypeList.Count - 2, 2);
                }
                catch (Exception e2)
                {
                    await Navigation.PopAsync();
                }
                imgBtnGoBack.IsEnabled = true;
            }
        }

        /// <summary>
        /// The selection is cleared after the action so the same dish can be tapped again. That
        /// clearing fires this handler once more with no selection, and the null check ignores it.
        /// </summary>
        private async void GvitemFlv_SelectionChanged(object sender, SelectionChangedEventArgs e)
        {
            if ((gvitemFlv).SelectedItem != null)
            {
                var tempItemDisplay = (itemDisplay)(gvitemFlv).SelectedItem;
                await takeItemAction(tempItemDisplay.vObjItem);
                (gvitemFlv).SelectedItem = null;
            }
        }

        private async void GvCategory_SelectionChanged(object sender, SelectionChangedEventArgs e)
        {
            if ((gvCategory).SelectedItem != null)
            {
                // A category tap starts a new history, so Go Back works only within the
                // sub-categories reached from this category.
                lastClickFoodTypeList = new List<string>();
                var tempItemDisplay = (itemDisplay)(gvCategory).SelectedItem;
                await takeItemAction(tempItemDisplay.vObjItem);
            }
        }

        /// <summary>
        /// Builds category tiles from defineVariable.menuFoodTypeID, keeping only web-order types.
        /// Each tile image URL is the server base URI plus the food type image path.
        /// </summary>
        void loadFoodType()
        {
            listMenuFoodTypeItemDisplay.Clear();
            foreach (menuFoodType tempMenuFoodType in defineVariable.menuFoodTypeID)
            {
                if (tempMenuFoodType.vIsWebOrder)
                {
                    var tempItemDisplay = new itemDisplay(tempMenuFoodType, uiSizeForMenuFoodTypeItem.Width, uiSizeForMenuFoodTypeItem.Height, "", 90, 90, velmeTia.defineVariable.restaurant.vClientMobileMenuItemDonotUsebackGroundColor, Color.Transparent,  "logo.png");
                    tempItemDisplay.vUrlImage = localBaseUri + "/images/foodtype/" + tempItemDisplay.vImage;
                    if (defineVariable.restaurant.vIsUseDualName)
                    {
                        if (defineVariable.restaurant.vIsUseDualName)
                        {
                            tempItemDisplay.vText = globalVariable.getItemNameForDualName(tempItemDisplay.vName, tempItemDisplay.vText);
                        }
                    }
                    listMenuFoodTypeItemDisplay.Add(tempItemDisplay);
                }
            }
        }

        /// <summary>
        /// initIsToPage starts empty, so none of the marker checks excludes anything. Control
        /// therefore always reaches the food type and dish tests. Returns false when a dish is
        /// unavailable or cannot be found in the grid; otherwise returns true.
        /// </summary>
        private async Task<bool> takeItemAction(object initObject)
        {
            string initIsToPage = "";

            menuDish tempDish = new menuDish();
            menuSubDish tempMenuSubDish = new menuSubDish();

            object tempObject = initObject;
            if (!initIsToPage.Contains("<ftPageDown>")
                && !initIsToPage.Contains("<cookingStyleAction>")
                && !initIsToPage.Contains("<with>")
                )
            {
                if (tempObject is menuFoodType)
                {
                    menuFoodType tempFoodType = (menuFoodType)tempObject;

                    // A food type with an empty ID is rejected before anything is shown.
                    if (tempFoodType.vFoodTypeID == "")
                    {
                        return false;
                    }

                    // A linked food type ID, when present, is shown in place of this type.
                    // Otherwise the type object itself is passed so its ID does not need another
                    // lookup.
                    string tempIsToPage = tempFoodType.getLinkMenuItemFoodType();
                    if (!string.IsNullOrEmpty(tempIsToPage))
                    {
                        await displayDishFoodType(tempIsToPage);
                    }
                    else
                    {
                        await displayDishFoodType("", tempFoodType);
                    }


                }
                else  if (!initIsToPage.Contains("<subFt>"))
                {
                    

                    // The tapped dish becomes globalVariable.currentDish before the availability
                    // checks. A rejected dish therefore still stays as the current dish.
                    if (tempObject is menuDish)
                    {
                        //מתפריט
                        globalVariable.currentDish = (menuDish)tempObject;
                        tempDish = globalVariable.currentDish;
                        // A dish tied to a time section is refused outside that section's
                        // schedule, and the alert shows the schedule name.
                        if (tempDish.getTimeSectionID() != "")
                        {
                            if (!takeOrderFunction.isAllowForTimeSection(defineVariable.restaurant, tempDish.getTimeSectionID()))
                            {
                                await DisplayAlert(msgTheItemisNotAvailableAtThisTime, takeOrderFunction.getTimeSectionScheduleName(defineVariable.restaurant, tempDish.getTimeSectionID()), "Ok");
                                return false;
                            }
                        }

                        menuFoodType tempFoodType = new menuFoodType();

                        // The dish's food type is looked up only when time sessions are on for the
                        // menu or the dish is a web-order dish. Otherwise a blank menuFoodType is
                        // attached to the display item.
                        if (defineVariable.restaurant.vIsEnableUseTimesessionForMenu || tempDish.vIsWebOrder)
                        {
                            tempFoodType = takeOrderFunction.getMenuDishFoodTypeByID(globalVariable.currentDish.vFoodTypeID);
                            if (tempFoodType.vTimeSectionXml != "")
                            {
                                // The food type schedule is checked against the server time in the
                                // restaurant's web-order time zone, not the device clock.
                                DateTime tempSystemDt = await globalVariable.posWcf.getServerTime(defineVariable.restaurant.vWebOrderTimeZone);

                                if (!tempFoodType.isShowFoodType(tempSystemDt))
                                {
                                    await DisplayAlert(msgTheItemisNotAvailableAtThisTime, takeOrderFunction.getTimeSectionScheduleName(defineVariable.restaurant,"", tempFoodType.vTimeSectionXml), "Ok");
                                    return false;
                                }
                            }
                        }

                        // Finds the grid position of the current dish by item ID; the first match
                        // wins.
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

                        // The detail page gets the list image URL as its large image, plus the
                        // resolved food type.
                        listMenuDishItemDisplay[globalVariable.currentDisplayDishIndex].vUrlLargeImage = listMenuDishItemDisplay[globalVariable.currentDisplayDishIndex].vUrlImage;
                        
                        listMenuDishItemDisplay[globalVariable.currentDisplayDishIndex].vDishMenuFoodType = tempFoodType;

                        // The detail page receives the whole dish list as its binding context,
                        // with the chosen dish marked by globalVariable.currentDisplayDishIndex.
                        // The cart count is recalculated when it closes.
                        Page tempPage = new PageItemDetail();
                        tempPage.BindingContext = listMenuDishItemDisplay;
                        tempPage.Disappearing += (sender2, e2) =>
                        {
                            displayOrderInfo();
                        };
                        await Navigation.PushModalAsync(tempPage);


                    }
                    else
                    {

                    }
                }
               


            }
            

            return true;
        }

        /// <summary>
        /// Shows the sub-categories and dishes of a food type in the item grid, with the spinner
        /// running and the grid hidden while it loads. Only the first two parameters are read. It
        /// returns true after a successful load and false when the item fetch reports failure.
        /// </summary>
        async Task<bool> displayDishFoodType(string initFoodTypeID
            , menuFoodType initMenuFoodType = null
            , bool initDoNotTurnOffSubFtPanel = false
            , Button initButton = null
            )
        {
            loadProgressItem.IsRunning = true;
            gvitemFlv.IsVisible = false;

            // Clearing first empties the grid even if the load below reports failure.
            listMenuDishItemDisplay.Clear();

            itemDisplay tempItem = null;
            menuFoodType tempFoodType = new menuFoodType();
            string dishPrice = "";
            string itemName = "";
            string itemImageUrl = "";
            if (initMenuFoodType == null)
            {
                // If the lookup finds no food type, the requested ID is kept on the returned
                // object so the items can still be fetched by it.
                tempFoodType = takeOrderFunction.getMenuDishFoodTypeByID(initFoodTypeID);
                if (tempFoodType.vFoodTypeID == "")
                {
                    tempFoodType.vFoodTypeID = initFoodTypeID;
                }
            }
            else
            {
                tempFoodType = initMenuFoodType;
            }
            tempFoodType.getLinkMenuSubItemFoodType();

            if (await getCurFoodTypeToItemList(tempFoodType.vFoodTypeID))
            {
                // The ID is stored both as the shared last food type and as the newest history
                // entry used by goBackButton.
                globalVariable.lastDishFoodTypeID = tempFoodType.vFoodTypeID;
                lastClickFoodTypeList.Add(globalVariable.lastDishFoodTypeID);

                listMenuDishItemDisplay.Clear();



                menuFoodType tempSubFoodType = new menuFoodType();
                menuDish tempMenuDish = new menuDish();



                // itemList holds sub-categories first, then dishes, and tiles are added in that
                // order. Entries not marked for web order are skipped.
                foreach (object tempObject in itemList)
                {
                    tempItem = null;

                    tempItem = new itemDisplay(tempObject, uiSizeForMenuDishItem.Width, uiSizeForMenuDishItem.Height, "", uiSizeForMenuDishImage.Width, uiSizeForMenuDishImage.Height, velmeTia.defineVariable.restaurant.vClientMobileMenuItemDonotUsebackGroundColor, Color.Transparent,  localStoreLogo);

                    if (tempObject is menuFoodType)
                    {
                        tempSubFoodType = (menuFoodType)tempObject;
                        if (!tempSubFoodType.vIsWebOrder)
                        {
                            continue;
                        }

                        // Names are arrays indexed by the current language mask; prices are
                        // formatted for the current order type and language.
                        itemName = tempSubFoodType.vFoodTypeName[globalVariable.maskLang];
                        itemImageUrl = localBaseUri + "/images/foodtype/" + tempItem.vImage;
                    }
                    else if (tempObject is menuDish)
                    {
                        tempMenuDish = (menuDish)tempObject;

                        if (!tempMenuDish.vIsWebOrder)
                        {
                            continue;
                        }

                        itemName = tempMenuDish.vDishName[globalVariable.maskLang];
                        dishPrice = takeOrderFunction.getDishPriceForClient(tempMenuDish, globalVariable.currentOrder.vOrderType, (defineVariable.Language)globalVariable.maskLang);
                        itemImageUrl = localBaseUri + "/images/dish/" + tempItem.vImage;
                    }

                    // When the restaurant hides prices on the e-menu, each tile's price is
                    // blanked.
                    if (!defineVariable.restaurant.vClientMobileIsShowPriceOnEmenu)
                    {
                        dishPrice = "";
                    }

                    tempItem.vText = itemName;
                    tempItem.vStrPrice = dishPrice;
                    tempItem.vUrlImage = itemImageUrl;
                    tempItem.vImageHeight = defineVariable.restaurant.vAppListItemImageRequestHeight;
                    // With dual names on, the tile text is built from the item name and the
                    // language text by the shared helper.
                    if (defineVariable.restaurant.vIsUseDualName)
                    {
                        tempItem.vText = globalVariable.getItemNameForDualName(tempItem.vName, tempItem.vText);
                    }
                    listMenuDishItemDisplay.Add(tempItem);
                }

                loadProgressItem.IsRunning = false;
                gvitemFlv.IsVisible = true;


                return true;
            }
            loadProgressItem.IsRunning = false;
            gvitemFlv.IsVisible = true;
            return false;
        }

        /// <summary>
        /// Example: with a vTotalOrderDishCount of 3 the button reads "Cart (3)". Callers pass true
        /// when the order total does not need to be recalculated first.
        /// </summary>
        void displayOrderInfo(bool initIsNoRequireCalculate = false)
        {
            if (!initIsNoRequireCalculate)
            {
                globalVariable.currentOrder.calculateOrder();
            }
            imgBtnNext.Text = "Cart (" + globalVariable.currentOrder.vTotalOrderDishCount.ToString() + ")";
            
        }

        /// <summary>
        /// Runs once per page load from OnAppearing. It sets up the buttons, fetches the menu food
        /// types and shows the first category.
        /// </summary>
        private async Task loadData()
        {
            loadProgressCategory.IsRunning = true;
            // Any failure while setting up the buttons is ignored, so the menu still loads.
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
            catch (Exception) { }

            // The shared resource myChooseItemPageColumnSpanTitle is 2 when the coupon list button
            // is shown and 3 when it is hidden.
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

            gvCategory.IsVisible = false;

            // Dish food types are fetched with false and the accessory and request types with true
            // as the second argument. All three lists are for the restaurant's menu store.
            defineVariable.menuAllDishFoodTypeID = await globalVariable.posWcf.getAllFoodType(defineVariable.foodType.dish, false, defineVariable.restaurant.vMenuStoreID, ""); //全部菜單種類,
            defineVariable.menuAccessoryFoodType = await globalVariable.posWcf.getAllFoodType(defineVariable.foodType.accessory, true, defineVariable.restaurant.vMenuStoreID, ""); //全部菜單種類,
            defineVariable.menuRequestFoodType = await globalVariable.posWcf.getAllFoodType(defineVariable.foodType.request, true, defineVariable.restaurant.vMenuStoreID, ""); //全部菜單種類,

            // Top-level categories are the dish food types with no group that are marked for web
            // order.
            defineVariable.menuFoodTypeID.Clear();
            foreach (menuFoodType tempFoodTypeObject in defineVariable.menuAllDishFoodTypeID)
            {
                if (tempFoodTypeObject.vFoodTypeGroup == "" && tempFoodTypeObject.vIsWebOrder)
                {
                    defineVariable.menuFoodTypeID.Add(tempFoodTypeObject);
                }
            }
            loadFoodType();
            try
            {
                lastClickFoodTypeList = new List<string>();
                // The first category is shown at start. On an empty category list the index
                // throws, and the catch keeps the page up with an empty item grid.
                await takeItemAction(defineVariable.menuFoodTypeID[0]);
            }
            catch (Exception e) { string msg = e.Message; }

            loadProgressCategory.IsRunning = false;
            gvCategory.IsVisible = true;



        }
        /// <summary>
        /// Fills itemList for one food type with its web-order sub-types, those whose group equals
        /// the ID, followed by its active dishes. The server dish list replaces
        /// defineVariable.menu, and only dishes whose food type matches the ID exactly are kept.
        /// The only return gives true.
        /// </summary>
        async Task<bool> getCurFoodTypeToItemList(string initFoodTypeID)
        {
            List<object> tempMenuDish = new List<object>();
            velmeTia.menuFoodType tempMenuFoodType = new menuFoodType();
            globalVariable.lastDishFoodTypeID = initFoodTypeID;

            itemList.Clear();
            foreach (menuFoodType tempSubMenuFoodType in velmeTia.defineVariable.menuAllDishFoodTypeID)
            {
                if (initFoodTypeID == tempSubMenuFoodType.vFoodTypeGroup && tempSubMenuFoodType.vIsWebOrder)
                {
                    itemList.Add(tempSubMenuFoodType);
                }
            }

            //.開發時,因為常常要新增菜單, 所以設為 false
            defineVariable.menu = await globalVariable.posWcf.getListMenuDishByFoodType(initFoodTypeID, false, true);


            for (int i = 0; i < defineVariable.menu.Count; i++)
            {
                if (defineVariable.menu[i].vFoodTypeID == initFoodTypeID)
                {
                    if (!defineVariable.menu[i].vInActive)
                    {
                        tempMenuDish.Add(defineVariable.menu[i]);
                    }
                }
            }
            foreach (menuDish tempSubMenuDish in tempMenuDish)
            {
                itemList.Add(tempSubMenuDish);
            }


            return true;
        }

        /// <summary>
        /// The tab bar is hidden on this page. Each appearance first checks that the current order
        /// still exists and has not expired.
        /// </summary>
        protected override async void OnAppearing()
        {
            base.OnAppearing();
            Shell.SetTabBarIsVisible(this, false);
            // An order older than globalVariable.globleNHourOrderExpire, measured against the
            // device clock, sends the user back to the root page.
            if (takeOrderFunction.isOrderExpire(globalVariable.currentOrder, DateTime.Now, globalVariable.globleNHourOrderExpire))
            {

                await DisplayAlert("Expired", "The order was expired", "Ok");

                await Navigation.PopToRootAsync();
                return;
            }

            if (globalVariable.currentOrder.vOrderID == "")
            {
                await Navigation.PopToRootAsync();
                return;
            }


            // The binding context acts as a one-time load flag: data loads only while it is set,
            // and clearing it stops returns from child pages from reloading the menu.
            if (BindingContext != null)
            {
                await loadData();
                BindingContext = null;
            }
        }
        /// <summary>
        /// Offers free items the order qualifies for and adds the one the user picks. It returns
        /// true only when an item was added. With no free-coupon food type configured it returns
        /// false at once.
        /// </summary>
        async Task<bool> popUpFreeItemChoice()
        {
            localIsBusy = true;

            bool isAddFreeItem = false;

            if (velmeTia.defineVariable.restaurant.vFreeCouponItemFoodTypeID == "")
            {
                localIsBusy = false;
                return isAddFreeItem;
            }

            // Any free coupon item already in the order is removed first. Eligibility is then
            // judged on the order without it, and a new choice replaces the old one.
            globalVariable.currentOrder.removeFreeCouponItem();

            //---
            //本範例使用 false
            List<menuDish> tempListFreeItem = await globalVariable.posWcf.getListMenuDishByFoodType(velmeTia.defineVariable.restaurant.vFreeCouponItemFoodTypeID, false,false);
            
            List<string> tempListString = new List<string>();

            // Each free dish is tested against the order's eligible total for coupon amounts, and
            // the first-language name of each passing dish is offered.
            double tempOrderTotalAfterDiscount = globalVariable.currentOrder.getEligibleTotalForCouponAmount();

            foreach (menuDish tempMenuDish in tempListFreeItem)
            {
                if (takeOrderFunction.isFreeItemEligibleForOrder(globalVariable.currentOrder, tempMenuDish, tempOrderTotalAfterDiscount))
                {
                    tempListString.Add(tempMenuDish.vDishName[0]);
                }
            }

            if (tempListString.Count == 0)
            {
                return isAddFreeItem;
            }

            // Tapping Cancel returns the "Cancel" text, which matches a free dish only if one has
            // that name. In that case nothing is added.
            string result = await DisplayActionSheet("Free Item", "Cancel", "", tempListString.ToArray());

            if (result != "")
            {
                menuDish tempMenuDish = null;

                // The chosen name is matched back to its dish by first-language name, and the
                // first match wins.
                foreach (menuDish tempSubMenuDish in tempListFreeItem)
                    {
                        if (tempSubMenuDish.vDishName[0] == result)
                        {
                            tempMenuDish = tempSubMenuDish;
                            break;
                        }
                    }
                    if (tempMenuDish != null)
                    {
                        isAddFreeItem = takeOrderFunction.addFreeItemToCurrentOrder(ref globalVariable.currentOrder, tempMenuDish, localUserID);
                    }
            }

            localIsBusy = false;


            return isAddFreeItem;
        }

        /// <summary>
        /// Shows all free coupon items as a read-only list with no confirm button. The coupon
        /// button stays disabled until that page closes.
        /// </summary>
        async Task showFreeItemList()
        {
            btnCouponList.IsEnabled = false;
            List<menuDish> tempListFreeItem = await globalVariable.posWcf.getListMenuDishByFoodType(velmeTia.defineVariable.restaurant.vFreeCouponItemFoodTypeID, false, false);
            
            var tempListItemDisplay = new ObservableCollection<itemDisplay>();
            
            foreach (menuDish tempMenuDish in tempListFreeItem)
            {
                itemDisplay tempItemDisplay = null;

                if (tempMenuDish != null)
                {
                    tempItemDisplay = new itemDisplay(tempMenuDish, 90, 90, "", 90, 90, false, null, "logo.png");
                    // Each row notes the order total needed for that free item, formatted as
                    // currency and followed by "+".
                    tempItemDisplay.vText1 = "w purchase of " + posCommonApi.FormatCurrency(tempMenuDish.getfreeItemForOrderTotal()) + "+";
                    tempListItemDisplay.Add(tempItemDisplay);
                }
            }



            Page tempPage = new PageSelectItemDisplay();
            passDataBindingContext tempPassDataBindingContext = new passDataBindingContext();

            tempPassDataBindingContext.isShowConfirmButton = false;
            tempPassDataBindingContext.title = "Coupon List";
            tempPassDataBindingContext.ListItemDisplay = tempListItemDisplay;
            // The selector page receives both the display rows and the underlying dishes, together
            // with type 1.
            tempPassDataBindingContext.type = 1;

            tempPassDataBindingContext.ListSelectItem = tempListFreeItem.ToList<Object>();

            tempPage.BindingContext = tempPassDataBindingContext;

            tempPage.Disappearing += (sender2, e2) =>
            {
                btnCouponList.IsEnabled = true;

            };

            await Navigation.PushModalAsync(tempPage);
        }
    }
}

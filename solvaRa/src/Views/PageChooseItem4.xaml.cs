/*
 * Lets the user browse menu categories and dishes and add them to the shared current order kept in
 * globalVariable. OnAppearing checks the order, then runs loadData once; loadData fetches food
 * types from the posWcf service, fills the category list and opens the first category. Choosing a
 * category, sub food type or dish goes through takeItemAction. For food types it calls
 * displayDishFoodType, which rebuilds the dish list from getCurFoodTypeToItemList and appends to
 * lastClickFoodTypeList, the history that goBackButton walks back. The cart button may ask for
 * login, apply a first-order coupon and offer a free item before opening PageOrderDetail.
 */
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Linq;
using velmeTia;
using Xamarin.Forms;
using Xamarin.Forms.PlatformConfiguration;
using Xamarin.Forms.Xaml;

namespace solvaRa.Views
{
    [XamlCompilation(XamlCompilationOptions.Compile)]
    public partial class PageChooseItem4 : ContentPage
    {
        private bool localIsBusy = false;

        private string msgAreYouSure = "Are you sure?";
        private string msgTheSystemDoesNotAllow = "The System does not allow.";
        /// <summary>
        /// Used as the alert title when a dish or its food type falls outside its time section.
        /// </summary>
        private string msgTheItemisNotAvailableAtThisTime = "The item is not available at this time";

        /// <summary>
        /// History of food type IDs shown by displayDishFoodType, which appends one on each call.
        /// It is reset when a category is picked from gvCategory and at load, so Back from a
        /// category's first level pops the page.
        /// </summary>
        private List<string> lastClickFoodTypeList = new List<string>();
        /// <summary>
        /// Rebuilt by getCurFoodTypeToItemList and read by displayDishFoodType: sub food types come
        /// first, then the dishes of the chosen food type.
        /// </summary>
        private List<object> itemList = new List<object>();



        private string localStoreLogo = "logo.png";

        private string msgCount = "Count";
        private string msgTotal = "Total";

        /// <summary>
        /// Bound to gvitemFlv in the constructor. Because it is observable, the Clear and Add calls
        /// in displayDishFoodType refresh the view directly.
        /// </summary>
        public ObservableCollection<itemDisplay> listMenuDishItemDisplay = new ObservableCollection<itemDisplay>();
        /// <summary>
        /// Bound to gvCategory and refilled by loadFoodType.
        /// </summary>
        public ObservableCollection<itemDisplay> listMenuFoodTypeItemDisplay = new ObservableCollection<itemDisplay>();

        /// <summary>
        /// These widths and heights go to the itemDisplay constructor for category tiles, dish
        /// tiles and dish images.
        /// </summary>
        readonly Size uiSizeForMenuFoodTypeItem = new Size(90, 90);
        readonly Size uiSizeForMenuDishItem = new Size(140, 130);
        readonly Size uiSizeForMenuDishImage = new Size(90, 90);

        /// <summary>
        /// Set from globalVariable.globleWebUriEndPoint in loadData. Image URLs built before
        /// loadData runs have no host prefix.
        /// </summary>
        private string localBaseUri = "";

        /// <summary>
        /// Models passed to setData on the image buttons in loadData.
        /// </summary>
        public itemDisplay localGoBackImgButton = new itemDisplay();
        public itemDisplay localOrderDetailImageButton = new itemDisplay();
        public itemDisplay localNextImgButton = new itemDisplay();


        /// <summary>
        /// Passed to addFreeItemToCurrentOrder as the user ID for the added free item.
        /// </summary>
        private string localUserID = "appUser";

        public int localTopColumnSpan = 3;


        public PageChooseItem4()
        {
            // The page is handed to globalVariable.setPageSetting before InitializeComponent
            // builds the XAML controls.
            globalVariable.setPageSetting(this);
            InitializeComponent();
            Xamarin.Forms.PlatformConfiguration.iOSSpecific.Page.SetUseSafeArea(On<iOS>(), true);

            // The first argument of GridItemsLayout is the span, so each list is a single vertical
            // column.
            gvCategory.ItemsSource = listMenuFoodTypeItemDisplay;
            gvCategory.ItemsLayout = new GridItemsLayout(1, ItemsLayoutOrientation.Vertical);
            gvCategory.SelectionChanged += GvCategory_SelectionChanged;

            gvitemFlv.ItemsSource = listMenuDishItemDisplay;
            gvitemFlv.ItemsLayout = new GridItemsLayout(1, ItemsLayoutOrientation.Vertical);
            gvitemFlv.SelectionChanged += GvitemFlv_SelectionChanged;

            

            imgBtnGoBack.itemClick += ImgBtnGoBack_itemClick;
            imgBtnNext.itemClick += ImgBtnNext_itemClick;

            btnCouponList.Clicked += BtnCouponList_Clicked;

            

        }

        /// <summary>
        /// Clears SelectedItem after the action, so tapping the same dish again registers as a new
        /// selection.
        /// </summary>
        private async void GvitemFlv_FlowItemTapped(object sender, ItemTappedEventArgs e)
        {
            if (gvitemFlv.SelectedItem != null)
            {
                itemDisplay localTemp = (itemDisplay)gvitemFlv.SelectedItem;
                await takeItemAction(localTemp.vObjItem);
                gvitemFlv.SelectedItem = null;
            }
        }

        private async void BtnCouponList_Clicked(object sender, System.EventArgs e)
        {
            await showFreeItemList();
        }

        private async void ImgBtnNext_itemClick(object sender, System.EventArgs e)
        {
            await nextPageButton();
        }

        /// <summary>
        /// Disables the cart button for the whole flow. It is enabled again when PageOrderDetail
        /// disappears, or by requestLogin's handler when login fails.
        /// </summary>
        private async System.Threading.Tasks.Task nextPageButton()
        {
            imgBtnNext.IsEnabled = false;

            // An empty login ID means no user is logged in. requestLogin calls this method again
            // once a login ID exists, so the coupon and free-item steps still run.
            if (globalVariable.globleLoginUserInfo.vLoginID == "")
            {
                await requestLogin();
                return;
            }

            // The first-order coupon is considered only when the order has no coupon yet and the
            // restaurant enables the option.
            if (globalVariable.currentOrder.vCoupon == 0 && defineVariable.restaurant.vIsFirstOrderUseCouponForNewUser)
            {
                // The benefit holds only if the order's coupon type is not already the new-user
                // first-order coupon and getWebLoginUserNumOfComing returns zero for this login
                // ID. The server call is skipped when the first check fails.
                bool isHaveFirstOrderCouponBenefit = globalVariable.currentOrder.getCouponType() != (int)defineVariable.typeCoupon.firstOrderCouponForNewUser;
                if (isHaveFirstOrderCouponBenefit)
                {
                    isHaveFirstOrderCouponBenefit = await globalVariable.posWcf.getWebLoginUserNumOfComing(globalVariable.globleLoginUserInfo.vLoginID) == 0;
                }
                if (isHaveFirstOrderCouponBenefit)
                {
                    // Passed by ref, so the change lands on the shared
                    // globalVariable.currentOrder.
                    takeOrderFunction.setFirstOrderUseCouponFOrNewUser(ref globalVariable.currentOrder, defineVariable.restaurant);
                }
            }



            // The free-item prompt is awaited before the order detail page is pushed, so any added
            // item is already in the order there.
            await popUpFreeItemChoice();
            Page localTempPage = new PageOrderDetail();
            // Passing true skips calculateOrder and only refreshes the cart label.
            localTempPage.Disappearing += (sender2, e2) =>
           {
               imgBtnNext.IsEnabled = true;
               displayOrderInfo(true);
           };


            await Navigation.PushAsync(localTempPage);
        }

        /// <summary>
        /// Opens the login page modally and decides in its Disappearing handler whether to resume
        /// the cart flow.
        /// </summary>
        private async System.Threading.Tasks.Task requestLogin()
        {
            Page localTempPage = new PageLoginIn();
            localTempPage.Disappearing += async (sender2, e2) =>
            {
                // A null BindingContext marks the login page as already handled. The success
                // branch nulls it, so any later Disappearing of the same page returns here.
                if (localTempPage.BindingContext == null)
                {
                    return;
                }
                if (globalVariable.globleLoginUserInfo.vLoginID != "")
                {
                    localTempPage.BindingContext = null;
                    // Waits 100 ms after the modal closes, then re-runs nextPageButton, which now
                    // finds a login ID and goes on.
                    await System.Threading.Tasks.Task.Delay(100);
                    await nextPageButton();
                }
                else
                {
                    // On failed or cancelled login the cart button comes back and the label is
                    // refreshed without recalculating.
                    imgBtnNext.IsEnabled = true;
                    displayOrderInfo(true);
                }
            };
            await Navigation.PushModalAsync(localTempPage);
        }

        private async void ImgBtnGoBack_itemClick(object sender, System.EventArgs e)
        {
            await goBackButton();
        }

        /// <summary>
        /// Steps back through lastClickFoodTypeList, or leaves the page when there is no earlier
        /// food type.
        /// </summary>
        private async System.Threading.Tasks.Task goBackButton()
        {
            imgBtnGoBack.IsEnabled = false;
            // With zero or one entry there is no earlier food type on this page, so navigation
            // pops the page.
            if (lastClickFoodTypeList.Count <= 1)
            {
                await Navigation.PopAsync();
            }
            else
            {
                try
                {
                    // Example: the history [A, B] shows A again. displayDishFoodType appends A,
                    // giving [A, B, A], then RemoveRange(1, 2) leaves [A].
                    string foodTypeID = lastClickFoodTypeList[lastClickFoodTypeList.Count - 2];
                    await displayDishFoodType(foodTypeID);
                    lastClickFoodTypeList.RemoveRange(lastClickFoodTypeList.Count - 2, 2);
                }
                catch (Exception e)
                {
                    // Any failure while redisplaying the earlier food type falls back to leaving
                    // the page.
                    await Navigation.PopAsync();
                }
                imgBtnGoBack.IsEnabled = true;

            }
        }

        /// <summary>
        /// Runs the dish or food-type action, then clears SelectedItem so the same item can be
        /// chosen again.
        /// </summary>
        private async void GvitemFlv_SelectionChanged(object sender, SelectionChangedEventArgs e)
        {
            if (gvitemFlv.SelectedItem != null)
            {
                itemDisplay localTemp = (itemDisplay)gvitemFlv.SelectedItem;
                await takeItemAction(localTemp.vObjItem);
                gvitemFlv.SelectedItem = null;
            }
        }

        /// <summary>
        /// Resets the history before opening the category, so the category becomes the first level.
        /// Unlike the dish list, SelectedItem stays set here.
        /// </summary>
        private async void GvCategory_SelectionChanged(object sender, SelectionChangedEventArgs e)
        {
            if (gvCategory.SelectedItem != null)
            {
                lastClickFoodTypeList = new List<string>();
                itemDisplay localTemp = (itemDisplay)gvCategory.SelectedItem;
                await takeItemAction(localTemp.vObjItem);
            }

        }

        /// <summary>
        /// Shows only the top-level food types marked for web order, with image URLs under
        /// /images/foodtype/ on localBaseUri.
        /// </summary>
        private void loadFoodType()
        {

            listMenuFoodTypeItemDisplay.Clear();
            foreach (var item in defineVariable.menuFoodTypeID)
            {
                if (item.vIsWebOrder)
                {
                    itemDisplay temp = new itemDisplay(item, uiSizeForMenuFoodTypeItem.Width, uiSizeForMenuFoodTypeItem.Height,
                        "", 90, 90, defineVariable.restaurant.vClientMobileMenuItemDonotUsebackGroundColor, Color.Transparent, "logo.png");

                    temp.vUrlImage = localBaseUri + "/images/foodtype/" + temp.vImage;

                    if (defineVariable.restaurant.vIsUseDualName && defineVariable.restaurant.vIsUseDualName)
                    {
                        // Replaces the tile text with the dual-name form built from vName and the
                        // current text.
                        temp.vText = globalVariable.getItemNameForDualName(temp.vName, temp.vText);
                    }
                    listMenuFoodTypeItemDisplay.Add(temp);
                }
            }
        }

        /// <summary>
        /// Acts on the runtime type of the object. Food types show their dishes, and dishes open
        /// PageItemDetail after availability checks. It returns false when the item cannot be shown
        /// or opened.
        /// </summary>
        private async System.Threading.Tasks.Task<bool> takeItemAction(object initObject)
        {

            string initFt = "";
            menuDish menuDish = new menuDish();
            menuSubDish menuSubDish = new menuSubDish();
            object localObject = initObject;

            if (initFt.Contains("<ftPageDown>")) { return true; }

            if (initFt.Contains("<cookingStyleAction>")) { return true; }

            if (initFt.Contains("<with>")) { return true; }

            if (localObject is menuFoodType)
            {
                // An empty food type ID returns false without changing the display.
                menuFoodType localMenuFoodType = (menuFoodType)localObject;
                if (localMenuFoodType.vFoodTypeID == "")
                {
                    return false;
                }
                // A linked food type ID, when present, is shown in place of this food type.
                // Otherwise the food type object itself is passed so displayDishFoodType needs no
                // lookup.
                string tempLinkFtID = localMenuFoodType.getLinkMenuItemFoodType();
                if (!string.IsNullOrEmpty(tempLinkFtID))
                {
                    await displayDishFoodType(tempLinkFtID);
                }
                else
                {
                    await displayDishFoodType(initFoodTypeID: "", initMenuFoodType: localMenuFoodType);
                }
                return true;
            }

            if (initFt.Contains("<subFt>"))
            {
                return true;
            }



            if (localObject is menuDish)
            {
                globalVariable.currentDish = (menuDish)localObject;
                menuDish = globalVariable.currentDish;

                // A dish with a time section ID is blocked with an alert when takeOrderFunction
                // says that section is not allowed now.
                if (menuDish.getTimeSectionID() != "")
                {
                    
                    
                    if (!takeOrderFunction.isAllowForTimeSection(defineVariable.restaurant, menuDish.getTimeSectionID()))
                    {
                        await DisplayAlert(msgTheItemisNotAvailableAtThisTime, takeOrderFunction.getTimeSectionScheduleName(defineVariable.restaurant, menuDish.getTimeSectionID(), ""), "Ok");
                        return false;
                    }
                    
                }

                menuFoodType tempFoodType = new menuFoodType();
                // The food type lookup and its schedule check run only when time sessions are
                // enabled or the dish is for web order. Otherwise an empty menuFoodType is
                // attached to the dish.
                if (defineVariable.restaurant.vIsEnableUseTimesessionForMenu || menuDish.vIsWebOrder)
                {
                    tempFoodType = takeOrderFunction.getMenuDishFoodTypeByID(globalVariable.currentDish.vFoodTypeID);
                    if (tempFoodType.vTimeSectionXml != "")
                    {
                        // The schedule is checked against the server time in the restaurant's web
                        // order time zone, not the device clock.
                        if (!tempFoodType.isShowFoodType(await globalVariable.posWcf.getServerTime(defineVariable.restaurant.vWebOrderTimeZone)))
                        {
                            await DisplayAlert(msgTheItemisNotAvailableAtThisTime, takeOrderFunction.getTimeSectionScheduleName(defineVariable.restaurant, "",
                                tempFoodType.vTimeSectionXml), "Ok");
                            return false;
                        }
                    }
                }

                // Finds the selected dish in the displayed list by vItemID and stores its position
                // in globalVariable.currentDisplayDishIndex.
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
                // The large image URL is set to the list image URL before the detail page opens.
                listMenuDishItemDisplay[globalVariable.currentDisplayDishIndex].vUrlLargeImage =
                    listMenuDishItemDisplay[globalVariable.currentDisplayDishIndex].vUrlImage;
                listMenuDishItemDisplay[globalVariable.currentDisplayDishIndex].vDishMenuFoodType = tempFoodType;
                var page = new PageItemDetail();
                // The detail page gets the whole displayed list as its BindingContext, with the
                // chosen position in globalVariable.currentDisplayDishIndex.
                page.BindingContext = listMenuDishItemDisplay;
                page.Disappearing += (sender2, e2) =>
                {
                    // Calls displayOrderInfo with its default, so the order is recalculated before
                    // the cart count is shown.
                    displayOrderInfo();
                };
                await Navigation.PushModalAsync(page);
            }



            if (localObject is menuSubDish)
            {
                return true;
            }


            return true;
        }


        /// <summary>
        /// Shows the spinner and hides the list, resolves the food type, loads its items, and
        /// rebuilds listMenuDishItemDisplay. The food type ID is recorded in
        /// globalVariable.lastDishFoodTypeID and appended to lastClickFoodTypeList.
        /// </summary>
        private async System.Threading.Tasks.Task<bool> displayDishFoodType(string initFoodTypeID, menuFoodType initMenuFoodType = null
            , bool initDoNotTurnOffSubFtPanel = false, Button initButton = null)
        {
            loadProgressItem.IsRunning = true;

            gvitemFlv.IsVisible = false;
            listMenuDishItemDisplay.Clear();

            itemDisplay tempItemDisp = null;
            menuFoodType tempMenuFoodType = new menuFoodType();
            string strTempStyle = "";
            string strTempPrice = "";
            string strTempImageUrl = "";

            /** Get MenuFoodType Info. If Null assign the value.**/
            if (initMenuFoodType == null)
            {
                // An ID that the lookup does not recognise comes back with an empty vFoodTypeID.
                // The requested ID is kept anyway, so the dish fetch still uses it.
                tempMenuFoodType = takeOrderFunction.getMenuDishFoodTypeByID(initFoodTypeID);
                if (tempMenuFoodType.vFoodTypeID == "")
                { tempMenuFoodType.vFoodTypeID = initFoodTypeID; }
            }
            else { tempMenuFoodType = initMenuFoodType; }

            // Records the food type for the current link menu level in the shared defineVariable
            // list.
            defineVariable.linkMenuNowMenuFoodTypeList[defineVariable.linkMenuLevel] = tempMenuFoodType.vFoodTypeID;
            tempMenuFoodType.getLinkMenuSubItemFoodType();

            /** Get Dish List Info. **/
            await getCurFoodTypeToItemList(tempMenuFoodType.vFoodTypeID);

            /** Display Dish Info. **/
            globalVariable.lastDishFoodTypeID = tempMenuFoodType.vFoodTypeID;
            lastClickFoodTypeList.Add(globalVariable.lastDishFoodTypeID);
            this.listMenuDishItemDisplay.Clear();

            menuFoodType localMenuFoodType = new menuFoodType();
            menuDish localMenuDish = new menuDish();

            // Each item in itemList becomes a tile. Food types and dishes not marked for web order
            // are skipped.
            foreach (var item in itemList)
            {
                tempItemDisp = null;
                tempItemDisp = new itemDisplay(item, uiSizeForMenuDishItem.Width, uiSizeForMenuDishItem.Height, "",
                    uiSizeForMenuDishImage.Width, uiSizeForMenuDishImage.Height, defineVariable.restaurant.vClientMobileMenuItemDonotUsebackGroundColor, Color.Transparent, localStoreLogo);

                if (item is menuFoodType)
                {
                    localMenuFoodType = (menuFoodType)item;

                    if (!localMenuFoodType.vIsWebOrder)
                    {
                        continue;
                    }

                    // Names are indexed by globalVariable.maskLang, the current language slot.
                    strTempStyle = localMenuFoodType.vFoodTypeName[globalVariable.maskLang];
                    strTempImageUrl = localBaseUri + "/images/foodtype/" + tempItemDisp.vImage;
                }
                else if (item is menuDish)
                {
                    localMenuDish = (menuDish)item;

                    if (!localMenuDish.vIsWebOrder)
                    {
                        continue;
                    }

                    strTempStyle = localMenuDish.vDishName[globalVariable.maskLang];
                    // The dish price depends on the current order's order type and the display
                    // language.
                    strTempPrice = takeOrderFunction.getDishPriceForClient(localMenuDish, globalVariable.currentOrder.vOrderType, (defineVariable.Language)globalVariable.maskLang, "");
                    strTempImageUrl = localBaseUri + "/images/dish/" + tempItemDisp.vImage;


                }

                // Prices are cleared when the restaurant hides prices on the e-menu.
                if (!defineVariable.restaurant.vClientMobileIsShowPriceOnEmenu)
                {
                    strTempPrice = "";
                }

                tempItemDisp.vText = strTempStyle;
                tempItemDisp.vStrPrice = strTempPrice;
                tempItemDisp.vUrlImage = strTempImageUrl;
                // Every tile uses the restaurant's configured image request height.
                tempItemDisp.vImageHeight = defineVariable.restaurant.vAppListItemImageRequestHeight;

                if (defineVariable.restaurant.vIsUseDualName)
                {
                    tempItemDisp.vText = globalVariable.getItemNameForDualName(tempItemDisp.vName, tempItemDisp.vText);
                }



                listMenuDishItemDisplay.Add(tempItemDisp);
            }

            loadProgressItem.IsRunning = false;
            gvitemFlv.IsVisible = true;


            return true;
        }


        /// <summary>
        /// Recalculates the order unless told not to, then writes the dish count into the cart
        /// button. Example: a count of 3 gives "Cart (3)".
        /// </summary>
        private void displayOrderInfo(bool initIsNoRequireCalculate = false)
        {
            if (!initIsNoRequireCalculate)
            {
                globalVariable.currentOrder.calculateOrder();
            }

            imgBtnNext.Text = "Cart (" + globalVariable.currentOrder.vTotalOrderDishCount.ToString() + ")";

        }

        /// <summary>
        /// Configures the buttons and the title column span, then fetches dish, accessory and
        /// request food types one after another. It builds the top-level category list and opens
        /// the first category.
        /// </summary>
        private async System.Threading.Tasks.Task loadData()
        {
            loadProgressCategory.IsRunning = true;
            try
            {
                // Errors while setting up the buttons are swallowed, so loading continues with
                // whatever was set.
                localBaseUri = globalVariable.globleWebUriEndPoint;

                /** Button Setting. **/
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


            if (defineVariable.restaurant.vIsShowCouponList)
            {
                this.btnCouponList.IsVisible = true;
                // The title spans 2 columns when the coupon button takes one, and 3 when the
                // button is hidden.
                Application.Current.Resources["myChooseItemPageColumnSpanTitle"] = 2;
            }
            else
            {
                this.btnCouponList.IsVisible = false;
                Application.Current.Resources["myChooseItemPageColumnSpanTitle"] = 3;
            }

            gvCategory.IsVisible = false;

            defineVariable.menuAllDishFoodTypeID = await globalVariable.posWcf.getAllFoodType(defineVariable.foodType.dish, false, defineVariable.restaurant.vMenuStoreID, "");
            defineVariable.menuAccessoryFoodType = await globalVariable.posWcf.getAllFoodType(defineVariable.foodType.accessory, true, defineVariable.restaurant.vMenuStoreID, "");
            defineVariable.menuRequestFoodType = await globalVariable.posWcf.getAllFoodType(defineVariable.foodType.request, true, defineVariable.restaurant.vMenuStoreID, "");

            defineVariable.menuFoodTypeID.Clear();
            foreach (var item in defineVariable.menuAllDishFoodTypeID)
            {
                // Top-level categories are dish food types with no group that are marked for web
                // order.
                if (item.vFoodTypeGroup == "" && item.vIsWebOrder)
                {
                    defineVariable.menuFoodTypeID.Add(item);
                }
            }

            loadFoodType();

            try
            {
                lastClickFoodTypeList = new List<string>();
                // Opens the first category. If there is none, indexing throws, the exception is
                // swallowed, and the page shows categories with no dishes.
                await takeItemAction(defineVariable.menuFoodTypeID[0]);
            }
            catch (Exception) { }


            loadProgressCategory.IsRunning = false;
            gvCategory.IsVisible = true;



        }

        /// <summary>
        /// Fills itemList with the web-order sub food types whose group equals the given ID, then
        /// adds the active dishes fetched from the server for that ID. The fetched list is also
        /// stored in defineVariable.menu.
        /// </summary>
        private async System.Threading.Tasks.Task<bool> getCurFoodTypeToItemList(string initFoodTypeID)
        {
            List<object> tempMenuDish = new List<object>();
            menuFoodType localMenuFoodType = new menuFoodType();
            globalVariable.lastDishFoodTypeID = initFoodTypeID;
            itemList.Clear();

            foreach (var tempFt in defineVariable.menuAllDishFoodTypeID)
            {
                if (initFoodTypeID == tempFt.vFoodTypeGroup)
                {
                    if (tempFt.vIsWebOrder)
                    {
                        itemList.Add(tempFt);
                    }
                }

                if (initFoodTypeID == tempFt.vFoodTypeID)
                {
                    if (tempFt.vIsWebOrder)
                    {

                    }
                }
            }

            /** get this foodType menu dish. **/
            defineVariable.menu = await globalVariable.posWcf.getListMenuDishByFoodType(initFoodTypeID, false, true);

            // Only dishes whose food type matches exactly and that are not inactive are kept, in
            // server order.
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

            foreach (var item in tempMenuDish)
            {
                itemList.Add(item);
            }

            return true;
        }


        protected override async void OnAppearing()
        {
            base.OnAppearing();

            // Hides the Shell tab bar on this page.
            Shell.SetTabBarIsVisible(this, false);


            // An expired order or an order without an ID sends the user back to the root page
            // before any loading.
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

            // Data loads only while BindingContext is set, and it is then cleared. Returning from
            // pushed pages does not reload, and a page pushed without a BindingContext never
            // loads.
            if (this.BindingContext != null)
            {
                await loadData();
                this.BindingContext = null;
            }

        }

        /// <summary>
        /// Replaces any free coupon item with a new choice from the configured free-item food type.
        /// It returns true only when the chosen item was added.
        /// </summary>
        private async System.Threading.Tasks.Task<bool> popUpFreeItemChoice()
        {
            localIsBusy = true;
            bool isAddFreeItem = false;
            if (defineVariable.restaurant.vFreeCouponItemFoodTypeID == "")
            {
                localIsBusy = false;
                return isAddFreeItem;
            }

            // The existing free coupon item is removed first, so the prompt never stacks a second
            // one.
            globalVariable.currentOrder.removeFreeCouponItem();
            List<menuDish> tempListFreeItem = await globalVariable.posWcf.getListMenuDishByFoodType(defineVariable.restaurant.vFreeCouponItemFoodTypeID, false, false);
            List<string> tempListFreeItemDisplayString = new List<string>();
            // The coupon-eligible total is computed once and used to test each candidate's
            // eligibility.
            double tempCouponAmount = globalVariable.currentOrder.getEligibleTotalForCouponAmount();

            foreach (var menuDish in tempListFreeItem)
            {
                if (takeOrderFunction.isFreeItemEligibleForOrder(globalVariable.currentOrder, menuDish, tempCouponAmount))
                {
                    // Candidates are listed by their first name slot, vDishName[0].
                    tempListFreeItemDisplayString.Add(menuDish.vDishName[0]);
                }
            }

            if (tempListFreeItemDisplayString.Count == 0)
            {
                return isAddFreeItem;
            }


            // Shows an action sheet with Cancel and no destructive button.
            string result = await DisplayActionSheet("Free Item", "Cancel", string.Empty, tempListFreeItemDisplayString.ToArray());

            if (result != "")
            {
                menuDish temp = null;
                // The chosen title is matched back to the first dish with that name. If no dish
                // matches, nothing is added.
                foreach (var menuDish in tempListFreeItem)
                {
                    if (menuDish.vDishName[0] == result)
                    {
                        temp = menuDish;
                        break;
                    }
                }
                if (temp != null)
                {
                    isAddFreeItem = takeOrderFunction.addFreeItemToCurrentOrder(ref globalVariable.currentOrder, temp, localUserID);
                }
            }
            localIsBusy = false;
            return isAddFreeItem;
        }

        /// <summary>
        /// Fetches the free-item dishes and shows them read-only in PageSelectItemDisplay, each
        /// labelled with its minimum order total. The coupon button stays disabled until that page
        /// disappears.
        /// </summary>
        private async System.Threading.Tasks.Task showFreeItemList()
        {
            btnCouponList.IsEnabled = false;
            List<menuDish> tempListFreeItem = await globalVariable.posWcf.getListMenuDishByFoodType(defineVariable.restaurant.vFreeCouponItemFoodTypeID, false, false);
            ObservableCollection<itemDisplay> localTempListFreeItemDisplay = new ObservableCollection<itemDisplay>();

            foreach (var item in tempListFreeItem)
            {
                itemDisplay tempLocalTempDish = null;
                // Null entries get no display tile.
                if (item != null)
                {
                    tempLocalTempDish = new itemDisplay(item, 90, 90, "", 90, 90, false, null, "logo.png");
                    // The threshold from getfreeItemForOrderTotal is formatted as currency and
                    // shown after "w purchase of", ending with a plus sign.
                    tempLocalTempDish.vText1 = "w purchase of " + posCommonApi.FormatCurrency(item.getfreeItemForOrderTotal()) + "+";
                    localTempListFreeItemDisplay.Add(tempLocalTempDish);
                }
            }

            var page = new PageSelectItemDisplay();
            passDataBindingContext tempDataBindingContext = new passDataBindingContext();
            tempDataBindingContext.isShowConfirmButton = false;
            tempDataBindingContext.title = "Coupon List";
            tempDataBindingContext.ListItemDisplay = localTempListFreeItemDisplay;
            tempDataBindingContext.type = 1;
            tempDataBindingContext.ListSelectItem = tempListFreeItem.Cast<object>().ToList();
            page.BindingContext = tempDataBindingContext;
            page.Disappearing += (sender2, e2) =>
            {
                btnCouponList.IsEnabled = true;
            };

            await Navigation.PushModalAsync(page);

        }



    }
}

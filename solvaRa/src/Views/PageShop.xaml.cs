/*
 * A Xamarin.Forms shop page that lists the web-orderable food types and dishes of one store, opens
 * a detail page when a dish is tapped and leads to login or the order detail page from a cart
 * button. Each time the page appears, startUp runs loadData to fill shared store settings in
 * globalVariable and defineVariable. On the first load it then runs loadItems to fill the list for
 * the store's root food type and starts a new Delivery order. Tapping a food type refills the same
 * list: displayDishFoodType calls getCurFoodTypeToItemList, which rebuilds itemList from the
 * global food-type list and a server query. BindingContext set to true, together with
 * globalVariable.currentShopType being 1, marks the page as loaded, so later appearances keep the
 * list and the current order.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Threading.Tasks;
using Xamarin.Forms;
using Xamarin.Forms.Xaml;
using Xamarin.Forms.PlatformConfiguration;
using velmeTia;
using System.Collections.ObjectModel;
using System.Net.Http;
using System.Net.Http.Headers;

namespace solvaRa.Views
{
	[XamlCompilation(XamlCompilationOptions.Compile)]
	public partial class PageShop : ContentPage
	{
        /// <summary>
        /// Bound once to the list view in the constructor, so Clear and Add in displayDishFoodType
        /// update the view directly; takeItemAction also looks up the tapped dish here and hands
        /// the whole collection to the detail page.
        /// </summary>
        public ObservableCollection<itemDisplay> listMenuDishItemDisplay = new ObservableCollection<itemDisplay>();
        /// <summary>
        /// Display data for the cart button, filled in loadData and applied through
        /// imgBtnNext.setData.
        /// </summary>
        public itemDisplay localNextImgButton = new itemDisplay();
        /// <summary>
        /// Item and image sizes passed to every itemDisplay built in displayDishFoodType.
        /// </summary>
        Size uiSizeForMenuDishItem = new Size(140, 130);
        Size uiSizeForMenuDishImage = new Size(90, 90);
        /// <summary>
        /// Recorded as vInitialOrderBy on each order built by startNewOrder.
        /// </summary>
        string localUserID = "appUser";
        /// <summary>
        /// Set only after getOnlineStoreInfo and setCurrentStoreInfoSetting succeed, so it stays at
        /// its previous value (empty at first) when that call throws; used as the store ID of the
        /// new order.
        /// </summary>
        string localStoreID = "";
        /// <summary>
        /// Prefix for item image URLs, copied from globleWebUriEndPoint in loadData.
        /// </summary>
        string localBaseUri = "";
		/// <summary>
		/// Items shown for the current food type: child food types first, then dishes, rebuilt by
		/// getCurFoodTypeToItemList.
		/// </summary>
		List<object> itemList = new List<object>();
        string localStoreLogo = "logo.png";
        string msgAreYouSure = "Are you sure?";
        string msgTheSystemDoesNotAllow = "The System does not allow.";
        /// <summary>
        /// Alert title used when a dish or its food type is outside its allowed time section.
        /// </summary>
        string msgTheItemisNotAvailableAtThisTime= "The item is not available at this time";
        /// <summary>
        /// Page settings are applied before InitializeComponent, and the handlers are attached once
        /// here, so they are not added again on each appearance.
        /// </summary>
        public PageShop()
		{
            globalVariable.setPageSetting(this);

            InitializeComponent();
            Xamarin.Forms.PlatformConfiguration.iOSSpecific.Page.SetUseSafeArea(this.On<iOS>(), true);

            gvitemFlv.ItemsSource = listMenuDishItemDisplay;
            gvitemFlv.ItemSelected += GvitemFlv_ItemSelected;
            imgBtnNext.itemClick += ImgBtnNext_itemClick;
            
            btnRetry.Clicked += BtnRetry_Clicked;
        }

        /// <summary>
        /// Setting currentShopType to 0 makes startUp clear BindingContext, so the retry runs the
        /// full first-load path again, including loadItems and a fresh order.
        /// </summary>
        async void BtnRetry_Clicked(object sender, EventArgs e)
        {
     
            globalVariable.currentShopType = 0;
            await startUp();
        }
        
        
        async void ImgBtnNext_itemClick(object sender, EventArgs e)
        {
            await nextPageButton();
        }
        /// <summary>
        /// The button is disabled first so repeated taps cannot start a second navigation while the
        /// server time is awaited. It is enabled again after the order page is pushed, or by the
        /// login page's Disappearing handler.
        /// </summary>
        async System.Threading.Tasks.Task nextPageButton()
        {
            imgBtnNext.IsEnabled = false;
          
            // The order's send time is stamped with the server time in the restaurant's web-order
            // time zone, and the selected-time option is turned off.
            DateTime tempServerTime = await globalVariable.posWcf.getServerTime(defineVariable.restaurant.vWebOrderTimeZone);
            globalVariable.currentOrder.vAutoSendTime = tempServerTime;
            globalVariable.currentOrder.setIsUseSelectTimeForWebOrder(false);
            // An empty login ID means no user is logged in, so the login page is shown instead of
            // the order detail page.
            if (globalVariable.globleLoginUserInfo.vLoginID == "") 
                await requestLogin();
            else
            {
                Page page = new PageOrderDetail();
                await Navigation.PushAsync(page);
                imgBtnNext.IsEnabled = true;
            }
        }
        /// <summary>
        /// Shows login modally. When it closes, the handler returns early if the login page's
        /// BindingContext is null. Otherwise a non-empty login ID re-runs nextPageButton, which now
        /// goes to the order detail page, and an empty one only re-enables the cart button.
        /// </summary>
        async System.Threading.Tasks.Task requestLogin()
        {            
            Page tempPage = new PageLoginIn();
            tempPage.Disappearing += async (sender2, e2) =>
            {
                if (tempPage.BindingContext == null)
                    return;
                if (globalVariable.globleLoginUserInfo.vLoginID != "")
                    await nextPageButton();
                else
                    imgBtnNext.IsEnabled = true;
            };
            await Navigation.PushModalAsync(tempPage);
        }
        /// <summary>
        /// Replaces the global current order with a new one of the given type, with the tax rate
        /// looked up for that type, and switches the client take-order mode to Web.
        /// </summary>
        public void startNewOrder(string initOrderType,string initStoreID)
            {
                globalVariable.currentOrder = takeOrderFunction.buildNewOrder("a", initOrderType);
                globalVariable.currentOrder.vOrderType = initOrderType;
                globalVariable.currentOrder.vTaxRate = takeOrderFunction.getRstTax(globalVariable.currentOrder.vOrderType);
                globalVariable.currentOrder.vInitialOrderBy = localUserID;
                globalVariable.currentOrder.vInitialOrderTime = DateTime.Now;
                globalVariable.currentOrder.vTypeOrder = 1;
                globalVariable.currentOrder.vStoreID = initStoreID;
                globalVariable.currentOrder.setAppVersion("12.30");
                globalVariable.globleClientTakeOrderMode = defineVariable.typeClientTakeOrderMode.Web;
            }
            /// <summary>
            /// The selection is cleared after the action so the same row can be tapped again. The
            /// ItemSelected event that clearing raises has a null SelectedItem and is skipped by
            /// the null check.
            /// </summary>
            async void GvitemFlv_ItemSelected(object sender, SelectedItemChangedEventArgs e)
            {
               
                if (gvitemFlv.SelectedItem != null)
                {                    
                    itemDisplay item = (itemDisplay)gvitemFlv.SelectedItem;
                    await takeItemAction(item.vObjItem);
                    gvitemFlv.SelectedItem = null;
                }
            }

            async System.Threading.Tasks.Task<bool> takeItemAction(object initObject)
            {
                string tempActionData = "";
                menuDish tempMenuDish = new menuDish();
                menuSubDish tempSubMenuDish = new menuSubDish();
                object itemObject = initObject;
                if (!tempActionData.Contains("<ftPageDown>") && !tempActionData.Contains("<cookingStyleAction>") && !tempActionData.Contains("<with>"))
                {
                    // For a food type with an empty ID nothing happens and the method returns
                    // false. A food type that links to another food type shows that one; otherwise
                    // its own children are shown.
                    if (itemObject is menuFoodType)
                    {
                        menuFoodType tempMenuFoodType = (menuFoodType)itemObject;
                        if (tempMenuFoodType.vFoodTypeID == "")
                            return false;

                        string tempSubMenuFoodType = tempMenuFoodType.getLinkMenuItemFoodType();
                        if (!String.IsNullOrEmpty(tempSubMenuFoodType))
                        {
                            await displayDishFoodType(tempSubMenuFoodType);
                        }
                        else
                        {
                            await displayDishFoodType("", tempMenuFoodType);
                        }
                    }
                    else if (!tempActionData.Contains("<subFt>"))
                    {
                        // For a dish, the global current dish is set first. The dish's own time
                        // section is checked, then, when menu time sessions are enabled or the
                        // dish is web-orderable, its food type's time section is checked against
                        // the server time. Either failure shows an alert and returns false.
                        if (itemObject is menuDish)
                        {
                            globalVariable.currentDish = (menuDish)itemObject;
                            tempMenuDish = globalVariable.currentDish;
                            if (tempMenuDish.getTimeSectionID() != "" && !takeOrderFunction.isAllowForTimeSection(defineVariable.restaurant, 
                                tempMenuDish.getTimeSectionID()))
                            {
                                await DisplayAlert(msgTheItemisNotAvailableAtThisTime, 
                                    takeOrderFunction.getTimeSectionScheduleName(defineVariable.restaurant,tempMenuDish.getTimeSectionID(),""),"Ok");
                                return false;
                            }

                            menuFoodType tempFoodType = new menuFoodType();
                            if (defineVariable.restaurant.vIsEnableUseTimesessionForMenu || tempMenuDish.vIsWebOrder)
                            {
                                tempFoodType = takeOrderFunction.getMenuDishFoodTypeByID(globalVariable.currentDish.vFoodTypeID);
                                if(tempFoodType.vTimeSectionXml!="")
                                {
                                    if( (tempFoodType.isShowFoodType(await globalVariable.posWcf.getServerTime(defineVariable.restaurant.vWebOrderTimeZone)))==false)
                                    {
                                        await DisplayAlert(msgTheItemisNotAvailableAtThisTime, 
                                            takeOrderFunction.getTimeSectionScheduleName(defineVariable.restaurant, "", tempFoodType.vTimeSectionXml), "Ok");
                                
                                        return false;
                                    }
                                }
                            }


                            
                            // The loop writes the global index only when an item ID matches; the
                            // check after it returns false when the global holds -1.
                            for(int i=0;i<listMenuDishItemDisplay.Count;i++)
                            {
                                if(listMenuDishItemDisplay[i].vItemID==globalVariable.currentDish.vItemID)
                                {
                                    globalVariable.currentDisplayDishIndex = i;
                                    break;
                                }
                            }
                            if (globalVariable.currentDisplayDishIndex == -1)
                                return false;
                            
                            // The large image reuses the list image URL. The detail page receives
                            // the whole display list, and the cart label is refreshed when that
                            // page closes.
                            listMenuDishItemDisplay[globalVariable.currentDisplayDishIndex].vUrlLargeImage =
                                listMenuDishItemDisplay[globalVariable.currentDisplayDishIndex].vUrlImage;
                            listMenuDishItemDisplay[globalVariable.currentDisplayDishIndex].vDishMenuFoodType = tempFoodType;
                            Page nextPage = new PageItemDetail2();
                            nextPage.BindingContext = listMenuDishItemDisplay;
                            nextPage.Disappearing += (sender2, e2) =>
                            {
                                displayOrderInfo();
                            };
                            await Navigation.PushModalAsync(nextPage);
                        }
                    }
                }
                return true;
            }
            /// <summary>
            /// Recalculates the current order unless told not to, then shows the dish count on the
            /// cart button; for example, 3 dishes gives "Cart (3)".
            /// </summary>
            void displayOrderInfo(bool initIsNoRequireCalculate = false)
            {
                if(!initIsNoRequireCalculate)
                    globalVariable.currentOrder.calculateOrder();
                imgBtnNext.Text = "Cart (" + globalVariable.currentOrder.vTotalOrderDishCount.ToString() + ")";
            }

            /// <summary>
            /// Shows the spinner and empties the list, then resolves the food type: a given
            /// menuFoodType is used as is; otherwise it is looked up by ID. When the lookup returns
            /// an empty ID, the requested ID is kept so a home-page category still loads its
            /// children.
            /// </summary>
            async System.Threading.Tasks.Task<bool> displayDishFoodType(string initFoodTypeID, menuFoodType initMenuFoodType = null,
                bool initDoNotTurnOffSubFtPanel = false,Button initButton=null)
            {
                loadProgressItem.IsRunning = true;
                loadProgressItem.IsVisible = true;
                gvitemFlv.IsVisible = true;
                listMenuDishItemDisplay.Clear();
                
                itemDisplay tempMenu = null;
                menuFoodType tempFoodType = new menuFoodType();
                string tempName = "";
                string tempPrice = "";
                string tempImage = "";
                if (initMenuFoodType == null)
                {
                    tempFoodType = takeOrderFunction.getMenuDishFoodTypeByID(initFoodTypeID);
                    if (tempFoodType.vFoodTypeID == "")//for category  on home page
                        tempFoodType.vFoodTypeID = initFoodTypeID;
                    
                }
                else
                    tempFoodType = initMenuFoodType;

                string tempSubFoodType = tempFoodType.getLinkMenuSubItemFoodType();

                await getCurFoodTypeToItemList(tempFoodType.vFoodTypeID);
                globalVariable.lastDishFoodTypeID = tempFoodType.vFoodTypeID;
                // Cleared again after the awaited load, so anything added to the list while the
                // load ran is discarded before the list is refilled.
                listMenuDishItemDisplay.Clear();
                menuFoodType tempMenuFoodType = new menuFoodType();
                menuDish tempMenuDish = new menuDish();
                // Each item is wrapped in an itemDisplay, and items not enabled for web order are
                // skipped. Names use the current language index. Food types use the foodtype image
                // folder and dishes the dish folder, so a base "B" and image "a.png" give
                // "B/images/dish/a.png" for a dish. Only dishes get a client price.
                foreach (object item in itemList)
                {
                    tempMenu = null;
                    tempMenu = new itemDisplay(item, uiSizeForMenuDishItem.Width, uiSizeForMenuDishItem.Height, "",
                        uiSizeForMenuDishImage.Width, uiSizeForMenuDishImage.Height, defineVariable.restaurant.vClientMobileMenuItemDonotUsebackGroundColor,
                        Color.Transparent, localStoreLogo);

                    if (item is menuFoodType)
                    {
                         tempMenuFoodType = (menuFoodType)item;

                        if (tempMenuFoodType.vIsWebOrder == false)
                           continue;

                        tempName = tempMenuFoodType.vFoodTypeName[globalVariable.maskLang];
                        tempImage = localBaseUri + "/images/foodtype/" + tempMenu.vImage;
                    }
                    else if (item is menuDish)
                    {
                         tempMenuDish = (menuDish)item;

                        if (tempMenuDish.vIsWebOrder == false)
                           continue;
                        
                        tempName = tempMenuDish.vDishName[globalVariable.maskLang];

                        tempPrice = takeOrderFunction.getDishPriceForClient(tempMenuDish, globalVariable.currentOrder.vOrderType,
                                    (defineVariable.Language)globalVariable.maskLang);

                        tempImage = localBaseUri + "/images/dish/" + tempMenu.vImage;
                            
                    }
                    // When the restaurant hides prices on the e-menu, the price text is blanked
                    // for every item.
                    if (defineVariable.restaurant.vClientMobileIsShowPriceOnEmenu == false)
                        tempPrice = "";

                    tempMenu.vText = tempName;
                    tempMenu.vStrPrice = tempPrice;
                    tempMenu.vUrlImage = tempImage;

                    tempMenu.vImageHeight = defineVariable.restaurant.vAppListItemImageRequestHeight;
                    

                    // With dual names enabled, the item's vName and the localized text are
                    // combined by getItemNameForDualName.
                    if (defineVariable.restaurant.vIsUseDualName)
                    {
                        tempMenu.vText = globalVariable.getItemNameForDualName(tempMenu.vName,tempMenu.vText);
                    }
                        
                    listMenuDishItemDisplay.Add(tempMenu);
                }

                loadProgressItem.IsRunning = false;
                loadProgressItem.IsVisible = false;
                return true;
            }
            /// <summary>
            /// Sets lastDishFoodTypeID, then fills itemList with the web-orderable food types whose
            /// group equals the given ID. It then fetches the dishes of that food type from the
            /// server, replacing the global defineVariable.menu, and appends the active ones whose
            /// food type matches. Server exceptions are not caught here.
            /// </summary>
            async System.Threading.Tasks.Task<bool> getCurFoodTypeToItemList(string initFoodTypeID)
            {
                
                List<object> tempMenuDish = new List<object>();
                menuFoodType tempMenuFT = new menuFoodType();
                
                globalVariable.lastDishFoodTypeID = initFoodTypeID;
                itemList.Clear();
                foreach (menuFoodType item in defineVariable.menuAllDishFoodTypeID)
                {
                    if (initFoodTypeID == item.vFoodTypeGroup && item.vIsWebOrder)
                        itemList.Add(item);
                }
                
               defineVariable.menu = await globalVariable.posWcf.getListMenuDishByFoodType(initFoodTypeID, false, true);

                for (int i=0;i<defineVariable.menu.Count;i++)
                {
                    if (defineVariable.menu[i].vFoodTypeID == initFoodTypeID)
                    {
                        if(defineVariable.menu[i].vInActive==false)
                            tempMenuDish.Add(defineVariable.menu[i]);
                    }
                }
                
                foreach (menuDish item in tempMenuDish)
                    itemList.Add(item);
                
                
                return true;
            }

            /// <summary>
            /// Sets currentShopType to 1 so the next startUp keeps the loaded page. The base URI is
            /// taken and store data is loaded before the store info request.
            /// </summary>
            async System.Threading.Tasks.Task loadData()
            {
                btnRetry.IsVisible = false;

                try
                {
                    globalVariable.currentShopType = 1;
                    loadProgressItem.IsRunning = true;
                    loadProgressItem.IsVisible = true;

                localBaseUri = globalVariable.globleWebUriEndPoint;

                await globalVariable.loadStoreData();
                // Each store-setting step has its own catch, so a failed online store info request
                // still lets the default store settings be applied; the outer catch swallows any
                // other failure.
                try
                {
                    await globalVariable.setCurrentStoreInfoSetting(await globalVariable.posWcf.getOnlineStoreInfo(defineVariable.restaurant.vShopStoreID));
                    localStoreID = defineVariable.restaurant.vShopStoreID;
                }
                catch (Exception ee )
                {
                    
                }
                try
                {
                    globalVariable.setDefaultStoreSetting(ref defineVariable.restaurant);
                }
                catch (Exception ee)
                {

                }
                loadProgressItem.IsRunning = false;
                loadProgressItem.IsVisible = false;

                // The cart button shows the current order's dish count, an image and, depending on
                // a restaurant setting, its text.
                localNextImgButton.vText ="Cart (" +  globalVariable.currentOrder.vTotalOrderDishCount.ToString() + ")";
                localNextImgButton.vIsShowText = defineVariable.restaurant.vClientMobileSystemButtonIsShowText;
                localNextImgButton.vUrlImage = "cart.png";
                imgBtnNext.setData(localNextImgButton);
                        
                        
            }
            catch (Exception ee)
            {
            }

        }
            /// <summary>
            /// Without a shop store ID, the retry button is shown and the list is hidden; otherwise
            /// the list is filled from the store's root food type.
            /// </summary>
            async System.Threading.Tasks.Task loadItems()
            {
                loadProgressItem.IsRunning = true;
                loadProgressItem.IsVisible = true;
                if (defineVariable.restaurant.vShopStoreID == "")
                {
                    btnRetry.IsVisible = true;
                    gvitemFlv.IsVisible = false;
                }
                else
                {
                    btnRetry.IsVisible = false;
                    gvitemFlv.IsVisible = true;
                    await displayDishFoodType(defineVariable.restaurant.vShopFoodTypeID);
                }

                loadProgressItem.IsRunning = false;
                loadProgressItem.IsVisible = false;
            }
            /// <summary>
            /// Runs on every appearance, including returns from pages pushed by this one; startUp
            /// decides whether anything is reloaded.
            /// </summary>
            protected override async void OnAppearing()
            {
                base.OnAppearing();

                await startUp();

        }
            /// <summary>
            /// BindingContext acts as the loaded flag. It is cleared when currentShopType is not 1,
            /// which is the case on the first appearance or after Retry, and it is set to true once
            /// items are loaded and a new order is started.
            /// </summary>
            async System.Threading.Tasks.Task startUp()
            {                
                if (globalVariable.currentShopType != 1)
                    this.BindingContext = null;
                await loadData();

                // With store settings present but no shop store ID, the cart button and the list
                // are hidden and no items or order are loaded.
                if (defineVariable.restaurant.vXmlSetting != "" && defineVariable.restaurant.vShopStoreID == "")
                {
                    imgBtnNext.IsVisible = false;
                    gvitemFlv.IsVisible = false;
                }
                else
                {
                    imgBtnNext.IsVisible = true;
                    gvitemFlv.IsVisible = true;
                    imgBtnNext.IsEnabled = true;
                    if (this.BindingContext == null)
                    {
                        // Items are loaded before the order is started, and displayOrderInfo then
                        // recalculates the new order so the cart shows its count.
                        await loadItems();

                        startNewOrder("Delivery", localStoreID);        
                        displayOrderInfo();

                        this.BindingContext = true;
                    }
                }
            }
            /// <summary>
            /// Only calls the base method.
            /// </summary>
            protected override void OnDisappearing()
            {
                base.OnDisappearing();
            }
    }
}

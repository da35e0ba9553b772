/*
 * Shows a restaurant menu page where the customer browses categories, subcategories and dishes,
 * opens a dish's detail page and moves on to the cart. OnAppearing calls loadData once; it fetches
 * food types, fills the category list and selects the first category. That selection runs through
 * takeItemAction into displayDishFoodType, which fills the dish list from
 * getCurFoodTypeToItemList. lastClickFoodTypeList records each opened category so the back button
 * can step up one level, and the login, coupon and free-item steps all act on the shared
 * globalVariable.currentOrder.
 */
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Diagnostics;
using System.Linq;

using Xamarin.Forms;
using Xamarin.Forms.Xaml;
using System.Threading.Tasks;


using velmeTia;

namespace solvaRa.Views
{
    [XamlCompilation(XamlCompilationOptions.Compile)]
    public partial class PageChooseItem5 : ContentPage
    {
        /// <summary>
        /// Set to true while popUpFreeItemChoice runs; it is set back to false when no free-coupon
        /// food type is configured or when the pick finishes.
        /// </summary>
        bool localIsBusy =false;

        /// <summary>
        /// The cell highlighted by ViewCell_Tapped, kept so its background can be reset when
        /// another cell is tapped.
        /// </summary>
        Xamarin.Forms.ViewCell lastCell =null;

        String msgAreYouSure = "Are you sure?";
        String msgTheSystemDoesNotAllow = "The System does not allow.";
        String msgTheItemisNotAvailableAtThisTime = "The item is not available at this time";

        /// <summary>
        /// Trail of food type IDs opened since the last top-level category pick.
        /// displayDishFoodType appends one entry per call, and goBackButton trims the trail to step
        /// back up.
        /// </summary>
        List<string> lastClickFoodTypeList = new List<string>();
        /// <summary>
        /// Scratch list refilled by getCurFoodTypeToItemList: the subcategories come first and the
        /// dishes after them, all for the category being shown.
        /// </summary>
        List<object> itemList = new List<object>();
        string localStoreLogo = "logo.png";

        string msgCount = "Count";
        string msgTotal = "Total";

        /// <summary>
        /// Bound to gvitemFlv in the constructor, so each Clear and Add on this collection updates
        /// the dish grid directly.
        /// </summary>
        public ObservableCollection<itemDisplay> listMenuDishItemDisplay = new ObservableCollection<itemDisplay>();
        public ObservableCollection<itemDisplay> listMenuFoodTypeItemDisplay = new ObservableCollection<itemDisplay>();

        /// <summary>
        /// Display and image sizes passed to the itemDisplay constructor, for category tiles and
        /// dish tiles respectively.
        /// </summary>
        Xamarin.Forms.Size uiSizeForMenuFoodTypeItem = new Xamarin.Forms.Size(90, 90);
        Xamarin.Forms.Size uiSizeForMenuDishItem = new Xamarin.Forms.Size(140, 130);
        Xamarin.Forms.Size uiSizeForMenuDishImage = new Xamarin.Forms.Size(90, 90);

        /// <summary>
        /// Base web address used to build image URLs. It stays empty until loadData copies
        /// globalVariable.globleWebUriEndPoint.
        /// </summary>
        string localBaseUri = "";
        public itemDisplay localGoBackImgButton = new itemDisplay();
        public itemDisplay localOrderHistoryImgButton = new itemDisplay();
        public itemDisplay localNextImgButton = new itemDisplay();

        string localUserID = "appUser";

        public int localTopColumnSpan = 3;

        public PageChooseItem5()
        {
            // The page settings are applied before InitializeComponent creates the XAML controls.
            globalVariable.setPageSetting(this);

            InitializeComponent();

            Xamarin.Forms.PlatformConfiguration.iOSSpecific.Page.SetUseSafeArea(this.On<Xamarin.Forms.PlatformConfiguration.iOS>(), true);

            // Both lists are bound to the observable collections here, so later methods only
            // change the collections and never replace the bound sources, apart from the
            // reassignment in displayDishFoodType.
            gvCategory.ItemsSource = listMenuFoodTypeItemDisplay;
            gvCategory.ItemSelected += GvCategory_ItemSelected;
            gvitemFlv.ItemsSource = listMenuDishItemDisplay;
            gvitemFlv.ItemSelected += GvitemFlv_ItemSelected;
            
            imgBtnGoBack.itemClick += ImgBtnGoBack_itemClick;
            imgBtnNext.itemClick += ImgBtnNext_itemClick;
            btnCouponList.Clicked += BtnCouponList_Clicked;
            imgOrderHistory.itemClick += ImgOrderHistory_itemClick;
        }

        /// <summary>
        /// Both event handlers are async void and await Task methods, so that the navigation and
        /// dialogs finish in order within each handler.
        /// </summary>
        private async void ImgOrderHistory_itemClick(object sender, EventArgs e)
        {
            await orderHistory();
        }

        /// <summary>
        /// A user who is not logged in is sent to the login modal, and requestLoginForOrderHistory
        /// calls back into this method after a successful login. The history button stays disabled
        /// while the history page is open and is enabled again when that page disappears, which
        /// prevents a second push from a double tap.
        /// </summary>
        private async Task orderHistory()
        {
            if (globalVariable.globleLoginUserInfo.vLoginID == "")
            {
                await requestLoginForOrderHistory();
            }
            else
            {
                imgOrderHistory.IsEnabled = false;

                Page tempPage = new PageCustomerOrderHistory();
                tempPage.Disappearing += async (object sender2, EventArgs e2) =>
                {
                    object tempObj = tempPage.BindingContext;
                    imgOrderHistory.IsEnabled = true;
                    // displayOrderInfo is called without the flag here, so the order is
                    // recalculated before the cart count is refreshed.
                    displayOrderInfo();
                };
                await Navigation.PushAsync(tempPage);
            }
        }

        /// <summary>
        /// After acting on the tapped dish the selection is cleared, so tapping the same dish again
        /// raises the event once more. Clearing it raises the event with null, and the null check
        /// ignores that call.
        /// </summary>
        private async void GvitemFlv_ItemSelected(object sender, SelectedItemChangedEventArgs e)
        {
            if (gvitemFlv.SelectedItem != null)
            {
                itemDisplay p = (itemDisplay)gvitemFlv.SelectedItem;
                await takeItemAction(p.vObjItem);
                gvitemFlv.SelectedItem = null;
            }
        }

        /// <summary>
        /// Picking a top-level category starts a new trail. After the pick, lastClickFoodTypeList
        /// holds only the ID that displayDishFoodType appends, so the back button pops the page
        /// rather than returning to an older category.
        /// </summary>
        private async void GvCategory_ItemSelected(object sender, SelectedItemChangedEventArgs e)
        {

            if(gvCategory.SelectedItem != null)
            {
                lastClickFoodTypeList = new List<string>();
                itemDisplay p = (itemDisplay)gvCategory.SelectedItem;
                await takeItemAction(p.vObjItem);
                gvCategory.SelectedItem = null;
            }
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
        /// The button stays disabled until the order detail page disappears or the login attempt
        /// fails. A user who is not logged in goes to requestLogin, which calls this method again
        /// after a successful login.
        /// </summary>
        private async Task nextPageButton()
        {
            imgBtnNext.IsEnabled = false;

            if (globalVariable.globleLoginUserInfo.vLoginID == "")
            {
                await requestLogin();
            }
            else
            {
                // The first-order coupon is applied only when the order has no coupon, the
                // restaurant enables that coupon, the current coupon type differs, and the server
                // reports zero prior visits for this login. The && short-circuits, so the server
                // call happens only after the coupon-type check passes.
                if (globalVariable.currentOrder.vCoupon == 0
                    && velmeTia.defineVariable.restaurant.vIsFirstOrderUseCouponForNewUser)
                {
                    if (globalVariable.currentOrder.getCouponType() != (int)velmeTia.defineVariable.typeCoupon.firstOrderCouponForNewUser 
                        && await globalVariable.posWcf.getWebLoginUserNumOfComing(globalVariable.globleLoginUserInfo.vLoginID) == 0)
                    { 
                        velmeTia.takeOrderFunction.setFirstOrderUseCouponFOrNewUser(ref globalVariable.currentOrder, velmeTia.defineVariable.restaurant);
                    }
                }

                // The free-item choice runs before the order detail page is pushed, so any free
                // item picked is already in the order when that page opens.
                await popUpFreeItemChoice();

                Page tempPage = new PageOrderDetail();
                tempPage.Disappearing += (object sender2, EventArgs e2) =>
                {
                    imgBtnNext.IsEnabled = true;
                    // true skips calculateOrder here and only refreshes the cart count label.
                    displayOrderInfo(true);
                };
                await Navigation.PushAsync(tempPage);
            }
        }

        /// <summary>
        /// Opens the login modal. When it closes, a null BindingContext on the login page makes the
        /// handler do nothing. Otherwise, a login ID now present retries nextPageButton, and a
        /// still-empty one re-enables the cart button.
        /// </summary>
        private async Task requestLogin()
        {
            Page tempPage = new PageLoginIn();
            tempPage.Disappearing += async (object sender2, EventArgs e2) =>
            {
                if (tempPage.BindingContext == null)
                {
                    return;
                }
                else
                {
                    if (globalVariable.globleLoginUserInfo.vLoginID != "")
                    {
                        // The BindingContext is cleared before the retry, so any later
                        // Disappearing of this same login page returns at once instead of running
                        // the retry again.
                        tempPage.BindingContext = null;

                        await Task.Delay(100);
                        await nextPageButton();
                    }
                    else
                    {
                        imgBtnNext.IsEnabled = true;
                        displayOrderInfo(true);
                    }
                }
            };
            await Navigation.PushModalAsync(tempPage);
        }

        /// <summary>
        /// Works like requestLogin, except that it clears BindingContext and waits in both
        /// outcomes, then reopens order history or just refreshes the cart label.
        /// </summary>
        private async Task requestLoginForOrderHistory()
        {
            Page tempPage = new PageLoginIn();
            tempPage.Disappearing += async (object sender2, EventArgs e2) =>
            {
                if (tempPage.BindingContext == null)
                {
                    return;
                }
                else
                { 
                    tempPage.BindingContext = null;

                    await Task.Delay(100);

                    if (globalVariable.globleLoginUserInfo.vLoginID != "")
                    {
                        await orderHistory();
                    }
                    else
                    {
                        displayOrderInfo(true);
                    }
                }
            };
            await Navigation.PushModalAsync(tempPage);
        }

        private async void ImgBtnGoBack_itemClick(object sender, EventArgs e)
        {
            await goBackButton();
        }

        /// <summary>
        /// Works as a one-step back over lastClickFoodTypeList. An empty trail pops the page, a
        /// single entry only clears the trail, and a longer trail shows the previous category
        /// again.
        /// </summary>
        private async Task goBackButton()
        {
            imgBtnGoBack.IsEnabled = false;

            if (lastClickFoodTypeList.Count == 0)
            {
                await Navigation.PopAsync();
            }
            else if (lastClickFoodTypeList.Count == 1)
            {
                lastClickFoodTypeList.Clear();
                imgBtnGoBack.IsEnabled = true;
            }
            else
            {
                try
                {
                    // Example: with the trail [A, B], A is displayed, which appends A and gives
                    // [A, B, A]. RemoveRange(1, 2) then removes B and the extra A, leaving [A], so
                    // A is the current level again.
                    string lastClickFoodTypeId = lastClickFoodTypeList[lastClickFoodTypeList.Count - 2];

                    await displayDishFoodType(lastClickFoodTypeId);

                    lastClickFoodTypeList.RemoveRange(lastClickFoodTypeList.Count - 2, 2);
                }
                catch (Exception)
                {
                    // If showing the previous category throws, the page is popped instead.
                    await Navigation.PopAsync();
                }
                imgBtnGoBack.IsEnabled = true;
            }

            
        }

        /// <summary>
        /// These SelectionChanged handlers hold the same logic as the ItemSelected handlers above.
        /// </summary>
        private async void GvitemFlv_SelectionChanged(object sender, SelectionChangedEventArgs e)
        {
            if (gvitemFlv.SelectedItem != null)
            {
                itemDisplay p = (itemDisplay)gvitemFlv.SelectedItem;
                await takeItemAction(p.vObjItem);
                gvitemFlv.SelectedItem = null;
            }
        }

        private async void GvCategory_SelectionChanged(object sender, SelectionChangedEventArgs e)
        {
            if (gvCategory.SelectedItem != null)
            {
                lastClickFoodTypeList = new List<string>();
                itemDisplay p = (itemDisplay)gvCategory.SelectedItem;
                await takeItemAction(p.vObjItem);
                gvCategory.SelectedItem = null;
            }
        }

        /// <summary>
        /// Rebuilds the category tiles from defineVariable.menuFoodTypeID and keeps only the food
        /// types marked for web ordering. Each image URL is built as localBaseUri plus
        /// "/images/foodtype/" plus the item's image name.
        /// </summary>
        private void loadFoodType()
        {
            this.listMenuFoodTypeItemDisplay.Clear();
            foreach (menuFoodType localMenuFoodType in defineVariable.menuFoodTypeID)
            {
                if (localMenuFoodType.vIsWebOrder)
                {
                    itemDisplay localItemDisplay = new itemDisplay(localMenuFoodType, uiSizeForMenuFoodTypeItem.Width, uiSizeForMenuFoodTypeItem.Height, "", 90, 90, defineVariable.restaurant.vClientMobileMenuItemDonotUsebackGroundColor, Color.Transparent, "logo.png");
                    localItemDisplay.vUrlImage = localBaseUri + "/images/foodtype/" + localItemDisplay.vImage;

                    if (defineVariable.restaurant.vIsUseDualName
                        && defineVariable.restaurant.vIsUseDualName)
                    {
                        localItemDisplay.vText = globalVariable.getItemNameForDualName(localItemDisplay.vName, localItemDisplay.vText);
                    }

                    listMenuFoodTypeItemDisplay.Add(localItemDisplay);
                }
            }
        }

        /// <summary>
        /// Routes a tapped item to its action. A food type shows its linked target category if it
        /// has one, or else its own contents. A dish is checked against its time section and its
        /// food type's schedule, then opened in PageItemDetail3. It returns false when the item is
        /// rejected and true otherwise.
        /// </summary>
        private async Task<bool> takeItemAction(Object initObject)
        {
            String localID = "";
            

            menuDish menu = new menuDish();
            menuSubDish subDish = new menuSubDish();

            Object localObject = initObject;
            
            if (!localID.Contains("<ftPageDown>") && !localID.Contains("<cookingStyleAction>") && !localID.Contains("<with>"))
            {
                    if (localObject is menuFoodType)
                    {
                        menuFoodType localMenuFoodType = (menuFoodType)localObject;

                        // A food type with an empty ID is ignored and false is returned.
                        if(localMenuFoodType.vFoodTypeID == "")
                        {
                            return false;
                        }

                        String localLinkTo = localMenuFoodType.getLinkMenuItemFoodType();

                        if (!String.IsNullOrEmpty(localLinkTo))
                        {
                            await displayDishFoodType(localLinkTo);
                        }
                        else
                        { 
                            await displayDishFoodType("", localMenuFoodType);
                        }

                    }
                    else if (!localID.Contains("<subFt>"))
                    {
                        if ((localObject is menuDish))
                        {
                            // The tapped dish is stored in globalVariable.currentDish before any
                            // checks, so it stays set even when the dish is rejected as
                            // unavailable.
                            globalVariable.currentDish = (menuDish)localObject;
                            menu = globalVariable.currentDish;

                            if (menu.getTimeSectionID() != "" && !velmeTia.takeOrderFunction.isAllowForTimeSection(velmeTia.defineVariable.restaurant, menu.getTimeSectionID()))
                            {
                                await DisplayAlert(msgTheItemisNotAvailableAtThisTime, velmeTia.takeOrderFunction.getTimeSectionScheduleName(velmeTia.defineVariable.restaurant, menu.getTimeSectionID(), ""), "Ok");
                                return false;
                            }

                            // tempFoodType remains a new, empty menuFoodType unless the schedule
                            // check below loads the dish's actual food type. Whichever it is gets
                            // attached to the display item.
                            menuFoodType tempFoodType = new menuFoodType();
                            //Check food type by time session....
                            if (velmeTia.defineVariable.restaurant.vIsEnableUseTimesessionForMenu || menu.vIsWebOrder)
                            {
                                tempFoodType = velmeTia.takeOrderFunction.getMenuDishFoodTypeByID(globalVariable.currentDish.vFoodTypeID);
                                if (tempFoodType.vTimeSectionXml != "")
                                { 
                                    // The food type's schedule is checked against the server's
                                    // time in the restaurant's web-order time zone, not against
                                    // the device clock.
                                    if (!tempFoodType.isShowFoodType(await globalVariable.posWcf.getServerTime(velmeTia.defineVariable.restaurant.vWebOrderTimeZone)))
                                    {
                                        await DisplayAlert(msgTheItemisNotAvailableAtThisTime, velmeTia.takeOrderFunction.getTimeSectionScheduleName(velmeTia.defineVariable.restaurant, "", tempFoodType.vTimeSectionXml), "Ok");

                                        return false;

                                    }
                                }
                                
                            }

                            // Finds the tapped dish's position in the displayed list by item ID,
                            // so that the detail page can start at that entry.
                            for (int i = 0; i < this.listMenuDishItemDisplay.Count; i++)
                            {
                                if (this.listMenuDishItemDisplay[i].vItemID == globalVariable.currentDish.vItemID)
                                {
                                    globalVariable.currentDisplayDishIndex = i;
                                    break;
                                }
                            }
                            if (globalVariable.currentDisplayDishIndex == -1)
                            {
                                return false;
                            }

                            // The regular image URL is copied to the large-image URL of the chosen
                            // entry before the detail page opens.
                            this.listMenuDishItemDisplay[globalVariable.currentDisplayDishIndex].vUrlLargeImage = this.listMenuDishItemDisplay[globalVariable.currentDisplayDishIndex].vUrlImage;
                            this.listMenuDishItemDisplay[globalVariable.currentDisplayDishIndex].vDishMenuFoodType = tempFoodType;


                            Page tempPage = new PageItemDetail3();
                            // The detail page receives the whole displayed list as its
                            // BindingContext, together with globalVariable.currentDisplayDishIndex
                            // for the starting position.
                            tempPage.BindingContext = this.listMenuDishItemDisplay;

                        tempPage.Disappearing += (object sender2, EventArgs e2) =>
                        {
                            displayOrderInfo();
                        };
                            await Navigation.PushModalAsync(tempPage);
                        }
                    }
            }

            return true;
        }

        /// <summary>
        /// Shows the contents of one category: first its web-order subcategories, then its active
        /// web-order dishes. If no food type object is passed, the ID is looked up, and a lookup
        /// that returns an empty ID keeps the requested ID so the query still uses it. The category
        /// is appended to lastClickFoodTypeList only after its items have loaded. On an exception
        /// it hides the spinner and returns false, and in that case nothing is appended to the
        /// trail.
        /// </summary>
        private async Task<bool> displayDishFoodType(string initFoodTypeID, menuFoodType initMenuFoodType = null, Boolean initDoNotTurnOffSubFtPanel = false, Button initButton = null)
        {
            try
            { 
                loadProgressItem.IsRunning = true;
                loadProgressItem.IsVisible = true;

                this.listMenuDishItemDisplay.Clear();

                itemDisplay localItemDisplay = null;

                menuFoodType localMenuFoodType = new menuFoodType();



                if (initMenuFoodType == null)
                {
                    localMenuFoodType = velmeTia.takeOrderFunction.getMenuDishFoodTypeByID(initFoodTypeID);
                    if (localMenuFoodType.vFoodTypeID == "")
                    {
                        localMenuFoodType.vFoodTypeID = initFoodTypeID;
                    }

                }
                else
                {
                    localMenuFoodType = initMenuFoodType;
                }

                String itemName = "";
                string itemImagePath = "";
                String itemPrice = "";


                // The return value of getLinkMenuSubItemFoodType is not used here.
                localMenuFoodType.getLinkMenuSubItemFoodType();

                bool returnBool = await getCurFoodTypeToItemList(localMenuFoodType.vFoodTypeID);

                loadProgressItem.IsRunning = false;
                loadProgressItem.IsVisible = false;


                globalVariable.lastDishFoodTypeID = localMenuFoodType.vFoodTypeID;
                lastClickFoodTypeList.Add(globalVariable.lastDishFoodTypeID);




                this.listMenuDishItemDisplay.Clear();

                menuFoodType localMenuFoodTypeCompare = new menuFoodType();
                menuDish localMenuDishCompare = new menuDish();

                // Each object in itemList becomes one tile. Subcategories and dishes not marked
                // for web ordering are skipped. The name is taken in the language indexed by
                // globalVariable.maskLang, and dish images come from "/images/dish/".
                foreach (Object temp in itemList)
                {
                    localItemDisplay = null;
                    localItemDisplay = new itemDisplay(temp, uiSizeForMenuDishItem.Width, uiSizeForMenuDishItem.Height, "", uiSizeForMenuDishImage.Width, uiSizeForMenuDishImage.Height, defineVariable.restaurant.vClientMobileMenuItemDonotUsebackGroundColor, Color.Transparent, localStoreLogo);

                    if (temp is menuFoodType)
                    {
                        localMenuFoodTypeCompare = (menuFoodType)temp;

                        if(!localMenuFoodTypeCompare.vIsWebOrder)
                        { 
                            continue;
                        }

                        itemName = localMenuFoodTypeCompare.vFoodTypeName[globalVariable.maskLang];
                        itemImagePath = localBaseUri + "/images/foodtype/" + localItemDisplay.vImage;
                    }
                    else if (temp is menuDish)
                    {
                        localMenuDishCompare = (menuDish)temp;

                        if (!localMenuDishCompare.vIsWebOrder)
                        {
                            continue;
                        }

                        itemName = localMenuDishCompare.vDishName[globalVariable.maskLang];
                        // The dish price is formatted for the current order type and language.
                        itemPrice = velmeTia.takeOrderFunction.getDishPriceForClient(localMenuDishCompare, globalVariable.currentOrder.vOrderType, (velmeTia.defineVariable.Language)globalVariable.maskLang, "");
                        itemImagePath = localBaseUri + "/images/dish/" + localItemDisplay.vImage;

                    }

                    // When the restaurant hides prices on the e-menu, the price text is cleared
                    // for every tile.
                    if (!defineVariable.restaurant.vClientMobileIsShowPriceOnEmenu)
                    {
                        itemPrice = "";
                    }



                    localItemDisplay.vText = itemName;
                    localItemDisplay.vStrPrice = itemPrice;
                    localItemDisplay.vUrlImage = itemImagePath;
                    localItemDisplay.vImageHeight = velmeTia.defineVariable.restaurant.vAppListItemImageRequestHeight;

                    if (defineVariable.restaurant.vIsUseDualName)
                    {
                        localItemDisplay.vText = globalVariable.getItemNameForDualName(localItemDisplay.vName, localItemDisplay.vText);
                    }

                    this.listMenuDishItemDisplay.Add(localItemDisplay);
                }


                // The ItemsSource is set again to the same collection the constructor bound.
                gvitemFlv.ItemsSource = listMenuDishItemDisplay;

                return true;
            }
            catch (Exception ex)
            {
                Debug.Write("Error: " + ex.Message);


                loadProgressItem.IsRunning = false;
                loadProgressItem.IsVisible = false;
                return false;
            }
        }
        /// <summary>
        /// Recalculates the current order unless the caller passes true, then writes the dish count
        /// into the cart button label, for example "Cart (3)".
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
        /// Runs once per page load from OnAppearing. It sets up the address and the three system
        /// buttons, then loads dish, accessory and request food types from the server. It then
        /// keeps the top-level web-order dish categories (those with an empty group) in
        /// defineVariable.menuFoodTypeID. Exceptions from the button setup are caught and ignored.
        /// </summary>
        private async Task loadData()
        {
            loadProgressCategory.IsRunning = true;
            loadProgressCategory.IsVisible = true;

            try
            {
                lblAddress.Text = defineVariable.restaurant.vAddressNumber + " " + defineVariable.restaurant.vStreetName;
                localBaseUri = globalVariable.globleWebUriEndPoint;

                localGoBackImgButton.vText = "Go Back";
                localGoBackImgButton.vIsShowText = defineVariable.restaurant.vClientMobileSystemButtonIsShowText;
                localGoBackImgButton.vUrlImage = "goBack.png";
                imgBtnGoBack.setData(localGoBackImgButton);


                localNextImgButton.vText = "Cart (" + globalVariable.currentOrder.vTotalOrderDishCount.ToString() + ")";
                localNextImgButton.vIsShowText = defineVariable.restaurant.vClientMobileSystemButtonIsShowText;
                localNextImgButton.vUrlImage = "cart.png";
                imgBtnNext.setData(localNextImgButton);

                localOrderHistoryImgButton.vText = "History";
                localOrderHistoryImgButton.vIsShowText = defineVariable.restaurant.vClientMobileSystemButtonIsShowText;
                localOrderHistoryImgButton.vUrlImage = "orderHistory.png";

                imgOrderHistory.setData(localOrderHistoryImgButton);
                if(defineVariable.restaurant.vIsAllowCustomerUseOrderHistory)
                { 
                    imgOrderHistory.IsVisible = true;
                }
                else
                { 
                    imgOrderHistory.IsVisible = false;
                }
            }
            catch (Exception)
            {
            }

            if (defineVariable.restaurant.vIsShowCouponList)
            {
                btnCouponList.IsVisible = true;
                // The title's column span in the app resources becomes 2 when the coupon list
                // button is shown and 3 when it is hidden.
                Application.Current.Resources["myChooseItemPageColumnSpanTitle"] = 2;
            }
            else
            {
                btnCouponList.IsVisible = false;
                Application.Current.Resources["myChooseItemPageColumnSpanTitle"] = 3;
            }

            defineVariable.menuAllDishFoodTypeID = await globalVariable.posWcf.getAllFoodType(velmeTia.defineVariable.foodType.dish, false, defineVariable.restaurant.vMenuStoreID, "");
            defineVariable.menuAccessoryFoodType = await globalVariable.posWcf.getAllFoodType(velmeTia.defineVariable.foodType.accessory, true, defineVariable.restaurant.vMenuStoreID, "");
            defineVariable.menuRequestFoodType = await globalVariable.posWcf.getAllFoodType(velmeTia.defineVariable.foodType.request, true, defineVariable.restaurant.vMenuStoreID, "");

            defineVariable.menuFoodTypeID.Clear();
            foreach (menuFoodType item in defineVariable.menuAllDishFoodTypeID)
            {
                if (item.vFoodTypeGroup == "" && item.vIsWebOrder)
                {
                    defineVariable.menuFoodTypeID.Add(item);

                }
            }

            loadFoodType();

            // Selecting the first category raises GvCategory_ItemSelected, which fills the dish
            // list. This happens only when the dish list is still empty.
            if (listMenuDishItemDisplay.Count == 0 && listMenuFoodTypeItemDisplay.Count > 0)
            {
                gvCategory.SelectedItem = listMenuFoodTypeItemDisplay[0];
                
            }
            loadProgressCategory.IsRunning = false;
            loadProgressCategory.IsVisible = false;

        }

        /// <summary>
        /// Fills itemList for one category: first the food types whose group equals the given ID
        /// and that are web-ordered, then the dishes returned by the server for that ID that match
        /// the food type and are not inactive. It also records the ID in
        /// globalVariable.lastDishFoodTypeID. It always returns true.
        /// </summary>
        private async Task<bool> getCurFoodTypeToItemList(String initFoodTypeID)
        {

            List<Object> tempMenuDish = new List<object>();

            menuFoodType tempMenuFoodType = new menuFoodType();

            globalVariable.lastDishFoodTypeID = initFoodTypeID;

            itemList.Clear();

            foreach (menuFoodType localMenuFoodType in defineVariable.menuAllDishFoodTypeID)
            {
                if (initFoodTypeID == localMenuFoodType.vFoodTypeGroup && localMenuFoodType.vIsWebOrder)
                {
                    itemList.Add(localMenuFoodType);
                }
            }



            defineVariable.menu = await globalVariable.posWcf.getListMenuDishByFoodType(initFoodTypeID, false, true);

            for (int i = 0; i < defineVariable.menu.Count; i++)
            {
                if (defineVariable.menu[i].vFoodTypeID == initFoodTypeID && !defineVariable.menu[i].vInActive)
                {
                    tempMenuDish.Add(defineVariable.menu[i]);
                }
            }

            foreach (Object MenuDish in tempMenuDish)
            {
                itemList.Add(MenuDish);
            }

            return true;
        }

        /// <summary>
        /// On each appearance the order is checked. An expired order shows an alert and returns to
        /// the root page, and an order with an empty ID returns to the root page without one.
        /// Otherwise the data loads only while BindingContext is non-null, and BindingContext is
        /// set to null afterwards, so coming back from pushed pages does not reload the menu.
        /// </summary>
        protected async override void OnAppearing()
        {

            base.OnAppearing();
            Shell.SetTabBarIsVisible(this, false);
            if (velmeTia.takeOrderFunction.isOrderExpire(globalVariable.currentOrder, DateTime.Now, globalVariable.globleNHourOrderExpire))
            {
                await DisplayAlert("Expired", "The order was expired", "Ok");
                await Navigation.PopToRootAsync();
            }
            else if (globalVariable.currentOrder.vOrderID == "")
            {
                await Navigation.PopToRootAsync();
            }
            else if (this.BindingContext != null)
            {
                await loadData();
                this.BindingContext = null;

            }

            
        }

        /// <summary>
        /// Offers the customer one free item from the restaurant's free-coupon food type. Free
        /// coupon items already in the order are removed first, so each pass through checkout
        /// starts without any. It returns true only when a chosen item is added to the order.
        /// </summary>
        private async Task<bool> popUpFreeItemChoice()
        {
            localIsBusy = true;

            Boolean isAddFreeItem = false;

            if (defineVariable.restaurant.vFreeCouponItemFoodTypeID == "")
            {
                localIsBusy = false;
                return isAddFreeItem;
            }

            //clear free item from current order....
            globalVariable.currentOrder.removeFreeCouponItem();


            List<menuDish> tempListFreeItem = await globalVariable.posWcf.getListMenuDishByFoodType(defineVariable.restaurant.vFreeCouponItemFoodTypeID, false, false);

            List<string> freeItemNameAction = new List<string>();
            // The eligible total is computed once and reused for the eligibility check of every
            // candidate dish.
            double elegibleTotalForCouponAmount = globalVariable.currentOrder.getEligibleTotalForCouponAmount();

            foreach (menuDish tempMenuDish in tempListFreeItem)
            {
                if (velmeTia.takeOrderFunction.isFreeItemEligibleForOrder(globalVariable.currentOrder, tempMenuDish, elegibleTotalForCouponAmount))
                {
                    // The action sheet lists names from vDishName[0], and the pick is matched back
                    // by that same name, so the first dish with a matching name wins.
                    freeItemNameAction.Add(tempMenuDish.vDishName[0]);
                }
            }

            if (freeItemNameAction.Count == 0)
            {
                return isAddFreeItem;
            }


            string freeItem = await DisplayActionSheet("Free Item", "Cancel", "", freeItemNameAction.ToArray());

            // If the returned text matches no dish name, as with the cancel label,
            // theFreeItemAction stays null and nothing is added.
            if (freeItem != "")
            {
                //to add free item to current order
                menuDish theFreeItemAction = null;
                foreach (menuDish tempMenu in tempListFreeItem)
                {
                    if (tempMenu.vDishName[0] == freeItem)
                    {
                        theFreeItemAction = tempMenu;
                        break;
                    }
                }
                if (theFreeItemAction != null)
                {
                    isAddFreeItem = velmeTia.takeOrderFunction.addFreeItemToCurrentOrder(ref globalVariable.currentOrder, theFreeItemAction, localUserID);
                }
            }
            localIsBusy = false;
            return isAddFreeItem;


        }

        /// <summary>
        /// Shows the free-coupon dishes in a modal PageSelectItemDisplay, passed through
        /// passDataBindingContext with type 1 and no confirm button. Each tile reads "w purchase
        /// of" followed by the formatted order total that qualifies for the item, then "+". The
        /// button is disabled until the modal disappears.
        /// </summary>
        private async Task showFreeItemList()
        {
            btnCouponList.IsEnabled = false;

            List<menuDish> tempList = await globalVariable.posWcf.getListMenuDishByFoodType(defineVariable.restaurant.vFreeCouponItemFoodTypeID, false, false);

            ObservableCollection<itemDisplay> freeItemDisplayList = new ObservableCollection<itemDisplay>();

            foreach (menuDish localDish in tempList)
            {
                itemDisplay tempItemDisplay = null;
                if (localDish != null)
                {
                    tempItemDisplay = new itemDisplay(localDish, 90, 90, "", 90, 90, false, null, localStoreLogo);
                    tempItemDisplay.vText1 = "w purchase of " + velmeTia.posCommonApi.FormatCurrency(localDish.getfreeItemForOrderTotal()) + "+";
                    freeItemDisplayList.Add(tempItemDisplay);
                }
            }

            Page localModalWindow = new PageSelectItemDisplay();
            passDataBindingContext tempBindingContext = new passDataBindingContext();
            tempBindingContext.isShowConfirmButton = false;
            tempBindingContext.title = "Coupon List";
            tempBindingContext.ListItemDisplay = freeItemDisplayList;
            tempBindingContext.type = 1;
            tempBindingContext.ListSelectItem = tempList.ToList<Object>();
            localModalWindow.BindingContext = tempBindingContext;
            localModalWindow.Disappearing += (object sender2, EventArgs e2) =>
            {
                btnCouponList.IsEnabled = true;
            };
            await Navigation.PushModalAsync(localModalWindow);
        }

        /// <summary>
        /// Only one cell is highlighted at a time: the previously tapped cell goes back to
        /// transparent and the new cell turns white.
        /// </summary>
        private void ViewCell_Tapped(object sender, EventArgs e)
        {
            if (lastCell != null)
            {
                lastCell.View.BackgroundColor = Color.Transparent;
            }

            ViewCell viewCell = (ViewCell)sender;
            if (viewCell.View != null)
            {
                viewCell.View.BackgroundColor = Color.White;
                lastCell = viewCell;
            }
        }
    }
}

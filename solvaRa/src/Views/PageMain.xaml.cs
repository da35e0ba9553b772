/*
 * Drives the app's landing page. Each time the page appears, it fetches the store's settings from
 * the web service and shows one tile for each order type the store allows. A tap on a tile walks
 * the user through store-location, app-version and order-time checks, then into the next ordering
 * page. Almost all the state it reads and writes lives in the shared globalVariable and
 * defineVariable holders (current store, current order, login user, service client), so other
 * pages see what this page sets. It also offers a QR-code scanner and a personal QR-code page, and
 * both require a login first.
 */
using velmeTia;
using System;
using System.Collections.ObjectModel;
using System.Data;
using System.Linq;
using System.Linq.Expressions;
using System.Threading.Tasks;
using Plugin.FirebasePushNotification;
using Xamarin.Essentials;
using Xamarin.Forms;
using Xamarin.Forms.PlatformConfiguration;
using Xamarin.Forms.PlatformConfiguration.iOSSpecific;
using Xamarin.Forms.Xaml;
using Color = Xamarin.Forms.Color;
using Page = Xamarin.Forms.Page;
using NavigationPage = Xamarin.Forms.NavigationPage;
using DataTable = System.Data.DataTable;

namespace solvaRa.Views
{
    [XamlCompilation(XamlCompilationOptions.Compile)]
    public partial class PageMain : ContentPage
    {
        /// <summary>
        /// Only the values 0 and 1 are read. It becomes 1 only when a custom time comes back from
        /// the date/time page. While it is 0, displayPlaceOrderTime resets the custom time to the
        /// current time.
        /// </summary>
        private int localPlaceOrderTimeType = 0;                                        // 0; now ; 1; customize
        private bool localEnableTmrTick = false;

        /// <summary>
        /// Used as the new order's initial-order-by value and as the user argument when dish items
        /// are cleared after a store change.
        /// </summary>
        private string localUserID = "appUser";

 
        /// <summary>
        /// Backing collection for the order-type tiles. initialLayout clears and refills it from
        /// the store's flags. The constructor binds the list view to it, so later Clear and Add
        /// calls update the view without rebinding.
        /// </summary>
        public ObservableCollection<itemDisplay> listOrderOrderType = new ObservableCollection<itemDisplay>();
        /// <summary>
        /// Tile height in layout units. initialLayout adds 42 to it for the list's row height and
        /// subtracts the image-height value below to size each tile's image, so with the defaults a
        /// row is 142 tall and an image 75.
        /// </summary>
        private double localOrderTypeItemHeight = 100;
        private double localOrderTypeItemWidth = 150;

        private double localOrderTypeImageHeight = 25;
        

        /// <summary>
        /// Holds the chosen order time while the custom option is in force. It is reset to
        /// DateTime.Now whenever the now option is displayed.
        /// </summary>
        private DateTime localCustomizePlaceOrderTime = DateTime.Now;
        /// <summary>
        /// Holds the id of the last tapped tile. startPlaceYourOrderButton and getOrderSetting copy
        /// it into the new order.
        /// </summary>
        private string localSelectOrderType = "PickUp";                                 // Delivery; PickUp; Stay; DineIn

        /// <summary>
        /// These image-button models are filled in by setLoadingLayout, only for the
        /// catering-manager app type, with an image, a caption and caption visibility.
        /// </summary>
        public itemDisplay localScanQrCodeImgButton = new itemDisplay();
        public itemDisplay localMyQrCodeIDImgButton = new itemDisplay();
 
        /// <summary>
        /// Wires up the list view and the retry button and points the shared service client at the
        /// saved endpoint. Store data itself is fetched later, in OnAppearing.
        /// </summary>
        public PageMain()
        {
            globalVariable.setPageSetting(this);                                    // 讓Setting的基本的Page、Navigation能被全程式共用
            InitializeComponent();

            On<iOS>().SetUseSafeArea(true);                                         // UseSafeArea be set True for the iPhone X

            // FlowListView is initialised before the tile list is used. Binding the collection
            // here means later changes in initialLayout show up in the view.
            DLToolkit.Forms.Controls.FlowListView.Init();
            lvOrderType2.FlowItemsSource = listOrderOrderType;
            lvOrderType2.FlowItemTapped += LvOrderType2_FlowItemTapped;

            btnRetry.Clicked += BtnRetry_Clicked;

            // A saved endpoint overrides the built-in default. The same value stays the active
            // endpoint until loadStoreData finds a secondary one or the user picks a store with
            // its own host.
            globalVariable.primaryWebUriEndPoint = Preferences.Get("primaryWebUriEndPoint", "https://order-server.example/storeApp");
            globalVariable.globleWebUriEndPoint = globalVariable.primaryWebUriEndPoint;
            
            // loadStoreData replaces this client whenever the active endpoint changes, so code
            // should read it from globalVariable each time rather than keep a reference.
            globalVariable.posWcf = new Services.webServicesApi(globalVariable.globleWebUriEndPoint);

            defineVariable.rstTerminalInfo = new terminalInfo();
        }

        private void loadSlideImage()
        {

        }

        /// <summary>
        /// A tap reloads store data and then starts the order flow for that tile; see
        /// selectSelectOrderType.
        /// </summary>
        private async void LvOrderType2_FlowItemTapped(object sender, ItemTappedEventArgs e)
        {
            await selectSelectOrderType();
        }

        private async void ImgBtnScanQrCode_itemClick(object sender, EventArgs e)
        {
            // Both checks stop a second tap from stacking another login page or scanner on the
            // modal stack while one is already open.
            if (globalVariable.isNavigationModalIsNotExist(typeof(PageLoginIn)) && globalVariable.isNavigationModalIsNotExist(typeof(ZXing.Net.Mobile.Forms.ZXingScannerPage)))
            {
                await checkLoginInfoAndTakeAction(1);
            }
        }

        private async void ImgBtnMyQrCodeID_itemClick(object sender, EventArgs e)
        {
            // Same guard as the scan button, here against a second login page or ID page.
            if (globalVariable.isNavigationModalIsNotExist(typeof(PageLoginIn)) && globalVariable.isNavigationModalIsNotExist(typeof(PageMyID)))
            {
                await checkLoginInfoAndTakeAction(0);
            }
        }

        /// <summary>
        /// Asks for location permission, then opens the store picker modally. The picker's result
        /// is read from its BindingContext when it disappears. When initIsStartPlaceOrder is true,
        /// a successful pick restarts the order flow that was waiting for a store.
        /// </summary>
        private async Task selectALocation(bool initIsStartPlaceOrder)
        {
            try
            {
                // Permission is requested only when it is not already granted. A denial shows an
                // alert, but the code carries on and still opens the store picker.
                PermissionStatus requestStatus = await Permissions.CheckStatusAsync<Permissions.LocationWhenInUse>();
                if (requestStatus != PermissionStatus.Granted)
                {
                    requestStatus = await Permissions.RequestAsync<Permissions.LocationWhenInUse>();
                    if (requestStatus != PermissionStatus.Granted)
                    {
                        await DisplayAlert("Permission was denied",
                        "The app can't get your current position in map" + Environment.NewLine +
                        "Please turn on your location services.", null, "Ok");
                    }
                }
                Permissions.ShouldShowRationale<Permissions.LocationWhenInUse>();
            }
            catch (Exception ex)
            {
                // Any exception from the permission API gets the same message, and the picker
                // still opens below.
                await DisplayAlert("Permission was denied",
                                   "The app can't get your current position in map" + Environment.NewLine +
                                   "Please turn on your location services.", "", "Ok");
            }

            Page tempPage = new PageMultiStoreInfo();

            // The handler is attached before the push so it is in place when the modal closes. A
            // null BindingContext means the picker closed without a choice, and nothing changes.
            tempPage.Disappearing += async (sender, e) =>
            {
                if (tempPage.BindingContext != null)
                {
                    multiStoreInfo tempMultiStoreInfo = tempPage.BindingContext as multiStoreInfo;
                    
                    // An empty store id is treated as no selection.
                    if (tempMultiStoreInfo.vStoreID != "")
                    {
                        // Dishes already in the cart are dropped only when the new store uses a
                        // different menu. Switching between stores that share a menu keeps them.
                        if (defineVariable.restaurant.vMenuStoreID != tempMultiStoreInfo.vMenuStoreID)
                        {
                            globalVariable.currentOrder.clearAllDishItems(localUserID, "");
                        }

                        globalVariable.currentStoreID = tempMultiStoreInfo.vStoreID;
                        // The picked store's details are copied into the shared restaurant record
                        // before the layout is rebuilt, so the tiles reflect the new store's order
                        // types.
                        takeOrderFunction.setStoreInfo(tempMultiStoreInfo, ref defineVariable.restaurant);
                        // Saving both values lets loadStoreData reopen this store on a later start
                        // when no store is held in memory.
                        Preferences.Set("isUseMutliStoreLocation", true);
                        Preferences.Set("currentStoreID", globalVariable.currentStoreID);
                        globalVariable.currentOrder.vStoreID = globalVariable.currentStoreID;

                        initialLayout();
                        displayStoreInfo();

                        // A store with its own host moves the service client to that address,
                        // resets the login user and replaces the current order with a new empty
                        // one. The user must then log in again against that host.
                        if (tempMultiStoreInfo.vHostBaseUri != "")
                        {
                            globalVariable.globleWebUriEndPoint = tempMultiStoreInfo.vHostBaseUri;
                            
                            globalVariable.posWcf.setBaseAddress(tempMultiStoreInfo.vHostBaseUri);
                            globalVariable.globleLoginUserInfo = new webLoginUser();

                            globalVariable.currentOrder = new order();
                        }

                        // True is passed only from startPlaceYourOrderButton. This branch confirms
                        // the address and re-enters that method, which now passes its store check.
                        if (initIsStartPlaceOrder)
                        {
                            await DisplayAlert("The Current Location", tempMultiStoreInfo.vAddressNumber + " " + tempMultiStoreInfo.vStreetName + " " + tempMultiStoreInfo.vCity + " " + tempMultiStoreInfo.vState, "Ok");

                            await startPlaceYourOrderButton();
                        }
                    }
                }
            };

            await this.Navigation.PushModalAsync(tempPage);


        }

        /// <summary>
        /// With multi-store locations, the button opens the store picker without starting an order.
        /// Otherwise it opens the platform map app at the single store's address.
        /// </summary>
        private async void BtnStoreLocation_Clicked(object sender, EventArgs e)
        {

            if (defineVariable.restaurant.vIsUseMutliStoreLocation)
            {
                await selectALocation(false);
            }
            else
            {

                // The placemark is built from the stored address fields, with the country fixed to
                // United States. Map.OpenAsync hands it to the device's map app.
                Placemark placemark = new Placemark()
                {
                    CountryName = "United States",
                    AdminArea = defineVariable.restaurant.vState,
                    Thoroughfare = defineVariable.restaurant.vAddressNumber + " " + defineVariable.restaurant.vStreetName,
                    Locality = defineVariable.restaurant.vCity,
                    PostalCode = defineVariable.restaurant.vZipCode,

                };
                var options = new MapLaunchOptions
                {
                    Name = defineVariable.restaurant.vTitle
                };

                await Map.OpenAsync(placemark, options);

            }
        }

        /// <summary>
        /// The button is hidden at once so it can't be tapped again while loadData runs. loadData
        /// shows it again if the settings still fail to load.
        /// </summary>
        private async void BtnRetry_Clicked(object sender, EventArgs e)
        {
            btnRetry.IsVisible = false;

            await loadData();
        }


        /// <summary>
        /// Checks and routes the order flow. Each failing check shows an alert and stops. When all
        /// checks pass, a fresh order is built and the user is sent to whichever page the store's
        /// settings call for.
        /// </summary>
        private async Task startPlaceYourOrderButton()
        {
            // An app older than the store's required version is sent to update, and no order is
            // started.
            if (!globalVariable.isAllowAppVersion(posCommonApi.Val(globalVariable.versionNo), defineVariable.restaurant.vAppVersionRequire))
            {
                await DisplayAlert("Require New Version", "Please update new version app", "Ok");
                await globalVariable.updateApp();
                return;
            }

            // A multi-store restaurant with no store chosen hands over to the picker, which calls
            // back into this method after a pick. The return here keeps the flow from running
            // twice.
            if (defineVariable.restaurant.vIsUseMutliStoreLocation && globalVariable.currentStoreID == "")
            {
                await DisplayAlert("Store Location", "Please select a store location", "Ok");

                await selectALocation(true);
                return;
            }

            // Stops when the store doesn't offer the tapped order type, and names that type in the
            // user's language.
            if (!globalVariable.isStoreHasOrderType(defineVariable.restaurant, localSelectOrderType))
            {
                await DisplayAlert("Not Support", "This store doesn\'t has the order type: " + takeOrderFunction.getOrderTypeName(localSelectOrderType, globalVariable.maskLang), "Ok");
                return;
            }

            // The order must exist before getOrderSetting runs, because that method fills it from
            // the store settings and the server time.
            startNewOrder(localSelectOrderType, globalVariable.currentStoreID);
            await getOrderSetting();

            // When web customers may pick a time: DineIn and table-selecting Stay go to table
            // choice, and Stay with its optional field goes to text entry. Other Stay orders go
            // straight to items, and the remaining types open the order-time page. In the first
            // three cases the time check in isValidGoToNextPage must pass first.
            if (!defineVariable.restaurant.vIsDisableSelectTimeForWebOrder)
            {


                if (localSelectOrderType == "DineIn" || (localSelectOrderType == "Stay" && defineVariable.restaurant.vEnableStayOrderTypeSelectTable))
                {
                    if (await isValidGoToNextPage())
                    {
                        Page tempPageChooseTable = new PageChooseTable();
                        tempPageChooseTable.BindingContext = true;
                        await Navigation.PushAsync(tempPageChooseTable);
                    }

                }
                else if (localSelectOrderType == "Stay" && defineVariable.restaurant.vIsUseStayOption1)
                {
                    if (await isValidGoToNextPage())
                    {
                        Page tempPageEnterString = new PageSelectMiscName();

                        // The entry page learns from the type code which optional field to
                        // collect, and it shows the store's own label for that field as its title.
                        passDataBindingContext tempPassDataBindingContext = new passDataBindingContext();
                        tempPassDataBindingContext.title = defineVariable.restaurant.vStayOptionalName1;
                        tempPassDataBindingContext.type = (int)passDataBindingContext.PassDataType.InputStayOptional1;

                        tempPageEnterString.BindingContext = tempPassDataBindingContext;
                        await Navigation.PushAsync(tempPageEnterString);
                    }

                }
                else if(globalVariable.currentOrder.vOrderType == "Stay")
                {
                    // 因為如果Stay不啟用問頓項目 所以且不開啟Chiose Table,那就直接跳到PageChooseItem
                    if (await isValidGoToNextPage())
                    {
                        await globalVariable.gotoPageChooseItem();
                    }
                }
                else
                {
                    Page tempPage = new PageChooseOrderTime();
                    await Navigation.PushAsync(tempPage);
                }
            }
            else               //  Restaurant.vIsDisableSelectTimeForWebOrder = true
            {
                // Without time selection, the order keeps the server time set in getOrderSetting
                // and is checked once here instead of per branch. The routing below also lets
                // PickUp choose a table, and it sends each type that has an optional field to text
                // entry before items.
                returnData tempReturnData = new returnData();

                if (!await globalVariable.isValidWebOrderSelectTime(defineVariable.restaurant, globalVariable.currentOrder.vAutoSendTime, tempReturnData))
                {
                    await DisplayAlert("Invalided", tempReturnData.vMsg, "Ok");
                    return;
                }

                // Branch order matters. A PickUp store that both selects tables and uses the
                // pickup optional field goes to the table page, because that test comes first.
                if (localSelectOrderType == "DineIn" || (localSelectOrderType == "Stay" && defineVariable.restaurant.vEnableStayOrderTypeSelectTable) || (localSelectOrderType == "PickUp" && defineVariable.restaurant.vEnablePickUpOrderTypeSelectTable))            //  在Stay有啟動選桌號時，要讓使用者選桌號
                {
                    Page tempPageChooseTable = new PageChooseTable();
                    tempPageChooseTable.BindingContext = true;
                    await Navigation.PushAsync(tempPageChooseTable);


                }
                else if (globalVariable.currentOrder.vOrderType == "PickUp" && defineVariable.restaurant.vIsUsePickUpOption1)            //  在Pick up有啟動Optional1時，要讓使用者輸入Optional1
                {
                    Page tempPageEnterString = new PageSelectMiscName();

                    passDataBindingContext tempPassDataBindingContext = new passDataBindingContext();
                    tempPassDataBindingContext.title = defineVariable.restaurant.vPickupOptionalName1;
                    tempPassDataBindingContext.type = (int)passDataBindingContext.PassDataType.InputPickupOptional1;

                    tempPageEnterString.BindingContext = tempPassDataBindingContext;
                    await Navigation.PushAsync(tempPageEnterString);
                }
                else if (globalVariable.currentOrder.vOrderType == "Delivery" && defineVariable.restaurant.vIsUseDeliveryOption1)            //  在Delivery有啟動Optional1時，要讓使用者輸入Optional1
                {
                    Page tempPageEnterString = new PageSelectMiscName();

                    passDataBindingContext tempPassDataBindingContext = new passDataBindingContext();
                    tempPassDataBindingContext.title = defineVariable.restaurant.vDeliveryOptionalName1;
                    tempPassDataBindingContext.type = (int)passDataBindingContext.PassDataType.InputDeliveryOptional1;

                    tempPageEnterString.BindingContext = tempPassDataBindingContext;
                    await Navigation.PushAsync(tempPageEnterString);
                }
                else if (globalVariable.currentOrder.vOrderType == "Stay" && defineVariable.restaurant.vIsUseStayOption1)            //  在Stay有啟動Optional1時，要讓使用者輸入Optional1
                {
                    Page tempPageEnterString = new PageSelectMiscName();

                    passDataBindingContext tempPassDataBindingContext = new passDataBindingContext();
                    tempPassDataBindingContext.title = defineVariable.restaurant.vStayOptionalName1;
                    tempPassDataBindingContext.type = (int)passDataBindingContext.PassDataType.InputStayOptional1;

                    tempPageEnterString.BindingContext = tempPassDataBindingContext;
                    await Navigation.PushAsync(tempPageEnterString);
                }
                else
                {
                    // With no extra step required, the user goes straight to item selection.
                    await globalVariable.gotoPageChooseItem();
                }
            }


        }

        /// <summary>
        /// Starts the flow with whichever type was last tapped, or PickUp if none was.
        /// </summary>
        private async void BtnStartYourOrder_Clicked(object sender, EventArgs e)
        {
            await startPlaceYourOrderButton();
        }

        private void clearOrderTypeSelection()
        {
            foreach (var tempItem in listOrderOrderType)
            {
                tempItem.vBackgroundColorObject = Color.Transparent;
            }
        }

        /// <summary>
        /// Unlike a tap, a selection change only records the order type and clears the store
        /// choice. It does not start an order or reload data.
        /// </summary>
        private async void LvOrderType2_SelectionChanged(object sender, SelectionChangedEventArgs e)
        {
            await selectSelectOrderType2();
        }

        private async Task selectSelectOrderType()
        {
            // FlowLastTappedItem is null until a tile has been tapped, and in that case nothing
            // happens.
            if (lvOrderType2.FlowLastTappedItem != null)
            {
                // Store data is reloaded before the tap is acted on, so the restaurant flags
                // checked below are current.
                await loadData();

                var tempSender = lvOrderType2.FlowLastTappedItem as itemDisplay;
                // When delivery is handed to a third-party app, that app is opened and the stored
                // order type is left unchanged.
                if (tempSender.vID == defineVariable.orderTypeDelivery && defineVariable.restaurant.vIsUseThirdPartyAppForDelivery)
                {
                    await globalVariable.openThirdPartyDeliveryApp();
                    return;
                }
                localSelectOrderType = tempSender.vID;
                // Unless the store opts out, the chosen store is forgotten, so
                // startPlaceYourOrderButton asks for a location again on a multi-store restaurant.
                if (!defineVariable.restaurant.vDoNotShowUpSelectStoreLocationEveryTimePlaceOrderForClient)                 // 建立訂單時要選擇門市
                {
                    globalVariable.currentStoreID = "";
                }

                await startPlaceYourOrderButton();
            }
        }

        private async Task selectSelectOrderType2()
        {
            if (lvOrderType2.SelectedItem != null)
            {
                var tempSender = lvOrderType2.SelectedItem as itemDisplay;
                if (tempSender.vID == defineVariable.orderTypeDelivery && defineVariable.restaurant.vIsUseThirdPartyAppForDelivery)
                {
                    await globalVariable.openThirdPartyDeliveryApp();
                    return;
                }
                localSelectOrderType = tempSender.vID;
                if (!defineVariable.restaurant.vDoNotShowUpSelectStoreLocationEveryTimePlaceOrderForClient) // 建立訂單時要選擇門市
                {
                    globalVariable.currentStoreID = "";
                }

            }
            // Clearing the selection lets a later tap on the same tile register as a change.
            lvOrderType2.SelectedItem = null;

        }

        /// <summary>
        /// Switches back to ordering now, which also resets the custom time to the current time.
        /// </summary>
        private void BtnPlaceOrderAsap_Clicked(object sender, EventArgs e)
        {
            localPlaceOrderTimeType = 0;
            displayPlaceOrderTime();
        }

        /// <summary>
        /// Reads the date and time another page left in the shared input string; an empty string
        /// means none was chosen. Convert.ToDateTime parses with the current culture and throws on
        /// text it can't parse.
        /// </summary>
        private async void TempSelectDateAndTimePage_Disappearing(object sender, EventArgs e)
        {
            if (globalVariable.globleInputString != "")
            {
                localPlaceOrderTimeType = 1;
                localCustomizePlaceOrderTime = Convert.ToDateTime(globalVariable.globleInputString);
                displayPlaceOrderTime();


                // 就目前來說， 當要下訂時點的自訂時，將直接啟動建立訂單並先不判斷是否為有效的訂單的Send Time
                await startPlaceYourOrderButton();

            }
        }

        /// <summary>
        /// Only the now case has work to do: it refreshes the stored time. A custom time is left as
        /// it is.
        /// </summary>
        private void displayPlaceOrderTime()
        {
            if (localPlaceOrderTimeType == 0)               //  now
            {
                localCustomizePlaceOrderTime = DateTime.Now;
            }
        }

        /// <summary>
        /// Switches between the loading view and the main view. initIsRetry then stops the spinner
        /// and shows the retry button. For example, (true, true) keeps the main view hidden and
        /// leaves only the retry button visible in the loading area.
        /// </summary>
        private void setLoadingLayout(bool initIssLoading,  bool initIsRetry = false)
        {
            if (initIssLoading)
            {
                // The tab bar stays hidden while loading only when no store title is held yet, so
                // a first start shows a bare loading screen.
                if (defineVariable.restaurant.vTitle != "")
                {
                    Shell.SetTabBarIsVisible(this, true);
                }
                else
                {
                    Shell.SetTabBarIsVisible(this, false);
                }

                slLoading.IsVisible = true;
                loadingProgressing.IsRunning = true;
                loadingProgressing.IsVisible = true;
                slMainPage.IsVisible = false;
                btnRetry.IsVisible = false;
            }
            else
            {
                Shell.SetTabBarIsVisible(this, true);
                slLoading.IsVisible = false;
                loadingProgressing.IsRunning = false;
                loadingProgressing.IsVisible = false;
                slMainPage.IsVisible = true;
                lvOrderType2.IsVisible = true;
                btnRetry.IsVisible = false;
            }

            if (initIsRetry)
            {
                loadingProgressing.IsRunning = false;
                loadingProgressing.IsVisible = false;
                btnRetry.IsVisible = true;
            }

            // For the catering-manager app type, the order-type tiles are hidden and the two
            // QR-code buttons get images and captions instead. This runs on every call, whether
            // loading or not.
            if (globalVariable.typeStoreApp == (int)defineVariable.TypeStoreApp.CateringManager)
            {
                lvOrderType2.IsVisible = false;
                localScanQrCodeImgButton.vUrlImage = "scanQRCode.png";
                localScanQrCodeImgButton.vText = "Scan QR Code";
                localScanQrCodeImgButton.vIsShowText = true;

                localMyQrCodeIDImgButton.vUrlImage = "qrCode.png";
                localMyQrCodeIDImgButton.vText = "My QR Code ID";
                localMyQrCodeIDImgButton.vIsShowText = true;
            }

        }

        protected override void OnDisappearing()
        {
            base.OnDisappearing();

            localEnableTmrTick = false;
        }

        /// <summary>
        /// Store data is reloaded each time the page comes back into view, so returning from
        /// another page picks up changed settings.
        /// </summary>
        protected override async void OnAppearing()
        {
            base.OnAppearing();

            await loadData();

        }

        /// <summary>
        /// Shows the loading view and fetches the store settings. If a settings document is present
        /// it shows the main view; otherwise it stays on the loading view with the retry button.
        /// Exceptions are swallowed, leaving whichever layout was last set.
        /// </summary>
        private async Task loadData()
        {
            try
            {
                // After an order has been submitted elsewhere, the time choice goes back to now
                // and the flag is cleared so this happens only once.
                if (globalVariable.globleIsFinishSubmitOrder)
                {
                    globalVariable.globleIsFinishSubmitOrder = false;
                    localPlaceOrderTimeType = 0;
                }

                globalVariable.globleIsDisableBackButton = false;

                setLoadingLayout(true);

                    await loadStoreData();

                    // A non-empty settings document is the test for a usable store record.
                    // loadStoreData can leave the previous record in place, so an earlier
                    // successful load still counts.
                    if (defineVariable.restaurant.vXmlSetting != "")
                    {
                        setLoadingLayout(false);
                        initialLayout();
                        return;
                    }
                
                setLoadingLayout(true, true);

            }
            catch(Exception e)
            {
                
            }
        }

        /// <summary>
        /// Makes sure defineVariable.restaurant holds current store settings and that the service
        /// client has credentials. It returns true on every path, so callers judge success by
        /// restaurant.vXmlSetting instead.
        /// </summary>
        public async Task<bool> loadStoreData()
        {
            // 雖然Restauramt.vLastUpdateTime這個欄位也在GCP Store Default Setting可更新，但是不建議這個欄位更新
            // 最好是在Client app能更新這個欄位
            if ((defineVariable.restaurant.vTitle != "" && defineVariable.restaurant.vXmlSetting != "" && defineVariable.restaurant.vStoreAppClientID != "" && defineVariable.restaurant.vStoreAppClientSecret != "") && !globalVariable.globleisRequestGetStoreSetting)
            {
                if (!(await globalVariable.posWcf.getIsRequireGetNewStoreSettingWs(defineVariable.restaurant.vLastUpdateTime)))
                {
                    globalVariable.posWcf.setCredentials(defineVariable.restaurant.vStoreAppClientID, defineVariable.restaurant.vStoreAppClientSecret);
                    return true;
                }
            }

            // 先到Default PosWcf找Secondary的Uri
            try
            {
                // A non-empty secondary endpoint replaces the active one. An empty answer moves
                // back to the primary endpoint if the client had been moved away. Either change
                // builds a new client.
                globalVariable.secondaryWebUriEndPoint = await globalVariable.getSecondaryWebUriEndPoint();

                if (globalVariable.secondaryWebUriEndPoint != "")
                {
                    globalVariable.globleWebUriEndPoint = globalVariable.secondaryWebUriEndPoint;
                    globalVariable.posWcf = new Services.webServicesApi(globalVariable.globleWebUriEndPoint);
                }
                else if (globalVariable.globleWebUriEndPoint != globalVariable.primaryWebUriEndPoint)
                {
                    globalVariable.globleWebUriEndPoint = globalVariable.primaryWebUriEndPoint;
                    globalVariable.posWcf = new Services.webServicesApi(globalVariable.globleWebUriEndPoint);
                }

                // With no store in memory, a saved store id is used only when the last session
                // used multi-store locations; otherwise the id stays empty.
                string tempStoreID = globalVariable.currentStoreID;
                if (globalVariable.currentStoreID == "")
                {
                    if (Preferences.Get("isUseMutliStoreLocation", false))
                    {
                        tempStoreID = Preferences.Get("currentStoreID", "");
                    }
                    else
                    {
                        tempStoreID = globalVariable.currentStoreID;
                    }
                 }

                storeInfo tempStoreInfo = await globalVariable.posWcf.getOnlineStoreInfo(tempStoreID);
                // An empty settings document leaves the previous restaurant record in place.
                if (tempStoreInfo.vXmlSetting != "")
                {
                    defineVariable.restaurant = tempStoreInfo;
                    // A single-location restaurant clears the saved store choice. In both cases
                    // the current store id then follows the returned record.
                    if (!defineVariable.restaurant.vIsUseMutliStoreLocation)
                    {
                        Preferences.Set("isUseMutliStoreLocation", false);
                        Preferences.Set("currentStoreID", "");
                        globalVariable.currentStoreID = "";
                    }
                    globalVariable.currentStoreID = defineVariable.restaurant.vStoreID;
                    Preferences.Set("isUseMutliStoreLocation", defineVariable.restaurant.vIsUseMutliStoreLocation);

                }

                // Runs even when the fetch returned no settings, passing that record on.
                await globalVariable.setCurrentStoreInfoSetting(tempStoreInfo);


                // When no user is logged in, the saved credentials are used to log in without
                // prompting; the stored password is decrypted first. A failure here is swallowed
                // by the catch below.
                if (globalVariable.globleLoginUserInfo.vLoginID == "")
                {
                    string tempLoginID = Preferences.Get("loginID", "");
                    string tempLoginPassword = Preferences.Get("loginPassword", "");

                    if (tempLoginID != "" && tempLoginPassword != "")
                    {
                        globalVariable.globleLoginUserInfo = await globalVariable.posWcf.getWebLoginUser(tempLoginID, defineVariable.mySecurity.Decrypt(tempLoginPassword));
                    }
                }
            }
            catch (Exception e)
            {
                
            }
            return true;
        }

        /// <summary>
        /// Rebuilds the page from defineVariable.restaurant. It sets the announcement label and
        /// adds one tile per enabled order type, in the fixed order Delivery, PickUp, Stay, DineIn.
        /// It then sizes the grid to fit.
        /// </summary>
        public void initialLayout()
        {
            displayStoreInfo();

            if (defineVariable.restaurant.vWebAnnouncement != "")
            {
                lblWebAnnouncement.Text = defineVariable.restaurant.vWebAnnouncement;
                lblWebAnnouncement.IsVisible = true;
            }
            else
            {
                lblWebAnnouncement.Text = "";
                lblWebAnnouncement.IsVisible = false;
            }
            lvOrderType2.HeightRequest = localOrderTypeItemHeight + 42;

            listOrderOrderType.Clear();
            itemDisplay tempitemDisplay = new itemDisplay(null);
            // The delivery tile is shown when the store accepts web delivery or hands delivery to
            // a third-party app; in the second case the tap handler opens that app.
            if (!defineVariable.restaurant.vDoNotUseDeliveryForWebOrder || defineVariable.restaurant.vIsUseThirdPartyAppForDelivery)
            {
                tempitemDisplay = new itemDisplay(defineVariable.orderTypeDelivery);
                tempitemDisplay.vID = defineVariable.orderTypeDelivery;
                tempitemDisplay.vText = takeOrderFunction.getOrderTypeName(defineVariable.orderTypeDelivery, globalVariable.maskLang);
                tempitemDisplay.vItemHeight = localOrderTypeItemHeight;
                tempitemDisplay.vItemWidth = localOrderTypeItemWidth;
                tempitemDisplay.vImageHeight = tempitemDisplay.vItemHeight - localOrderTypeImageHeight;
                tempitemDisplay.vImage = "delivery.png";
                tempitemDisplay.vBackgroundColorObject = Color.Transparent;
                listOrderOrderType.Add(tempitemDisplay);
            }
            if (!defineVariable.restaurant.vDoNotUsePickupForWebOrder)
            {
                tempitemDisplay = new itemDisplay(defineVariable.orderTypePickUp);
                tempitemDisplay.vID = defineVariable.orderTypePickUp;
                tempitemDisplay.vText = takeOrderFunction.getOrderTypeName(defineVariable.orderTypePickUp, globalVariable.maskLang);
                tempitemDisplay.vItemHeight = localOrderTypeItemHeight;
                tempitemDisplay.vImageHeight = tempitemDisplay.vItemHeight - localOrderTypeImageHeight;
                tempitemDisplay.vItemWidth = localOrderTypeItemWidth;
                tempitemDisplay.vImage = "pickup.png";
                tempitemDisplay.vBackgroundColorObject = Color.Transparent;
                listOrderOrderType.Add(tempitemDisplay);
            }
            if (!defineVariable.restaurant.vDoNotUseStayForWebOrder)
            {
                tempitemDisplay = new itemDisplay(defineVariable.orderTypeStay);
                tempitemDisplay.vID = defineVariable.orderTypeStay;
                tempitemDisplay.vText = takeOrderFunction.getOrderTypeName(defineVariable.orderTypeStay, globalVariable.maskLang);
                tempitemDisplay.vItemHeight = localOrderTypeItemHeight;
                tempitemDisplay.vImageHeight = tempitemDisplay.vItemHeight - localOrderTypeImageHeight;
                tempitemDisplay.vItemWidth = localOrderTypeItemWidth;
                tempitemDisplay.vImage = "stay.png";
                tempitemDisplay.vBackgroundColorObject = Color.Transparent;
                listOrderOrderType.Add(tempitemDisplay);
            }
            if (!defineVariable.restaurant.vDoNotUseDineInForWebOrder)
            {
                tempitemDisplay = new itemDisplay(defineVariable.orderTypeDineIn);
                tempitemDisplay.vID = defineVariable.orderTypeDineIn;
                tempitemDisplay.vText = takeOrderFunction.getOrderTypeName(defineVariable.orderTypeDineIn, globalVariable.maskLang);
                tempitemDisplay.vItemHeight = localOrderTypeItemHeight;
                tempitemDisplay.vImageHeight = tempitemDisplay.vItemHeight - localOrderTypeImageHeight;
                tempitemDisplay.vItemWidth = localOrderTypeItemWidth;
                tempitemDisplay.vImage = "dineIn.png";
                tempitemDisplay.vBackgroundColorObject = Color.Transparent;
                listOrderOrderType.Add(tempitemDisplay);

            }

            // One or two tiles get that many columns, and three or four tiles get three. More than
            // three tiles wrap to a second row, so the height is doubled. For example, all four
            // types give three columns, two rows and a height of (100 + 42) * 2 = 284.
            if (listOrderOrderType.Count() == 1)
            {
                lvOrderType2.FlowColumnCount = 1;
            }
            else if (listOrderOrderType.Count() == 2)
            {
                lvOrderType2.FlowColumnCount = 2;
            }
            else
            {
                lvOrderType2.FlowColumnCount = 3;
            }

            if (listOrderOrderType.Count() > 3)
            {
                lvOrderType2.HeightRequest = (localOrderTypeItemHeight + 42) * 2;
            }

            displayPlaceOrderTime();

            loadSlideImage();

        }

        /// <summary>
        /// Replaces the shared current order with a fresh web order of the given type and store. It
        /// is stamped with this user, the current time, the app version and the tax rate, and the
        /// take-order mode is set to build from the store settings.
        /// </summary>
        public void startNewOrder(string initOrderType, string initStoreID)
        {
            globalVariable.currentOrder = takeOrderFunction.buildNewOrder("a", initOrderType);
            globalVariable.currentOrder.vOrderType = initOrderType;
            // vOrderType is set first because the tax rate is looked up by order type.
            globalVariable.currentOrder.vTaxRate = takeOrderFunction.getRstTax(globalVariable.currentOrder.vOrderType);
            globalVariable.currentOrder.vInitialOrderBy = localUserID;
            globalVariable.currentOrder.vInitialOrderTime = DateTime.Now;
            globalVariable.currentOrder.vTypeOrder = (int)defineVariable.typeOfOrder.webOrder;
            globalVariable.currentOrder.vStoreID = initStoreID;

            globalVariable.currentOrder.setAppVersion(globalVariable.versionNo);
            globalVariable.currentOrder.setIsUseOfflinePartialPayment(true);
            globalVariable.globleClientTakeOrderMode = defineVariable.typeClientTakeOrderMode.BulidNewOrderFromStoreSetting;
        }

        /// <summary>
        /// Must run after startNewOrder. It rebuilds the shared order from the restaurant settings
        /// using the server's clock in the store's web-order time zone, so the send time doesn't
        /// depend on the device clock.
        /// </summary>
        public async Task getOrderSetting()
        {
            DateTime tempNow = await globalVariable.posWcf.getServerTime(defineVariable.restaurant.vWebOrderTimeZone);

            // The type is set before reBuildWebOrderSetting, which receives the order by
            // reference; its return value replaces the order.
            globalVariable.currentOrder.vOrderType = localSelectOrderType;
            globalVariable.currentOrder = takeOrderFunction.reBuildWebOrderSetting(ref globalVariable.currentOrder, defineVariable.restaurant, tempNow);
            globalVariable.currentOrder.setAppVersion(globalVariable.versionNo);

            localPlaceOrderTimeType = 0;
            if (localPlaceOrderTimeType == 1)                                 //  Customize
            {
                globalVariable.currentOrder.vAutoSendTime = localCustomizePlaceOrderTime;
                globalVariable.currentOrder.setIsUseSelectTimeForWebOrder(true);
            }
            else
            {
                globalVariable.currentOrder.vAutoSendTime = tempNow;
                globalVariable.currentOrder.setIsUseSelectTimeForWebOrder(false);
            }

            globalVariable.currentOrder.vIsAutoSent = true;
            globalVariable.currentOrder.setWebOrderTimeZone(defineVariable.restaurant.vWebOrderTimeZone);

            // Clears the optional fields and the table values and sets one guest, so nothing
            // carries over from an earlier order.
            globalVariable.currentOrder.setPickupOptional1("");
            globalVariable.currentOrder.setDeliveryOptional1("");
            globalVariable.currentOrder.setStayOptional1("");
            globalVariable.currentOrder.vTables = "";
            globalVariable.currentOrder.vTableGroup = "";

            globalVariable.currentOrder.vGuestNo = 1;
        }

        private void displayStoreInfo()
        {
        }

        /// <summary>
        /// Runs the action only for a logged-in user: 0 opens the user's ID page modally, 1 opens
        /// the scanner, and any other value does nothing. Without a login it does nothing, which is
        /// what happens when the login page closes without a login.
        /// </summary>
        private async Task takeAction(int initAction)
        {
            if (globalVariable.globleLoginUserInfo.vLoginID != "")
            {
                switch (initAction)
                {
                    case 0:                 //  show "My QR Code ID"
                        if (globalVariable.globleLoginUserInfo.vLoginID != "")
                        {
                            await Navigation.PushModalAsync(new PageMyID());
                        }

                        break;
                    case 1:                 //  show "Scan QR Code"
                        if (globalVariable.globleLoginUserInfo.vLoginID != "")
                        {
                            await scanQRCode();
                        }
                        
                        break;
                }
            }
        }

        /// <summary>
        /// Refreshes the store record first when a new settings fetch has been requested. It then
        /// runs the action at once for a logged-in user, or after the login page closes. Because
        /// takeAction re-checks the login, cancelling the login does nothing.
        /// </summary>
        private async Task checkLoginInfoAndTakeAction(int initAction)
        {
            if (globalVariable.globleisRequestGetStoreSetting)
            {

                storeInfo tempStoreInfo = await globalVariable.posWcf.getOnlineStoreInfo(globalVariable.currentStoreID);
                if (tempStoreInfo.vXmlSetting != "")
                {
                    defineVariable.restaurant = tempStoreInfo;
                }
            }

            if (globalVariable.globleLoginUserInfo.vLoginID != "")
            {
                await takeAction(initAction);
            }
            else
            {
                Page tempPageLogin = new PageLoginIn();

                tempPageLogin.Disappearing += async (sender2, e2) =>
                {
                    await takeAction(initAction);
                };

                await Navigation.PushModalAsync(tempPageLogin);

            }

        }

        /// <summary>
        /// Opens the ZXing scanner modally, with a Cancel button below the camera view. The first
        /// decoded code closes the scanner. If the code contains ?data=, it is sent to the server
        /// to add reward points for the logged-in user.
        /// </summary>
        public async Task scanQRCode()
        {
            //Create our Layout
            var layout = new StackLayout { HorizontalOptions = LayoutOptions.FillAndExpand, VerticalOptions = LayoutOptions.EndAndExpand };
            //Create our Scanner page passing default options as well as our layout
            var scan = new ZXing.Net.Mobile.Forms.ZXingScannerPage(null, layout);

            //Abort our Scanner page
            Button abort = new Button { Text = "Cancel" };
            abort.Clicked += (s, e) =>
            {
                abort.IsEnabled = false;                                // 避免無限重復點取消

                // Stopping the scan and popping the modal are posted to the main thread, where
                // page navigation runs.
                Device.BeginInvokeOnMainThread(async () =>
                {
                    scan.IsScanning = false;

                    await Navigation.PopModalAsync();
                });

            };

            layout.Children.Add(abort);

            NavigationPage.SetHasBackButton(scan, true);
            await Navigation.PushModalAsync(scan);

            //after done scanning...
            bool tempIsScanHandled = false;
            // The handler is attached after the push. Handling is posted to the main thread
            // because it pops a page and shows an alert.
            scan.OnScanResult += (result) =>
                Device.BeginInvokeOnMainThread(async () =>
                {
                    // The scanner can report codes again before it stops. The flag makes only the
                    // first report pop the page and call the server.
                    if (tempIsScanHandled)
                    {
                        return;
                    }
                    tempIsScanHandled = true;
                    scan.IsScanning = false;

                    await Navigation.PopModalAsync();

                    string tempText = result.Text;
                    // Text without ?data= gets the invalid message without a server call.
                    // Exceptions from the server call are caught, and no alert is shown for them.
                    if (tempText != "")
                    {
                        string tempResult = "";

                        try
                        {
                            if (tempText.Contains("?data="))
                            {
                                tempResult = await globalVariable.posWcf.addRewardPointByScanQRCode(globalVariable.globleLoginUserInfo.vLoginID, tempText);
                            }
                            else
                            {
                                tempResult = "Invalid QR Code";
                            }

                            await DisplayAlert("Result", tempResult, "Ok");
                        }
                        catch (Exception e2)
                        {
                            
                        }
                    }
                });
                
        }

        /// <summary>
        /// Checks the current order's send time with the store's web-order time rules. On failure
        /// it shows the message the check filled in and returns false.
        /// </summary>
        private async Task<bool> isValidGoToNextPage()
        {
            bool tempIsValid = false;
            returnData tempReturnData = new returnData();

            if (!await globalVariable.isValidWebOrderSelectTime(defineVariable.restaurant, globalVariable.currentOrder.vAutoSendTime, tempReturnData))
            {
                tempIsValid = false;
                await DisplayAlert("Invalided", tempReturnData.vMsg, "Ok");
            }
            else
            {
                tempIsValid = true;
            }

            return tempIsValid;
        }

        /// <summary>
        /// Shows the tapped image full screen by passing its source as the new page's
        /// BindingContext. The push is not awaited.
        /// </summary>
        private void carouselImageTapped(object sender, EventArgs e)
        {
            Page tempPage = new PageFullImage();
            tempPage.BindingContext = (sender as Image).Source;
            this.Navigation.PushModalAsync(tempPage);
        }
    }
}

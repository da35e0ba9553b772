/*
 * Shows one menu dish in a modal page where the customer picks a size, a quantity and option
 * choices, sees a running price, and adds the dish to the shared order. OnAppearing takes the dish
 * from the bound item list and calls showFormAsync. That fills the header and size tiles, builds
 * one choice control per option group in loadAllOption, and resets the quantity to 1. Every size,
 * quantity or option change ends in displayTotal, which pushes size and quantity into each option
 * and reprices through getTotalPrice. addToCart validates the selections, builds the order dish,
 * discounts, memo and options, and may roll the dish back if an item minimum amount is not met.
 */
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Linq;
using System.Threading;
using System.Threading.Tasks;
using Xamarin.Forms;
using Xamarin.Forms.Xaml;
using ZXing.Net.Mobile.Forms;
using velmeTia;

namespace solvaRa.Views
{
    [XamlCompilation(XamlCompilationOptions.Compile)]
    public partial class PageItemDetail3 : ContentPage
    {
        /// <summary>
        /// Item list that OnAppearing takes from BindingContext; the dish shown is the entry at
        /// globalVariable.currentDisplayDishIndex.
        /// </summary>
        public ObservableCollection<itemDisplay> listCurrentMenuDishItemDisplay = new ObservableCollection<itemDisplay>();
        /// <summary>
        /// Index of the displayed entry, copied from globalVariable.currentDisplayDishIndex in
        /// OnAppearing.
        /// </summary>
        int localCurrentIndex = -1;
        /// <summary>
        /// Display item of the dish being shown; displayDish reads its large image URL and food
        /// type description from it.
        /// </summary>
        itemDisplay localItemDisplay = new itemDisplay();
        menuDish localMenuDish = new menuDish();
        order localOrder = new order();
        string localUserID = "";
        string msgDoNotHavePrivilege = "You do not have privilege";
        string msgEnterPrice = "Please Enter the Price";
        string msgOutOfStock = "Out of Stock";
        string msgTheSystemDoesNotAllow = "The System does not allow.";
        string msgAnySpecialInstruction = "Any Special Instructions?";
        string msgDescriptionExample = "Eg. No Salt. (Add food items like Shrimp via option above)";
        string msgPleaseSelectRequiredOption = "Please select required options:";
        string msgSelectAMinimumOfOneFrom = "Select a minimum of 1 from";
        string msgPleaseSelectASize = "Please select a size";
        /// <summary>
        /// Set to true by addToCart only after the dish and its options have been added to the
        /// order and the page is closing.
        /// </summary>
        bool localIsAddNewDish = false;
        /// <summary>
        /// Passed as-is to setDishDiscountForBuyNGetNOffDisc when a percentage group discount is
        /// applied.
        /// </summary>
        bool localIsReturnMode = false;
        /// <summary>
        /// Special instruction entry built in code, not in XAML; loadAllOption adds it to the
        /// option stack only when self-input requests are allowed, and addToCart turns its text
        /// into a memo sub dish.
        /// </summary>
        Entry txtDescription = new Entry();
        /// <summary>
        /// Order quantity as a whole number; setCurrentQty truncates it, and addToCart raises it to
        /// 1 if it is zero or less.
        /// </summary>
        double localCurrentQty = 1;
        /// <summary>
        /// One itemDisplay per option group, each wrapping a customComboChoice; validation, pricing
        /// and setSizeForAllOption all walk this list.
        /// </summary>
        List<itemDisplay> listButtonLayout = new List<itemDisplay>();
        /// <summary>
        /// Option controls created by loadAllOption; getAllMyUserControlComboToSelectItems calls
        /// getIntoSelectItem on each before selections are read.
        /// </summary>
        List<myUserControlComboChoice3> listMyUserControlCombo = new List<myUserControlComboChoice3>();
        double localTotalPrice = 0;
        /// <summary>
        /// Index of the chosen size into vDishPrice. It starts at 5 and is replaced by
        /// showFormAsync, setSelectSize and setDefaultDishSize. The constructor also uses the
        /// starting value as the size grid's column count.
        /// </summary>
        int localSize = 5;
        int localDefautlHeightForGBQuantity = 94;
        int localDefaultHeightForFlowLayout = 572;
        int localDefaultTopForFlowLayout = 104;
        /// <summary>
        /// Becomes true once a size tile is tapped or a default size is applied; isValidAddOrder
        /// refuses the add while tiles exist and this is still false.
        /// </summary>
        bool localIsSetSizeYet = false;
        /// <summary>
        /// Flat list of every selected option item (orderItemInfo objects). It is rebuilt by
        /// isValidAddOrder before an add and by getTotalPrice on each reprice.
        /// </summary>
        List<object> listAllSelectChoiceItem = new List<object>();
        public itemDisplay localGoBackImgButton = new itemDisplay();
        public itemDisplay localMinusImageButton = new itemDisplay();
        public itemDisplay localAddImageButton = new itemDisplay();
        public itemDisplay localOrderNowImgButton = new itemDisplay();
        /// <summary>
        /// Size tiles bound to flvSize; vIndex of each tile is the price index it stands for.
        /// </summary>
        public ObservableCollection<itemDisplay> localListSizeObservableCollection = new ObservableCollection<itemDisplay>();
        /// <summary>
        /// Tile colours; the constructor replaces both defaults with the app resources
        /// "selectionColor" and "unSelectionColor".
        /// </summary>
        public Color localSelectionColor = Color.Pink;
        public Color localUnSelectionColor = Color.LightGray;
        /// <summary>
        /// Set to true when any size brings in by-size auto request or accessory options. The shown
        /// code never sets it back to false, so after that every size change reloads the options.
        /// </summary>
        bool localIsUseAutoBySize = false;
        /// <summary>
        /// Read from the dish in showFormAsync; when true, size tiles are drawn text-only and
        /// shorter.
        /// </summary>
        bool localDoNotShowSizeIcon = false;
        /// <summary>
        /// Single-slot lock so only one reloadAllOption run rebuilds the option stack at a time.
        /// </summary>
        SemaphoreSlim localLoadOptionLock = new SemaphoreSlim(1, 1);
        /// <summary>
        /// Wires the XAML controls to their handlers and reads the selection colours from the app
        /// resources.
        /// </summary>
        public PageItemDetail3()
        {
            // Applied before InitializeComponent so the page settings are in place before the XAML
            // controls are created.
            globalVariable.setPageSetting(this);
            InitializeComponent();
            Xamarin.Forms.PlatformConfiguration.iOSSpecific.Page.SetUseSafeArea(On<Xamarin.Forms.PlatformConfiguration.iOS>(), true);
            localSelectionColor = (Color)Xamarin.Forms.Application.Current.Resources["selectionColor"];
            localUnSelectionColor = (Color)Xamarin.Forms.Application.Current.Resources["unSelectionColor"];
            txtQty.TextChanged += TxtQty_TextChanged;
            txtQty.Keyboard = Keyboard.Numeric;
            imgBtnGoBack.itemClick += ImgBtnGoBack_itemClick;
            imgBtnOrderNow.itemClick += ImgBtnOrderNow_itemClick;
            imgBtnAdd.itemClick += ImgBtnAdd_itemClick;
            imgBtnMinus.itemClick += ImgBtnMinus_itemClick;

            // FlowListView must be initialised before flvSize's items source and column count are
            // set below.
            DLToolkit.Forms.Controls.FlowListView.Init();
            flvSize.FlowItemsSource = localListSizeObservableCollection;
            flvSize.FlowItemTapped += FlvSize_FlowItemTapped;
            // Uses the starting localSize value as the column count; displayItemSize later sets
            // one column per visible size tile.
            flvSize.FlowColumnCount = localSize;
            // Caps the special instruction text at 45 characters, the text later saved as the memo
            // sub dish.
            txtDescription.MaxLength = 45;
            btnAddToOrder.Clicked += BtnAddToOrder_Clicked;

            // Tapping the dish image is handled by PageFullImage.imageTapped.
            TapGestureRecognizer tempImageTap = new TapGestureRecognizer();
            tempImageTap.Tapped += PageFullImage.imageTapped;
            imgDish.GestureRecognizers.Add(tempImageTap);


        }

        /// <summary>
        /// The bottom "Add To Order" button and the order-now image button both go through
        /// addToCart.
        /// </summary>
        private async void BtnAddToOrder_Clicked(object sender, EventArgs e)
        {
            await addToCart();
        }

        /// <summary>
        /// Disables the size grid while the tap is processed so a second tap cannot start a new
        /// selection halfway through.
        /// </summary>
        private void FlvSize_FlowItemTapped(object sender, ItemTappedEventArgs e)
        {
            flvSize.IsEnabled = false;
            itemDisplay temp = (itemDisplay)e.Item;
            setSelectSize(temp);
            flvSize.IsEnabled = true;
        }

        /// <summary>
        /// Highlights only the tapped tile, stores its vIndex as localSize, marks the size as
        /// chosen, reprices, and then checks whether this size needs the options rebuilt. Tiles are
        /// compared by reference, so only the exact tapped object is selected.
        /// </summary>
        void setSelectSize(itemDisplay initItemDisplay)
        {
            foreach (itemDisplay tempItemDisplay in localListSizeObservableCollection)
            {
                if (tempItemDisplay == initItemDisplay)
                {
                    tempItemDisplay.vBackgroundColorObject = localSelectionColor;
                    localSize = tempItemDisplay.vIndex;
                    localIsSetSizeYet = true;
                    displayTotal();
                }
                else
                {
                    tempItemDisplay.vBackgroundColorObject = localUnSelectionColor;
                }
            }
            // Runs after the loop so the option rebuild sees the newly stored localSize.
            displayAutoSubDishBySize();
        }//        void setSelectSize(itemDisplay initItemDisplay)

        /// <summary>
        /// Decides whether a size change must rebuild the options. It does so when the new size has
        /// by-size request or accessory options, or when an earlier size used them, so stale
        /// by-size groups get replaced.
        /// </summary>
        void displayAutoSubDishBySize()
        {
            bool localIsRequestAutoBySize = takeOrderFunction.isAutoSubDishBySize(localMenuDish.vXmlDish, localSize, (int)defineVariable.subDishType.request);
            bool localIsAccessoryAutoBySize = takeOrderFunction.isAutoSubDishBySize(localMenuDish.vXmlDish, localSize, (int)defineVariable.subDishType.accessory);
            if (localIsRequestAutoBySize || localIsAccessoryAutoBySize)
            {
                localIsUseAutoBySize = true;
                reloadAllOption();
            }
            else
            {
                if (localIsUseAutoBySize)
                {
                    reloadAllOption();
                }
            }
        }

        /// <summary>
        /// Fire-and-forget reload. The page is disabled for the whole reload, and the lock makes a
        /// second size tap wait until the first rebuild has finished clearing and filling the
        /// option stack. A load failure is shown as an alert instead of escaping the async void
        /// method. The page is re-enabled only after the lock is released.
        /// </summary>
        private async void reloadAllOption()
        {
            enableButton(false);
            await localLoadOptionLock.WaitAsync();
            try
            {
                await loadAllOption();
            }
            catch (Exception ex)
            {
                await DisplayAlert("Load Option Error", ex.Message, "Ok");
            }
            finally
            {
                localLoadOptionLock.Release();
            }
            enableButton(true);
        }

        /// <summary>
        /// Lowers the quantity by one but never below 1; at 1 it only reprices.
        /// </summary>
        void ImgBtnMinus_itemClick(object sender, EventArgs e)
        {
            double tempQty = posCommonApi.Val(txtQty.Text);
            if (tempQty > 1)
            {
                tempQty--;
                setCurrentQty(tempQty);
            }
            displayTotal();
        }

        /// <summary>
        /// Raises the quantity by one up to the restaurant's per-item limit. With a limit of 10 and
        /// a current quantity of 10, 11 is over the limit, so the quantity stays 10 and the alert
        /// is shown.
        /// </summary>
        void ImgBtnAdd_itemClick(object sender, EventArgs e)
        {
            double tempQty = posCommonApi.Val(txtQty.Text);
            if ((tempQty + 1) > defineVariable.restaurant.vSelfOrderOrderQuantityLimitPerItem)
            {
                setCurrentQty(defineVariable.restaurant.vSelfOrderOrderQuantityLimitPerItem);
                // The alert is not awaited, so the total below is refreshed while it is still on
                // screen.
                DisplayAlert("Limit Quanity", "The system does not allow order more than " + defineVariable.restaurant.vSelfOrderOrderQuantityLimitPerItem.ToString() + " quantity within the order.", "Ok");
            }
            else
            {
                tempQty++;
                setCurrentQty(tempQty);
            }
            displayTotal();
        }

        async void ImgBtnOrderNow_itemClick(object sender, EventArgs e)
        {
            await addToCart();
        }

        /// <summary>
        /// Adds the configured dish to the order. It refuses out-of-stock dishes, validates size
        /// and required options, builds the order dish with discounts, and attaches the instruction
        /// memo and all selected options. If the item has a minimum amount it does not meet,
        /// everything just added is taken back out. The page is re-enabled on every exit path.
        /// </summary>
        async Task addToCart()
        {
            if (localMenuDish.vIsOutOfStock)
            {
                await DisplayAlert("Out of stock", "The Item was out of stock", "Ok");
                enableButton(true);
            }
            else
            {
                enableButton(false);
                // isValidAddOrder also fills listAllSelectChoiceItem, which addAllOptionToOrder
                // reads below.
                if (!await isValidAddOrder())//v579
                {
                    enableButton(true);
                    return;
                }

                try
                {
                    orderDish newOrderDish = new orderDish();
                    if (localCurrentQty <= 0)
                    {
                        localCurrentQty = 1;
                    }
                    // Passes the page's own order by ref; the built dish is added to the order
                    // only if it came back with an ID.
                    newOrderDish = buildAddNewOrderDishForMenuDish(localMenuDish, ref localOrder, localCurrentQty, localSize, defineVariable.currentUser.vID);
                    if (newOrderDish.vOrderDishID != "")
                    {
                        localOrder.addDish(newOrderDish, "");
                        // Only a non-blank instruction becomes a memo. It is stored upper-cased,
                        // with the dish quantity and a price of 0.
                        if (!string.IsNullOrEmpty(txtDescription.Text.Trim()))
                        {
                            orderSubDish memoOrderSubDish = buildNewSubDishMemo(newOrderDish, txtDescription.Text.ToUpper(), localCurrentQty, 0, (int)defineVariable.subDishType.request, "");
                            memoOrderSubDish.vIsCurrentSelect = false;
                            newOrderDish.vIsDisplaySelect = false;
                            newOrderDish.addSubDish(memoOrderSubDish, "", false);
                        }

                        // Snapshot of the order's dishes taken after the main dish was added but
                        // before options. Option dishes can be added as separate order dishes, and
                        // this lets them be found later.
                        List<orderDish> tempDishBeforeOption = new List<orderDish>(localOrder.vDish);
                        addAllOptionToOrder(ref localOrder, ref newOrderDish, localMenuDish, (int)localCurrentQty, localSize, listAllSelectChoiceItem);

                        // add minimum required at menu item level
                        if (newOrderDish.getMiniRequireAmountForItem() > 0 && !newOrderDish.isValidForMiniRequireAmountForItem(newOrderDish.getMiniRequireAmountForItem()))
                        {
                            // The snapshot already holds the new dish, so it is removed on its
                            // own. The RemoveAll then drops every dish added while attaching
                            // options.
                            localOrder.vDish.Remove(newOrderDish);
                            localOrder.vDish.RemoveAll(x => !tempDishBeforeOption.Contains(x));
                            string tempMsg = "The item required minimum amount: " + string.Format("{0:C}", newOrderDish.getMiniRequireAmountForItem());
                            await DisplayAlert("Minimum Amount", tempMsg, "Ok");
                            enableButton(true);
                            return;
                        }
                        localIsAddNewDish = true;
                        // Closes only on success; a dish built without an ID leaves the page open
                        // with nothing added.
                        closeForm();
                    }
                    enableButton(true);
                    return;
                }
                catch (Exception ex)
                {
                    enableButton(true);
                    await DisplayAlert("Add To Cart Error", ex.Message, "Ok");
                }
            }
        }

        /// <summary>
        /// Closes the page without touching the order.
        /// </summary>
        void ImgBtnGoBack_itemClick(object sender, EventArgs e)
        {
            enableButton(false);
            closeForm();
            enableButton(true);
        }

        /// <summary>
        /// Runs for typed input and for setCurrentQty's own writes. It is skipped while the dish
        /// has no prices, which also keeps getTotalPrice from indexing an empty price list.
        /// </summary>
        void TxtQty_TextChanged(object sender, TextChangedEventArgs e)
        {
            if (localMenuDish.vDishPrice.Count > 0)
            {
                double tempQty = posCommonApi.Val(txtQty.Text);
                // A typed value above the per-item limit is replaced by the limit; otherwise the
                // value is truncated and written back.
                if (tempQty > defineVariable.restaurant.vSelfOrderOrderQuantityLimitPerItem)
                {
                    setCurrentQty(defineVariable.restaurant.vSelfOrderOrderQuantityLimitPerItem);
                    DisplayAlert("Limit Quanity", "The system does not allow order more than " + defineVariable.restaurant.vSelfOrderOrderQuantityLimitPerItem.ToString() + " quantity within the order.", "Ok");
                }
                else
                {
                    setCurrentQty(tempQty);
                }
                displayTotal();
            }
        }

        /// <summary>
        /// Truncates to a whole number before storing and showing it, so 2.7 becomes 2. Writing
        /// txtQty.Text raises TxtQty_TextChanged again with the truncated value.
        /// </summary>
        void setCurrentQty(double initQty)
        {
            txtQty.Text = ((int)initQty).ToString();
            localCurrentQty = (int)initQty;
        }

        private void CboSize_SelectedIndexChanged(object sender, EventArgs e)
        {
        }

        /// <summary>
        /// The page is shown modally, so closing means popping the modal stack; the pop is not
        /// awaited.
        /// </summary>
        void closeForm()
        {
            Navigation.PopModalAsync();
        }

        /// <summary>
        /// Rebuilds the option area from the dish's settings in a fixed order. That order is the
        /// size-with-request choice, auto requests, accessories, auto dishes, additional options,
        /// the special instruction entry, and then related dishes. Each group becomes a
        /// customComboChoice wrapped in an itemDisplay and shown by a myUserControlComboChoice3
        /// whose clicks reprice. Choice lists come from awaited posWcf calls, and by-size groups
        /// depend on the current localSize.
        /// </summary>
        async Task loadAllOption()
        {
            listButtonLayout.Clear();
            stackLayoutAllOption.Children.Clear();

            // build subject dish here (auto and choice)
            string localFt = localMenuDish.getPopUpSelectSizeWithRequestName();
            if (!string.IsNullOrEmpty(localFt))
            {
                menuFoodType tempMenuFoodType = takeOrderFunction.getMenuSubDishFoodTypeID(localFt);
                itemDisplay tempItemDisplay = new itemDisplay();
                tempItemDisplay.vSelectionColor = localSelectionColor;
                tempItemDisplay.vUnSelectionColor = localUnSelectionColor;
                customComboChoice tempCustomComboChoice = new customComboChoice();
                tempCustomComboChoice.vLocalOrder = localOrder;
                tempCustomComboChoice.vIsPopUpSelectSizeWithRequest = true;
                tempCustomComboChoice.vName[(int)defineVariable.Language.name1] = tempMenuFoodType.vFoodTypeName[(int)defineVariable.Language.name1];
                tempCustomComboChoice.vName[(int)defineVariable.Language.name2] = tempMenuFoodType.vFoodTypeName[(int)defineVariable.Language.name2];
                tempCustomComboChoice.vDescription = tempMenuFoodType.getDescription();
                tempCustomComboChoice.vMenuDish = localMenuDish;
                tempCustomComboChoice.vObj = tempMenuFoodType;
                tempCustomComboChoice.vComboList = await globalVariable.posWcf.getRequestItemByFoodTypeForWeb(localFt);
                // This group is always required and single-choice, so isValidAddOrder blocks the
                // add until one entry is picked.
                tempCustomComboChoice.vIsRequireSelection = true;
                tempCustomComboChoice.vIsMultiSelection = false;
                tempCustomComboChoice.vDishSize = localSize;

                tempItemDisplay.vObjItem = tempCustomComboChoice;
                myUserControlComboChoice3 tempMyUserControlComboChoice = new myUserControlComboChoice3();
                tempMyUserControlComboChoice.itemClick += TempMyUserCotrolCombo_itemClick;
                tempMyUserControlComboChoice.initialLayoutButton(tempItemDisplay);
                listButtonLayout.Add(tempItemDisplay);
                stackLayoutAllOption.Children.Add(tempMyUserControlComboChoice);
                listMyUserControlCombo.Add(tempMyUserControlComboChoice);
            }

            // auto sub dish
            bool localIsShowAutoSubDish = false;
            string tempFt = "";
            // This local hides the field of the same name; the field is set explicitly through
            // this. when a by-size request group is used.
            bool localIsUseAutoBySize = takeOrderFunction.isAutoSubDishBySize(localMenuDish.vXmlDish, localSize, (int)defineVariable.subDishType.request);//v519
            // The auto request group comes either from the by-size settings for localSize or from
            // the dish's fixed vRequestFT, with the by-size group taking priority.
            if (localMenuDish.vIsAutoRequest || localIsUseAutoBySize)//v519
            {
                localIsShowAutoSubDish = true;
                if (localIsUseAutoBySize)
                {
                    this.localIsUseAutoBySize = true;
                    tempFt = takeOrderFunction.getSubFtBySizeForMenuDish(localMenuDish.vXmlDish, localSize, (int)defineVariable.subDishType.request);
                }
                else
                {
                    tempFt = localMenuDish.vRequestFT;
                }
            }
            if (localIsShowAutoSubDish)
            {
                menuFoodType tempMenuFoodType = takeOrderFunction.getMenuSubDishFoodTypeID(tempFt);
                itemDisplay tempItemDisplay = new itemDisplay();
                tempItemDisplay.vSelectionColor = localSelectionColor;
                tempItemDisplay.vUnSelectionColor = localUnSelectionColor;
                customComboChoice tempCustomComboChoice = new customComboChoice();
                tempCustomComboChoice.vLocalOrder = localOrder;
                tempCustomComboChoice.vName[(int)defineVariable.Language.name1] = tempMenuFoodType.vFoodTypeName[(int)defineVariable.Language.name1];
                tempCustomComboChoice.vName[(int)defineVariable.Language.name2] = tempMenuFoodType.vFoodTypeName[(int)defineVariable.Language.name2];
                tempCustomComboChoice.vDescription = tempMenuFoodType.getDescription();
                tempCustomComboChoice.vMenuDish = localMenuDish;
                tempCustomComboChoice.vObj = tempMenuFoodType;
                tempCustomComboChoice.vComboList = await globalVariable.posWcf.getRequestItemByFoodTypeForWeb(tempFt);
                tempCustomComboChoice.vIsRequireSelection = true;
                tempCustomComboChoice.vIsMultiSelection = false;
                tempCustomComboChoice.vDishSize = localSize;

                tempItemDisplay.vObjItem = tempCustomComboChoice;
                myUserControlComboChoice3 tempMyUserControlComboChoice = new myUserControlComboChoice3();
                tempMyUserControlComboChoice.itemClick += TempMyUserCotrolCombo_itemClick;
                tempMyUserControlComboChoice.initialLayoutButton(tempItemDisplay);
                listButtonLayout.Add(tempItemDisplay);
                stackLayoutAllOption.Children.Add(tempMyUserControlComboChoice);
                listMyUserControlCombo.Add(tempMyUserControlComboChoice);
            }

            // Accessory
            bool localIsShowAutoAccessory = false;
            tempFt = "";
            // Accessories follow the same by-size-over-fixed choice, but tempFt may list several
            // food types.
            bool localIsUseAccessoryAutoBySize = takeOrderFunction.isAutoSubDishBySize(localMenuDish.vXmlDish, localSize, (int)defineVariable.subDishType.accessory);//v519
            if (localMenuDish.vIsAutoAccessory || localIsUseAccessoryAutoBySize)//v519
            {
                localIsShowAutoAccessory = true;
                if (localIsUseAccessoryAutoBySize)//v519
                {
                    this.localIsUseAutoBySize = true;
                    tempFt = takeOrderFunction.getSubFtBySizeForMenuDish(localMenuDish.vXmlDish, localSize, (int)defineVariable.subDishType.accessory);
                }
                else
                {
                    tempFt = localMenuDish.vAccessoryFT;
                }
            }
            if (localIsShowAutoAccessory)
            {
                // A comma-separated list gives one required single-choice control per food type,
                // for example "A,B" gives two controls.
                String[] originalFt = tempFt.Split(",".ToCharArray());
                foreach (String localFtString in originalFt)
                {
                    menuFoodType tempMenuFoodType = takeOrderFunction.getMenuSubDishFoodTypeID(localFtString);
                    itemDisplay tempItemDisplay = new itemDisplay();
                    tempItemDisplay.vSelectionColor = localSelectionColor;
                    tempItemDisplay.vUnSelectionColor = localUnSelectionColor;
                    customComboChoice tempCustomComboChoice = new customComboChoice();
                    tempCustomComboChoice.vLocalOrder = localOrder;
                    tempCustomComboChoice.vName[(int)defineVariable.Language.name1] = tempMenuFoodType.vFoodTypeName[(int)defineVariable.Language.name1];
                    tempCustomComboChoice.vName[(int)defineVariable.Language.name2] = tempMenuFoodType.vFoodTypeName[(int)defineVariable.Language.name2];
                    tempCustomComboChoice.vDescription = tempMenuFoodType.getDescription();
                    tempCustomComboChoice.vMenuDish = localMenuDish;
                    tempCustomComboChoice.vObj = tempMenuFoodType;
                    tempCustomComboChoice.vComboList = await globalVariable.posWcf.getAccessoryItemByFoodTypeForWeb(localFtString);
                    tempCustomComboChoice.vIsRequireSelection = true;
                    tempCustomComboChoice.vIsMultiSelection = false;
                    tempCustomComboChoice.vDishSize = localSize;

                    tempItemDisplay.vObjItem = tempCustomComboChoice;
                    myUserControlComboChoice3 tempMyUserControlComboChoice = new myUserControlComboChoice3();
                    tempMyUserControlComboChoice.itemClick += TempMyUserCotrolCombo_itemClick;
                    tempMyUserControlComboChoice.initialLayoutButton(tempItemDisplay);
                    listButtonLayout.Add(tempItemDisplay);
                    stackLayoutAllOption.Children.Add(tempMyUserControlComboChoice);
                    listMyUserControlCombo.Add(tempMyUserControlComboChoice);
                }//foreach(String localFtString in originalFt)
            }
            // auto dish
            if (localMenuDish.vIsAutoDish)//v14
            {
                String[] originalFt = localMenuDish.vAutoDishFtID.Split(",".ToCharArray());
                foreach (String fdishFtID in originalFt)
                {
                    menuFoodType tempMenuFoodType = takeOrderFunction.getMenuDishFoodTypeByID(fdishFtID);
                    itemDisplay tempItemDisplay = new itemDisplay();
                    tempItemDisplay.vSelectionColor = localSelectionColor;
                    tempItemDisplay.vUnSelectionColor = localUnSelectionColor;
                    customComboChoice tempCustomComboChoice = new customComboChoice();
                    tempCustomComboChoice.vLocalOrder = localOrder;
                    tempCustomComboChoice.vName[(int)defineVariable.Language.name1] = tempMenuFoodType.vFoodTypeName[(int)defineVariable.Language.name1];
                    tempCustomComboChoice.vName[(int)defineVariable.Language.name2] = tempMenuFoodType.vFoodTypeName[(int)defineVariable.Language.name2];
                    tempCustomComboChoice.vDescription = tempMenuFoodType.getDescription();
                    tempCustomComboChoice.vMenuDish = localMenuDish;
                    tempCustomComboChoice.vObj = tempMenuFoodType;
                    tempCustomComboChoice.vComboList = await globalVariable.posWcf.getMenuDishItemByFoodTypeForWeb(fdishFtID, true);
                    tempCustomComboChoice.vIsRequireSelection = true;
                    tempCustomComboChoice.vIsMultiSelection = false;
                    tempCustomComboChoice.vDishSize = localSize;

                    tempItemDisplay.vObjItem = tempCustomComboChoice;
                    myUserControlComboChoice3 tempMyUserControlComboChoice = new myUserControlComboChoice3();
                    tempMyUserControlComboChoice.itemClick += TempMyUserCotrolCombo_itemClick;
                    tempMyUserControlComboChoice.initialLayoutButton(tempItemDisplay);
                    listButtonLayout.Add(tempItemDisplay);
                    stackLayoutAllOption.Children.Add(tempMyUserControlComboChoice);
                    listMyUserControlCombo.Add(tempMyUserControlComboChoice);

                }
            }//if(localMenuDish.vIsAutoDish)


            // Additional options take their required flag, multi-selection, quantity limit and
            // multi-quantity rule from the dish's configuration instead of the fixed values used
            // above.
            List<returnData> listAdditionalOption = takeOrderFunction.getListAddtionOptional(localMenuDish.getAdditionalOptions());
            foreach (var tempReturnData in listAdditionalOption)
            {
                menuFoodType tempMenuFoodType = takeOrderFunction.getMenuSubDishFoodTypeID(tempReturnData.vFoodTypeId);
                itemDisplay tempItemDisplay = new itemDisplay();
                tempItemDisplay.vSelectionColor = localSelectionColor;
                tempItemDisplay.vUnSelectionColor = localUnSelectionColor;
                customComboChoice tempCustomComboChoice = new customComboChoice();
                tempCustomComboChoice.vLocalOrder = localOrder;
                tempCustomComboChoice.vName[(int)defineVariable.Language.name1] = tempMenuFoodType.vFoodTypeName[(int)defineVariable.Language.name1];
                tempCustomComboChoice.vName[(int)defineVariable.Language.name2] = tempMenuFoodType.vFoodTypeName[(int)defineVariable.Language.name2];
                tempCustomComboChoice.vDescription = tempReturnData.vDescription;
                tempCustomComboChoice.vMenuDish = localMenuDish;//v27
                tempCustomComboChoice.vObj = tempMenuFoodType;
                tempCustomComboChoice.vComboList = await globalVariable.posWcf.getRequestItemByFoodTypeForWeb(tempReturnData.vFoodTypeId);
                tempCustomComboChoice.vIsRequireSelection = tempReturnData.vIsRequireSelection;
                tempCustomComboChoice.vDishSize = localSize;
                tempCustomComboChoice.vLimitedQty = tempReturnData.vLimitedQty;
                tempCustomComboChoice.vIsMultiSelection = tempReturnData.vIsMultiSelection;
                tempCustomComboChoice.vDoNotAllowMultiQuantitySelection = tempReturnData.vDoNotAllowMultiQuantitySelection;
                tempItemDisplay.vObjItem = tempCustomComboChoice;
                myUserControlComboChoice3 tempMyUserControlComboChoice = new myUserControlComboChoice3();
                tempMyUserControlComboChoice.itemClick += TempMyUserCotrolCombo_itemClick;
                tempMyUserControlComboChoice.initialLayoutButton(tempItemDisplay);
                listButtonLayout.Add(tempItemDisplay);
                stackLayoutAllOption.Children.Add(tempMyUserControlComboChoice);
                listMyUserControlCombo.Add(tempMyUserControlComboChoice);

            }//foreach(var tempReturnData in listAdditionalOption)
            // Cleared on every rebuild, so a reload triggered by a size change discards any
            // instruction already typed.
            txtDescription.Text = "";
            // The instruction prompt, example text and entry are added only when the restaurant
            // allows self-input requests. When they are not added, the entry stays empty and
            // addToCart creates no memo.
            if (!defineVariable.restaurant.vSelfOrderDoNotAllowSelfInputRequest)
            {
                Label lblAnyOtherSpecialInstruction = new Label();
                lblAnyOtherSpecialInstruction.Text = msgAnySpecialInstruction;
                stackLayoutAllOption.Children.Add(lblAnyOtherSpecialInstruction);

                Label lblExample = new Label();
                // Quick service shops get an empty example label.
                if (globalVariable.currentShopType == (int)defineVariable.typeInputDish.quickServiceMode)
                {
                    lblExample.Text = "";
                }
                else
                {
                    lblExample.Text = msgDescriptionExample;
                }
                // The example text reuses the price label's colour.
                lblExample.TextColor = lblPrice.TextColor;
                stackLayoutAllOption.Children.Add(lblExample);

                txtDescription.Text = "";
                txtDescription.Placeholder = "Enter Special Instructions Here";
                stackLayoutAllOption.Children.Add(txtDescription);
            }
            /*End add any other special instruction*/

            /*Begin Related Dish*/
            List<returnData> listAdditionalRelatedDish = takeOrderFunction.getListAddtionRelatedDish(localMenuDish.getAdditionalRelatedDishFt());
            foreach (var tempReturnData in listAdditionalRelatedDish)
            {
                menuFoodType tempMenuFoodType = takeOrderFunction.getMenuDishFoodTypeByID(tempReturnData.vFoodTypeId);
                itemDisplay tempItemDisplay = new itemDisplay();
                tempItemDisplay.vSelectionColor = localSelectionColor;
                tempItemDisplay.vUnSelectionColor = localUnSelectionColor;
                customComboChoice tempCustomComboChoice = new customComboChoice();
                tempCustomComboChoice.vLocalOrder = localOrder;
                tempCustomComboChoice.vName[(int)defineVariable.Language.name1] = tempMenuFoodType.vFoodTypeName[(int)defineVariable.Language.name1];
                tempCustomComboChoice.vName[(int)defineVariable.Language.name2] = tempMenuFoodType.vFoodTypeName[(int)defineVariable.Language.name2];

                tempCustomComboChoice.vDescription = tempReturnData.vDescription;
                tempCustomComboChoice.vMenuDish = localMenuDish;
                tempCustomComboChoice.vObj = tempMenuFoodType;
                tempCustomComboChoice.vIsMultiSelection = tempReturnData.vIsMultiSelection;
                tempCustomComboChoice.vComboList = await globalVariable.posWcf.getMenuDishItemByFoodTypeForWeb(tempReturnData.vFoodTypeId, true);
                tempCustomComboChoice.vIsRequireSelection = tempReturnData.vIsRequireSelection;
                tempCustomComboChoice.vDishSize = localSize;
                tempCustomComboChoice.vLimitedQty = tempReturnData.vLimitedQty;
                tempCustomComboChoice.vDoNotAllowMultiQuantitySelection = tempReturnData.vDoNotAllowMultiQuantitySelection;
                tempItemDisplay.vObjItem = tempCustomComboChoice;
                myUserControlComboChoice3 tempMyUserControlComboChoice = new myUserControlComboChoice3();
                tempMyUserControlComboChoice.itemClick += TempMyUserCotrolCombo_itemClick;
                tempMyUserControlComboChoice.initialLayoutButton(tempItemDisplay);
                listButtonLayout.Add(tempItemDisplay);
                stackLayoutAllOption.Children.Add(tempMyUserControlComboChoice);
                listMyUserControlCombo.Add(tempMyUserControlComboChoice);
            }
        }

        /// <summary>
        /// Any option click reprices the dish.
        /// </summary>
        private void TempMyUserCotrolCombo_itemClick(object sender, EventArgs e)
        {
            displayTotal();
        }

        /// <summary>
        /// Prepares the page for one dish and order. It resets the size-chosen flag and sets
        /// localSize, whose default 5 applies when no size is given. The language strings are set
        /// before loadAllOption, which uses them for the instruction prompt. displayDish runs
        /// before loadAllOption because it may apply the dish's default size, and the by-size
        /// option groups are built from that size. The return value is the add flag as it stands
        /// once loading ends.
        /// </summary>
        public async Task<bool> showFormAsync(order initOrder, menuDish initMenuDish, int initDishSize = 5)
        {
            localOrder = initOrder;
            localIsSetSizeYet = false;
            localSize = initDishSize;
            localMenuDish = initMenuDish;
            localDoNotShowSizeIcon = localMenuDish.getDoNotShowSizeIcon();
            changeLangForForm(globalVariable.maskLang);
            localIsAddNewDish = false;

            displayDish();
            await loadAllOption();
            setCurrentQty(1);
            displayTotal();

            return localIsAddNewDish;
        }

        /// <summary>
        /// Fills the header with the name, price, description, food type text, image and spicy
        /// icon, builds the size tiles, and applies the default size when the dish uses a default
        /// price.
        /// </summary>
        void displayDish()
        {
            if (defineVariable.restaurant.vIsUseDualName)
            {
                // With dual names enabled, the name is built from the dish's whole name array, not
                // just the current language entry.
                lblDishName.Text = globalVariable.getItemNameForDualName(localMenuDish.vDishName, localMenuDish.vDishName[globalVariable.maskLang]);
            }
            else
            {
                lblDishName.Text = localMenuDish.vDishName[globalVariable.maskLang];
            }

            lblPrice.Text = takeOrderFunction.getDishPriceForClient(localMenuDish, localOrder.vOrderType, (defineVariable.Language)globalVariable.maskLang);
            lblDescription.Text = localMenuDish.vIntroduction;
            if (localMenuDish.vIntroduction == "")
            {
                lblDescription.IsVisible = false;
            }
            else
            {
                lblDescription.IsVisible = true;
            }
            // The food type description is only ever made visible here; it is not hidden again
            // when the food type is null.
            if (localItemDisplay.vDishMenuFoodType != null)
            {
                lblFoodTypeDescription.Text = localItemDisplay.vDishMenuFoodType.getDescription();
                lblFoodTypeDescription.IsVisible = true;
            }
            // Open-price dishes show no price in the header.
            if (localMenuDish.vIsOpenPrice)
            {
                lblPrice.Text = "";
            }
            if (localItemDisplay.vUrlLargeImage != "")
            {
                imgDish.Source = localItemDisplay.vUrlLargeImage;
                imgDish.IsVisible = true;
            }
            else
            {
                imgDish.Source = localItemDisplay.vUrlLargeImage;
                imgDish.IsVisible = false;
            }
            imgIsSpicy.IsVisible = localMenuDish.vIsSpicy;
            displayItemSize();

            // Selecting the default size here marks the size as chosen, so the customer does not
            // have to tap a tile.
            if (localMenuDish.vIsUseDefaultPrice)
            {
                setDefaultDishSize(localMenuDish.vDefaultSize);
            }
        }

        /// <summary>
        /// Shows the busy indicator while loading and sets up the system buttons. It loads the dish
        /// only when BindingContext holds the item list. BindingContext is then set to false, so
        /// any later appearance skips the reload and keeps the current selections unless a new list
        /// is assigned.
        /// </summary>
        protected override async void OnAppearing()
        {
            base.OnAppearing();
            enableButton(true);
            loadingProgressing.IsRunning = true;
            loadingProgressing.IsVisible = true;

            initialSystemControl();
            if (this.BindingContext is ObservableCollection<itemDisplay>)
            {
                listCurrentMenuDishItemDisplay = (ObservableCollection<itemDisplay>)this.BindingContext;
                localCurrentIndex = globalVariable.currentDisplayDishIndex;
                // The selected entry's vObjItem must be a menuDish, and the page adds to
                // globalVariable.currentOrder.
                localItemDisplay = listCurrentMenuDishItemDisplay[globalVariable.currentDisplayDishIndex];
                await showFormAsync(globalVariable.currentOrder, (menuDish)localItemDisplay.vObjItem);
            }
            this.BindingContext = false;
            displayTotal();
            loadingProgressing.IsRunning = false;
            loadingProgressing.IsVisible = false;
        }

        /// <summary>
        /// Sets the text, image and show-text flag of the four image buttons from the restaurant
        /// settings.
        /// </summary>
        void initialSystemControl()
        {
            try
            {
                localGoBackImgButton.vText = "Go Back";
                localGoBackImgButton.vIsShowText = defineVariable.restaurant.vClientMobileSystemButtonIsShowText;
                localGoBackImgButton.vUrlImage = "goBack.png";
                imgBtnGoBack.setData(localGoBackImgButton);

                localMinusImageButton.vText = "Subtract";
                localMinusImageButton.vIsShowText = defineVariable.restaurant.vClientMobileSystemButtonIsShowText;
                localMinusImageButton.vUrlImage = "minusQty.png";
                imgBtnMinus.setData(localMinusImageButton);
                localAddImageButton.vText = "Add";
                localAddImageButton.vIsShowText = defineVariable.restaurant.vClientMobileSystemButtonIsShowText;
                localAddImageButton.vUrlImage = "plusQty.png";
                imgBtnAdd.setData(localAddImageButton);


                localOrderNowImgButton.vText = "Add To Cart";
                localOrderNowImgButton.vIsShowText = defineVariable.restaurant.vClientMobileSystemButtonIsShowText;
                localOrderNowImgButton.vUrlImage = "orderNow.png";
                imgBtnOrderNow.setData(localOrderNowImgButton);
            }
            catch (Exception ex)
            {

            }
        }// void initialSystemControl()

        /// <summary>
        /// Switches the prompts and size title between the two name languages; any other mask value
        /// leaves the current strings in place.
        /// </summary>
        void changeLangForForm(int initLangMask)
        {
            if (initLangMask == (int)defineVariable.Language.name1)
            {
                msgAnySpecialInstruction = "Any Special Instructions?";
                msgDescriptionExample = "Eg. No Salt. (Add food items like Shrimp via option above)";
                lblNameSize.Text = "Size";
                msgPleaseSelectRequiredOption = "Please select required options:";
                msgSelectAMinimumOfOneFrom = "Select a minimum of 1 from";
                msgPleaseSelectASize = "Please select a size";
            }
            else if (initLangMask == (int)defineVariable.Language.name2)
            {
                msgAnySpecialInstruction = "有特别指示吗?";
                msgDescriptionExample = "比如不要盐.(添加食物通过在上面的选项里,比如虾.)";
                lblNameSize.Text = "大小";
                msgPleaseSelectRequiredOption = "请选择所需的选项:";
                msgSelectAMinimumOfOneFrom = "从中选择最少1个";
                msgPleaseSelectASize = "请选择大小";
            }
        }

        /// <summary>
        /// Builds one tile for every size whose price is above 0. Tiles are built only when the
        /// dish has an item ID, is not in the size-with-request mode, and takeOrderFunction says
        /// the size list should pop for this order type. Each tile's vIndex is the price index, so
        /// a dish priced only at indexes 1 and 3 gets two tiles with vIndex 1 and 3. The size
        /// section stays visible only if at least one tile was built.
        /// </summary>
        void displayItemSize()
        {
            localListSizeObservableCollection.Clear();
            menuDish tempMenuDish = localMenuDish;
            if (tempMenuDish.vItemID != "" && tempMenuDish.getPopUpSelectSizeWithRequestName() == "" && takeOrderFunction.isPopSelectItemListSize(tempMenuDish, localOrder.vOrderType))
            {
                try
                {
                    // This local hides the localItemDisplay field, so the field for the shown dish
                    // is not changed here.
                    itemDisplay localItemDisplay = new itemDisplay();
                    double localImageHeight = 70;
                    // Text-only tiles are 70 high. Tiles with icons are 140 high with a 98-high
                    // icon (70 percent of 140), and the grid is requested 4 taller than a tile.
                    if (localDoNotShowSizeIcon)
                    {
                        localImageHeight = 70;
                    }
                    else
                    {
                        localImageHeight = 140;
                    }
                    for (int i = 0; i < tempMenuDish.vDishPrice.Count; i++)
                    {
                        if (tempMenuDish.vDishPrice[i] > 0)
                        {
                            localItemDisplay = new itemDisplay(null, "");
                            localItemDisplay.vID = "Delivery";
                            localItemDisplay.vText = takeOrderFunction.getDishSizeName(i, globalVariable.maskLang) + "  " + string.Format("{0:C}", tempMenuDish.vDishPrice[i]);

                            localItemDisplay.vItemHeight = localImageHeight;
                            if (localDoNotShowSizeIcon)
                            {
                                localItemDisplay.vImage = "";
                                localItemDisplay.vImageHeight = 0;
                            }
                            else
                            {
                                localItemDisplay.vImage = "size" + i.ToString() + ".png";
                                localItemDisplay.vImageHeight = localImageHeight * 70 / 100;
                            }
                            localItemDisplay.vIndex = i;
                            localItemDisplay.vBackgroundColorObject = localUnSelectionColor;
                            localItemDisplay.vObjItem = i;
                            localListSizeObservableCollection.Add(localItemDisplay);
                        }
                    }
                    flvSize.HeightRequest = localImageHeight + 4;//v705
                    // One column per tile puts all sizes in a single row.
                    flvSize.FlowColumnCount = localListSizeObservableCollection.Count;
                }
                catch (Exception ex)
                {

                }
                setDishSizeLayout(true);
            }
            // The final visibility is decided by the tile count, which overrides the call made
            // inside the branch above.
            if (localListSizeObservableCollection.Count == 0)
            {
                setDishSizeLayout(false);
            }
            else
            {
                setDishSizeLayout(true);
            }

        }//void displayItemSize()

        /// <summary>
        /// Pushes the current size and quantity into every option group's customComboChoice;
        /// displayTotal calls it before repricing.
        /// </summary>
        void setSizeForAllOption(int initSize, double initQty)
        {
            foreach (var tempComboCustom in listButtonLayout)
            {
                customComboChoice tempCustomComboChoice = (customComboChoice)tempComboCustom.vObjItem;
                tempCustomComboChoice.vDishSize = initSize;
                tempCustomComboChoice.vQty = initQty;
            }
        }

        /// <summary>
        /// Enables or disables the whole page, which blocks every button and control at once while
        /// work is in progress.
        /// </summary>
        void enableButton(bool initIsEnable)
        {
            this.IsEnabled = initIsEnable;
        }

        /// <summary>
        /// Shows or hides the size title, subtitle and tile grid together.
        /// </summary>
        void setDishSizeLayout(bool initIsContainSize)
        {
            if (!initIsContainSize)//v50
            {
                lblNameSize.IsVisible = false;
                flvSize.IsVisible = false;
                lblNameSizeSubTitle.IsVisible = false;
            }
            else
            {
                lblNameSize.IsVisible = true;
                flvSize.IsVisible = true;
                lblNameSizeSubTitle.IsVisible = true;
            }

        }//void setDishSizeLayout(bool initIsContainSize)

        /// <summary>
        /// Checks the add and collects the selections in one pass. It fails if size tiles exist and
        /// none has been chosen, or if any required group has no selection, and names that group in
        /// the alert. On success listAllSelectChoiceItem holds every selected item from every
        /// group, which addToCart passes to addAllOptionToOrder. On a failed required group the
        /// list is emptied first.
        /// </summary>
        async Task<bool> isValidAddOrder()
        {
            bool tempIsValid = false;
            listAllSelectChoiceItem = new List<object>();
            getAllMyUserControlComboToSelectItems();
            try
            {
                if (localListSizeObservableCollection.Count > 0)
                {
                    if (!localIsSetSizeYet)
                    {
                        await DisplayAlert(msgPleaseSelectASize, "", "Ok");
                        return false;

                    }
                }
                foreach (itemDisplay tempButton in listButtonLayout)
                {
                    customComboChoice tempCustomComboChoice = (customComboChoice)tempButton.vObjItem;
                    if (tempCustomComboChoice.vIsRequireSelection)
                    {
                        if (tempCustomComboChoice.vSelectListItem.Count == 0)
                        {
                            listAllSelectChoiceItem = new List<object>();
                            tempIsValid = false;
                            await DisplayAlert("", msgPleaseSelectRequiredOption + Environment.NewLine + msgSelectAMinimumOfOneFrom + " " + tempCustomComboChoice.vName[globalVariable.maskLang], "Ok");
                            return false;
                        }
                    }
                    foreach (var tempCustomObj in tempCustomComboChoice.vSelectListItem)
                    {
                        listAllSelectChoiceItem.Add(tempCustomObj);
                    }
                }
                tempIsValid = true;
            }
            catch (Exception ex)
            {
                tempIsValid = false;
                await DisplayAlert("Is Valid Error", ex.ToString(), "Ok");
            }
            return tempIsValid;
        }//bool isValidAddOrder()

        /// <summary>
        /// Runs getIntoSelectItem on every control made by loadAllOption; both isValidAddOrder and
        /// getTotalPrice do this before reading vSelectListItem.
        /// </summary>
        void getAllMyUserControlComboToSelectItems()
        {
            foreach (myUserControlComboChoice3 tempButton in listMyUserControlCombo)
            {
                tempButton.getIntoSelectItem();
            }
        }

        /// <summary>
        /// Writes the selected options into the order. It walks the list from the end, and each
        /// item is an orderItemInfo. A sub dish item becomes a sub dish on the main dish or a
        /// request merged into it. A menu dish item becomes its own order dish linked to the main
        /// dish. Quantities multiply, so an option quantity of 2 on a dish quantity of 3 adds 6. It
        /// returns false when the main dish has no ID or any step throws, and true otherwise.
        /// </summary>
        bool addAllOptionToOrder(ref order initOrder, ref orderDish initOrderDish, menuDish initMenuDish, int initQty, int initSize, List<object> initListAllItemOption)
        {
            double qty = initQty;
            double tempPrice = 0;
            int tempSize = initSize;
            orderSubDish tempOrderSubDish = new orderSubDish();
            menuSubDish tempMenuSubDish = new menuSubDish();
            menuDish tempFDish = new menuDish();
            int tempItemPriceValue = -1;
            orderDish localOrderDish = new orderDish();
            List<object> listItemOption = initListAllItemOption;
            orderItemInfo tempOrderItemInfo = null;

            try
            {
                if (initOrderDish.vOrderDishID == "")
                {
                    // error happen when add order subdish to order
                    return false;
                }
                for (int i = listItemOption.Count - 1; i >= 0; i--)
                {
                    tempOrderItemInfo = (orderItemInfo)listItemOption[i];
                    if (tempOrderItemInfo.vItemObj is menuSubDish)
                    {
                        tempMenuSubDish = (menuSubDish)tempOrderItemInfo.vItemObj;
                        if (tempMenuSubDish.vItemID != "")
                        {
                            if (tempMenuSubDish.vType == (int)defineVariable.subDishType.request)//v52
                            {
                                // In the size-with-request mode the request fixes the size, taken
                                // from its own default size or medium when it has none. Because
                                // tempSize is not reset, that size also applies to items handled
                                // after it in the loop.
                                if (!string.IsNullOrEmpty(initMenuDish.getPopUpSelectSizeWithRequestName().Trim()))//v541
                                {
                                    if (tempMenuSubDish.vDefaultSize == (int)defineVariable.ItemPrice.notSetSize)
                                    {
                                        tempSize = (int) defineVariable.ItemPrice.medium;
                                    }
                                    else
                                    {
                                        tempSize = tempMenuSubDish.vDefaultSize;
                                    }
                                    if(!takeOrderFunction.addNewRequestToMergeToOrderDish(ref initOrder, ref initOrderDish, initMenuDish, tempMenuSubDish, tempSize)) {

                                    }
                                }
                                else if (tempMenuSubDish.getTypeRequest() == (int)defineVariable.typeRequest.mergeDish || tempMenuSubDish.getTypeRequest() == (int)defineVariable.typeRequest.mergeDishUseSubDishPrice)//v541
                                {
                                    if (!takeOrderFunction.addNewRequestToMergeToOrderDish(ref initOrder, ref initOrderDish, initMenuDish, tempMenuSubDish, tempSize))
                                    {
                                    }
                                }
                                else
                                {
                                    tempPrice = takeOrderFunction.getMenuSubItemPrice(tempMenuSubDish, (defineVariable.ItemPrice)tempSize, initOrder.vOrderType);
                                    tempOrderSubDish = takeOrderFunction.buildNewSubDish( initOrderDish, tempMenuSubDish, tempOrderItemInfo.vQty * qty, tempPrice, (int)defineVariable.subDishType.request, "", -1, tempSize);
                                    // The sub dish is priced at tempSize when built, and its size
                                    // field is then set to -1.
                                    tempOrderSubDish.vSize = -1;
                                    tempOrderSubDish.setIsRequireSelectionItem(tempOrderItemInfo.vIsRequireSelectionItem);
                                    initOrderDish.addSubDish(tempOrderSubDish, "", false);
                                }
                            }
                            else
                            {
                                tempPrice = takeOrderFunction.getMenuSubItemPrice(tempMenuSubDish, (defineVariable.ItemPrice)tempSize, initOrder.vOrderType);
                                tempOrderSubDish = takeOrderFunction.buildNewSubDish( initOrderDish, tempMenuSubDish, tempOrderItemInfo.vQty * qty, tempPrice, tempMenuSubDish.vType, "", -1, tempSize);
                                tempOrderSubDish.vSize = -1;
                                tempOrderSubDish.setIsRequireSelectionItem(tempOrderItemInfo.vIsRequireSelectionItem);
                                initOrderDish.addSubDish(tempOrderSubDish, "", false);
                            }//if (tempOrderItemInfo.vDishSubDish is SubDish)
                        }
                    }
                    else if (tempOrderItemInfo.vItemObj is menuDish)
                    {
                        tempFDish = (menuDish)tempOrderItemInfo.vItemObj;
                        // A size of -1 is priced as medium for the option dish.
                        tempItemPriceValue = tempSize;
                        if (tempItemPriceValue == -1)
                        {
                            tempItemPriceValue = (int)defineVariable.ItemPrice.medium;
                        }
                        localOrderDish = takeOrderFunction.buildNewOrderDish(tempFDish, tempOrderItemInfo.vQty * qty, (defineVariable.ItemPrice)tempItemPriceValue, tempItemPriceValue, "", "", initOrder, defineVariable.currentUser.vID);
                        // When the new dish is a sub dish, its comment gets parentOrderDishID.
                        // That is the main dish's ID, or the main dish's own parent ID when the
                        // main dish is itself a sub dish, so links always point at a top-level
                        // dish.
                        if (localOrderDish.isSubDish())
                        {
                            string tempComment = localOrderDish.vComment;
                            if (!initOrderDish.isSubDish())
                            {
                                posCommonApi.updateAndAddFieldForXml(ref tempComment, "parentOrderDishID", initOrderDish.vOrderDishID);
                            }
                            else
                            {
                                posCommonApi.updateAndAddFieldForXml(ref tempComment, "parentOrderDishID", initOrderDish.getParentOrderDishID());
                            }
                            localOrderDish.vComment = tempComment;

                        }
                        initOrder.addDish(localOrderDish, initOrderDish.vOrderDishID);
                    }
                }
            }
            catch (Exception ex)
            {

                return false;
            }
            return true;
        }//bool addAllOptionToOrder(ref order initOrder, ref orderDIsh initOrderDish, menuDish initMenuDish, int initQty, int initSize, List<object> initListAllItemOption)

        /// <summary>
        /// Builds a free-text request sub dish for the special instruction. Its ID starts with "s",
        /// and its item ID is "*: " followed by the text. Both dish name fields in the comment
        /// carry that same text, the "*wo*" field is set to "1", and the item ID is then passed
        /// through getItemIDQualifyID. It starts out displayed and current-selected; addToCart
        /// clears the current-select flag.
        /// </summary>
        orderSubDish buildNewSubDishMemo(orderDish initOrderDish, string initItemID, double initQuantity, double initPrice, int initType, string initPrefixComment, int initCookingStyleAction = -1)
        {
            orderSubDish tempOrderSubDish = new orderSubDish();
            tempOrderSubDish.vOrderDishID = initOrderDish.vOrderDishID;
            tempOrderSubDish.vOrderSubDishID = posCommonApi.buildNewID("s", "");
            tempOrderSubDish.vItemID = "*: " + initItemID;
            tempOrderSubDish.vQuantity = initQuantity;
            tempOrderSubDish.vPrice = initPrice;
            tempOrderSubDish.vClickTime = DateTime.Now;
            tempOrderSubDish.vType = initType;
            tempOrderSubDish.vPrefixComment = initPrefixComment;
            tempOrderSubDish.vStatus = "Add";
            tempOrderSubDish.vIsDisplaySelect = true;
            tempOrderSubDish.vIsCurrentSelect = true;
            string tempComment = tempOrderSubDish.vComment;
            posCommonApi.updateAndAddFieldForXml(ref tempComment, "DishName1", tempOrderSubDish.vItemID);
            posCommonApi.updateAndAddFieldForXml(ref tempComment, "DishName2", tempOrderSubDish.vItemID);
            posCommonApi.updateAndAddFieldForXml(ref tempComment, "*wo*", "1");
            tempOrderSubDish.vComment = tempComment;
            tempOrderSubDish.vItemID = takeOrderFunction.getItemIDQualifyID(tempOrderSubDish.vItemID);
            return tempOrderSubDish;
        }//orderSubDish buildNewSubDishMemo(orderDish initOrderDish,string initItemID, double initQuantity, double initPrice, int initType,string initPrefixComment, int initCookingStyleAction = -1)


        /// <summary>
        /// Pushes size and quantity into the options, reprices, and shows the total on the add
        /// button as currency in the current culture, for example "Add To Order" followed by 28.50
        /// formatted as money.
        /// </summary>
        void displayTotal()
        {

            setSizeForAllOption(localSize, localCurrentQty);
            localTotalPrice = getTotalPrice();
            btnAddToOrder.Text = "Add To Order " + string.Format("{0:C}", localTotalPrice);
        }

        /// <summary>
        /// Price of the dish at the chosen size times the quantity, plus the price of each selected
        /// option. In the size-with-request mode the dish part is 0 and the price comes from the
        /// options. With a size price of 8.00 and quantity 3 the dish gives 24.00. A request priced
        /// 1.50 with option quantity 1 adds 1.50 × 1 × 3 = 4.50, for a total of 28.50.
        /// </summary>
        double getTotalPrice()
        {
            double tempFDishPrice = 0;
            double tempTotal = 0;
            if (!string.IsNullOrEmpty(localMenuDish.getPopUpSelectSizeWithRequestName().Trim()))
            {
                tempFDishPrice = 0;
            }
            else
            {
                tempFDishPrice = localMenuDish.vDishPrice[localSize] * localCurrentQty;
            }
            // Selections are gathered again on every reprice, so the total follows the controls
            // even before validation runs.
            listAllSelectChoiceItem = new List<object>();
            getAllMyUserControlComboToSelectItems();

            foreach (itemDisplay tempButton in listButtonLayout)
            {
                foreach (var tempObj in ((customComboChoice)tempButton.vObjItem).vSelectListItem)
                {
                    listAllSelectChoiceItem.Add(tempObj);
                }
            }

            // Option prices use the order type of globalVariable.currentOrder; this local hides
            // the localOrder field.
            order localOrder = globalVariable.currentOrder;
            double localQty = localCurrentQty;
            double tempPrice = 0;
            List<object> listItemOption = listAllSelectChoiceItem;
            orderItemInfo tempOrderItemInfo = null;
            menuSubDish tempMenuSubDish = new menuSubDish();
            menuDish tempFDish = new menuDish();
            int tempItemPriceValue = -1;
            int localSize1 = localSize;
            menuDish tempSubDish = localMenuDish;
            // Mirrors the branches of addAllOptionToOrder so the shown total matches what gets
            // added.
            for (int i = listItemOption.Count - 1; i >= 0; i--)
            {
                tempOrderItemInfo = (orderItemInfo)listItemOption[i];
                if (tempOrderItemInfo.vItemObj is menuSubDish)
                {
                    tempMenuSubDish = (menuSubDish)tempOrderItemInfo.vItemObj;
                    if (tempMenuSubDish.vItemID != "")
                    {
                        if (tempMenuSubDish.vType == (int)defineVariable.subDishType.request)
                        {
                            // In the size-with-request mode a request adds no price here and only
                            // changes localSize1. The loop runs backwards, so the new size applies
                            // to the items earlier in the list.
                            if (!string.IsNullOrEmpty(tempSubDish.getPopUpSelectSizeWithRequestName().Trim()))//v541
                            {
                                if (tempMenuSubDish.vDefaultSize == (int)defineVariable.ItemPrice.notSetSize)
                                {
                                    localSize1 = (int)defineVariable.ItemPrice.medium;
                                }
                                else
                                {
                                    localSize1 = tempMenuSubDish.vDefaultSize;
                                }
                            }
                            else if (tempMenuSubDish.getTypeRequest() != (int)defineVariable.typeRequest.mergeDish && tempMenuSubDish.getTypeRequest() != (int)defineVariable.typeRequest.mergeDishUseSubDishPrice)//v541
                            {
                                tempPrice = takeOrderFunction.getMenuSubItemPrice(tempMenuSubDish, (defineVariable.ItemPrice)localSize1, localOrder.vOrderType);
                                tempTotal += tempPrice * (tempOrderItemInfo.vQty * localQty);
                            }
                        }
                        else
                        {
                            tempPrice = takeOrderFunction.getMenuSubItemPrice(tempMenuSubDish, (defineVariable.ItemPrice)localSize1, localOrder.vOrderType);
                            tempTotal += tempPrice * (tempOrderItemInfo.vQty * localQty);
                        }

                    }
                }
                else if (tempOrderItemInfo.vItemObj is menuDish)
                {
                    tempFDish = (menuDish)tempOrderItemInfo.vItemObj;
                    tempItemPriceValue = localSize1;
                    if (tempItemPriceValue == -1)
                    {
                        tempItemPriceValue = (int)defineVariable.ItemPrice.medium;
                    }
                    // Menu dish options are priced from their own price list at the current size,
                    // or medium when the size is -1.
                    tempPrice = tempFDish.vDishPrice[tempItemPriceValue] * (tempOrderItemInfo.vQty * localQty);
                    tempTotal += tempPrice;
                }
            }
            return tempFDishPrice + tempTotal;
        }//double getTotalPrice()


        /// <summary>
        /// Builds the main order dish at the given size and quantity and clears the order's current
        /// selection. It then attaches at most one discount, checked in order: an item discount, a
        /// schedule discount when the schedule applies, then a group discount. Finally it adds the
        /// dish's fixed combo sub dishes.
        /// </summary>
        orderDish buildAddNewOrderDishForMenuDish(menuDish initMenuDish, ref order initOrder, double initQty, int initSize, string initUserID)
        {
            orderDish tempOrderDish = new orderDish();
            double tempDiscAmtPr = 0;
            string tempStrDiscAmtPr = "";
            bool tempIsSetAmount = false, tempIsSetPercent = false;
            tempOrderDish = takeOrderFunction.buildNewOrderDish(initMenuDish, initQty, (defineVariable.ItemPrice)initSize, initSize, "", "", initOrder, initUserID, false);
            initOrder.clearCurrentSelect();
            //addCoupon
            if (initMenuDish.vEnableItemDiscount)
            {
                tempOrderDish.vSubDish.Add(takeOrderFunction.buildNewDiscountSubDish(tempOrderDish,
                    initMenuDish.vStrItemDiscount, defineVariable.currentUser.vID,
                  ((int)defineVariable.typeDiscount.systemDisc).ToString(), "", false, ""));
            }
            else if (initMenuDish.vEnableItemScheduleDiscount)
            {
                if (takeOrderFunction.vIsScheduleItemDisc(localOrder, true, ""))
                {
                    tempOrderDish.vSubDish.Add(takeOrderFunction.buildNewDiscountSubDish(tempOrderDish,
                        initMenuDish.vStrItemDiscount, "",
                      ((int)defineVariable.typeDiscount.scheduleDisc).ToString(), "", false, ""));
                }
            }
            else if (initMenuDish.vGroupDisc > 0)
            {
                //get group disc
                tempStrDiscAmtPr = takeOrderFunction.getGroupDiscAmountOrPercentage(localOrder, initMenuDish.vGroupDisc, ref tempIsSetAmount, ref tempIsSetPercent, defineVariable.restaurant.vIsUseCurrentTimeForItemDiscountSchedule);
                // A group amount replaces the price with quantity times the amount rounded to 2
                // places; for quantity 2 and "3.456" the price becomes 2 × 3.46 = 6.92.
                if (tempIsSetAmount)
                {
                    tempOrderDish.vPrice = tempOrderDish.vQuantity*(posCommonApi.myMathRound(posCommonApi.Val(tempStrDiscAmtPr), 2));
                }
                else if (tempIsSetPercent)
                {
                    // A group percentage is applied through the buy-N group routines on the page's
                    // own order rather than as a sub dish on this dish. The lowest-price setting
                    // decides whether the group offers are removed and refreshed or set directly.
                    if (defineVariable.restaurant.vIsUseLowestPriceForAutoDiscount)
                    {
                        takeOrderFunction.removeBuyNQtyGetNOffByGroup(ref localOrder, initMenuDish.vGroupDisc.ToString());
                        takeOrderFunction.refreshBuyNGetNOffByGroup(ref localOrder, defineVariable.restaurant.vIsUseCurrentTimeForItemDiscountSchedule);
                    }
                    else
                    {
                        takeOrderFunction.setDishDiscountForBuyNGetNOffDisc(ref localOrder, initMenuDish.vGroupDisc, localIsReturnMode);
                    }
                }
                else
                {
                    // Neither amount nor percent: the text becomes a system discount sub dish only
                    // if its numeric part is above 0.
                    if (!string.IsNullOrEmpty(tempStrDiscAmtPr))
                    {
                        if (posCommonApi.Val(posCommonApi.getOnlyNumeric(tempStrDiscAmtPr)) > 0)
                        {
                            tempOrderDish.vSubDish.Add(takeOrderFunction.buildNewDiscountSubDish(tempOrderDish,
                                tempStrDiscAmtPr, "",
                              ((int)defineVariable.typeDiscount.systemDisc).ToString(), "", false, ""));
                        }
                    }
                }
            }//if (localItem.vGroupDisc != "")
             //add Menu Sub Dish
            if (initMenuDish.vComboSubDish.Count>0)
            {
                // Each combo sub dish is added with quantity 1 and type 0. It is priced at the
                // item's default accessory size when the dish has no size or is medium, and at the
                // dish's own size otherwise.
                foreach (var initMenuSubDish in initMenuDish.vComboSubDish)
                {
                    if (tempOrderDish.vSize == (int)defineVariable.ItemPrice.notSetSize || tempOrderDish.vSize == (int)defineVariable.ItemPrice.medium)
                    {
                        tempDiscAmtPr = takeOrderFunction.getMenuSubItemPrice(initMenuSubDish, (defineVariable.ItemPrice)takeOrderFunction.getDefaultAccessorySizeforDish(tempOrderDish.vItemID), initOrder.vOrderType);
                    }
                    else
                    {
                        tempDiscAmtPr = takeOrderFunction.getMenuSubItemPrice(initMenuSubDish, (defineVariable.ItemPrice)tempOrderDish.vSize, initOrder.vOrderType);
                    }
                    tempOrderDish.vSubDish.Add(takeOrderFunction.buildNewSubDish(tempOrderDish,initMenuSubDish, 1, tempDiscAmtPr, 0, "", -1));
                }
            }
            return tempOrderDish;
        }//orderDish buildAddNewOrderDishForMenuDish(menuDish initMenuDish, ref order initOrder, double initQty, int initSize, string initUserID)

        /// <summary>
        /// Sizes the dish image from the configured percentage of the page width, halving it in
        /// landscape. With a 40 percent setting, a 400-wide portrait page gives 160, and an
        /// 800-wide landscape page also gives 800 × 20 / 100 = 160.
        /// </summary>
        protected override void OnSizeAllocated(double width, double height)
        {
            base.OnSizeAllocated(width, height);
            if (width > height)
            {
                imgDish.HeightRequest = width * (defineVariable.restaurant.vAppSingleDishImageRequestHeightPercentage / 2) / 100;
            }
            else
            {
                imgDish.HeightRequest = width * defineVariable.restaurant.vAppSingleDishImageRequestHeightPercentage / 100;
            }
        }
        /// <summary>
        /// Selects the tile whose vIndex equals the given size, stores it as localSize, marks the
        /// size as chosen and reprices. Other tiles become transparent rather than the unselected
        /// colour. If no tile has that index, for example because its price is 0, nothing is
        /// selected and localSize is unchanged. Unlike setSelectSize, it does not trigger the
        /// by-size option reload.
        /// </summary>
        void setDefaultDishSize(int initSize)
        {
            foreach (itemDisplay tempItemDisplay in localListSizeObservableCollection)
            {
                if (tempItemDisplay.vIndex == initSize)
                {
                    tempItemDisplay.vBackgroundColorObject = (Color)Application.Current.Resources["selectionColor"];
                    localSize = tempItemDisplay.vIndex;
                    localIsSetSizeYet = true;
                    displayTotal();
                }
                else
                {
                    tempItemDisplay.vBackgroundColorObject = Color.Transparent;
                }
            }
        }

    }//public class PageItemDetail3 : ContentPage
}


/*
 * Shows one menu dish in a modal page, lets the user pick a size, a quantity and option choices,
 * and adds the built order dish with its sub-dishes and linked dishes to the current order.
 * OnAppearing takes the item list from the BindingContext and the index from globalVariable.
 * showFormAsync then fills the labels and size grid and builds the option groups through
 * loadAllOption. When a tapped size has (or drops) size-specific options, reloads are chained
 * through localLoadAllOptionTask so they run one after another. Add To Cart validates and collects
 * selections, builds the main dish, an optional memo sub-dish and the options, and rolls them back
 * if the item's minimum amount is not met.
 */
using System;
using System.Collections.ObjectModel;
using System.Collections.Generic;
using Xamarin.Forms;
using velmeTia;
using DLToolkit.Forms.Controls;
using System.Linq;
using System.Threading.Tasks;

namespace solvaRa.Views
{
    public partial class PageItemDetail2 : ContentPage
    {
        /// <summary>
        /// Filled from the BindingContext in OnAppearing; the dish shown is the entry at
        /// globalVariable.currentDisplayDishIndex.
        /// </summary>
        public ObservableCollection<itemDisplay> listCurrentMenuDishItemDisplay = new ObservableCollection<itemDisplay>();
        /// <summary>
        /// Copy of globalVariable.currentDisplayDishIndex taken in OnAppearing when the list is
        /// read.
        /// </summary>
        int localCurrentIndex = -1;
        /// <summary>
        /// Display entry of the dish being shown: its vObjItem holds the menuDish, and displayDish
        /// reads its food type and large image URL from it.
        /// </summary>
        itemDisplay localItemDisplay = new itemDisplay();
        /// <summary>
        /// Dish being ordered, assigned by showFormAsync; size grid, option groups, prices and
        /// discounts are all read from it.
        /// </summary>
        menuDish localMenuDish = new menuDish();
        /// <summary>
        /// Order passed into showFormAsync; the dish is added to this same object, so the caller's
        /// order changes directly.
        /// </summary>
        order localOrder = new order();
        string localUserID = "";
        string msgDoNotHavePrivilege = "You do not have privilege";
        string msgEnterPrice = "Please Enter the Price";
        string msgOutOfStock = "Out of Stock";
        string msgTheSystemDoesNotAllow = "The System does not allow.";

        /// <summary>
        /// Default English texts; changeLangForForm overwrites these for the chosen language before
        /// the options are built.
        /// </summary>
        string msgAnySpecialInstruction = "Any Special Instructions?";
        string msgDescriptionExample = "Eg. No Salt. (Add food items like Shrimp via option above)";
        string msgPleaseSelectRequiredOption = "Please select required options:";
        string msgSelectAMinimumOfOneFrom = "Select a minimum of 1 from";
        string msgPleaseSelectASize = "Please select a size";

        /// <summary>
        /// Set to true only in addToCart after the dish is added without being rolled back;
        /// showFormAsync resets it and returns it.
        /// </summary>
        bool localIsAddNewDish = false;
        /// <summary>
        /// Passed to setDishDiscountForBuyNGetNOffDisc; nothing in this page sets it to true.
        /// </summary>
        bool localIsReturnMode = false;
        /// <summary>
        /// Whole-number quantity stored as a double; setCurrentQty keeps it equal to the number in
        /// txtQty.
        /// </summary>
        double localCurrentQty = 1;
        /// <summary>
        /// One entry per option group built by loadAllOption, each carrying a customComboChoice in
        /// vObjItem; validation, price totals and size updates walk this list, and loadAllOption
        /// clears it before rebuilding.
        /// </summary>
        List<itemDisplay> listButtonLayout = new List<itemDisplay>();
        /// <summary>
        /// The on-screen control for each option group built by loadAllOption; selections are read
        /// back from these controls before validation.
        /// </summary>
        List<myUserControlComboChoice2> listMyUserControlCombo = new List<myUserControlComboChoice2>();

        double localTotalPrice = 0;
        /// <summary>
        /// Index into vDishPrice for the chosen size. Start and fallback value is 5: OnAppearing
        /// passes 5, and addAllOptionToOrder turns a size of -1 into 5. It is also the grid's first
        /// column count.
        /// </summary>
        int localSize = 5;
        int localDefautlHeightForGBQuantity = 94;
        int localDefaultHeightForFlowLayout = 572;
        int localDefaultTopForFlowLayout = 104; 

        /// <summary>
        /// True once a size has been picked since showFormAsync; isValidAddOrder blocks adding when
        /// the size grid has entries and this is still false.
        /// </summary>
        bool localIsSetSizeYet = false;

        /// <summary>
        /// Selections gathered by isValidAddOrder from every option group; addAllOptionToOrder
        /// casts each entry to orderItemInfo.
        /// </summary>
        List<object> listAllSelectChoiceItem = new List<object>();

        /// <summary>
        /// Created in code, not in XAML, and added to the option stack only when self-input
        /// requests are allowed; its text becomes the memo sub-dish.
        /// </summary>
        Entry txtDescription = new Entry();

        /// <summary>
        /// Data objects for the four image buttons, filled in initialSystemControl and handed to
        /// each button through setData.
        /// </summary>
        public itemDisplay localGoBackImgButton = new itemDisplay();
        public itemDisplay localMinusImageButton = new itemDisplay();
        public itemDisplay localAddImageButton = new itemDisplay();
        public itemDisplay localOrderNowImgButton = new itemDisplay();
        /// <summary>
        /// Source of the flvSize grid: one entry per size with a positive price, where vIndex is
        /// that price index.
        /// </summary>
        public ObservableCollection<itemDisplay> localListSizeObservableCollection = new ObservableCollection<itemDisplay>();

        /// <summary>
        /// Set when any option group came from a size-specific food type. It makes
        /// displayAutoSubDishBySize reload options even for a size without such groups, so the
        /// previous size's groups get replaced. Nothing in this page sets it back to false.
        /// </summary>
        bool localIsUseAutoBySize = false;
        /// <summary>
        /// Tail of the chain of option reloads started by size taps; each reload awaits this task
        /// first, so two loadAllOption runs never rebuild stackLayoutAllOption at the same time.
        /// </summary>
        Task localLoadAllOptionTask = Task.CompletedTask;
        Color localSelectionColor;
        Color localUnSelectionColor;
        
        /// <summary>
        /// The colours set first are replaced by the application's "selectionColor" and
        /// "unSelectionColor" resources once InitializeComponent has run. All event handlers are
        /// wired here, once per page instance.
        /// </summary>
        public PageItemDetail2()
        {
            localSelectionColor = Color.Pink;
            localUnSelectionColor = Color.LightGray;
            globalVariable.setPageSetting(this);
            InitializeComponent();
            
            // Keeps the layout inside the iOS safe area, clear of the notch and home indicator.
            Xamarin.Forms.PlatformConfiguration.iOSSpecific.Page.SetUseSafeArea(On<Xamarin.Forms.PlatformConfiguration.iOS>(), true);

            localSelectionColor = (Color)Application.Current.Resources["selectionColor"];
            localUnSelectionColor = (Color)Application.Current.Resources["unSelectionColor"];


            // Typed quantities go through TxtQty_TextChanged, which clamps them to the per-item
            // limit and truncates them to whole numbers.
            txtQty.TextChanged += TxtQty_TextChanged;
            txtQty.Keyboard = Keyboard.Numeric;

           

            imgBtnGoBack.itemClick += ImgBtnGoBack_itemClick;
            imgBtnOrderNow.itemClick += ImgBtnOrderNow_itemClick;
            imgBtnAdd.itemClick += ImgBtnAdd_itemClick;
            imgBtnMinus.itemClick += ImgBtnMinus_itemClick;

            // Initializes the FlowListView library before flvSize is configured below.
            FlowListView.Init();

            flvSize.FlowItemsSource = localListSizeObservableCollection;
            flvSize.FlowItemTapped += FlvSize_FlowItemTapped;
            // Starts at localSize (5); displayItemSize later sets it to the number of sizes so
            // they all fit on one row.
            flvSize.FlowColumnCount = localSize;

            // Limits the special-instruction memo to 45 characters.
            txtDescription.MaxLength = 45;
        }

        /// <summary>
        /// Turns the grid off while the tap is handled so a second tap is not processed mid-update;
        /// setSelectSize only starts any reload and does not wait for it.
        /// </summary>
        private void FlvSize_FlowItemTapped(object sender, ItemTappedEventArgs e)
        {
            flvSize.IsEnabled = false;

            itemDisplay temp = (itemDisplay)e.Item;
            setSelectSize(temp);

            flvSize.IsEnabled = true;
        }

        /// <summary>
        /// Highlights the tapped entry and clears all the others, matching by reference. The
        /// entry's vIndex (its price index) becomes localSize and the size is marked as chosen. It
        /// then checks whether the new size needs different option groups.
        /// </summary>
        void setSelectSize(itemDisplay initItemDisplay)
        {
            foreach (itemDisplay item in localListSizeObservableCollection)
            {
                if (item == initItemDisplay)
                {
                    item.vBackgroundColorObject = localSelectionColor;
                    localSize = item.vIndex;
                    localIsSetSizeYet = true;
                    displayTotal();
                }
                else
                {
                    item.vBackgroundColorObject = Color.Transparent;
                }
            }

            // Runs after the loop so localSize already holds the new size.
            displayAutoSubDishBySize();

        }

        /// <summary>
        /// Asks whether the dish has size-specific request groups (third argument 1) or accessory
        /// groups (0) for the current size. It reloads options when either exists, or when such
        /// groups were loaded before. Example: size 1 has an auto accessory and size 3 has none.
        /// Tapping 1 reloads and sets localIsUseAutoBySize; tapping 3 then reloads too, and
        /// loadAllOption leaves out the accessory group.
        /// </summary>
        void displayAutoSubDishBySize()
        {
            bool requestIsAutoSubDishBySize = takeOrderFunction.isAutoSubDishBySize(localMenuDish.vXmlDish, localSize, 1);
            bool accessoryIsAutoSubDishBySize = takeOrderFunction.isAutoSubDishBySize(localMenuDish.vXmlDish, localSize, 0);

            if (requestIsAutoSubDishBySize || accessoryIsAutoSubDishBySize)
            {
                localIsUseAutoBySize = true;
                localLoadAllOptionTask = reloadAllOptionAfter(localLoadAllOptionTask);
            }
            else
            {
                if (localIsUseAutoBySize)
                {
                    localLoadAllOptionTask = reloadAllOptionAfter(localLoadAllOptionTask);
                }
                
            }
        }


        /// <summary>
        /// Waits for the previous reload before starting, so rebuilds run in the order the sizes
        /// were tapped. Any error from loadAllOption is shown as an alert instead of escaping.
        /// </summary>
        private async Task reloadAllOptionAfter(Task initPreviousTask)
        {
            await initPreviousTask;
            try
            {
                await loadAllOption();
            }
            catch (Exception e)
            {
                await DisplayAlert("Load Option Error", e.ToString(), "Ok");
            }
        }

        /// <summary>
        /// Lowers the quantity only when it is above 1, so the minus button never takes it below 1.
        /// </summary>
        private void ImgBtnMinus_itemClick(object sender, EventArgs e)
        {
            double qty = posCommonApi.Val(txtQty.Text);
            if (qty > 1)
            {
                qty--;
                setCurrentQty(qty);
            }
           
            displayTotal();
        }

        /// <summary>
        /// Raises the quantity by one but caps it at the restaurant's per-item limit. Example:
        /// limit 10 and quantity 10: 11 exceeds 10, so it stays at 10 and an alert explains why.
        /// The alert is not awaited.
        /// </summary>
        private void ImgBtnAdd_itemClick(object sender, EventArgs e)
        {
            double qty = posCommonApi.Val(txtQty.Text);
            if (qty + 1 > defineVariable.restaurant.vSelfOrderOrderQuantityLimitPerItem)
            {
                this.setCurrentQty(defineVariable.restaurant.vSelfOrderOrderQuantityLimitPerItem);
                this.DisplayAlert("Limit Quanity", "The system does not allow order more than " + defineVariable.restaurant.vSelfOrderOrderQuantityLimitPerItem.ToString() + " quantity within the order.", "Ok");
            }
            else
            {
                qty++;
                setCurrentQty(qty);
            }
           

            displayTotal();
        }

        /// <summary>
        /// async void because it is an event handler; addToCart catches its own errors and shows
        /// them as alerts.
        /// </summary>
        private async void ImgBtnOrderNow_itemClick(object sender, EventArgs e)
        {
            await addToCart();
        }

        /// <summary>
        /// Checks stock, then validates and collects selections, then builds the main dish, the
        /// memo and the options. It undoes everything it added if the item's minimum amount is not
        /// met. The page stays disabled during the work and is re-enabled on every exit path.
        /// </summary>
        async Task addToCart()
        {
            //check out of Stock
            if (localMenuDish.vIsOutOfStock)
            {
                // Out-of-stock dishes are refused before anything is validated or built.
                await DisplayAlert("Out of stock", "The Item was out of stock", "Ok");
                enableButton(true);
                return;
            }
            
            // Disables the whole page so Add To Cart cannot start a second time while this one is
            // running.
            enableButton(false);
            if (! await isValidAddOrder())
            {
                enableButton(true);
                return;
            }

            try
            {

                // Guards against a zero or negative quantity by ordering one.
                if (localCurrentQty <= 0)
                {
                    localCurrentQty = 1;
                }
                orderDish localOrderDish = new orderDish();
                // localOrder is passed by ref, so the built dish can use the order (its type for
                // pricing, its other dishes for group discounts).
                localOrderDish = buildAddNewOrderDishForMenuDish(localMenuDish, ref localOrder, localCurrentQty, localSize, defineVariable.currentUser.vID);
                // An empty ID means no dish was built; nothing is added and the page stays open.
                if (localOrderDish.vOrderDishID != "")
                {
                    // The main dish goes in before the memo and the options, because the linked
                    // option dishes refer to its vOrderDishID.
                    localOrder.addDish(localOrderDish, "");
                    // txtDescription.Text is set to "" in loadAllOption, so Trim has a string to
                    // work on. The memo is upper-cased, takes the dish quantity, costs 0 and is
                    // type 1.
                    if (!string.IsNullOrEmpty(txtDescription.Text.Trim()))
                    {
                        orderSubDish localOrderSubDishMemo = new orderSubDish();
                        localOrderSubDishMemo = buildNewSubDishMemo(localOrderDish, txtDescription.Text.ToUpper(), localCurrentQty, 0, 1, "", -1);
                        localOrderSubDishMemo.vIsCurrentSelect = false;
                        localOrderDish.vIsDisplaySelect = false;
                        localOrderDish.addSubDish(localOrderSubDishMemo, "", false);
                    }
                    // Snapshot of the order's dishes, taken after the main dish is added, so a
                    // rollback can find the dishes that addAllOptionToOrder adds.
                    List<orderDish> tempDishBeforeOption = new List<orderDish>(localOrder.vDish);
                    // The quantity is cast to int, so only its whole part multiplies the option
                    // quantities.
                    addAllOptionToOrder(ref localOrder, ref localOrderDish, localMenuDish, (int)localCurrentQty, localSize, listAllSelectChoiceItem);

                    if (localOrderDish.getMiniRequireAmountForItem() > 0)
                    {
                        if (!localOrderDish.isValidForMiniRequireAmountForItem(localOrderDish.getMiniRequireAmountForItem()))
                        {
                            // Rollback: the main dish is removed by hand because it is in the
                            // snapshot, then every dish not in the snapshot is removed. Example:
                            // the order held A and B, M was added, and option R was added after
                            // the snapshot [A,B,M]. M goes first, then R, leaving A and B.
                            localOrder.vDish.Remove(localOrderDish);
                            localOrder.vDish.RemoveAll(x => !tempDishBeforeOption.Contains(x));
                            // {0:C} formats the minimum in the current culture's currency.
                            string msg = "The item required minimum amount: " + string.Format("{0:C}", localOrderDish.getMiniRequireAmountForItem());
                            await DisplayAlert("Minimum Amount", msg, "Ok");
                            enableButton(true);
                            return;
                        }
                    }
                    // Records success for showFormAsync's caller, then pops the modal page.
                    localIsAddNewDish = true;
                    closeForm();
                }
                // Also reached when no dish ID was built, so the page becomes usable again.
                enableButton(true);
            }
            catch (Exception e)
            {
                enableButton(true);
                await DisplayAlert("Add To Cart Error", e.ToString(), "Ok");
            }
        }

        /// <summary>
        /// Disables the page around the pop so the buttons cannot be pressed while it closes.
        /// </summary>
        private void ImgBtnGoBack_itemClick(object sender, EventArgs e)
        {
            enableButton(false);
            closeForm();
            enableButton(true);
        }

        /// <summary>
        /// Only acts once a dish with prices is loaded; the page's default empty menuDish has none.
        /// The value Val reads from the text is capped at the per-item limit or passed on as is.
        /// setCurrentQty writes the truncated number back into txtQty, which can raise this handler
        /// again with that text.
        /// </summary>
        private void TxtQty_TextChanged(object sender, TextChangedEventArgs e)
        {
            if (localMenuDish.vDishPrice.Count > 0)
            {
                double qty = posCommonApi.Val(txtQty.Text);
                if (qty > defineVariable.restaurant.vSelfOrderOrderQuantityLimitPerItem)
                {
                    this.setCurrentQty(defineVariable.restaurant.vSelfOrderOrderQuantityLimitPerItem);
                    this.DisplayAlert("Limit Quanity", "The system does not allow order more than " + defineVariable.restaurant.vSelfOrderOrderQuantityLimitPerItem.ToString() + " quantity within the order.", "Ok");
                }
                else
                {
                    setCurrentQty(qty);
                }
                displayTotal();
            }
        }

        /// <summary>
        /// Truncates toward zero before storing, so 3.9 becomes 3 both in the box and in
        /// localCurrentQty.
        /// </summary>
        void setCurrentQty(double initQty)
        {
            txtQty.Text = ((int)initQty).ToString();
      
            localCurrentQty = (int)initQty;
        }

        private void CboSize_SelectedIndexChanged(object sender, EventArgs e)
        {
            return;
        }

        /// <summary>
        /// The page is expected to have been pushed modally; the pop is started but not awaited.
        /// </summary>
        void closeForm()
        {
            Navigation.PopModalAsync();
        }

        /// <summary>
        /// Rebuilds every option group in a fixed order: the pop-up size request, the request
        /// group, one accessory group per ID, one auto-dish group per ID, the additional options,
        /// the special-instruction area, and then related-dish groups. Each group pairs an
        /// itemDisplay with a customComboChoice and a myUserControlComboChoice2 and awaits one
        /// service call for its items. Groups from the dish's own rules are required single-choice;
        /// the others take their flags from returnData.
        /// </summary>
        async Task loadAllOption()
        {
            myUserControlComboChoice2 myUserControlComboChoice;

            //load sub Foodtype for PopUpRequest
            itemDisplay localItemDisplay = new itemDisplay();
            customComboChoice localCustomComboChoice2 = new customComboChoice();
            listButtonLayout.Clear();
            stackLayoutAllOption.Children.Clear();


            // A non-empty name makes the first group a required pop-up request group; for such
            // dishes displayItemSize shows no size grid and getTotalPrice counts the base price as
            // 0.
            string requestFT = localMenuDish.getPopUpSelectSizeWithRequestName();
            if (!string.IsNullOrEmpty(requestFT))
            {
                menuFoodType tempMenuFoodType = takeOrderFunction.getMenuSubDishFoodTypeID(requestFT);
                localItemDisplay = new itemDisplay();
                localItemDisplay.vSelectionColor = localSelectionColor;
                localItemDisplay.vUnSelectionColor = localUnSelectionColor;
                localCustomComboChoice2 = new customComboChoice();
                localCustomComboChoice2.vLocalOrder = localOrder;
                localCustomComboChoice2.vIsPopUpSelectSizeWithRequest = true;
                localCustomComboChoice2.vName[0] = tempMenuFoodType.vFoodTypeName[0];
                localCustomComboChoice2.vName[1] = tempMenuFoodType.vFoodTypeName[1];
                localCustomComboChoice2.vDescription = tempMenuFoodType.getDescription();
                localCustomComboChoice2.vMenuDish = localMenuDish;
                localCustomComboChoice2.vObj = tempMenuFoodType;

                // Each group awaits its own service call for its items, so loading time grows with
                // the number of groups.
                localCustomComboChoice2.vComboList = await globalVariable.posWcf.getRequestItemByFoodTypeForWeb(requestFT);
                localCustomComboChoice2.vIsRequireSelection = true;
                localCustomComboChoice2.vIsMultiSelection = false;
                localCustomComboChoice2.vDishSize = localSize;

                localItemDisplay.vObjItem = localCustomComboChoice2;

                myUserControlComboChoice = new myUserControlComboChoice2();
                myUserControlComboChoice.initialLayoutButton(localItemDisplay);
                listButtonLayout.Add(localItemDisplay);


                stackLayoutAllOption.Children.Add(myUserControlComboChoice);
                listMyUserControlCombo.Add(myUserControlComboChoice);
            }


            bool requestOptionValid = false;
            string requestOptionFT = "";

            // The request group comes from the size-specific food type when the current size has
            // one, otherwise from vRequestFT when vIsAutoRequest is set; the size-specific type
            // takes priority.
            bool requestIsAutoSubDishBySize = takeOrderFunction.isAutoSubDishBySize(localMenuDish.vXmlDish, localSize, 1);
            if (localMenuDish.vIsAutoRequest || requestIsAutoSubDishBySize)
            {
                requestOptionValid = true;
                if (requestIsAutoSubDishBySize)
                {
                    localIsUseAutoBySize = true;
                    requestOptionFT = takeOrderFunction.getSubFtBySizeForMenuDish(localMenuDish.vXmlDish, localSize, 1);
                }
                else
                    requestOptionFT = localMenuDish.vRequestFT;
            }
            if (requestOptionValid == true)
            {
                menuFoodType menuFoodType = takeOrderFunction.getMenuSubDishFoodTypeID(requestOptionFT);
                localItemDisplay = new itemDisplay();
                localItemDisplay.vSelectionColor = localSelectionColor;
                localItemDisplay.vUnSelectionColor = localUnSelectionColor;
                localCustomComboChoice2 = new customComboChoice();
                localCustomComboChoice2.vLocalOrder = localOrder;
                localCustomComboChoice2.vName[0] = menuFoodType.vFoodTypeName[0];
                localCustomComboChoice2.vName[1] = menuFoodType.vFoodTypeName[1];
                localCustomComboChoice2.vDescription = menuFoodType.getDescription();
                localCustomComboChoice2.vMenuDish = localMenuDish;
                localCustomComboChoice2.vObj = menuFoodType;

                localCustomComboChoice2.vComboList = await globalVariable.posWcf.getRequestItemByFoodTypeForWeb(requestOptionFT);
                localCustomComboChoice2.vIsRequireSelection = true;
                localCustomComboChoice2.vIsMultiSelection = false;
                localCustomComboChoice2.vDishSize = localSize;

                localItemDisplay.vObjItem = localCustomComboChoice2;

                myUserControlComboChoice = new myUserControlComboChoice2();
                myUserControlComboChoice.initialLayoutButton(localItemDisplay);
                listButtonLayout.Add(localItemDisplay);


                stackLayoutAllOption.Children.Add(myUserControlComboChoice);
                listMyUserControlCombo.Add(myUserControlComboChoice);
            }

            bool accessoryOptionValid = false;
            string accessoryOptionFT = "";

            // Same choice for accessories, with 0 selecting the accessory kind of size-specific
            // sub-dish.
            bool accessoryIsAutoSubDishBySize = takeOrderFunction.isAutoSubDishBySize(localMenuDish.vXmlDish, localSize, 0);
            if (localMenuDish.vIsAutoAccessory || accessoryIsAutoSubDishBySize)
            {
                accessoryOptionValid = true;
                if (accessoryIsAutoSubDishBySize)
                {
                    localIsUseAutoBySize = true;
                    accessoryOptionFT = takeOrderFunction.getSubFtBySizeForMenuDish(localMenuDish.vXmlDish, localSize, 0);
                }
                else
                    accessoryOptionFT = localMenuDish.vAccessoryFT;
            }
            if (accessoryOptionValid == true)
            {
                // The accessory food type string may list several IDs separated by commas, giving
                // one required group per ID; "12,15" gives two groups.
                string[] splitString = accessoryOptionFT.Split(",".ToCharArray());
                foreach (string accessoryFT in splitString)
                {
                    menuFoodType menuFoodType = takeOrderFunction.getMenuSubDishFoodTypeID(accessoryFT);
                    localItemDisplay = new itemDisplay();
                    localItemDisplay.vSelectionColor = localSelectionColor;
                    localItemDisplay.vUnSelectionColor = localUnSelectionColor;
                    localCustomComboChoice2 = new customComboChoice();
                    localCustomComboChoice2.vLocalOrder = localOrder;
                    localCustomComboChoice2.vName[0] = menuFoodType.vFoodTypeName[0];
                    localCustomComboChoice2.vName[1] = menuFoodType.vFoodTypeName[1];
                    localCustomComboChoice2.vDescription = menuFoodType.getDescription();
                    localCustomComboChoice2.vMenuDish = localMenuDish;
                    localCustomComboChoice2.vObj = menuFoodType;

                    localCustomComboChoice2.vComboList = await globalVariable.posWcf.getAccessoryItemByFoodTypeForWeb(accessoryFT);
                    localCustomComboChoice2.vIsRequireSelection = true;
                    localCustomComboChoice2.vIsMultiSelection = false;
                    localCustomComboChoice2.vDishSize = localSize;

                    localItemDisplay.vObjItem = localCustomComboChoice2;

                    myUserControlComboChoice = new myUserControlComboChoice2();
                    myUserControlComboChoice.initialLayoutButton(localItemDisplay);
                    listButtonLayout.Add(localItemDisplay);


                    stackLayoutAllOption.Children.Add(myUserControlComboChoice);
                    listMyUserControlCombo.Add(myUserControlComboChoice);
                }
            }

            //load menuDish
            if (localMenuDish.vIsAutoDish == true)
            {
                // Auto dishes are menu dishes, not sub-dishes, so they use the dish food-type
                // lookup and menu-dish items; each comma-separated ID gives one required group.
                string[] splitString = localMenuDish.vAutoDishFtID.Split(",".ToCharArray());
                foreach (string itemFtID in splitString)
                {
                    menuFoodType menuFoodType = takeOrderFunction.getMenuDishFoodTypeByID(itemFtID);
                    localItemDisplay = new itemDisplay();
                    localItemDisplay.vSelectionColor = localSelectionColor;
                    localItemDisplay.vUnSelectionColor = localUnSelectionColor;
                    localCustomComboChoice2 = new customComboChoice();
                    localCustomComboChoice2.vLocalOrder = localOrder;
                    localCustomComboChoice2.vName[0] = menuFoodType.vFoodTypeName[0];
                    localCustomComboChoice2.vName[1] = menuFoodType.vFoodTypeName[1];
                    localCustomComboChoice2.vDescription = menuFoodType.getDescription();
                    localCustomComboChoice2.vMenuDish = localMenuDish;
                    localCustomComboChoice2.vObj = menuFoodType;

                    localCustomComboChoice2.vComboList = await globalVariable.posWcf.getMenuDishItemByFoodTypeForWeb(itemFtID, true);
                    localCustomComboChoice2.vIsRequireSelection = true;
                    localCustomComboChoice2.vIsMultiSelection = false;
                    localCustomComboChoice2.vDishSize = localSize;

                    localItemDisplay.vObjItem = localCustomComboChoice2;

                    myUserControlComboChoice = new myUserControlComboChoice2();
                    myUserControlComboChoice.initialLayoutButton(localItemDisplay);
                    listButtonLayout.Add(localItemDisplay);


                    stackLayoutAllOption.Children.Add(myUserControlComboChoice);
                    listMyUserControlCombo.Add(myUserControlComboChoice);

                }
            }


            //load sub Combo Foodtype
            List<returnData> listComboType = takeOrderFunction.getListAddtionOptional(localMenuDish.getAdditionalOptions());

            // Each returnData sets its group's description, required flag, limited quantity,
            // multi-selection and multi-quantity rule, so these groups can be optional or
            // multi-choice.
            foreach (returnData com in listComboType)
            {
                menuFoodType menuFoodType = takeOrderFunction.getMenuSubDishFoodTypeID(com.vFoodTypeId);
                localItemDisplay = new itemDisplay();
                localItemDisplay.vSelectionColor = localSelectionColor;
                localItemDisplay.vUnSelectionColor = localUnSelectionColor;
                localCustomComboChoice2 = new customComboChoice();
                localCustomComboChoice2.vLocalOrder = localOrder;
                localCustomComboChoice2.vName[0] = menuFoodType.vFoodTypeName[0];
                localCustomComboChoice2.vName[1] = menuFoodType.vFoodTypeName[1];
                localCustomComboChoice2.vDescription = com.vDescription;
                localCustomComboChoice2.vMenuDish = localMenuDish;
                localCustomComboChoice2.vObj = menuFoodType;

                localCustomComboChoice2.vComboList = await globalVariable.posWcf.getRequestItemByFoodTypeForWeb(com.vFoodTypeId);
                localCustomComboChoice2.vIsRequireSelection = com.vIsRequireSelection;
                localCustomComboChoice2.vDishSize = localSize;
                localCustomComboChoice2.vLimitedQty = com.vLimitedQty;
                localCustomComboChoice2.vIsMultiSelection = com.vIsMultiSelection;
                localCustomComboChoice2.vDoNotAllowMultiQuantitySelection = com.vDoNotAllowMultiQuantitySelection;

                localItemDisplay.vObjItem = localCustomComboChoice2;

                myUserControlComboChoice = new myUserControlComboChoice2();
                myUserControlComboChoice.initialLayoutButton(localItemDisplay);
                listButtonLayout.Add(localItemDisplay);


                stackLayoutAllOption.Children.Add(myUserControlComboChoice);
                listMyUserControlCombo.Add(myUserControlComboChoice);
            }

            // text area
            txtDescription.Text = "";

            // The instruction label, example and entry are added only when the restaurant allows
            // self-input requests. Otherwise txtDescription stays off screen with empty text, so
            // addToCart adds no memo.
            if (!defineVariable.restaurant.vSelfOrderDoNotAllowSelfInputRequest)
            {
                Label lblSubTlte = new Label();
                lblSubTlte.Text = msgAnySpecialInstruction;
                stackLayoutAllOption.Children.Add(lblSubTlte);
                Label lblDescription = new Label();
                // Shop type 1 shows an empty example line; other shop types show the example text.
                if (globalVariable.currentShopType == 1)
                {
                    lblDescription.Text = ""; 
                }
                else
                {
                    lblDescription.Text = msgDescriptionExample;
                }

                // Uses the price label's colour so the example text matches the page.
                lblDescription.TextColor = this.lblPrice.TextColor;

                stackLayoutAllOption.Children.Add(lblDescription);


                txtDescription.Text = "";
                txtDescription.Placeholder = "Enter Special Instructions Here";


                stackLayoutAllOption.Children.Add(txtDescription);
            }


            List<returnData> listAdditionRelatedDish = takeOrderFunction.getListAddtionRelatedDish(localMenuDish.getAdditionalRelatedDishFt());

            // Related-dish groups list menu dishes; any selection there is added by
            // addAllOptionToOrder as a separate order dish linked to the main one.
            foreach (returnData com in listAdditionRelatedDish)
            {
                menuFoodType menuFoodType = takeOrderFunction.getMenuDishFoodTypeByID(com.vFoodTypeId);

                localItemDisplay = new itemDisplay();
                localItemDisplay.vSelectionColor = localSelectionColor;
                localItemDisplay.vUnSelectionColor = localUnSelectionColor;
                localCustomComboChoice2 = new customComboChoice();
                localCustomComboChoice2.vLocalOrder = localOrder;
                localCustomComboChoice2.vName[0] = menuFoodType.vFoodTypeName[0];
                localCustomComboChoice2.vName[1] = menuFoodType.vFoodTypeName[1];
                localCustomComboChoice2.vDescription = com.vDescription;
                localCustomComboChoice2.vMenuDish = localMenuDish;
                localCustomComboChoice2.vObj = menuFoodType;
                localCustomComboChoice2.vIsMultiSelection = com.vIsMultiSelection;

                localCustomComboChoice2.vComboList = await globalVariable.posWcf.getMenuDishItemByFoodTypeForWeb(com.vFoodTypeId, true);
                localCustomComboChoice2.vIsRequireSelection = com.vIsRequireSelection;
                localCustomComboChoice2.vDishSize = localSize;
                localCustomComboChoice2.vLimitedQty = com.vLimitedQty;

                localCustomComboChoice2.vDoNotAllowMultiQuantitySelection = com.vDoNotAllowMultiQuantitySelection;

                localItemDisplay.vObjItem = localCustomComboChoice2;

                myUserControlComboChoice = new myUserControlComboChoice2();
                myUserControlComboChoice.initialLayoutButton(localItemDisplay);
                listButtonLayout.Add(localItemDisplay);


                stackLayoutAllOption.Children.Add(myUserControlComboChoice);
                listMyUserControlCombo.Add(myUserControlComboChoice);
            }
        }

        /// <summary>
        /// Resets the per-dish state, fills the labels and size grid, builds the options, and
        /// starts the quantity at 1. The value returned is the flag as it stands when loading ends;
        /// OnAppearing does not use it.
        /// </summary>
        public async Task<bool> showFormAsync(order initOrder, menuDish initMenuDish, int initDishSize = 5)
        {
            localOrder = initOrder;
            localIsSetSizeYet = false;
            localSize = initDishSize;
            localMenuDish = initMenuDish;
            // Runs before the options are built so their labels and messages use the selected
            // language.
            changeLangForForm(globalVariable.maskLang);
            localIsAddNewDish = false;

            // Runs before loadAllOption because it builds the size grid and may preselect the
            // default size, and the option groups are loaded for localSize.
            displayDish();

            await loadAllOption();

            setCurrentQty(1);
            displayTotal();
            return localIsAddNewDish;
        }

        void displayDish()
        {
            // With dual names on, the label text comes from globalVariable.getItemNameForDualName;
            // otherwise only the name in the current language is shown.
            if (defineVariable.restaurant.vIsUseDualName)
            {
                this.lblDishName.Text = globalVariable.getItemNameForDualName(localMenuDish.vDishName, localMenuDish.vDishName[globalVariable.maskLang]);
            }
            else
            {
                this.lblDishName.Text = localMenuDish.vDishName[globalVariable.maskLang];
            }

            // Price text for the order's type and the current language, computed by
            // takeOrderFunction.
            this.lblPrice.Text = takeOrderFunction.getDishPriceForClient(localMenuDish, localOrder.vOrderType, (defineVariable.Language)globalVariable.maskLang,"");
            this.lblDescription.Text = localMenuDish.vIntroduction;

            // The food-type description comes from the display entry OnAppearing took from the
            // list.
            if (localItemDisplay.vDishMenuFoodType != null)
            {
                lblFoodTypeDescription.Text = localItemDisplay.vDishMenuFoodType.getDescription();
                lblFoodTypeDescription.IsVisible = true;

            }

            // Open-price dishes show no fixed price.
            if (localMenuDish.vIsOpenPrice)
            {
                lblPrice.Text = "";
            }

                // The image is shown only when a large image URL is set; the source is assigned in
                // both cases.
                if (localItemDisplay.vUrlLargeImage != "")
                {
                    imgDish.Source = localItemDisplay.vUrlLargeImage;
                    this.imgDish.IsVisible = true;
                }
                else
                {
                    imgDish.Source = localItemDisplay.vUrlLargeImage;
                    this.imgDish.IsVisible = false;
                }

            imgIsSpicy.IsVisible = localMenuDish.vIsSpicy;
            displayItemSize();

            // Preselects the dish's default size. setDefaultDishSize does not reload options, but
            // loadAllOption runs next and already uses this size.
            if (localMenuDish.vIsUseDefaultPrice)
            {
                setDefaultDishSize(localMenuDish.vDefaultSize);
            }
        }

        /// <summary>
        /// async void override: it shows the spinner, sets up the buttons, and loads the dish when
        /// the BindingContext holds the item list. Afterwards it sets the BindingContext to false,
        /// so when the page appears again the type check fails and the dish is not reloaded.
        /// </summary>
        protected override async void OnAppearing()
        {
            base.OnAppearing();
            // Enabled before loading starts, so the buttons can be pressed while the options are
            // still loading.
            enableButton(true);
            loadingProgressing.IsRunning = true;
            loadingProgressing.IsVisible = true;
            initialSystemControl();

            if (this.BindingContext is ObservableCollection<itemDisplay>)
            {
                listCurrentMenuDishItemDisplay = (ObservableCollection<itemDisplay>)BindingContext;
                localCurrentIndex = globalVariable.currentDisplayDishIndex;
                // The global index must lie inside the list, or the indexer throws.
                localItemDisplay = listCurrentMenuDishItemDisplay[( globalVariable.currentDisplayDishIndex)];



                // The entry's vObjItem must be a menuDish; the cast throws otherwise.
                await showFormAsync(globalVariable.currentOrder, (menuDish)localItemDisplay.vObjItem, 5);
            }

            this.BindingContext = false;
            displayTotal();
            loadingProgressing.IsRunning = false;
            loadingProgressing.IsVisible = false;
        }


        /// <summary>
        /// Gives each image button its caption, image file, and whether text is shown from the
        /// restaurant setting. Any exception here is caught and the method ends without an alert.
        /// </summary>
        void initialSystemControl()
        {
            try
            {
                this.localGoBackImgButton.vText = "Cancel";
                this.localGoBackImgButton.vIsShowText = defineVariable.restaurant.vClientMobileSystemButtonIsShowText;
                this.localGoBackImgButton.vUrlImage = "cancel.png";
                this.imgBtnGoBack.setData(this.localGoBackImgButton);

                this.localMinusImageButton.vText = "Subtract";
                this.localMinusImageButton.vIsShowText = defineVariable.restaurant.vClientMobileSystemButtonIsShowText;
                this.localMinusImageButton.vUrlImage = "minusQty.png";
                this.imgBtnMinus.setData(this.localMinusImageButton);


                this.localAddImageButton.vText = "Add";
                this.localAddImageButton.vIsShowText = defineVariable.restaurant.vClientMobileSystemButtonIsShowText;
                this.localAddImageButton.vUrlImage = "plusQty.png";
                this.imgBtnAdd.setData(this.localAddImageButton);


                this.localOrderNowImgButton.vText = "Add To Cart";
                this.localOrderNowImgButton.vIsShowText = defineVariable.restaurant.vClientMobileSystemButtonIsShowText;
                this.localOrderNowImgButton.vUrlImage = "orderNow.png";
                this.imgBtnOrderNow.setData(this.localOrderNowImgButton);

                
            }
            catch (Exception e)
            {

            }
        

        }

        //changeLang
        void changeLangForForm(int initLangMask)
        {
            
            // Only the two language values below change the texts; any other mask keeps the texts
            // already set.
            if (initLangMask == (int)defineVariable.Language.name1)
            {
                msgAnySpecialInstruction = "Any Special Instructions?";
                msgDescriptionExample = "Eg. No Salt. (Add food items like Shrimp via option above)";

                this.lblNameSize.Text = "Size";
                msgPleaseSelectRequiredOption = "Please select required options:";
                msgSelectAMinimumOfOneFrom = "Select a minimum of 1 from";
                msgPleaseSelectASize = "Please select a size";

            }
            else if (initLangMask == (int)defineVariable.Language.name2)
            {
                msgAnySpecialInstruction = "有特别指示吗?";
                msgDescriptionExample = "比如不要盐.(添加食物通过在上面的选项里,比如虾.)";
                this.lblNameSize.Text = "大小";
                msgPleaseSelectRequiredOption = "请选择所需的选项:";
                msgSelectAMinimumOfOneFrom = "从中选择最少1个";
                msgPleaseSelectASize = "请选择大小";
            }
        }

        /// <summary>
        /// Builds the size grid only when the dish has an item ID, has no pop-up request group, and
        /// takeOrderFunction says sizes should be offered for the order type. Sizes with a price of
        /// zero or less are skipped. Example: prices [0, 8.5, 0, 12] give two entries with vIndex 1
        /// and 3 in two columns.
        /// </summary>
        void displayItemSize()
        {

            localListSizeObservableCollection.Clear();
            menuDish tempMenuDish = localMenuDish;

            if (tempMenuDish.vItemID != "")
            {
                if (tempMenuDish.getPopUpSelectSizeWithRequestName() == "")
                {
                    if (takeOrderFunction.isPopSelectItemListSize(tempMenuDish,localOrder.vOrderType))
                    {

                        try
                        {
                            itemDisplay itemDisplay4Size = new itemDisplay();
                            double tempHeight = 30;


                            for (int i = 0; i < tempMenuDish.vDishPrice.Count; i++)
                            {


                                if (tempMenuDish.vDishPrice[i] > 0)
                                {
                                    // vIndex and vObjItem both hold the price index i;
                                    // setSelectSize copies vIndex into localSize.
                                    itemDisplay4Size = new itemDisplay(null, "");
                                    itemDisplay4Size.vID = "Delivery";
                                    // Shows the size name in the current language followed by its
                                    // price in local currency.
                                    itemDisplay4Size.vText = (takeOrderFunction.getDishSizeName(i, globalVariable.maskLang)) + "  " + string.Format("{0:C}", tempMenuDish.vDishPrice[i]);
                                    itemDisplay4Size.vItemHeight = tempHeight;
                                    itemDisplay4Size.vIndex = i;
                                    itemDisplay4Size.vBackgroundColorObject = Color.Transparent;
                                    itemDisplay4Size.vObjItem = i;

                                    localListSizeObservableCollection.Add(itemDisplay4Size);
                                }

                            }

                            // Row height of 30 plus 42 for the grid's own space.
                            flvSize.HeightRequest = tempHeight + 42;
                            flvSize.FlowColumnCount = localListSizeObservableCollection.Count;
                        }
                        catch (Exception e)
                        {

                        }

                        setDishSizeLayout(true);
                    }
                }

            }

            // Visibility is finally decided by whether any size entry was added, which overrides
            // the call inside the try.
            if (localListSizeObservableCollection.Count == 0)
            {
                setDishSizeLayout(false);
            }
            else
            {
                setDishSizeLayout(true);
            }

        }

        /// <summary>
        /// Copies a size and quantity into every option group's customComboChoice, then has each
        /// control redraw its items.
        /// </summary>
        void setSizeForAllOption(int initSize, double initQty)
        {
            foreach (itemDisplay item in listButtonLayout)
            {
                customComboChoice comboChoiceObj = (customComboChoice)item.vObjItem;
                comboChoiceObj.vDishSize = initSize;
                comboChoiceObj.vQty = initQty;

            }

            foreach (myUserControlComboChoice2 comboChoiceMyUserControl in listMyUserControlCombo)
            {
                comboChoiceMyUserControl.displayAllItem();
            }
        }

        /// <summary>
        /// Toggles the whole page, not just the buttons, so every control is blocked while
        /// disabled.
        /// </summary>
        void enableButton(bool initIsEnable)
        {
            IsEnabled = initIsEnable;
        }

        /// <summary>
        /// The size title, grid and subtitle are always shown or hidden together.
        /// </summary>
        void setDishSizeLayout(bool initIsContainSize)
        {
            if (!initIsContainSize)
            {
                this.lblNameSize.IsVisible = false;
                this.flvSize.IsVisible = false;
                this.lblNameSizeSubTitle.IsVisible = false;
            }
            else
            {
                this.lblNameSize.IsVisible = true;
                this.flvSize.IsVisible = true;
                this.lblNameSizeSubTitle.IsVisible = true;
            }
        }

        /// <summary>
        /// First has every option control store its selections, then requires a chosen size when
        /// the grid has entries, then at least one selection in each required group. Passing groups
        /// add their selections to listAllSelectChoiceItem in group order. Any failure shows an
        /// alert and returns false.
        /// </summary>
        async Task<bool> isValidAddOrder()
        {

            bool isValid = false;
            listAllSelectChoiceItem = new List<object>();
            // Must run before the loop below, which reads vSelectListItem that these calls fill.
            getAllMyUserControlComboToSelectItems();
            try
            {
                if (localListSizeObservableCollection.Count > 0)
                {
                    if (localIsSetSizeYet == false)
                    {
                        await DisplayAlert(this.msgPleaseSelectASize, "", "Ok");
                        return false;
                    }

                }

                //display combo
                foreach (itemDisplay item in listButtonLayout)
                {
                    customComboChoice localCustomComboChoice = (customComboChoice)item.vObjItem;

                    if (localCustomComboChoice.vIsRequireSelection == true)
                    {
                        if (localCustomComboChoice.vSelectListItem.Count == 0)
                        {
                            // Empties the partly filled list so no selection from a failed check
                            // is kept.
                            listAllSelectChoiceItem = new List<object>();
                            isValid = false;
                            // Names the first required group with no selection, in the current
                            // language.
                            await DisplayAlert("", msgPleaseSelectRequiredOption + Environment.NewLine + msgSelectAMinimumOfOneFrom + " " + localCustomComboChoice.vName[globalVariable.maskLang], "Ok");
                            return false;
                        }
                    }
                    foreach (var selectItem in localCustomComboChoice.vSelectListItem)
                    {
                        listAllSelectChoiceItem.Add(selectItem);
                    }


                }



                isValid = true;
            }
            catch (Exception e)
            {
                isValid = false;
                await DisplayAlert("Is Valid Error", e.ToString(), "Ok");
            }
            return isValid;
        }

        /// <summary>
        /// Has each option control copy its on-screen choices into its customComboChoice.
        /// </summary>
        void getAllMyUserControlComboToSelectItems()
        {
            foreach (myUserControlComboChoice2 obj in listMyUserControlCombo)
            {
                obj.getIntoSelectItem();
            }
        }
        /// <summary>
        /// Walks the selections from last to first and turns each into a sub-dish of the main dish,
        /// a merge into it, or a linked order dish. Quantities multiply: a selection of 2 on a dish
        /// of 3 gives 6. Returns false when the main dish has no ID or an exception occurs, and
        /// true otherwise; addToCart ignores the result.
        /// </summary>
        bool addAllOptionToOrder(ref order initOrder, ref orderDish initOrderDish, menuDish initMenuDish, int initQty, int initSize, List<object> initListAllItemOption)
        {

            double extraOrderDishQty = initQty;
            double extraSubdishPrice = 0;

            int extraOrderDishSize = initSize;
            orderSubDish localOrderSubDish = new orderSubDish();
            menuSubDish localExtraMenuSubDish = new menuSubDish();
            menuDish localExtraMenuDish = new menuDish();
            int intDefaultSize = -1;

            orderDish localOrderDish = new orderDish();

            List<object> listAllChoice = initListAllItemOption;
            orderItemInfo localOrderItemInfo = null;

            try
            {

                // Without a main-dish ID nothing can be linked, so no selection is added.
                if (initOrderDish.vOrderDishID == "")
                {
                    return false;
                }
                for (int i = listAllChoice.Count - 1; i >= 0; i--)
                {
                    localOrderItemInfo = (orderItemInfo)listAllChoice[i];


                    if (localOrderItemInfo.vItemObj is menuSubDish)
                    {
                        localExtraMenuSubDish = (menuSubDish)localOrderItemInfo.vItemObj;
                        if (localExtraMenuSubDish.vItemID != "")
                        {
                            if (localExtraMenuSubDish.vType == (int)defineVariable.subDishType.request)
                            {
                                // For dishes with a pop-up request, the request is merged into the
                                // main dish at the sub-dish's default size, with -1 meaning 5. The
                                // new size stays in extraOrderDishSize for the selections handled
                                // after this one.
                                if (!string.IsNullOrEmpty(initMenuDish.getPopUpSelectSizeWithRequestName().Trim()))
                                {

                                    if (localExtraMenuSubDish.vDefaultSize == -1)
                                    {
                                        extraOrderDishSize = 5;
                                    }
                                    else
                                    {
                                        extraOrderDishSize = localExtraMenuSubDish.vDefaultSize;
                                    }

                                    if (!takeOrderFunction.addNewRequestToMergeToOrderDish(ref initOrder, ref initOrderDish, initMenuDish, localExtraMenuSubDish, extraOrderDishSize))
                                    {

                                    }
                                }
                                else if (localExtraMenuSubDish.getTypeRequest() == (int)defineVariable.typeRequest.mergeDishUseSubDishPrice || localExtraMenuSubDish.getTypeRequest() == (int)defineVariable.typeRequest.mergeDish)
                                {
                                    if (!takeOrderFunction.addNewRequestToMergeToOrderDish(ref initOrder, ref initOrderDish, initMenuDish, localExtraMenuSubDish, extraOrderDishSize))
                                    {

                                    }
                                }
                                else
                                {
                                    // Plain requests are priced at the current size and added as
                                    // type 1 sub-dishes with their own size set to -1.
                                    extraSubdishPrice = takeOrderFunction.getMenuSubItemPrice(localExtraMenuSubDish, (defineVariable.ItemPrice)extraOrderDishSize, initOrder.vOrderType, intDefaultSize);

                                    localOrderSubDish = takeOrderFunction.buildNewSubDish(initOrderDish, localExtraMenuSubDish, localOrderItemInfo.vQty * extraOrderDishQty, extraSubdishPrice, 1, "", -1, extraOrderDishSize);
                                    localOrderSubDish.vSize = -1;
                                    localOrderSubDish.setIsRequireSelectionItem(localOrderItemInfo.vIsRequireSelectionItem);
                                    initOrderDish.addSubDish(localOrderSubDish, "");
                                }

                            }
                            else
                            {
                                // Non-request sub-dishes keep their own type but follow the same
                                // price, quantity and size rules.
                                extraSubdishPrice = takeOrderFunction.getMenuSubItemPrice(localExtraMenuSubDish, (defineVariable.ItemPrice)extraOrderDishSize, initOrder.vOrderType, intDefaultSize);

                                localOrderSubDish = takeOrderFunction.buildNewSubDish(initOrderDish, localExtraMenuSubDish, localOrderItemInfo.vQty * extraOrderDishQty, extraSubdishPrice, localExtraMenuSubDish.vType, "", -1, extraOrderDishSize);
                                localOrderSubDish.vSize = -1;
                                localOrderSubDish.setIsRequireSelectionItem(localOrderItemInfo.vIsRequireSelectionItem);
                                initOrderDish.addSubDish(localOrderSubDish, "");
                            }
                        }
                    }
                    else if (localOrderItemInfo.vItemObj is menuDish)
                    {
                        menuDish extraMenuDish = (menuDish)localOrderItemInfo.vItemObj;

                        // A size of -1 means no size was chosen, so 5 is used to build the linked
                        // dish.
                        int tempSize = extraOrderDishSize;
                        if (tempSize == -1)
                        {
                            tempSize = 5;
                        }

                        // Selected menu dishes become separate order dishes priced at that size
                        // for the order.
                        localOrderDish = takeOrderFunction.buildNewOrderDish(extraMenuDish, localOrderItemInfo.vQty * extraOrderDishQty, (defineVariable.ItemPrice)tempSize, tempSize, "", "", initOrder, defineVariable.currentUser.vID);

                        //Checjing subdish is exist xml _isSubDish = 0
                        if(localOrderDish.isSubDish())
                        {
                            string tempXml = localOrderDish.vComment;

                            if (!initOrderDish.isSubDish())
                            {
                                posCommonApi.updateAndAddFieldForXml(ref tempXml, "parentOrderDishID", initOrderDish.vOrderDishID);
                               
                            }
                            else
                            {
                                posCommonApi.updateAndAddFieldForXml(ref tempXml, "parentOrderDishID", initOrderDish.getParentOrderDishID());
                            }

                            
                            localOrderDish.vComment = tempXml;
                        }

                        // Added to the order with the main dish's ID as the second argument.
                        initOrder.addDish(localOrderDish, initOrderDish.vOrderDishID);
                    }


                }
            }
            catch (Exception e)
            {
                return false;
            }

            return true;
        }

        /// <summary>
        /// Builds the free-text memo sub-dish: the text with a "*: " prefix becomes the item ID and
        /// both dish names, the "*wo*" field is set to "1", and a new ID starting with "s" is
        /// assigned. The item ID is then passed through getItemIDQualifyID, after the names have
        /// already been written.
        /// </summary>
        orderSubDish buildNewSubDishMemo(orderDish initOrderDish, string initItemID, double initQuantity, double initPrice, int initType, string initPrefixComment, int initCookingStyleAction = -1)
        {
            orderSubDish ret = new orderSubDish();
                ret.vOrderDishID = initOrderDish.vOrderDishID;
                ret.vOrderSubDishID = posCommonApi.buildNewID("s", "");
                ret.vItemID = "*: " + initItemID;
                ret.vQuantity = initQuantity;
                ret.vPrice = initPrice;
                // Local time is used for the click time.
                ret.vClickTime = DateTime.Now;
                ret.vType = initType;
                ret.vPrefixComment = initPrefixComment;
                ret.vStatus = "Add";
                ret.vIsDisplaySelect = true;
                ret.vIsCurrentSelect = true;
                string tempComment = ret.vComment;
                posCommonApi.updateAndAddFieldForXml(ref tempComment, "DishName1", ret.vItemID);
                posCommonApi.updateAndAddFieldForXml(ref tempComment, "DishName2", ret.vItemID);
                posCommonApi.updateAndAddFieldForXml(ref tempComment, "*wo*", "1");
                ret.vComment = tempComment;

                ret.vItemID = takeOrderFunction.getItemIDQualifyID(ret.vItemID);

            return ret;

        }

        void displayTotal()
        {
        }

        /// <summary>
        /// Base price is the price at localSize times the quantity, or 0 for pop-up request dishes,
        /// plus each option group's vTotalPrice. Example: price[1] is 8.5, quantity 2 and options
        /// total 3, giving 17 + 3 = 20.
        /// </summary>
        double getTotalPrice()
        {
            double totalPrice1 = 0;
            double totalPrice2 = 0;

            if (!string.IsNullOrEmpty(localMenuDish.getPopUpSelectSizeWithRequestName().Trim()))
            {
                totalPrice1 = 0;
            }
            else
            {
                totalPrice1 = this.localMenuDish.vDishPrice[localSize] * localCurrentQty;
            }


            foreach (itemDisplay item in listButtonLayout)
            {
                customComboChoice comboChoiceObj = (customComboChoice)item.vObjItem;
                totalPrice2 = totalPrice2 + comboChoiceObj.vTotalPrice;
            }


            return totalPrice1 + totalPrice2;
        }

        /// <summary>
        /// Builds the main order dish, clears the order's current selection, and applies at most
        /// one discount: the item discount, then the scheduled discount, then the group discount.
        /// It then adds the dish's fixed combo sub-dishes. addToCart passes localOrder as
        /// initOrder, so both names refer to the same order.
        /// </summary>
        orderDish buildAddNewOrderDishForMenuDish(menuDish initMenuDish, ref order initOrder, double initQty, int initSize, string initUserID)
        {
           
            orderDish localOrderDish = new orderDish();
            double extraSubdishPrice = 0;
            string groupDiscAmountOrPercentage = "";
            bool isOverrideAmount = false;
            bool isBuyNGetNOff = false;
            localOrderDish = takeOrderFunction.buildNewOrderDish(initMenuDish, initQty, (defineVariable.ItemPrice)initSize, initSize, "", "", initOrder, initUserID, false);
            initOrder.clearCurrentSelect();

            // Fixed item discounts are added as a system-discount sub-dish built from
            // vStrItemDiscount and the current user's ID.
            if (initMenuDish.vEnableItemDiscount)
            {
                localOrderDish.vSubDish.Add(takeOrderFunction.buildNewDiscountSubDish(localOrderDish, initMenuDish.vStrItemDiscount, defineVariable.currentUser.vID,((int)defineVariable.typeDiscount.systemDisc).ToString(),"",false,""));
            }
            else if (initMenuDish.vEnableItemScheduleDiscount)
            {
                // Scheduled discounts apply only when takeOrderFunction says the schedule is
                // active for this order.
                if (takeOrderFunction.vIsScheduleItemDisc(localOrder, true, ""))
                {
                    localOrderDish.vSubDish.Add(takeOrderFunction.buildNewDiscountSubDish(localOrderDish, initMenuDish.vStrItemDiscount, "", ((int)defineVariable.typeDiscount.scheduleDisc).ToString(), "", false, ""));
                }
            }
            else if (initMenuDish.vGroupDisc > 0)
            {
                groupDiscAmountOrPercentage = takeOrderFunction.getGroupDiscAmountOrPercentage(localOrder, initMenuDish.vGroupDisc, ref isOverrideAmount, ref isBuyNGetNOff, defineVariable.restaurant.vIsUseCurrentTimeForItemDiscountSchedule);

                // Override means a fixed unit price: the dish price becomes the quantity times the
                // value rounded to 2 places. Example: quantity 2 and "4.256" give 4.26, so the
                // price is 8.52.
                if (isOverrideAmount)
                {
                    localOrderDish.vPrice = localOrderDish.vQuantity * posCommonApi.myMathRound(posCommonApi.Val(groupDiscAmountOrPercentage), 2);
                }
                else if (isBuyNGetNOff)
                {
                    // Buy-N-get-N discounts are set across the whole group in the order: either
                    // removed and rebuilt on the lowest prices, or set for the group directly.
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
                else if (!string.IsNullOrEmpty(groupDiscAmountOrPercentage) && posCommonApi.Val(posCommonApi.getOnlyNumeric(groupDiscAmountOrPercentage)) > 0)
                {
                    localOrderDish.vSubDish.Add(takeOrderFunction.buildNewDiscountSubDish(localOrderDish, groupDiscAmountOrPercentage, "", ((int)defineVariable.typeDiscount.systemDisc).ToString(), "", false, ""));
                }
            }



            if (initMenuDish.vComboSubDish.Count > 0)
            {
                foreach (menuSubDish menuSubDish in initMenuDish.vComboSubDish)
                {
                    // A dish size of -1 or 5 means no specific size, so combo parts are priced at
                    // the dish's default accessory size instead.
                    if (localOrderDish.vSize == -1 || localOrderDish.vSize == 5) 
                    {
                        extraSubdishPrice = takeOrderFunction.getMenuSubItemPrice(menuSubDish, (defineVariable.ItemPrice)takeOrderFunction.getDefaultAccessorySizeforDish(localOrderDish.vItemID), initOrder.vOrderType, -1);
                    }
                    else
                    {
                        extraSubdishPrice = takeOrderFunction.getMenuSubItemPrice(menuSubDish, (defineVariable.ItemPrice)localOrderDish.vSize, initOrder.vOrderType, -1);
                    }
                   
                    // Each combo part is added with quantity 1 and type 0.
                    localOrderDish.vSubDish.Add(takeOrderFunction.buildNewSubDish(localOrderDish, menuSubDish, 1, extraSubdishPrice, 0, "", -1 , -1));

                }
            }

            return localOrderDish;
        }

        /// <summary>
        /// Sets the image height to a percentage of the page width, halved in landscape. Example:
        /// with 60 percent, a 400-wide portrait page gives 240, and an 800-wide landscape page
        /// gives 800 × 30 / 100 = 240.
        /// </summary>
        protected override void OnSizeAllocated(double width, double height)
        {
            base.OnSizeAllocated(width, height);
            if (width > height)
            {
                this.imgDish.HeightRequest = width * (defineVariable.restaurant.vAppSingleDishImageRequestHeightPercentage/2) / 100;
            }
            else
            {
                this.imgDish.HeightRequest = width * defineVariable.restaurant.vAppSingleDishImageRequestHeightPercentage / 100;
            }
        }

        /// <summary>
        /// Selects the size whose price index matches, as a tap would, but reads the colour
        /// straight from the resources and does not check for size-specific options. When no entry
        /// matches, nothing is highlighted and localSize keeps its value.
        /// </summary>
        void setDefaultDishSize(int initSize)
        {
            foreach (itemDisplay item in localListSizeObservableCollection)
            {
                if (item.vIndex == initSize)
                {
                    item.vBackgroundColorObject = (Color)Application.Current.Resources["selectionColor"];
                    localSize = item.vIndex;
                    localIsSetSizeYet = true;
                    displayTotal();

                }
                else
                {
                    item.vBackgroundColorObject = Color.Transparent;
                }
            }
          

        }
    }
}

/*
 * Xamarin.Forms modal page that shows one menu dish and lets the customer pick a size, a quantity,
 * option choices and a free-text instruction, then adds the result to the shared order.
 * OnAppearing takes the tapped dish from a list passed in BindingContext and calls showFormAsync,
 * which fills the header, builds the size tiles and rebuilds the option controls through
 * loadAllOption. Size taps, the plus and minus buttons and typing in the quantity box all end in
 * displayTotal, which pushes the current size and quantity into every choice and re-sums the
 * price. Add To Cart validates the size and required choices, builds the order dish with its
 * discounts and combo sub dishes, and attaches the memo and the selected options. It rolls all of
 * them back if a minimum item amount is not met. localSize, localCurrentQty, listButtonLayout and
 * listAllSelectChoiceItem are shared between these steps, so validation must fill
 * listAllSelectChoiceItem before addAllOptionToOrder reads it.
 */
using DLToolkit.Forms.Controls;
using velmeTia;
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Threading.Tasks;
using Xamarin.Essentials;
using Xamarin.Forms;
using Xamarin.Forms.Xaml;
using static velmeTia.defineVariable;

namespace solvaRa.Views
{
    [XamlCompilation(XamlCompilationOptions.Compile)]
    public partial class PageItemDetail : ContentPage
    {
        /// <summary>
        /// Dish list handed in through BindingContext; OnAppearing reads the dish to show from it
        /// at globalVariable.currentDisplayDishIndex.
        /// </summary>
        public ObservableCollection<itemDisplay> listCurrentMenuDishItemDisplay = new ObservableCollection<itemDisplay>();
        /// <summary>
        /// Position of the shown dish in listCurrentMenuDishItemDisplay, copied from
        /// globalVariable.currentDisplayDishIndex.
        /// </summary>
        int localCurrentIndex = -1;
        /// <summary>
        /// Display entry of the tapped dish; displayDish reads the large image URL and the food
        /// type description from here, not from localMenuDish.
        /// </summary>
        itemDisplay localItemDisplay = new itemDisplay();
        /// <summary>
        /// Menu dish being ordered; every price, size and option lookup on this page reads it, so
        /// showFormAsync must set it before any of them runs.
        /// </summary>
        menuDish localMenuDish = new menuDish();
        /// <summary>
        /// Order that receives the new dish; addToCart and the discount logic change it in place.
        /// </summary>
        order localOrder = new order();
        string localUserID = "";
        string msgDoNotHavePrivilege = "You do not have privilege";
        string msgEnterPrice = "Please Enter the Price";
        string msgOutOfStock = "Out of Stock";
        string msgTheSystemDoesNotAllow = "The System does not allow.";

        /// <summary>
        /// Memo section texts; changeLangForForm swaps them and loadAllOption reads them when it
        /// builds the labels, so the language must be applied first.
        /// </summary>
        string msgAnySpecialInstruction = "Any Special Instructions?";
        string msgDescriptionExample = "Eg. No Salt. (Add food items like Shrimp via option above)";

        /// <summary>
        /// Validation messages shown by isValidAddOrder, also swapped by changeLangForForm.
        /// </summary>
        string msgPleaseSelectRequiredOption = "Please select required options:";
        string msgSelectAMinimumOfOneFrom = "Select a minimum of 1 from";
        string msgPleaseSelectASize = "Please select a size";

        /// <summary>
        /// Set to true only after a dish passes every check in addToCart, just before the page
        /// closes.
        /// </summary>
        bool localIsAddNewDish = false;
        bool localIsReturnMode = false;

        /// <summary>
        /// Whole-number quantity kept in step with txtQty by setCurrentQty; it can become 0 when 0
        /// is typed, which addToCart orders as 1.
        /// </summary>
        double localCurrentQty = 1;
        /// <summary>
        /// One itemDisplay per option control, each wrapping a customComboChoice in vObjItem;
        /// validation and pricing walk this list in display order.
        /// </summary>
        List<itemDisplay> listButtonLayout = new List<itemDisplay>();
        /// <summary>
        /// Option controls that setSizeForAllOption redraws after each size or quantity change.
        /// </summary>
        List<myUserControlComboChoice> listMyUserControlCombo = new List<myUserControlComboChoice>();
        double localTotalPrice = 0;
        /// <summary>
        /// Index into vDishPrice for the chosen size; starts at 5, the same default showFormAsync
        /// uses, and is replaced by a size tile's vIndex.
        /// </summary>
        int localSize = 5;

        int localDefautlHeightForGBQuantity = 94; // go back, minus , add and order now;
        int localDefaultHeightForFlowLayout = 572;
        int localDefaultTopForFlowLayout = 104;

        /// <summary>
        /// True once a size tile was tapped or a default size matched a tile; isValidAddOrder
        /// blocks adding while size tiles are shown and this is false.
        /// </summary>
        bool localIsSetSizeYet = false;
        /// <summary>
        /// Selected option objects (menuSubDish or menuDish) gathered by isValidAddOrder and
        /// consumed by addAllOptionToOrder.
        /// </summary>
        List<object> listAllSelectChoiceItem = new List<object>();

        /// <summary>
        /// Free-text instruction field built in code rather than XAML; the same instance is cleared
        /// and re-added each time loadAllOption rebuilds the options.
        /// </summary>
        Entry txtDescription = new Entry();

        /// <summary>
        /// Text, image and show-text settings for the four system buttons, filled by
        /// initialSystemControl.
        /// </summary>
        public itemDisplay localGoBackImgButton = new itemDisplay();
        public itemDisplay localMinusImageButton = new itemDisplay();
        public itemDisplay localAddImageButton = new itemDisplay();
        public itemDisplay localOrderNowImgButton = new itemDisplay();
        /// <summary>
        /// Size tiles bound to flvSize; each tile's vIndex is the vDishPrice index that it prices.
        /// </summary>
        public ObservableCollection<itemDisplay> localListSizeObservableCollection = new ObservableCollection<itemDisplay>();
        /// <summary>
        /// Set once options were built from a size-based automatic request or accessory, so later
        /// size changes rebuild the options even when the new size has none.
        /// </summary>
        bool localIsUseAutoBySize = false;
        /// <summary>
        /// Highlight for the picked size tile; the constructor replaces Pink with the app's
        /// selectionColor resource.
        /// </summary>
        Color localSelectionColor { get; set; } = Color.Pink;
        /// <summary>
        /// Wires the controls once; the dish itself is loaded later in OnAppearing, because the
        /// dish list arrives through BindingContext.
        /// </summary>
        public PageItemDetail()
        {
            globalVariable.setPageSetting(this);          
            InitializeComponent();
            Xamarin.Forms.PlatformConfiguration.iOSSpecific.Page.SetUseSafeArea(On<Xamarin.Forms.PlatformConfiguration.iOS>(), true);

            localSelectionColor = (Color)App.Current.Resources["selectionColor"];

            // Typing in the quantity box goes through the same limit and total logic as the plus
            // and minus buttons.
            txtQty.TextChanged += TxtQty_TextChanged;
            txtQty.Keyboard = Keyboard.Numeric;

            imgBtnGoBack.itemClick += ImgBtnGoBack_itemClick;
            imgBtnOrderNow.itemClick += ImgBtnOrderNow_itemClick;
            imgBtnAdd.itemClick += ImgBtnAdd_itemClick;
            imgBtnMinus.itemClick += ImgBtnMinus_itemClick;

            // FlowListView is initialized before flvSize is configured.
            FlowListView.Init();
            flvSize.FlowItemsSource = localListSizeObservableCollection;
            flvSize.FlowItemTapped += FlvSize_FlowItemTapped;
            // Starting column count; displayItemSize resets it to the number of size tiles shown.
            flvSize.FlowColumnCount = 5;

            // Caps the special instruction memo at 45 characters.
            txtDescription.MaxLength = 45;

            // Tapping the dish image is handled by PageFullImage.imageTapped.
            TapGestureRecognizer tempImageTap = new TapGestureRecognizer();
            tempImageTap.Tapped += PageFullImage.imageTapped;
            imgDish.GestureRecognizers.Add(tempImageTap);
        }

        /// <summary>
        /// Disables the size list while the tapped size is applied and re-enables it afterwards.
        /// </summary>
        private void FlvSize_FlowItemTapped(object sender, ItemTappedEventArgs e)
        {
            flvSize.IsEnabled = false;
            itemDisplay initItemDisplay = (itemDisplay)e.Item;
            setSelectSize(initItemDisplay);
            flvSize.IsEnabled = true;

        }

        /// <summary>
        /// Highlights the tapped tile and clears every other tile, stores its vIndex as localSize
        /// and recalculates the total; tapping the tile with vIndex 3, for example, makes
        /// vDishPrice[3] the base price. The size-based automatic options are checked only after
        /// the loop, once localSize holds the new size.
        /// </summary>
        private void setSelectSize(itemDisplay initItemDisplay)
        {
            foreach (itemDisplay tempItem in localListSizeObservableCollection)
            {
                if (tempItem == initItemDisplay)
                {
                    tempItem.vBackgroundColorObject = localSelectionColor;
                    localSize = tempItem.vIndex;
                    localIsSetSizeYet = true;
                    displayTotal();
                }
                else
                {
                    tempItem.vBackgroundColorObject = Color.Transparent;
                }
            }

            displayAutoSubDishBySize(); // Add this for some chain store auto sub dish by size which had auto request or accessory.


        }

        /// <summary>
        /// Rebuilds the option controls when the chosen size has an automatic request (third
        /// argument 1) or accessory (third argument 0) food type, the same checks loadAllOption
        /// makes. If neither applies but an earlier size used them, it also rebuilds so those
        /// options disappear.
        /// </summary>
        private void displayAutoSubDishBySize()
        {
            bool requestAuto = takeOrderFunction.isAutoSubDishBySize(localMenuDish.vXmlDish, localSize, 1);
            bool accessoryAuto = takeOrderFunction.isAutoSubDishBySize(localMenuDish.vXmlDish, localSize, 0);

            if (requestAuto || accessoryAuto)
            {
                localIsUseAutoBySize = true;
                loadAllOption();
                return;
            }

            if (localIsUseAutoBySize)
            {
                loadAllOption();
            }
        }

        /// <summary>
        /// Lowers the quantity by one but never below 1, so 4 becomes 3 and 1 stays 1; the total is
        /// recalculated either way.
        /// </summary>
        private void ImgBtnMinus_itemClick(object sender, EventArgs e)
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
        /// Raises the quantity by one up to restaurant.vSelfOrderOrderQuantityLimitPerItem; with a
        /// limit of 10, 9 becomes 10, and pressing again at 10 keeps 10 and shows the limit alert.
        /// </summary>
        private void ImgBtnAdd_itemClick(object sender, EventArgs e)
        {
            double tempQty = posCommonApi.Val(txtQty.Text);
            if ((tempQty + 1) > restaurant.vSelfOrderOrderQuantityLimitPerItem)
            {
                setCurrentQty(restaurant.vSelfOrderOrderQuantityLimitPerItem);
                // The alert is not awaited, so the total below is refreshed while it is still
                // open.
                DisplayAlert("Limit Quanity", "The system does not allow order more than " + restaurant.vSelfOrderOrderQuantityLimitPerItem.ToString() + " quantity within the order.", "Ok");
            }
            else
            {
                tempQty++;
                setCurrentQty(tempQty);
            }
            displayTotal();
        }

        /// <summary>
        /// Button handler; all of the work and error reporting happen inside addToCart.
        /// </summary>
        private async void ImgBtnOrderNow_itemClick(object sender, EventArgs e)
        {
            await addToCart();
        }

        /// <summary>
        /// Turns the current selections into order lines. The steps run in this order: stock check,
        /// validation (which fills listAllSelectChoiceItem), main dish with discounts, memo,
        /// selected options, then the minimum-amount check that can undo them. The page closes only
        /// on success; on every early return it is re-enabled and stays open.
        /// </summary>
        private async Task addToCart()
        {
            // Checked first, so an out-of-stock dish never reaches the size or option prompts.
            if (localMenuDish.vIsOutOfStock)
            {
                await DisplayAlert("Out of stock", "The Item was out of stock", "Ok");
                enableButton(true);
                return;
            }

            enableButton(false);
            // Validate the data & Add Option to the local order temp
            if (!await isValidAddOrder()) // user required information before, cannot cancel this			   
            {
                enableButton(true);
                return;
            }

            try
            {
                // A quantity of 0, for example typed into txtQty, is ordered as 1.
                if (localCurrentQty <= 0)
                {
                    localCurrentQty = 1;
                }

                // Builds the main dish with any item, schedule or group discount and the combo sub
                // dishes already attached.
                orderDish localOrderDish = buildAddNewOrderDishForMenuDish(localMenuDish, ref localOrder, localCurrentQty, localSize, defineVariable.currentUser.vID);

                // An empty vOrderDishID means no dish was built; nothing is added and the page
                // stays open.
                if (localOrderDish.vOrderDishID != "")
                {
                    localOrder.addDish(localOrderDish, "");

                    // The memo is stored upper-case as its own sub dish, so "no salt" becomes "NO
                    // SALT", with the dish quantity and a price of 0.
                    if (!String.IsNullOrEmpty(txtDescription.Text.Trim()))
                    {
                        orderSubDish localSubDish = buildNewSubDishMemo(localOrderDish, txtDescription.Text.ToUpper(), localCurrentQty, 0, 1, "");
                        localSubDish.vIsCurrentSelect = false;
                        localOrderDish.vIsDisplaySelect = false;//display this as memo so need to re-direct the main state is display

                        localOrderDish.addSubDish(localSubDish, "");
                    }

                    // Snapshot of the order lines before options are added, because
                    // addAllOptionToOrder can add option dishes as separate order lines.
                    List<orderDish> tempDishBeforeOption = new List<orderDish>(localOrder.vDish);
                    addAllOptionToOrder(ref localOrder, ref localOrderDish, localMenuDish, (int)localCurrentQty, localSize, listAllSelectChoiceItem);

                    // Special Request : Validate the item by menu dish mini required amount.
                    if (localOrderDish.getMiniRequireAmountForItem() > 0 && !localOrderDish.isValidForMiniRequireAmountForItem(localOrderDish.getMiniRequireAmountForItem()))
                    {
                        // The main dish was added before the snapshot, so it is in it and must be
                        // removed explicitly; RemoveAll then drops every line that the options
                        // added.
                        localOrder.vDish.Remove(localOrderDish);
                        localOrder.vDish.RemoveAll(x => !tempDishBeforeOption.Contains(x));
                        // The required amount is formatted as currency in the current culture.
                        string message = "The item required minimum amount: " + string.Format("{0:C}", localOrderDish.getMiniRequireAmountForItem());
                        // Show errorMessage
                        await DisplayAlert("Minimum Amount", message, "Ok");
                        enableButton(true);
                        return;
                    }
                    localIsAddNewDish = true;
                    // Reached only after the dish, memo and options were all added and the minimum
                    // amount check passed.
                    closeForm();
                }
                enableButton(true);
            }
            catch (Exception e)
            {
                // Any exception while building re-enables the page and shows the exception text to
                // the user.
                enableButton(true);
                await DisplayAlert("Add To Cart Error", e.ToString(), "Ok");
            }
        }

        /// <summary>
        /// Closes without touching the order; localIsAddNewDish stays false.
        /// </summary>
        private void ImgBtnGoBack_itemClick(object sender, EventArgs e)
        {
            enableButton(false);
            closeForm();
            enableButton(true);
        }

        /// <summary>
        /// Acts only once the dish has price entries; it clamps typed values to the per-item limit
        /// and keeps the field a whole number.
        /// </summary>
        private void TxtQty_TextChanged(object sender, TextChangedEventArgs e)
        {
            if (localMenuDish.vDishPrice.Count > 0)
            {
                double tempQty = posCommonApi.Val(txtQty.Text);
                if (tempQty > restaurant.vSelfOrderOrderQuantityLimitPerItem)
                {
                    setCurrentQty(restaurant.vSelfOrderOrderQuantityLimitPerItem);
                    DisplayAlert("Limit Quanity", "The system does not allow order more than " + restaurant.vSelfOrderOrderQuantityLimitPerItem.ToString() + " quantity within the order.", "Ok");
                }
                else
                {
                    // setCurrentQty truncates, so "2.7" becomes 2; writing "2" back changes the
                    // text and raises this handler again with the integer value.
                    setCurrentQty(tempQty);
                }

                displayTotal();
            }
        }

        /// <summary>
        /// Single place that writes the quantity: the field text and localCurrentQty both get the
        /// value truncated to an int, so the two always agree.
        /// </summary>
        private void setCurrentQty(double initQty)
        {
            txtQty.Text = ((int)initQty).ToString();
            localCurrentQty = (int)initQty;
        }

        private void CboSize_SelectedIndexChanged(object sender, EventArgs e)
        {
        }

        /// <summary>
        /// Expects the page to have been pushed modally; the pop is not awaited.
        /// </summary>
        private void closeForm()
        {
            Navigation.PopModalAsync();
        }

        /// <summary>
        /// Builds the option controls in display order: size-with-request popup, automatic request,
        /// automatic accessories, automatic dishes, additional options, the memo entry and related
        /// dish choices. Each choice loads its item list from the server in turn, and the page
        /// stays disabled until all of them are loaded. Being async void, callers resume at its
        /// first await and the lists fill in later.
        /// </summary>
        async private void loadAllOption()
        {

            myUserControlComboChoice tempMyUserControlComboChoice = new myUserControlComboChoice();
            // Local variable with the same name as the field; it shadows localItemDisplay, so
            // building options never replaces the displayed dish's entry.
            itemDisplay localItemDisplay = new itemDisplay();
            customComboChoice localCustomUserChoiceOption = new customComboChoice();

            enableButton(false);
            // listButtonLayout and the stack are rebuilt from scratch on each call; txtDescription
            // is re-added further down.
            listButtonLayout.Clear();
            stackLayoutAllOption.Children.Clear();

            //Popup Select Item By Size
            string tempFtid = localMenuDish.getPopUpSelectSizeWithRequestName();
            // A size-with-request food type turns the size choice into a required single-selection
            // request list; displayItemSize then shows no size tiles and getTotalPrice takes no
            // base price from vDishPrice.
            if (!string.IsNullOrEmpty(tempFtid))
            {
                menuFoodType tempMenuFooType = takeOrderFunction.getMenuSubDishFoodTypeID(tempFtid);
                localItemDisplay = new itemDisplay();
                localCustomUserChoiceOption = new customComboChoice();
                localCustomUserChoiceOption.vLocalOrder = localOrder;
                localCustomUserChoiceOption.vIsPopUpSelectSizeWithRequest = true;
                localCustomUserChoiceOption.vName[(int)Language.name1] = tempMenuFooType.vFoodTypeName[(int)Language.name1];
                localCustomUserChoiceOption.vName[(int)Language.name2] = tempMenuFooType.vFoodTypeName[(int)Language.name2];
                localCustomUserChoiceOption.vDescription = tempMenuFooType.getDescription();
                localCustomUserChoiceOption.vMenuDish = localMenuDish;
                localCustomUserChoiceOption.vObj = tempMenuFooType;
                localCustomUserChoiceOption.vComboList = await globalVariable.posWcf.getRequestItemByFoodTypeForWeb(tempFtid);
                localCustomUserChoiceOption.vIsRequireSelection = true;
                localCustomUserChoiceOption.vIsMultiSelection = false;
                // The size is copied at build time; setSizeForAllOption keeps it current
                // afterwards.
                localCustomUserChoiceOption.vDishSize = localSize;

                localItemDisplay.vObjItem = localCustomUserChoiceOption;

                tempMyUserControlComboChoice = new myUserControlComboChoice();
                tempMyUserControlComboChoice.initialLayoutButton(localItemDisplay);
                listButtonLayout.Add(localItemDisplay);
                stackLayoutAllOption.Children.Add(tempMyUserControlComboChoice);
                listMyUserControlCombo.Add(tempMyUserControlComboChoice);
            }


            // Request
            bool isAutoRequest = false;
            string auto_ftRequest = "";

            bool requestAutoBySize = takeOrderFunction.isAutoSubDishBySize(localMenuDish.vXmlDish, localSize, 1);

            // A size-specific automatic request takes precedence over the dish's fixed vRequestFT
            // and also sets localIsUseAutoBySize, so displayAutoSubDishBySize rebuilds on later
            // size changes.
            if (localMenuDish.vIsAutoRequest || requestAutoBySize)
            {
                isAutoRequest = true;

                if (requestAutoBySize)
                {
                    localIsUseAutoBySize = true;
                    auto_ftRequest = takeOrderFunction.getSubFtBySizeForMenuDish(localMenuDish.vXmlDish, localSize, 1);
                }
                else
                {
                    auto_ftRequest = localMenuDish.vRequestFT;
                }
            }

            if (isAutoRequest)
            {
                menuFoodType tempMenuFooType = takeOrderFunction.getMenuSubDishFoodTypeID(auto_ftRequest);
                localItemDisplay = new itemDisplay();
                localCustomUserChoiceOption = new customComboChoice();
                localCustomUserChoiceOption.vLocalOrder = localOrder;
                localCustomUserChoiceOption.vName[(int)Language.name1] = tempMenuFooType.vFoodTypeName[(int)Language.name1];
                localCustomUserChoiceOption.vName[(int)Language.name2] = tempMenuFooType.vFoodTypeName[(int)Language.name2];
                localCustomUserChoiceOption.vDescription = tempMenuFooType.getDescription();
                localCustomUserChoiceOption.vMenuDish = localMenuDish;
                localCustomUserChoiceOption.vObj = tempMenuFooType;
                localCustomUserChoiceOption.vComboList = await globalVariable.posWcf.getRequestItemByFoodTypeForWeb(auto_ftRequest);
                localCustomUserChoiceOption.vIsRequireSelection = true;
                localCustomUserChoiceOption.vIsMultiSelection = false;
                localCustomUserChoiceOption.vDishSize = localSize;

                localItemDisplay.vObjItem = localCustomUserChoiceOption;

                tempMyUserControlComboChoice = new myUserControlComboChoice();
                tempMyUserControlComboChoice.initialLayoutButton(localItemDisplay);
                listButtonLayout.Add(localItemDisplay);
                stackLayoutAllOption.Children.Add(tempMyUserControlComboChoice);
                listMyUserControlCombo.Add(tempMyUserControlComboChoice);
            }

            // Accessory
            bool isAutoAccessory = false;
            string auto_ftAccessory = "";
            bool accessoryAutoBySize = takeOrderFunction.isAutoSubDishBySize(localMenuDish.vXmlDish, localSize, 0);

            if (localMenuDish.vIsAutoAccessory || accessoryAutoBySize)
            {
                isAutoAccessory = true;
                if (accessoryAutoBySize)
                {
                    localIsUseAutoBySize = true;
                    auto_ftAccessory = takeOrderFunction.getSubFtBySizeForMenuDish(localMenuDish.vXmlDish, localSize, 0);
                }
                else
                {
                    auto_ftAccessory = localMenuDish.vAccessoryFT;
                }
            }

            if (isAutoAccessory)
            {
                // The accessory food type value can hold several IDs separated by commas; each
                // gets its own required control, so "A,B" gives two.
                string[] strArray_ftAccessory = auto_ftAccessory.Split(",".ToCharArray());
                foreach (string item in strArray_ftAccessory)
                {
                    menuFoodType tempMenuFooType = takeOrderFunction.getMenuSubDishFoodTypeID(item);
                    localItemDisplay = new itemDisplay();
                    localCustomUserChoiceOption = new customComboChoice();
                    localCustomUserChoiceOption.vLocalOrder = localOrder;
                    localCustomUserChoiceOption.vName[(int)Language.name1] = tempMenuFooType.vFoodTypeName[(int)Language.name1];
                    localCustomUserChoiceOption.vName[(int)Language.name2] = tempMenuFooType.vFoodTypeName[(int)Language.name2];
                    localCustomUserChoiceOption.vDescription = tempMenuFooType.getDescription();
                    localCustomUserChoiceOption.vMenuDish = localMenuDish;
                    localCustomUserChoiceOption.vObj = tempMenuFooType;
                    localCustomUserChoiceOption.vComboList = await globalVariable.posWcf.getAccessoryItemByFoodTypeForWeb(item);
                    localCustomUserChoiceOption.vIsRequireSelection = true;
                    localCustomUserChoiceOption.vIsMultiSelection = false;
                    localCustomUserChoiceOption.vDishSize = localSize;

                    localItemDisplay.vObjItem = localCustomUserChoiceOption;

                    tempMyUserControlComboChoice = new myUserControlComboChoice();
                    tempMyUserControlComboChoice.initialLayoutButton(localItemDisplay);
                    listButtonLayout.Add(localItemDisplay);
                    stackLayoutAllOption.Children.Add(tempMyUserControlComboChoice);
                    listMyUserControlCombo.Add(tempMyUserControlComboChoice);
                }


            }

            // Automatic dishes list menu dishes rather than sub dishes, so their choices become
            // separate order lines in addAllOptionToOrder.
            if (localMenuDish.vIsAutoDish)
            {
                string[] strArray_ftID = localMenuDish.vAutoDishFtID.Split(",".ToCharArray());
                foreach (string item in strArray_ftID)
                {
                    menuFoodType tempMenuFooType = takeOrderFunction.getMenuDishFoodTypeByID(item);
                    localItemDisplay = new itemDisplay();
                    localCustomUserChoiceOption = new customComboChoice();
                    localCustomUserChoiceOption.vLocalOrder = localOrder;

                    localCustomUserChoiceOption.vName[(int)Language.name1] = tempMenuFooType.vFoodTypeName[(int)Language.name1];
                    localCustomUserChoiceOption.vName[(int)Language.name2] = tempMenuFooType.vFoodTypeName[(int)Language.name2];
                    localCustomUserChoiceOption.vDescription = tempMenuFooType.getDescription();
                    localCustomUserChoiceOption.vMenuDish = localMenuDish;

                    localCustomUserChoiceOption.vObj = tempMenuFooType;

                    localCustomUserChoiceOption.vComboList = await globalVariable.posWcf.getMenuDishItemByFoodTypeForWeb(item, true);
                    localCustomUserChoiceOption.vIsRequireSelection = true;
                    localCustomUserChoiceOption.vIsMultiSelection = false;
                    localCustomUserChoiceOption.vDishSize = localSize;

                    localItemDisplay.vObjItem = localCustomUserChoiceOption;

                    tempMyUserControlComboChoice = new myUserControlComboChoice();
                    tempMyUserControlComboChoice.initialLayoutButton(localItemDisplay);
                    listButtonLayout.Add(localItemDisplay);
                    stackLayoutAllOption.Children.Add(tempMyUserControlComboChoice);
                    listMyUserControlCombo.Add(tempMyUserControlComboChoice);

                }
            }

            // Additional Options
            List<returnData> listAdditionOption = takeOrderFunction.getListAddtionOptional(localMenuDish.getAdditionalOptions());
            // Unlike the automatic sections, the required, multi-selection and quantity-limit
            // settings come from each returnData entry, and so does the description.
            foreach (returnData additionOptionItem in listAdditionOption)
            {
                menuFoodType tempMenuFooType = takeOrderFunction.getMenuSubDishFoodTypeID(additionOptionItem.vFoodTypeId);
                localItemDisplay = new itemDisplay();
                localCustomUserChoiceOption = new customComboChoice();
                localCustomUserChoiceOption.vLocalOrder = localOrder;
                localCustomUserChoiceOption.vName[(int)Language.name1] = tempMenuFooType.vFoodTypeName[(int)Language.name1];
                localCustomUserChoiceOption.vName[(int)Language.name2] = tempMenuFooType.vFoodTypeName[(int)Language.name2];
                localCustomUserChoiceOption.vDescription = additionOptionItem.vDescription;
                localCustomUserChoiceOption.vMenuDish = localMenuDish;
                localCustomUserChoiceOption.vObj = tempMenuFooType;
                localCustomUserChoiceOption.vComboList = await globalVariable.posWcf.getRequestItemByFoodTypeForWeb(additionOptionItem.vFoodTypeId);
                localCustomUserChoiceOption.vIsRequireSelection = additionOptionItem.vIsRequireSelection;
                localCustomUserChoiceOption.vDishSize = localSize;
                localCustomUserChoiceOption.vLimitedQty = additionOptionItem.vLimitedQty;
                localCustomUserChoiceOption.vIsMultiSelection = additionOptionItem.vIsMultiSelection;

                localItemDisplay.vObjItem = localCustomUserChoiceOption;

                tempMyUserControlComboChoice = new myUserControlComboChoice();
                tempMyUserControlComboChoice.initialLayoutButton(localItemDisplay);
                listButtonLayout.Add(localItemDisplay);
                stackLayoutAllOption.Children.Add(tempMyUserControlComboChoice);
                listMyUserControlCombo.Add(tempMyUserControlComboChoice);
            }

            // Memo
            txtDescription.Text = "";            
            // The memo section is left out when the restaurant disallows self-entered requests;
            // addToCart then sees empty text and adds no memo.
            if (!defineVariable.restaurant.vSelfOrderDoNotAllowSelfInputRequest)
            {
                Label lblAnySpecialInstruction = new Label();
                lblAnySpecialInstruction.Text = msgAnySpecialInstruction;
                stackLayoutAllOption.Children.Add(lblAnySpecialInstruction);

                Label lblDescriptionExample = new Label();
                lblDescriptionExample.Text = msgDescriptionExample;
                lblDescriptionExample.TextColor = lblPrice.TextColor;
                stackLayoutAllOption.Children.Add(lblDescriptionExample);

                // Cleared on every rebuild, so a size change that rebuilds the options also drops
                // any typed instructions.
                txtDescription.Text = "";
                txtDescription.Placeholder = "Enter Special Instructions Here";
                stackLayoutAllOption.Children.Add(txtDescription);
            }

            // User additional choice
            List<returnData> listAdditionOptionRelatedDish = takeOrderFunction.getListAddtionRelatedDish(localMenuDish.getAdditionalRelatedDishFt());
            // Related dish choices come after the memo; like automatic dishes they are menu dishes
            // and become separate order lines.
            foreach (returnData additionOptionRelatedDish in listAdditionOptionRelatedDish)
            {
                menuFoodType tempMenuFooType = takeOrderFunction.getMenuDishFoodTypeByID(additionOptionRelatedDish.vFoodTypeId);
                localItemDisplay = new itemDisplay();
                localCustomUserChoiceOption = new customComboChoice();
                localCustomUserChoiceOption.vLocalOrder = localOrder;
                localCustomUserChoiceOption.vName[(int)Language.name1] = tempMenuFooType.vFoodTypeName[(int)Language.name1];
                localCustomUserChoiceOption.vName[(int)Language.name2] = tempMenuFooType.vFoodTypeName[(int)Language.name2];
                localCustomUserChoiceOption.vDescription = additionOptionRelatedDish.vDescription;
                localCustomUserChoiceOption.vMenuDish = localMenuDish;
                localCustomUserChoiceOption.vObj = tempMenuFooType;
                localCustomUserChoiceOption.vIsMultiSelection = additionOptionRelatedDish.vIsMultiSelection;
                localCustomUserChoiceOption.vComboList = await globalVariable.posWcf.getMenuDishItemByFoodTypeForWeb(additionOptionRelatedDish.vFoodTypeId, true);
                localCustomUserChoiceOption.vIsRequireSelection = additionOptionRelatedDish.vIsRequireSelection;
                localCustomUserChoiceOption.vDishSize = localSize;
                localCustomUserChoiceOption.vLimitedQty = additionOptionRelatedDish.vLimitedQty;

                localItemDisplay.vObjItem = localCustomUserChoiceOption;

                tempMyUserControlComboChoice = new myUserControlComboChoice();
                tempMyUserControlComboChoice.initialLayoutButton(localItemDisplay);
                listButtonLayout.Add(localItemDisplay);
                stackLayoutAllOption.Children.Add(tempMyUserControlComboChoice);
                listMyUserControlCombo.Add(tempMyUserControlComboChoice);
            }
            // Re-enabled only after every awaited list has loaded.
            enableButton(true);
        }

        /// <summary>
        /// Loads a dish into the page: stores the order, the dish and the starting size, resets the
        /// size flag, applies the language and fills the header and size tiles. It then starts the
        /// option build and resets the quantity to 1. The returned flag is the false set here,
        /// because adding happens later in addToCart.
        /// </summary>
        public bool showFormAsync(ref order initOrder, menuDish initMenuDish, int initDishSize = 5)
        {
            localOrder = initOrder;

            localIsSetSizeYet = false;
            localSize = initDishSize;
            localMenuDish = initMenuDish;

            // Must run before loadAllOption, which reads the message texts when it builds the memo
            // labels.
            changeLangForForm(globalVariable.maskLang);

            localIsAddNewDish = false;
            displayDish();

            // Not awaited; the quantity and total below run while option lists may still be
            // loading.
            loadAllOption();

            setCurrentQty(1);
            displayTotal();

            return localIsAddNewDish;
        }

        /// <summary>
        /// Fills name, price, description, spicy icon and size tiles from localMenuDish, and the
        /// food type description and image from the tapped list entry in localItemDisplay.
        /// </summary>
        private void displayDish()
        {
            if (restaurant.vIsUseDualName)
            {
                // With dual names enabled, getItemNameForDualName builds the label from all of the
                // dish's names plus the one in the current language.
                lblDishName.Text = globalVariable.getItemNameForDualName(localMenuDish.vDishName, localMenuDish.vDishName[globalVariable.maskLang]);
            }
            else
            {
                lblDishName.Text = localMenuDish.vDishName[globalVariable.maskLang];
            }

            lblPrice.Text = takeOrderFunction.getDishPriceForClient(localMenuDish, localOrder.vOrderType, (Language)globalVariable.maskLang);
            lblDescription.Text = localMenuDish.vIntroduction;

            if (localItemDisplay.vDishMenuFoodType != null)
            {
                lblFoodTypeDescription.Text = localItemDisplay.vDishMenuFoodType.getDescription();
                lblFoodTypeDescription.IsVisible = true;
            }

            // Open-price dishes show no price.
            if (localMenuDish.vIsOpenPrice)
            {
                lblPrice.Text = "";
            }

            // An empty URL hides the image instead of showing an empty frame.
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
            // Preselects the dish's default size; if no tile has that index, nothing is
            // highlighted and the customer must still pick a size.
            if (localMenuDish.vIsUseDefaultPrice)
            {
                setDefaultDishSize(localMenuDish.vDefaultSize);
            }
        }

        /// <summary>
        /// Reloads the dish only when BindingContext holds the dish list; setting it to false
        /// afterwards keeps later appearances of this page from reloading and resetting the
        /// selections.
        /// </summary>
        protected override void OnAppearing()
        {
            base.OnAppearing();
            enableButton(true);

            initialSystemControl();
            if (BindingContext is ObservableCollection<itemDisplay>)
            {
                listCurrentMenuDishItemDisplay = (ObservableCollection<itemDisplay>)BindingContext;
                localCurrentIndex = globalVariable.currentDisplayDishIndex;
                localItemDisplay = listCurrentMenuDishItemDisplay[globalVariable.currentDisplayDishIndex];

                // The shared globalVariable.currentOrder is passed by reference and becomes
                // localOrder.
                showFormAsync(ref globalVariable.currentOrder, (menuDish)localItemDisplay.vObjItem);
            }

            BindingContext = false;
            displayTotal();
        }

        /// <summary>
        /// Sets the text, image and show-text flag for Cancel, Subtract, Add and Add To Cart, on
        /// every appearance.
        /// </summary>
        private void initialSystemControl()
        {
            try
            {
                localGoBackImgButton.vText = "Cancel";
                localGoBackImgButton.vIsShowText = restaurant.vClientMobileSystemButtonIsShowText;
                localGoBackImgButton.vUrlImage = "cancel.png";
                imgBtnGoBack.setData(localGoBackImgButton);

                localMinusImageButton.vText = "Subtract";
                localMinusImageButton.vIsShowText = restaurant.vClientMobileSystemButtonIsShowText;
                localMinusImageButton.vUrlImage = "minusQty.png";
                imgBtnMinus.setData(localMinusImageButton);

                localAddImageButton.vText = "Add";
                localAddImageButton.vIsShowText = restaurant.vClientMobileSystemButtonIsShowText;
                localAddImageButton.vUrlImage = "plusQty.png";
                imgBtnAdd.setData(localAddImageButton);

                localOrderNowImgButton.vText = "Add To Cart";
                localOrderNowImgButton.vIsShowText = restaurant.vClientMobileSystemButtonIsShowText;
                localOrderNowImgButton.vUrlImage = "orderNow.png";
                imgBtnOrderNow.setData(localOrderNowImgButton);

            }
            catch (Exception e)
            {
            }

        }

        /// <summary>
        /// Switches message and label texts to the language mask; a mask other than name1 or name2
        /// leaves the current texts in place.
        /// </summary>
        private void changeLangForForm(int initLangMask)
        {
            if (initLangMask == (int)defineVariable.Language.name1)
            {
                msgAnySpecialInstruction = "Any Special Instructions?";
                msgDescriptionExample = "Eg. No Salt. (Add food items like Shrimp via option above)";
                lblNameQuantity.Text = "Quantity";
                lblNameSize.Text = "Size";
                msgPleaseSelectRequiredOption = "Please select required options:";
                msgSelectAMinimumOfOneFrom = "Select a minimum of 1 from";
                msgPleaseSelectASize = "Please select a size";
            }
            else if (initLangMask == (int)defineVariable.Language.name2)
            {
                msgAnySpecialInstruction = "有特别指示吗?";
                msgDescriptionExample = "比如不要盐.(添加食物通过在上面的选项里,比如虾.)";
                lblNameQuantity.Text = "数量";
                lblNameSize.Text = "大小";
                msgPleaseSelectRequiredOption = "请选择所需的选项:";
                msgSelectAMinimumOfOneFrom = "从中选择最少1个";
                msgPleaseSelectASize = "请选择大小";
            }
        }

        /// <summary>
        /// Builds one size tile per vDishPrice entry above 0, only for dishes with an item ID, no
        /// size-with-request popup and a size list for the order type. Prices [0, 8.50, 0, 12.00],
        /// for example, give two tiles with vIndex 1 and 3 in two columns. The size label and list
        /// are shown only when at least one tile exists.
        /// </summary>
        private void displayItemSize()
        {
            localListSizeObservableCollection.Clear();
            menuDish tempMenuDish = localMenuDish;
            if (tempMenuDish.vItemID != "")
            {
                if (tempMenuDish.getPopUpSelectSizeWithRequestName() == "")
                {
                    //Logic : isPopSelectItemListSize 
                    if (takeOrderFunction.isPopSelectItemListSize(tempMenuDish, localOrder.vOrderType))
                    {
                        try
                        {
                            itemDisplay tempItem = new itemDisplay();
                            double miniItemHeight = 30;
                            for (int x = 0; x < tempMenuDish.vDishPrice.Count; x++)
                            {
                                if (tempMenuDish.vDishPrice[x] > 0)
                                {
                                    tempItem = new itemDisplay((string)null, "");
                                    tempItem.vID = "Delivery";
                                    tempItem.vText = takeOrderFunction.getDishSizeName(x, globalVariable.maskLang) + "  " + string.Format("{0:C}", tempMenuDish.vDishPrice[x]);
                                    tempItem.vItemHeight = miniItemHeight;
                                    tempItem.vIndex = x;
                                    tempItem.vBackgroundColorObject = Color.Transparent;
                                    tempItem.vObjItem = x;
                                    localListSizeObservableCollection.Add(tempItem);
                                }
                            }
                            // One row of 30-high tiles plus 40, since the column count puts every
                            // tile in a single row.
                            flvSize.HeightRequest = miniItemHeight + 40;
                            flvSize.FlowColumnCount = localListSizeObservableCollection.Count;
                        }
                        catch (Exception e)
                        {

                        }
                        setDishSizeLayout(true);
                    }
                }
            }

            //Display status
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
        /// Pushes the current size and quantity into every choice, then redraws every control, so
        /// each choice's vTotalPrice matches the dish as it is being ordered.
        /// </summary>
        private void setSizeForAllOption(int initSize, double initQty)
        {
            // Reset all display
            foreach (itemDisplay tempDisplay in listButtonLayout)
            {
                customComboChoice tempCustomComboChoice = (customComboChoice)tempDisplay.vObjItem;
                tempCustomComboChoice.vDishSize = initSize;
                tempCustomComboChoice.vQty = initQty;
            }

            foreach (myUserControlComboChoice tempControl in listMyUserControlCombo)
            {
                tempControl.displaySelectItem();
            }

        }

        /// <summary>
        /// Enables or disables the whole page, not just the buttons, blocking every tap while work
        /// is under way.
        /// </summary>
        private void enableButton(bool initIsEnable)
        {
            this.IsEnabled = initIsEnable;
        }

        private void setDishSizeLayout(bool initIsContainSize)
        {
            if (!initIsContainSize)
            {
                lblNameSize.IsVisible = false;
                flvSize.IsVisible = false;
            }
            else
            {
                lblNameSize.IsVisible = true;
                flvSize.IsVisible = true;
            }
        }

        /// <summary>
        /// Checks that a size was picked when sizes are shown and that each required choice has a
        /// selection, collecting all selected items into listAllSelectChoiceItem in layout order.
        /// On the first missing choice it shows "Please select required options:" and "Select a
        /// minimum of 1 from" followed by that choice's name in the current language, then returns
        /// false with the list emptied.
        /// </summary>
        private async Task<bool> isValidAddOrder()
        {
            bool tempIsValid = false;
            listAllSelectChoiceItem = new List<object>();


            try
            {
                // Sizes matter only when tiles are shown; a dish with no tiles can be added
                // without picking one.
                if (localListSizeObservableCollection.Count > 0)
                {
                    if (!localIsSetSizeYet)
                    {
                        await DisplayAlert(msgPleaseSelectASize, "", "Ok");
                        return tempIsValid;
                    }
                }

                foreach (itemDisplay tempItem in listButtonLayout)
                {
                    customComboChoice tempCheck = (customComboChoice)tempItem.vObjItem;

                    if (tempCheck.vIsRequireSelection)
                    {
                        if (tempCheck.vSelectListItem.Count == 0)
                        {
                            listAllSelectChoiceItem = new List<object>();
                            tempIsValid = false;
                            await DisplayAlert("", msgPleaseSelectRequiredOption + Environment.NewLine + msgSelectAMinimumOfOneFrom + " " + tempCheck.vName[globalVariable.maskLang], "Ok");
                            return tempIsValid;
                        }
                    }

                    foreach (object tempItemOption in tempCheck.vSelectListItem)
                    {
                        listAllSelectChoiceItem.Add(tempItemOption);
                    }
                }
                tempIsValid = true;
            }
            catch (Exception e)
            {
                tempIsValid = false;
                await DisplayAlert("Is Valid Error", e.ToString(), "Ok");
            }

            return tempIsValid;
        }

        /// <summary>
        /// Adds the collected options to initOrderDish, or to initOrder as linked lines, walking
        /// the list from last to first. Sub dishes become request or accessory sub dishes priced at
        /// the chosen size; menu dishes become separate order dishes with the same quantity.
        /// Returns false for a dish without ID or on an exception, true otherwise.
        /// </summary>
        private bool addAllOptionToOrder(ref order initOrder, ref orderDish initOrderDish, menuDish initMenuDish, int initQty, int initSize, List<object> initListAllItemOption)
        {
            double tempQty = initQty;
            double tempPrice = 0;
            int tempSize = initSize;

            orderSubDish tempOrderSubDish = new orderSubDish();
            menuSubDish tempMenuSubDish = new menuSubDish();
            menuDish tempMenuDish = new menuDish();
            int localAssesorySize = -1;
            orderDish tempOrderDishForAccessory = new orderDish();

            List<object> tempListAllOption = initListAllItemOption;

            try
            {
                if (initOrderDish.vOrderDishID == "")
                {
                    return false;
                }
                for (int i = tempListAllOption.Count - 1; i >= 0; i--)
                {
                    if (tempListAllOption[i] is menuSubDish)
                    {
                        tempMenuSubDish = (menuSubDish)tempListAllOption[i];
                        if (tempMenuSubDish.vItemID != "")
                        {
                            if (tempMenuSubDish.vType == (int)defineVariable.subDishType.request) // 1 = Request
                            {
                                // With a size-with-request popup, the request carries the size:
                                // its vDefaultSize, or 5 when that is -1. tempSize keeps this
                                // value for the options handled after it in the loop.
                                if (!String.IsNullOrEmpty(initMenuDish.getPopUpSelectSizeWithRequestName().Trim()))
                                {
                                    if (tempMenuSubDish.vDefaultSize == -1)
                                    {
                                        tempSize = 5;
                                    }
                                    else
                                    {
                                        tempSize = tempMenuSubDish.vDefaultSize;
                                    }

                                    if (!takeOrderFunction.addNewRequestToMergeToOrderDish(ref initOrder, ref initOrderDish, initMenuDish, tempMenuSubDish, tempSize))
                                    {
                                    }
                                }
                                else
                                {
                                    // Merge-type requests are folded into the main dish by
                                    // takeOrderFunction; every other request becomes a priced sub
                                    // dish.
                                    if ((tempMenuSubDish.getTypeRequest() == (int)defineVariable.typeRequest.mergeDish) || (tempMenuSubDish.getTypeRequest() == (int)defineVariable.typeRequest.mergeDishUseSubDishPrice))
                                    {
                                        if (!takeOrderFunction.addNewRequestToMergeToOrderDish(ref initOrder, ref initOrderDish, initMenuDish, tempMenuSubDish, tempSize))
                                        {
                                        }
                                    }
                                    else
                                    {
                                        tempPrice = takeOrderFunction.getMenuSubItemPrice(tempMenuSubDish, (defineVariable.ItemPrice)tempSize, initOrder.vOrderType);
                                        tempOrderSubDish = takeOrderFunction.buildNewSubDish(initOrderDish, tempMenuSubDish, tempQty, tempPrice, 1, "", -1, tempSize);
                                        // The price was already taken at tempSize; the stored sub
                                        // dish size is then set to -1.
                                        tempOrderSubDish.vSize = -1;
                                        initOrderDish.addSubDish(tempOrderSubDish, "");// 1 = Request
                                    }


                                }


                            }
                            else
                            {
                                // Non-request sub dishes keep their own vType and are priced at
                                // tempSize like requests.
                                tempPrice = takeOrderFunction.getMenuSubItemPrice(tempMenuSubDish, (defineVariable.ItemPrice)tempSize, initOrder.vOrderType);
                                tempOrderSubDish = takeOrderFunction.buildNewSubDish(initOrderDish, tempMenuSubDish, tempQty, tempPrice, tempMenuSubDish.vType, "", -1, tempSize);
                                tempOrderSubDish.vSize = -1;
                                initOrderDish.addSubDish(tempOrderSubDish, "");
                            }
                        }
                    }
                    else if (tempListAllOption[i] is menuDish)
                    {
                        tempMenuDish = (menuDish)tempListAllOption[i];

                        // Menu dish options use tempSize, falling back to 5 when it is -1.
                        localAssesorySize = tempSize;
                        if (localAssesorySize == -1)
                        {
                            localAssesorySize = 5;
                        }

                        tempOrderDishForAccessory = takeOrderFunction.buildNewOrderDish(tempMenuDish, tempQty, (defineVariable.ItemPrice)localAssesorySize, localAssesorySize, "", "", initOrder, defineVariable.currentUser.vID);

                        // If the built dish is a sub dish, its XML comment gets parentOrderDishID:
                        // the main dish's ID, or the main dish's own parent ID when the main dish
                        // is itself a sub dish, so nested items point to the top line.
                        if (tempOrderDishForAccessory.isSubDish())
                        {
                            //Update the parent parameter
                            string tempComment = tempOrderDishForAccessory.vComment;

                            if (!initOrderDish.isSubDish())
                            {
                                posCommonApi.updateAndAddFieldForXml(ref tempComment, "parentOrderDishID", initOrderDish.vOrderDishID);
                            }
                            else
                            {
                                posCommonApi.updateAndAddFieldForXml(ref tempComment, "parentOrderDishID", initOrderDish.getParentOrderDishID());
                            }

                            tempOrderDishForAccessory.vComment = tempComment;
                        }

                        // Added as its own order line, with the main dish's ID passed alongside.
                        initOrder.addDish(tempOrderDishForAccessory, initOrderDish.vOrderDishID);
                    }
                }
            }
            catch (Exception ex)
            {
                return false;
            }

            return true;
        }

        /// <summary>
        /// Builds a sub dish holding free text. The item ID is "*: " plus the text, such as "*: NO
        /// SALT", and that text goes into DishName1 and DishName2, with "*wo*" set to 1, in the XML
        /// comment. This happens before getItemIDQualifyID rewrites the item ID, so the names keep
        /// the readable text.
        /// </summary>
        private orderSubDish buildNewSubDishMemo(orderDish initOrderDish, string initItemID, double initQuantity, double initPrice, int initType, string initPrefixComment, int initCookingStyleAction = -1)
        {
            orderSubDish localSubDish = new orderSubDish();
            localSubDish.vOrderDishID = initOrderDish.vOrderDishID;
            // New sub dish ID built with the prefix "s".
            localSubDish.vOrderSubDishID = posCommonApi.buildNewID("s");
            localSubDish.vItemID = "*: " + initItemID;
            localSubDish.vQuantity = initQuantity;
            localSubDish.vPrice = initPrice;
            localSubDish.vClickTime = DateTime.Now;
            localSubDish.vType = initType;
            localSubDish.vPrefixComment = initPrefixComment;
            localSubDish.vStatus = "Add";
            localSubDish.vIsDisplaySelect = true;
            localSubDish.vIsCurrentSelect = true;

            //Update the text;
            string tempComment = localSubDish.vComment;
            posCommonApi.updateAndAddFieldForXml(ref tempComment, "DishName1", localSubDish.vItemID);
            posCommonApi.updateAndAddFieldForXml(ref tempComment, "DishName2", localSubDish.vItemID);
            posCommonApi.updateAndAddFieldForXml(ref tempComment, "*wo*", "1");
            localSubDish.vComment = tempComment;

            localSubDish.vItemID = takeOrderFunction.getItemIDQualifyID(localSubDish.vItemID);

            return localSubDish;
        }

        /// <summary>
        /// Choices get the current size and quantity first, then the total is summed and shown as
        /// currency.
        /// </summary>
        private void displayTotal()
        {
            setSizeForAllOption(localSize, localCurrentQty);
            localTotalPrice = getTotalPrice();
            lblTotalPrice.Text = string.Format("{0:C}", localTotalPrice);

        }

        /// <summary>
        /// The base price is vDishPrice[localSize] times the quantity, unless the dish uses a
        /// size-with-request popup, whose price comes from its required choice; each choice's
        /// vTotalPrice is added on top. With vDishPrice[1] = 8.50, quantity 2 and choices of 1.00
        /// and 0.50, the total is 17.00 + 1.50 = 18.50. localSize must be a valid index into
        /// vDishPrice.
        /// </summary>
        private double getTotalPrice()
        {
            double tempTotalPrice = 0;
            double tempSubPrice = 0;
            if (string.IsNullOrEmpty(localMenuDish.getPopUpSelectSizeWithRequestName().Trim()))
            {
                tempTotalPrice = localMenuDish.vDishPrice[localSize] * localCurrentQty;
            }
            else
            {
                tempTotalPrice = 0;
            }
            foreach (itemDisplay tempItem in listButtonLayout)
            {
                customComboChoice tempCustomComboChoice = (customComboChoice)tempItem.vObjItem;
                tempSubPrice = tempSubPrice + tempCustomComboChoice.vTotalPrice;
            }

            tempTotalPrice = tempTotalPrice + tempSubPrice;

            return tempTotalPrice;
        }

        /// <summary>
        /// Builds the main order dish and applies at most one discount path, in priority order:
        /// item discount, then schedule discount, then group discount. The menu dish's combo sub
        /// dishes are attached afterwards with quantity 1.
        /// </summary>
        private orderDish buildAddNewOrderDishForMenuDish(menuDish initMenuDish, ref order initOrder, double initQty, int initSize, string initUserID)
        {
            orderDish localOrderDish = new orderDish();
            double tempPrice = 0;
            string groupDiscAmountOrPercentage = "";
            bool isOverrideAmount = false;
            bool isBuyNGetNOff = false;

            localOrderDish = takeOrderFunction.buildNewOrderDish(initMenuDish, initQty, (defineVariable.ItemPrice)initSize, initSize, "", "", initOrder, initUserID);
            // Clears the order's current selection.
            initOrder.clearCurrentSelect();

            if (initMenuDish.vEnableItemDiscount) // If enable item discount
            {
                localOrderDish.vSubDish.Add(takeOrderFunction.buildNewDiscountSubDish(localOrderDish, initMenuDish.vStrItemDiscount, defineVariable.currentUser.vID, ((int)defineVariable.typeDiscount.systemDisc).ToString(), "", false));
            }
            else if (initMenuDish.vEnableItemScheduleDiscount)
            {
                // A schedule discount is added only when vIsScheduleItemDisc says it applies to
                // the order.
                if (takeOrderFunction.vIsScheduleItemDisc(localOrder, true))
                {
                    localOrderDish.vSubDish.Add(takeOrderFunction.buildNewDiscountSubDish(localOrderDish, initMenuDish.vStrItemDiscount, "", ((int)defineVariable.typeDiscount.scheduleDisc).ToString(), "", false));
                }
            }


            else
            {
                if (initMenuDish.vGroupDisc > 0) // If the item is group discout - fine.
                {
                    groupDiscAmountOrPercentage = takeOrderFunction.getGroupDiscAmountOrPercentage(localOrder, initMenuDish.vGroupDisc, ref isOverrideAmount, ref isBuyNGetNOff, defineVariable.restaurant.vIsUseCurrentTimeForItemDiscountSchedule);

                    if (isOverrideAmount)
                    {
                        // An override amount replaces the price: quantity times the amount rounded
                        // to 2 decimals, so quantity 3 and "4.999" give 3 × 5.00 = 15.00.
                        localOrderDish.vPrice = localOrderDish.vQuantity * posCommonApi.myMathRound(posCommonApi.Val(groupDiscAmountOrPercentage), 2);
                    }
                    else if (isBuyNGetNOff)
                    {
                        // Buy-N-get-N-off works on the lines of localOrder, the same order
                        // addToCart passes in as initOrder.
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
                        // Any other group value holding a positive number becomes a system
                        // discount sub dish on the new dish.
                        localOrderDish.vSubDish.Add(takeOrderFunction.buildNewDiscountSubDish(localOrderDish, groupDiscAmountOrPercentage, "", ((int)defineVariable.typeDiscount.systemDisc).ToString(), "", false));
                    }
                }
            }


            if (initMenuDish.vComboSubDish.Count > 0)
            {
                foreach (menuSubDish tempMenuComboSubDish in initMenuDish.vComboSubDish)
                {
                    // Size -1 or 5 prices combo items at the dish's default accessory size; any
                    // other size prices them at the dish's own size.
                    if ((localOrderDish.vSize == -1) || (localOrderDish.vSize == 5))
                    {
                        tempPrice = takeOrderFunction.getMenuSubItemPrice(tempMenuComboSubDish, (defineVariable.ItemPrice)takeOrderFunction.getDefaultAccessorySizeforDish(localOrderDish.vItemID), initOrder.vOrderType);
                    }
                    else
                    {
                        tempPrice = takeOrderFunction.getMenuSubItemPrice(tempMenuComboSubDish, (defineVariable.ItemPrice)localOrderDish.vSize, initOrder.vOrderType);
                    }

                    localOrderDish.vSubDish.Add(takeOrderFunction.buildNewSubDish(localOrderDish, tempMenuComboSubDish, 1, tempPrice, 0, ""));
                }
            }

            return localOrderDish;
        }

        /// <summary>
        /// Sizes the dish image as a percentage of the page width, halved in landscape; with 50
        /// percent, a 400-wide portrait page gives 200 and an 800-wide landscape page gives 800 ×
        /// 25 / 100 = 200.
        /// </summary>
        protected override void OnSizeAllocated(double width, double height)
        {
            base.OnSizeAllocated(width, height);
            if (width > height)
            {
                imgDish.HeightRequest = width * (restaurant.vAppSingleDishImageRequestHeightPercentage / 2) / 100;
            }
            else
            {
                imgDish.HeightRequest = width * restaurant.vAppSingleDishImageRequestHeightPercentage / 100;
            }
        }

        /// <summary>
        /// Same as setSelectSize but for the dish's default size: highlights the tile whose vIndex
        /// matches, stores it and recalculates the total, without checking the size-based automatic
        /// options.
        /// </summary>
        private void setDefaultDishSize(int initSize)
        {
            foreach (itemDisplay tempItem in localListSizeObservableCollection)
            {
                if (tempItem.vIndex == initSize)
                {
                    tempItem.vBackgroundColorObject = (Color)App.Current.Resources["selectionColor"];
                    localSize = tempItem.vIndex;
                    localIsSetSizeYet = true;
                    displayTotal();
                }
                else
                {
                    tempItem.vBackgroundColorObject = Color.Transparent;
                }
            }
        }
    }
}

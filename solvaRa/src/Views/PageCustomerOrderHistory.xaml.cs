/*
 * Shows a customer's recent web orders one at a time and lets staff copy dishes from a past order
 * into the current order. showForm fetches the list of order IDs, and getHistoryOrder loads one
 * order by its index. displayItemTodgOrderItem then flattens that order into rows for the list
 * view and fills the totals. The add buttons check each chosen dish against the live menu with
 * isOrderDishAvaiable. buildNewHistoryOrderDish rebuilds the dish with new IDs and current prices
 * before appending it to globalVariable.currentOrder. Dishes that fail are collected in
 * listDishIsNoStock and reported together in one alert.
 */
using System;
using System.Collections.Generic;
using System.Threading.Tasks;
using velmeTia;
using System.Collections.ObjectModel;
using Xamarin.Forms;
using Xamarin.Forms.Xaml;
using solvaRa.Views;

namespace solvaRa.Views
{
    [XamlCompilation(XamlCompilationOptions.Compile)]
    public partial class PageCustomerOrderHistory : ContentPage
    {
        bool isStartCategory = false;
        bool isShowDishSendTime = false;
        /// <summary>
        /// Read by displayItemTodgOrderItem; when set, sent dishes get their print time and the
        /// name of the employee who added them appended to the row text.
        /// </summary>
        bool isChangeSelectItem = false;
        bool isAutoSubDishFollowByOrderDishScreenVisible = false;
        int currentSelectDishRow = -1;
        string currentSelectDishRowID = "";
        string currentdgRowIndex;
        bool localIsReturnMode = false;
        int localMaxRowLength = 30;
        int localScaleItemCount = 0;
        /// <summary>
        /// The row to select after the list is rebuilt. displayItemTodgOrderItem sets it, and
        /// setCurrentRowForDish reads it.
        /// </summary>
        public itemDisplay selectCurrentRowForDisplayOrderDetail = new itemDisplay(null, "");

        /// <summary>
        /// Bound to lvOrderDetailDisplay in the constructor, so clearing or adding rows here
        /// updates the list view directly.
        /// </summary>
        public ObservableCollection<itemDisplay> listOrderDisplay = new ObservableCollection<itemDisplay>();
        /// <summary>
        /// Order IDs returned by the history service. count indexes into this list, and an empty
        /// list means nothing has been loaded yet.
        /// </summary>
        private List<string> listOfOrder = new List<string>();
        /// <summary>
        /// The history order currently on screen, replaced on each navigation step.
        /// </summary>
        private order localOrder = new order();
        /// <summary>
        /// Index into listOfOrder of the order shown; kept between 0 and listOfOrder.Count - 1 by
        /// the navigation handlers.
        /// </summary>
        private int count = 0;
        /// <summary>
        /// Message strings shown to the user; changeLangForForm overwrites them for the active
        /// language.
        /// </summary>
        private string msgAddress = "Address";
        private string msgTryAgain = "Please try it again";
        private string msgEnterPhoneNoForCustomer = "Please enter phone number for getting customer history";
        private string noOrderHistory = "There is no order history";
        private string msgDoYouWantToContinueAddOneMoreDish = "Do you want to continue add one more dish?";
        /// <summary>
        /// Dishes rejected by the last add attempt, each carrying its reason in vStatus. The add
        /// handlers clear it after showing the alert.
        /// </summary>
        private List<object> listDishIsNoStock = new List<object>();
        private string msgTheFollowingItemDoNotHaveInStock = $"The following item(s) were out of stock{System.Environment.NewLine} and did not add to the order.";
        /// <summary>
        /// Running counters that make each rebuilt dish and sub-dish ID unique and stagger their
        /// click times; showForm resets both.
        /// </summary>
        private int countDish = 0;
        private int countSubDish = 0;
        private string msgTheSystemDoesNotAllow = "The System does not allow.";

        private  Dictionary<string, string> localListLanugaugeName = new Dictionary<string, string>();
        /// <summary>
        /// Starts at -1 so the first changeLangForForm call always applies the texts.
        /// </summary>
        private int localMaskLang = -1;
        Color dishSendKitchenColor;
        Color dishNotSendKitchenColor;
        Color dishBackgroundColor;
        Color lastSelectColorForListView;

        public PageCustomerOrderHistory()
        {
            // Default row colors, used unless setOrderDisplayColorForInputDish replaces them from
            // restaurant settings.
            dishSendKitchenColor = Color.White;
            dishNotSendKitchenColor = Color.Yellow;
            dishBackgroundColor = Color.Transparent;
            lastSelectColorForListView = Color.Orange;
            // Page settings are applied before InitializeComponent builds the XAML controls.
            globalVariable.setPageSetting(this);
            InitializeComponent();

            Xamarin.Forms.PlatformConfiguration.iOSSpecific.Page.SetUseSafeArea(this.On<Xamarin.Forms.PlatformConfiguration.iOS>(), true);


            // Every button is wired here. Each handler depends on listOfOrder and localOrder,
            // which are filled later by showForm.
            this.btnCancel.Clicked += BtnCancel_Clicked;
            this.btnGoBackward.Clicked += BtnGoBackward_Clicked;
            this.btnGoForward.Clicked += BtnGoForward_Clicked;
            this.btnAddAllDish.Clicked += BtnAddAllDish_Clicked;
            this.btnAddDish.Clicked += BtnAddDish_Clicked;


            // The same collection instance stays bound for the page's lifetime; later updates
            // clear and refill it rather than replacing it.
            lvOrderDetailDisplay.ItemsSource = listOrderDisplay;
            setOrderDisplayColorForInputDish();
            // Hide TabBar
            Shell.SetTabBarIsVisible(this, false);
        }


        /// <summary>
        /// Replaces the sent and unsent row colors with the restaurant's configured colors, but
        /// only when the order-display-for-input option is on.
        /// </summary>
        public void setOrderDisplayColorForInputDish()
        {
            // force change dish and tender screen user can not overide
            if (velmeTia.defineVariable.restaurant.vUseOrderDisplayForInputDish)
            {
                // If a color string cannot be read, the exception is swallowed and the colors
                // already assigned stay in effect.
                try
                {
                    dishSendKitchenColor = globalVariable.getColorFromString(velmeTia.defineVariable.restaurant.vStrDishSendTokitchenColor, Color.White);
                    // The fallback is the current unsent color (yellow from the constructor), so a
                    // blank setting leaves it unchanged.
                    dishNotSendKitchenColor = globalVariable.getColorFromString(velmeTia.defineVariable.restaurant.vStrDishNotSendKitchenColor, dishNotSendKitchenColor);

                }
                catch (Exception)
                {
                }
            }

            lvOrderDetailDisplay.BackgroundColor = dishBackgroundColor;

        }

        /// <summary>
        /// Async void event handler; any exception from the add path ends up in an error alert
        /// instead of escaping the UI event.
        /// </summary>
        private async void BtnAddDish_Clicked(object sender, EventArgs e)
        {
            try
            {
                await addADishButton();
            }
            catch (Exception localE)
            {
                await DisplayAlert("Error", localE.Message, "Ok");
            }



        }

        /// <summary>
        /// Disables the button while the add runs so the same dish cannot be queued twice by
        /// repeated taps.
        /// </summary>
        private async Task addADishButton()
        {

            btnAddDish.IsEnabled = false;
            if (await addaNewDishAndSubDish())
            {
                await DisplayAlert("Dish", "Added", "Ok");
            }
            else
            {
                // On failure, a non-empty listDishIsNoStock means specific dishes were rejected,
                // so their names and reasons are shown. An empty list, as when no row is selected,
                // only produces the generic retry message.
                if (listDishIsNoStock.Count > 0)
                {
                    await DisplayAlert("Dish", getStringOutStockInListItem(), "Ok");
                    // Cleared after display so reasons from this attempt do not appear again on
                    // the next one.
                    listDishIsNoStock = new List<object>();
                }
                else
                {
                    await DisplayAlert("Add Dish", msgTryAgain, "Ok");
                }

            }

            btnAddDish.IsEnabled = true;
        }

        private async void BtnAddAllDish_Clicked(object sender, EventArgs e)
        {

            try
            {
                await addAllDishButton();
            }
            catch (Exception localE)
            {
                await DisplayAlert("Error", localE.Message, "Ok");
            }


        }

        /// <summary>
        /// Adds every top-level dish of the shown order, reports any that were skipped, and then
        /// closes the page.
        /// </summary>
        private async Task addAllDishButton()
        {

            btnAddAllDish.IsEnabled = false;
            if (await addAllNewDish())
            {
                // Dishes can be skipped while others succeed, so the skipped list is checked even
                // when addAllNewDish returns true.
                if (listDishIsNoStock.Count > 0)
                {
                    await DisplayAlert("Dish", getStringOutStockInListItem(), "Ok");
                    listDishIsNoStock = new List<object>();
                }
                else
                {
                    await DisplayAlert("All Dish", "Added All Dish", "Ok");
                }
                closeForm();
            }
            else
            {
                await DisplayAlert("Add All Dish", msgTryAgain, "Ok");
            }

            btnAddAllDish.IsEnabled = true;


        }

        /// <summary>
        /// "Forward" moves to a lower index in listOfOrder. At index 0 the decrement is undone and
        /// nothing reloads; for example, count 0 becomes -1, is reset to 0, and the method returns.
        /// </summary>
        private async void BtnGoForward_Clicked(object sender, EventArgs e)
        {
            count--;
            if (count < 0)
            {
                count = 0;
                return;
            }
            await getHistoryOrder(count);
        }

        /// <summary>
        /// "Backward" moves to a higher index. Past the last order ID the count is clamped back and
        /// no order is fetched.
        /// </summary>
        private async void BtnGoBackward_Clicked(object sender, EventArgs e)
        {
            count++;
            if (count > listOfOrder.Count - 1)
            {
                count = listOfOrder.Count - 1;
                return;
            }
            await getHistoryOrder(count);
        }

        private void BtnCancel_Clicked(object sender, EventArgs e)
        {
            closeForm();

        }

        /// <summary>
        /// Rebuilds listOrderDisplay from localOrder. Each dish gets one row, each of its
        /// sub-dishes gets one row after it, and a separator row closes each run of dishes in the
        /// same category. It then selects a row, fills the totals and sets the navigation buttons.
        /// </summary>
        public void displayItemTodgOrderItem(bool initIsSelectLastRow = false)
        {
            try
            {


                listOrderDisplay.Clear();
                // BeginRefresh/EndRefresh surround the rebuild. If an exception is thrown, the
                // outer catch swallows it and the partly built list stays as it is.
                lvOrderDetailDisplay.BeginRefresh();


                string localCategory = "";
                string localOldCategory = "";
                bool localIsFreeItem = false;
                itemDisplay localdgRow = new itemDisplay(null, "");
                itemDisplay localSeparateDgRow = new itemDisplay(null, "");
                isStartCategory = false;


                // Totals are recalculated only for orders that are not closed; a closed order
                // keeps the totals it was stored with.
                if (!takeOrderFunction.isClosedOrder(localOrder))
                {
                    localOrder.calculateOrder();
                }

                // Ends up holding the last row whose dish or sub-dish has vIsCurrentSelect set. If
                // none is flagged, it stays a blank row.
                itemDisplay selectItemDisplay = new itemDisplay(null, "");

                for (int dt = 0; dt < localOrder.vDish.Count; dt++)
                {
                    localIsFreeItem = false;
                    localdgRow = new itemDisplay(null, "");

                    localdgRow.vText = takeOrderFunction.getOrderDishNameForPrint(localOrder.vDish[dt],
                        globalVariable.maskLang, ref localIsFreeItem);

                    if (isShowDishSendTime)
                    {
                        if (localOrder.vDish[dt].vStatus.ToString() == defineVariable.statusSendToKitchen)
                        {
                            localdgRow.vText += " [T=" + localOrder.vDish[dt].vPrintTime.ToString("HH:mm") +
                                                "] [Add By: " +
                                                takeOrderFunction.getEmployeeName(localOrder.vDish[dt].vAddBy,
                                                defineVariable.nameAction.firstAndInitalLastName) + "]";
                        }
                    }
                    // A free item with zero price shows blank quantity and price columns instead
                    // of a zero amount.
                    if (localIsFreeItem && localOrder.vDish[dt].vPrice == 0)
                    {
                        localdgRow.vStrQty = "";
                        localdgRow.vStrPrice = "";
                    }
                    else
                    {

                        localdgRow.vStrQty = takeOrderFunction.getQuantityForDishPrint(localOrder.vDish[dt].vQuantity,
                                localOrder.vDish[dt], globalVariable.maskLang, false);
                        localdgRow.vStrPrice = takeOrderFunction.getPriceForDishPrint(localOrder.vDish[dt]);
                    }
                    localdgRow.vOrderDishID = localOrder.vDish[dt].vOrderDishID;
                    if (localOrder.vDish[dt].vIsCurrentSelect)
                    {
                        selectItemDisplay = localdgRow;
                    }

                    localCategory = localOrder.vDish[dt].vCategory;

                    // The first dish seeds localOldCategory, so no separator is placed before the
                    // first group.
                    if (String.IsNullOrEmpty(localOldCategory))
                    {
                        localOldCategory = localOrder.vDish[dt].vCategory;
                    }

                    // When the category changes, a separator labeled with the previous category is
                    // added before the current dish. For example, categories A, A, B give rows A1,
                    // A2, separator(A), B1, and the closing separator(B) comes from the block
                    // after the loop.
                    if (localOldCategory != localCategory)
                    {
                        localSeparateDgRow = new itemDisplay(null, "");
                        localSeparateDgRow.vText = posCommonApi.strDup(20, defineVariable.restaurant.vSeperateDishLine);
                        localSeparateDgRow.vCategoryLineID = localOldCategory;
                        localSeparateDgRow.vForegroundColorObject = dishNotSendKitchenColor;

                        localdgRow.vID = posCommonApi.buildNewID(defineVariable.rstTerminalInfo.vTerminalNo.ToString(), "r");
                        listOrderDisplay.Add(localSeparateDgRow);
                        localOldCategory = localCategory;
                    }

                    if (localOrder.vDish[dt].vStatus.ToString() == defineVariable.statusSendToKitchen)
                    {
                        localdgRow.vForegroundColorObject = dishSendKitchenColor;
                    }
                    else
                    {
                        localdgRow.vForegroundColorObject = dishNotSendKitchenColor;
                    }
                    // vObjItem links the row back to its order dish, and vID takes the dish's
                    // order-dish ID, which setCurrentRowForDish uses to select it.
                    localdgRow.vObjItem = localOrder.vDish[dt];
                    localdgRow.vID = localOrder.vDish[dt].vOrderDishID;
                    listOrderDisplay.Add(localdgRow);

                    // Sub-dish rows leave the quantity column empty because the quantity is folded
                    // into the text by getSubDishQtAndNameForPrint.
                    for (int st = 0; st < localOrder.vDish[dt].vSubDish.Count; st++)
                    {
                        localdgRow = new itemDisplay(null, "");
                        localdgRow.vStrQty = "";
                        localdgRow.vText = takeOrderFunction.getSubDishQtAndNameForPrint(
                                localOrder.vDish[dt].vSubDish[st], globalVariable.maskLang, true);



                        localdgRow.vStrPrice = takeOrderFunction.getStringForPrice(localOrder.vDish[dt].vSubDish[st].vPrice);
                        localdgRow.vOrderSubDishID = localOrder.vDish[dt].vSubDish[st].vOrderSubDishID;
                        // Sub-dish rows carry their parent's vOrderDishID, so
                        // getCurrentDishSelect2 resolves a selected sub-dish row to its parent
                        // dish.
                        localdgRow.vOrderDishID = localOrder.vDish[dt].vSubDish[st].vOrderDishID;
                        localdgRow.vID = localOrder.vDish[dt].vSubDish[st].vOrderSubDishID;

                        if (localOrder.vDish[dt].vSubDish[st].vIsCurrentSelect)
                        {
                            selectItemDisplay = localdgRow;
                        }

                        // A sub-dish row is colored by its parent dish's send status, not its own,
                        // so it always matches the dish above it.
                        if (localOrder.vDish[dt].vStatus.ToString() == defineVariable.statusSendToKitchen)
                        {
                            localdgRow.vForegroundColorObject = dishSendKitchenColor;
                        }
                        else
                        {
                            localdgRow.vForegroundColorObject = dishNotSendKitchenColor;
                        }

                        localdgRow.vObjItem = localOrder.vDish[dt].vSubDish[st];
                        listOrderDisplay.Add(localdgRow);


                        localOrder.vDish[dt].vSubDish[st].vIsDisplaySelect = false;
                    }




                }

                // Closes the last category group with its own separator; nothing is added when the
                // order has no dishes.
                if (!String.IsNullOrEmpty(localOldCategory))
                {
                    localSeparateDgRow = new itemDisplay(null, "");
                    localSeparateDgRow.vText = posCommonApi.strDup(20, defineVariable.restaurant.vSeperateDishLine);
                    localSeparateDgRow.vCategoryLineID = localOldCategory;
                    localSeparateDgRow.vForegroundColorObject = dishNotSendKitchenColor;
                    listOrderDisplay.Add(localSeparateDgRow);
                    localOldCategory = "";
                    localCategory = "";
                }

                try
                {
                    selectCurrentRowForDisplayOrderDetail = selectItemDisplay;
                    setCurrentRowForDish();
                }
                catch (Exception e)
                {

                }
                displayTotal();
                lvOrderDetailDisplay.EndRefresh();



            }
            catch (Exception e)
            {
            }
            displayTotal();
            // Sets the navigation buttons from the position: at index 0 Forward is disabled, and
            // at the last index Backward is disabled.
            if (count == 0)
            {
                this.btnGoForward.IsEnabled = false;

            }
            else
            {

                this.btnGoForward.IsEnabled = true;

            }

            if (count == listOfOrder.Count - 1)
            {
                this.btnGoBackward.IsEnabled = false;
            }
            else
            {
                this.btnGoBackward.IsEnabled = true;
            }

        }

        /// <summary>
        /// Selects and scrolls to the chosen row. It falls back to the last row when no row was
        /// chosen or the chosen row has an empty vID.
        /// </summary>
        public void setCurrentRowForDish()
        {
            try
            {
                if (selectCurrentRowForDisplayOrderDetail == null)
                {
                    // With an empty list the index is -1 and this throws; the catch below absorbs
                    // it and leaves nothing selected.
                    lvOrderDetailDisplay.SelectedItem = listOrderDisplay[listOrderDisplay.Count - 1];
                    lvOrderDetailDisplay.ScrollTo(lvOrderDetailDisplay.SelectedItem, ScrollToPosition.MakeVisible, false);

                }
                else
                {
                    if (selectCurrentRowForDisplayOrderDetail.vID != "")
                    {
                        lvOrderDetailDisplay.SelectedItem = selectCurrentRowForDisplayOrderDetail;
                        lvOrderDetailDisplay.ScrollTo(lvOrderDetailDisplay.SelectedItem, ScrollToPosition.MakeVisible, false);

                    }
                    else
                    {
                        lvOrderDetailDisplay.SelectedItem = listOrderDisplay[listOrderDisplay.Count - 1];
                        lvOrderDetailDisplay.ScrollTo(lvOrderDetailDisplay.SelectedItem, ScrollToPosition.MakeVisible, false);
                    }

                }

            }
            catch (Exception)
            {
            }

        }

        /// <summary>
        /// Shows discount and tip either as money or as a percentage, depending on the order's
        /// flags. For example, a rate of 0.15 shows as "15.00%". The other totals use the current
        /// culture's currency format.
        /// </summary>
        public void displayTotal()
        {
            if (!localOrder.vIsDiscountByPercent)
            {


                this.lblDiscount.Text = posCommonApi.FormatCurrency(localOrder.vDiscount);

            }
            else
            {

                this.lblDiscount.Text = (localOrder.vDiscountRate * 100).ToString("0.00") + "%";

            }

            if (!localOrder.vIsTipByPercent)
            {


                this.lblTip.Text = posCommonApi.FormatCurrency(localOrder.vTip);

            }
            else
            {

                this.lblTip.Text = (localOrder.vTipRate * 100).ToString("0.00") + "%";

            }



            this.lblSubTotal.Text = String.Format("{0:C}", localOrder.vSubTotal);
            this.lblTax.Text = String.Format("{0:C}", localOrder.vTax);
            this.lblTotal.Text = String.Format("{0:C}", localOrder.vTotal);
            // "D" gives the long date pattern of the current culture for the order's check-in
            // time.
            lblOrderDate.Text = localOrder.vCheckInTime.ToString("D");
            // Customer details are read from globalVariable.currentOrder, the order being built,
            // not from the history order on screen.
            this.lblCustomerInfo.Text = globalVariable.currentOrder.vCustomerInfo.vPhoneNo + " " + globalVariable.currentOrder.vCustomerInfo.vPhoneNoExtension +
                msgAddress + ": " + globalVariable.currentOrder.vCustomerInfo.vStreetNumber +
                     " " + globalVariable.currentOrder.vCustomerInfo.vStreetName;
        }

        /// <summary>
        /// Loads the history list and shows the first order. It is called from a background task,
        /// so its control updates are pushed to the main thread.
        /// </summary>
        public async Task showForm()
        {
            // Resetting the counters restarts new-ID generation for the dishes added during this
            // visit.
            countDish = 0;
            countSubDish = 0;
            Device.BeginInvokeOnMainThread(() =>
            {
                loadingProgressing.IsRunning = true;
                loadingProgressing.IsVisible = true;
            });
            // Requests order IDs for the logged-in user, the current time and the store. The
            // result becomes listOfOrder, which every later navigation indexes.
            listOfOrder = await globalVariable.posWcf.getWebOrderHistoryListOfOrderID(globalVariable.globleLoginUserInfo.vLoginID, DateTime.Now, defineVariable.restaurant.vStoreID);
            Device.BeginInvokeOnMainThread(async () =>
            {

                // With no history the page alerts and closes itself. Otherwise the newest entry at
                // index 0 is loaded and the spinner is hidden.
                if (listOfOrder.Count == 0)
                {
                    await DisplayAlert("History", noOrderHistory, "Ok");
                    closeForm();
                }
                else
                {
                    await getHistoryOrder(0);

                    loadingProgressing.IsRunning = false;
                    loadingProgressing.IsVisible = false;
                }
            });




        }

        /// <summary>
        /// Runs on each appearance: it reapplies the language, shows or hides the add buttons by
        /// restaurant setting, and loads data only once.
        /// </summary>
        protected override void OnAppearing()
        {
            base.OnAppearing();

            changeLangForForm(globalVariable.maskLang);
            if (velmeTia.defineVariable.restaurant.vDisableAddDishForOrderHistory)
            {
                btnAddAllDish.IsVisible = false;
                btnAddDish.IsVisible = false;
            }
            else
            {
                btnAddAllDish.IsVisible = true;
                btnAddDish.IsVisible = true;
            }
            

            // The load only starts while listOfOrder is still empty, so coming back to this page
            // keeps the current history instead of fetching it again.
            if (listOfOrder.Count == 0)
            {
                Task.Run(async () =>
                {
                    await showForm();
                });
            }

        }

        private void closeForm()
        {

            this.Navigation.PopAsync();
        }

        /// <summary>
        /// Fetches the full order for listOfOrder[initCount] and redraws it. initCount must be a
        /// valid index into listOfOrder.
        /// </summary>
        private async Task getHistoryOrder(int initCount)
        {
            loadingProgressing.IsRunning = true;
            loadingProgressing.IsVisible = true;

            // Both navigation buttons are disabled during the fetch so another tap cannot start an
            // overlapping load.
            this.btnGoBackward.IsEnabled = false;
            this.btnGoForward.IsEnabled = false;
            localOrder = await globalVariable.posWcf.getWebOrder(listOfOrder[initCount]);

            displayItemTodgOrderItem();

            this.btnGoBackward.IsEnabled = true;
            this.btnGoForward.IsEnabled = true;
            loadingProgressing.IsRunning = false;
            loadingProgressing.IsVisible = false;
        }

        /// <summary>
        /// Translates the selected list row into an index in localOrder.vDish by matching
        /// vOrderDishID. The result is stored in currentSelectDishRow, with -1 when there is no
        /// dish, no selection or no match.
        /// </summary>
        public void getCurrentDishSelect2()
        {
            try
            {
                int result = -1;

                if (localOrder.vDish.Count == 0)
                {
                    this.currentSelectDishRow = -1;
                    this.currentSelectDishRowID = "";
                    return;
                }

                itemDisplay selectedItem = (itemDisplay)lvOrderDetailDisplay.SelectedItem;
                if (selectedItem == null)
                {
                    this.currentSelectDishRow = -1;
                    this.currentSelectDishRowID = "";
                    return;
                }

                // The stored ID is the row's own vID, which for a sub-dish row is the sub-dish's
                // ID, while the index found belongs to the parent dish.
                string currentOrderDishID = ((itemDisplay)lvOrderDetailDisplay.SelectedItem).vID;

                for (int i = 0; i < localOrder.vDish.Count; i++)
                {
                    if (localOrder.vDish[i].vOrderDishID == selectedItem.vOrderDishID)
                    {
                        result = i;
                        break;
                    }
                }

                if (result == -1)
                {
                    this.currentSelectDishRow = -1;
                    this.currentSelectDishRowID = "";
                }
                else
                {
                    this.currentSelectDishRow = result;
                    this.currentSelectDishRowID = currentOrderDishID;
                }

            }
            catch (Exception)
            {

            }

        }

        /// <summary>
        /// Refreshes the selection fields and returns the dish index, or -1 when nothing usable is
        /// selected.
        /// </summary>
        private int getCurrentDishIndex()
        {
            getCurrentDishSelect2();
            return currentSelectDishRow;
        }

        /// <summary>
        /// Turns a dish from a past order into a new line for initOrder, changing the passed dish
        /// object in place. It sets fresh IDs and resets status and audit fields. It then re-reads
        /// menu data and prices and checks that the dish's options still fit the menu. Failure is
        /// signaled by an empty vOrderDishID and a reason in vStatus.
        /// </summary>
        private async Task<orderDish> buildNewHistoryOrderDish(orderDish initOrderDish, menuDish initMenuDish, order initOrder)
        {
            orderDish loopOrderDish = initOrderDish;

            int localIsSubDish = 0;
            menuDish localMenuDish = initMenuDish;

            countDish++;
            loopOrderDish.vOrderID = initOrder.vOrderID;
            // IDs come from the page-level counter, so several dishes rebuilt in one session get
            // distinct IDs.
            loopOrderDish.vOrderDishID = posCommonApi.buildNewID(countDish.ToString());


            loopOrderDish.vPrintTime = posCommonApi.CDateNothing();
            loopOrderDish.vStatus = defineVariable.StatusAdd;
            loopOrderDish.vAddBy = defineVariable.currentUser.vID;
            loopOrderDish.vCategory = "";
            loopOrderDish.vChangeStatus = ""; 
            // Offsetting the click time by the counter gives each rebuilt dish a distinct,
            // increasing time, for example +1s, +2s, +3s.
            loopOrderDish.vClickTime = DateTime.Now.AddSeconds(countDish);
            loopOrderDish.vDeletedBy = "";
            loopOrderDish.vDeletedStatus = 0;
            loopOrderDish.vLastQuantity = 0;
            loopOrderDish.vModifyBy = "";
            loopOrderDish.vTables = "";

            menuSubDish localMenuSubDish = new menuSubDish();
            if (loopOrderDish.isSubDish())
            {
                localIsSubDish = 1;
            }
            else
            {
                localIsSubDish = 0;
            }
            // The comment XML is rebuilt from scratch with only the isSubDish flag. A
            // parentOrderDishID link is added afterwards by the caller for sub-dish dishes.
            string localXmlString = "";
            posCommonApi.updateAndAddFieldForXml(ref localXmlString, "isSubDish", localIsSubDish.ToString(), true);
            loopOrderDish.vComment = localXmlString;
            // Menu attributes are copied only when the menu dish was found; the callers have
            // already rejected dishes whose menu item is missing.
            if (localMenuDish.vItemID != "")
            {
                loopOrderDish.vPrintToWhere = localMenuDish.vPrintToWhere;




                loopOrderDish.vIsLiquor = takeOrderFunction.getMenuDishFoodTypeByID(localMenuDish.vFoodTypeID).vIsLiquor;
                loopOrderDish.setAppetizer(takeOrderFunction.getMenuDishFoodTypeByID(localMenuDish.vFoodTypeID).vIsAppetizer);




                loopOrderDish.setGroupDisc(localMenuDish.vGroupDisc.ToString());
                loopOrderDish.setIsScaleItem((localMenuDish.vIsScaleItem));
                localXmlString = loopOrderDish.vComment;
                // The isSubDish flag is then overwritten with the value from the menu dish's XML.
                posCommonApi.updateAndAddFieldForXml(ref localXmlString, "isSubDish", posCommonApi.getSingleTagXml(localMenuDish.vXmlDish, "isSubDish"), true);
                loopOrderDish.vComment = localXmlString;
                bool isNoRewardPoint = localMenuDish.isNoRewardPoint();
                // Reward-point exclusions are copied only when the menu sets them; otherwise the
                // values on the copied dish are left as they are.
                if (isNoRewardPoint)
                {
                    loopOrderDish.setNoRewardPoint(isNoRewardPoint);
                }

                bool isNoRedemmRewardPoint = localMenuDish.isNoRedemmRewardPoint();
                if (isNoRedemmRewardPoint)
                {
                    loopOrderDish.setNoRedeemRewardPoint(isNoRedemmRewardPoint);
                }

                loopOrderDish.setOrderDishName(localMenuDish.vDishName[0], localMenuDish.vDishName[1]);

                // A dish ordered through a request item is merged from the request's menu
                // sub-dish. It fails as "Not Found" when that sub-dish or the menu's size request
                // name is missing.
                if (loopOrderDish.vRequestItemID != "")
                {
                    localMenuSubDish = await globalVariable.posWcf.getMenuSubDish(loopOrderDish.vRequestItemID, initOrder.vStoreID);

                    if (localMenuSubDish.vItemID == "" || localMenuDish.getPopUpSelectSizeWithRequestName() == "")
                    {
                        loopOrderDish.vOrderDishID = "";
                        loopOrderDish.vStatus = "Not Found";
                        return loopOrderDish;
                    }



                    // A default size of -1 on the sub-dish means "unset", and 5 is used instead.
                    int localDefaultSize = 5;
                    if (localMenuSubDish.vDefaultSize == -1)
                    {
                        localDefaultSize = 5;
                    }
                    else
                    {
                        localDefaultSize = localMenuSubDish.vDefaultSize;
                    }

                    takeOrderFunction.addNewRequestToMergeToOrderDish(ref initOrder, ref loopOrderDish, localMenuDish, localMenuSubDish, localDefaultSize);
                }
                else
                {
                    // A dish that is now free on the menu but was charged before is refused.
                    // Otherwise the price is recomputed from the current menu, for example
                    // quantity 2 × 7.50 gives 15.00.
                    if (localMenuDish.vDishPrice[loopOrderDish.vSize] == 0 && loopOrderDish.vPrice != 0)
                    {
                        loopOrderDish.vOrderDishID = "";
                        loopOrderDish.vStatus = "Price changed";
                        return loopOrderDish;
                    }
                    loopOrderDish.vPrice = loopOrderDish.vQuantity * localMenuDish.vDishPrice[loopOrderDish.vSize];

                }
            }

            // Counters for the sub-dish checks below: accessories, request sub-dishes, and
            // requests that require a selection.
            double localPrice = 0;
            int localSubDishAutoWithSelectionCount = 0;
            int localSubDishAutoCount = 0;
            int localSubRequireSelectionCount = 0;

            foreach (orderSubDish loopOrderSubDish in loopOrderDish.vSubDish)
            {
                countSubDish++;
                loopOrderSubDish.vOrderDishID = loopOrderDish.vOrderDishID;
                loopOrderSubDish.vOrderSubDishID = posCommonApi.buildNewID(countSubDish.ToString());
                loopOrderSubDish.vStatus = defineVariable.StatusAdd;
                loopOrderSubDish.vClickTime = DateTime.Now.AddSeconds(countSubDish);
                loopOrderSubDish.vDeletedStatus = 0;
                loopOrderSubDish.vLastQuantity = 0;

                if (loopOrderSubDish.vType == (int)defineVariable.subDishType.accessory)
                {
                    localSubDishAutoWithSelectionCount++;
                }
                if (loopOrderSubDish.vType == (int)defineVariable.subDishType.request)
                {
                    localSubDishAutoCount++;
                    if (loopOrderSubDish.getIsRequireSelectionItem())
                    {
                        localSubRequireSelectionCount++;
                    }
                }

                // Items whose ID starts with "*:" are skipped without a menu lookup or repricing,
                // and are taken back out of the request count.
                if (loopOrderSubDish.vItemID.IndexOf("*:") == 0)
                {
                    localSubDishAutoCount--;
                    continue;
                }

                localMenuSubDish = await globalVariable.posWcf.getMenuSubDish(loopOrderSubDish.vItemID, initOrder.vStoreID);

                // If any sub-dish is missing or no longer offered on the web menu, the whole dish
                // fails; the reason is written to the dish's vStatus.
                if (!isOrderSubDishAvaiable(localMenuSubDish, ref loopOrderDish))
                {
                    loopOrderDish.vOrderDishID = "";
                    loopOrderDish.vStatus = "Not Found";
                    return loopOrderDish;
                }


                if (localMenuDish.vDishPrice[loopOrderDish.vSize] == 0 && loopOrderSubDish.vPrice != 0)
                {
                    loopOrderDish.vOrderDishID = "";
                    loopOrderDish.vStatus = "Price Changed";
                    return loopOrderDish;
                }

                // The sub-dish price is re-read for the dish's size and order type, then
                // multiplied by quantity and rounded to 2 places, for example 3 × 0.25 gives 0.75.
                localPrice = takeOrderFunction.getMenuSubItemPrice(localMenuSubDish, (defineVariable.ItemPrice)loopOrderDish.vSize, initOrder.vOrderType, -1);
                loopOrderSubDish.vPrice = posCommonApi.myMathRound(loopOrderSubDish.vQuantity * localPrice, 2);

                loopOrderSubDish.setOrderSubDishName(localMenuSubDish.vDishName[0], localMenuSubDish.vDishName[1]);






            }


            // The number of accessories must equal the menu's current count of auto accessories
            // with selection for this size, whenever either side uses accessories.
            if (localSubDishAutoWithSelectionCount > 0 || localMenuDish.vIsAutoAccessory)
            {
                if (localSubDishAutoWithSelectionCount != localMenuDish.getTotalAutoWithSelectionCount(loopOrderDish.vSize))
                {
                    loopOrderDish.vOrderDishID = "";
                    loopOrderDish.vStatus = "Item Changed";
                    return loopOrderDish;
                }
            }





            int localMustSelectSubItemCount;
            localMustSelectSubItemCount = localMenuDish.getTotalRequestCountForRequireSelection(loopOrderDish.vSize);
      
            // If the old order had required selections, their count must equal the menu's.
            // Otherwise the request count must be at least the menu's required count; for example,
            // a menu now needing 2 with only 1 present gives "Item Changed".
            if (localSubRequireSelectionCount > 0 && localSubRequireSelectionCount != localMustSelectSubItemCount)
            {
                loopOrderDish.vOrderDishID = "";
                loopOrderDish.vStatus = "Item Changed";
            }
            else if (localSubDishAutoCount < localMustSelectSubItemCount)
            {
                loopOrderDish.vOrderDishID = "";
                loopOrderDish.vStatus = "Item Changed";
            }

            return loopOrderDish;
        }

        /// <summary>
        /// Copies the selected dish, together with the dishes linked to it as children, into
        /// globalVariable.currentOrder. It returns false and records the reason in
        /// listDishIsNoStock when any part fails.
        /// </summary>
        private async Task<bool> addaNewDishAndSubDish()
        {
            bool result = false;
            string localOriginalDishID = "";
            menuDish localMenuDish = new menuDish();
            orderDish localOrderDish = new orderDish();
            orderDish localSubOrderDish = new orderDish();

            int currentRowIndex = getCurrentDishIndex();
            if (currentRowIndex == -1)
            {
                return result;
            }

            // The local copy shadows the field. Working on a deep clone keeps the rewriting done
            // by buildNewHistoryOrderDish off the order on screen.
            order localOrder = this.localOrder.DeepClone();

            localOrderDish = localOrder.vDish[currentRowIndex];
            // If the selected line is a child dish, its parent is found by parentOrderDishID. If
            // no parent is found, the line is still a sub-dish and the add is refused below.
            if (localOrderDish.isSubDish())
            {
                foreach (orderDish loopItem in localOrder.vDish)
                {
                    if (loopItem.vOrderDishID == localOrderDish.getParentOrderDishID())
                    {
                        localOrderDish = loopItem;
                        break;
                    }
                }
            }

            if (localOrderDish.isSubDish())
            {
                return result;
            }

            localMenuDish = await globalVariable.posWcf.getMenuDish(localOrderDish.vItemID);

            if (!isOrderDishAvaiable(localMenuDish, ref localOrderDish))
            {
                listDishIsNoStock.Add(localOrderDish);
                return result;
            }

            // The original ID is kept because buildNewHistoryOrderDish replaces it, and the
            // children are still linked by the old ID.
            localOriginalDishID = localOrderDish.vOrderDishID;


            // The new dish is built against the current order, so its order ID and store come from
            // there.
            localOrderDish = await buildNewHistoryOrderDish(localOrderDish, localMenuDish, globalVariable.currentOrder);

            menuDish localSubMenuDish = new menuDish();

            List<orderDish> localAutoOrderDish = new List<orderDish>();
            orderDish localNewOrderDish = new orderDish();
            // Every child dish that names the original parent is rebuilt and relinked to the
            // parent's new ID. The first failing child marks the parent failed and stops the loop.
            foreach (orderDish loopItem in localOrder.vDish)
            {
                if (loopItem.getParentOrderDishID() == localOriginalDishID)
                {
                    localSubOrderDish = loopItem;
                    localNewOrderDish = new orderDish();
                    localSubMenuDish = await globalVariable.posWcf.getMenuDish(localSubOrderDish.vItemID);

                    if (!isOrderDishAvaiable(localSubMenuDish, ref localSubOrderDish))
                    {
                        listDishIsNoStock.Add(localSubOrderDish);
                        localOrderDish.vOrderDishID = "";
                        localOrderDish.vStatus = "Not Found Other Sub Dish";
                        break;
                    }


                    localNewOrderDish = await buildNewHistoryOrderDish(localSubOrderDish, localSubMenuDish, globalVariable.currentOrder);

                    string localComment = localNewOrderDish.vComment;
                    posCommonApi.updateAndAddFieldForXml(ref localComment, "parentOrderDishID", localOrderDish.vOrderDishID, true);
                    localNewOrderDish.vComment = localComment;
                    if (localNewOrderDish.vOrderDishID == "")
                    {
                        listDishIsNoStock.Add(localNewOrderDish);
                        localOrderDish.vOrderDishID = "";
                        localOrderDish.vStatus = "Not Found Other Sub Dish";
                        break;
                    }
                    localAutoOrderDish.Add(localNewOrderDish);
                }
            }

            // The number of rebuilt child dishes must match the menu's required count of auto
            // dishes; a mismatch means the menu has changed since the old order.
            if (localMenuDish.vIsAutoDish || localAutoOrderDish.Count > 0)
            {
                if (localAutoOrderDish.Count != localMenuDish.getTotalAutoDishRequireSelectionCount())
                {
                    localOrderDish.vOrderDishID = "";
                    localOrderDish.vStatus = "Item Changed";
                }
            }

            // The parent is recorded as rejected so the alert shows its name and reason.
            if (localOrderDish.vOrderDishID == "")
            {
                this.listDishIsNoStock.Add(localOrderDish);
                result = false;
                return result;
            }

            // The parent is appended before its children, so the children follow it in the current
            // order's dish list.
            globalVariable.currentOrder.vDish.Add(localOrderDish);

            globalVariable.currentOrder.vDish.AddRange(localAutoOrderDish);

            result = true;
            return result;


        }

        /// <summary>
        /// Runs the single-dish add for each top-level dish of the shown order. A failed dish is
        /// recorded and skipped, and the loop goes on, so the method returns true however many
        /// dishes failed.
        /// </summary>
        private async Task<bool> addAllNewDish()
        {
            bool result = false;
            string localOriginalDishID = "";
            menuDish localMenuDish = new menuDish();
            orderDish localOrderDish = new orderDish();
            orderDish localSubOrderDish = new orderDish();

            // This loop passes localOrder's own dish objects, not a clone, so
            // buildNewHistoryOrderDish rewrites them in place.
            foreach (orderDish loopOrderDish in localOrder.vDish)
            {
                if (loopOrderDish.isSubDish())
                {
                    continue;
                }
                localOrderDish = new orderDish();
                localOrderDish = loopOrderDish;


                localMenuDish = await globalVariable.posWcf.getMenuDish(localOrderDish.vItemID);

                if (!isOrderDishAvaiable(localMenuDish, ref localOrderDish))
                {
                    // Clearing the ID makes this dish read as failed in the same way as the later
                    // checks.
                    localOrderDish.vOrderDishID = "";
                    listDishIsNoStock.Add(localOrderDish);
                    continue;
                }

                localOriginalDishID = localOrderDish.vOrderDishID;


                localOrderDish = await buildNewHistoryOrderDish(localOrderDish, localMenuDish, globalVariable.currentOrder);

                menuDish localSubMenuDish = new menuDish();

                List<orderDish> localAutoOrderDish = new List<orderDish>();
                orderDish localNewOrderDish = new orderDish();
                foreach (orderDish loopItem in localOrder.vDish)
                {
                    if (loopItem.getParentOrderDishID() == localOriginalDishID)
                    {
                        localSubOrderDish = loopItem;
                        localNewOrderDish = new orderDish();
                        localSubMenuDish = await globalVariable.posWcf.getMenuDish(localSubOrderDish.vItemID);

                        if (!isOrderDishAvaiable(localSubMenuDish, ref localSubOrderDish))
                        {
                            listDishIsNoStock.Add(localSubOrderDish);
                            localOrderDish.vOrderDishID = "";
                            localOrderDish.vStatus = "Not Found Other Sub Dish";
                            break;
                        }


                        localNewOrderDish = await buildNewHistoryOrderDish(localSubOrderDish, localSubMenuDish, globalVariable.currentOrder);

                        string localComment = localNewOrderDish.vComment;
                        posCommonApi.updateAndAddFieldForXml(ref localComment, "parentOrderDishID", localOrderDish.vOrderDishID, true);
                        localNewOrderDish.vComment = localComment;
                        if (localNewOrderDish.vOrderDishID == "")
                        {
                            listDishIsNoStock.Add(localNewOrderDish);
                            localOrderDish.vOrderDishID = "";
                            localOrderDish.vStatus = "Not Found Other Sub Dish";
                            break;
                        }
                        localAutoOrderDish.Add(localNewOrderDish);
                    }
                }

                if (localMenuDish.vIsAutoDish || localAutoOrderDish.Count > 0)
                {
                    if (localAutoOrderDish.Count != localMenuDish.getTotalAutoDishRequireSelectionCount())
                    {
                        localOrderDish.vOrderDishID = "";
                        localOrderDish.vStatus = "Item Changed";
                    }
                }

                if (localOrderDish.vOrderDishID == "")
                {
                    this.listDishIsNoStock.Add(localOrderDish);
                }
                else
                {
                    globalVariable.currentOrder.vDish.Add(localOrderDish);

                    globalVariable.currentOrder.vDish.AddRange(localAutoOrderDish);
                }
             }

            result = true;
            return result;


        }


        /// <summary>
        /// Sets labels, button texts and messages for the given language. It does nothing when that
        /// language is already applied, and it changes no text for values other than name1 and
        /// name2.
        /// </summary>
        private void changeLangForForm(int initMaskLang)
        {
            if (localMaskLang == initMaskLang)
            {
                return;
            }

            localMaskLang = initMaskLang;

            if (initMaskLang == (int)defineVariable.Language.name1)
            {
                lblNameLastTenTitle.Text = "Last 10 orders History";
                lblNameSubTotal.Text = "Sub Total";
                lblNameDiscount.Text = "Discount";
                lblNameTax.Text = "Tax";
                lblNameTip.Text = "Tip";
                lblNameTotal.Text = "Total";
                btnCancel.Text = "Cancel";
                btnAddDish.Text = "Add a Dish";
                msgAddress = "Address";
                msgTryAgain = "Please try it again";
                msgEnterPhoneNoForCustomer = "Please enter phone number for getting customer history";
                noOrderHistory = "There is no Order History";
                btnAddAllDish.Text = "Add All";
                msgDoYouWantToContinueAddOneMoreDish = "Do you want to continue add one more dish?";
                msgTheFollowingItemDoNotHaveInStock = $"The following item(s) were out of stock{System.Environment.NewLine} and did not add to the order.";
                msgTheSystemDoesNotAllow = "The System does not allow.";
            }
            else  if (initMaskLang == (int)defineVariable.Language.name2)
            {
                lblNameLastTenTitle.Text = "过去10个订单记录";
                lblNameSubTotal.Text = "小计";
                lblNameDiscount.Text = "折扣";
                lblNameTax.Text = "税";
                lblNameTip.Text = "小费";
                lblNameTotal.Text = "合计";
                btnCancel.Text = "取消";
                btnAddDish.Text = "加一道菜";
                msgAddress = "地址";
                msgTryAgain = "请重试";
                msgEnterPhoneNoForCustomer = "请输入电话号码然后找客户的记录";
                noOrderHistory = "没有任何订单的记录";
                btnAddAllDish.Text = "加全部";
                msgDoYouWantToContinueAddOneMoreDish = "你想要继续增加另外一个菜吗?";
                msgTheFollowingItemDoNotHaveInStock = $"下列的项目没有足够库存.没有增添在订单里.";
                msgTheSystemDoesNotAllow = "系统不允许.";
            }


        }

        private bool checkAndUpdateInventory(orderDish initOrderDish, double initQt, bool initIsAskReturn = false)
        {
            return true;
        }

        /// <summary>
        /// Builds the rejection alert text: a heading, then one "name - reason" line for each
        /// rejected dish, such as "Failed to Add to List" followed by "Soup - Out Of Stock".
        /// </summary>
        private string getStringOutStockInListItem()
        {
            string result = "Failed to Add to List";
            // Each entry is cast to orderDish; everything added to the list in this page is an
            // orderDish.
            foreach (orderDish localItem in this.listDishIsNoStock)
            {
                result += $"{System.Environment.NewLine}{localItem.getOrderDishName(globalVariable.maskLang)} - {localItem.vStatus}";
            }
            return result;
        }

        /// <summary>
        /// Accepts a dish only if its menu item exists, is in stock and is offered for web orders.
        /// The dish must also not be a free coupon item, and a top-level dish must have a non-zero
        /// price. The first reason that applies is written to the dish's vStatus.
        /// </summary>
        private bool isOrderDishAvaiable(menuDish initMenuDish, ref orderDish initOrderDish)
        {


            bool result = false;
            menuDish localMenuDish = initMenuDish;
            // Zero price is refused only for top-level dishes; a child dish may be free because it
            // comes with its parent.
            if (localMenuDish.vItemID == "" || localMenuDish.vIsOutOfStock || !localMenuDish.vIsWebOrder ||
                initOrderDish.isFreeCouponItem() || (!initOrderDish.isSubDish() && initOrderDish.vPrice == 0))
            {

                if (localMenuDish.vItemID == "")
                {
                    initOrderDish.vStatus = "Not Found";
                }
                else
                    if (localMenuDish.vIsOutOfStock)
                {
                    initOrderDish.vStatus = "Out Of Stock";
                }
                else
                    if (!localMenuDish.vIsWebOrder)
                {
                    initOrderDish.vStatus = "Do Not List In current menu";
                }
                else
                    if (initOrderDish.isFreeCouponItem())
                {
                    initOrderDish.vStatus = "Do Not Allow Free Item";
                }
                else
                    if (!initOrderDish.isSubDish() && initOrderDish.vPrice == 0)
                {
                    initOrderDish.vStatus = "Do Not Allow Free Item";
                }
                result = false;
            }
            else
            {
                result = true;
            }
            return result;
        }

        /// <summary>
        /// Checks that a sub-dish still exists on the web menu. A failure reason is written to the
        /// parent dish's vStatus because the whole dish is rejected.
        /// </summary>
        private bool isOrderSubDishAvaiable(menuSubDish initMenuSubDish, ref orderDish initOrderDish)
        {


            bool result = false;
            menuSubDish localMenuSubDish = initMenuSubDish;
            if (localMenuSubDish.vItemID == "" || !localMenuSubDish.vIsWebOrder)
            {

                if (localMenuSubDish.vItemID == "")
                {
                    initOrderDish.vStatus = "Not Found";
                }
                else
                    if (!localMenuSubDish.vIsWebOrder)
                {
                    initOrderDish.vStatus = "Do Not List In current menu";
                }
                result = false;
            }
            else
            {
                result = true;
            }
            return result;
        }
    }
}

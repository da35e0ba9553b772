/*
 * Shows one combo-choice group as a title, a subtitle with the selection rule, and a grid of
 * option buttons laid out three to a row. initialLayoutButton must run first: it takes the
 * customComboChoice out of the itemDisplay, copies its colours, and calls refreshLayout. That
 * leads to displayButtonLayout and then displayAllItem, which resets the selection and rebuilds
 * every button. After a rebuild, localListSelectItem and the choice's vSelectListItem are the same
 * list. So getIntoSelectItem fills what getTotalPrice reads, and button clicks are passed on
 * through itemClick.
 */
using System;
using System.Collections.Generic;
using Xamarin.Forms;
using Xamarin.Forms.Xaml;
using velmeTia;
using static velmeTia.defineVariable;

namespace solvaRa.Views
{
    [XamlCompilation(XamlCompilationOptions.Compile)]
    public partial class myUserControlComboChoice3 : ContentView
    {
        /// <summary>
        /// Placeholder until initialLayoutButton replaces it with the caller's layout.
        /// </summary>
        private itemDisplay localButtonLayout = new itemDisplay("", 0, 0);
        private string msgMakeASelection = "Make a Selection";
        private int defaultCollapsedHeight = 58;
        private int defaultExpandHeight = 130;
        private bool localIsMultiSelection;
        /// <summary>
        /// After clearItemSelection this is the same list object as
        /// localCustomComboChoice.vSelectListItem, so filling one fills the other.
        /// </summary>
        private List<object> localListSelectItem = new List<object>();
        private double localTotalPrice;
        private string msgItems = "Items";
        private Color localSelectionColor;
        private Color localUnSelectionColor;
        /// <summary>
        /// Stays null until initialLayoutButton runs; every layout and selection method reads it.
        /// </summary>
        private customComboChoice localCustomComboChoice;
        /// <summary>
        /// Raised for every option button click, with the clicked button passed on as sender.
        /// </summary>
        public event EventHandler itemClick;

        public myUserControlComboChoice3()
        {
            InitializeComponent();
            // These defaults only hold until initialLayoutButton copies the colours from the
            // itemDisplay.
            localSelectionColor = Color.LightGreen;
            localUnSelectionColor = Color.LightGray;
        }
        private void enableButton(bool initIsEnable)
        {
            IsEnabled = initIsEnable;
        }

        public void initialLayoutButton(itemDisplay initButtonLayout)
        {
            enableButton(true);
            // The cast throws InvalidCastException if vObjItem holds anything other than a
            // customComboChoice.
            localCustomComboChoice = (customComboChoice)initButtonLayout.vObjItem;
            localButtonLayout = initButtonLayout;
            localSelectionColor = localButtonLayout.vSelectionColor;
            localUnSelectionColor = localButtonLayout.vUnSelectionColor;
            refreshLayout();
        }

        //================================================================================================
        //Method:分析選定的結果,回傳給呼叫端
        //================================================================================================
        public void getIntoSelectItem()
        {
            // Clearing and refilling keeps the same list object, so localListSelectItem sees the
            // new selection too.
            localCustomComboChoice.vSelectListItem.Clear();

            // The casts depend on displayAllItem's structure: only Grid rows in sLAllOption and
            // only option buttons inside each row.
            foreach (Grid gridRow in sLAllOption.Children)
            {
                foreach (myUserControlButtonItem3 x in gridRow.Children)
                {
                    // Buttons that return null are left out, so only buttons with a selected item
                    // are added.
                    if (x.getSelectItem() != null)
                    {
                        localCustomComboChoice.vSelectListItem.Add(x.getSelectItem());
                    }
                }
            }
        }

        public void refreshLayout()
        {
            displayButtonLayout();
        }

        //================================================================================================
        //Method:切換顯示的UI
        //================================================================================================
        private void displayButtonLayout()
        {
            string showMsg = "";
            // With dual names on, the helper builds the title from the full name set; otherwise
            // the name at index maskLang is used.
            if (defineVariable.restaurant.vIsUseDualName == true)
            {
                showMsg = globalVariable.getItemNameForDualName(localCustomComboChoice.vName, localCustomComboChoice.vName[globalVariable.maskLang]);
            }
            else
            {
                showMsg = localCustomComboChoice.vName[globalVariable.maskLang];
            }

            // A description is appended in parentheses; for example, name "Sauce" with description
            // "pick one" gives "Sauce ( pick one )".
            if (localCustomComboChoice.vDescription != "")
            {
                showMsg = showMsg + " ( " + localCustomComboChoice.vDescription + " )";
            }

            // A required group locks the toggle on. An optional multi-selection group unlocks it.
            // The optional single-choice branch doesn't call setRequireForSelection, so the toggle
            // keeps its current state.
            if (localCustomComboChoice.vIsRequireSelection == true)
            {
                lblTitle.Text = showMsg;
                lblSubTitle.Text = "Required - Choose 1.";
                setRequireForSelection(true);
            }
            else
            {
                if (localCustomComboChoice.vIsMultiSelection == false)
                {
                    lblTitle.Text = showMsg;
                    lblSubTitle.Text = "Optional - Choose 1.";
                }
                else
                {
                    lblTitle.Text = showMsg;
                    // Zero or a negative limit is shown as no maximum.
                    if (localCustomComboChoice.vLimitedQty > 0)
                    {
                        lblSubTitle.Text = "Optional - Choose a maximum of " + localCustomComboChoice.vLimitedQty + ".";
                    }
                    else
                    {
                        lblSubTitle.Text = "Optional - Choose as many as you like.";
                    }
                    setRequireForSelection(false);
                }
            }

            displayAllItem();
        }

        //================================================================================================
        //Method:初始化所有的選項
        //================================================================================================
        public void clearItemSelection()
        {
            // A new list is assigned instead of clearing, so any list vSelectListItem held before
            // is detached and left unchanged.
            localListSelectItem = new List<object>();
            localCustomComboChoice.vSelectListItem = localListSelectItem;
        }

        public void displayAllItem()
        {
            clearItemSelection();
            sLAllOption.Children.Clear();
            // i counts the buttons in the current row: 0 starts a new three-column row, and
            // reaching 3 commits the row and resets i.
            int i = 0;
            // Replaced as soon as the first option arrives; with an empty vComboList no row is
            // ever added.
            Grid gridRow = new Grid();
            foreach (object y in localCustomComboChoice.vComboList)
            {
                myUserControlButtonItem3 x = new myUserControlButtonItem3();
                // Each button gets the whole choice, its own option object, the web endpoint and
                // the group's colours.
                x.initialLayoutButton(localCustomComboChoice, y, globalVariable.globleWebUriEndPoint, localSelectionColor, localUnSelectionColor);
                x.itemClick += TempmyUserControlButtonItem3_itemClick;
                x.HorizontalOptions = LayoutOptions.FillAndExpand;
                if (i == 0)
                {
                    gridRow = new Grid
                    {
                        VerticalOptions = LayoutOptions.FillAndExpand,
                        ColumnDefinitions =
                        {
                        new ColumnDefinition { Width = new GridLength(1,GridUnitType.Star) },
                        new ColumnDefinition { Width = new GridLength(1,GridUnitType.Star) },
                        new ColumnDefinition { Width = new GridLength(1,GridUnitType.Star) }
                        }
                    };
                }
                // i is incremented before placement, so the button goes in column i - 1.
                i++;
                if (i == 1)
                {
                    gridRow.Children.Add(x, 0, 0);
                }
                else if (i == 2)
                {
                    gridRow.Children.Add(x, 1, 0);
                }
                else if (i == 3)
                {
                    gridRow.Children.Add(x, 2, 0);
                    sLAllOption.Children.Add(gridRow);
                    i = 0;
                }
            }

            // Adds a partly filled last row; for example, 7 options give rows of 3, 3 and 1.
            if (i != 0)
            {
                sLAllOption.Children.Add(gridRow);
            }
        }

        private void TempmyUserControlButtonItem3_itemClick(object sender, EventArgs e)
        {
            // When the sender's ToString gives "1", every button in the grid, the clicked one
            // included, gets addRemoveQty(-1) before the click is passed on.
            if (sender.ToString() == "1")
            {
                foreach (Grid gridRow in sLAllOption.Children)
                {
                    foreach (myUserControlButtonItem3 x in gridRow.Children)
                    {
                        x.addRemoveQty(-1);
                    }
                }
            }
            itemClick(sender, new EventArgs());
        }

        /// <summary>
        /// Adds up the price of every object in localListSelectItem, each multiplied by the
        /// choice's vQty. menuFoodType entries and any other object types add nothing. For example,
        /// a menuDish priced 3.5 with vQty 2 adds 7.
        /// </summary>
        private double getTotalPrice()
        {
            double total = 0;
            double subTotal = 0;
            double localSubTotal = 0;
            foreach (object localObj in localListSelectItem)
            {
                if ((localObj is menuFoodType) == false)
                {
                    if (localObj is menuDish)
                    {
                        // Plain dishes are priced by the choice's dish size and the order type.
                        localSubTotal = takeOrderFunction.getMenuDishPrice((menuDish)localObj, localCustomComboChoice.vDishSize, localCustomComboChoice.vLocalOrder.vOrderType);
                        total = total + (localSubTotal * localCustomComboChoice.vQty);
                    }
                    else if (localObj is menuSubDish)
                    {
                        menuSubDish localSubDish = (menuSubDish)localObj;
                        int localIsSize = (int)ItemPrice.notSetSize;
                        if (localSubDish.vType == (int)subDishType.request) //1:fix size, default size isDefault
                        {
                            // With the size pop-up on, a request sub-dish is priced together with
                            // the main dish at its default size.
                            if (localCustomComboChoice.vIsPopUpSelectSizeWithRequest == true)
                            {
                                // A default size of -1 falls back to notSetSize.
                                if (localSubDish.vDefaultSize == -1)
                                {
                                    localIsSize = (int)ItemPrice.notSetSize;
                                }
                                else
                                {
                                    localIsSize = localSubDish.vDefaultSize;
                                }
                                localSubTotal = takeOrderFunction.getMenuDishAndRequestWithPrice(localCustomComboChoice.vLocalOrder, localCustomComboChoice.vMenuDish, localSubDish, localIsSize);
                                total = total + (localCustomComboChoice.vQty * localSubTotal);
                            }
                            else
                            {
                                // Merge-type requests are also priced together with the main dish,
                                // but at notSetSize; other requests use the sub-item price alone.
                                if ((localSubDish.getTypeRequest() == (int)typeRequest.mergeDish) || (localSubDish.getTypeRequest() == (int)typeRequest.mergeDishUseSubDishPrice))
                                {
                                    localSubTotal = takeOrderFunction.getMenuDishAndRequestWithPrice(localCustomComboChoice.vLocalOrder, localCustomComboChoice.vMenuDish, localSubDish, localIsSize);
                                    total = total + (localCustomComboChoice.vQty * localSubTotal);
                                }
                                else
                                {
                                    subTotal = takeOrderFunction.getMenuSubItemPrice(localSubDish, (ItemPrice)localIsSize, localCustomComboChoice.vLocalOrder.vOrderType);
                                    total = total + (localCustomComboChoice.vQty * subTotal);
                                }
                            }
                        }
                        else
                        {
                            // Sub-dishes that aren't requests always use the sub-item price at
                            // notSetSize.
                            subTotal = takeOrderFunction.getMenuSubItemPrice(localSubDish, (ItemPrice)localIsSize, localCustomComboChoice.vLocalOrder.vOrderType);
                            total = total + (localCustomComboChoice.vQty * subTotal);
                        }
                    }
                }
            }
            return total;
        }

        public void setRequireForSelection(bool initIsRequestSelection)
        {
            // Required: the toggle is forced on and can't be changed.
            if (initIsRequestSelection == true)
            {
                chkSelectTitle.IsEnabled = false;
                chkSelectTitle.IsToggled = true;
            }
            else
            {
                // Optional: the toggle is only enabled, and its current on or off state is kept.
                chkSelectTitle.IsEnabled = true;
            }
        }
    }
}

/*
 * Lets the user pick items for one combo choice and shows the picked items and their added price.
 * initialLayoutButton must run first: it takes the customComboChoice from the itemDisplay's
 * vObjItem, and every display method reads it. The button opens PageSelectItem modally, passing
 * the title, the layout and this control in a passDataBindingContext. When that page disappears,
 * its ListSelectItem becomes the local selection and is written back to vSelectListItem. Each
 * redraw relabels the button and recomputes the total price into vTotalPrice.
 */
using System;
using System.Collections.Generic;

using velmeTia;
using Xamarin.Forms;

namespace solvaRa.Views
{
    public partial class myUserControlComboChoice : ContentView
    {
        //standard value
        private itemDisplay localButtonLayout = new itemDisplay("", 0, 0);

        bool localIsMultiSelection = false;

        string msgMakeASelection = "Make a Selection";
        int defaultCollapsedHeight = 58;
        int defaultExpandHeight = 130;

        /// <summary>
        /// Current selection, holding menuDish, menuSubDish or menuFoodType objects. Whenever it is
        /// replaced, the same list object is also assigned to
        /// localCustomComboChoice.vSelectListItem.
        /// </summary>
        List<object> localListSelectItem = new List<object>();

        /// <summary>
        /// Last total from getTotalPrice, mirrored into localCustomComboChoice.vTotalPrice and
        /// shown in lblPrice.
        /// </summary>
        double localTotalPrice = 0;

        /// <summary>
        /// Set only by initialLayoutButton, which must run before any display or selection method.
        /// </summary>
        customComboChoice localCustomComboChoice;

        /// <summary>
        /// Suffix after the item count on the button. changeLangForForm swaps it with the language.
        /// </summary>
        string msgItems = "Items";

        public myUserControlComboChoice()
        {
            InitializeComponent();

            btnSelectItem.Clicked += BtnSelectItem_Clicked;
        }

        #region "button for enable buttonm view"

        private void enableButton(bool initIsEnable)
        {
            // Disabling the whole view also disables btnSelectItem, so a second tap is ignored
            // while the page is built.
            IsEnabled = initIsEnable;
        }

        #endregion

        #region "button for btnSelectItem"

        private void BtnSelectItem_Clicked(object sender, EventArgs e)
        {
            enableButton(false);

            Page tempPage = new PageSelectItem();
            passDataBindingContext tempPassDataBindingContext = new passDataBindingContext();
            tempPassDataBindingContext.title = lblTitle.Text;
            tempPassDataBindingContext.itemDisplayObj = localButtonLayout;
            tempPassDataBindingContext.myUserControlComboChoiceObj = this;
            tempPage.BindingContext = tempPassDataBindingContext;
            // Runs each time the modal page disappears. It reads ListSelectItem from the binding
            // context object set above, so whatever the page stored there becomes the selection,
            // and then titles, button text and price are redrawn.
            tempPage.Disappearing += (sender2, e2) =>
            {
                localListSelectItem = ((passDataBindingContext)tempPage.BindingContext).ListSelectItem;
                localCustomComboChoice.vSelectListItem = localListSelectItem;
                displayButtonLayout();
            };
            // Not awaited, so the next line re-enables the view as soon as the push call returns,
            // not when the page closes.
            Navigation.PushModalAsync(tempPage);

            enableButton(true);
        }

        private void TempPageSelectItem_Disappearing(object sender, EventArgs e)
        {
            
        }

        #endregion

        /// <summary>
        /// vObjItem must be a customComboChoice, or the cast throws InvalidCastException.
        /// </summary>
        public void initialLayoutButton(itemDisplay initButtonLayout)
        {
            enableButton(true);

            localCustomComboChoice = (customComboChoice)initButtonLayout.vObjItem;
            localButtonLayout = initButtonLayout;

            // From here on, flipping the switch shows or hides the button through
            // displaySelectionLayout.
            chkSelectTitle.Toggled += ChkSelectTitle_Toggled;

            resizeLayout();
            refreshLayout();
        }

        //animation check selection
        private void ChkSelectTitle_Toggled(object sender, ToggledEventArgs e)
        {
            displaySelectionLayout();
        }

        /// <summary>
        /// The language is set first, so the messages used by displaySelectItem are current.
        /// displaySelectionLayout may clear the selection before displayButtonLayout relabels
        /// everything. When the switch is on, displaySelectItem runs twice.
        /// </summary>
        public void refreshLayout()
        {
            //refresh display language
            changeLangForForm(globalVariable.maskLang);

            //display button layout
            displaySelectionLayout();
            displayButtonLayout();
        }

        #region "displayButtonLayout"

        /// <summary>
        /// Builds the title from the choice's name, plus " - description" when the description is
        /// non-empty. It then picks the subtitle rule: required, multi-select with or without a
        /// limit, or single optional. Only the first two branches call setRequireForSelection, so a
        /// single optional choice keeps the switch's current enabled state.
        /// </summary>
        private void displayButtonLayout()
        {
            string title = "";

            if (defineVariable.restaurant.vIsUseDualName)
            {
                title = globalVariable.getItemNameForDualName(localCustomComboChoice.vName, localCustomComboChoice.vName[globalVariable.maskLang]);
            }
            else
            {
                title =localCustomComboChoice.vName[globalVariable.maskLang];
            }

            if (localCustomComboChoice.vDescription != "")
            {
                title = title + " - " + localCustomComboChoice.vDescription;
            }

            if (localCustomComboChoice.vIsRequireSelection)
            {
                lblTitle.Text = title;
                lblSubTitle.Text = "Required - Choose 1.";

                setRequireForSelection(true);
            }
            else
            {
                if (localCustomComboChoice.vIsMultiSelection)
                {
                    lblTitle.Text = title;

                    if (localCustomComboChoice.vLimitedQty>0)
                    {
                        // For example, vLimitedQty 3 gives "Optional - Choose a maximum of 3.". A
                        // value of 0 or less falls to the unlimited message.
                        lblSubTitle.Text = "Optional - Choose a maximum of " + localCustomComboChoice.vLimitedQty.ToString() + ".";
                    }
                    else
                    {
                        lblSubTitle.Text = "Optional - Choose as many as you like.";
                    }

                    setRequireForSelection(false); 
                }
                else
                {
                    lblTitle.Text = title;
                    lblSubTitle.Text = "Optional - Choose 1.";
                }
            }

            displaySelectItem();
        }

        #endregion

        #region "selection function"

        /// <summary>
        /// Assigns a fresh list to both holders rather than emptying the old one, so anyone still
        /// holding the old list keeps its contents. Labels and price are not updated here.
        /// </summary>
        public void clearItemSelection()
        {
            localListSelectItem = new List<object>();
            localCustomComboChoice.vSelectListItem = localListSelectItem;
        }

        /// <summary>
        /// Button text rule: an empty selection shows msgMakeASelection, and a single dish or
        /// sub-dish shows its name in the current or dual-name form. Otherwise the count and
        /// msgItems are shown, e.g. three items give "3 Items". The price is then recomputed
        /// whatever the text.
        /// </summary>
        public void displaySelectItem()
        {
            if (localListSelectItem.Count == 0)
            {
                btnSelectItem.Text = msgMakeASelection;
            }
            else if (localListSelectItem.Count == 1)
            {
                if (localListSelectItem[0] is menuDish)
                {
                    menuDish tempMenuDish = (menuDish)localListSelectItem[0];

                    if (defineVariable.restaurant.vIsUseDualName)
                    {
                        btnSelectItem.Text = globalVariable.getItemNameForDualName(tempMenuDish.vDishName, tempMenuDish.vDishName[globalVariable.maskLang]);
                    }
                    else
                    {
                        btnSelectItem.Text = tempMenuDish.vDishName[globalVariable.maskLang];
                    }
                }
                else if(localListSelectItem[0] is menuSubDish)
                {
                    menuSubDish tempMenuDish = (menuSubDish)localListSelectItem[0];

                    if (defineVariable.restaurant.vIsUseDualName)
                    {
                        btnSelectItem.Text = globalVariable.getItemNameForDualName(tempMenuDish.vDishName, tempMenuDish.vDishName[globalVariable.maskLang]);
                    }
                    else
                    {
                        btnSelectItem.Text = tempMenuDish.vDishName[globalVariable.maskLang];
                    }
                }
                else
                {
                    // A single item of any other type, such as menuFoodType, is shown as "1
                    // Items".
                    btnSelectItem.Text = localListSelectItem.Count.ToString() + " " + msgItems;
                }
            }
            else
            {
                btnSelectItem.Text = localListSelectItem.Count.ToString() + " " + msgItems;
            }


            //calculate price 
            localTotalPrice = getTotalPrice();
            localCustomComboChoice.vTotalPrice = localTotalPrice;

            // The "C" format uses the current culture's currency, e.g. 4.5 under en-US shows "+
            // $4.50".
            lblPrice.Text = "+ " + string.Format("{0:C}", localTotalPrice);
        }

        /// <summary>
        /// Sums each selected item's unit price multiplied by the choice's vQty. Dish and sub-dish
        /// prices use the choice's vDishSize and the order type of vLocalOrder. For example, two
        /// sub-dishes at 1.5 and 2 with vQty 2 give 7. Food types add nothing, and an empty
        /// selection gives 0.
        /// </summary>
        private double getTotalPrice()
        {
            double tempTotal = 0;
            double temp = 0;

            foreach (object temp1 in localListSelectItem)
            {
                if (temp1 is menuFoodType)
                {
                    continue;
                }
                else if (temp1 is menuDish)
                {
                    temp = takeOrderFunction.getMenuDishPrice(((menuDish)temp1), localCustomComboChoice.vDishSize, localCustomComboChoice.vLocalOrder.vOrderType);

                    tempTotal = tempTotal + (temp * localCustomComboChoice.vQty);
                }
                else if (temp1 is menuSubDish)
                {
                    menuSubDish temp2 = (menuSubDish)temp1;
                    // Size value passed to getMenuDishAndRequestWithPrice. It stays 5 unless a
                    // pop-up-size request has a default size other than -1.
                    int tempSelectItemPrice = 5;

                    if (temp2.vType == (int)defineVariable.subDishType.request)
                    {//size
                        // With pop-up size selection, every request is priced together with the
                        // combo's dish at the chosen size.
                        if (localCustomComboChoice.vIsPopUpSelectSizeWithRequest)
                        {
                            if (temp2.vDefaultSize == -1)
                            {//incase default size is none, take default by size
                                tempSelectItemPrice = 5;
                            }else{
                                tempSelectItemPrice = temp2.vDefaultSize;
                            }

                            temp = takeOrderFunction.getMenuDishAndRequestWithPrice(localCustomComboChoice.vLocalOrder, localCustomComboChoice.vMenuDish, temp2, tempSelectItemPrice);
                            tempTotal = tempTotal + (localCustomComboChoice.vQty * temp);
                        }
                        else
                        {
                            // Merge-dish request types are priced together with the dish using the
                            // initial size value. Other requests are priced on their own, like
                            // ordinary sub-dishes.
                            if (temp2.getTypeRequest() == (int)defineVariable.typeRequest.mergeDishUseSubDishPrice || temp2.getTypeRequest() == (int)defineVariable.typeRequest.mergeDish)
                            {//dish request or pre suffix request
                                temp = takeOrderFunction.getMenuDishAndRequestWithPrice(localCustomComboChoice.vLocalOrder, localCustomComboChoice.vMenuDish, temp2, tempSelectItemPrice);
                                tempTotal = tempTotal + (localCustomComboChoice.vQty * temp);
                            }
                            else
                            {//standard request
                                temp = takeOrderFunction.getMenuSubItemPrice(temp2, (defineVariable.ItemPrice)localCustomComboChoice.vDishSize, localCustomComboChoice.vLocalOrder.vOrderType, -1);
                                tempTotal = tempTotal + (localCustomComboChoice.vQty * temp);
                            }
                        }
                    }
                    else
                    {//subdish and others
                        temp = takeOrderFunction.getMenuSubItemPrice(temp2, (defineVariable.ItemPrice)localCustomComboChoice.vDishSize, localCustomComboChoice.vLocalOrder.vOrderType, -1);
                        tempTotal = tempTotal + (localCustomComboChoice.vQty * temp);
                    }
                }
            }

            return tempTotal;
        }

        #endregion

        #region "set required switch and layout"

        /// <summary>
        /// A required choice locks the switch on and disables it. Otherwise the switch is only
        /// re-enabled and keeps its state. Setting IsToggled to true raises Toggled when it was
        /// off, which, once initialLayoutButton has subscribed, shows the button.
        /// </summary>
        public void setRequireForSelection(bool initIsRequestSelection)
        {
            //check require and turn on switch 
            if (initIsRequestSelection)
            {
                chkSelectTitle.IsEnabled = false;
                chkSelectTitle.IsToggled = true;
            }
            else
            {
                chkSelectTitle.IsEnabled = true;
            }
        }

        /// <summary>
        /// Switch off hides the button and discards the selection, so an optional choice cannot
        /// keep items while it is turned off.
        /// </summary>
        private void displaySelectionLayout()
        {
            if (chkSelectTitle.IsToggled)
            {
                btnSelectItem.IsVisible = true;
                displaySelectItem();
            }
            else
            {
                btnSelectItem.IsVisible = false;
                clearItemSelection();
            }
        }

        #endregion

        private void CheckBox1_CheckedChanged(object sender, EventArgs e)
        {
            refreshLayout();
        }

        #region "adjust layout"

        //new adjust layout
        private void resizeLayout()
        {
        }

        private void myUserControlComboChoice_Resize(object sender, EventArgs e)
        {
            resizeLayout();
        }

        #endregion

        #region "re-entry"

        /// <summary>
        /// Takes the caller's list itself as the selection, shared with vSelectListItem, then
        /// redraws titles, button text and price, the same as when the modal page disappears.
        /// </summary>
        public void returnFromOtherScreen(List<object> initSelectListItem)
        {
            //pass back selection
            localListSelectItem = initSelectListItem;
            localCustomComboChoice.vSelectListItem = initSelectListItem;
            displayButtonLayout();
        }

        #endregion

        #region "language"
        /// <summary>
        /// Only the two listed language values change the messages. Any other mask leaves the
        /// previous strings in place.
        /// </summary>
        private void changeLangForForm(int initLangMask)
        {
            //eng, zho
            if (initLangMask == (int)defineVariable.Language.name1)
            {
                msgMakeASelection = "Make a Selection";
                msgItems = "Items";
            }
            else if (initLangMask == (int)defineVariable.Language.name2)
            {
                msgMakeASelection = "请选一个";
                msgItems = "个";
            }
        }
        #endregion
    }
}

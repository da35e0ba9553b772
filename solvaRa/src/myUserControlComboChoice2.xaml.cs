/*
 * Shows one combo choice group as a title, a subtitle stating the selection rule, a toggle, and a
 * stack of button item controls, one for each entry of the choice's combo list.
 * initialLayoutButton must run first, because it stores the customComboChoice that every other
 * method reads. Rendering goes through refreshLayout, then the label and toggle setup, then
 * displayAllItem, which resets the selection and rebuilds the children. After clearItemSelection,
 * the choice's vSelectListItem and this control's list are the same object. getIntoSelectItem
 * refills that list from the children, and getTotalPrice prices it.
 */
using System.Collections.Generic;

using solvaRa.Views;

using velmeTia;

using Xamarin.Forms;
using Xamarin.Forms.Xaml;

namespace solvaRa
{
    [XamlCompilation(XamlCompilationOptions.Compile)]

    public partial class myUserControlComboChoice2 : ContentView
    {
        bool localIsMultiSelection;
        double localTotalPrice;
        /// <summary>
        /// Starts as an empty placeholder and is replaced by initialLayoutButton.
        /// </summary>
        itemDisplay localButtonLayout = new itemDisplay("", 0, 0);
        /// <summary>
        /// Stays null until initialLayoutButton runs, so calling refreshLayout or getIntoSelectItem
        /// earlier throws NullReferenceException.
        /// </summary>
        customComboChoice localCustomComboChoice;
        string msgMakeASelection = "Make a Selection";
        int defaultCollapsedHeight = 58;
        int defaultExpandHeight = 130;
        /// <summary>
        /// After clearItemSelection this is the same instance as
        /// localCustomComboChoice.vSelectListItem, so a change made through either reference shows
        /// up in both.
        /// </summary>
        List<object> localListSelectItem = new List<object>();
        string msgItems = "Items";
       
        public myUserControlComboChoice2()
        {
            
            InitializeComponent();        
        }

        void enableButton(bool initIsEnable)
        {

            IsEnabled = initIsEnable;
        }

        public void initialLayoutButton(itemDisplay initButtonLayout)
        {
            
            enableButton(true);
            // vObjItem must hold a customComboChoice; any other type throws InvalidCastException
            // here.
            localCustomComboChoice = (customComboChoice)initButtonLayout.vObjItem;
            localButtonLayout = initButtonLayout;
            refreshLayout();
        }      


        public void getIntoSelectItem()
        {
            // Clearing the list keeps it the same instance shared with localListSelectItem, so
            // getTotalPrice sees the refilled items.
            localCustomComboChoice.vSelectListItem.Clear();
            // The foreach cast assumes every child is a myUserControlButtonItem, which holds
            // because displayAllItem adds only that type.
            foreach (myUserControlButtonItem tempMyUserControlButtonItem in sLAllOption.Children)
            {
                // Children whose getSelectItem returns null add nothing, so the list holds only
                // actual picks.
                if (tempMyUserControlButtonItem.getSelectItem() != null)
                    localCustomComboChoice.vSelectListItem.Add(tempMyUserControlButtonItem.getSelectItem());

            }
        }

        public void refreshLayout()
        {

            displayButtonLayout();

        }


        void displayButtonLayout()
        {
            string tempTitleName = "";

            if (defineVariable.restaurant.vIsUseDualName)
                tempTitleName = globalVariable.getItemNameForDualName(localCustomComboChoice.vName, localCustomComboChoice.vName[globalVariable.maskLang]);
            else
                tempTitleName = localCustomComboChoice.vName[globalVariable.maskLang];

            // A non-empty description is appended in parentheses, so a name "Soup" with
            // description "hot" becomes "Soup ( hot )".
            if (localCustomComboChoice.vDescription != "")
                tempTitleName = tempTitleName + " ( " + localCustomComboChoice.vDescription + " )";

            // There are three cases: required, optional single choice, and optional multi choice.
            // The optional single-choice branch never calls setRequireForSelection, so the toggle
            // keeps whatever state it already had.
            if (localCustomComboChoice.vIsRequireSelection)
            {
                lblTitle.Text = tempTitleName;
                lblSubTitle.Text = "Required - Choose 1.";

                setRequireForSelection(true);
            }
            else
            {
                if (!localCustomComboChoice.vIsMultiSelection)
                {
                    lblTitle.Text = tempTitleName;
                    lblSubTitle.Text = "Optional - Choose 1.";
                }
                else
                {
                    lblTitle.Text = tempTitleName;

                    // With vLimitedQty 3 the subtitle reads "Choose a maximum of 3."; a value of 0
                    // or below gives the unlimited text.
                    if (localCustomComboChoice.vLimitedQty > 0)
                        lblSubTitle.Text = "Optional - Choose a maximum of " + localCustomComboChoice.vLimitedQty + ".";
                    else
                        lblSubTitle.Text = "Optional - Choose as many as you like.";

                    setRequireForSelection(false);
                }
            }

            displayAllItem();
        }

        public void clearItemSelection()
        {
            // A new list is assigned rather than the old one cleared, so any list the choice held
            // before is left as it was and is no longer linked.
            localListSelectItem = new List<object>();
            localCustomComboChoice.vSelectListItem = localListSelectItem;
        }

        public void displayAllItem()
        {
            // The selection is reset before the children are rebuilt, so items picked earlier are
            // dropped on every refresh.
            clearItemSelection();
            sLAllOption.Children.Clear();
            foreach (object tempMenuSubItemAvailable in localCustomComboChoice.vComboList)
            {
                myUserControlButtonItem tempMyUserControlButtonItem = new myUserControlButtonItem();



                tempMyUserControlButtonItem.initialLayoutButton(localCustomComboChoice, tempMenuSubItemAvailable, globalVariable.globleWebUriEndPoint);
                // Every new child reports its clicks to the handler below.
                tempMyUserControlButtonItem.itemClick += TempMyUserControlButtonItem_itemClick;


                sLAllOption.Children.Add(tempMyUserControlButtonItem);
            }

        }

        private void TempMyUserControlButtonItem_itemClick(object sender, System.EventArgs e)
        {
            // Only a sender whose ToString gives "1" triggers this. In that case addRemoveQty(-1)
            // is called on every child, including the one that raised the event.
            if (sender.ToString() == "1")
            {
                foreach (View tempV in sLAllOption.Children)
                {
                    myUserControlButtonItem tempMyUserControlButtonItem = (myUserControlButtonItem)tempV;

                    tempMyUserControlButtonItem.addRemoveQty(-1);
                }
            }
        }

        /// <summary>
        /// Adds each selected entry's unit price multiplied by the choice's vQty. For example, a
        /// price of 1.5 with vQty 2 adds 3.0. menuFoodType entries and unmatched types add nothing.
        /// </summary>
        double getTotalPrice()
        {
            double result = 0;

            double tempPrice = 0;
            double tempTotalPrice = 0;

            foreach (var tempMenuSubItemAvailable in localListSelectItem)
            {
                if (tempMenuSubItemAvailable is menuFoodType)
                {
                }
                else if (tempMenuSubItemAvailable is menuDish)
                {
                    tempTotalPrice = takeOrderFunction.getMenuDishPrice((menuDish)tempMenuSubItemAvailable, localCustomComboChoice.vDishSize, localCustomComboChoice.vLocalOrder.vOrderType);
                    result = result + (tempTotalPrice * localCustomComboChoice.vQty);
                }
                else if (tempMenuSubItemAvailable is menuSubDish)
                {

                    menuSubDish tempMenuSubDish = (menuSubDish)tempMenuSubItemAvailable;

                    // Starts at 5 and changes only in the pop-up branch, when vDefaultSize is not
                    // -1. It is passed on as an amount or cast to ItemPrice.
                    int tempDefaultAmount = 5;
                    // For request sub-dishes, the pop-up size option takes precedence over the
                    // merge request types. A request that matches neither case is priced like a
                    // plain sub-dish.
                    if (tempMenuSubDish.vType == (int)defineVariable.subDishType.request)
                    {
                        if (localCustomComboChoice.vIsPopUpSelectSizeWithRequest)
                        {
                            if (tempMenuSubDish.vDefaultSize == -1)
                                tempDefaultAmount = 5;
                            else
                                tempDefaultAmount = tempMenuSubDish.vDefaultSize;

                            tempTotalPrice = takeOrderFunction.getMenuDishAndRequestWithPrice(localCustomComboChoice.vLocalOrder,
                                localCustomComboChoice.vMenuDish, tempMenuSubDish, tempDefaultAmount);
                            result = result + (localCustomComboChoice.vQty * tempTotalPrice);
                        }
                        else if (tempMenuSubDish.getTypeRequest() == (int)defineVariable.typeRequest.mergeDishUseSubDishPrice || tempMenuSubDish.getTypeRequest() == (int)defineVariable.typeRequest.mergeDish)
                        {
                            tempTotalPrice = takeOrderFunction.getMenuDishAndRequestWithPrice(localCustomComboChoice.vLocalOrder,
                                localCustomComboChoice.vMenuDish, tempMenuSubDish, tempDefaultAmount);
                            result = result + (localCustomComboChoice.vQty * tempTotalPrice);
                        }
                        else
                        {
                            tempPrice = takeOrderFunction.getMenuSubItemPrice(tempMenuSubDish, (defineVariable.ItemPrice)tempDefaultAmount,
                                localCustomComboChoice.vLocalOrder.vOrderType, -1);

                            result = result + (localCustomComboChoice.vQty * tempPrice);
                        }
                    }
                    else
                    {
                        tempPrice = takeOrderFunction.getMenuSubItemPrice(tempMenuSubDish, (defineVariable.ItemPrice)tempDefaultAmount,
                            localCustomComboChoice.vLocalOrder.vOrderType, -1);

                        result = result + (localCustomComboChoice.vQty * tempPrice);
                    }



                }
            }



            return result;
        }
        /// <summary>
        /// Required mode turns the toggle on and locks it. Otherwise the toggle is only unlocked,
        /// and IsToggled keeps its current value.
        /// </summary>
        public void setRequireForSelection(bool initIsRequestSelection)
        {
            if (initIsRequestSelection)
            {
                chkSelectTitle.IsEnabled = false;
                chkSelectTitle.IsToggled = true;
                //the one mean need to be select to go the next track
            }

            else
                chkSelectTitle.IsEnabled = true;

        }

    }

}

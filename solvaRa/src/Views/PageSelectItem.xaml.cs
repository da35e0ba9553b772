/*
 * A modal Xamarin.Forms page that lets the user pick one or more entries from a combo choice's
 * list of food types, dishes or sub-dishes. OnAppearing reads the title, button layout and
 * combo-choice control from the BindingContext and calls showForm. showForm takes the combo choice
 * from the layout's vObjItem, uses its vSelectListItem list as the working selection, and fills
 * the one-column flow list through displayItem. Taps go to takeItemAction, which either toggles
 * entries within vLimitedQty or, in single-selection mode, replaces the selection and closes.
 * closeForm then puts the selection into a fresh BindingContext as ListSelectItem and pops the
 * modal page.
 */
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using Xamarin.Forms;
using Xamarin.Forms.PlatformConfiguration;
using Xamarin.Forms.PlatformConfiguration.iOSSpecific;
using Application = Xamarin.Forms.Application;
using Xamarin.Forms.Xaml;
using ZXing.Net.Mobile.Forms;
using static solvaRa.App;
using static velmeTia.takeOrderFunction;

namespace solvaRa.Views
{
    [XamlCompilation(XamlCompilationOptions.Compile)]
    public partial class PageSelectItem : ContentPage
    {
        /// <summary>
        /// Bound to lvDish2 as its FlowItemsSource, so the Clear and Add calls in displayItem show
        /// up in the list.
        /// </summary>
        ObservableCollection<itemDisplay> listItemDisplay = new ObservableCollection<itemDisplay>();
        /// <summary>
        /// After showForm this is the same List instance as the combo choice's vSelectListItem, so
        /// multi-selection adds and removes change that list in place.
        /// </summary>
        List<object> localReturnResult = new List<object>();

        /// <summary>
        /// English defaults, overwritten by changeLangForForm when showForm runs.
        /// </summary>
        string msgYouReachTheMaximumSelectionsForThisOption = "You've reached the maximum selections for this option.";
        string msgYouMustUnSelectAnOptionToSelectAnotherOne = "You must un-select an option to select another one.";

        itemDisplay localButtonLayout = new itemDisplay("", 0, -1);
        myUserControlComboChoice localMyUserControlComboChoice;
        velmeTia.customComboChoice localComboChoice = new velmeTia.customComboChoice();

        public itemDisplay localGoBackImgButton = new itemDisplay();
        public itemDisplay localConfirmImgButton = new itemDisplay();
        /// <summary>
        /// Pink is only the starting value; the constructor replaces it with the "selectionColor"
        /// application resource.
        /// </summary>
        Color localSelectionColor = Color.Pink;

        /// <summary>
        /// Empty until initialSystemControl runs; displayItem prepends it to every dish and
        /// sub-dish image path.
        /// </summary>
        string localBaseUri = "";

        public PageSelectItem()
        {
            globalVariable.setPageSetting(this);
            InitializeComponent();
            On<iOS>().SetUseSafeArea(true);

            localSelectionColor = (Color)(Application.Current.Resources["selectionColor"]);

            imgBtnGoBack.itemClick += imgBtnGoBack_itemClick;
            imgBtnConfirm.itemClick += imgBtnConfirm_itemClick;
            lvDish2.FlowItemTapped += lvDish2_FlowItemTapped;

            lvDish2.FlowItemsSource = listItemDisplay;
            lvDish2.FlowColumnCount = 1;
        }

        void imgBtnConfirm_itemClick(object sender, EventArgs e)
        {
            // Disabling the button first means a repeated tap cannot call closeForm again while
            // the page is being popped.
            imgBtnConfirm.IsEnabled = false;
            closeForm();
        }

        void imgBtnGoBack_itemClick(object sender, EventArgs e)
        {
            imgBtnGoBack.IsEnabled = false;
            closeForm();
        }

        /// <summary>
        /// Routes a tap the same way as lvDish2_FlowItemTapped.
        /// </summary>
        void lvDish_ItemTapped(object sender, ItemTappedEventArgs e)
        {
            takeItemAction((itemDisplay)e.Item);
        }

        void lvDish2_FlowItemTapped(object sender, ItemTappedEventArgs e)
        {
            takeItemAction((itemDisplay)e.Item);
        }

        /// <summary>
        /// The returned list is the combo choice's own list. The selection the caller finally
        /// receives is the one closeForm places in BindingContext, which in single-selection mode
        /// is a new list.
        /// </summary>
        public List<object> showForm(string initTitle, itemDisplay initButtonLayout, myUserControlComboChoice initMyUserControlComboChoice)
        {
            changeLangForForm(globalVariable.maskLang);
            localMyUserControlComboChoice = initMyUserControlComboChoice;
            lblTitle.Text = initTitle;
            localButtonLayout = initButtonLayout;
            // Throws if vObjItem is not a customComboChoice; when called from OnAppearing that
            // exception is swallowed and the list stays empty.
            localComboChoice = (velmeTia.customComboChoice)initButtonLayout.vObjItem;
            localReturnResult = localComboChoice.vSelectListItem;
            displayItem();
            return localReturnResult;

        }

        /// <summary>
        /// Mask 0 sets the English messages and 1 the Chinese ones; any other value keeps whatever
        /// messages were set before.
        /// </summary>
        void changeLangForForm(int initLangMask)
        {
            switch (initLangMask)
            {
                case 0: // this default language is English
                    msgYouReachTheMaximumSelectionsForThisOption = "You've reached the maximum selections for this option.";
                    msgYouMustUnSelectAnOptionToSelectAnotherOne = "You must un-select an option to select another one.";
                    break;
                case 1:
                    msgYouReachTheMaximumSelectionsForThisOption = "您已达到此选项的最大的选项.";
                    msgYouMustUnSelectAnOptionToSelectAnotherOne = "您必须取消选择一个选项才能选择另一个选项.";
                    break;

                default:
                    break;
            }
        }
        /// <summary>
        /// Rebuilds the visible rows from vComboList. Entries that are not a menuFoodType, menuDish
        /// or menuSubDish are skipped, and a row is highlighted when its object is already in
        /// localReturnResult.
        /// </summary>
        void displayItem()
        {
            itemDisplay localItemDisplay = new itemDisplay("", 0, -1);
            double localSumResult = 0;
            listItemDisplay.Clear();

            foreach (var item in localComboChoice.vComboList)
            {
                if (item is velmeTia.menuFoodType)
                {
                    // Food-type rows get no price and no image; the displayed name comes from the
                    // vName the itemDisplay constructor filled.
                    localItemDisplay = new itemDisplay(item, 90, 90, "", 90, 90);
                    if (isSelectItem(item))
                    {
                        localItemDisplay.vBackgroundColorObject = localSelectionColor;
                    }

                    localItemDisplay.vText = localItemDisplay.vName[globalVariable.maskLang];
                    localItemDisplay.vUrlImage = null;

                    if (velmeTia.defineVariable.restaurant.vIsUseDualName)
                    {
                        localItemDisplay.vText = globalVariable.getItemNameForDualName(localItemDisplay.vName, localItemDisplay.vText);
                    }
                    listItemDisplay.Add(localItemDisplay);
                }
                else if (item is velmeTia.menuDish)
                {
                    var localMenuDish = (velmeTia.menuDish)item;
                    localItemDisplay = new itemDisplay(item, 90, 90, "", 90, 90);
                    localItemDisplay.vBackgroundColorObject = Color.Transparent;

                    if (item is velmeTia.menuDish)
                    {
                        localItemDisplay.vName[0] = localMenuDish.vDishName[0];
                        localItemDisplay.vName[1] = localMenuDish.vDishName[1];
                        // The price text depends on the order's type and the current language.
                        localItemDisplay.vStrPrice = getDishPriceForClient(localMenuDish, localComboChoice.vLocalOrder.vOrderType, (velmeTia.defineVariable.Language)globalVariable.maskLang, "");
                    }

                    if (isSelectItem(item))
                    {
                        localItemDisplay.vBackgroundColorObject = localSelectionColor;
                    }

                    localItemDisplay.vText = localItemDisplay.vName[globalVariable.maskLang];

                    if (localMenuDish.vImage != "")
                    {
                        localItemDisplay.vUrlImage = localBaseUri + "/images/dish/" + localMenuDish.vImage;
                    }
                    else
                    {
                        localItemDisplay.vUrlImage = null;
                    }

                    if (velmeTia.defineVariable.restaurant.vIsUseDualName)
                    {
                        localItemDisplay.vText = globalVariable.getItemNameForDualName(localItemDisplay.vName, localItemDisplay.vText);
                    }
                    listItemDisplay.Add(localItemDisplay);
                }
                else if (item is velmeTia.menuSubDish)
                {
                    localItemDisplay = new itemDisplay(item, 90, 90, "", 90, 90);
                    velmeTia.menuSubDish localMenuSubDish = new velmeTia.menuSubDish();
                    localMenuSubDish = (velmeTia.menuSubDish)item;
                    localItemDisplay.vBackgroundColorObject = Color.Transparent;

                    if (item is velmeTia.menuDish)
                    {
                        localItemDisplay.vName[0] = localMenuSubDish.vDishName[0];
                        localItemDisplay.vName[1] = localMenuSubDish.vDishName[1];
                    }

                    // In this mode the price shown is the dish plus this sub-dish as a request at
                    // a given size. A vDefaultSize of -1 is replaced by the fixed size 5. The size
                    // is written to the shared combo choice on every pass, so after the loop it
                    // holds the last sub-dish's value.
                    if (localComboChoice.vIsPopUpSelectSizeWithRequest)
                    {
                        if (localMenuSubDish.vDefaultSize == -1)
                        {
                            localComboChoice.vDishSizeForSubDish = 5;
                        }
                        else
                        {
                            localComboChoice.vDishSizeForSubDish = localMenuSubDish.vDefaultSize;
                        }

                        localSumResult = getMenuDishAndRequestWithPrice(localComboChoice.vLocalOrder, localComboChoice.vMenuDish, localMenuSubDish, localComboChoice.vDishSizeForSubDish);
                        // "{0:C}" formats the sum as currency using the current culture.
                        localItemDisplay.vStrPrice = string.Format("{0:C}", localSumResult);
                    }
                    else
                    {
                        // Otherwise the price comes from the combo's vDishSize and order type; a
                        // result of 0 or less leaves vStrPrice as the constructor set it, so no
                        // price is shown.
                        localSumResult = getMenuSubItemPrice(localMenuSubDish, (velmeTia.defineVariable.ItemPrice)localComboChoice.vDishSize, localComboChoice.vLocalOrder.vOrderType, -1);
                        if (localSumResult > 0)
                        {
                            localItemDisplay.vStrPrice = string.Format("{0:C}", localSumResult);
                        }
                    }

                    if (isSelectItem(item))
                    {
                        localItemDisplay.vBackgroundColorObject = localSelectionColor;
                    }

                    localItemDisplay.vText = localItemDisplay.vName[globalVariable.maskLang];
                    // An empty image name gives a null URL, so no image is loaded for that row.
                    if (localMenuSubDish.vImage != "")
                    {
                        localItemDisplay.vUrlImage = localBaseUri + "/images/subDish/" + localMenuSubDish.vImage;
                    }
                    else
                    {
                        localItemDisplay.vUrlImage = null;
                    }

                    if (velmeTia.defineVariable.restaurant.vIsUseDualName)
                    {
                        localItemDisplay.vText = globalVariable.getItemNameForDualName(localItemDisplay.vName, localItemDisplay.vText);
                    }
                    listItemDisplay.Add(localItemDisplay);

                }


            }
        }

        /// <summary>
        /// Any exception, including one from DisplayAlert, is caught and ignored, so a failed tap
        /// leaves the selection as it was.
        /// </summary>
        async void takeItemAction(itemDisplay initItemDisplay)
        {
            try
            {

                if (localComboChoice.vIsMultiSelection)
                {
                    // Tapping a selected row deselects it. Contains uses Equals, while
                    // isSelectItem compares references, so the two can disagree for types that
                    // override Equals.
                    if (localReturnResult.Contains(initItemDisplay.vObjItem))
                    {
                        localReturnResult.Remove(initItemDisplay.vObjItem);
                        initItemDisplay.vBackgroundColorObject = Color.Transparent;

                    }
                    else if (localReturnResult.Count < localComboChoice.vLimitedQty || localComboChoice.vLimitedQty == 0)
                    {
                        // Reached only when fewer than vLimitedQty items are chosen, or when
                        // vLimitedQty is 0, which means no limit. For example, with a limit of 2
                        // and two items already chosen, the tap falls through to the alert
                        // instead.
                        localReturnResult.Add(initItemDisplay.vObjItem);
                        initItemDisplay.vBackgroundColorObject = localSelectionColor;
                    }
                    else
                    {
                        await DisplayAlert("", $"{msgYouReachTheMaximumSelectionsForThisOption}{Environment.NewLine}{msgYouMustUnSelectAnOptionToSelectAnotherOne}", "OK");

                    }
                }
                else
                {
                    // A new list leaves the combo choice's vSelectListItem untouched, and the page
                    // closes after this single tap.
                    localReturnResult = new List<object>();
                    localReturnResult.Add(initItemDisplay.vObjItem);
                    closeForm();

                }
            }
            catch (Exception)
            {

            }
        }

        /// <summary>
        /// Linear scan using reference equality on object, so a match means the very same instance
        /// is in the selection.
        /// </summary>
        bool isSelectItem(object initObject)
        {
            bool isReturn = false;

            foreach (var item in localReturnResult)
            {
                if (item == initObject)
                {
                    isReturn = true;
                    break;
                }
            }

            return isReturn;
        }

        /// <summary>
        /// Expects the caller to have set BindingContext to a passDataBindingContext; otherwise the
        /// cast throws and is swallowed, leaving the list empty.
        /// </summary>
        protected override void OnAppearing()
        {
            base.OnAppearing();
            try
            {

                // Must run before showForm so localBaseUri is set before displayItem builds image
                // URLs.
                initialSystemControl();
                passDataBindingContext localPassData = (passDataBindingContext)BindingContext;


                showForm(localPassData.title, localPassData.itemDisplayObj, localPassData.myUserControlComboChoiceObj);
            }
            catch (Exception)
            {


            }
        }

        /// <summary>
        /// The result travels back through BindingContext's ListSelectItem. PopModalAsync is not
        /// awaited, so this method returns before the page has finished closing.
        /// </summary>
        void closeForm()
        {
            passDataBindingContext localPassData = new passDataBindingContext();
            localPassData.ListSelectItem = localReturnResult;

            BindingContext = localPassData;
            Navigation.PopModalAsync();
        }

        void initialSystemControl()
        {



            // Base address of the web endpoint that serves the dish and sub-dish images.
            localBaseUri = globalVariable.globleWebUriEndPoint;


            try
            {
                // Button captions are fixed English text whatever maskLang is; whether they are
                // shown follows the restaurant's vClientMobileSystemButtonIsShowText setting.
                localGoBackImgButton.vText = "Cancel";
                localGoBackImgButton.vIsShowText = velmeTia.defineVariable.restaurant.vClientMobileSystemButtonIsShowText;
                localGoBackImgButton.vUrlImage = "cancel.png";
                imgBtnGoBack.setData(localGoBackImgButton);

                localConfirmImgButton.vText = "Done";
                localConfirmImgButton.vIsShowText = velmeTia.defineVariable.restaurant.vClientMobileSystemButtonIsShowText;
                localConfirmImgButton.vUrlImage = "done.png";
                imgBtnConfirm.setData(localConfirmImgButton);
            }
            catch (Exception)
            {

            }

        }
    }

}

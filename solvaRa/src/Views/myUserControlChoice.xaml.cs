/*
 * Shows the choices of one combo as rows in a list view. initialLayoutButton takes an itemDisplay
 * whose vObjItem must be a customComboChoice, stores it along with the web endpoint, and then
 * calls displayItem. displayItem rebuilds the bound collection with one row for each menuFoodType,
 * menuDish or menuSubDish in vComboList. Each row gets its text in the current language, an
 * optional dual name, an image URL under the endpoint and a price string. While pricing sub-dishes
 * it also writes vDishSizeForSubDish back onto the shared customComboChoice.
 */
using System;
using System.Collections.ObjectModel;

using Xamarin.Forms;
using Xamarin.Forms.Xaml;

using velmeTia;

namespace solvaRa.Views
{
    [XamlCompilation(XamlCompilationOptions.Compile)]
    public partial class myUserControlChoice : ContentView
	{
        customComboChoice localCustomComboChoice;
        /// <summary>
        /// Bound once as the list view's ItemsSource, so the Clear and Add calls in displayItem
        /// update the view without assigning ItemsSource again.
        /// </summary>
        ObservableCollection<itemDisplay> listItemDisplay = new ObservableCollection<itemDisplay>();
        itemDisplay localButtonLayout = new itemDisplay("",0,0);
        String localBaseUri = "";
        public myUserControlChoice ()
		{
			InitializeComponent ();

            lvChoice.ItemsSource = listItemDisplay;

            lvChoice.ItemTapped += LvChoice_ItemTapped;

        }

        void LvChoice_ItemTapped(object sender, ItemTappedEventArgs e)
        {
        }

        public void initialLayoutButton(itemDisplay initButtonLayout)
        {
            // The cast throws InvalidCastException if vObjItem holds any other type. displayItem
            // dereferences this field, so it has to be set before displayItem runs.
            localCustomComboChoice = (customComboChoice)initButtonLayout.vObjItem;

            localButtonLayout = initButtonLayout;

            // The endpoint is read at this point, so image URLs use the value current when
            // initialLayoutButton is called.
            localBaseUri = globalVariable.globleWebUriEndPoint;

            this.displayItem();
        }

        private void displayItem()
        {

            itemDisplay localitemDisplay = new itemDisplay("",0,-1);

            double localPrice = 0;

            // Clearing first means a second initialLayoutButton call replaces the rows instead of
            // appending to them.
            listItemDisplay.Clear();

            // The type tests run as an else-if chain, so the first type that matches decides the
            // row, and elements of any other type add no row.
            foreach (Object localObj in localCustomComboChoice.vComboList)
            {

                if (localObj is menuFoodType)
                {

                    localitemDisplay = new itemDisplay(localObj, 90, 90);
                    // vName is indexed by maskLang, so the text follows the current language slot.
                    localitemDisplay.vText = localitemDisplay.vName[globalVariable.maskLang];
                    localitemDisplay.vUrlImage = null;
                    if (defineVariable.restaurant.vIsUseDualName)
                    {
                        // When dual names are on, the single-language text picked above is
                        // replaced by the combined name.
                        localitemDisplay.vText = globalVariable.getItemNameForDualName(localitemDisplay.vName, localitemDisplay.vText);
                    }
                    listItemDisplay.Add(localitemDisplay);

                }
                else if (localObj is menuDish)
                {
                    menuDish localMenuDish = (menuDish)localObj;

                    localitemDisplay = new itemDisplay(localObj, 90, 90);
                    localitemDisplay.vBackgroundColorObject = Color.Transparent;

                    if (localObj is menuDish)
                    {
                        localitemDisplay.vName[0] = localMenuDish.vDishName[0];
                        localitemDisplay.vName[1] = localMenuDish.vDishName[1];

                        // The client price string depends on the order type of the combo's order
                        // and on the current language.
                        localitemDisplay.vStrPrice = takeOrderFunction.getDishPriceForClient(localMenuDish, localCustomComboChoice.vLocalOrder.vOrderType, (defineVariable.Language)globalVariable.maskLang);
                    }

                    localitemDisplay.vText = localitemDisplay.vName[globalVariable.maskLang];

                    if (localMenuDish.vImage != "")
                    {
                        // For example, base B and image "a.png" give B + "/images/dish/a.png". An
                        // empty image name leaves vUrlImage null.
                        localitemDisplay.vUrlImage = localBaseUri + "/images/dish/" + localMenuDish.vImage;
                    }
                    else
                    {
                        localitemDisplay.vUrlImage = null;
                    }

                    //display dual name
                    if (defineVariable.restaurant.vIsUseDualName)
                    {
                        localitemDisplay.vText = globalVariable.getItemNameForDualName(localitemDisplay.vName, localitemDisplay.vText);
                    }

                    listItemDisplay.Add(localitemDisplay);
                }
                else if (localObj is menuSubDish)
                {

                    localitemDisplay = new itemDisplay(localObj, 90, 90);

                    menuSubDish localMenuSubDish = new menuSubDish();
                    localMenuSubDish = (menuSubDish)localObj;

                    localitemDisplay.vBackgroundColorObject = Color.Transparent;

                    if (localObj is menuDish)
                    {
                        localitemDisplay.vName[0] = localMenuSubDish.vDishName[0];
                        localitemDisplay.vName[1] = localMenuSubDish.vDishName[1];
                    }

                    // Sub-dishes are priced one of two ways. With the popup flag set, the price
                    // comes from the combo's dish, this sub-dish and a size. Otherwise the
                    // sub-item price uses the combo's vDishSize.
                    if (localCustomComboChoice.vIsPopUpSelectSizeWithRequest)
                    {
                        // When vDefaultSize is -1, the fixed size 5 is used. Because the size is
                        // stored on the shared combo for each sub-dish, it ends up holding the
                        // last sub-dish's value.
                        if (localMenuSubDish.vDefaultSize == -1)
                        {
                            localCustomComboChoice.vDishSizeForSubDish = 5;
                        }
                        else
                        {
                            localCustomComboChoice.vDishSizeForSubDish = localMenuSubDish.vDefaultSize;
                        }
                        localPrice = takeOrderFunction.getMenuDishAndRequestWithPrice(localCustomComboChoice.vLocalOrder, localCustomComboChoice.vMenuDish, localMenuSubDish, localCustomComboChoice.vDishSizeForSubDish);
                        // "{0:C}" formats the price as currency under the current culture, even
                        // when it is zero.
                        localitemDisplay.vStrPrice = String.Format("{0:C}", localPrice);
                    }
                    else
                    {
                        localPrice = takeOrderFunction.getMenuSubItemPrice(localMenuSubDish, (defineVariable.ItemPrice)localCustomComboChoice.vDishSize, localCustomComboChoice.vLocalOrder.vOrderType, -1);
                        // A price of zero or less leaves vStrPrice unset, so that row shows no
                        // price.
                        if (localPrice > 0)
                        {
                            localitemDisplay.vStrPrice = String.Format("{0:C}", localPrice);
                        }
                    }

                    localitemDisplay.vText = localitemDisplay.vName[globalVariable.maskLang];

                    if (localMenuSubDish.vImage != "")
                    {
                        // Sub-dish images come from the "/images/subDish/" path under the same
                        // endpoint.
                        localitemDisplay.vUrlImage = localBaseUri + "/images/subDish/" + localMenuSubDish.vImage;
                    }
                    else
                    {
                        localitemDisplay.vUrlImage = null;
                    }

                    if (defineVariable.restaurant.vIsUseDualName)
                    {
                        localitemDisplay.vText = globalVariable.getItemNameForDualName(localitemDisplay.vName, localitemDisplay.vText);
                    }

                    listItemDisplay.Add(localitemDisplay);

                }

            }


        }

	}
}

/*
 * Shows one option of a combo choice, either a menuDish or a menuSubDish, as a tappable view. Its
 * background and quantity badge reflect how many of that option are chosen. initialLayoutButton
 * must run first: it stores the customComboChoice, colors and item, resets state and builds the
 * label, and every later tap or quantity call reads that stored combo choice. Taps and the
 * quantity button go through addRemoveQty, which applies the group limit, updates the group total
 * kept on the combo choice, repaints through setQuantity and raises itemClick. getSelectItem then
 * turns a positive quantity into an orderItemInfo.
 */
using System;
using Xamarin.Forms;
using Xamarin.Forms.Xaml;
using velmeTia;

namespace solvaRa.Views
{
	[XamlCompilation(XamlCompilationOptions.Compile)]
	public partial class myUserControlButtonItem3 : ContentView
	{
		/// <summary>
		/// Raised with the string "1" as sender before a single-selection increase, and with "5" at
		/// the end of every addRemoveQty call, whether or not the quantity changed.
		/// </summary>
		public event EventHandler itemClick;
		private string localName;
		private string localPrice;
		private string localCalories;
		/// <summary>
		/// True when the combo choice permits more than one of this item; together with
		/// vIsMultiSelection it decides whether a tap adds or toggles.
		/// </summary>
		private bool localIsAllowQuantity;
		/// <summary>
		/// Chosen quantity; addRemoveQty never takes it below zero, and zero means unselected.
		/// </summary>
		private double localQty;
		private string localImageUrl;
		/// <summary>
		/// Set by initialLayoutButton; this control writes its vCurrentTotalGroupQty and
		/// vDishSizeForSubDish.
		/// </summary>
		private customComboChoice localComboChoice;
		private object localObj;
		private string localBaseUri;
		private Color localSelectionColor;
		private Color localUnSelectionColor;
		/// <summary>
		/// Default colors are set before InitializeComponent and are replaced by
		/// initialLayoutButton.
		/// </summary>
		public myUserControlButtonItem3()
		{
			localName = "";
			localPrice = "";
			localCalories = "";
			localImageUrl = "";
			localBaseUri = "";
			localSelectionColor = Color.LightGreen;
			localUnSelectionColor = Color.LightGray;
			InitializeComponent();
            btnQuantity.Clicked += BtnQuantity_Clicked;

            var tapGestureRecognizer = new TapGestureRecognizer();

            // Any exception from a tap, including one raised because initialLayoutButton has not
            // yet set the combo choice, is caught here so it does not leave the handler.
            tapGestureRecognizer.Tapped += (s, e) => {
                try
                {
                    thisControlClick();
                }
                catch (Exception ex)
                {

                }
            };

            this.GestureRecognizers.Add(tapGestureRecognizer);
		}

        /// <summary>
        /// Each press of the quantity badge removes one.
        /// </summary>
        private void BtnQuantity_Clicked(object sender, EventArgs e)
        {
            addRemoveQty(-1);
        }


        /// <summary>
        /// In multi-quantity, multi-selection mode every tap adds one. Otherwise a tap adds one at
        /// zero and removes one at any other quantity, so 0 becomes 1, 1 becomes 0 and 2 drops to
        /// 1.
        /// </summary>
        private void thisControlClick()
        {

            if ((localIsAllowQuantity == true) && (localComboChoice.vIsMultiSelection == true))
            {

                addRemoveQty(1);
            }
            else
            {
                if (localQty == 0)
                {
                    addRemoveQty(1);
                }
                else
                {
                    addRemoveQty(-1);
                }
            }
        }

        /// <summary>
        /// Returns null while nothing is chosen, so callers can skip unselected items; the last
        /// argument is always null.
        /// </summary>
        public orderItemInfo getSelectItem()
        {
            //check if they select
            if (localQty > 0)
            {
                return new orderItemInfo(localObj, localQty, localComboChoice.vIsRequireSelection, null);
            }
            else
            {
                return null;
            }
        }
        public void initialLayoutButton(customComboChoice initCustomComboChoice, 
            object initObj,
                    string initBaseUri,
            Color initSelectionColor, Color initUnSelectionColor)
        {
            //set up the Item
            localBaseUri = initBaseUri;

            localComboChoice = initCustomComboChoice;

            double tempPrice = 0;
            double tempCalories = -1;
            localObj = initObj;
            localBaseUri = initBaseUri;
            this.localSelectionColor = initSelectionColor;
            this.localUnSelectionColor = initUnSelectionColor;

            // clearAll runs after the new colors are stored, so the reset background uses the
            // unselection color just passed in.
            clearAll();

            // The badge starts hidden in both modes; setQuantity shows it later only in
            // multi-quantity, multi-selection mode.
            if (initCustomComboChoice.vDoNotAllowMultiQuantitySelection == false)
            {
                localIsAllowQuantity = true;
                btnQuantity.Text = "0";
                btnQuantity.IsVisible = false;
            }
            else
            {
                localIsAllowQuantity = false;
                btnQuantity.IsVisible = false;
            }

            // Any object that is not a menuDish is cast to menuSubDish, and any other type makes
            // that cast throw.
            if (localObj is menuDish)
            {

                menuDish theDish = (menuDish)localObj;
                //we have to get the name from the correct array
                if (defineVariable.restaurant.vIsUseDualName == true)
                {
                    localName = globalVariable.getItemNameForDualName(theDish.vDishName, theDish.vDishName[globalVariable.maskLang]);
                }
                else
                {
                    localName = theDish.vDishName[globalVariable.maskLang];
                }
                tempCalories = theDish.getCalories();
                // An empty image name yields a null URL; otherwise a base "X" and image "a.png"
                // give "X/images/dish/a.png".
                if (theDish.vImage != "")
                {
                    localImageUrl = localBaseUri + "/images/dish/" + theDish.vImage;
                }
                else
                {
                    localImageUrl = null;
                }
            }
            else
            {
                menuSubDish theSub = (menuSubDish)localObj;

                if (defineVariable.restaurant.vIsUseDualName == true)
                {
                    localName = globalVariable.getItemNameForDualName(theSub.vDishName, theSub.vDishName[globalVariable.maskLang]);
                }
                else
                {
                    localName = theSub.vDishName[globalVariable.maskLang];
                }

                // The size is written back onto the combo choice, with 5 used when the sub-dish's
                // default size is -1, and the price includes the request for that size.
                if (localComboChoice.vIsPopUpSelectSizeWithRequest == true)
                {
                    //change dish size to request
                    if (theSub.vDefaultSize == -1)
                    {
                        localComboChoice.vDishSizeForSubDish = 5;
                    }
                    else
                    {
                        localComboChoice.vDishSizeForSubDish = theSub.vDefaultSize;
                    }
                    tempPrice = takeOrderFunction.getMenuDishAndRequestWithPrice(localComboChoice.vLocalOrder,
                                        localComboChoice.vMenuDish,
                                        theSub,
                                        localComboChoice.vDishSizeForSubDish);
                }
                else
                {
                    // Otherwise the price follows the combo choice's dish size and the order type
                    // of its local order.
                    tempPrice = takeOrderFunction.getMenuSubItemPrice(theSub,
                            (defineVariable.ItemPrice)(localComboChoice.vDishSize),
                            localComboChoice.vLocalOrder.vOrderType, -1);
                }
                tempCalories = theSub.getCalories();
                if (theSub.vImage != "")
                {
                    localImageUrl = localBaseUri + "/images/subDish/" + theSub.vImage;
                }
                else
                {
                    localImageUrl = null;
                }
            }


            //set up the display
            if (tempPrice == 0)
            {
                // A menuDish leaves tempPrice at 0, so dishes and zero-priced sub-dishes show the
                // name alone; a priced sub-dish shows the name, a space, then the formatted
                // currency.
                lblName.Text = localName;
            }
            else
            {
                lblName.Text = localName + " " + posCommonApi.FormatCurrency(tempPrice);
            }
        }

        /// <summary>
        /// Adds one through the same path as a tap, with the same limit check and events.
        /// </summary>
        private void BtnQtyPlus_Clicked(object sender, EventArgs e)
        {
            addRemoveQty(1);
        }

        private void BtnQtyMinus_Clicked(object sender, EventArgs e)
        {
            addRemoveQty(-1);
        }

        /// <summary>
        /// Resets to unselected: hidden badge, blank text, zero quantity and the unselection color.
        /// It does not change the group total.
        /// </summary>
        public void clearAll()
        {
            btnQuantity.IsVisible = false;
            btnQuantity.Text = "";
            localQty = 0;
            sLOptionItem.BackgroundColor = localUnSelectionColor;
        }

        /// <summary>
        /// Repaints from the stored quantity without changing it or the group total.
        /// </summary>
        public void refreshData()
        {
            setQuantity(localQty);
        }

        /// <summary>
        /// Sets the quantity directly, bypassing the group limit and total. In multi-quantity mode
        /// the badge shows the number, and any value at or below zero falls back to clearAll.
        /// </summary>
        public void setQuantity(double initQuantity)
        {
            localQty = initQuantity;
            if ((localIsAllowQuantity == true) &&
                (localComboChoice.vIsMultiSelection == true))
            {
                btnQuantity.IsVisible = true;
                btnQuantity.Text = localQty.ToString();

                if (localQty <= 0)
                {
                    clearAll();
                }
                else
                {
                    sLOptionItem.BackgroundColor = localSelectionColor;
                }
            }
            else
            {
                if (localQty <= 0)
                {
                    clearAll();
                }
                else
                {
                    sLOptionItem.BackgroundColor = localSelectionColor;
                }
            }
        }

        /// <summary>
        /// initQty is a signed step; within this class it is +1 or -1.
        /// </summary>
        public void addRemoveQty(double initQty)
        {

            var handler = itemClick;
            // In single-selection mode an increase signals "1" first, before this item's quantity
            // changes.
            if (localComboChoice.vIsMultiSelection == false)
            {
                if (initQty > 0)
                {
                    handler?.Invoke("1", new EventArgs());
                }
            }

            //Limit the maximum qty
            if (localComboChoice.vLimitedQty > 0)
            {
                // Example: with limit 3 and group total 2, adding 1 gives 3, which is allowed; the
                // next add gives 4, which shows the alert and changes nothing. A decrease passes
                // this check unless the total already exceeds the limit.
                if (localComboChoice.vCurrentTotalGroupQty + initQty > localComboChoice.vLimitedQty)
                {
                    // The alert is not awaited, so the call goes on to the final event at once.
                    Application.Current.MainPage.DisplayAlert("Reach Limit", "Maximum Quantity:" + localComboChoice.vLimitedQty.ToString() , "Ok");
                }
                else
                {
                    //Can't Decrease to smaller than zero
                    if ((localQty <= 0) && (initQty < 0))
                    {
                        //not allow

                    }
                    else
                    {
                        //Decrease to 0 is allow

                        localQty += initQty;
                        setQuantity(localQty);
                        // The group total is kept on the combo choice and moves by the same step
                        // as this item's quantity.
                        localComboChoice.vCurrentTotalGroupQty = localComboChoice.vCurrentTotalGroupQty + initQty;
                    }
                }

            }
            else
            {
                
                //Can't Decrease to smaller than zero
                if ((localQty <= 0) && (initQty < 0))
                {
                    //not allow

                }
                else
                {
                    //Decrease to 0 is allow

                    localQty += initQty;
                    setQuantity(localQty);
                    localComboChoice.vCurrentTotalGroupQty = localComboChoice.vCurrentTotalGroupQty + initQty;
                }
            }

            // Raised after every call, including ones where the limit or the zero floor kept the
            // quantity unchanged.
            handler?.Invoke("5", new EventArgs());
        }
    }




}

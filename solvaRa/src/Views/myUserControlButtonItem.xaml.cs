/*
 * Displays one selectable item of a combo choice, either a menuDish or a menuSubDish, with its
 * name, price, calories and image, and tracks how many of it the user has picked.
 * initialLayoutButton must run first, because the tap handler, setQuantity and addRemoveQty all
 * read the customComboChoice it stores. Taps on the view and on the plus and minus buttons all end
 * in addRemoveQty. addRemoveQty checks the group limit, changes the local quantity and the
 * choice's running group total, then redraws through setQuantity. getSelectItem turns a positive
 * quantity into an orderItemInfo for the caller.
 */
using velmeTia;
using System;

using Xamarin.Forms;
using Xamarin.Forms.Xaml;

namespace solvaRa.Views
{
    [XamlCompilation(XamlCompilationOptions.Compile)]
    public partial class myUserControlButtonItem : ContentView
    {
        /// <summary>
        /// True unless the choice sets vDoNotAllowMultiQuantitySelection; together with
        /// vIsMultiSelection it picks counter mode (quantity label and plus/minus shown) or check
        /// mode (only a check image shown).
        /// </summary>
        bool localIsAllowQuantity;
        double localQty;
        velmeTia.customComboChoice localComboChoice;
        object localObj;
        /// <summary>
        /// Raised by addRemoveQty with sender "1" whenever a positive amount is added to a choice
        /// that is not multi-selection; it is invoked directly, so a handler has to be attached
        /// before such an add happens.
        /// </summary>
        public event EventHandler itemClick;

        String localName = "";
        String localPrice = "";
        String localCalories = "";
        String localImageUrl = "";
        String localBaseUri = "";

        public myUserControlButtonItem()
        {
            InitializeComponent();
            btnQtyMinus.Clicked += BtnQtyMinus_Clicked;
            btnQtyPlus.Clicked += BtnQtyPlus_Clicked;
           
            var tapGestureRecognizer = new TapGestureRecognizer();
            // Any exception from the tap path is caught and dropped, so a tap never lets an
            // exception leave the handler.
            tapGestureRecognizer.Tapped += (s, e) => {
                try
                {
                    thisControlClick();
                }
                catch (Exception ex)
                {
                    //Do nothing
                }
            };
            this.GestureRecognizers.Add(tapGestureRecognizer);
        }

        /// <summary>
        /// In counter mode a tap only adds the first unit (0 to 1), and later changes come from the
        /// plus and minus buttons; in check mode a tap toggles, for example quantity 1 calls
        /// addRemoveQty(-1) and becomes 0.
        /// </summary>
        void thisControlClick()
        {
            if ((localIsAllowQuantity == true) && (localComboChoice.vIsMultiSelection == true))
            {
                if (localQty == 0)
                {
                    addRemoveQty(1);
                }
            }
            else
            {
                //ไม่อนุญาตให้เพิ่มจำนวน เพิ่มเฉพาะ 0 กับ 1 เท่านั้น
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
        /// Returns null when nothing is picked; otherwise it wraps the stored item and quantity and
        /// passes on the choice's vIsRequireSelection flag.
        /// </summary>
        public orderItemInfo getSelectItem()
        {
            if (localQty > 0)
            {
                orderItemInfo thisItem = new orderItemInfo(localObj, localQty, localComboChoice.vIsRequireSelection, null);
                return thisItem;
            }
            else
            {
                return null; //ไม่มีการเลือก
            }
        }

        public void initialLayoutButton(velmeTia.customComboChoice initCustomComboChoice, object initObj, string initBaseUri)
        {
            localBaseUri = initBaseUri;
            localComboChoice = initCustomComboChoice;
            Double thisPrice = 0;
            Double thisCalories = -1;
            localObj = initObj;
            localBaseUri = initBaseUri;

            if (initCustomComboChoice.vDoNotAllowMultiQuantitySelection == true)
            {
                localIsAllowQuantity = false;
            }
            else
            {
                localIsAllowQuantity = true;
            }


            if (localObj is velmeTia.menuDish)
            {
                menuDish thisMenuDish= (menuDish)localObj;
                // For a dish, the price text comes ready-formatted from getDishPriceForClient for
                // the order type and language; thisPrice is not used in this branch.
                lblPrice.Text = velmeTia.takeOrderFunction.getDishPriceForClient(thisMenuDish, localComboChoice.vLocalOrder.vOrderType,
                     (velmeTia.defineVariable.Language)globalVariable.maskLang);

                if (velmeTia.defineVariable.restaurant.vIsUseDualName == true)
                {
                    localName = globalVariable.getItemNameForDualName(thisMenuDish.vDishName, thisMenuDish.vDishName[globalVariable.maskLang]);
                }
                else
                {
                    localName = thisMenuDish.vDishName[globalVariable.maskLang];
                }

                thisCalories = thisMenuDish.getCalories();
          
                // An empty image name leaves localImageUrl null, so the image load further down is
                // skipped.
                if (thisMenuDish.vImage != "")
                {
                    localImageUrl = localBaseUri + "/images/dish/" + thisMenuDish.vImage;
                }
                else
                {
                    localImageUrl = null;
                }
            }
            else if (localObj is velmeTia.menuSubDish)
            {
                velmeTia.menuSubDish thisMenuSubDish = (menuSubDish)localObj;                
              
                if (velmeTia.defineVariable.restaurant.vIsUseDualName == true)
                {
                    localName = globalVariable.getItemNameForDualName(thisMenuSubDish.vDishName, thisMenuSubDish.vDishName[globalVariable.maskLang]);
                }
                else
                {
                    localName = thisMenuSubDish.vDishName[globalVariable.maskLang];
                }


                //Check Subitem's size default
                if (localComboChoice.vIsPopUpSelectSizeWithRequest == true)
                {
                    // The resolved size is written into the shared localComboChoice and then
                    // passed into the price lookup, so the price shown matches that size.
                    if (thisMenuSubDish.vDefaultSize == -1)
                    {
                        //ไม่กำหนด ให้ Default เป็น M
                        localComboChoice.vDishSizeForSubDish = 5;
                    }
                    else
                    {
                        localComboChoice.vDishSizeForSubDish = thisMenuSubDish.vDefaultSize;
                    }

                    thisPrice = takeOrderFunction.getMenuDishAndRequestWithPrice(localComboChoice.vLocalOrder, localComboChoice.vMenuDish, thisMenuSubDish, localComboChoice.vDishSizeForSubDish);
                }
                else
                {
                    // Without the size pop-up, the price uses the choice's own vDishSize, cast to
                    // ItemPrice.
                    thisPrice = takeOrderFunction.getMenuSubItemPrice(thisMenuSubDish, (velmeTia.defineVariable.ItemPrice)localComboChoice.vDishSize, localComboChoice.vLocalOrder.vOrderType, -1);
                }

                thisCalories = thisMenuSubDish.getCalories();
                if (thisMenuSubDish.vImage != "")
                {
                    localImageUrl = localBaseUri + "/images/subDish/" + thisMenuSubDish.vImage;
                }
                else
                {
                    localImageUrl = null;
                }

                lblPrice.Text = velmeTia.posCommonApi.FormatCurrency(thisPrice);
            }

            lblName.Text = localName;

            // -1 marks "no calories". It stays -1 when localObj is neither a dish nor a sub-dish,
            // and then lblName also keeps whatever localName held, initially "". A value of 250
            // shows as "250 Cal".
            if (thisCalories != -1)
            {
                lblCalories.Text = thisCalories.ToString() + " Cal";
            }
            else
            {
                lblCalories.Text = "";
            }

            if (localImageUrl != null)
            {
                // A malformed URL makes the Uri constructor throw; that is caught, and the image
                // is left unchanged.
                try {
                    img.Source = ImageSource.FromUri(new Uri(localImageUrl));
                }catch(Exception ex)
                {
                    //Do Nothing
                }
            }
        }

        private void BtnQtyPlus_Clicked(object sender, EventArgs e)
        {
            addRemoveQty(1);
        }

        private void BtnQtyMinus_Clicked(object sender, EventArgs e)
        {
            addRemoveQty(-1);
        }

        /// <summary>
        /// Hides both the counter and the check and sets localQty to 0, but does not touch the
        /// choice's vCurrentTotalGroupQty.
        /// </summary>
        public void clearAll()
        {
            sLQuantity.IsVisible = false;
            btnQuantity.IsVisible = false;
            imgCheck.IsVisible = false;
            btnQuantity.Text = "";
            localQty = 0;
        }

        /// <summary>
        /// Redraws from the stored quantity, for example after the mode-deciding fields have
        /// changed.
        /// </summary>
        public void refreshData()
        {
            setQuantity(localQty);
        }

        /// <summary>
        /// In either mode, a quantity of 0 or less calls clearAll, which also forces localQty to 0,
        /// so -1 ends up stored as 0.
        /// </summary>
        public void setQuantity(Double initQuantity)
        {
            localQty = initQuantity;

            if ((localIsAllowQuantity == true) && (localComboChoice.vIsMultiSelection == true))
            {
                sLQuantity.IsVisible = true;
                btnQuantity.IsVisible = true;
                imgCheck.IsVisible = false;
                btnQuantity.Text = localQty.ToString();
                if (localQty <= 0)
                {
                    clearAll();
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
                    imgCheck.IsVisible = true;
                }
            }
        }

        /// <summary>
        /// itemClick fires before the limit check, so the event is raised even when the add is then
        /// refused. The limit applies only when vLimitedQty is above 0. For example, with a limit
        /// of 3 and a group total of 3, adding 1 gives 4 &gt; 3: an alert is shown and nothing
        /// changes. Decreasing from 0 is ignored in both branches, which keeps the group total from
        /// dropping for an item that holds nothing.
        /// </summary>
        public void addRemoveQty(Double initQty)
        {
            //ยกเว้น ตัวเลือกแบบตัวเดียว ให้ trigger Item Check Change
            if ((localComboChoice.vIsMultiSelection == false) && (initQty > 0))
            {
                //Call ItemCheckChange
                itemClick("1", new EventArgs());
            }

            //จำกัดจำนวน
            if (localComboChoice.vLimitedQty > 0)
            {
                if ((localComboChoice.vCurrentTotalGroupQty + initQty) > localComboChoice.vLimitedQty)
                {
                    //เพิ่มเกินไม่ได้
                    Xamarin.Forms.Application.Current.MainPage.DisplayAlert("Reach Limit", "Maximum Quantity:" + localComboChoice.vLimitedQty.ToString(), "Ok");
                    return;
                }
                else
                {
                    //ยกเว้น quantity = 0 และ ต้องการจะลด
                    if (!((localQty <= 0) && (initQty < 0)))
                    {
                        localQty = localQty + initQty;
                        setQuantity(localQty);
                        // The group total is kept on the choice object rather than in this
                        // control, so every change here has to add the same amount to it to keep
                        // the limit check correct.
                        localComboChoice.vCurrentTotalGroupQty = localComboChoice.vCurrentTotalGroupQty + initQty;
                    }
                }
            }
            else
            {
                //ยกเว้น quantity = 0 และ ต้องการจะลด
                if (!((localQty <= 0) && (initQty < 0)))
                {
                    localQty = localQty + initQty;
                    setQuantity(localQty);
                    // Same update as in the limited branch; the total is still kept so that a
                    // later limit check starts from the right number.
                    localComboChoice.vCurrentTotalGroupQty = localComboChoice.vCurrentTotalGroupQty + initQty;
                }
            }           
        }
    }
}

/*
 * Shows a gift card passed in by the previous page, lets the user pick a quantity with a running
 * total, and then hands a built order to the payment page. OnAppearing takes the itemDisplay from
 * BindingContext and calls showForm, which fills the labels and sets the quantity to 1. The add
 * and minus buttons only rewrite txtQty, so every quantity change goes through TxtQty_TextChanged,
 * which keeps the value at 1 or more and recalculates the total. On pay, a signed-in user gets an
 * order holding the serialized card, one dish line and a flat discount, bound to PagePayment.
 */
using velmeTia;
using System;
using Xamarin.Forms;
using Xamarin.Forms.PlatformConfiguration;
using Xamarin.Forms.PlatformConfiguration.iOSSpecific;
using Xamarin.Forms.Xaml;

namespace solvaRa.Views
{
    [XamlCompilation(XamlCompilationOptions.Compile)]
    public partial class PageGiftCardSellCart : ContentPage
    {
        /// <summary>
        /// Holds an empty item until OnAppearing replaces it with the one from BindingContext;
        /// vObjItem is cast to giftCardSell in showForm and payButton.
        /// </summary>
        private itemDisplay localItemDisplay = new itemDisplay();
        public itemDisplay localMinusImageButton = new itemDisplay();
        public itemDisplay localAddImageButton = new itemDisplay();

        public PageGiftCardSellCart()
        {
            globalVariable.setPageSetting(this);
            InitializeComponent();
            On<iOS>().SetUseSafeArea(true);

            btnCancel.Clicked += BtnCancel_Clicked;
            btnPay.Clicked += BtnPay_Clicked;
            imgBtnAdd.itemClick += ImgBtnAdd_itemClick;
            imgBtnMinus.itemClick += ImgBtnMinus_itemClick;
            txtQty.TextChanged += TxtQty_TextChanged;
        }

        private void TxtQty_TextChanged(object sender, TextChangedEventArgs e)
        {
            // Pressing minus at 1 writes "0", which is reset to "1" here, so the quantity never
            // drops below 1; the reset raises this event again, and that second pass only
            // recalculates.
            if (posCommonApi.Val(txtQty.Text) <= 0) txtQty.Text = "1";
            calcaluteTotal();
        }

        private void calcaluteTotal()
        {
            try
            {
                localItemDisplay.vQty = posCommonApi.Val(txtQty.Text);
                // Total is quantity times unit price rounded to two decimals, e.g. 3 × 10.00 gives
                // 30.00.
                localItemDisplay.vTotal = posCommonApi.myMathRound(localItemDisplay.vQty * localItemDisplay.vPrice,2);
                lblTotal.Text = posCommonApi.FormatCurrency(localItemDisplay.vTotal);
            }
            catch (Exception)
            {
                
            }
        }

        void ImgBtnMinus_itemClick(object sender, EventArgs e)
        {
            txtQty.Text = (posCommonApi.Val(txtQty.Text) - 1).ToString();
        }

        private void ImgBtnAdd_itemClick(object sender, EventArgs e)
        {
            txtQty.Text = (posCommonApi.Val(txtQty.Text) + 1).ToString();
        }


        private void BtnPay_Clicked(object sender, EventArgs e)
        {
            payButton();

        }

        private void BtnCancel_Clicked(object sender, EventArgs e)
        {
            Navigation.PopAsync();
        }

        private void payButton()
        {
            // An empty login ID means nobody is signed in, so the user is told to sign in and no
            // order is built.
            if (globalVariable.globleLoginUserInfo.vLoginID == "")
            {
                DisplayAlert("Sign In", "Please Sign In First", "Ok");
                return;
            }

            Xamarin.Forms.Page oPage;
            oPage = new PagePayment();

            order vOrder = takeOrderFunction.buildNewOrderGiftCard("g", "eGiftCard", "12.30");

            giftCardSell localGiftCard = (giftCardSell)localItemDisplay.vObjItem;
            // Copies the chosen quantity onto the card object before it is serialized into the
            // order's XML note.
            localGiftCard.vQty = localItemDisplay.vQty;

            string at = vOrder.vWebOrderXmlNote;
            posCommonApi.updateAndAddFieldForXml(ref at, "eGiftCardSellOrder", posCommonApi.SerializeAnObject(localGiftCard), true);
            vOrder.vWebOrderXmlNote = at;

            string sName = "GiftCard Value:" + string.Format("{0:0.00}", localGiftCard.vCardValue);

            orderDish vOrderDish;
            // The dish is priced at the full card value per unit; the discount is applied to the
            // whole order below instead.
            vOrderDish = takeOrderFunction.buildCustomizeOrderDish(vOrder, sName, localGiftCard.vQty, localGiftCard.vCardValue, 0, "", 0, sName, sName, "webOrder"); 
            vOrder.addDish(vOrderDish, vOrderDish.vOrderDishID);
            vOrder.vIsDiscountByPercent = false;
            vOrder.vDiscountRate = 0;
            // Flat discount of the per-card discount times quantity, e.g. 2.00 × 3 gives 6.00.
            vOrder.vDiscount = localGiftCard.vDiscount * localGiftCard.vQty;

            // Runs after the dish and discount are set so the order totals include both.
            vOrder.calculateOrder();

            oPage.BindingContext = vOrder;

            Navigation.PushAsync(oPage);
            
        }



        private void showForm()
        {

            localMinusImageButton.vText = "Subtract";
            localMinusImageButton.vIsShowText = defineVariable.restaurant.vClientMobileSystemButtonIsShowText;
            localMinusImageButton.vUrlImage = "minusQty.png";
            imgBtnMinus.setData(localMinusImageButton);

            localAddImageButton.vText = "Add";
            localAddImageButton.vIsShowText = defineVariable.restaurant.vClientMobileSystemButtonIsShowText;
            localAddImageButton.vUrlImage = "plusQty.png";
            imgBtnAdd.setData(localAddImageButton);

            txtQty.Text = "1";

            giftCardSell localObjItem = (giftCardSell)localItemDisplay.vObjItem;

            lblCardValue.Text = posCommonApi.FormatCurrency(localObjItem.vCardValue);


            if (localObjItem.vDiscount != 0)
            {
                lblDiscount.Text = "Discount: -" + string.Format("{0:0.00}", localObjItem.vDiscount);
            }
            else
            {
                lblDiscount.Text = "";
            }

            // Shows the price actually paid per card, e.g. value 25.00 with discount 2.00 shows
            // 23.00.
            lblPrice.Text = posCommonApi.FormatCurrency(localObjItem.vCardValue - localObjItem.vDiscount);
            lblNote.Text = localObjItem.getRemark();


           calcaluteTotal();
      
        }

        protected override void OnAppearing()
        {
            base.OnAppearing();
            Shell.SetTabBarIsVisible(this, false);
            if (BindingContext != null)
            {
                localItemDisplay = (BindingContext as itemDisplay);
                // Clearing the context keeps a later OnAppearing, such as after returning from the
                // payment page, from resetting the form.
                this.BindingContext = null;
                showForm();
            }
        }
    }
}

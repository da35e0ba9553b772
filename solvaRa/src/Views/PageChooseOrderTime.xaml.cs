/*
 * Lets the user place the current web order now or at a later chosen time, then moves on to the
 * next ordering step. "Order now" stamps the order with the server time in the restaurant's time
 * zone. "Order later" opens a date-and-time page and, when that page disappears, reads the chosen
 * time from globalVariable.globleInputString. Both paths end in startChooseItem, which writes the
 * time into globalVariable.currentOrder, validates it, and pushes the table, optional-name or item
 * page according to order type and restaurant settings.
 */
using velmeTia;
using System;
using System.Threading.Tasks;
using Xamarin.Essentials;
using Xamarin.Forms;
using Xamarin.Forms.PlatformConfiguration;
using Xamarin.Forms.PlatformConfiguration.iOSSpecific;
using Xamarin.Forms.Xaml;
using Page = Xamarin.Forms.Page;

namespace solvaRa.Views
{
    [XamlCompilation(XamlCompilationOptions.Compile)]
    public partial class PageChooseOrderTime : ContentPage
    {
        /// <summary>
        /// 1 after a later time was picked on the date page, 0 for order now, matching the argument
        /// to placeOrderTime.
        /// </summary>
        private int localPlaceOrderTimeType = 0;
        public itemDisplay localGoBackImgButton = new itemDisplay();
        /// <summary>
        /// Chosen later time. startChooseItem reads this field rather than its own time argument
        /// when the type is 1, so it must be assigned before that call.
        /// </summary>
        DateTime localCustomizePlaceOrderTime = DateTime.Now;

        public PageChooseOrderTime()
        {
            globalVariable.setPageSetting(this); //    must place here, if not android will not correct

            InitializeComponent();

            // Keeps the page content clear of the iOS notch and status bar.
            Xamarin.Forms.PlatformConfiguration.iOSSpecific.Page.SetUseSafeArea(this.On<iOS>(), true);

            imgBtnGoBack.itemClick += ImgBtnGoBack_itemClick;
            this.btnOrderNow.Clicked += BtnOrderNow_Clicked;
            this.btnOrderLater.Clicked += BtnOrderLater_Clicked;
        }

        private async void BtnOrderLater_Clicked(object sender, EventArgs e)
        {
            await placeOrderTime(1);
        }

        private async void BtnOrderNow_Clicked(object sender, EventArgs e)
        {
            await placeOrderTime(0);
        }

        private async void ImgBtnGoBack_itemClick(object sender, EventArgs e)
        {
            await goBackButton();
        }

        async Task goBackButton()
        {
            // Disabled while PopAsync runs so a second tap cannot pop twice.
            this.imgBtnGoBack.IsEnabled = false;

            await Navigation.PopAsync();

            this.imgBtnGoBack.IsEnabled = true;
        }

        void loadData()
        {
            localGoBackImgButton.vText = "Go Back";
            localGoBackImgButton.vIsShowText = defineVariable.restaurant.vClientMobileSystemButtonIsShowText;
            localGoBackImgButton.vUrlImage = "goBack.png";
            // loadData runs on every OnAppearing, so the button picks up the current restaurant
            // setting each time the page is shown.
            this.imgBtnGoBack.setData(localGoBackImgButton);
        }

        protected override void OnAppearing()
        {
            base.OnAppearing();

            Shell.SetTabBarIsVisible(this, false); //hide tab

            loadData();
        }

        async Task placeOrderTime(int initPlaceOrderTimeType)
        {
            localPlaceOrderTimeType = initPlaceOrderTimeType;

            if (initPlaceOrderTimeType == 1)
            {
                // Stays disabled until the date page disappears; the Disappearing handler
                // re-enables it.
                this.btnOrderLater.IsEnabled = false;

                Page tempPage = new PageSelectDateAndTime();
                // Subscribed before the push so the handler receives the outcome when the date
                // page closes.
                tempPage.Disappearing += TempSelectDateAndTimePage_Disappearing;
                await Navigation.PushAsync(tempPage);
            }
            else
            {
                this.btnOrderNow.IsEnabled = false;

                // The DateTime.Now passed here is not used for type 0; startChooseItem fetches the
                // server time instead.
                await startChooseItem(initPlaceOrderTimeType, DateTime.Now);

                this.btnOrderNow.IsEnabled = true;
            }
        }

        public async Task startChooseItem(int initPlaceOrderTimeType, DateTime initCustomizePlaceOrderTime)
        {
            //set place order time
            if (initPlaceOrderTimeType == 1)
            {
                //auto send time
                globalVariable.currentOrder.vAutoSendTime = localCustomizePlaceOrderTime;
                globalVariable.currentOrder.setIsUseSelectTimeForWebOrder(true);
            }
            else
            {
                //get server time and show to custom
                DateTime tempServerTime = await globalVariable.posWcf.getServerTime(defineVariable.restaurant.vWebOrderTimeZone);
                // Server time is used instead of the device clock, so the device's own time zone
                // does not affect the order time.
                globalVariable.currentOrder.vAutoSendTime = tempServerTime;
                globalVariable.currentOrder.setIsUseSelectTimeForWebOrder(false);
            }

            //check if time is valide or not
            returnData tempReturnData = new returnData();
            // On failure the validator fills tempReturnData.vMsg, which is shown, and the method
            // returns without navigating.
            if (await globalVariable.isValidWebOrderSelectTime(defineVariable.restaurant, globalVariable.currentOrder.vAutoSendTime, tempReturnData) == false)
            {
                await DisplayAlert("Invalided", tempReturnData.vMsg, "Ok");
                return;
            }

            // Checks run in order, so a pickup order with both table selection and option 1
            // enabled goes to the table page.
            if (globalVariable.currentOrder.vOrderType == "PickUp" && defineVariable.restaurant.vEnablePickUpOrderTypeSelectTable == true)
            {
                Page tempPage = new PageChooseTable();
                tempPage.BindingContext = true; // means is to local web order
                await Navigation.PushAsync(tempPage);
            }
            else if (globalVariable.currentOrder.vOrderType == "PickUp" && defineVariable.restaurant.vIsUsePickUpOption1 == true)
            {
                Page tempPage = new PageSelectMiscName();
                passDataBindingContext tempPassDataBindingContext = new passDataBindingContext();
                tempPassDataBindingContext.title = defineVariable.restaurant.vPickupOptionalName1;
                // The type tells the name page which optional field of the order it is collecting.
                tempPassDataBindingContext.type = (int)passDataBindingContext.PassDataType.InputPickupOptional1;
                tempPage.BindingContext = tempPassDataBindingContext;
                await Navigation.PushAsync(tempPage);
            }
            else if (globalVariable.currentOrder.vOrderType == "Delivery" && defineVariable.restaurant.vIsUseDeliveryOption1 == true)
            {
                Page tempPage = new PageSelectMiscName();
                passDataBindingContext tempPassDataBindingContext = new passDataBindingContext();
                tempPassDataBindingContext.title = defineVariable.restaurant.vDeliveryOptionalName1;
                tempPassDataBindingContext.type = (int)passDataBindingContext.PassDataType.InputDeliveryOptional1;
                tempPage.BindingContext = tempPassDataBindingContext;
                await Navigation.PushAsync(tempPage);
            }
            else
            {
                // Reached when no extra pickup or delivery input is configured.
                await globalVariable.gotoPageChooseItem();
            }
        }

        private async void TempSelectDateAndTimePage_Disappearing(object sender, EventArgs e)
        {
            // A non-empty string is treated as the chosen time; otherwise nothing is navigated and
            // only the button is restored.
            if (globalVariable.globleInputString != "")
            {
                localPlaceOrderTimeType = 1;
                // Parsed with the current culture; a string it cannot read throws a
                // FormatException from this async void handler.
                localCustomizePlaceOrderTime = Convert.ToDateTime(globalVariable.globleInputString);

                // Waits half a second after the date page goes away before validating and
                // navigating on.
                await Task.Delay(500);

                await startChooseItem(localPlaceOrderTimeType, localCustomizePlaceOrderTime);
            }

            // Runs whether or not a time was chosen, and after startChooseItem has finished its
            // navigation.
            this.btnOrderLater.IsEnabled = true;
        }
    }
}

/*
 * Shows the logged-in user's eGift cards in a modal page and works in one of two modes, chosen
 * each time the page appears. If the caller set BindingContext before showing the page, it acts as
 * a picker: Done stores the selected card back in BindingContext and pops the page. Otherwise it
 * acts as a manager: tapping a card lets the owner allow or cancel its transfer and send the card
 * details by SMS, and a button claims a card offered by another user's email. loadData refills the
 * shared listItemDisplay collection from the service on every appearance and after a successful
 * claim.
 */
using System;
using System.Collections.ObjectModel;
using System.Threading.Tasks;
using velmeTia;
using Xamarin.Essentials;
using Xamarin.Forms;
using Xamarin.Forms.PlatformConfiguration;
using Xamarin.Forms.PlatformConfiguration.iOSSpecific;
using Xamarin.Forms.Xaml;


namespace solvaRa {

    [XamlCompilation(XamlCompilationOptions.Compile)]
    public partial class PagePaymentGiftCardList : ContentPage {
        //localSelectMode = 0 for customer select giftcard, 1 is manager giftcard
        public int localSelectMode;

        /// <summary>
        /// Bound as the list's ItemsSource once in the constructor, so loadData only clears and
        /// refills this same instance and the list follows through collection-change notifications.
        /// </summary>
        public ObservableCollection<itemDisplay> listItemDisplay  = new ObservableCollection<itemDisplay>();

        public PagePaymentGiftCardList() {
            globalVariable.setPageSetting(this);
            InitializeComponent();
            this.On<iOS>().SetUseSafeArea(true);
            imgBtnGoBack.itemClick += ImgBtnGoBack_itemClick;
            lvGiftCardList.ItemsSource = listItemDisplay;

            btnDone.Clicked += BtnDone_Clicked;
            lvGiftCardList.ItemTapped += LvGiftCardList_ItemTapped;
            btnGetFreeEGiftCard.Clicked += BtnGetFreeEGiftCard_Clicked;
        }

        private async void BtnGetFreeEGiftCard_Clicked(object sender, EventArgs e)
        {
            await getFreeEGiftcard();
        }

        private async Task getFreeEGiftcard()
        {
            // The button stays disabled through both prompts and the service call so a second tap
            // cannot start a parallel claim; it is re-enabled on every path, including a cancelled
            // or empty prompt.
            this.btnGetFreeEGiftCard.IsEnabled = false;
            string resultOriginalEmail = await this.DisplayPromptAsync("Email", "Enter your friend's email");
            if (string.IsNullOrEmpty(resultOriginalEmail) == false)
            {
                string resultGiftCardID = await this.DisplayPromptAsync("GiftCard#", "Enter a eGiftCard #");
                if (string.IsNullOrEmpty(resultGiftCardID) == false)
                {
                    // Passes the card number, the email of the friend who offered the card, and
                    // the current login ID, in that order; a true result means the claim
                    // succeeded.
                    bool vResult = await globalVariable.posWcf.transferGiftCardOwnerWs(resultGiftCardID,resultOriginalEmail,globalVariable.globleLoginUserInfo.vLoginID);
                    if(vResult)
                    {
                        string stringAlert = "You got the giftcard.";
                        await DisplayAlert("Got It", stringAlert, "Ok");
                        // Reloads the list so the newly claimed card appears with its balance.
                        loadData();
                    }
                    else
                    {
                        string stringAlert = "Failed to Get it." + Environment.NewLine + "Please check infomation again.";
                        await DisplayAlert("Error", stringAlert, "Ok");
                    }
                }
            }
            this.btnGetFreeEGiftCard.IsEnabled = true;
        }

        //is eGiftCard Owner change
        private async void LvGiftCardList_ItemTapped(object sender, ItemTappedEventArgs e)
        {
            // In picker mode a tap only selects the row for Done, so the transfer menu also
            // requires the restaurant to allow owner transfers.
            if(defineVariable.restaurant.vIsAllowTransferGiftcardOwner && this.localSelectMode == 1)
            {
                // The cast holds because loadData fills every row's vObjItem with a giftCard.
                giftCard vGiftCard = (giftCard)(e.Item as itemDisplay).vObjItem;
                await setIsAllowGiftCardTransfer(vGiftCard,globalVariable.globleLoginUserInfo.vLoginID);
            }
        }

        private async Task setIsAllowGiftCardTransfer(giftCard initGiftCard,string initOriginalOwnerID)
        {
            string sendEGiftcard = "Waiting For Receiving";
            string msgCancelSendingEGiftcard = "Cancel Sending eGiftcard";
            string msgSendEGiftcardToYourFriend = "Send eGiftcard to your friend";

            string msgStatus = "";
            // The status reads the card's local flag, which changes only after the service
            // confirms a change below.
            if(initGiftCard.getIsAllowChangeNewOwner())
            {
                msgStatus = sendEGiftcard;
            }
            else
            {
                msgStatus = "No Sending";
            }
            // Only the two option texts are acted on; Cancel or a dismissed sheet matches neither
            // branch and does nothing.
            string strResult = await this.DisplayActionSheet("Status: " + msgStatus, "Cancel", null, new string[] { msgSendEGiftcardToYourFriend, msgCancelSendingEGiftcard });
            if (strResult == msgSendEGiftcardToYourFriend)
            {
                bool vIsAllowGiftCardTransferWs = await globalVariable.posWcf.setIsAllowGiftCardTransferWs(
                    initGiftCard.vID,
                    initOriginalOwnerID,
                    true);
                
                if(vIsAllowGiftCardTransferWs)
                {
                    // The local flag changes only on a true result, so the next status sheet
                    // matches what the service accepted.
                    initGiftCard.setIsAllowChangeNewOwner(true);
                    await DisplayAlert("Status", "Set Allow Sending." + Environment.NewLine + "Your friend will receiving it" +
                                                    Environment.NewLine + "after receive the eGiftcard Info via SMS", "Ok");

                    try
                    {
                        string vText = "";
                        vText += "Get Free eGiftcard by enter Info at eGiftcard Wallet in Maple Cup App:" + Environment.NewLine;
                        vText += "Email:" + globalVariable.globleLoginUserInfo.vLoginID + Environment.NewLine
                                    + "eGiftCard#:" + initGiftCard.vID;
                        // The recipient is left empty for the user to choose; the message carries
                        // the owner's login email and card number, which are the two values the
                        // friend enters in getFreeEGiftcard.
                        await Sms.ComposeAsync(new SmsMessage(vText, ""));
                    }
                    catch (FeatureNotSupportedException fbsEx)
                    {
                        // Sms is not supported on this device.
                        await DisplayAlert("Failed", "Sms is not supported on this device.", "OK");
                    }
                    catch (Exception ex)
                    {
                        //Something else went wrong
                        await DisplayAlert("Failed", ex.Message, "OK");
                    }
                }
                else
                {
                    await DisplayAlert("Status", "Failed Allow Sending." + Environment.NewLine + "Your friend is not able to received it.", "Ok");
                }
            }
            else if (strResult == msgCancelSendingEGiftcard)
            {
                // Same service call as above with false, to withdraw the transfer permission.
                bool vIsAllowGiftCardTransferWs = await globalVariable.posWcf.setIsAllowGiftCardTransferWs(
                    initGiftCard.vID,
                    initOriginalOwnerID,
                    false);
                
                if (vIsAllowGiftCardTransferWs)
                {
                    initGiftCard.setIsAllowChangeNewOwner(false);
                    await DisplayAlert("Status", "Canceled it." + Environment.NewLine + "Your friend is not able to received it.", "Ok");
                }
                else
                {
                    await DisplayAlert("Status", "Failed to cancel it." + Environment.NewLine + "Your friend is still receiving it", "Ok");
                }
            }


        }

        void BtnDone_Clicked(object sender, EventArgs e) {
            itemDisplay vGetItemDispaly = this.lvGiftCardList.SelectedItem as itemDisplay;

            if (vGetItemDispaly != null)
            {
                // The chosen card object, not the row wrapper, is left in BindingContext as the
                // page's result before it closes.
                this.BindingContext = vGetItemDispaly.vObjItem;
                closeForm();
            }
            else
            {
                // The alert is not awaited, so the handler returns at once and the page stays
                // open.
                DisplayAlert("eGiftCard", "Please select a eGiftCard", "Ok");
            }

        }
        void ImgBtnGoBack_itemClick(object sender, EventArgs e){
            closeForm();
        }

        public void closeForm(){
            // Both buttons are disabled first so repeated taps during the pop animation cannot pop
            // the page twice.
            this.imgBtnGoBack.IsEnabled = false;
            this.btnDone.IsEnabled = false;
            this.Navigation.PopModalAsync();
        }

        protected override void OnAppearing()
        {
            base.OnAppearing();
            // A non-null BindingContext on entry marks picker mode; it is then cleared at the end
            // so it carries only the selected card when Done is pressed.
            if (this.BindingContext!=null)
            {
                this.btnDone.IsVisible = true;
                localSelectMode = 0;
            }
            else
            {
                this.btnDone.IsVisible = false;
                localSelectMode = 1;
                // The claim button is shown only in manager mode and only when the restaurant
                // allows transfers; in picker mode its visibility is left unchanged.
                if (defineVariable.restaurant.vIsAllowTransferGiftcardOwner)
                {
                    this.btnGetFreeEGiftCard.IsVisible = true;
                }  
                else
                {
                    this.btnGetFreeEGiftCard.IsVisible = false;
                }
            }
            this.BindingContext = null;
            loadData();
        }
        void loadData(){
            try
            {
                // The fetch runs as a fire-and-forget task on the thread pool so the page appears
                // without waiting; the collection is changed only on the main thread because the
                // ListView is bound to it.
                _ = Task.Run(async () =>
                {
                    // Requests every eGift card for the login ID at the All data level.
                    var giftCards = await globalVariable.posWcf.getListEGiftCard(globalVariable.globleLoginUserInfo.vLoginID
                                                                                 , "", (int)defineVariable.loadDataLevel.All);

                    Device.BeginInvokeOnMainThread(() =>
                    {
                        listItemDisplay.Clear();
                        itemDisplay vItemDisplay = null;
                        foreach (giftCard tempGiftCard in giftCards)
                        {
                            // giftCard matches none of the constructor's type checks, so vName
                            // stays two empty strings and vText starts empty; the lines below then
                            // set the image and both texts, e.g. "Balance:" plus the formatted
                            // balance and "Card#:" plus the card ID.
                            vItemDisplay = new itemDisplay(tempGiftCard, 90, 90, "", 90, 90
                                                           , false, null,"logo.png");
                            vItemDisplay.vImage = "giftCard.png";
                            vItemDisplay.vText = "Balance:" + posCommonApi.FormatCurrency(tempGiftCard.vBalance);
                            vItemDisplay.vText1 = "Card#:" + tempGiftCard.vID;
                            listItemDisplay.Add(vItemDisplay);
                        }
                        return;
                    });

                });
            }
            catch (Exception)
            {
                
            }

         }

    }
}

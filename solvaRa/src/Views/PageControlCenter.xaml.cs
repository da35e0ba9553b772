/*
 * Shows an account and app menu as three lists of entries and carries out the action for whichever
 * entry is tapped. Each time the page appears, OnAppearing runs loadData, which loads store data
 * through globalVariable and then has loadDataControl rebuild the three bound collections. A tap
 * on any list goes through the shared takeActionItem switch, keyed on the entry's vID, which opens
 * modal pages, dialogs, the SMS composer or the QR scanner. Login state is read from
 * globalVariable.globleLoginUserInfo throughout. The isUseScanBarcode flag links scanQRCode to the
 * next OnAppearing.
 */
using solvaRa.Views;

using System;
using System.Linq;
using System.Threading.Tasks;
using System.Xml.Serialization;
using System.Collections.ObjectModel;

using Xamarin.Forms;
using Xamarin.Forms.PlatformConfiguration;


using System.Linq.Expressions;
using System.Threading.Tasks;
using Xamarin.Essentials;


using ZXing.Mobile;
using ZXing.Net.Mobile.Forms;
using Xamarin.Forms.Xaml;

using velmeTia;

namespace solvaRa.Views {
    [XamlCompilation(XamlCompilationOptions.Compile)]
    public partial class PageControlCenter : ContentPage {
        /// <summary>
        /// Set to true once the scanner page has been pushed. The next OnAppearing reads it to skip
        /// its second loadDataControl call, then resets it to false.
        /// </summary>
        bool isUseScanBarcode = false;

        /// <summary>
        /// listItemDisplay holds the account entries, and its count sets the height of lvProfo.
        /// listItemDisplay1 holds the share and about entries. listItemDisplay2 holds the update
        /// and sign in/out entries.
        /// </summary>
        public ObservableCollection<itemDisplay> listItemDisplay = new ObservableCollection<itemDisplay>();
        public ObservableCollection<itemDisplay> listItemDisplay1 = new ObservableCollection<itemDisplay>();
        public ObservableCollection<itemDisplay> listItemDisplay2 = new ObservableCollection<itemDisplay>();

        public PageControlCenter() {
            globalVariable.setPageSetting (this);
            InitializeComponent ();

            Xamarin.Forms.PlatformConfiguration.iOSSpecific.Page.SetUseSafeArea(On<iOS>(), true);

            // The collections are bound once here, and later Clear and Add calls reach the views
            // through ObservableCollection notifications. For that reason these same instances
            // must be refilled rather than replaced.
            cvControlCenter.ItemsSource = listItemDisplay;
            cvControlCenter1.ItemsSource = listItemDisplay1;
            cvControlCenter2.ItemsSource = listItemDisplay2;

            this.cvControlCenter.ItemTapped += CvControlCenter_ItemTapped;
            this.cvControlCenter1.ItemTapped += CvControlCenter1_ItemTapped;
            this.cvControlCenter2.ItemTapped += CvControlCenter2_ItemTapped;
        }

        /// <summary>
        /// All three tap handlers follow one pattern. Each reads the list's SelectedItem, awaits
        /// the action, and only then clears the selection, so the row stays highlighted while a
        /// modal or dialog is open and the same entry can be tapped again afterwards.
        /// </summary>
        private async void CvControlCenter2_ItemTapped(object sender, ItemTappedEventArgs e)
        {
            var p = cvControlCenter2.SelectedItem as itemDisplay;
            if (p != null)
            {
                await takeActionItem(p);
                cvControlCenter2.SelectedItem = null;
            }
        }

        private async void CvControlCenter1_ItemTapped(object sender, ItemTappedEventArgs e)
        {
            var p = cvControlCenter1.SelectedItem as itemDisplay;
            if (p != null)
            {
                await takeActionItem(p);
                cvControlCenter1.SelectedItem = null;
            }
        }

        private async void CvControlCenter_ItemTapped(object sender, ItemTappedEventArgs e)
        {
            var p = cvControlCenter.SelectedItem as itemDisplay;
            if (p != null)
            {
                await takeActionItem(p);
                cvControlCenter.SelectedItem = null;
            }
        }

        /// <summary>
        /// Disables the list while the action runs so a second selection can't start another
        /// action, and re-enables it once the action is done.
        /// </summary>
        private async void CvControlCenter_SelectionChanged(object sender, SelectionChangedEventArgs e)
        {
            cvControlCenter.IsEnabled = false;
            var p = cvControlCenter.SelectedItem as itemDisplay;
            
            if (p != null)
            {
                await takeActionItem(p);

                cvControlCenter.SelectedItem = null;
            }
            cvControlCenter.IsEnabled = true;
        }

        /// <summary>
        /// When globleisRequestGetStoreSetting is set, store info is fetched again before acting.
        /// defineVariable.restaurant is replaced only if the reply has a non-empty vXmlSetting, so
        /// an empty reply keeps the previous settings. The returned isChange stays false in every
        /// branch.
        /// </summary>
        private async Task<bool> takeActionItem(itemDisplay initItemDisplay) {
            if (globalVariable.globleisRequestGetStoreSetting) {
                var store = await globalVariable.posWcf.getOnlineStoreInfo(globalVariable.currentStoreID);
                if (store.vXmlSetting != "") {
                    defineVariable.restaurant = store;
                }
            }

            bool isChange = false;
            switch (initItemDisplay.vID) {
                case "SignIn":
                    // A non-empty vLoginID is the signed-in test used by every gated case below.
                    // Entries that need a session show a "Please Sign In First" alert instead.
                    if (globalVariable.globleLoginUserInfo.vLoginID != "") {
                        var answer2 = await DisplayActionSheet("Sign out " + Environment.NewLine + globalVariable.globleLoginUserInfo.vLoginID, "Cancel", null, "Sign Out");
                        if (answer2 == "Sign Out") {
                            // Signing out stores a fresh empty user, persists it, and discards the
                            // current order so the next user does not inherit it. lvProfo is
                            // hidden because its entries need a session.
                            globalVariable.globleLoginUserInfo = new webLoginUser();

                            globalVariable.setPreferencesUserInfo (globalVariable.globleLoginUserInfo);
                            globalVariable.currentOrder = new order();

                            initItemDisplay.vText = "Sign In";
                            
                            
                            lvProfo.IsVisible = false;
                        }


                    } else {
                        Page newPage = new PageLoginIn();

                        // Disappearing fires whenever the login page closes, whether or not login
                        // succeeded. vLoginID is therefore checked again before the label and
                        // account list are updated.
                        newPage.Disappearing += (sender2, e2) =>
                        {
                            if (globalVariable.globleLoginUserInfo.vLoginID != "") {
                                initItemDisplay.vText = "Sign Out";
                                lvProfo.IsVisible = true;
                            }
                        };

                        // PushModalAsync completes once the page is shown, not when it is closed.
                        // That is why the outcome of the login is handled in the Disappearing
                        // handler above.
                        await Navigation.PushModalAsync(newPage);
                    }
                    break;
                case "AddressBook":
                    if (globalVariable.globleLoginUserInfo.vLoginID != "") {
                        await Navigation.PushModalAsync(new PageAddressBook());
                    } else {
                        await DisplayAlert("Sign In", "Please Sign In First", "Ok");
                    }
                    break;
                case "PaymentMethod":
                    if (globalVariable.globleLoginUserInfo.vLoginID != "") {
                        await Navigation.PushModalAsync(new PagePaymentMethods());
                    } else {
                        await DisplayAlert("Sign In", "Please Sign In First", "Ok");
                    }
                    break;
                
                case "eGiftCardWallet":
                    if (globalVariable.globleLoginUserInfo.vLoginID != "") {
                        await Navigation.PushModalAsync(new PagePaymentGiftCardList());
                    } else {
                        await DisplayAlert("Sign In", "Please Sign In First", "Ok");
                    }
                    break;
                    
                case "orderHistory":
                    if (globalVariable.globleLoginUserInfo.vLoginID != "") {
                        await Navigation.PushModalAsync(new PageOrderHistory());
                    } else {
                        await DisplayAlert("Sign In", "Please Sign In First", "Ok");
                    }

                    break;

                case "MyQrID":
                    if (globalVariable.globleLoginUserInfo.vLoginID != "") {
                        await Navigation.PushModalAsync(new PageMyID());
                    } else {
                        await DisplayAlert("Sign In", "Please Sign In First", "Ok");
                    }
                    break;
                case "ScanPointQR":
                    if (globalVariable.globleLoginUserInfo.vLoginID != "") {

                        // This returns as soon as the scanner is pushed. The scan result is
                        // processed later in the scanner's callback.
                        await scanQRCode(initItemDisplay);


                    } else {
                        await DisplayAlert("Sign In", "Please Sign In First", "Ok");
                    }

                    break;
                case "profile":
                    if (globalVariable.globleLoginUserInfo.vLoginID != "") {
                        await Navigation.PushModalAsync(new PageUserProfile());
                    } else {
                        await DisplayAlert("Sign In", "Please Sign In First", "Ok");
                    }

                    break;

                case "CancelOrder":

                    // The action sheet returns the text of the chosen button. Only "Cancel Current
                    // Order" resets the order; choosing Cancel or dismissing the sheet leaves the
                    // order untouched.
                    var answer3 = await DisplayActionSheet("Cancel Order ", "Cancel", null, "Cancel Current Order");
                    if (answer3 == "Cancel Current Order") {

                        globalVariable.currentOrder = new order();
                    }

                    break;
                case "SendToFriend":

                    try
                    {
                        // Opens the SMS composer with the restaurant's message and an empty
                        // recipient. FeatureNotSupportedException is caught first to show a fixed
                        // message, and any other error shows its own message.
                        await Sms.ComposeAsync(new SmsMessage(defineVariable.restaurant.vSendToFriendMsg, ""));
                    }
                    catch (FeatureNotSupportedException fbsEx)
                    {
                        await DisplayAlert("Failed", "Sms is not supported on this device.", "OK");
                        // Sms is not supported on this device.
                    }
                    catch (Exception ex)
                    {
                        await DisplayAlert("Failed", ex.Message, "OK");
                    }
                    break;
                
                case "About":
                    var contactusText = takeOrderFunction.getContactUsText(defineVariable.restaurant);
                    // The alert title includes the build string so the installed build can be
                    // identified.
                    await DisplayAlert("About " + AppInfo.BuildString, contactusText, "OK");
                    break;

                case "UpdateApp":
                    await globalVariable.updateApp();


                    break;
                default:
                    break;
            }


            return isChange;
        }

        /// <summary>
        /// Rebuilds all three lists from scratch. Clearing first matters because this can run twice
        /// per appearance, and without it entries would be duplicated. Which account entries appear
        /// depends on typeStoreApp. For example, 2 gets both the QR entries and the address book
        /// group, while 0 gets only the address book group.
        /// </summary>
        private void loadDataControl() {
            listItemDisplay.Clear();
            listItemDisplay1.Clear();
            listItemDisplay2.Clear();


            itemDisplay p = new itemDisplay();
            p.vID = "profile";
            p.vText = "Profile";
            p.vImage = "profile.png";
            listItemDisplay.Add(p);

            if (globalVariable.typeStoreApp == (int)defineVariable.TypeStoreApp.CateringManager || globalVariable.typeStoreApp == 2) {
                p = new itemDisplay();
                p.vID = "MyQrID";
                p.vText = "My QR Code ID";
                p.vImage = "qrCode.png";
                listItemDisplay.Add(p);

                p = new itemDisplay();
                p.vID = "ScanPointQR";
                p.vText = "Scan QR Code";
                p.vImage = "scanQRCode.png";
                listItemDisplay.Add(p);
            }

            if (globalVariable.typeStoreApp == 0 || globalVariable.typeStoreApp == 2) {
                p = new itemDisplay();
                p.vID = "AddressBook";
                p.vText = "Address Book";
                p.vImage = "addressBook.png";
                listItemDisplay.Add(p);

                p = new itemDisplay();
                p.vID = "PaymentMethod";
                p.vText = "Payment Method";
                p.vImage = "paymentMethod.png";
                listItemDisplay.Add(p);

                // The eGiftCard entry appears only when the loaded restaurant settings enable it.
                if (defineVariable.restaurant.vIsUseEGiftCard) {
                    p = new itemDisplay();
                    p.vID = "eGiftCardWallet";
                    p.vText = "eGiftCard Wallet";
                    p.vImage = "eGiftCardWallet.png";
                    listItemDisplay.Add(p);
                }

                p = new itemDisplay();
                p.vID = "orderHistory";
                p.vText = "Order History";
                p.vImage = "orderHistory.png";
                listItemDisplay.Add(p);
            }

            // Each account row is given 50 units of height. For example, with typeStoreApp 0 and
            // eGiftCard enabled there are five rows (profile, address book, payment, wallet,
            // history), which gives 250.
            lvProfo.HeightRequest = listItemDisplay.Count * 50;

            p = new itemDisplay();
            p.vID = "SendToFriend";
            p.vText = "Send To Friend";
            p.vImage = "sendToFriend.png";
            listItemDisplay1.Add(p);

            p = new itemDisplay();
            p.vID = "About";
            p.vText = "About";
            p.vImage = "about.png";
            listItemDisplay1.Add(p);



            p = new itemDisplay();
            p.vID = "UpdateApp";
            p.vText = "Update App";
            p.vImage = "update.png";
            listItemDisplay2.Add(p);

            // The label and the visibility of lvProfo follow the current login on every rebuild,
            // so they stay right after a sign-in or sign-out made elsewhere.
            p = new itemDisplay();
            p.vID = "SignIn";
            if (globalVariable.globleLoginUserInfo.vLoginID != "") {
                p.vText = "Sign Out";
                lvProfo.IsVisible = true;
            } else {


                p.vText = "Sign In";
                lvProfo.IsVisible = false;

            }
            p.vImage = "login.png";
            listItemDisplay2.Add(p);



        }


        public async Task<bool> scanQRCode(itemDisplay initItemDisplay) {
            // This layout is passed to ZXingScannerPage as its overlay and holds the Cancel
            // button.
            StackLayout topbar = new StackLayout { HorizontalOptions = LayoutOptions.FillAndExpand, VerticalOptions = LayoutOptions.EndAndExpand };

            var scan = new ZXingScannerPage(null, topbar);
            Button abort = new Button { Text = "Cancel" };
            // Disabling the button first stops a second tap from popping the page twice. The pop
            // is queued on the main thread after scanning stops.
            abort.Clicked += (s, e) => {
                abort.IsEnabled = false;
                Device.BeginInvokeOnMainThread(async () =>
                {
                    scan.IsScanning = false;

                    await Navigation.PopModalAsync();
                });

            };




            topbar.Children.Add(abort);

            NavigationPage.SetHasBackButton(scan, true);

            // The scanner can report several results before scanning stops. Interlocked.Exchange
            // stores 1 and returns the previous value, so the first call sees 0 and continues, and
            // every later call sees 1 and returns.
            int isResultHandled = 0;
            scan.OnScanResult += (result) => {
                scan.IsScanning = false;
                if (System.Threading.Interlocked.Exchange(ref isResultHandled, 1) == 1) {
                    return;
                }
                // The result callback is not assumed to run on the UI thread, so navigation and
                // alerts are marshalled to the main thread.
                Device.BeginInvokeOnMainThread(async () =>
                {

                    // The scanner is popped first so the result alert shows on this page.
                    await Navigation.PopModalAsync();

                    string ResultText = result.Text;
                    if (ResultText != "") {
                        string initResult = "";
                        try {
                            // Only text containing "?data=" is sent to the server, together with
                            // the login ID. The server's reply string is what the alert displays.
                            if (ResultText.Contains("?data=")) {
                                initResult = await globalVariable.posWcf.addRewardPointByScanQRCode(globalVariable.globleLoginUserInfo.vLoginID, ResultText);

                            } else {
                                initResult = "Invalid QR Code";
                            }
                            await DisplayAlert("Result", initResult, "Ok");


                        } catch (Exception ex) {

                        }



                    }
                });

            };

            // Closing the scanner makes this page appear again, and the flag set next stops that
            // appearance from rebuilding the lists a second time.
            await Navigation.PushModalAsync(scan);
            isUseScanBarcode = true;

            return true;
        }

        /// <summary>
        /// Puts the reward point total into the entry's label when getReward returns a record with
        /// a non-empty vID. For example, 120 points gives "Scan QR Code", a new line, then "Points:
        /// 120". Otherwise the label is the plain text.
        /// </summary>
        private async Task<bool> displayRewardPoint(itemDisplay initItemDisplay) {
            if (globalVariable.globleLoginUserInfo.vLoginID != "") {
                var r = await globalVariable.posWcf.getReward(globalVariable.globleLoginUserInfo.vLoginID);
                if (r.vID != "") {
                    initItemDisplay.vText = "Scan QR Code" + System.Environment.NewLine + "Points: " + r.vCurrentPoint.ToString();
                } else {
                    initItemDisplay.vText = "Scan QR Code";
                }
            } else {
                initItemDisplay.vText = "Scan QR Code";
            }

            return true;

        }
        /// <summary>
        /// async void is required for this override, so the caller does not wait for it. The second
        /// rebuild runs only when the restaurant has both settings and a title and the page is not
        /// returning from the scanner.
        /// </summary>
        protected override async void OnAppearing() {
            base.OnAppearing();
            await loadData();
            if (defineVariable.restaurant.vXmlSetting != "" && defineVariable.restaurant.vTitle != "" && isUseScanBarcode == false) {
                loadDataControl();
            }
            isUseScanBarcode = false;
        }


        /// <summary>
        /// Shows the spinner while store data loads, then rebuilds the lists. Exceptions are caught
        /// here so OnAppearing can go on to its own checks.
        /// </summary>
        private async Task loadData() {

            try {
                loadingProgressing.IsRunning = true;
                loadingProgressing.IsVisible = true;
                await globalVariable.loadStoreData();
                loadDataControl();

                loadingProgressing.IsRunning = false;
                loadingProgressing.IsVisible = false;
            } catch (Exception ex) {

            }
        }
    }
}

/*
 * Holds the app's shared static state and helpers: the current dish and order, the active store
 * settings, login and UI values, and the remote service client `posWcf`, which starts null and
 * must be assigned before any network helper here runs. `loadStoreData` decides whether the cached
 * settings in `defineVariable.restaurant` are still current. If not, it fetches fresh ones and
 * passes them to `setCurrentStoreInfoSetting`, which replaces the shared object, reapplies fixed
 * defaults and pushes layout sizes into application resources. `displayError` sets
 * `globleisRequestGetStoreSetting` on an HTTP 401 response, which forces the next `loadStoreData`
 * call to refetch. Color helpers turn order and table statuses, or text from the store settings,
 * into Xamarin.Forms colors.
 */
using System;
using System.Xml;
using Xamarin.Essentials;
using Xamarin.Forms;
using System.Collections.Generic;
using System.Linq;
using velmeTia;
using System.Net.Sockets;
using System.Net;
using System.Net.Http;
using static velmeTia.defineVariable;
using System.Threading.Tasks;
using System.Xml.Serialization;

namespace solvaRa
{
    public static class globalVariable
    {
        #region Declare Dish ,Result or var global
        public const string versionNo = "12.30";
        public static int maskLang;
        public static int maskPrice;
        public static menuDish currentDish;
        public static menuSubDish currentSubDish;
        public static orderDish currentOrderDish;
        public static orderSubDish currentOrderSubDish;
        public static Point globleMousePosition;
        public const string statusTakeOverOrder = "TakeOverOrder";
        public static bool isDoneForReturnFrm;
        public static UdpClient client;
        public static IPEndPoint receivePoint;
        /// <summary>
        /// Accepts either three comma-separated integer channels or a color name. Any exception,
        /// such as a null string, a non-integer channel or an unknown name, leaves the default.
        /// Example: "255,128,0" gives `Color.FromRgb(255,128,0)`, while "1,2" has two parts, so it
        /// is treated as a name and falls back to the default if the converter rejects it.
        /// </summary>
        public static Color getColorFromString(string initString, Color initDefaultColor)
        {
            Color result = initDefaultColor;
            string[] spl = null;
            try
            {
                // Calling Split on a null string throws here, and the catch below turns that into
                // the default color.
                spl = initString.Split(',');
                if (spl.Length == 3)
                {
                    // `int.Parse` allows surrounding whitespace by default, so "255, 128, 0"
                    // parses the same as "255,128,0" without trimming each part.
                    result = Color.FromRgb(int.Parse(spl[0]), int.Parse(spl[1]), int.Parse(spl[2]));
                }
                else
                {
                    // Only the name path trims the input. A padded name such as " Red " therefore
                    // still converts.
                    result = FromName(initString.Trim());
                }
            }
            catch (Exception)
            {
            }
            return result;
        }
        /// <summary>
        /// Passes the text to the Xamarin.Forms `ColorTypeConverter` using invariant culture.
        /// Conversion errors are not caught here; they propagate to the caller, and
        /// `getColorFromString` catches them.
        /// </summary>
        public static Color FromName(string ColName)
        {
            return (Color)new ColorTypeConverter().ConvertFromInvariantString(ColName);
        }
        /// <summary>
        /// Starts from the store's no-order color and maps four order statuses to fixed colors. Any
        /// other status, such as "Void" or null, keeps the no-order color. A host status of 1
        /// overrides everything, so ("Paid", 1) returns LightGreen rather than Red.
        /// </summary>
        public static Color getTableStatusColor(string initOrderStatus, int initHostStatus = 0)
        {
            Color newColor = getNoOrderColorForTable();
            switch (initOrderStatus)
            {
                case "Append":
                    newColor = Color.Pink;
                    break;
                case "Sent":
                    newColor = Color.Orange;
                    break;
                case "Check":
                    newColor = Color.SkyBlue;
                    break;
                case "Paid":
                    newColor = Color.Red;
                    break;
            }
            if (initHostStatus == 1)
            {
                newColor = Color.LightGreen;
            }
            return newColor;
        }
        /// <summary>
        /// Unlike the table colors, Paid is Gray here and Void is Red. Any unlisted status falls
        /// back to LightPink, which is also the color for "Append".
        /// </summary>
        public static Color getOrderStatusColor(string initOrderStatus)
        {
            Color newColor = Color.LightPink;
            switch (initOrderStatus)
            {
                case "Append":
                    newColor = Color.LightPink;
                    break;
                case "Sent":
                    newColor = Color.Orange;
                    break;
                case "Check":
                    newColor = Color.SkyBlue;
                    break;
                case "Void":
                    newColor = Color.Red;
                    break;
                case "Paid":
                    newColor = Color.Gray;
                    break;
            }
            return newColor;
        }
        /// <summary>
        /// Removes the last character of the entry's text. For empty text, Substring(0, -1) throws,
        /// and for null text the call throws on the null reference. Both exceptions are swallowed,
        /// so the entry is left unchanged.
        /// </summary>
        public static void backSpaceForTextBox(ref Entry initTextBox)
        {
            try
            {
                initTextBox.Text = initTextBox.Text.Substring(0, initTextBox.Text.Length - 1);
            }
            catch (Exception)
            {

            }
        }
        /// <summary>
        /// Appending to a null Text works because string concatenation treats null as empty, so
        /// null plus "7" gives "7". Only a null entry reaches the catch.
        /// </summary>
        public static void enterTextBox(ref Entry initTextBox, string initInsertText)
        {
            try
            {
                initTextBox.Text += initInsertText;
            }
            catch (Exception)
            {

            }
        }
        /// <summary>
        /// A blank setting yields Transparent, and an unparsable one also yields Transparent
        /// through the default passed to `getColorFromString`. If the restaurant object or the
        /// setting is null, Trim throws and the catch leaves the initial White.
        /// </summary>
        public static Color getNoOrderColorForTable()
        {
            Color newColor = Color.White;
            try
            {
                if (defineVariable.restaurant.vNoOrderTableColor.Trim() == "")
                {
                    newColor = Color.Transparent;
                }
                else
                {
                    newColor = getColorFromString(defineVariable.restaurant.vNoOrderTableColor, Color.Transparent);
                }
            }
            catch (Exception)
            {
            }
            return newColor;
        }
        #endregion
        /// <summary>
        /// Hides both the back button and the navigation bar for a page hosted in a NavigationPage.
        /// </summary>
        public static void setPageSetting(Page initPage)
        {
            NavigationPage.SetHasBackButton(initPage, false);
            NavigationPage.SetHasNavigationBar(initPage, false);
        }
        /// <summary>
        /// Shows an alert with the message and, when present, the exception details. The alert is
        /// posted to the main thread, so callers may be on any thread, and the method returns
        /// before the user dismisses it.
        /// </summary>
        public static void displayError(Exception errorException, defineVariable.errorType initErrorType, bool isShowWindowsMsg = true, string initMsg = "", bool isAddErrorLog = true, HttpResponseMessage initHttpResponseMessage = null)
        {

            // An Unauthorized response marks the store settings for reload. The next
            // `loadStoreData` call then skips its freshness check and fetches the settings again.
            if (initHttpResponseMessage != null)
            {
                if (initHttpResponseMessage.StatusCode == System.Net.HttpStatusCode.Unauthorized)
                {
                    globleisRequestGetStoreSetting = true;
                }
            }

            string errorString = "";
            // The full exception text is used only when the exception has an inner exception.
            // Otherwise `errorString` stays empty and the alert shows just `initMsg`.
            if (errorException?.InnerException != null)
            {
                errorString = errorException.ToString();
            }
            // An exception text containing this phrase turns off both logging and the alert, so
            // aborted threads produce no popup.
            if (errorString.Contains("Thread was being aborted"))
            {
                isAddErrorLog = false;
                isShowWindowsMsg = false;
            }
            if (isAddErrorLog)
            {
                string errorMsg = initMsg;
                if (errorException != null)
                {
                    errorMsg = errorMsg + Environment.NewLine + errorString;
                }
            }
            if (isShowWindowsMsg)
            {
                // The async lambda runs as a fire-and-forget Action, so exceptions raised while
                // awaiting the alert do not reach the caller of `displayError`.
                System.Action action = new System.Action(async () =>
                {
                    // The following code will execute on the main thread.
                    await Application.Current.MainPage.DisplayAlert("Alert", initMsg + Environment.NewLine + errorString, "Ok");
                });
                Device.BeginInvokeOnMainThread(action);
            }
        }
        #region Navigation
        /// <summary>
        /// Returns true when the modal stack is empty or when its top page is not exactly of
        /// `initType`. A page of a derived type counts as different. A caller can check this before
        /// pushing a modal so the same page type is not stacked twice.
        /// </summary>
        public static bool isNavigationModalIsNotExist(Type initType)
        {
            bool isCompleted = false;
            if (Application.Current.MainPage.Navigation.ModalStack.Count != 0)
            {
                if ((Application.Current.MainPage.Navigation.ModalStack.Last().GetType() != initType))
                {
                    isCompleted = true;
                }
            }
            else
            {
                isCompleted = true;
            }
            return isCompleted;
        }
        /// <summary>
        /// Applies the same exact-type test as the modal check to the top of the ordinary
        /// navigation stack. An empty stack returns true.
        /// </summary>
        public static bool isNavigationIsNotExist(Type initType)
        {
            bool isCompleted = false;
            if (Application.Current.MainPage.Navigation.NavigationStack.Count != 0)
            {
                if ((Application.Current.MainPage.Navigation.NavigationStack.Last().GetType() != initType))
                {
                    isCompleted = true;
                }
            }
            else
            {
                isCompleted = true;
            }
            return isCompleted;
        }
        #endregion
        #region Xml
        /// <summary>
        /// Returns the short name of the first address component whose type equals `initType` as
        /// text; for an enum this is its name. Any failure, or no match, returns an empty string.
        /// </summary>
        public static string getGoogleGeocodeApiComponent(string initResponseXml, object initType)
        {
            string nameOfTypeReturn = string.Empty;
            try
            {
                // A cheap substring test comes first: both "OK" and the type text must appear
                // anywhere in the raw XML before it is parsed.
                if (initResponseXml.Contains("OK") && initResponseXml.Contains(Convert.ToString(initType)))
                {
                    XmlDocument doc = new XmlDocument();
                    // With no resolver, LoadXml does not fetch external resources referenced by
                    // the document.
                    doc.XmlResolver = null;
                    doc.LoadXml(initResponseXml);
                    XmlNodeList nodeList = doc.SelectNodes("/GeocodeResponse/result/address_component");
                    foreach (XmlNode node in nodeList)
                    {
                        // The code relies on child order: the first child is the long name, the
                        // second the short name and the third the type. A component with fewer
                        // than three children throws, and the catch returns the empty result. When
                        // a component lists several types, only its first type element is
                        // compared.
                        var tempLongName = node.ChildNodes.Item(0).InnerText;
                        var tempshortName = node.ChildNodes.Item(1).InnerText;
                        var tempTypes = node.ChildNodes.Item(2).InnerText;
                        if (tempTypes == Convert.ToString(initType))
                        {
                            nameOfTypeReturn = tempshortName;
                            break;
                        }
                    }
                }
            }
            catch (Exception)
            {
            }
            return nameOfTypeReturn;

        }
        #endregion

        #region check permission 
        /// <summary>
        /// Check the status of a permission and request it if needed
        /// </summary>
        /// <typeparam name="T">Permission type</typeparam>
        /// <returns>Permission status</returns>
        public static async Task<PermissionStatus> CheckAndRequestPermissionAsync<T>(T permission)
            where T : Xamarin.Essentials.Permissions.BasePermission
        {
            // The status is checked first, and the user is asked only when it is not already
            // Granted. Whatever the request returns, including Denied, is passed back unchanged.
            var status = await permission.CheckStatusAsync();

            if (status != PermissionStatus.Granted)
            {
                status = await permission.RequestAsync();
            }

            return status;
        }
        #endregion

        public static string globleTokenID = "";
        public static string globalTemporaryDishID = "";
        /// <summary>
        /// Starts as an empty order rather than null, so code that reads it before an order is
        /// loaded gets defaults.
        /// </summary>
        public static order currentOrder = new order();

        public static void setPreferencesUserInfo(webLoginUser initWebLoginUser)
        {
            Xamarin.Essentials.Preferences.Set("loginID", initWebLoginUser.vLoginID);
            Xamarin.Essentials.Preferences.Set("loginPassword", initWebLoginUser.vPassword);
        }
        /// <summary>
        /// Looks up the store's opening window for the day of `initSelecTime` and returns true only
        /// if the store is open then. On failure it writes an explanation into
        /// `initReturnData.vMsg`; on success the message is left untouched.
        /// </summary>
        public static async Task<bool> isValidWebOrderSelectTime(storeInfo initStoreInfo, DateTime initSelecTime, returnData initReturnData)
        {
            var tempReturnData = takeOrderFunction.getRstWebOrderOpenTime(initStoreInfo, initSelecTime);
            bool isValidOrderTime = false;
            if (tempReturnData.vIsOpen == false)
            {
                // A closed day gives a message like "<date>\n<name>:Closed". The date uses the
                // current culture's short date format.
                initReturnData.vMsg = initSelecTime.ToString("d") + Environment.NewLine + tempReturnData.vNameID + ":Closed";
            }
            else if (await posWcf.isOnlineStoreAppOpenNow(tempReturnData.vStartTime, tempReturnData.vStopTime, initStoreInfo.vWebOrderCloseTimeNextDay, initStoreInfo.vWebOrderTimeZone, false, initSelecTime))
            {
                isValidOrderTime = true;
            }
            else
            {
                // If the time is outside the window, the message shows the day's hours, for
                // example "11:00 - 21:00", followed by a blank line and the selected time.
                initReturnData.vMsg = initSelecTime.ToString("d") + Environment.NewLine + tempReturnData.vNameID + ":" + tempReturnData.vStartTime.ToString("HH:mm") + " - " + tempReturnData.vStopTime.ToString("HH:mm");
                initReturnData.vMsg = initReturnData.vMsg + Environment.NewLine + Environment.NewLine + "Your select time " + initSelecTime.ToString();
            }

            #region do not allow online order this day
            // The store-wide flag is checked last, so it overrides a time that passed the checks
            // above and replaces any earlier message with the store's note.
            if (initStoreInfo.vDoNotAllowOnlineOrderThisTime == true)
            {
                isValidOrderTime = false;
                initReturnData.vMsg = "We do not support online order at this time";
                initReturnData.vMsg = initReturnData.vMsg + Environment.NewLine + initStoreInfo.vDonotAllowOnlineOrderNote;
            }
            #endregion
            return isValidOrderTime;
        }

        #region url endpoint
        public static string globleWebUriEndPoint = "";
        public static string secondaryWebUriEndPoint = "";//backup
        public static string primaryWebUriEndPoint = "";
        public static async Task<string> getSecondaryWebUriEndPoint()
        {
            var endPoint = "";
            var backupAdress = "http://store-backup.example/appBackup/" + AppInfo.PackageName + ".txt";
            return endPoint;
        }
        #endregion
        #region third party delivery
        /// <summary>
        /// The alert is awaited first, so the browser opens only after the user taps Ok. The link
        /// is taken from the store settings that match the running platform.
        /// </summary>
        public static async Task openThirdPartyDeliveryApp()
        {
            await Application.Current.MainPage.DisplayAlert("Delivery", "We use third party for delivery", "Ok");
            var uri = "";
            if (Device.RuntimePlatform == Device.iOS)
            {
                uri = defineVariable.restaurant.vThirdPartyDeliveryAppForAppleLink;
            }
            else if (Device.RuntimePlatform == Device.Android)
            {
                uri = defineVariable.restaurant.vThirdPartyDeliveryAppForAndroidLink;
            }
            await Browser.OpenAsync(uri, BrowserLaunchMode.SystemPreferred);
        }
        #endregion

        /// <summary>
        /// Opens the store's app-store link for the current platform. On other platforms, or when
        /// the link is empty, nothing happens.
        /// </summary>
        public static async Task updateApp()
        {
            var uri = "";
            if (Device.RuntimePlatform == Device.iOS)
            {
                uri = defineVariable.restaurant.vAppleAppLink;
            }
            else if (Device.RuntimePlatform == Device.Android)
            {
                uri = defineVariable.restaurant.vAndroidAppLink;
            }
            if (uri != "")
            {
                await Browser.OpenAsync(uri, BrowserLaunchMode.SystemPreferred);
            }
        }

        public static List<object> strSmallSize = new List<object>();
        public static List<object> strMediumSize = new List<object>();
        public static List<object> strLargeSize = new List<object>();

        public static double globleDigit = -1;
        public static string globleInputString = "";
        public static string globleInputString2 = "";
        public static string strInputResult = "";
        public static string callerIDPhoneNo = "";
        public static int globleIntFormShow = 0;
        public static string strActionForInputDish = "";
        public static DateTime myCurrentTime = new DateTime();
        public static string globleErrorMessage = "";
        public static bool isTakeOutGloble = false;
        public static List<tableStatus> currentTableStatus = new List<tableStatus>();
        public static string strOrderResult = "";
        #region val for tranfer data
        public static string strWebServiceUrl = "";
        public static string strMobileTerminal = "";
        public static string strMobileKey1 = "";
        public static string KeyResult = "";
        #endregion
        public static string strTempCachedImage = "cachedImage";
        public static string defaultEmptyImage = "Assets/logo.png";
        /// <summary>
        /// Needs at least two names; a shorter array throws and the exception is not caught.
        /// Different names are joined on two lines, for example ["Soup","Sopa"] gives "Soup\nSopa",
        /// while identical names return `initDefaultText` instead.
        /// </summary>
        public static string getItemNameForDualName(string[] initListName, string initDefaultText)
        {
            string returnName = initDefaultText;
            if (initListName[0] != initListName[1])
            {
                returnName = initListName[0] + Environment.NewLine + initListName[1];
            }
            return returnName;
        }
        /// <summary>
        /// List overload with the same rules. A list with fewer than two entries throws
        /// ArgumentOutOfRangeException.
        /// </summary>
        public static string getItemNameForDualName(List<string> initListName, string initDefaultText)
        {
            string returnName = initDefaultText;
            if (initListName[0] != initListName[1])
            {
                returnName = initListName[0] + Environment.NewLine + initListName[1];
            }
            return returnName;
        }
        /// <summary>
        /// Packs the point count, coupon amount and reward ID into a small XML fragment, nests it
        /// under "tempParameterSetting" in the order's note, and saves the order through `posWcf`
        /// using the pass2_redeemReward mode. The caller gets back the order returned by the
        /// server.
        /// </summary>
        public static async Task<order> redeemRewardPointForWebOrder(order initOrder, string initRewardID, double initPointUse, double initRedeemCouponAmt, storeInfo initStoreInfo, string initUserID, int initTerminalNo = 0)
        {
            string tempParameterSetting = "";
            posCommonApi.updateAndAddFieldForXml(ref tempParameterSetting, "initPointUse", initPointUse.ToString(), true);

            posCommonApi.updateAndAddFieldForXml(ref tempParameterSetting, "initRedeemCouponAmt", initRedeemCouponAmt.ToString(), true);


            posCommonApi.updateAndAddFieldForXml(ref tempParameterSetting, "initCustomerID", initRewardID, true);
            var tempOder = initOrder.vXmlNote;
            // The note is copied to a local, updated by ref and written back, because a property
            // cannot be passed by ref. The passed order's note is therefore changed before the
            // save runs, even if the save then fails.
            posCommonApi.updateAndAddFieldForXml(ref tempOder, "tempParameterSetting", tempParameterSetting, true);
            initOrder.vXmlNote = tempOder;
            initOrder = await globalVariable.posWcf.saveWebOrder((int)typeSaveWebOrder.pass2_redeemReward, initOrder);

            return initOrder;
        }

        public static int currentDisplayDishIndex = 0;
        public static float kitchenDisplayFontSizeGlobal = 0;
        public static Language kitchenDisplayLangGlobal = Language.name1;
        public static typeClientTakeOrderMode globleClientTakeOrderMode = typeClientTakeOrderMode.Standard;
        public static bool isAllowPopUpSelectCreditCardTran = false;
        public static bool isRequireCashInGloble = false;
        public static int loadMenuCount = 0;
        public static string lastDishFoodTypeID = "";
        public static bool isSavePasswordGloble = false;
        public static userInfo saveUserInfoGloble = new userInfo();
        //other
        public static int countShow = 0;
        public static int countShowBar = 0;
        public static string selectCurrentDishOrderDishID = "";
        public static string selectCurrentSelectDishRowID = "";
        public static bool isPrintingWebOrder = false;
        public static bool isBackOfficeEnable = false;
        public static bool isLoadInputDish = false;
        public static bool isMultipayment = false;
        public static tableSection lastSectionBar = new tableSection();
        public static bool isAskName = false;
        public static string floatTableBarID = "Float Bar";
        public static bool isLoadAppCompleted = false;
        public static int formLocationX = 0;
        public static int formLocationY = 0;
        public static int formWidth = 1024;
        public static int formHeight = 768;
        public static formID lastFormID = formID.FormPosition;

        public static webLoginUser globleLoginUserInfo = new webLoginUser();
        public static List<string> listTestItem = new List<string>();
        public static string globalPlatformPrefix = "";
        public static bool isCallingNoScreenRefreshNowGloble = false;
        public static string remoteDeviceSetting = "";
        public static string globalRemoteLoginID = "";
        public static string globalRemoteLoginPassword = "";
        public static typeClientMenuLayout globleClientMenuLayout = typeClientMenuLayout.fourColumn;
        public static string posSoftwareLogo = "logo.png";
        public static bool globleAllowSystemTakeAction = false;

        #region SOAP Client
        /// <summary>
        /// Remains null until assigned. `loadStoreData`, `setCurrentStoreInfoSetting`,
        /// `isValidWebOrderSelectTime` and `redeemRewardPointForWebOrder` all dereference it.
        /// </summary>
        public static solvaRa.Services.webServicesApi posWcf = null;
        public static bool globleLoadingFailedPos = false;
        #endregion

        /// <summary>
        /// Resolved once when the class is first used. If no implementation is registered with
        /// DependencyService at that moment, the field stays null.
        /// </summary>
        public static IPlatformDevice posPlatform = DependencyService.Get<IPlatformDevice>();

        public static string currentStoreID = "";
        public static int typeStoreApp = 0;

        /// <summary>
        /// Set by `displayError` on a 401 response and cleared by `setCurrentStoreInfoSetting`.
        /// While it is true, `loadStoreData` skips its freshness check.
        /// </summary>
        public static bool globleisRequestGetStoreSetting = false;
        public static bool globleIsDisableBackButton = false;
        public static bool globleIsFinishSubmitOrder = false;

        /// <summary>
        /// Takes the short path when cached settings are complete, no reload is forced and the
        /// server reports no newer settings; it then only reapplies the client credentials.
        /// Otherwise it fetches the store info for `currentStoreID` and applies it, swallowing any
        /// error. Both paths return true, so the result does not signal failure.
        /// </summary>
        public static async Task<bool> loadStoreData()
        {
            // All three cached values must be non-empty. A missing client ID or secret always
            // leads to a full fetch.
            if (defineVariable.restaurant.vXmlSetting != ""
              && defineVariable.restaurant.vStoreAppClientID != ""
            && defineVariable.restaurant.vStoreAppClientSecret != "")
            {

                if (globleisRequestGetStoreSetting == false)
                {

                    // The server compares the stored last-update time with its own to decide
                    // whether a refetch is needed.
                    if ((await globalVariable.posWcf.getIsRequireGetNewStoreSettingWs(velmeTia.defineVariable.restaurant.vLastUpdateTime)) == false)
                    {
                        posWcf.setCredentials(velmeTia.defineVariable.restaurant.vStoreAppClientID, velmeTia.defineVariable.restaurant.vStoreAppClientSecret);
                        return true;
                    }
                }
            }
            #region get
            try
            {
                await setCurrentStoreInfoSetting(await posWcf.getOnlineStoreInfo(currentStoreID));
            }
            catch (Exception)
            {
            }
            #endregion
            return true;
        }
        /// <summary>
        /// Overwrites these five fields whatever the server sent. For example, the per-item order
        /// limit is always reset to 1000.
        /// </summary>
        public static void setDefaultStoreSetting(ref storeInfo initstoreInfo)
        {
            initstoreInfo.vClientMobileSystemButtonIsShowText = true;
            initstoreInfo.vClientMobileIsShowPriceOnEmenu = true;
            initstoreInfo.vIsPrintOrderDishByAlphabet = true;
            initstoreInfo.vSelfOrderOrderQuantityLimitPerItem = 1000;
            initstoreInfo.vClientMobileMenuItemDonotUsebackGroundColor = true;
        }
        /// <summary>
        /// The order of steps matters here. Defaults and credentials are applied, and the reload
        /// flag is cleared, before the empty-setting check, so even a rejected store info updates
        /// them.
        /// </summary>
        public static async Task setCurrentStoreInfoSetting(storeInfo initStoreInfo)
        {
            // Defaults are applied to the current restaurant first, so they hold even when the
            // early return below keeps the old object.
            setDefaultStoreSetting(ref velmeTia.defineVariable.restaurant);
            posWcf.setCredentials(initStoreInfo.vStoreAppClientID, initStoreInfo.vStoreAppClientSecret);
            globleisRequestGetStoreSetting = false;
            // Empty XML settings mean the fetched info is unusable, so the existing restaurant
            // object is kept.
            if (initStoreInfo.vXmlSetting == "") { return; }
            // The fetched object replaces the shared one. Defaults are applied again because the
            // new object came from the server with its own values.
            velmeTia.defineVariable.restaurant = initStoreInfo;
            setDefaultStoreSetting(ref velmeTia.defineVariable.restaurant);
            // Each size overrides its application resource only when positive. Zero or a negative
            // value leaves whatever value the resource already had.
            if (velmeTia.defineVariable.restaurant.vAppSelectItemRequestHeight > 0)
            {
                Application.Current.Resources["mySelectItemRequestHeight"] = velmeTia.defineVariable.restaurant.vAppSelectItemRequestHeight;
            }
            if (velmeTia.defineVariable.restaurant.vAppCategoryItemRequestWidth > 0)
            {
                Application.Current.Resources["myCategoryItemRequestWidth"] = velmeTia.defineVariable.restaurant.vAppCategoryItemRequestWidth;
            }
            if (velmeTia.defineVariable.restaurant.vAppListDishItemRequestHeight > 0)
            {
                Application.Current.Resources["myListDishItemRequestHeight"] = velmeTia.defineVariable.restaurant.vAppListDishItemRequestHeight;
            }
            if (velmeTia.defineVariable.restaurant.vAppCategoryItemRequestHeight > 0)
            {
                Application.Current.Resources["myCategoryItemRequestHeight"] = velmeTia.defineVariable.restaurant.vAppCategoryItemRequestHeight;
            }
            if (velmeTia.defineVariable.restaurant.vAppCategoryItemImageRequestHeight > 0)
            {
                Application.Current.Resources["myCategoryItemImageRequestHeight"] = velmeTia.defineVariable.restaurant.vAppCategoryItemImageRequestHeight;
            }
            if (velmeTia.defineVariable.restaurant.vAppDishOptionItemRequestHeight > 0)
            {
                Application.Current.Resources["myDishOptionItemRequestHeight"] = velmeTia.defineVariable.restaurant.vAppDishOptionItemRequestHeight;
            }
            // The shop tab is visible exactly when the store has a shop store ID.
            if (velmeTia.defineVariable.restaurant.vShopStoreID != "")
            {
                Application.Current.Resources["myShopTabIsVisible"] = true;
            }
            else
            {
                Application.Current.Resources["myShopTabIsVisible"] = false;
            }
            typeStoreApp = velmeTia.defineVariable.restaurant.vTypeStoreApp;

            List<misc> tempMiscList = new List<misc>();
            if (tempMiscList.Count == 0)
            {
                // Fetches the misc entries of the printing-and-system-name type and hands them to
                // the menu loader.
                loadRstMenu.loadPrintingAndSystemName(await posWcf.getAllMisc((int)defineVariable.typeMisc.printingAndSystemName));
            }

        }

        /// <summary>
        /// Layout values 2 to 5 pick the matching item page. Any other value, including 0 and 1,
        /// uses the default page.
        /// </summary>
        public static async Task gotoPageChooseItem()
        {
            Page newPage;
            if (defineVariable.restaurant.vTypeListMenuLayout == 2)
            {
                newPage = new Views.PageChooseItem2();
            }
            else if (defineVariable.restaurant.vTypeListMenuLayout == 3)
            {
                newPage = new Views.PageChooseItem3();
            }
            else if (defineVariable.restaurant.vTypeListMenuLayout == 4)
            {
                newPage = new Views.PageChooseItem4();
            }
            else if (defineVariable.restaurant.vTypeListMenuLayout == 5)
            {
                newPage = new Views.PageChooseItem5();
            }
            else
            {
                newPage = new Views.PageChooseItem();
            }
            newPage.BindingContext = true;
            await Application.Current.MainPage.Navigation.PushAsync(newPage);
        }

        public static int currentShopType = 0;
        /// <summary>
        /// A plain numeric comparison where equal values are allowed; for example, 12.3 passes a
        /// requirement of 12.25.
        /// </summary>
        public static bool isAllowAppVersion(double initVersion, double initAppVersionRequire)
        {
            bool isAllow = false;
            if (initVersion >= initAppVersionRequire)
            {
                isAllow = true;
            }
            return isAllow;
        }

        #region warning for order expire
        public static double globleNHourOrderExpire = 3;

        /// <summary>
        /// The four known order types are enabled unless the store's matching "do not use" flag is
        /// set. "Bar", any other string, and a different casing such as "delivery" all return
        /// false.
        /// </summary>
        public static bool isStoreHasOrderType(storeInfo initStoreInfo, string initOrderType)
        {
            bool returnValue = false;
            if (initOrderType == "Delivery")
            {
                if (initStoreInfo.vDoNotUseDeliveryForWebOrder == false)
                {
                    returnValue = true;
                }
            }
            else if (initOrderType == "PickUp")
            {
                if (initStoreInfo.vDoNotUsePickupForWebOrder == false)
                {
                    returnValue = true;
                }
            }
            else if (initOrderType == "Stay")
            {
                if (initStoreInfo.vDoNotUseStayForWebOrder == false)
                {
                    returnValue = true;
                }
            }
            else if (initOrderType == "DineIn")
            {
                if (initStoreInfo.vDoNotUseDineInForWebOrder == false)
                {
                    returnValue = true;
                }
            }
            else if (initOrderType == "Bar")
            {

            }
            return returnValue;
        }
        #endregion
    }
}

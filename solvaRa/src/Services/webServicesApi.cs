/*
 * Wraps one HttpClient to call a store web service. Each request method rebuilds the authorization
 * and Accept headers through setCurrentSetting, formats a route under /api/store/ with its
 * arguments as path segments, sends a GET or a POST with a JSON body, and reads the JSON reply
 * with Newtonsoft. baseUrl, set by the constructor or setBaseAddress, and the pair from
 * setCredentials are instance state shared by all calls, so both must be in place before the first
 * request. Each result starts as a fallback value (an empty list, a new object, false, or a
 * sentinel number), and that value is returned unchanged when the status is not a success or an
 * exception is caught.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Net.Http;
using System.Net.Http.Headers;
using System.Threading.Tasks;
using static velmeTia.defineVariable;
using static solvaRa.globalVariable;
using velmeTia;
using Newtonsoft.Json;
using System.Runtime.Serialization.Json;
using System.Net;
using System.Dynamic;

namespace solvaRa.Services
{
    /// <summary>
    /// One instance holds a single HttpClient reused for every request, so the default headers
    /// written by setCurrentSetting are shared state. Calls running at once on the same instance
    /// all overwrite the same Authorization header just before they send.
    /// </summary>
    public class webServicesApi
    {
        /// <summary>
        /// Root address joined to each route by plain string concatenation. Every route starts with
        /// '/', so a value ending in '/' gives a doubled slash in every request URI.
        /// </summary>
        private string baseUrl = "";
        /// <summary>
        /// Created with the instance and used for every call. The methods pass absolute URIs, so
        /// BaseAddress is not what resolves their routes.
        /// </summary>
        private HttpClient client = new HttpClient();
        /// <summary>
        /// Stays empty until setCredentials accepts a pair. setCurrentSetting joins it with the
        /// secret into the token text.
        /// </summary>
        private string clientID = "";
        private string clientSecret = "";

        /// <summary>
        /// new Uri needs an absolute address. An empty or relative string throws
        /// UriFormatException, and the instance is then not created.
        /// </summary>
        public webServicesApi(string initBaseUri)
        {
            baseUrl = initBaseUri;
            client.BaseAddress = new Uri(baseUrl);
        }

        /// <summary>
        /// Both values are replaced together or not at all. If either one is an empty string the
        /// previous pair is kept, so a call with ("abc", "") changes nothing. A null passes the
        /// check, because only "" is rejected, and it later concatenates as an empty string.
        /// </summary>
        public void setCredentials(string initClientID, string initClientSecret)
        {
            if ((initClientID != "") &&
                    (initClientSecret != ""))
            {
                clientID = initClientID;
                clientSecret = initClientSecret;
            }
        }

        /// <summary>
        /// Redirects later requests, since every method builds its URI from baseUrl. HttpClient
        /// refuses a new BaseAddress once it has started a request, so a call made after the first
        /// request throws InvalidOperationException.
        /// </summary>
        public void setBaseAddress(string initBaseUri)
        {
            baseUrl = initBaseUri;
            // baseUrl is already assigned when this setter runs. If the setter throws, later
            // requests still go to the new address, because they read baseUrl and not BaseAddress.
            client.BaseAddress = new Uri(baseUrl);
        }

        /// <summary>
        /// Must run right before each request because the token embeds the current time. Every
        /// method here that sends a request calls it first.
        /// </summary>
        public void setCurrentSetting()
        {
            // Clearing first keeps repeated calls from stacking duplicate application/json entries
            // in the shared Accept list.
            client.DefaultRequestHeaders.Accept.Clear();
            client.DefaultRequestHeaders.Accept.Add(new MediaTypeWithQualityHeaderValue("application/json"));
            // Local clock time. The "u" pattern used below prints it as year-month-day
            // hour:minute:second followed by Z, without any time-zone conversion.
            DateTime tempDateTime = DateTime.Now;
            // The text passed to Encrypt is clientID, colon, clientSecret, colon, then the encoded
            // timestamp. With no credentials set it therefore starts with "::".
            var tempStr = defineVariable.mySecurity.Encrypt(clientID + ":" + clientSecret + ":" + posCommonApi.getWebApiParamEncodeString(tempDateTime.ToString("u")));

            // The encrypted text is taken as ASCII bytes before Base64. Any non-ASCII character in
            // it becomes '?' at this step.
            var tempStr2 = Convert.ToBase64String(System.Text.Encoding.ASCII.GetBytes(tempStr));
            // Uses the Basic scheme, but the value is the Base64 of the encrypted text rather than
            // a plain user:password pair.
            client.DefaultRequestHeaders.Authorization = new System.Net.Http.Headers.AuthenticationHeaderValue("Basic", tempStr2);
        }

        /// <summary>
        /// The enum is sent as its number and each bool as True or False. A type whose value is 2,
        /// with initIsWebOrder false, gives a route starting /api/store/getAllFoodTypeWs/2/False/
        /// followed by the encoded store ID and sort clause.
        /// </summary>
        public async Task<List<menuFoodType>> getAllFoodType(defineVariable.foodType initType, bool initIsWebOrder = false, string initStoreID = "", string initSortClause = "")
        {
            // Kept as the result when the request fails, so callers get an empty list rather than
            // null in those cases. A reply body of JSON null would still deserialize to null.
            List<menuFoodType> tempListMenuFoodType = new List<menuFoodType>();

            try
            {
                setCurrentSetting();

                string tempUrl = String.Format("/api/store/getAllFoodTypeWs/{0}/{1}/{2}/{3}", ((int)initType), initIsWebOrder, posCommonApi.getWebApiParamEncodeString(initStoreID), posCommonApi.getWebApiParamEncodeString(initSortClause));
                // The URI is absolute, built from baseUrl, so the request goes there regardless of
                // client.BaseAddress.
                var tempResponseMessage = await client.GetAsync(new Uri(baseUrl + tempUrl));

                // Any non-2xx status is dropped silently here. No error is displayed, and the
                // empty list comes back.
                if (tempResponseMessage.IsSuccessStatusCode)
                    tempListMenuFoodType = JsonConvert.DeserializeObject<List<menuFoodType>>(await tempResponseMessage.Content.ReadAsStringAsync());

            }
            catch (Exception exp)
            {
                // The exception is handed to displayError tagged as errorType.wcf and is not
                // rethrown, so awaiting callers never see it and only get the fallback list.
                displayError(exp, errorType.wcf);
            }
            return tempListMenuFoodType;
        }

        /// <summary>
        /// The two flags follow the encoded food type ID as True/False segments.
        /// getMenuDishItemByFoodTypeForWeb calls it with isGetAlLDish false and initIsWebOrder
        /// true, giving the ID segment, then False, then True.
        /// </summary>
        public async Task<List<menuDish>> getListMenuDishByFoodType(string initFoodTypeID, bool isGetAlLDish = false, bool initIsWebOrder = false)
        {
            List<menuDish> tempListMenuDish = new List<menuDish>();

            try
            {
                setCurrentSetting();

                string tempUrl = String.Format("/api/store/getListMenuDishByFoodTypeWs/{0}/{1}/{2}", posCommonApi.getWebApiParamEncodeString(initFoodTypeID), isGetAlLDish, initIsWebOrder);
                var tempResponseMessage = await client.GetAsync(new Uri(baseUrl + tempUrl));

                // As in getAllFoodType, a non-success status is not displayed. The caller cannot
                // tell an empty menu from a failed call.
                if (tempResponseMessage.IsSuccessStatusCode)
                    tempListMenuDish = JsonConvert.DeserializeObject<List<menuDish>>(await tempResponseMessage.Content.ReadAsStringAsync());
            }
            catch (Exception exp)
            {
                displayError(exp, errorType.wcf);
            }
            return tempListMenuDish;
        }
        /// <summary>
        /// Shared by getRequestItemByFoodTypeForWeb and getAccessoryItemByFoodTypeForWeb. Both pass
        /// true for web order and for position sorting, so their routes end /True/True.
        /// </summary>
        public async Task<List<menuSubDish>> getListSubDishItemByFoodType(string initFoodTypeID, bool initIsWebOrder = false, bool initSortByPosition = false)
        {
            List<menuSubDish> tempListMenuSubDish = new List<menuSubDish>();

            try
            {
                setCurrentSetting();

                // initSortByPosition is the last segment. Changing the order of the format
                // arguments would silently swap the web-order and sort flags on the server.
                string tempUrl = String.Format("/api/store/getListSubDishItemByFoodTypeWs/{0}/{1}/{2}", posCommonApi.getWebApiParamEncodeString(initFoodTypeID), initIsWebOrder, initSortByPosition);
                var tempResponseMessage = await client.GetAsync(new Uri(baseUrl + tempUrl));

                if (tempResponseMessage.IsSuccessStatusCode)
                    tempListMenuSubDish = JsonConvert.DeserializeObject<List<menuSubDish>>(await tempResponseMessage.Content.ReadAsStringAsync());
            }
            catch (Exception exp)
            {
                displayError(exp, errorType.wcf);
            }
            return tempListMenuSubDish;
        }


        /// <summary>
        /// Boxes each sub-dish as object so the list fits callers that take List&lt;object&gt;. The
        /// order of the server reply is kept.
        /// </summary>
        public async Task<List<object>> getRequestItemByFoodTypeForWeb(string initFoodTypeID)
        {
            List<object> tempList = new List<object>();
            var tempListMenuSubDish = await getListSubDishItemByFoodType(initFoodTypeID, true, true);
            // The query is a plain projection. After a failed fetch the source list is empty, and
            // so is the boxed result.
            tempList = (from n in tempListMenuSubDish
                        select n).Cast<object>().ToList();
            return tempList;
        }

        /// <summary>
        /// Sends the same request as getRequestItemByFoodTypeForWeb, with the linked food type ID
        /// in the route.
        /// </summary>
        public async Task<List<object>> getAccessoryItemByFoodTypeForWeb(string initLinkFoodTypeID)
        {
            List<object> tempList = new List<object>();
            var tempListMenuSubDish = await getListSubDishItemByFoodType(initLinkFoodTypeID, true, true);
            tempList = (from n in tempListMenuSubDish
                        select n).Cast<object>().ToList();
            return tempList;
        }

        /// <summary>
        /// Fetches through getListMenuDishByFoodType with isGetAlLDish false and web order true,
        /// then boxes each dish as object in reply order.
        /// </summary>
        public async Task<List<object>> getMenuDishItemByFoodTypeForWeb(string initFoodTypeID, bool initIsByPosition = true)
        {
            List<object> tempList = new List<object>();
            var tempListMenuDish = await getListMenuDishByFoodType(initFoodTypeID, false, true);
            tempList = (from n in tempListMenuDish
                        select n).Cast<object>().ToList();
            return tempList;
        }

        /// <summary>
        /// An empty initStoreID is still passed through the encoder and sent as the single segment.
        /// </summary>
        public async Task<storeInfo> getOnlineStoreInfo(string initStoreID = "")
        {
            storeInfo tempStoreInfo = new storeInfo();

            try
            {
                setCurrentSetting();

                string tempUrl = String.Format("/api/store/getOnlineStoreInfoWs/{0}", posCommonApi.getWebApiParamEncodeString(initStoreID));
                var tempResponseMessage = await client.GetAsync(new Uri(baseUrl + tempUrl));

                // On a non-success status vID is forced to empty, so callers can test vID to
                // detect that case. An exception leaves the fresh storeInfo as its constructor
                // built it.
                if (tempResponseMessage.IsSuccessStatusCode)
                    tempStoreInfo = JsonConvert.DeserializeObject<storeInfo>(await tempResponseMessage.Content.ReadAsStringAsync());
                else
                    tempStoreInfo.vID = "";
            }
            catch (Exception exp)
            {
                displayError(exp, errorType.wcf);
            }
            return tempStoreInfo;
        }

        /// <summary>
        /// Defaults to true and swallows every exception without display. Any failure to reach or
        /// read the service makes the caller treat its store settings as stale and fetch them
        /// again.
        /// </summary>
        public async Task<bool> getIsRequireGetNewStoreSettingWs(DateTime initLastUpdateTime)
        {
            bool tempIsRequireNewStoreSetting = true;
            try
            {
                setCurrentSetting();

                // DateTime.ToString() follows the current culture, so the text sent depends on the
                // device's regional format settings.
                string tempUrl = String.Format("/api/store/getIsRequireGetNewStoreSettingWs/{0}", posCommonApi.getWebApiParamEncodeString(initLastUpdateTime.ToString()));
                var tempResponseMessage = await client.GetAsync(new Uri(baseUrl + tempUrl));

                // The reply must be a bare JSON true or false. A non-success status keeps the
                // default true.
                if (tempResponseMessage.IsSuccessStatusCode)
                    tempIsRequireNewStoreSetting = JsonConvert.DeserializeObject<bool>(await tempResponseMessage.Content.ReadAsStringAsync());
            }
            catch (Exception)
            {
            }
            return tempIsRequireNewStoreSetting;
        }

        /// <summary>
        /// initID is the only route segment. Failures yield an empty list and are displayed only
        /// when an exception occurs.
        /// </summary>
        public async Task<List<deliveryAddress>> getListDeliveryAddress(string initID)
        {
            List<deliveryAddress> tempList = new List<deliveryAddress>();

            try
            {
                setCurrentSetting();

                string tempUrl = String.Format("/api/store/getListDeliveryAddressWs/{0}", posCommonApi.getWebApiParamEncodeString(initID));
                var tempResponseMessage = await client.GetAsync(new Uri(baseUrl + tempUrl));

                if (tempResponseMessage.IsSuccessStatusCode)
                    tempList = JsonConvert.DeserializeObject<List<deliveryAddress>>(await tempResponseMessage.Content.ReadAsStringAsync());

            }
            catch (Exception exp)
            {
                displayError(exp, errorType.wcf);
            }
            return tempList;
        }

        /// <summary>
        /// A failed request returns a new deliveryAddress rather than null, so callers must inspect
        /// its fields to detect failure.
        /// </summary>
        public async Task<deliveryAddress> getDeliveryAddress(string initID = "")
        {
            var tempItem = new deliveryAddress();

            try
            {
                setCurrentSetting();

                string tempUrl = String.Format("/api/store/getDeliveryAddressWs/{0}", posCommonApi.getWebApiParamEncodeString(initID));
                var tempResponseMessage = await client.GetAsync(new Uri(baseUrl + tempUrl));

                if (tempResponseMessage.IsSuccessStatusCode)
                    tempItem = JsonConvert.DeserializeObject<deliveryAddress>(await tempResponseMessage.Content.ReadAsStringAsync());

            }
            catch (Exception exp)
            {
                displayError(exp, errorType.wcf);
            }
            return tempItem;
        }

        /// <summary>
        /// Same shape as getDeliveryAddress, with the customer ID in the route. A non-success
        /// status is not displayed.
        /// </summary>
        public async Task<deliveryAddress> getDefaultDeliveryAddress(string initCustomerID = "")
        {
            var tempItem = new deliveryAddress();

            try
            {
                setCurrentSetting();

                string tempUrl = String.Format("/api/store/getDefaultDeliveryAddressWs/{0}", posCommonApi.getWebApiParamEncodeString(initCustomerID));
                var tempResponseMessage = await client.GetAsync(new Uri(baseUrl + tempUrl));

                if (tempResponseMessage.IsSuccessStatusCode)
                    tempItem = JsonConvert.DeserializeObject<deliveryAddress>(await tempResponseMessage.Content.ReadAsStringAsync());

            }
            catch (Exception exp)
            {
                displayError(exp, errorType.wcf);
            }
            return tempItem;
        }

        /// <summary>
        /// Sends the whole address as a UTF-8 JSON body. The reply must be a JSON boolean, and
        /// false comes back on any failure, so false does not separate a refused save from a
        /// network error.
        /// </summary>
        public async Task<bool> saveDeliveryAddressWs(deliveryAddress initDeliveryAddress)
        {
            var tempItem = false;
            try
            {
                setCurrentSetting();

                string tempUrl = String.Format("/api/store/saveDeliveryAddressWs");
                // Serialized with Newtonsoft defaults, so the server receives every public
                // property of the address, including ones the caller never set.
                var tempContent = new StringContent(JsonConvert.SerializeObject(initDeliveryAddress), System.Text.Encoding.UTF8, "application/json");
                var tempResponseMessage = await client.PostAsync(new Uri(baseUrl + tempUrl), tempContent);

                // A 2xx reply whose body is not a JSON boolean throws inside the try, and is
                // displayed as an exception rather than returned.
                if (tempResponseMessage.IsSuccessStatusCode)
                    tempItem = JsonConvert.DeserializeObject<bool>(await tempResponseMessage.Content.ReadAsStringAsync());

            }
            catch (Exception exp)
            {
                displayError(exp, errorType.wcf);
            }
            return tempItem;
        }

        /// <summary>
        /// Posts the full address rather than only its ID. Keep the route text as written,
        /// including its uppercase WS suffix, since it must match the server route.
        /// </summary>
        public async Task<bool> setDeliveryAddressDefaultAddress(deliveryAddress initDeliveryAddress)
        {
            var tempItem = false;
            try
            {
                setCurrentSetting();

                string tempUrl = String.Format("/api/store/setDeliveryAddressDefaultAddressWS");
                var tempContent = new StringContent(JsonConvert.SerializeObject(initDeliveryAddress), System.Text.Encoding.UTF8, "application/json");
                var tempResponseMessage = await client.PostAsync(new Uri(baseUrl + tempUrl), tempContent);

                if (tempResponseMessage.IsSuccessStatusCode)
                    tempItem = JsonConvert.DeserializeObject<bool>(await tempResponseMessage.Content.ReadAsStringAsync());

            }
            catch (Exception exp)
            {
                displayError(exp, errorType.wcf);
            }
            return tempItem;
        }

        /// <summary>
        /// Posts the message as JSON and returns the server's boolean, or false when the status is
        /// not a success or an exception occurs.
        /// </summary>
        public async Task<bool> saveClientMessageWs(clientMessage initClientMessage)
        {
            var tempItem = false;
            try
            {
                setCurrentSetting();

                string tempUrl = String.Format("/api/store/saveClientMessageWs");
                var tempContent = new StringContent(JsonConvert.SerializeObject(initClientMessage), System.Text.Encoding.UTF8, "application/json");
                var tempResponseMessage = await client.PostAsync(new Uri(baseUrl + tempUrl), tempContent);

                if (tempResponseMessage.IsSuccessStatusCode)
                    tempItem = JsonConvert.DeserializeObject<bool>(await tempResponseMessage.Content.ReadAsStringAsync());

            }
            catch (Exception exp)
            {
                displayError(exp, errorType.wcf);
            }
            return tempItem;
        }

        /// <summary>
        /// Both the user ID and the password go through mySecurity.Encrypt and then the parameter
        /// encoder before they become route segments, so neither appears as typed in the URI.
        /// </summary>
        public async Task<webLoginUser> getWebLoginUser(string initUserID, string initPassword)
        {
            var tempItem = new webLoginUser();

            try
            {
                setCurrentSetting();

                string tempUrl = String.Format("/api/store/getWebLoginUserWs/{0}/{1}", posCommonApi.getWebApiParamEncodeString(defineVariable.mySecurity.Encrypt(initUserID)), posCommonApi.getWebApiParamEncodeString(defineVariable.mySecurity.Encrypt(initPassword)));
                var tempResponseMessage = await client.GetAsync(new Uri(baseUrl + tempUrl));

                // Unlike most GETs here, a non-success status is reported. A new empty Exception
                // is passed with the response's ReasonPhrase and the response itself, so
                // displayError can show the server's reason.
                if (tempResponseMessage.IsSuccessStatusCode)
                    tempItem = JsonConvert.DeserializeObject<webLoginUser>(await tempResponseMessage.Content.ReadAsStringAsync());
                else
                    displayError(new Exception(), errorType.wcf, true, tempResponseMessage.ReasonPhrase, false, tempResponseMessage);

            }
            catch (Exception exp)
            {
                displayError(exp, errorType.wcf);
            }
            return tempItem;
        }

        /// <summary>
        /// Returns the server's copy of the new account. On failure the caller gets a blank
        /// webLoginUser, and a non-success status is also shown with its reason phrase and
        /// response.
        /// </summary>
        public async Task<webLoginUser> registerNewAccountWs(webLoginUser initWebLoginUser)
        {
            var tempItem = new webLoginUser();

            try
            {
                setCurrentSetting();

                string tempUrl = String.Format("/api/store/registerNewAccountWs");
                var tempContent = new StringContent(JsonConvert.SerializeObject(initWebLoginUser), System.Text.Encoding.UTF8, "application/json");
                var tempResponseMessage = await client.PostAsync(new Uri(baseUrl + tempUrl), tempContent);

                if (tempResponseMessage.IsSuccessStatusCode)
                    tempItem = JsonConvert.DeserializeObject<webLoginUser>(await tempResponseMessage.Content.ReadAsStringAsync());
                else
                    displayError(new Exception(), errorType.wcf, true, tempResponseMessage.ReasonPhrase, false, tempResponseMessage);

            }
            catch (Exception exp)
            {
                displayError(exp, errorType.wcf);
            }
            return tempItem;
        }

        /// <summary>
        /// The route text must match the server route exactly, so keep it as written when renaming
        /// the method. Unlike registerNewAccountWs, non-success statuses here return a blank user
        /// without any display.
        /// </summary>
        public async Task<webLoginUser> updateWebUserPasswordtWs(webLoginUser initWebLoginUser)
        {
            var tempItem = new webLoginUser();

            try
            {
                setCurrentSetting();

                string tempUrl = String.Format("/api/store/updateWebUserPasswordtWs");
                var tempContent = new StringContent(JsonConvert.SerializeObject(initWebLoginUser), System.Text.Encoding.UTF8, "application/json");
                var tempResponseMessage = await client.PostAsync(new Uri(baseUrl + tempUrl), tempContent);

                if (tempResponseMessage.IsSuccessStatusCode)
                    tempItem = JsonConvert.DeserializeObject<webLoginUser>(await tempResponseMessage.Content.ReadAsStringAsync());

            }
            catch (Exception exp)
            {
                displayError(exp, errorType.wcf);
            }
            return tempItem;
        }

        /// <summary>
        /// The caller gets either the deserialized reply or, on failure, a new webLoginUser, and
        /// has to tell the two apart from its fields.
        /// </summary>
        public async Task<webLoginUser> updateWebUserProfileWs(webLoginUser initWebLoginUser)
        {
            var tempItem = new webLoginUser();

            try
            {
                setCurrentSetting();

                string tempUrl = String.Format("/api/store/updateWebUserProfileWs");
                var tempContent = new StringContent(JsonConvert.SerializeObject(initWebLoginUser), System.Text.Encoding.UTF8, "application/json");
                var tempResponseMessage = await client.PostAsync(new Uri(baseUrl + tempUrl), tempContent);

                if (tempResponseMessage.IsSuccessStatusCode)
                    tempItem = JsonConvert.DeserializeObject<webLoginUser>(await tempResponseMessage.Content.ReadAsStringAsync());

            }
            catch (Exception exp)
            {
                displayError(exp, errorType.wcf);
            }
            return tempItem;
        }

        /// <summary>
        /// Route takes one encoded ID. Failures produce an empty list, so an account with no saved
        /// methods looks the same as an unreachable server.
        /// </summary>
        public async Task<List<paymentMethod>> getListPaymentMethod(string initID)
        {
            List<paymentMethod> tempList = new List<paymentMethod>();

            try
            {
                setCurrentSetting();

                string tempUrl = String.Format("/api/store/getListPaymentMethodWs/{0}", posCommonApi.getWebApiParamEncodeString(initID));
                var tempResponseMessage = await client.GetAsync(new Uri(baseUrl + tempUrl));

                if (tempResponseMessage.IsSuccessStatusCode)
                    tempList = JsonConvert.DeserializeObject<List<paymentMethod>>(await tempResponseMessage.Content.ReadAsStringAsync());

            }
            catch (Exception exp)
            {
                displayError(exp, errorType.wcf);
            }
            return tempList;
        }

        /// <summary>
        /// Posts the whole payment method as JSON. Keep the uppercase WS route suffix as written,
        /// and read false as either refusal or failure.
        /// </summary>
        public async Task<bool> setPaymentMethodDefaultPayment(paymentMethod initPaymentMethod)
        {
            var tempItem = false;
            try
            {
                setCurrentSetting();

                string tempUrl = String.Format("/api/store/setPaymentMethodDefaultPaymentWS");
                var tempContent = new StringContent(JsonConvert.SerializeObject(initPaymentMethod), System.Text.Encoding.UTF8, "application/json");
                var tempResponseMessage = await client.PostAsync(new Uri(baseUrl + tempUrl), tempContent);

                if (tempResponseMessage.IsSuccessStatusCode)
                    tempItem = JsonConvert.DeserializeObject<bool>(await tempResponseMessage.Content.ReadAsStringAsync());

            }
            catch (Exception exp)
            {
                displayError(exp, errorType.wcf);
            }
            return tempItem;
        }

        /// <summary>
        /// Returns the server's boolean. A non-success status or an exception both give false, and
        /// only the exception is displayed.
        /// </summary>
        public async Task<bool> savePaymentMethodWs(paymentMethod initPaymentMethod)
        {
            var tempItem = false;
            try
            {
                setCurrentSetting();

                string tempUrl = String.Format("/api/store/savePaymentMethodWs");
                var tempContent = new StringContent(JsonConvert.SerializeObject(initPaymentMethod), System.Text.Encoding.UTF8, "application/json");
                var tempResponseMessage = await client.PostAsync(new Uri(baseUrl + tempUrl), tempContent);

                if (tempResponseMessage.IsSuccessStatusCode)
                    tempItem = JsonConvert.DeserializeObject<bool>(await tempResponseMessage.Content.ReadAsStringAsync());

            }
            catch (Exception exp)
            {
                displayError(exp, errorType.wcf);
            }
            return tempItem;
        }

        /// <summary>
        /// Same body and reply handling as savePaymentMethodWs. Only the route differs, so any
        /// difference in how the method is stored lies on the server side.
        /// </summary>
        public async Task<bool> savePaymentMethodAsTokenWs(paymentMethod initPaymentMethod)
        {
            var tempItem = false;
            try
            {
                setCurrentSetting();

                string tempUrl = String.Format("/api/store/savePaymentMethodAsTokenWs");
                var tempContent = new StringContent(JsonConvert.SerializeObject(initPaymentMethod), System.Text.Encoding.UTF8, "application/json");
                var tempResponseMessage = await client.PostAsync(new Uri(baseUrl + tempUrl), tempContent);

                if (tempResponseMessage.IsSuccessStatusCode)
                    tempItem = JsonConvert.DeserializeObject<bool>(await tempResponseMessage.Content.ReadAsStringAsync());

            }
            catch (Exception exp)
            {
                displayError(exp, errorType.wcf);
            }
            return tempItem;
        }

        /// <summary>
        /// A POST whose data travels entirely in the route. An empty initCustomerID is still sent
        /// through the encoder as the second segment.
        /// </summary>
        public async Task<bool> deletePaymentMethod(string initID, string initCustomerID = "")
        {
            var tempItem = false;
            try
            {
                setCurrentSetting();

                string tempUrl = String.Format("/api/store/deletePaymentMethodWs/{0}/{1}"
                    , posCommonApi.getWebApiParamEncodeString(initID)
                    , posCommonApi.getWebApiParamEncodeString(initCustomerID));

                // The body is zero-length text, not the JSON empty-string value that
                // requestDeleteAccountOneTimeCode and deleteAccount send.
                var tempContent = new StringContent("", System.Text.Encoding.UTF8, "application/json");
                var tempResponseMessage = await client.PostAsync(new Uri(baseUrl + tempUrl), tempContent);

                if (tempResponseMessage.IsSuccessStatusCode)
                    tempItem = JsonConvert.DeserializeObject<bool>(await tempResponseMessage.Content.ReadAsStringAsync());

            }
            catch (Exception exp)
            {
                displayError(exp, errorType.wcf);
            }
            return tempItem;
        }

        /// <summary>
        /// Fallback is a new paymentMethod, so a customer without a default and a failed call both
        /// return an unfilled object.
        /// </summary>
        public async Task<paymentMethod> getDefaultPaymentMethod(string initCustomerID = "")
        {
            var tempItem = new paymentMethod();

            try
            {
                setCurrentSetting();

                string tempUrl = String.Format("/api/store/getDefaultPaymentMethodWs/{0}", posCommonApi.getWebApiParamEncodeString(initCustomerID));
                var tempResponseMessage = await client.GetAsync(new Uri(baseUrl + tempUrl));

                if (tempResponseMessage.IsSuccessStatusCode)
                    tempItem = JsonConvert.DeserializeObject<paymentMethod>(await tempResponseMessage.Content.ReadAsStringAsync());

            }
            catch (Exception exp)
            {
                displayError(exp, errorType.wcf);
            }
            return tempItem;
        }

        /// <summary>
        /// Sends only the encoded login ID in the route, with an empty body. true means the server
        /// replied success with a JSON true.
        /// </summary>
        public async Task<bool> restEmailPassword(string initLoginID)
        {
            var tempItem = false;
            try
            {
                setCurrentSetting();

                string tempUrl = String.Format("/api/store/restEmailPasswordWs/{0}", posCommonApi.getWebApiParamEncodeString(initLoginID));
                var tempContent = new StringContent("", System.Text.Encoding.UTF8, "application/json");
                var tempResponseMessage = await client.PostAsync(new Uri(baseUrl + tempUrl), tempContent);

                if (tempResponseMessage.IsSuccessStatusCode)
                    tempItem = JsonConvert.DeserializeObject<bool>(await tempResponseMessage.Content.ReadAsStringAsync());

            }
            catch (Exception exp)
            {
                displayError(exp, errorType.wcf);
            }
            return tempItem;
        }

        /// <summary>
        /// Unlike most methods, failures are also written into the returned order's vErrorMsg, so
        /// callers should read it rather than rely on displayError alone.
        /// </summary>
        public async Task<order> payWebOrder(string initLoginID, int initTypeTransation, order initOrder)
        {
            var tempItem = new order();

            try
            {
                setCurrentSetting();

                // initTypeTransation is an int and goes into the route unencoded. A value of 1
                // gives /api/store/payWebOrderWs/, the encoded login, then /1.
                string tempUrl = String.Format("/api/store/payWebOrderWs/{0}/{1}", posCommonApi.getWebApiParamEncodeString(initLoginID), initTypeTransation);
                var tempContent = new StringContent(JsonConvert.SerializeObject(initOrder), System.Text.Encoding.UTF8, "application/json");
                var tempResponseMessage = await client.PostAsync(new Uri(baseUrl + tempUrl), tempContent);

                if (tempResponseMessage.IsSuccessStatusCode)
                {
                    tempItem = JsonConvert.DeserializeObject<order>(await tempResponseMessage.Content.ReadAsStringAsync());
                }
                else
                {
                    // For a 500 reply this holds "InternalServerError", a newline, and the
                    // server's reason phrase, such as "Internal Server Error". No display happens
                    // on this branch.
                    tempItem.vErrorMsg = tempResponseMessage.StatusCode.ToString() + Environment.NewLine + tempResponseMessage.ReasonPhrase;
                }

            }
            catch (Exception exp)
            {
                // The exception text is stored and also displayed, so the caller receives a
                // non-empty error on network or parse failures as well as on bad statuses.
                tempItem.vErrorMsg = exp.Message;
                displayError(exp, errorType.wcf);
            }
            return tempItem;
        }

        /// <summary>
        /// initAction is sent as a plain number in the route. Error handling matches payWebOrder:
        /// vErrorMsg gets the status name and reason phrase, or the exception message.
        /// </summary>
        public async Task<order> saveWebOrder(int initAction, order initOrder)
        {
            var tempItem = new order();

            try
            {
                setCurrentSetting();

                string tempUrl = String.Format("/api/store/saveWebOrderWs/{0}", initAction);
                var tempContent = new StringContent(JsonConvert.SerializeObject(initOrder), System.Text.Encoding.UTF8, "application/json");
                var tempResponseMessage = await client.PostAsync(new Uri(baseUrl + tempUrl), tempContent);

                if (tempResponseMessage.IsSuccessStatusCode)
                {
                    tempItem = JsonConvert.DeserializeObject<order>(await tempResponseMessage.Content.ReadAsStringAsync());
                }
                else
                {
                    // Status name and reason are joined with Environment.NewLine, so the separator
                    // follows the platform running the app.
                    tempItem.vErrorMsg = tempResponseMessage.StatusCode.ToString() + Environment.NewLine + tempResponseMessage.ReasonPhrase;
                }

            }
            catch (Exception exp)
            {
                tempItem.vErrorMsg = exp.Message;
                displayError(exp, errorType.wcf);
            }
            return tempItem;
        }

        /// <summary>
        /// The login ID is the only segment. The reply is read as a JSON array of full order
        /// objects, and an empty list comes back on failure.
        /// </summary>
        public async Task<List<order>> getOrderHistory(string initLoginID)
        {
            List<order> tempList = new List<order>();

            try
            {
                setCurrentSetting();

                string tempUrl = String.Format("/api/store/getOrderHistoryWs/{0}", posCommonApi.getWebApiParamEncodeString(initLoginID));
                var tempResponseMessage = await client.GetAsync(new Uri(baseUrl + tempUrl));

                if (tempResponseMessage.IsSuccessStatusCode)
                    tempList = JsonConvert.DeserializeObject<List<order>>(await tempResponseMessage.Content.ReadAsStringAsync());

            }
            catch (Exception exp)
            {
                displayError(exp, errorType.wcf);
            }
            return tempList;
        }

        /// <summary>
        /// The bool is sent as True or False ahead of the encoded search text. With the defaults,
        /// the first segment is True.
        /// </summary>
        public async Task<List<multiStoreInfo>> getAllMultiStoreInfo(bool initIsUseStoreForInventory = true, string initSearchText = "")
        {
            List<multiStoreInfo> tempList = new List<multiStoreInfo>();

            try
            {
                setCurrentSetting();

                string tempUrl = String.Format("/api/store/getAllMultiStoreInfoWs/{0}/{1}", initIsUseStoreForInventory, posCommonApi.getWebApiParamEncodeString(initSearchText));
                var tempResponseMessage = await client.GetAsync(new Uri(baseUrl + tempUrl));

                if (tempResponseMessage.IsSuccessStatusCode)
                    tempList = JsonConvert.DeserializeObject<List<multiStoreInfo>>(await tempResponseMessage.Content.ReadAsStringAsync());

            }
            catch (Exception exp)
            {
                displayError(exp, errorType.wcf);
            }
            return tempList;
        }


        /// <summary>
        /// Returns a new multiStoreInfo when the call fails, and displays only when an exception
        /// occurs.
        /// </summary>
        public async Task<multiStoreInfo> getMultiStoreInfo(string initID)
        {
            multiStoreInfo tempItem = new multiStoreInfo();

            try
            {
                setCurrentSetting();

                string tempUrl = String.Format("/api/store/getMultiStoreInfoWs/{0}", posCommonApi.getWebApiParamEncodeString(initID));
                var tempResponseMessage = await client.GetAsync(new Uri(baseUrl + tempUrl));

                if (tempResponseMessage.IsSuccessStatusCode)
                    tempItem = JsonConvert.DeserializeObject<multiStoreInfo>(await tempResponseMessage.Content.ReadAsStringAsync());

            }
            catch (Exception exp)
            {
                displayError(exp, errorType.wcf);
            }
            return tempItem;
        }

        /// <summary>
        /// The scanned QR data is encoded into the route, not the body. The reply is read as a JSON
        /// string, so the server must send a quoted string. Non-success statuses are displayed with
        /// their reason phrase, without the response object.
        /// </summary>
        public async Task<string> addRewardPointByScanQRCode(string initRewardID, string initQRCodeData)
        {
            var tempItem = "";
            try
            {
                setCurrentSetting();

                var tempUrl = String.Format("/api/store/addRewardPointByScanQRCodeWs/{0}/{1}"
                    , posCommonApi.getWebApiParamEncodeString(initRewardID)
                    , posCommonApi.getWebApiParamEncodeString(initQRCodeData));

                var tempContent = new StringContent("", System.Text.Encoding.UTF8, "application/json");
                var tempResponseMessage = await client.PostAsync(new Uri(baseUrl + tempUrl), tempContent);

                // On a non-success status the empty string set at the start is returned after the
                // display.
                if (tempResponseMessage.IsSuccessStatusCode)
                    tempItem = JsonConvert.DeserializeObject<string>(await tempResponseMessage.Content.ReadAsStringAsync());
                else
                    displayError(new Exception(), errorType.wcf, true, tempResponseMessage.ReasonPhrase);
            }
            catch (Exception exp)
            {
                displayError(exp, errorType.wcf);
            }
            return tempItem;
        }

        /// <summary>
        /// A non-success status is displayed with its reason phrase, and the caller still receives
        /// a new reward.
        /// </summary>
        public async Task<reward> getReward(string initRewardID)
        {
            var tempItem = new reward();

            try
            {
                setCurrentSetting();

                string tempUrl = String.Format("/api/store/getRewardWs/{0}", posCommonApi.getWebApiParamEncodeString(initRewardID));
                var tempResponseMessage = await client.GetAsync(new Uri(baseUrl + tempUrl));

                if (tempResponseMessage.IsSuccessStatusCode)
                    tempItem = JsonConvert.DeserializeObject<reward>(await tempResponseMessage.Content.ReadAsStringAsync());
                else
                    displayError(new Exception(), errorType.wcf, true, tempResponseMessage.ReasonPhrase);

            }
            catch (Exception exp)
            {
                displayError(exp, errorType.wcf);
            }
            return tempItem;
        }

        /// <summary>
        /// Returns 0.00 on failure, which cannot be told apart from a real balance of zero.
        /// Non-success statuses are displayed.
        /// </summary>
        public async Task<Double> getRewardCurrentPoint(string initRewardID)
        {
            var tempItem = 0.00;

            try
            {
                setCurrentSetting();

                string tempUrl = String.Format("/api/store/getRewardCurrentPointWs/{0}", posCommonApi.getWebApiParamEncodeString(initRewardID));
                var tempResponseMessage = await client.GetAsync(new Uri(baseUrl + tempUrl));

                if (tempResponseMessage.IsSuccessStatusCode)
                    tempItem = JsonConvert.DeserializeObject<Double>(await tempResponseMessage.Content.ReadAsStringAsync());
                else
                    displayError(new Exception(), errorType.wcf, true, tempResponseMessage.ReasonPhrase);


            }
            catch (Exception exp)
            {
                displayError(exp, errorType.wcf);
            }
            return tempItem;
        }

        /// <summary>
        /// Coordinates, response format and key are each passed through the encoder as route
        /// segments to the store service. The reply is read as one JSON string and returned as is.
        /// </summary>
        public async Task<string> getInformationFromGoogleGeocoding(string initLatitude, string initLongitude, string initTypeFormatRespone, string initApiKey)
        {
            var tempItem = "";

            try
            {
                setCurrentSetting();

                string tempUrl = String.Format("/api/store/getInformationFromGoogleGeocoding/{0}/{1}/{2}/{3}"
                    , posCommonApi.getWebApiParamEncodeString(initLatitude)
                    , posCommonApi.getWebApiParamEncodeString(initLongitude)
                    , posCommonApi.getWebApiParamEncodeString(initTypeFormatRespone)
                    , posCommonApi.getWebApiParamEncodeString(initApiKey));

                var tempResponseMessage = await client.GetAsync(new Uri(baseUrl + tempUrl));

                // A non-success status is shown with the response, and the empty string is
                // returned.
                if (tempResponseMessage.IsSuccessStatusCode)
                    tempItem = JsonConvert.DeserializeObject<string>(await tempResponseMessage.Content.ReadAsStringAsync());
                else
                    displayError(new Exception(), errorType.wcf, true, tempResponseMessage.ReasonPhrase, false, tempResponseMessage);


            }
            catch (Exception exp)
            {
                displayError(exp, errorType.wcf);
            }
            return tempItem;
        }

        /// <summary>
        /// The open/closed answer comes from the server, given six segments: open time, close time,
        /// the next-day flag, the time zone, whether to use the current time, and a custom time.
        /// initCustomTime is sent even when initIsUseNowTime is true.
        /// </summary>
        public async Task<bool> isOnlineStoreAppOpenNow(DateTime initWebOrderOpenTime, DateTime initWebOrderCloseTime, bool initWebOrderCloseTimeNextDay, string initTimeZone, bool initIsUseNowTime, DateTime initCustomTime)
        {
            var tempItem = false;

            try
            {
                setCurrentSetting();

                // All three times use the culture-dependent ToString before encoding. The two
                // bools appear as True or False.
                string tempUrl = String.Format("/api/store/getIsOnlineStoreAppOpenNowWs/{0}/{1}/{2}/{3}/{4}/{5}"
                    , posCommonApi.getWebApiParamEncodeString(initWebOrderOpenTime.ToString())
                    , posCommonApi.getWebApiParamEncodeString(initWebOrderCloseTime.ToString())
                    , initWebOrderCloseTimeNextDay
                    , posCommonApi.getWebApiParamEncodeString(initTimeZone)
                    , initIsUseNowTime, posCommonApi.getWebApiParamEncodeString(initCustomTime.ToString()));

                var tempResponseMessage = await client.GetAsync(new Uri(baseUrl + tempUrl));

                // A non-success status is not displayed and yields false, so the app treats the
                // store as closed.
                if (tempResponseMessage.IsSuccessStatusCode)
                    tempItem = JsonConvert.DeserializeObject<bool>(await tempResponseMessage.Content.ReadAsStringAsync());

            }
            catch (Exception exp)
            {
                displayError(exp, errorType.wcf);
            }
            return tempItem;
        }

        /// <summary>
        /// Starts from the device's local time, so a failed call returns DateTime.Now instead of
        /// the server's clock. Non-success statuses are displayed with the response.
        /// </summary>
        public async Task<DateTime> getServerTime(string initWebTimeZone)
        {
            var tempItem = DateTime.Now;

            try
            {
                setCurrentSetting();

                string tempUrl = String.Format("/api/store/getServerTimeWs/{0}", posCommonApi.getWebApiParamEncodeString(initWebTimeZone));
                var tempResponseMessage = await client.GetAsync(new Uri(baseUrl + tempUrl));

                if (tempResponseMessage.IsSuccessStatusCode)
                    tempItem = JsonConvert.DeserializeObject<DateTime>(await tempResponseMessage.Content.ReadAsStringAsync());
                else
                    displayError(new Exception(), errorType.wcf, true, tempResponseMessage.ReasonPhrase, false, tempResponseMessage);


            }
            catch (Exception exp)
            {
                displayError(exp, errorType.wcf);
            }
            return tempItem;
        }

        /// <summary>
        /// The fallback is built with itemDeduct(0). initType goes into the route as a plain number
        /// between encoded segments.
        /// </summary>
        public async Task<itemDeduct> getItemDeduct(string initItemID, int initType, string initID = "", string initStoreTimeZone = "", string initStoreID = "")
        {
            var tempItem = new itemDeduct(0);

            try
            {
                setCurrentSetting();

                string tempUrl = String.Format("/api/store/getItemDeductWs/{0}/{1}/{2}/{3}/{4}"
                     , posCommonApi.getWebApiParamEncodeString(initItemID)
                     , initType
                     , posCommonApi.getWebApiParamEncodeString(initID)
                     , posCommonApi.getWebApiParamEncodeString(initStoreTimeZone)
                     , posCommonApi.getWebApiParamEncodeString(initStoreID));

                var tempResponseMessage = await client.GetAsync(new Uri(baseUrl + tempUrl));

                if (tempResponseMessage.IsSuccessStatusCode)
                    tempItem = JsonConvert.DeserializeObject<itemDeduct>(await tempResponseMessage.Content.ReadAsStringAsync());
                else
                    displayError(new Exception(), errorType.wcf, true, tempResponseMessage.ReasonPhrase, false, tempResponseMessage);


            }
            catch (Exception exp)
            {
                displayError(exp, errorType.wcf);
            }
            return tempItem;
        }

        /// <summary>
        /// -1 marks failure, since it stays in place unless a success reply parses. Origin and
        /// destination are encoded as route segments.
        /// </summary>
        public async Task<double> getDeliveryFeeByDistance(string initOriginal, string initDestination)
        {
            double tempItem = -1;
            try
            {
                setCurrentSetting();

                string tempUrl = String.Format("/api/store/getDeliveryFeeByDistanceWs/{0}/{1}"
                    , posCommonApi.getWebApiParamEncodeString(initOriginal)
                    , posCommonApi.getWebApiParamEncodeString(initDestination));

                var tempResponseMessage = await client.GetAsync(new Uri(baseUrl + tempUrl));

                // The fee arrives as a JSON number and is read as a double. A non-success status
                // is displayed with the response and leaves -1.
                if (tempResponseMessage.IsSuccessStatusCode)
                    tempItem = JsonConvert.DeserializeObject<double>(await tempResponseMessage.Content.ReadAsStringAsync());
                else
                    displayError(new Exception(), errorType.wcf, true, tempResponseMessage.ReasonPhrase, false, tempResponseMessage);


            }
            catch (Exception exp)
            {
                displayError(exp, errorType.wcf);
            }
            return tempItem;
        }


        /// <summary>
        /// initType is the only segment and is sent as a plain integer. Failures give an empty
        /// list.
        /// </summary>
        public async Task<List<misc>> getAllMisc(int initType)
        {
            List<misc> tempList = new List<misc>();

            try
            {
                setCurrentSetting();

                string tempUrl = String.Format("/api/store/getAllMiscWs/{0}", initType);
                var tempResponseMessage = await client.GetAsync(new Uri(baseUrl + tempUrl));

                if (tempResponseMessage.IsSuccessStatusCode)
                    tempList = JsonConvert.DeserializeObject<List<misc>>(await tempResponseMessage.Content.ReadAsStringAsync());

            }
            catch (Exception exp)
            {
                displayError(exp, errorType.wcf);
            }
            return tempList;
        }

        /// <summary>
        /// The reward ID is encoded as the sole segment. The reply is read as a JSON array of
        /// reward transactions.
        /// </summary>
        public async Task<List<rewardTran>> getRewardCardHistory(string initRewardID)
        {
            List<rewardTran> tempList = new List<rewardTran>();

            try
            {
                setCurrentSetting();

                string tempUrl = String.Format("/api/store/getRewardCardHistoryWs/{0}", posCommonApi.getWebApiParamEncodeString(initRewardID));
                var tempResponseMessage = await client.GetAsync(new Uri(baseUrl + tempUrl));

                if (tempResponseMessage.IsSuccessStatusCode)
                    tempList = JsonConvert.DeserializeObject<List<rewardTran>>(await tempResponseMessage.Content.ReadAsStringAsync());

            }
            catch (Exception exp)
            {
                displayError(exp, errorType.wcf);
            }
            return tempList;
        }

        /// <summary>
        /// The order type travels as an encoded string, not a number, followed by the encoded store
        /// ID.
        /// </summary>
        public async Task<List<tableSection>> getAllTableSection(string initOrderType, string initStoreID = "")
        {
            List<tableSection> tempList = new List<tableSection>();

            try
            {
                setCurrentSetting();

                string tempUrl = String.Format("/api/store/getAllTableSectionWs/{0}/{1}"
                     , posCommonApi.getWebApiParamEncodeString(initOrderType)
                     , posCommonApi.getWebApiParamEncodeString(initStoreID));

                var tempResponseMessage = await client.GetAsync(new Uri(baseUrl + tempUrl));

                if (tempResponseMessage.IsSuccessStatusCode)
                    tempList = JsonConvert.DeserializeObject<List<tableSection>>(await tempResponseMessage.Content.ReadAsStringAsync());


            }
            catch (Exception exp)
            {
                displayError(exp, errorType.wcf);
            }
            return tempList;
        }

        /// <summary>
        /// Both parameters default to empty and are still sent, so the route always carries two
        /// segments after its name.
        /// </summary>
        public async Task<List<table>> getTableSetting(string initSectionID = "", string initOrderType = "")
        {
            List<table> tempList = new List<table>();

            try
            {
                setCurrentSetting();

                string tempUrl = String.Format("/api/store/getTableSettingWs/{0}/{1}"
                     , posCommonApi.getWebApiParamEncodeString(initSectionID)
                     , posCommonApi.getWebApiParamEncodeString(initOrderType));

                var tempResponseMessage = await client.GetAsync(new Uri(baseUrl + tempUrl));

                if (tempResponseMessage.IsSuccessStatusCode)
                    tempList = JsonConvert.DeserializeObject<List<table>>(await tempResponseMessage.Content.ReadAsStringAsync());


            }
            catch (Exception exp)
            {
                displayError(exp, errorType.wcf);
            }
            return tempList;
        }

        /// <summary>
        /// The store ID and time zone are both encoded. An empty list returns on any failure.
        /// </summary>
        public async Task<List<giftCardSell>> getListGiftCardSell(string initStoreID, string initWebTimeZone)
        {
            List<giftCardSell> tempList = new List<giftCardSell>();

            try
            {
                setCurrentSetting();

                string tempUrl = String.Format("/api/store/getListGiftCardSellInClientSideWs/{0}/{1}"
                     , posCommonApi.getWebApiParamEncodeString(initStoreID)
                     , posCommonApi.getWebApiParamEncodeString(initWebTimeZone));

                var tempResponseMessage = await client.GetAsync(new Uri(baseUrl + tempUrl));

                if (tempResponseMessage.IsSuccessStatusCode)
                    tempList = JsonConvert.DeserializeObject<List<giftCardSell>>(await tempResponseMessage.Content.ReadAsStringAsync());

            }
            catch (Exception exp)
            {
                displayError(exp, errorType.wcf);
            }
            return tempList;
        }

        /// <summary>
        /// initListType is appended unencoded after the two encoded IDs. With the defaults it is 0.
        /// </summary>
        public async Task<List<giftCard>> getListEGiftCard(string initCustomerID, string initStoreID = "", int initListType = 0)
        {
            List<giftCard> tempList = new List<giftCard>();

            try
            {
                setCurrentSetting();

                string tempUrl = String.Format("/api/store/getListEGiftCardWs/{0}/{1}/{2}"
                     , posCommonApi.getWebApiParamEncodeString(initCustomerID)
                     , posCommonApi.getWebApiParamEncodeString(initStoreID)
                     , initListType);

                var tempResponseMessage = await client.GetAsync(new Uri(baseUrl + tempUrl));

                if (tempResponseMessage.IsSuccessStatusCode)
                    tempList = JsonConvert.DeserializeObject<List<giftCard>>(await tempResponseMessage.Content.ReadAsStringAsync());

            }
            catch (Exception exp)
            {
                displayError(exp, errorType.wcf);
            }
            return tempList;
        }

        /// <summary>
        /// The three include flags become True/False segments between the encoded order ID and
        /// store ID, so all five segments are always present. On failure the new order has no
        /// vErrorMsg set here.
        /// </summary>
        public async Task<order> getWebOrder(string initOrderID, bool initIsIncludeDeleteDish = false, bool initIsIncludeDeleteSubDish = false
            , bool initIsIncludeAllDeleteDishAndSubDish = false, string initStoreID = "")
        {
            order tempItem = new order();

            try
            {
                setCurrentSetting();

                var tempUrl = String.Format("/api/store/getWebOrderWs/{0}/{1}/{2}/{3}/{4}"
                            , posCommonApi.getWebApiParamEncodeString(initOrderID), initIsIncludeDeleteDish, initIsIncludeDeleteSubDish, initIsIncludeAllDeleteDishAndSubDish, posCommonApi.getWebApiParamEncodeString(initStoreID));
                var tempResponseMessage = await client.GetAsync(new Uri(baseUrl + tempUrl));

                if (tempResponseMessage.IsSuccessStatusCode)
                    tempItem = JsonConvert.DeserializeObject<order>(await tempResponseMessage.Content.ReadAsStringAsync());
            }
            catch (Exception exp)
            {
                displayError(exp, errorType.wcf);
            }
            return tempItem;
        }

        /// <summary>
        /// initStopTime is formatted with the culture-dependent ToString before encoding. The reply
        /// is a JSON array of order ID strings.
        /// </summary>
        public async Task<List<string>> getWebOrderHistoryListOfOrderID(string initCustomerID, DateTime initStopTime, string initStoreID)
        {
            List<string> tempItem = new List<string>();

            try
            {
                setCurrentSetting();

                var tempUrl = String.Format("/api/store/getWebOrderHistoryListOfOrderIDWs/{0}/{1}/{2}"
                            , posCommonApi.getWebApiParamEncodeString(initCustomerID)
                            , posCommonApi.getWebApiParamEncodeString(initStopTime.ToString())
                            , posCommonApi.getWebApiParamEncodeString(initStoreID));

                var tempResponseMessage = await client.GetAsync(new Uri(baseUrl + tempUrl));

                if (tempResponseMessage.IsSuccessStatusCode)
                    tempItem = JsonConvert.DeserializeObject<List<string>>(await tempResponseMessage.Content.ReadAsStringAsync());
            }
            catch (Exception exp)
            {
                displayError(exp, errorType.wcf);
            }
            return tempItem;
        }

        /// <summary>
        /// The dish and store IDs are both encoded. A new menuDish is returned on failure.
        /// </summary>
        public async Task<menuDish> getMenuDish(string initID, string initStoreID = "")
        {
            var tempItem = new menuDish();

            try
            {
                setCurrentSetting();

                string tempUrl = String.Format("/api/store/getMenuDishWs/{0}/{1}"
                             , posCommonApi.getWebApiParamEncodeString(initID)
                             , posCommonApi.getWebApiParamEncodeString(initStoreID));

                var tempResponseMessage = await client.GetAsync(new Uri(baseUrl + tempUrl));

                if (tempResponseMessage.IsSuccessStatusCode)
                    tempItem = JsonConvert.DeserializeObject<menuDish>(await tempResponseMessage.Content.ReadAsStringAsync());
            }
            catch (Exception exp)
            {
                displayError(exp, errorType.wcf);
            }
            return tempItem;
        }

        /// <summary>
        /// Mirrors getMenuDish for sub-dishes, with the same fallback and error handling.
        /// </summary>
        public async Task<menuSubDish> getMenuSubDish(string initID, string initStoreID = "")
        {
            var tempItem = new menuSubDish();

            try
            {
                setCurrentSetting();

                string tempUrl = String.Format("/api/store/getMenuSubDishWs/{0}/{1}"
                             , posCommonApi.getWebApiParamEncodeString(initID)
                             , posCommonApi.getWebApiParamEncodeString(initStoreID));

                var tempResponseMessage = await client.GetAsync(new Uri(baseUrl + tempUrl));

                if (tempResponseMessage.IsSuccessStatusCode)
                    tempItem = JsonConvert.DeserializeObject<menuSubDish>(await tempResponseMessage.Content.ReadAsStringAsync());
            }
            catch (Exception exp)
            {
                displayError(exp, errorType.wcf);
            }
            return tempItem;
        }

        /// <summary>
        /// -1.0 signals failure. The count arrives as a JSON number and is read as a double.
        /// </summary>
        public async Task<double> getWebLoginUserNumOfComing(string initUserID)
        {
            var tempItem = -1.0;
            try
            {
                setCurrentSetting();

                string tempUrl = String.Format("/api/store/getWebLoginUserNumOfComingWs/{0}", posCommonApi.getWebApiParamEncodeString(initUserID));
                var tempResponseMessage = await client.GetAsync(new Uri(baseUrl + tempUrl));

                if (tempResponseMessage.IsSuccessStatusCode)
                    tempItem = JsonConvert.DeserializeObject<Double>(await tempResponseMessage.Content.ReadAsStringAsync());

            }
            catch (Exception exp)
            {
                displayError(exp, errorType.wcf);
            }
            return tempItem;
        }

        /// <summary>
        /// initType leads the route as a plain number, followed by the encoded search ID and store
        /// ID.
        /// </summary>
        public async Task<List<itemDeduct>> getAllItemDeduct(int initType, string initSearchID = "", string initStoreID = "")
        {
            List<itemDeduct> tempItem = new List<itemDeduct>();

            try
            {
                setCurrentSetting();

                string tempUrl = String.Format("/api/store/getAllItemDeductWs/{0}/{1}/{2}"
                    , initType
                    , posCommonApi.getWebApiParamEncodeString(initSearchID)
                    , posCommonApi.getWebApiParamEncodeString(initStoreID));

                var tempResponseMessage = await client.GetAsync(new Uri(baseUrl + tempUrl));

                if (tempResponseMessage.IsSuccessStatusCode)
                    tempItem = JsonConvert.DeserializeObject<List<itemDeduct>>(await tempResponseMessage.Content.ReadAsStringAsync());
            }
            catch (Exception exp)
            {
                displayError(exp, errorType.wcf);
            }
            return tempItem;
        }

        /// <summary>
        /// Same list type as getAllItemDeduct, with the web time zone as an extra fourth segment.
        /// </summary>
        public async Task<List<itemDeduct>> getListOfCoupon(int initType, string initSearchID = "", string initStoreID = "", string initWebTimeZone = "")
        {
            List<itemDeduct> tempItem = new List<itemDeduct>();

            try
            {
                setCurrentSetting();

                string tempUrl = String.Format("/api/store/getListOfCouponWs/{0}/{1}/{2}/{3}"
                    , initType
                    , posCommonApi.getWebApiParamEncodeString(initSearchID)
                    , posCommonApi.getWebApiParamEncodeString(initStoreID)
                    , posCommonApi.getWebApiParamEncodeString(initWebTimeZone));

                var tempResponseMessage = await client.GetAsync(new Uri(baseUrl + tempUrl));

                if (tempResponseMessage.IsSuccessStatusCode)
                    tempItem = JsonConvert.DeserializeObject<List<itemDeduct>>(await tempResponseMessage.Content.ReadAsStringAsync());
            }
            catch (Exception exp)
            {
                displayError(exp, errorType.wcf);
            }
            return tempItem;
        }

        /// <summary>
        /// All three IDs travel in the route and the body is empty. true is returned only when the
        /// server replies with JSON true on a 2xx status.
        /// </summary>
        public async Task<bool> transferGiftCardOwnerWs(string initGiftcardID, string initOriginalOwnerID, string initNewOwnerID)
        {
            var tempItem = false;
            try
            {
                setCurrentSetting();

                string tempUrl = String.Format("/api/store/transferGiftCardOwnerWs/{0}/{1}/{2}", posCommonApi.getWebApiParamEncodeString(initGiftcardID), posCommonApi.getWebApiParamEncodeString(initOriginalOwnerID), posCommonApi.getWebApiParamEncodeString(initNewOwnerID));
                var tempContent = new StringContent("", System.Text.Encoding.UTF8, "application/json");
                var tempResponseMessage = await client.PostAsync(new Uri(baseUrl + tempUrl), tempContent);

                if (tempResponseMessage.IsSuccessStatusCode)
                    tempItem = JsonConvert.DeserializeObject<bool>(await tempResponseMessage.Content.ReadAsStringAsync());

            }
            catch (Exception exp)
            {
                displayError(exp, errorType.wcf);
            }
            return tempItem;
        }

        /// <summary>
        /// initIsAllow becomes True or False as the last segment after the two encoded IDs.
        /// </summary>
        public async Task<bool> setIsAllowGiftCardTransferWs(string initGiftcardID, string initOriginalOwnerID, bool initIsAllow)
        {
            var tempItem = false;
            try
            {
                setCurrentSetting();

                string tempUrl = String.Format("/api/store/setIsAllowGiftCardTransferWs/{0}/{1}/{2}", posCommonApi.getWebApiParamEncodeString(initGiftcardID), posCommonApi.getWebApiParamEncodeString(initOriginalOwnerID), initIsAllow);
                var tempContent = new StringContent("", System.Text.Encoding.UTF8, "application/json");
                var tempResponseMessage = await client.PostAsync(new Uri(baseUrl + tempUrl), tempContent);

                if (tempResponseMessage.IsSuccessStatusCode)
                    tempItem = JsonConvert.DeserializeObject<bool>(await tempResponseMessage.Content.ReadAsStringAsync());

            }
            catch (Exception exp)
            {
                displayError(exp, errorType.wcf);
            }
            return tempItem;
        }

        /// <summary>
        /// The creation time is formatted with the culture-dependent ToString and encoded, so the
        /// server receives the device's date format.
        /// </summary>
        public async Task<bool> updateRewardOneTimeCode(string initRewardID, string initNewOneTimeCode, DateTime initNewOneTimeCodeCreatedTime)
        {
            var tempItem = false;
            try
            {
                setCurrentSetting();

                string tempUrl = String.Format("/api/store/updateRewardOneTimeCodeWs/{0}/{1}/{2}"
                    , posCommonApi.getWebApiParamEncodeString(initRewardID)
                    , posCommonApi.getWebApiParamEncodeString(initNewOneTimeCode)
                    , posCommonApi.getWebApiParamEncodeString(initNewOneTimeCodeCreatedTime.ToString()));

                var tempContent = new StringContent("", System.Text.Encoding.UTF8, "application/json");
                var tempResponseMessage = await client.PostAsync(new Uri(baseUrl + tempUrl), tempContent);

                if (tempResponseMessage.IsSuccessStatusCode)
                    tempItem = JsonConvert.DeserializeObject<bool>(await tempResponseMessage.Content.ReadAsStringAsync());

            }
            catch (Exception exp)
            {
                displayError(exp, errorType.wcf);
            }
            return tempItem;
        }

        public async Task<bool> requestDeleteAccountOneTimeCode(string initLoginID)
        {
            var tempItem = false;
            try
            {
                setCurrentSetting();

                string tempUrl = String.Format("/api/store/requestDeleteAccountOneTimeCode/{0}", posCommonApi.getWebApiParamEncodeString(initLoginID));
                // SerializeObject("") produces the two-character text "" (two quote marks), so the
                // body is a JSON empty string, not the zero-length body used by
                // deletePaymentMethod.
                var tempContent = new StringContent(JsonConvert.SerializeObject(""), System.Text.Encoding.UTF8, "application/json");
                var tempResponseMessage = await client.PostAsync(new Uri(baseUrl + tempUrl), tempContent);

                if (tempResponseMessage.IsSuccessStatusCode)
                    tempItem = JsonConvert.DeserializeObject<bool>(await tempResponseMessage.Content.ReadAsStringAsync());

            }
            catch (Exception exp)
            {
                displayError(exp, errorType.wcf);
            }
            return tempItem;
        }

        /// <summary>
        /// Takes the login ID and a one-time code as encoded route segments, sends the same JSON
        /// empty-string body as requestDeleteAccountOneTimeCode, and returns false on any failure.
        /// </summary>
        public async Task<bool> deleteAccount(string initLoginID, string initOneTimeCode)
        {
            var tempItem = false;
            try
            {
                setCurrentSetting();

                string tempUrl = String.Format("/api/store/deleteAccount/{0}/{1}", posCommonApi.getWebApiParamEncodeString(initLoginID), posCommonApi.getWebApiParamEncodeString(initOneTimeCode));
                var tempContent = new StringContent(JsonConvert.SerializeObject(""), System.Text.Encoding.UTF8, "application/json");
                var tempResponseMessage = await client.PostAsync(new Uri(baseUrl + tempUrl), tempContent);

                if (tempResponseMessage.IsSuccessStatusCode)
                    tempItem = JsonConvert.DeserializeObject<bool>(await tempResponseMessage.Content.ReadAsStringAsync());

            }
            catch (Exception exp)
            {
                displayError(exp, errorType.wcf);
            }
            return tempItem;
        }

        /// <summary>
        /// Returns a full order read from the reply. On failure the new order has no vErrorMsg set,
        /// unlike payWebOrder and saveWebOrder.
        /// </summary>
        public async Task<order> getWebOrderPaymentStatus(string initOrderID, string initCustomerID, string initWebTimeZone)
        {
            var tempItem = new order();

            try
            {
                setCurrentSetting();

                string tempUrl = String.Format("/api/store/getWebOrderPaymentStatusWs/{0}/{1}/{2}", posCommonApi.getWebApiParamEncodeString(initOrderID), posCommonApi.getWebApiParamEncodeString(initCustomerID), posCommonApi.getWebApiParamEncodeString(initWebTimeZone));
                var tempResponseMessage = await client.GetAsync(new Uri(baseUrl + tempUrl));

                if (tempResponseMessage.IsSuccessStatusCode)
                    tempItem = JsonConvert.DeserializeObject<order>(await tempResponseMessage.Content.ReadAsStringAsync());

            }
            catch (Exception exp)
            {
                displayError(exp, errorType.wcf);
            }
            return tempItem;
        }

    }
}

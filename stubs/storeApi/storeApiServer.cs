// Stands in for the store's web API server (/api/store/...Ws), as webServicesApi (the ordering
// app) and heroWebApiServices (the POS) call it: an HttpListener on 127.0.0.1 that checks the
// signed Authorization header, decodes the route's arguments as posCommonApi encodes them (the
// last one is the rest of the path) and answers with the velmeTia classes in JSON
// (Newtonsoft.Json), doing the work on storeData.
using System;
using System.Collections.Generic;
using System.Data;
using System.IO;
using System.Linq;
using System.Net;
using System.Text;
using System.Threading;
using Newtonsoft.Json;
using velmeTia;

namespace storeApi
{
    public class storeApiRefusal : Exception
    {
        public int statusCode;
        public storeApiRefusal(int initStatusCode, string initReason) : base(initReason)
        {
            statusCode = initStatusCode;
        }
    }

    public partial class storeApiServer
    {
        private delegate object routeHandler(string[] initArgs, string initBody);

        // The only call answered before the app has the store's client ID and secret: the store
        // settings that hand them to it.
        private const string anonymousRoute = "getOnlineStoreInfoWs";

        public storeData data = new storeData();
        private HttpListener listener = new HttpListener();
        private Dictionary<string, routeHandler> routes = new Dictionary<string, routeHandler>(StringComparer.OrdinalIgnoreCase);
        private Dictionary<string, string> routeMethods = new Dictionary<string, string>(StringComparer.OrdinalIgnoreCase);

        public storeApiServer(int initPort, string initSeedPath)
        {
            if (defineVariable.rstTerminalInfo == null)
            {
                defineVariable.rstTerminalInfo = new terminalInfo();
            }
            data.load(initSeedPath);
            addStoreRoutes();
            addMenuRoutes();
            addAccountRoutes();
            addOrderRoutes();
            addRewardRoutes();
            addGiftCardRoutes();
            listener.Prefixes.Add("http://127.0.0.1:" + initPort + "/");
        }

        public void start()
        {
            listener.Start();
            new Thread(listen) { IsBackground = true }.Start();
        }

        public void stop()
        {
            listener.Close();
        }

        private void addRoute(string initMethod, string initName, int initArgCount, routeHandler initHandler)
        {
            routes[initName + "/" + initArgCount] = initHandler;
            routeMethods[initName + "/" + initArgCount] = initMethod;
        }

        private void listen()
        {
            while (listener.IsListening)
            {
                HttpListenerContext tempContext;
                try
                {
                    tempContext = listener.GetContext();
                }
                catch (Exception)
                {
                    return;
                }
                answer(tempContext);
            }
        }

        private void answer(HttpListenerContext initContext)
        {
            HttpListenerResponse tempResponse = initContext.Response;
            string tempText = "";
            try
            {
                string tempPath = initContext.Request.RawUrl.Split('?')[0];
                int tempIndex = tempPath.IndexOf("/api/store/", StringComparison.OrdinalIgnoreCase);
                if (tempIndex < 0)
                {
                    throw new storeApiRefusal(404, "Not Found");
                }
                // A route's last argument is the rest of the path: a Base64 argument may hold '/'.
                string tempRest = tempPath.Substring(tempIndex + "/api/store/".Length);
                string tempName = tempRest.Split('/')[0];
                int tempArgCount = tempRest.Count(x => x == '/');
                while (tempArgCount > 1 && !routes.ContainsKey(tempName + "/" + tempArgCount))
                {
                    tempArgCount--;
                }
                string[] tempSegments = tempRest.Split(new[] { '/' }, tempArgCount + 1).Select(Uri.UnescapeDataString).ToArray();
                string tempRoute = tempName + "/" + tempArgCount;
                if (!routes.ContainsKey(tempRoute))
                {
                    throw new storeApiRefusal(404, "Not Found");
                }
                if (!isAuthorized(initContext.Request.Headers["Authorization"], tempSegments[0]))
                {
                    throw new storeApiRefusal(401, "Unauthorized");
                }
                if (!string.Equals(routeMethods[tempRoute], initContext.Request.HttpMethod, StringComparison.OrdinalIgnoreCase))
                {
                    throw new storeApiRefusal(405, "Method Not Allowed");
                }
                string tempBody;
                using (StreamReader tempReader = new StreamReader(initContext.Request.InputStream, Encoding.UTF8))
                {
                    tempBody = tempReader.ReadToEnd();
                }
                object tempResult;
                lock (data)
                {
                    data.reloadStoreSettingIfChanged();
                    tempResult = routes[tempRoute](tempSegments.Skip(1).ToArray(), tempBody);
                }
                tempText = JsonConvert.SerializeObject(tempResult);
                tempResponse.StatusCode = 200;
            }
            catch (storeApiRefusal exp)
            {
                tempResponse.StatusCode = exp.statusCode;
                tempResponse.StatusDescription = exp.Message;
            }
            catch (Exception exp)
            {
                Console.WriteLine(exp);
                tempResponse.StatusCode = 500;
                tempResponse.StatusDescription = exp.Message.Split('\r', '\n')[0];
            }
            byte[] tempBytes = Encoding.UTF8.GetBytes(tempText);
            tempResponse.ContentType = "application/json; charset=utf-8";
            tempResponse.ContentLength64 = tempBytes.Length;
            tempResponse.OutputStream.Write(tempBytes, 0, tempBytes.Length);
            tempResponse.Close();
        }

        // The header is "Basic " and the Base64 of mySecurity.Encrypt("clientID:clientSecret:stamp").
        private bool isAuthorized(string initHeader, string initRouteName)
        {
            if (initHeader == null || !initHeader.StartsWith("Basic "))
            {
                return false;
            }
            string tempToken;
            try
            {
                tempToken = Encoding.ASCII.GetString(Convert.FromBase64String(initHeader.Substring("Basic ".Length)));
            }
            catch (FormatException)
            {
                return false;
            }
            string[] tempParts = defineVariable.mySecurity.Decrypt(tempToken).Split(':');
            if (tempParts.Length != 3)
            {
                return false;
            }
            if (tempParts[0] == "" && tempParts[1] == "")
            {
                return string.Equals(initRouteName, anonymousRoute, StringComparison.OrdinalIgnoreCase);
            }
            return tempParts[0] == data.store.vStoreAppClientID && tempParts[1] == data.store.vStoreAppClientSecret;
        }

        private static string decodeArg(string initArg)
        {
            return posCommonApi.getWebApiParamDecodeString(initArg);
        }

        private static DateTime decodeDateArg(string initArg)
        {
            return DateTime.Parse(decodeArg(initArg));
        }

        // Dates at or before posCommonApi.CDateNothing() (DateTime.MinValue too) stand for no date.
        private static bool isDateSet(DateTime initDate)
        {
            return initDate > posCommonApi.CDateNothing();
        }

        private static T readBody<T>(string initBody)
        {
            return JsonConvert.DeserializeObject<T>(initBody);
        }

        private static T copyOf<T>(T initItem)
        {
            return JsonConvert.DeserializeObject<T>(JsonConvert.SerializeObject(initItem));
        }

        // The clock of the store's web order time zone (an ID the machine knows, such as
        // "America/New_York"); an empty zone is the server's own clock.
        private static DateTime getStoreNow(string initTimeZone)
        {
            if (initTimeZone == "")
            {
                return DateTime.Now;
            }
            try
            {
                return TimeZoneInfo.ConvertTime(DateTime.Now, TimeZoneInfo.FindSystemTimeZoneById(initTimeZone));
            }
            catch (TimeZoneNotFoundException)
            {
                throw new storeApiRefusal(400, "Unknown time zone " + initTimeZone);
            }
        }

        // The records made on the start/stop/terminal/employee/store arguments that the summary
        // routes share (a terminal of -1 and an empty employee or store take all).
        private static IEnumerable<T> getInPeriod<T>(IEnumerable<T> initList, string[] initArgs, Func<T, DateTime> initTime, Func<T, int> initTerminal, Func<T, string> initEmployeeID, Func<T, string> initStoreID)
        {
            DateTime tempStart = decodeDateArg(initArgs[0]);
            DateTime tempStop = decodeDateArg(initArgs[1]);
            int tempTerminal = int.Parse(initArgs[2]);
            string tempEmployeeID = decodeArg(initArgs[3]);
            string tempStoreID = decodeArg(initArgs[4]);
            return initList.Where(x => initTime(x) >= tempStart && initTime(x) <= tempStop
                && (tempTerminal == -1 || initTerminal(x) == tempTerminal)
                && (tempEmployeeID == "" || initEmployeeID(x) == tempEmployeeID)
                && (tempStoreID == "" || initStoreID(x) == tempStoreID));
        }

        // A SQL condition sent by the POS (e.g. "[storeID] = 'x' and balance > 0") is applied to the
        // records as rows whose columns are named after their properties without the "v".
        private static List<T> getListByWhereClause<T>(IEnumerable<T> initList, string initClause)
        {
            List<T> tempList = initList.ToList();
            if (initClause == "")
            {
                return tempList;
            }
            DataTable tempTable = new DataTable();
            var tempProperties = typeof(T).GetProperties().Where(x => x.CanRead && x.GetIndexParameters().Length == 0
                && (x.PropertyType.IsPrimitive || x.PropertyType == typeof(string) || x.PropertyType == typeof(DateTime))).ToList();
            foreach (var tempProperty in tempProperties)
            {
                tempTable.Columns.Add(tempProperty.Name.Substring(1), tempProperty.PropertyType);
            }
            foreach (T tempItem in tempList)
            {
                tempTable.Rows.Add(tempProperties.Select(x => x.GetValue(tempItem, null)).ToArray());
            }
            return tempTable.Select(initClause).Select(x => tempList[tempTable.Rows.IndexOf(x)]).ToList();
        }
    }
}

// Stands in for the store's web API server: the store's settings and locations, its clock and
// hours, names, tables, coupons, delivery fee and the authorization tests.
using System;
using System.Linq;
using Newtonsoft.Json.Linq;
using velmeTia;

namespace storeApi
{
    public partial class storeApiServer
    {
        private void addStoreRoutes()
        {
            addRoute("GET", "getOnlineStoreInfoWs", 1, (a, b) => getOnlineStoreInfo(decodeArg(a[0])));
            addRoute("GET", "getIsRequireGetNewStoreSettingWs", 1, (a, b) => data.store.vLastUpdateTime > decodeDateArg(a[0]));
            addRoute("POST", "updateFastPerformanceForMenuAndSystemWs", 1, (a, b) =>
            {
                data.store.vLastUpdateTime = storeData.getNowToSecond();
                return data.store.vLastUpdateTime.ToString();
            });
            addRoute("GET", "getAllMultiStoreInfoWs", 2, (a, b) => getAllMultiStoreInfo(bool.Parse(a[0]), decodeArg(a[1])));
            addRoute("GET", "getMultiStoreInfoWs", 1, (a, b) => data.listMultiStoreInfo.FirstOrDefault(x => x.vStoreID == decodeArg(a[0])) ?? new multiStoreInfo());
            addRoute("GET", "getServerTimeWs", 1, (a, b) => getStoreNow(decodeArg(a[0])));
            addRoute("GET", "getIsOnlineStoreAppOpenNowWs", 6, (a, b) =>
            {
                TimeSpan tempTime = (bool.Parse(a[4]) ? getStoreNow(decodeArg(a[3])) : decodeDateArg(a[5])).TimeOfDay;
                TimeSpan tempOpen = decodeDateArg(a[0]).TimeOfDay;
                TimeSpan tempClose = decodeDateArg(a[1]).TimeOfDay;
                return bool.Parse(a[2]) ? tempTime >= tempOpen || tempTime <= tempClose : tempTime >= tempOpen && tempTime <= tempClose;
            });
            addRoute("GET", "getAllMiscWs", 1, (a, b) => data.listMisc.Where(x => x.vType == int.Parse(a[0])).ToList());

            addRoute("GET", "getAllTableSectionWs", 2, (a, b) => data.listTableSection.Where(x => decodeArg(a[0]) == "" || x.vOrderType == decodeArg(a[0])).ToList());
            addRoute("GET", "getTableSettingWs", 2, (a, b) => data.listTable.Where(x => (decodeArg(a[0]) == "" || x.vSection == decodeArg(a[0]))
                && (decodeArg(a[1]) == "" || x.vOrderType == decodeArg(a[1]))).ToList());
            addRoute("POST", "saveTableWs", 0, (a, b) =>
            {
                table tempTable = readBody<table>(b);
                data.listTable.RemoveAll(x => x.vID == tempTable.vID);
                data.listTable.Add(tempTable);
                return true;
            });
            addRoute("POST", "saveTableSectionWs", 0, (a, b) =>
            {
                tableSection tempSection = readBody<tableSection>(b);
                data.listTableSection.RemoveAll(x => x.vSectionID == tempSection.vSectionID);
                data.listTableSection.Add(tempSection);
                return true;
            });
            addRoute("DELETE", "deleleteAllTableSectionAndTableWs", 2, (a, b) =>
            {
                data.listTableSection.RemoveAll(x => x.vOrderType == decodeArg(a[0]));
                data.listTable.RemoveAll(x => x.vOrderType == decodeArg(a[0]));
                return true;
            });

            addRoute("GET", "getItemDeductWs", 5, (a, b) => getItemDeduct(decodeArg(a[0]), int.Parse(a[1]), decodeArg(a[2]), decodeArg(a[3])));
            addRoute("GET", "getAllItemDeductWs", 3, (a, b) => data.listItemDeduct.Where(x => x.vType == int.Parse(a[0])
                && x.vItemID.IndexOf(decodeArg(a[1]), StringComparison.OrdinalIgnoreCase) >= 0).ToList());
            addRoute("GET", "getListOfCouponWs", 4, (a, b) => data.listItemDeduct.Where(x => x.vType == int.Parse(a[0])
                && x.vItemID.IndexOf(decodeArg(a[1]), StringComparison.OrdinalIgnoreCase) >= 0
                && !isExpired(x, decodeArg(a[3]))).ToList());

            addRoute("GET", "getDeliveryFeeByDistanceWs", 2, (a, b) => getDeliveryFeeByDistance(decodeArg(a[0]), decodeArg(a[1])));
            addRoute("GET", "getInformationFromGoogleGeocoding", 4, (a, b) => getGeocodingAddress(double.Parse(decodeArg(a[0])), double.Parse(decodeArg(a[1]))));

            addRoute("GET", "testAuthorization", 0, (a, b) => "Authorized: " + data.store.vTitle);
            addRoute("GET", "testAuthorizationStoreID", 1, (a, b) => "Authorized: " + getOnlineStoreInfo(decodeArg(a[0])).vTitle);
        }

        // The store's settings; a location's ID gives them with that location's own details.
        private storeInfo getOnlineStoreInfo(string initStoreID)
        {
            storeInfo tempStoreInfo = copyOf(data.store);
            if (initStoreID == "")
            {
                return tempStoreInfo;
            }
            multiStoreInfo tempLocation = data.listMultiStoreInfo.FirstOrDefault(x => x.vStoreID == initStoreID);
            if (tempLocation != null)
            {
                takeOrderFunction.setStoreInfo(tempLocation, ref tempStoreInfo);
            }
            else if (initStoreID != data.store.vStoreID)
            {
                throw new storeApiRefusal(404, "Store not found");
            }
            return tempStoreInfo;
        }

        // Only the stores used for inventory unless the flag is False; a place in the search text
        // gives each store its distance from it, nearest first, other text picks stores by name,
        // city or zip code.
        private object getAllMultiStoreInfo(bool initIsUseStoreForInventory, string initSearchText)
        {
            var tempList = data.listMultiStoreInfo.Where(x => !initIsUseStoreForInventory || x.vIsUseStoreForInventory).OrderBy(x => x.vStoreName).ToList();
            if (initSearchText == "")
            {
                return tempList;
            }
            mapService tempMap = new mapService(data.listZipCoordinate);
            zipCoordinate tempFrom = tempMap.findPlace(initSearchText);
            if (tempFrom == null)
            {
                return tempList.Where(x => (x.vStoreName + " " + x.vTitle + " " + x.vCity + " " + x.vZipCode).IndexOf(initSearchText, StringComparison.OrdinalIgnoreCase) >= 0).ToList();
            }
            foreach (multiStoreInfo tempStore in tempList)
            {
                tempStore.vDistance = Math.Round(mapService.getDistanceMiles(tempFrom, new zipCoordinate { latitude = tempStore.vLatitude, longitude = tempStore.vLongitude }), 2);
            }
            return tempList.OrderBy(x => x.vDistance).ToList();
        }

        private bool isExpired(itemDeduct initItemDeduct, string initTimeZone)
        {
            return isDateSet(initItemDeduct.vExpireTime) && initItemDeduct.vExpireTime < getStoreNow(initTimeZone);
        }

        // A coupon by its ID, or by its code (any case, as the database compares it) and type; an
        // empty one when there is none or it has expired.
        private itemDeduct getItemDeduct(string initItemID, int initType, string initID, string initTimeZone)
        {
            itemDeduct tempItem = initID != ""
                ? data.listItemDeduct.FirstOrDefault(x => x.vID == initID)
                : data.listItemDeduct.FirstOrDefault(x => string.Equals(x.vItemID, initItemID, StringComparison.OrdinalIgnoreCase) && x.vType == initType);
            if (tempItem == null)
            {
                return new itemDeduct(0);
            }
            if (isExpired(tempItem, initTimeZone))
            {
                return new itemDeduct(0) { vErrorMsg = "The coupon expired on " + tempItem.vExpireTime.ToShortDateString() };
            }
            return tempItem;
        }

        // -1 when a place is not known, -2 past the store's delivery distance, else the store's fee
        // for each mile.
        private double getDeliveryFeeByDistance(string initOriginal, string initDestination)
        {
            mapService tempMap = new mapService(data.listZipCoordinate);
            zipCoordinate tempFrom = tempMap.findPlace(initOriginal);
            zipCoordinate tempTo = tempMap.findPlace(initDestination);
            if (tempFrom == null || tempTo == null)
            {
                return -1;
            }
            double tempMiles = mapService.getDistanceMiles(tempFrom, tempTo);
            if (data.store.vWebOrderDeliveryWithinNMiles > 0 && tempMiles > data.store.vWebOrderDeliveryWithinNMiles)
            {
                return -2;
            }
            return posCommonApi.myMathRound(tempMiles * data.store.vDeliveryFee, 2);
        }

        // The address nearest the coordinates, in the shape of Google's geocoding answer.
        private string getGeocodingAddress(double initLatitude, double initLongitude)
        {
            // Google's reverse geocoding can answer with several results, each with address parts,
            // a place ID and the location of the address it found; this stub gives at most one
            // result, built only from the nearest known zip code's city, state and zip, and
            // returns the asked coordinates as that result's location.
            zipCoordinate tempPlace = new mapService(data.listZipCoordinate).findNearest(initLatitude, initLongitude);
            JObject tempAnswer = new JObject { ["status"] = tempPlace == null ? "ZERO_RESULTS" : "OK", ["results"] = new JArray() };
            if (tempPlace != null)
            {
                ((JArray)tempAnswer["results"]).Add(new JObject
                {
                    ["formatted_address"] = tempPlace.city + ", " + tempPlace.state + " " + tempPlace.zip + ", USA",
                    ["geometry"] = new JObject { ["location"] = new JObject { ["lat"] = initLatitude, ["lng"] = initLongitude } }
                });
            }
            return tempAnswer.ToString();
        }
    }
}

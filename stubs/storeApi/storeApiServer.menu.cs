// Stands in for the store's web API server: the menu kept on the server (food types, dishes and
// sub-dishes: accessories, requests, cooking styles), read by the app and the POS, saved by the POS.
using System;
using System.Collections.Generic;
using System.Linq;
using velmeTia;

namespace storeApi
{
    public partial class storeApiServer
    {
        private void addMenuRoutes()
        {
            addRoute("GET", "getAllFoodTypeWs", 4, (a, b) => getAllFoodType(int.Parse(a[0]), bool.Parse(a[1]), decodeArg(a[2]), decodeArg(a[3])));
            addRoute("GET", "getFoodTypeIDWs", 1, (a, b) => data.listFoodType.Where(x => isOfStore(x.vStoreID, decodeArg(a[0]))).OrderBy(x => x.vPosition).ToList());
            addRoute("GET", "getListMenuDishByFoodTypeWs", 3, (a, b) => data.listDish.Where(x => (bool.Parse(a[1]) || x.vFoodTypeID == decodeArg(a[0]))
                && (!bool.Parse(a[2]) || x.vIsWebOrder)).OrderBy(x => x.vPosition).ToList());
            addRoute("GET", "getRstMenuDishWs", 1, (a, b) => data.listDish.Where(x => isOfStore(x.vStoreID, decodeArg(a[0]))).OrderBy(x => x.vPosition).ToList());
            addRoute("GET", "getMenuDishWs", 2, (a, b) => data.listDish.FirstOrDefault(x => x.vItemID == decodeArg(a[0]) && isOfStore(x.vStoreID, decodeArg(a[1]))) ?? new menuDish());
            addRoute("GET", "getListSubDishItemByFoodTypeWs", 3, (a, b) => getSorted(data.listSubDish.Where(x => x.vFoodTypeID == decodeArg(a[0])
                && (!bool.Parse(a[1]) || x.vIsWebOrder)), bool.Parse(a[2])));
            addRoute("GET", "getMenuAccessoryWs", 1, (a, b) => getSubDishOfType(x => x == (int)defineVariable.foodType.accessory, decodeArg(a[0])));
            addRoute("GET", "getMenuRequestWs", 1, (a, b) => getSubDishOfType(x => x == (int)defineVariable.foodType.request, decodeArg(a[0])));
            addRoute("GET", "getMenuCookingStyleWs", 2, (a, b) => getSubDishOfType(x => bool.Parse(a[0]) ? x > 0 : x == (int)defineVariable.foodType.cookingStyle, decodeArg(a[1])));
            addRoute("GET", "getMenuSubDishWs", 2, (a, b) => data.listSubDish.FirstOrDefault(x => x.vItemID == decodeArg(a[0]) && isOfStore(x.vStoreID, decodeArg(a[1]))) ?? new menuSubDish());
            addRoute("POST", "saveMenuDishWs", 0, (a, b) =>
            {
                menuDish tempDish = readBody<menuDish>(b);
                data.listDish.RemoveAll(x => x.vItemID == tempDish.vItemID);
                data.listDish.Add(tempDish);
                return true;
            });
            addRoute("POST", "saveMenuSubDishWs", 0, (a, b) =>
            {
                menuSubDish tempSubDish = readBody<menuSubDish>(b);
                data.listSubDish.RemoveAll(x => x.vItemID == tempSubDish.vItemID);
                data.listSubDish.Add(tempSubDish);
                return true;
            });
        }

        private static bool isOfStore(string initItemStoreID, string initStoreID)
        {
            return initStoreID == "" || initItemStoreID == initStoreID;
        }

        // Food types of one type, by name unless the sort clause names the position.
        private List<menuFoodType> getAllFoodType(int initType, bool initIsWebOrder, string initStoreID, string initSortClause)
        {
            var tempList = data.listFoodType.Where(x => x.vType == initType && (!initIsWebOrder || x.vIsWebOrder) && isOfStore(x.vStoreID, initStoreID));
            if (initSortClause.IndexOf("position", StringComparison.OrdinalIgnoreCase) >= 0)
            {
                return tempList.OrderBy(x => x.vPosition).ToList();
            }
            return tempList.OrderBy(x => x.vFoodTypeName[0]).ToList();
        }

        private List<menuSubDish> getSubDishOfType(Func<int, bool> initIsType, string initStoreID)
        {
            return getSorted(data.listSubDish.Where(x => initIsType(x.vType) && isOfStore(x.vStoreID, initStoreID)), true);
        }

        private static List<menuSubDish> getSorted(IEnumerable<menuSubDish> initList, bool initIsByPosition)
        {
            return initIsByPosition ? initList.OrderBy(x => x.vPosition).ToList() : initList.OrderBy(x => x.vDishName[0]).ToList();
        }
    }
}

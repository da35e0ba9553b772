// Stands in for the store's web API database: what the seed file holds (store settings, menu,
// tables, coupons, gift cards for sale, known zip codes) and what the clients send while the
// server runs (accounts, addresses, payment methods, client messages, orders, rewards, gift cards),
// kept in memory.
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using Newtonsoft.Json;
using velmeTia;

namespace storeApi
{
    public class zipCoordinate
    {
        public string zip = "";
        public string city = "";
        public string state = "";
        public double latitude = 0;
        public double longitude = 0;
    }

    public class storeData
    {
        public storeInfo store = new storeInfo();
        public List<multiStoreInfo> listMultiStoreInfo = new List<multiStoreInfo>();
        public List<menuFoodType> listFoodType = new List<menuFoodType>();
        public List<menuDish> listDish = new List<menuDish>();
        public List<menuSubDish> listSubDish = new List<menuSubDish>();
        public List<misc> listMisc = new List<misc>();
        public List<itemDeduct> listItemDeduct = new List<itemDeduct>();
        public List<tableSection> listTableSection = new List<tableSection>();
        public List<table> listTable = new List<table>();
        public List<giftCardSell> listGiftCardSell = new List<giftCardSell>();
        public List<zipCoordinate> listZipCoordinate = new List<zipCoordinate>();

        [JsonIgnore] public List<webLoginUser> listWebLoginUser = new List<webLoginUser>();
        [JsonIgnore] public List<deliveryAddress> listDeliveryAddress = new List<deliveryAddress>();
        [JsonIgnore] public List<paymentMethod> listPaymentMethod = new List<paymentMethod>();
        [JsonIgnore] public List<clientMessage> listClientMessage = new List<clientMessage>();
        [JsonIgnore] public List<order> listOrder = new List<order>();
        [JsonIgnore] public List<reward> listReward = new List<reward>();
        [JsonIgnore] public List<rewardTran> listRewardTran = new List<rewardTran>();
        [JsonIgnore] public List<rewardTran> listRewardTranScanByCustomer = new List<rewardTran>();
        [JsonIgnore] public List<giftCard> listGiftCard = new List<giftCard>();
        [JsonIgnore] public List<giftCardTran> listGiftCardTran = new List<giftCardTran>();
        [JsonIgnore] public Dictionary<string, string> deleteAccountOneTimeCode = new Dictionary<string, string>(StringComparer.OrdinalIgnoreCase);
        [JsonIgnore] public Dictionary<string, DateTime> deleteAccountOneTimeCodeTime = new Dictionary<string, DateTime>(StringComparer.OrdinalIgnoreCase);
        [JsonIgnore] public double lastWebOrderInvoiceNo = 0;

        private string seedPath = "";
        private DateTime seedWriteTime = DateTime.MinValue;

        public void load(string initSeedPath)
        {
            seedPath = initSeedPath;
            seedWriteTime = File.GetLastWriteTimeUtc(seedPath);
            JsonConvert.PopulateObject(File.ReadAllText(seedPath), this);
            store.vLastUpdateTime = getNowToSecond();
        }

        // A seed file changed while the server runs gives the store its new settings and locations,
        // and a new update time that tells the apps to load them again.
        public void reloadStoreSettingIfChanged()
        {
            if (File.GetLastWriteTimeUtc(seedPath) == seedWriteTime)
            {
                return;
            }
            seedWriteTime = File.GetLastWriteTimeUtc(seedPath);
            storeData tempSeed = new storeData();
            JsonConvert.PopulateObject(File.ReadAllText(seedPath), tempSeed);
            store = tempSeed.store;
            listMultiStoreInfo = tempSeed.listMultiStoreInfo;
            store.vLastUpdateTime = getNowToSecond();
        }

        public static DateTime getNowToSecond()
        {
            DateTime tempNow = DateTime.Now;
            return tempNow.AddTicks(-(tempNow.Ticks % TimeSpan.TicksPerSecond));
        }

        public webLoginUser getWebLoginUser(string initLoginID)
        {
            return listWebLoginUser.FirstOrDefault(x => string.Equals(x.vLoginID, initLoginID, StringComparison.OrdinalIgnoreCase));
        }

        public reward getReward(string initRewardID)
        {
            return listReward.FirstOrDefault(x => string.Equals(x.vRewardID, initRewardID, StringComparison.OrdinalIgnoreCase));
        }

        public giftCard getGiftCard(string initGiftCardID)
        {
            return listGiftCard.FirstOrDefault(x => x.vID == initGiftCardID);
        }
    }
}

// Stands in for the store's web API server: reward cards (the app's customers have the card
// whose reward ID is their login ID), their transactions, summaries, the codes printed for the
// customers to scan and the one-time code of "my QR code".
using System;
using System.Linq;
using velmeTia;

namespace storeApi
{
    public partial class storeApiServer
    {
        private const int rewardHistoryCount = 20;

        private void addRewardRoutes()
        {
            addRoute("GET", "getRewardWs", 1, (a, b) => data.getReward(decodeArg(a[0])) ?? new reward());
            addRoute("GET", "isRewardExistWs", 1, (a, b) => data.getReward(decodeArg(a[0])) != null);
            addRoute("GET", "getRewardCurrentPointWs", 1, (a, b) => (data.getReward(decodeArg(a[0])) ?? new reward()).vCurrentPoint);
            addRoute("GET", "getRewardTranWs", 1, (a, b) => data.listRewardTran.FirstOrDefault(x => x.vID == decodeArg(a[0])) ?? new rewardTran());
            addRoute("GET", "getRewardCardHistoryWs", 1, (a, b) => data.listRewardTran.Where(x => isOfCustomer(x.vRewardID, decodeArg(a[0])))
                .OrderByDescending(x => x.vInvoiceTime).Take(rewardHistoryCount).ToList());
            addRoute("GET", "getRewardCardTranSummaryWs", 5, (a, b) => getInPeriod(data.listRewardTran, a, x => x.vInvoiceTime, x => x.vTerminal, x => x.vOperatorByID, x => x.vStoreID)
                .OrderBy(x => x.vInvoiceTime).ToList());
            addRoute("GET", "getRewardCardTranSummaryTotalWs", 5, (a, b) => getInPeriod(data.listRewardTran, a, x => x.vInvoiceTime, x => x.vTerminal, x => x.vOperatorByID, x => x.vStoreID)
                .GroupBy(x => x.vTranAction).Select(x => new rewardTran { vTranAction = x.Key, vPoint = x.Sum(y => y.vPoint), vCount = x.Count() }).ToList());
            addRoute("GET", "getAllRewardWs", 1, (a, b) => getListByWhereClause(data.listReward, decodeArg(a[0])));
            addRoute("GET", "getAllRewardWs", 3, (a, b) => data.listReward.Where(x => x.vIssueTime >= decodeDateArg(a[0]) && x.vIssueTime <= decodeDateArg(a[1])
                && (decodeArg(a[2]) == "" || x.vStoreID == decodeArg(a[2]))).ToList());

            addRoute("POST", "addNewRewardAndTransactionWs", 0, (a, b) =>
            {
                reward tempReward = readBody<reward>(b);
                if (data.getReward(tempReward.vRewardID) != null)
                {
                    return false;
                }
                data.listRewardTran.Add(tempReward.vCurrentRewardTran);
                tempReward.vCurrentRewardTran = new rewardTran();
                data.listReward.Add(tempReward);
                return true;
            });
            addRoute("POST", "updateRewardInfoWs", 0, (a, b) =>
            {
                reward tempReward = readBody<reward>(b);
                reward tempStored = data.listReward.FirstOrDefault(x => x.vID == tempReward.vID);
                if (tempStored == null)
                {
                    return false;
                }
                tempReward.vCurrentPoint = tempStored.vCurrentPoint;
                tempReward.vPreviousPoint = tempStored.vPreviousPoint;
                data.listReward[data.listReward.IndexOf(tempStored)] = tempReward;
                return true;
            });
            addRoute("POST", "updateRewardAndRewardTranWs", 0, (a, b) => addRewardTran(readBody<rewardTran>(b)));
            addRoute("POST", "deleteRewardAndTransactionWs", 1, (a, b) =>
            {
                data.listRewardTran.RemoveAll(x => x.vID == decodeArg(a[0]));
                return data.listReward.RemoveAll(x => x.vID == decodeArg(a[0])) > 0;
            });

            addRoute("POST", "addNewRewardTranScanByCustomerWs", 0, (a, b) =>
            {
                data.listRewardTranScanByCustomer.Add(readBody<rewardTran>(b));
                return true;
            });
            addRoute("POST", "addRewardPointByScanQRCodeWs", 2, (a, b) => addRewardPointByScanQRCode(decodeArg(a[0]), decodeArg(a[1])));

            addRoute("POST", "updateRewardOneTimeCodeWs", 3, (a, b) =>
            {
                reward tempReward = data.getReward(decodeArg(a[0]));
                if (tempReward == null)
                {
                    return false;
                }
                string tempXml = tempReward.vXmlSetting;
                posCommonApi.updateAndAddFieldForXml(ref tempXml, "oneTimeCode", decodeArg(a[1]), false);
                posCommonApi.updateAndAddFieldForXml(ref tempXml, "oneTimeCodeCreatedTime", decodeDateArg(a[2]).ToString("o"), false);
                tempReward.vXmlSetting = tempXml;
                return true;
            });
            addRoute("GET", "getVerifyRewardOneTimeCodeWs", 3, (a, b) => getVerifyRewardOneTimeCode(decodeArg(a[0]), decodeArg(a[1]), decodeDateArg(a[2])));
        }

        // Adds the transaction and moves the card's points as its action says: "Return" and "Redim"
        // add them, "Voided" and "Sale" take them off; any other action, or no card, adds nothing.
        private bool addRewardTran(rewardTran initRewardTran)
        {
            reward tempReward = data.getReward(initRewardTran.vRewardID);
            int tempSign = initRewardTran.vTranAction == "Return" || initRewardTran.vTranAction == "Redim" ? 1
                : initRewardTran.vTranAction == "Voided" || initRewardTran.vTranAction == "Sale" ? -1 : 0;
            if (tempReward == null || tempSign == 0)
            {
                return false;
            }
            tempReward.vPreviousPoint = tempReward.vCurrentPoint;
            tempReward.vCurrentPoint = posCommonApi.myMathRound(tempReward.vCurrentPoint + tempSign * initRewardTran.vPoint, 2);
            initRewardTran.vLastUpdateTime = DateTime.Now;
            data.listRewardTran.Add(initRewardTran);
            return true;
        }

        private rewardTran buildRewardTran(reward initReward, string initTranAction, double initPoint, string initOrderID, string initRemark)
        {
            return new rewardTran
            {
                vID = posCommonApi.buildNewID("t"),
                vRewardID = initReward.vRewardID,
                vTranAction = initTranAction,
                vPoint = initPoint,
                vOrderID = initOrderID,
                vRemark = initRemark,
                vStoreID = data.store.vStoreID,
                vOperatorByName = "webOrder",
                vInvoiceTime = DateTime.Now
            };
        }

        // The code holds "...?data=" and the ID of a transaction the POS printed for the customer;
        // each code gives its points once, before it expires.
        private string addRewardPointByScanQRCode(string initRewardID, string initQRCodeData)
        {
            int tempIndex = initQRCodeData.IndexOf("?data=");
            string tempTranID = tempIndex < 0 ? "" : Uri.UnescapeDataString(initQRCodeData.Substring(tempIndex + "?data=".Length));
            rewardTran tempScan = data.listRewardTranScanByCustomer.FirstOrDefault(x => x.vID == tempTranID);
            reward tempReward = data.getReward(initRewardID);
            if (tempScan == null)
            {
                return "Invalid QR Code";
            }
            if (tempScan.vIntStatus == 1)
            {
                return "The QR code was used already.";
            }
            if (isDateSet(tempScan.vExpireDate) && tempScan.vExpireDate < DateTime.Now)
            {
                return "The QR code expired on " + tempScan.vExpireDate.ToShortDateString() + ".";
            }
            if (tempReward == null)
            {
                return "No reward card for " + initRewardID;
            }
            tempScan.vIntStatus = 1;
            addRewardTran(buildRewardTran(tempReward, "Redim", tempScan.vPoint, tempScan.vOrderID, "Scanned by customer"));
            return "Added " + tempScan.vPoint + " point(s). Total reward point(s): " + tempReward.vCurrentPoint;
        }

        // The card when the code and its time are the ones set for it; the code then is used up.
        private reward getVerifyRewardOneTimeCode(string initRewardID, string initOneTimeCode, DateTime initCreatedTime)
        {
            reward tempReward = data.getReward(initRewardID);
            if (tempReward == null || initOneTimeCode == "" || posCommonApi.getSingleTagXml(tempReward.vXmlSetting, "oneTimeCode") != initOneTimeCode
                || posCommonApi.getSingleTagXml(tempReward.vXmlSetting, "oneTimeCodeCreatedTime") != initCreatedTime.ToString("o"))
            {
                return new reward();
            }
            string tempXml = tempReward.vXmlSetting;
            posCommonApi.updateAndAddFieldForXml(ref tempXml, "oneTimeCode", "", false);
            tempReward.vXmlSetting = tempXml;
            return tempReward;
        }
    }
}

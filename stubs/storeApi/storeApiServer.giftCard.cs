// Stands in for the store's web API server: gift cards and their transactions, the e-gift cards
// the app's customers buy, own and pass on, the gift cards for sale and the POS's summaries.
using System;
using System.Collections.Generic;
using System.Linq;
using velmeTia;

namespace storeApi
{
    public partial class storeApiServer
    {
        private void addGiftCardRoutes()
        {
            addRoute("GET", "getListGiftCardSellInClientSideWs", 2, (a, b) => data.listGiftCardSell.Where(x => x.vActive && isOfStore(x.vStoreID, decodeArg(a[0]))
                && (!isDateSet(x.vExpireDate) || x.vExpireDate >= getStoreNow(decodeArg(a[1])))).OrderBy(x => x.vPosition).ToList());
            addRoute("GET", "getListEGiftCardWs", 3, (a, b) => data.listGiftCard.Where(x => isOfCustomer(getGiftCardOwner(x), decodeArg(a[0])) && isOfStore(x.vStoreID, decodeArg(a[1]))).ToList());
            addRoute("POST", "setIsAllowGiftCardTransferWs", 3, (a, b) =>
            {
                giftCard tempGiftCard = data.getGiftCard(decodeArg(a[0]));
                if (tempGiftCard == null || !isOfCustomer(getGiftCardOwner(tempGiftCard), decodeArg(a[1])))
                {
                    return false;
                }
                tempGiftCard.setIsAllowChangeNewOwner(bool.Parse(a[2]));
                return true;
            });
            addRoute("POST", "transferGiftCardOwnerWs", 3, (a, b) =>
            {
                giftCard tempGiftCard = data.getGiftCard(decodeArg(a[0]));
                if (tempGiftCard == null || !isOfCustomer(getGiftCardOwner(tempGiftCard), decodeArg(a[1])) || !tempGiftCard.getIsAllowChangeNewOwner())
                {
                    return false;
                }
                setGiftCardOwner(tempGiftCard, decodeArg(a[2]));
                tempGiftCard.setIsAllowChangeNewOwner(false);
                return true;
            });

            addRoute("GET", "isGiftCardExistWs", 1, (a, b) => data.getGiftCard(decodeArg(a[0])) != null);
            addRoute("GET", "getGiftcardWs", 1, (a, b) => data.getGiftCard(decodeArg(a[0])) ?? new giftCard());
            addRoute("GET", "getAllGiftcardWs", 2, (a, b) => getListByWhereClause(data.listGiftCard.Where(x => isOfStore(x.vStoreID, decodeArg(a[0]))), decodeArg(a[1])));
            addRoute("GET", "getAllGiftcardWs", 3, (a, b) => data.listGiftCard.Where(x => x.vIssueTime >= decodeDateArg(a[0]) && x.vIssueTime <= decodeDateArg(a[1])
                && isOfStore(x.vStoreID, decodeArg(a[2]))).ToList());
            addRoute("GET", "getGiftcardTranHistoryWs", 1, (a, b) => data.listGiftCardTran.Where(x => x.vGiftCardID == decodeArg(a[0])).OrderBy(x => x.vInvoiceTime).ToList());
            addRoute("GET", "getGiftcardTranOnlyWs", 2, (a, b) => data.listGiftCardTran.FirstOrDefault(x => x.vID == decodeArg(a[0])) ?? new giftCardTran());
            addRoute("GET", "getGiftcardTranSummaryWs", 5, (a, b) => getGiftCardTranInPeriod(a).OrderBy(x => x.vInvoiceTime).ToList());
            addRoute("POST", "addNewGiftCardAndTransactionWs", 0, (a, b) =>
            {
                giftCard tempGiftCard = readBody<giftCard>(b);
                if (data.getGiftCard(tempGiftCard.vID) != null)
                {
                    return false;
                }
                giftCardTran tempTran = tempGiftCard.vCurrentGiftCarddTran;
                tempTran.vLastUpdateTime = DateTime.Now;
                tempGiftCard.vCurrentGiftCarddTran = new giftCardTran();
                data.listGiftCard.Add(tempGiftCard);
                data.listGiftCardTran.Add(tempTran);
                return true;
            });
            addRoute("POST", "updateGiftCardAndAddTransactionWs", 0, (a, b) => addGiftCardTran(readBody<giftCardTran>(b)));
            addRoute("GET", "voidGiftCardTransactionOnlyWs", 1, (a, b) =>
            {
                giftCardTran tempTran = data.listGiftCardTran.FirstOrDefault(x => x.vID == decodeArg(a[0]));
                if (tempTran == null)
                {
                    return false;
                }
                tempTran.vTranAction = defineVariable.tranTypeCreditVoid;
                return true;
            });

            addRoute("GET", "getSumGiftCardSellAmountByPaymentSummaryWs", 7, (a, b) => getListByWhereClause(getGiftCardTranInPeriod(a), decodeArg(a[5]))
                .Where(x => isTranAction(x, "Issue", "Redim", "Return") && (decodeArg(a[6]) == "" || x.vPaymentType == decodeArg(a[6])))
                .GroupBy(x => x.vPaymentType).Select(x => new returnData
                {
                    vPaymentType = x.Key,
                    vCount = x.Count(),
                    vPurchaseAmount = x.Sum(y => (y.vTranAction == "Return" ? -1 : 1) * (y.vPurchaseAmount - y.vDiscountAmount)),
                    vDiscount = x.Sum(y => (y.vTranAction == "Return" ? -1 : 1) * y.vDiscountAmount)
                }).ToList());
            addRoute("GET", "getSumGiftCardTransactionTypeSummaryWs", 7, (a, b) => getGiftCardTranTotal(getListByWhereClause(getGiftCardTranInPeriod(a), decodeArg(a[6]))
                .Where(x => decodeArg(a[5]) == "" || x.vTranAction == decodeArg(a[5]))));
            addRoute("GET", "getSumGiftCardTransactionAddValueSummaryWs", 6, (a, b) => getGiftCardTranTotal(getListByWhereClause(getGiftCardTranInPeriod(a), decodeArg(a[5]))
                .Where(x => isTranAction(x, "Add", "Issue", "Redim"))));
            addRoute("GET", "getSumGiftCardTransactionRedeemOrMinusValueSummaryWs", 6, (a, b) => getGiftCardTranTotal(getListByWhereClause(getGiftCardTranInPeriod(a), decodeArg(a[5]))
                .Where(x => isTranAction(x, "Return", "Sale"))));
        }

        private IEnumerable<giftCardTran> getGiftCardTranInPeriod(string[] initArgs)
        {
            return getInPeriod(data.listGiftCardTran, initArgs, x => x.vInvoiceTime, x => x.vTerminal, x => x.vOperatorById, x => x.vStoreID);
        }

        private static bool isTranAction(giftCardTran initTran, params string[] initTranActions)
        {
            return initTranActions.Contains(initTran.vTranAction);
        }

        private static returnData getGiftCardTranTotal(IEnumerable<giftCardTran> initList)
        {
            return new returnData { vCount = initList.Count(), vPurchaseAmount = initList.Sum(x => x.vPurchaseAmount), vDiscount = initList.Sum(x => x.vDiscountAmount) };
        }

        // The app's customer who owns an e-gift card.
        private static string getGiftCardOwner(giftCard initGiftCard)
        {
            return posCommonApi.getSingleTagXml(initGiftCard.vXmlSetting, "customerID");
        }

        private static void setGiftCardOwner(giftCard initGiftCard, string initCustomerID)
        {
            string tempXml = initGiftCard.vXmlSetting;
            posCommonApi.updateAndAddFieldForXml(ref tempXml, "customerID", initCustomerID, false);
            initGiftCard.vXmlSetting = tempXml;
        }

        // Adds the transaction and moves the card's balance as its action says: "Sale" takes the
        // amount off when the balance holds it, "Return" and "Voided" take it off, "Redim" adds it
        // to the balance and the purchase; any other action, or no card, adds nothing.
        private bool addGiftCardTran(giftCardTran initTran)
        {
            giftCard tempGiftCard = data.getGiftCard(initTran.vGiftCardID);
            if (tempGiftCard == null || (initTran.vTranAction == "Sale" && tempGiftCard.vBalance < initTran.vPurchaseAmount))
            {
                return false;
            }
            if (initTran.vTranAction == "Sale" || initTran.vTranAction == "Return" || initTran.vTranAction == "Voided")
            {
                tempGiftCard.vLastBalance = tempGiftCard.vBalance;
                tempGiftCard.vBalance = posCommonApi.myMathRound(tempGiftCard.vBalance - initTran.vPurchaseAmount, 2);
            }
            else if (initTran.vTranAction == "Redim")
            {
                tempGiftCard.vLastBalance = tempGiftCard.vBalance;
                tempGiftCard.vBalance = posCommonApi.myMathRound(tempGiftCard.vBalance + initTran.vPurchaseAmount, 2);
                tempGiftCard.vPurchaseAmount = posCommonApi.myMathRound(tempGiftCard.vPurchaseAmount + initTran.vPurchaseAmount, 2);
            }
            else
            {
                return false;
            }
            initTran.vLastUpdateTime = DateTime.Now;
            data.listGiftCardTran.Add(initTran);
            return true;
        }

        // The e-gift cards an order bought ("eGiftCardSellOrder" in its web order note), owned by
        // the customer who paid.
        private void addEGiftCardOfOrder(order initOrder, string initLoginID, string initPaymentType)
        {
            string tempSellXml = posCommonApi.getSingleTagXml(initOrder.vWebOrderXmlNote, "eGiftCardSellOrder");
            giftCardSell tempSell = (giftCardSell)posCommonApi.deSerializeAnObject(tempSellXml, new giftCardSell());
            for (int i = 0; i < tempSell.vQty; i++)
            {
                giftCard tempGiftCard = new giftCard
                {
                    vID = posCommonApi.buildNewID("e"),
                    vPurchaseAmount = tempSell.vCardValue,
                    vBalance = tempSell.vCardValue,
                    vIssueTime = DateTime.Now,
                    vIssueByName = "webOrder",
                    vExpireTime = tempSell.vExpireDate,
                    vStoreID = data.store.vStoreID,
                    vType = tempSell.vType
                };
                setGiftCardOwner(tempGiftCard, initLoginID);
                data.listGiftCard.Add(tempGiftCard);
                data.listGiftCardTran.Add(new giftCardTran
                {
                    vID = posCommonApi.buildNewID("g"),
                    vGiftCardID = tempGiftCard.vID,
                    vOrderID = initOrder.vOrderID,
                    vOrderInvoiceNo = initOrder.vWebOrderInvoiceNo,
                    vPurchaseAmount = tempSell.vCardValue,
                    vDiscountAmount = tempSell.vDiscount,
                    vTranAction = "Issue",
                    vPaymentType = initPaymentType,
                    vOperatorByName = "webOrder",
                    vStoreID = data.store.vStoreID,
                    vInvoiceTime = DateTime.Now,
                    vLastUpdateTime = DateTime.Now
                });
            }
        }
    }
}

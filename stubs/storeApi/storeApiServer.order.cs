// Stands in for the store's web API server: web orders saved and paid (a card charged in real
// time goes through cardChargeGateway, an e-gift card pays from its balance), their invoice
// numbers, status and history, and the reward points they redeem and earn.
using System;
using System.Linq;
using velmeTia;

namespace storeApi
{
    public partial class storeApiServer
    {
        private void addOrderRoutes()
        {
            addRoute("POST", "saveWebOrderWs", 1, (a, b) => saveWebOrder(readBody<order>(b)));
            addRoute("POST", "payWebOrderWs", 2, (a, b) => payWebOrder(decodeArg(a[0]), readBody<order>(b)));
            addRoute("GET", "getOrderHistoryWs", 1, (a, b) => data.listOrder.Where(x => isOfCustomer(x.vCustomerID, decodeArg(a[0]))).OrderByDescending(x => x.vCheckInTime).ToList());
            addRoute("GET", "getWebOrderHistoryListOfOrderIDWs", 3, (a, b) => data.listOrder.Where(x => isOfCustomer(x.vCustomerID, decodeArg(a[0]))
                && x.vCheckInTime <= decodeDateArg(a[1]) && isOfStore(x.vStoreID, decodeArg(a[2]))).OrderByDescending(x => x.vCheckInTime).Select(x => x.vOrderID).ToList());
            addRoute("GET", "getWebOrderWs", 5, (a, b) => data.listOrder.FirstOrDefault(x => x.vOrderID == decodeArg(a[0]) && isOfStore(x.vStoreID, decodeArg(a[4]))) ?? new order());
            addRoute("GET", "getWebOrderPaymentStatusWs", 3, (a, b) => data.listOrder.FirstOrDefault(x => x.vOrderID == decodeArg(a[0]) && isOfCustomer(x.vCustomerID, decodeArg(a[1])))
                ?? new order { vErrorMsg = "No order " + decodeArg(a[0]) });
        }

        // Keeps the order; the points it asks to redeem ("tempParameterSetting" in its note) become
        // its coupon when the customer's card holds them.
        private order saveWebOrder(order initOrder)
        {
            if (initOrder.vOrderID == "")
            {
                initOrder.vOrderID = posCommonApi.buildNewID("w");
            }
            string tempSetting = posCommonApi.getSingleTagXml(initOrder.vXmlNote, "tempParameterSetting");
            double tempPointUse = posCommonApi.Val(posCommonApi.getSingleTagXml(tempSetting, "initPointUse"));
            if (tempPointUse > 0)
            {
                reward tempReward = data.getReward(posCommonApi.getSingleTagXml(tempSetting, "initCustomerID"));
                if (tempReward == null || tempReward.vCurrentPoint < tempPointUse)
                {
                    initOrder.vErrorMsg = "Not enough reward points.";
                    return initOrder;
                }
                initOrder.vRewardID = tempReward.vRewardID;
                initOrder.vCoupon = posCommonApi.Val(posCommonApi.getSingleTagXml(tempSetting, "initRedeemCouponAmt"));
                initOrder.vCouponRate = 0;
                initOrder.vIsCouponByPercent = false;
                initOrder.setCouponType((int)defineVariable.typeCoupon.rewardReedemCoupon);
                initOrder.setReedemPointForReward(tempPointUse);
                initOrder.calculateOrder();
            }
            data.listOrder.RemoveAll(x => x.vOrderID == initOrder.vOrderID);
            data.listOrder.Add(initOrder);
            return initOrder;
        }

        // The payment type is the "cardType" in the customer info's comment. An order that cannot
        // be paid comes back with its error message and is not kept.
        private order payWebOrder(string initLoginID, order initOrder)
        {
            string tempPaymentType = posCommonApi.getSingleTagXml(initOrder.vCustomerInfo.vComment, "cardType");
            bool tempIsChargeCard = takeOrderFunction.isCreditCard(tempPaymentType) && data.store.vIsRealTimeWebOrderPayment;
            reward tempReward = data.getReward(initLoginID);
            double tempPointUse = initOrder.getReedemPointForReward();
            giftCard tempGiftCard = tempPaymentType == "eGiftCard" ? data.getGiftCard(initOrder.vPaymentTypeID) : null;
            if (tempPointUse > 0 && (tempReward == null || tempReward.vCurrentPoint < tempPointUse))
            {
                initOrder.vHostResponseCodeWebOrder = 2;
                initOrder.vErrorMsg = "Not enough reward points for this order.";
                return initOrder;
            }
            if (tempPaymentType == "eGiftCard" && (tempGiftCard == null || !isOfCustomer(getGiftCardOwner(tempGiftCard), initLoginID)))
            {
                initOrder.vErrorMsg = "No eGiftCard " + initOrder.vPaymentTypeID;
                return initOrder;
            }
            if (tempGiftCard != null && tempGiftCard.vBalance < initOrder.vTotal)
            {
                initOrder.vErrorMsg = "The eGiftCard's balance " + tempGiftCard.vBalance.ToString("0.00") + " is less than the total.";
                return initOrder;
            }
            if (tempIsChargeCard)
            {
                initOrder.vErrorMsg = cardChargeGateway.charge(posCommonApi.getSingleTagXml(initOrder.vCustomerInfo.vComment, "cc"), initOrder.vTotal);
                if (initOrder.vErrorMsg != "")
                {
                    // A declined card: the app shows why at once and lets the customer pay another way.
                    initOrder.vHostResponseCodeWebOrder = 3;
                    return initOrder;
                }
            }

            if (initOrder.vOrderID == "")
            {
                initOrder.vOrderID = posCommonApi.buildNewID("w");
            }
            data.lastWebOrderInvoiceNo++;
            initOrder.vWebOrderInvoiceNo = data.lastWebOrderInvoiceNo;
            initOrder.vCustomerID = initLoginID;
            initOrder.vCheckInTime = DateTime.Now;
            initOrder.vIsPayByWebOrder = true;
            initOrder.vOrderStatus = tempIsChargeCard || tempGiftCard != null ? "Paid" : "Received";
            if (initOrder.vOrderStatus == "Paid")
            {
                initOrder.vPaidAmount = initOrder.vTotal;
                initOrder.vPaymentType = tempPaymentType;
            }
            if (tempGiftCard != null)
            {
                addGiftCardTran(new giftCardTran
                {
                    vID = posCommonApi.buildNewID("g"),
                    vGiftCardID = tempGiftCard.vID,
                    vOrderID = initOrder.vOrderID,
                    vOrderInvoiceNo = initOrder.vWebOrderInvoiceNo,
                    vPurchaseAmount = initOrder.vTotal,
                    vTranAction = "Sale",
                    vPaymentType = tempPaymentType,
                    vOperatorByName = "webOrder",
                    vStoreID = data.store.vStoreID,
                    vInvoiceTime = DateTime.Now
                });
            }
            bool tempIsSellEGiftCard = posCommonApi.getSingleTagXml(initOrder.vWebOrderXmlNote, "eGiftCardSellOrder") != "";
            if (tempIsSellEGiftCard)
            {
                addEGiftCardOfOrder(initOrder, initLoginID, tempPaymentType);
            }
            if (tempReward != null)
            {
                if (tempPointUse > 0)
                {
                    addRewardTran(buildRewardTran(tempReward, "Sale", tempPointUse, initOrder.vOrderID, "Redeemed for web order #" + initOrder.vWebOrderInvoiceNo));
                    initOrder.setIsReedemPointRewardAlready(true);
                }
                if (!tempIsSellEGiftCard && data.store.vIsUseRewardPointforWebOrder && !data.store.vDisableReward)
                {
                    addRewardTran(buildRewardTran(tempReward, "Redim", posCommonApi.myMathRound(initOrder.vSubTotal * (data.store.vIsDoubleRewardPoint ? 2 : 1), 2),
                        initOrder.vOrderID, "Earned with web order #" + initOrder.vWebOrderInvoiceNo));
                }
            }
            data.listOrder.RemoveAll(x => x.vOrderID == initOrder.vOrderID);
            data.listOrder.Add(initOrder);
            return initOrder;
        }
    }
}

/*
 * Handles item edits and checkout for the order detail page, all working on the shared
 * globalVariable.currentOrder. changeQtSelectItem and deleteCurrentSelectItem search the order's
 * dishes, and the sub-dishes inside each dish, by ID. They track already sent items through the
 * status strings "Sent", "ChangeQt", "Modify" and "Deleted", keeping the sent quantity in
 * vLastQuantity. payButton runs a chain of checks before pushing the payment confirm page, or a
 * login page through requestLogin when no one is logged in. setDeliveryFeeByMile stores its lookup
 * result in localDeliveryFeeStatus, where -1 and -2 mark failure, and payButton reads that value
 * back.
 */
using System;
using System.Threading.Tasks;
using Xamarin.Forms;
using velmeTia;

namespace solvaRa.Views {

    public partial class PageOrderDetail : ContentPage {

        /// <summary>
        /// Checks each dish and then that dish's sub-dishes, stopping at the first ID match.
        /// Returns true only when a match was changed. Returns false when the item is blocked, no
        /// ID matches, or a sent dish is not being increased.
        /// </summary>
        public async Task<bool> changeQtSelectItem(string initItemID, double initQuantity) {
            double requestedQuantity = initQuantity;
            string userID = defineVariable.currentUser.vID;
            bool isChanged = false;
            double oldQuantity = 0d;
            int dishCount = globalVariable.currentOrder.vDish.Count;
            for (int i = 0; i < dishCount; i++) {
                // Resets the request on each pass because the sub-dish rounding below overwrites
                // initQuantity for the current dish.
                initQuantity = requestedQuantity;
                orderDish dish = globalVariable.currentOrder.vDish[i];
                if (dish.vOrderDishID == initItemID) {
                    // Scale items can't be changed when the restaurant forbids deleting them.
                    if (defineVariable.restaurant.vDoNotAllowDeleteScaleItem && dish.vItemType == (int)defineVariable.itemType.scaleItem) {
                        await DisplayAlert(msgTheSystemDoesNotAllow, "", "Ok");
                        return false;
                    }
                    // A dish with a positive group discount that belongs to a buy-N-get-N-off
                    // offer can't be changed.
                    if (posCommonApi.Val(dish.getGroupDisc()) > 0d && dish.getBuyNGetNOffID() != "") {
                        await DisplayAlert(msgTheSystemDoesNotAllow, "", "Ok");
                        return false;
                    }
                    // A sent dish, or one whose last quantity already reaches the request, may
                    // only grow. For example, with quantity 2 and last quantity 0, a request of 3
                    // passes and a request of 1 returns false.
                    if (dish.vStatus == "Sent" || dish.vLastQuantity >= initQuantity) {
                        if (initQuantity > dish.vQuantity && initQuantity > dish.vLastQuantity) {
                            userID = defineVariable.currentUser.vID;
                        } else {
                            return false;
                        }
                    }
                    if (dish.vItemType != (int)defineVariable.itemType.scaleItem) {
                        // Non-scale quantities become whole numbers. Convert.ToInt32 rounds half
                        // to even, so 2.5 becomes 2, and 0.4 becomes 0, which is then raised to 1.
                        initQuantity = Convert.ToInt32(initQuantity);
                        if (initQuantity == 0d) {
                            initQuantity = 1d;
                        }
                    }
                    globalVariable.currentOrder.clearCurrentSelect();
                    // Keeps the unit price and scales the line total. For example, price 10 at
                    // quantity 2 changed to 3 gives 10 / 2 * 3 = 15.
                    dish.vPrice = dish.vPrice / dish.vQuantity * initQuantity;
                    // The first change to a sent dish saves the sent quantity, which the check
                    // above and a later delete compare against or restore.
                    if (dish.vStatus == "Sent") {
                        dish.vLastQuantity = dish.vQuantity;
                        dish.vStatus = "ChangeQt";
                    }
                    // Keeps the old quantity for the sub-dish scaling and for
                    // addAndRemoveDishAsSubDish.
                    oldQuantity = dish.vQuantity;
                    dish.vQuantity = initQuantity;
                    dish.vIsDisplaySelect = true;
                    dish.vIsCurrentSelect = true;
                    isChanged = true;
                    // Changed or modified sent dishes are also passed to changeQtForDeleteDish
                    // with the chosen user ID.
                    if (dish.vStatus == "ChangeQt" || dish.vStatus == "Modify") {
                        takeOrderFunction.changeQtForDeleteDish(globalVariable.currentOrder, dish, userID);
                    }
                    dish.vIsDisplaySelect = false;
                    double unitPrice = 0d;
                    // Sub-dishes scale with the dish while keeping their own unit price. For
                    // example, a sub-dish of quantity 2 on a dish going from 2 to 3 becomes 3.
                    for (int j = 0; j < dish.vSubDish.Count; j++) {
                        orderSubDish subDish = dish.vSubDish[j];
                        unitPrice = subDish.vPrice / subDish.vQuantity;
                        subDish.vQuantity = subDish.vQuantity / oldQuantity * initQuantity;
                        subDish.vPrice = unitPrice * subDish.vQuantity;
                    }
                    // Passes both the old and new quantities so the order can adjust entries tied
                    // to this dish.
                    globalVariable.currentOrder.addAndRemoveDishAsSubDish(dish.vOrderDishID, oldQuantity, initQuantity, userID);
                    return isChanged;
                }

                // Sub-dish requests are always made whole, with no exception for scale items.
                initQuantity = Convert.ToInt32(initQuantity);
                if (initQuantity == 0d) {
                    initQuantity = 1d;
                }
                int subDishCount = dish.vSubDish.Count;
                for (int j = 0; j < subDishCount; j++) {
                    orderSubDish subDish = dish.vSubDish[j];
                    if (subDish.vOrderSubDishID == initItemID) {
                        // Unlike dishes, a decrease is not rejected here. An increase is credited
                        // to the current user. Otherwise, if the current user lacks vDoDeleteDish,
                        // the temporary user's ID is used instead.
                        if (subDish.vStatus == "Sent" || subDish.vLastQuantity >= initQuantity) {
                            if (initQuantity > subDish.vQuantity && initQuantity > subDish.vLastQuantity) {
                                userID = defineVariable.currentUser.vID;
                            } else if (!defineVariable.currentUser.vDoDeleteDish) {
                                userID = defineVariable.tempCurrentUser.vID;
                            } else {
                                userID = defineVariable.currentUser.vID;
                            }
                        }
                        // The first change to a sent sub-dish marks it "Modify" and saves its sent
                        // quantity.
                        if (subDish.vStatus == "Sent") {
                            subDish.vStatus = "Modify";
                            subDish.vLastQuantity = subDish.vQuantity;
                        }
                        globalVariable.currentOrder.clearCurrentSelect();
                        subDish.vPrice = subDish.vPrice / subDish.vQuantity * initQuantity;
                        subDish.vQuantity = initQuantity;
                        // A sent parent dish becomes "Modify", with its quantity saved, unless the
                        // sub-dish is a discount item.
                        if (dish.vStatus == "Sent" && !takeOrderFunction.isDiscountItem(subDish.vItemID)) {
                            dish.vStatus = "Modify";
                            dish.vLastQuantity = dish.vQuantity;
                        }
                        subDish.vIsDisplaySelect = false;
                        // Selection is cleared again so that only this sub-dish ends up current.
                        globalVariable.currentOrder.clearCurrentSelect();
                        subDish.vIsCurrentSelect = true;
                        isChanged = true;
                        return isChanged;
                    }
                }
            }
            // Reached only when no dish or sub-dish has the ID.
            return false;
        }

        /// <summary>
        /// Removes the dish or sub-dish with the given ID from the live order and archives it in
        /// vDeletedDish or vDeletedSubDish. Returns false when nothing matches or a scale item is
        /// blocked. After a removal, any buy-N-get-N-off offer tied to the item is removed and
        /// recomputed.
        /// </summary>
        public async Task<bool> deleteCurrentSelectItem(string initDishID) {
            orderDish deletedDish = null;
            orderSubDish deletedSubDish = null;
            string userID = defineVariable.currentUser.vID;
            string deletedComment = "";
            string buyNGetNOffID = "";
            string groupDisc = "";
            bool isDeleted = false;
            int dishCount = globalVariable.currentOrder.vDish.Count;
            for (int i = 0; i < dishCount; i++) {
                if (globalVariable.currentOrder.vDish[i].vOrderDishID == initDishID) {
                    deletedDish = globalVariable.currentOrder.vDish[i];
                    if (defineVariable.restaurant.vDoNotAllowDeleteScaleItem && deletedDish.vItemType == (int)defineVariable.itemType.scaleItem) {
                        await DisplayAlert(msgTheSystemDoesNotAllow, "", "Ok");
                        return false;
                    }
                    // Items not in "Add" status get the reason from globleInputString appended to
                    // vComment inside deletedDish tags, plus a deleted flag. New items are only
                    // moved.
                    if (deletedDish.vStatus != "Add") {
                        deletedComment = "<deletedDish>" + globalVariable.globleInputString + "</deletedDish>";
                        deletedDish.vComment = deletedDish.vComment + deletedComment;
                        deletedDish.vDeletedStatus = 1;
                    }
                    // For changed or modified dishes, the sent quantity is restored before
                    // archiving. For example, a dish sent as 2, raised to 4, then deleted is
                    // recorded as 2.
                    if (deletedDish.vStatus == "ChangeQt") {
                        deletedDish.vQuantity = deletedDish.vLastQuantity;
                        deletedDish.vLastQuantity = 0d;
                        deletedDish.vChangeStatus = "Deleted";
                    } else if (deletedDish.vStatus == "Sent") {
                        deletedDish.vChangeStatus = "Deleted";
                    } else if (deletedDish.vStatus == "Modify") {
                        deletedDish.vQuantity = deletedDish.vLastQuantity;
                        deletedDish.vLastQuantity = 0d;
                        deletedDish.vChangeStatus = "Deleted";
                    }
                    deletedDish.vStatus = "Deleted";
                    deletedDish.vDeletedBy = userID;
                    // The dish is archived before RemoveAt(i). The break that follows keeps the
                    // cached dishCount from being used after the list shrinks.
                    globalVariable.currentOrder.vDeletedDish.Add(deletedDish);
                    globalVariable.currentOrder.vDish.RemoveAt(i);
                    // Entries tied to this dish get the same user and comment.
                    globalVariable.currentOrder.deleteDishAsSubDish(deletedDish.vOrderDishID, userID, deletedComment);
                    isDeleted = true;
                    // The offer and group keys are captured before leaving the loop, for the
                    // discount refresh below.
                    buyNGetNOffID = deletedDish.getBuyNGetNOffID();
                    groupDisc = deletedDish.getGroupDisc();
                    break;
                }
                int subDishCount = globalVariable.currentOrder.vDish[i].vSubDish.Count;
                for (int j = 0; j < subDishCount; j++) {
                    if (globalVariable.currentOrder.vDish[i].vSubDish[j].vOrderSubDishID == initDishID) {
                        deletedSubDish = globalVariable.currentOrder.vDish[i].vSubDish[j];
                        if (deletedSubDish.vStatus != "Add") {
                            // Unlike the dish case, the sub-dish comment also records the deleting
                            // user's ID.
                            deletedSubDish.vComment = deletedSubDish.vComment + "<deletedDish>" + globalVariable.globleInputString + "</deletedDish><deletedByID>" + userID + "</deletedByID>";
                            deletedSubDish.vDeletedStatus = 1;
                        }
                        deletedSubDish.vStatus = "Deleted";
                        globalVariable.currentOrder.vDeletedSubDish.Add(deletedSubDish);
                        globalVariable.currentOrder.vDish[i].vSubDish.RemoveAt(j);
                        isDeleted = true;
                        // Removing a non-discount sub-dish from a sent dish marks the parent
                        // "Modify" and saves its quantity.
                        if (globalVariable.currentOrder.vDish[i].vStatus == "Sent" && !takeOrderFunction.isDiscountItem(deletedSubDish.vItemID)) {
                            globalVariable.currentOrder.vDish[i].vStatus = "Modify";
                            globalVariable.currentOrder.vDish[i].vLastQuantity = globalVariable.currentOrder.vDish[i].vQuantity;
                        }
                        buyNGetNOffID = deletedSubDish.getBuyNGetNOffID();
                        groupDisc = deletedSubDish.getGroupDisc();
                        break;
                    }
                }
                // Leaves the outer loop once a sub-dish was removed, since index i may no longer
                // line up with the cached count.
                if (isDeleted) {
                    break;
                }
            }
            if (!isDeleted) {
                return false;
            }
            // With lowest-price auto discount on, offers are removed by group key and refreshed by
            // group. Otherwise they are removed by offer ID. Both refreshes pass the current-time
            // schedule setting.
            if (!string.IsNullOrEmpty(buyNGetNOffID)) {
                if (defineVariable.restaurant.vIsUseLowestPriceForAutoDiscount) {
                    takeOrderFunction.removeBuyNQtyGetNOffByGroup(ref globalVariable.currentOrder, groupDisc);
                    takeOrderFunction.refreshBuyNGetNOffByGroup(ref globalVariable.currentOrder, defineVariable.restaurant.vIsUseCurrentTimeForItemDiscountSchedule);
                } else {
                    takeOrderFunction.removeBuyNQtyGetNOff(ref globalVariable.currentOrder, buyNGetNOffID);
                    takeOrderFunction.refreshBuyNGetNOff(ref globalVariable.currentOrder, defineVariable.restaurant.vIsUseCurrentTimeForItemDiscountSchedule);
                }
            }
            return isDeleted;
        }

        private async void btnPayWCreditCard_Clicked(object sender, EventArgs e) {
            await payButton();
        }

        /// <summary>
        /// Checks run in order, and the first failure shows an alert and returns before the pay
        /// buttons are disabled.
        /// </summary>
        private async Task payButton() {
            if (globalVariable.currentOrder.vDish.Count == 0) {
                await DisplayAlert("No Order Item", "There is no order item", "Ok");
                return;
            }
            if (globalVariable.currentOrder.vTotal < 0d) {
                await DisplayAlert("Not Enough", "Please Place order more item(s)", "Ok");
                return;
            }
            // Reloads store data before the restaurant's tip minimum and delivery settings are
            // read.
            await globalVariable.loadStoreData();
            if (defineVariable.restaurant.vMiniTipReqiure > 0d && !(globalVariable.currentOrder.vTip >= defineVariable.restaurant.vMiniTipReqiure)) {
                await DisplayAlert("Require Minimum Tip", "Require Minimum Tip:" + posCommonApi.FormatCurrency(defineVariable.restaurant.vMiniTipReqiure), "Ok");
                return;
            }
            if (localDeliveryAddress.vID == "" && globalVariable.currentOrder.vOrderType == "Delivery") {
                await DisplayAlert("Require", "Delivery Address", "Ok");
                return;
            }
            // The coupon's size is added back, so a coupon can't push an order under the delivery
            // minimum. For example, a total of 18 with a coupon of -5 is compared as 23.
            if (globalVariable.currentOrder.vTotal + Math.Abs(globalVariable.currentOrder.vCoupon) < defineVariable.restaurant.vMiniWebOrderForDelivery && globalVariable.currentOrder.vOrderType == "Delivery") {
                await DisplayAlert("Delivery Minimum Order", "Delivery require minimun order:" + posCommonApi.FormatCurrency(defineVariable.restaurant.vMiniWebOrderForDelivery), "Ok");
                return;
            }
            if (defineVariable.restaurant.vIsUseDeliveryFeeByMile && globalVariable.currentOrder.vOrderType == "Delivery") {
                // A failed or out-of-area earlier result triggers one more lookup with messages
                // shown. Checkout stops if the status is still -1 or -2.
                if (localDeliveryFeeStatus == -1d || localDeliveryFeeStatus == -2d) {
                    await setDeliveryFeeByMile(localDeliveryAddress.getMapAddress(), true);
                }
                if (localDeliveryFeeStatus == -1d) {
                    return;
                }
                if (localDeliveryFeeStatus == -2d) {
                    return;
                }
            }
            globalVariable.currentOrder.restPartialPaymentAmount();
            // Both pay buttons stay disabled while payment or login is open. requestLogin
            // re-enables them only when login closes without a login ID.
            btnPayWCreditCard.IsEnabled = false;
            imgBtnConfirm.IsEnabled = false;
            if (globalVariable.globleLoginUserInfo.vLoginID != "") {
                if (string.IsNullOrEmpty(globalVariable.globleLoginUserInfo.vPhoneNo)) {
                    await DisplayAlert("Request Phone No", "Please update phone no in your profile", "Ok");
                    await Navigation.PushModalAsync(new PageUserProfile());
                    return;
                }
                Page paymentPage = new PagePaymentConfirm();
                await Navigation.PushAsync(paymentPage);
            } else {
                await requestLogin(0);
            }
        }

        /// <summary>
        /// Opens the login page modally and continues from its Disappearing event. Type 0 goes on
        /// to payment and type 1 to the address book. The handler does nothing while the page's
        /// BindingContext is null.
        /// </summary>
        private async Task requestLogin(int initType = 0) {
            Page tempPage = new PageLoginIn();
            tempPage.Disappearing += async (object sender2, EventArgs e2) => {
                if (initType == 0) {
                    if (tempPage.BindingContext == null) {
                        return;
                    }
                    if (globalVariable.globleLoginUserInfo.vLoginID != "") {
                        // For type 0, clearing BindingContext after a successful login makes any
                        // later Disappearing event return early.
                        tempPage.BindingContext = null;
                        if (string.IsNullOrEmpty(globalVariable.globleLoginUserInfo.vPhoneNo)) {
                            await DisplayAlert("Request Phone No", "Please update phone no in your profile", "Ok");
                            await Navigation.PushModalAsync(new PageUserProfile());
                            return;
                        }
                        // Waits 500 ms after the login page closes before pushing the payment
                        // page.
                        await Task.Delay(500);
                        Page paymentPage = new PagePaymentConfirm();
                        await Navigation.PushAsync(paymentPage);
                    } else {
                        btnPayWCreditCard.IsEnabled = true;
                        imgBtnConfirm.IsEnabled = true;
                    }
                } else if (initType == 1) {
                    if (tempPage.BindingContext == null) {
                        return;
                    }
                    if (globalVariable.globleLoginUserInfo.vLoginID != "") {
                        await Task.Delay(500);
                        await openAddressBook();
                    } else {
                        // A cancelled login from the address path re-enables only the delivery
                        // address button.
                        btnDeliveryAddress.IsEnabled = true;
                    }
                }
            };
            await Navigation.PushModalAsync(tempPage);
        }

        /// <summary>
        /// Sets the status to -1 first, so a skipped call or a failed lookup leaves payButton
        /// blocked. The service returns -1 when the distance can't be found, -2 for an area outside
        /// delivery, and the fee otherwise.
        /// </summary>
        private async Task setDeliveryFeeByMile(string initDestination, bool initIsShowMsg) {
            localDeliveryFeeStatus = -1d;
            if (defineVariable.restaurant.vIsUseDeliveryFeeByMile && globalVariable.currentOrder.vOrderType == "Delivery") {
                double deliveryFee = await globalVariable.posWcf.getDeliveryFeeByDistance(defineVariable.restaurant.getStoreMapAddress(), initDestination);
                localDeliveryFeeStatus = deliveryFee;
                if (deliveryFee == -1d) {
                    if (initIsShowMsg) {
                        await DisplayAlert("Delivery", "Failed to get distance. Please try it again", "Ok");
                    }
                    return;
                }
                if (deliveryFee == -2d) {
                    if (initIsShowMsg) {
                        await DisplayAlert("Delivery", "We do not delivery this area", "Ok");
                    }
                    return;
                }
                // When a distance fee applies, the minimum delivery amount is zeroed and the order
                // totals are recomputed with the new fee.
                globalVariable.currentOrder.vMiniDeliveryMoney = 0d;
                globalVariable.currentOrder.vDeliveryFee = deliveryFee;
                globalVariable.currentOrder.calculateOrder();
            }
        }
    }
}

/*
 * Builds the order detail page's two displayed lists from the shared current order and lets the
 * user change quantities. displayItemTodgOrderItem turns each dish into a name row, one row per
 * sub-dish and a quantity row, with category separator rows between groups, and then calls
 * displayOrderTotalDetail. displayOrderTotalDetail fills the totals list in a fixed order and
 * refreshes the note label and the cart button. OnAppearing runs initialSystemControl before the
 * first display, and initialSystemControl later refreshes the totals again once the delivery
 * address has been fetched in the background. The plus and minus handlers go through addRemoveItem
 * and then rebuild the whole display.
 */
using velmeTia;
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Threading.Tasks;
using Xamarin.Forms;
using Xamarin.Forms.Xaml;

namespace solvaRa.Views
{
    public partial class PageOrderDetail : ContentPage
    {
        /// <summary>
        /// Rebuilds listOrderDisplay from globalVariable.currentOrder.vDish. Each dish adds a bold
        /// name row, then one smaller row per sub-dish, then a quantity row, and category separator
        /// rows are inserted between groups. For categories A, A, B the rows are A1, A2,
        /// separator(A), B1, separator(B), with each dish's sub-dish and quantity rows following
        /// its name row. The totals list is rebuilt at the end by displayOrderTotalDetail.
        /// </summary>
        public void displayItemTodgOrderItem(bool initIsSelectLastRow = false)
        {
            // Any exception ends row building silently. displayOrderTotalDetail below still runs,
            // because it sits outside this try.
            try
            {
                // The list is rebuilt from empty on every call, so existing rows are never patched
                // in place.
                listOrderDisplay.Clear();
                // BeginRefresh sets the list view's refreshing state while rows are replaced. It
                // is paired with EndRefresh after the selection is set.
                lvOrderDetailDisplay.BeginRefresh();

                Xamarin.Forms.Color dishNotSendColor = (Xamarin.Forms.Color)App.Current.Resources["lableTextForeColor"];
                isStartCategory = false;

                // The order's calculation runs before any dish row or total is read.
                globalVariable.currentOrder.calculateOrder();

                // Holds the row to select afterward. It stays this blank row when no dish or
                // sub-dish is flagged vIsCurrentSelect.
                itemDisplay localCurObj = new itemDisplay();
                itemDisplay localCurObj2 = new itemDisplay();

                // The category of the group now being listed. It starts empty and takes the first
                // dish's category inside the loop.
                string localTempCat = "";
                string localCategory = "";
                bool localIsFreeItem = false;
                itemDisplay localNewRow = new itemDisplay();

                #region display dish
                for (int i = 0; i < globalVariable.currentOrder.vDish.Count; i++)
                {
                    // Reset for each dish, because getOrderDishNameForPrint only reports the
                    // free-item state through this ref argument.
                    localIsFreeItem = false;
                    localNewRow = new itemDisplay();
                    localNewRow.vIsVisibleButton = true;
                    // With dual names on, the text has two lines: the name in
                    // globalVariable.maskLang, then the name for language index 1. Both calls
                    // write localIsFreeItem, so the second call's value is the one checked below.
                    if (defineVariable.restaurant.vIsUseDualName == true)
                    {
                        localNewRow.vText = takeOrderFunction.getOrderDishNameForPrint(globalVariable.currentOrder.vDish[i], globalVariable.maskLang, ref localIsFreeItem);
                        localNewRow.vText = localNewRow.vText + System.Environment.NewLine + takeOrderFunction.getOrderDishNameForPrint(globalVariable.currentOrder.vDish[i], 1, ref localIsFreeItem);
                    }
                    else
                    {
                        localNewRow.vText = takeOrderFunction.getOrderDishNameForPrint(globalVariable.currentOrder.vDish[i], globalVariable.maskLang, ref localIsFreeItem);
                    }

                    // For a dish already sent, the print time and the adding employee are
                    // appended. A print time of 14:05 adds " [T=14:05] " and then the employee's
                    // name.
                    if (isShowDishSendTime == true && globalVariable.currentOrder.vDish[i].vStatus.ToString() == "Sent")
                    {
                        localNewRow.vText = localNewRow.vText + " [T=" + globalVariable.currentOrder.vDish[i].vPrintTime.ToString("HH:mm") + "] " +
                            " [Add By: " + takeOrderFunction.getEmployeeName(globalVariable.currentOrder.vDish[i].vAddBy, defineVariable.nameAction.firstAndInitalLastName) + "]";
                    }

                    // The price text is blank only when the name lookup marked the dish as free
                    // and its price is exactly 0. The quantity text is blank in both branches,
                    // because quantity gets its own row further down.
                    if (localIsFreeItem == true && globalVariable.currentOrder.vDish[i].vPrice == 0)
                    {
                        localNewRow.vStrQty = "";
                        localNewRow.vStrPrice = "";
                    }
                    else
                    {
                        localNewRow.vStrQty = "";
                        localNewRow.vStrPrice = takeOrderFunction.getPriceForDishPrint(globalVariable.currentOrder.vDish[i]);

                    }

                    localNewRow.vOrderDishID = globalVariable.currentOrder.vDish[i].vOrderDishID;

                    // If several rows are flagged current, the last one wins, since later
                    // assignments overwrite localCurObj.
                    if (globalVariable.currentOrder.vDish[i].vIsCurrentSelect == true)
                    {
                        localCurObj = localNewRow;
                    }

                    localCategory = globalVariable.currentOrder.vDish[i].vCategory;
                    // Fills localTempCat from the first dish so no separator appears before the
                    // first group. If the first dish's category is empty, the next non-empty
                    // category is adopted here instead of causing a separator.
                    if (string.IsNullOrEmpty(localTempCat) == true)
                    {
                        localTempCat = globalVariable.currentOrder.vDish[i].vCategory;
                    }

                    //List category line
                    if (localTempCat != localCategory)
                    {
                        //add category line sepearte
                        localCurObj2 = new itemDisplay();
                        localCurObj2.vIsVisibleButton = true;
                        // The separator text is the restaurant's separator string repeated via
                        // posCommonApi.strDup with a count of 20.
                        localCurObj2.vText = posCommonApi.strDup(20, defineVariable.restaurant.vSeperateDishLine);
                        localCurObj2.vCategoryLineID = localTempCat;
                        localCurObj2.vForegroundColorObject = dishNotSendKitchenColor;
                        localNewRow.vID = posCommonApi.buildNewID("r", "");
                        listOrderDisplay.Add(localCurObj2);

                        localTempCat = localCategory;
                    }

                    // Dish rows are coloured by send state: sent dishes get dishSendKitchenColor
                    // and all others get dishNotSendKitchenColor.
                    if (globalVariable.currentOrder.vDish[i].vStatus.ToString() == "Sent")
                    {
                        localNewRow.vForegroundColorObject = dishSendKitchenColor;
                    }
                    else
                    {
                        localNewRow.vForegroundColorObject = dishNotSendKitchenColor;
                    }

                    // vObjItem holds the dish itself. It is the object the row's buttons can pass
                    // on as CommandParameter, which minusButton and plusButton test for orderDish
                    // or orderSubDish.
                    localNewRow.vObjItem = globalVariable.currentOrder.vDish[i];
                    localNewRow.vID = globalVariable.currentOrder.vDish[i].vOrderDishID;

                    // Rows whose dish reports isSubDish have their button hidden, overriding the
                    // true set when the row was created.
                    if (globalVariable.currentOrder.vDish[i].isSubDish() == true)
                    {
                        localNewRow.vIsVisibleButton = false;
                    }

                    localNewRow.vFontSize = 16;
                    localNewRow.vFontAttributes = "Bold";
                    listOrderDisplay.Add(localNewRow);

                    #region Subdish 
                    // One row per sub-dish, directly under its parent dish's name row.
                    for (int j = 0; j < globalVariable.currentOrder.vDish[i].vSubDish.Count; j++)
                    {
                        localNewRow = new itemDisplay();
                        localNewRow.vStrQty = "";
                        // Same dual-name layout as the dish rows: first maskLang, then language
                        // index 1 on a second line.
                        if (defineVariable.restaurant.vIsUseDualName == true)
                        {
                            localNewRow.vText = takeOrderFunction.getSubDishQtAndNameForPrint(globalVariable.currentOrder.vDish[i].vSubDish[j], globalVariable.maskLang, true);
                            localNewRow.vText = localNewRow.vText + System.Environment.NewLine + takeOrderFunction.getSubDishQtAndNameForPrint(globalVariable.currentOrder.vDish[i].vSubDish[j], 1, true);
                        }
                        else
                        {
                            localNewRow.vText = takeOrderFunction.getSubDishQtAndNameForPrint(globalVariable.currentOrder.vDish[i].vSubDish[j], globalVariable.maskLang, true);
                        }

                        // Unlike dish rows, a sub-dish row always shows its price text, with no
                        // free-item check.
                        localNewRow.vStrPrice = takeOrderFunction.getStringForPrice(globalVariable.currentOrder.vDish[i].vSubDish[j].vPrice);
                        localNewRow.vOrderSubDishID = globalVariable.currentOrder.vDish[i].vSubDish[j].vOrderSubDishID;
                        localNewRow.vOrderDishID = globalVariable.currentOrder.vDish[i].vSubDish[j].vOrderDishID;
                        localNewRow.vID = globalVariable.currentOrder.vDish[i].vSubDish[j].vOrderSubDishID;

                        // A sub-dish flagged current also becomes the selection candidate. Because
                        // it is checked after its parent, it overrides a flagged parent dish.
                        if (globalVariable.currentOrder.vDish[i].vSubDish[j].vIsCurrentSelect == true)
                        {
                            localCurObj = localNewRow;
                        }

                        // The colour follows the parent dish's status, not the sub-dish's own, so
                        // sub-dish rows match the dish they belong to.
                        if (globalVariable.currentOrder.vDish[i].vStatus.ToString() == "Sent")
                        {
                            localNewRow.vForegroundColorObject = dishSendKitchenColor;
                        }
                        else
                        {
                            localNewRow.vForegroundColorObject = dishNotSendKitchenColor;
                        }


                        localNewRow.vObjItem = globalVariable.currentOrder.vDish[i].vSubDish[j];
                        localNewRow.vFontSize = 14;
                        listOrderDisplay.Add(localNewRow);

                        // Every displayed sub-dish has vIsDisplaySelect cleared as part of each
                        // rebuild.
                        globalVariable.currentOrder.vDish[i].vSubDish[j].vIsDisplaySelect = false;
                    }
                    #endregion

                    // The quantity row for the dish has empty text, the quantity in vText2 and
                    // vIsVisibleButton1 on. It points to the same dish in vObjItem and vID as the
                    // name row. It always uses the not-sent colour, whatever the dish status.
                    localNewRow = new itemDisplay();
                    localNewRow.vText = "";
                    localNewRow.vText2 = globalVariable.currentOrder.vDish[i].vQuantity.ToString();
                    localNewRow.vStrPrice = "";
                    localNewRow.vOrderDishID = globalVariable.currentOrder.vDish[i].vOrderDishID;
                    localNewRow.vObjItem = globalVariable.currentOrder.vDish[i];
                    localNewRow.vID = globalVariable.currentOrder.vDish[i].vOrderDishID;
                    localNewRow.vForegroundColorObject = dishNotSendKitchenColor;
                    localNewRow.vFontSize = 16;
                    localNewRow.vFontAttributes = "Bold";
                    localNewRow.vIsVisibleButton1 = true;
                    listOrderDisplay.Add(localNewRow);
                }
                #endregion

                //add line in the order
                if (string.IsNullOrEmpty(localTempCat) == false)
                {
                    //add category line sepearte
                    localCurObj2 = new itemDisplay();
                    localCurObj2.vIsVisibleButton = true;
                    localCurObj2.vText = posCommonApi.strDup(20, defineVariable.restaurant.vSeperateDishLine);
                    localCurObj2.vCategoryLineID = localTempCat;
                    localCurObj2.vForegroundColorObject = dishNotSendKitchenColor;
                    listOrderDisplay.Add(localCurObj2);

                    localTempCat = "";
                    localCategory = "";
                }

                try
                {
                    // Applies the chosen selection once all rows exist. Any failure in this
                    // assignment is ignored so that EndRefresh below still runs.
                    selectCurrentRowForDisplayOrderDetail = localCurObj;
                }
                catch (Exception ex) { }

                lvOrderDetailDisplay.EndRefresh();

            }
            catch (Exception ex) { }

            // The totals are refreshed after every rebuild of the dish list.
            displayOrderTotalDetail();
        }

        public void displayTotal()
        {

        }

        /// <summary>
        /// Sets lblNote to a timing line, then the restaurant location, then the customer's first
        /// remark when there is one.
        /// </summary>
        private void displayNote()
        {

            string localStrTemp = "";
            // Without a selected time the line reads "<order type> ASAP". With one, it shows the
            // weekday and a window from vAutoSendTime to 15 minutes later, so 18:30 gives a window
            // ending at 18:45.
            if (globalVariable.currentOrder.getIsUseSelectTimeForWebOrder() == false)
            {
                localStrTemp = takeOrderFunction.getOrderTypeName(globalVariable.currentOrder.vOrderType, globalVariable.maskLang) + " ASAP";
            }
            else
            {
                localStrTemp = takeOrderFunction.getOrderTypeName(globalVariable.currentOrder.vOrderType, globalVariable.maskLang)
                    + " " + globalVariable.currentOrder.vAutoSendTime.DayOfWeek.ToString()
                    + " @ " + posCommonApi.FormatDateTime(globalVariable.currentOrder.vAutoSendTime, posCommonApi.DateFormat.ShortTime)
                    + " - " + posCommonApi.FormatDateTime(globalVariable.currentOrder.vAutoSendTime.AddMinutes(15), posCommonApi.DateFormat.ShortTime);
            }

            // Appends a second line starting " at " followed by the restaurant's number, street
            // and city.
            localStrTemp = localStrTemp
                + System.Environment.NewLine + " at " + defineVariable.restaurant.vAddressNumber + " " + defineVariable.restaurant.vStreetName + "," + defineVariable.restaurant.vCity;

            string localRemark1 = globalVariable.currentOrder.vCustomerInfo.getRemark1();

            lblNote.Text = localStrTemp;

            // The remark is appended on its own line only when it is not the empty string.
            if (localRemark1 != "")
            {
                lblNote.Text = localStrTemp + System.Environment.NewLine + localRemark1;
            }

            lblNote.IsVisible = true;
        }

        /// <summary>
        /// Rebuilds listOrderTotalDisplay in this order: subtotal, discount, VIP discount, pre-tax
        /// coupon, taxed misc charge, delivery fee, tax rows, untaxed misc charge, tip, split
        /// amount, round-off, after-tax coupon, total. Each row except subtotal and total appears
        /// only when its amount or flag is set. It also updates the note and the cart count. It is
        /// called after each list rebuild and again after the background delivery fee update.
        /// </summary>
        public void displayOrderTotalDetail()
        {
            displayNote();

            // The list is cleared first so repeated calls never duplicate rows.
            listOrderTotalDisplay.Clear();

            itemDisplay localItem1 = new itemDisplay();

            localItem1 = new itemDisplay();
            localItem1.vText = msgSubtotal + ":";
            localItem1.vStrPrice = posCommonApi.FormatCurrency(globalVariable.currentOrder.vSubTotal);
            localItem1.vBackgroundColorObject = Color.Transparent;
            listOrderTotalDisplay.Add(localItem1);

            // A discount row appears only for a non-zero discount. Its label comes from the
            // discount type read from the order's vXmlNote.
            if (globalVariable.currentOrder.vDiscount != 0)
            {
                string localDiscountType = takeOrderFunction.getDiscountName(globalVariable.maskLang, takeOrderFunction.getDiscountType(globalVariable.currentOrder.vXmlNote));
                // Percent labels show the rate times 100 with two decimals. A vDiscountRate of 0.1
                // gives "10.00% " before the name, and the amount column shows vDiscount formatted
                // as currency.
                if (globalVariable.currentOrder.vIsDiscountByPercent == true)
                {
                    localItem1 = new itemDisplay();
                    localItem1.vText = (globalVariable.currentOrder.vDiscountRate * 100).ToString("0.00") + "% " + localDiscountType + ":";
                    localItem1.vStrPrice = posCommonApi.FormatCurrency(globalVariable.currentOrder.vDiscount);
                    localItem1.vBackgroundColorObject = Color.Transparent;
                    // Discount, VIP discount and coupon rows use localImportColor. Charges, fees,
                    // tax and tip rows keep the default colour.
                    localItem1.vForegroundColorObject = localImportColor;
                    listOrderTotalDisplay.Add(localItem1);
                }
                else
                {
                    localItem1 = new itemDisplay();
                    localItem1.vText = localDiscountType + ":";
                    localItem1.vStrPrice = posCommonApi.FormatCurrency(globalVariable.currentOrder.vDiscount);
                    localItem1.vBackgroundColorObject = Color.Transparent;
                    localItem1.vForegroundColorObject = localImportColor;
                    listOrderTotalDisplay.Add(localItem1);
                }
            }

            if (globalVariable.currentOrder.vVipDiscount != 0)
            {
                if (globalVariable.currentOrder.vIsVipByPercentage == true)
                {
                    localItem1 = new itemDisplay();
                    localItem1.vText = (globalVariable.currentOrder.vVipDiscountRate * 100).ToString("0.00") + "% " + msgVipDiscount + ":";
                    localItem1.vStrPrice = posCommonApi.FormatCurrency(globalVariable.currentOrder.vVipDiscount);
                    localItem1.vBackgroundColorObject = Color.Transparent;
                    localItem1.vForegroundColorObject = localImportColor;
                    listOrderTotalDisplay.Add(localItem1);
                }
                else
                {
                    localItem1 = new itemDisplay();

                    localItem1.vText = msgVipDiscount + ":";
                    localItem1.vStrPrice = posCommonApi.FormatCurrency(globalVariable.currentOrder.vVipDiscount);
                    localItem1.vBackgroundColorObject = Color.Transparent;
                    localItem1.vForegroundColorObject = localImportColor;
                    listOrderTotalDisplay.Add(localItem1);

                }
            }

            // Coupons are listed here only when vIsAfterTaxCouponDisc is false. The same coupon is
            // listed after the round-off row instead when it is true, so at most one coupon row
            // appears.
            if (globalVariable.currentOrder.vCoupon != 0
                && globalVariable.currentOrder.vIsAfterTaxCouponDisc == false)
            {
                string localDiscountTypeName = takeOrderFunction.getTypeCouponName(globalVariable.currentOrder.vXmlNote, globalVariable.currentOrder.getCouponType());

                if (globalVariable.currentOrder.vIsCouponByPercent == true)
                {
                    localItem1 = new itemDisplay();
                    localItem1.vText = (globalVariable.currentOrder.vCouponRate * 100).ToString("0.00") + "% " + localDiscountTypeName + ":";
                    localItem1.vStrPrice = posCommonApi.FormatCurrency(globalVariable.currentOrder.vCoupon);
                    localItem1.vBackgroundColorObject = Color.Transparent;
                    localItem1.vForegroundColorObject = localImportColor;
                    listOrderTotalDisplay.Add(localItem1);
                }
                else
                {
                    localItem1 = new itemDisplay();

                    localItem1.vText = localDiscountTypeName + ":";
                    localItem1.vStrPrice = posCommonApi.FormatCurrency(globalVariable.currentOrder.vCoupon);
                    localItem1.vBackgroundColorObject = Color.Transparent;
                    localItem1.vForegroundColorObject = localImportColor;
                    listOrderTotalDisplay.Add(localItem1);

                }
            }

            // The misc charge has two possible positions. When vDoNotIncludeTaxforMisCharge is
            // false it appears here, above the tax rows. When it is true it appears after them, in
            // the tax misc block.
            if (globalVariable.currentOrder.vMiscCharge != 0
                && globalVariable.currentOrder.vDoNotIncludeTaxforMisCharge == false)
            {
                if (globalVariable.currentOrder.vIsMiscChargeByPercent == true)
                {
                    localItem1 = new itemDisplay();
                    localItem1.vText = (globalVariable.currentOrder.vMiscChargeRate * 100).ToString("0.00") + "% " + takeOrderFunction.getMiscChargeName(globalVariable.maskLang) + ":";
                    localItem1.vStrPrice = posCommonApi.FormatCurrency(globalVariable.currentOrder.vMiscCharge);
                    localItem1.vBackgroundColorObject = Color.Transparent;
                    listOrderTotalDisplay.Add(localItem1);
                }
                else
                {
                    localItem1 = new itemDisplay();

                    localItem1.vText = takeOrderFunction.getMiscChargeName(globalVariable.maskLang) + ":";
                    localItem1.vStrPrice = posCommonApi.FormatCurrency(globalVariable.currentOrder.vMiscCharge);
                    localItem1.vBackgroundColorObject = Color.Transparent;
                    listOrderTotalDisplay.Add(localItem1);

                }
            }

            if (globalVariable.currentOrder.vDeliveryFee != 0)
            {
                localItem1 = new itemDisplay();

                localItem1.vText = msgDeliveryFee + ":";
                localItem1.vStrPrice = posCommonApi.FormatCurrency(globalVariable.currentOrder.vDeliveryFee);
                localItem1.vBackgroundColorObject = Color.Transparent;
                listOrderTotalDisplay.Add(localItem1);

            }

            //show tax
            if (globalVariable.currentOrder.vIsNoTax == true)
            {
                localItem1 = new itemDisplay();

                localItem1.vText = msgTax + ":";
                localItem1.vStrPrice = msgTaxExemption;
                localItem1.vBackgroundColorObject = Color.Transparent;
                listOrderTotalDisplay.Add(localItem1);
            }

            if (globalVariable.currentOrder.vTax != 0)
            {
                localItem1 = new itemDisplay();

                localItem1.vText = msgTax + ":";
                localItem1.vStrPrice = posCommonApi.FormatCurrency(globalVariable.currentOrder.vTax);
                localItem1.vBackgroundColorObject = Color.Transparent;
                listOrderTotalDisplay.Add(localItem1);
            }

            // This row depends only on the restaurant setting, not on the order's own tax values.
            if (defineVariable.restaurant.vIsShowTaxIsIncludeIt == true)
            {
                localItem1 = new itemDisplay();

                localItem1.vText = msgTax + ":";
                localItem1.vStrPrice = msgTaxIncluded;
                localItem1.vBackgroundColorObject = Color.Transparent;
                listOrderTotalDisplay.Add(localItem1);
            }

            //tax misc
            if (globalVariable.currentOrder.vMiscCharge != 0
                && globalVariable.currentOrder.vDoNotIncludeTaxforMisCharge == true)
            {
                if (globalVariable.currentOrder.vIsMiscChargeByPercent == true)
                {
                    localItem1 = new itemDisplay();
                    localItem1.vText = (globalVariable.currentOrder.vMiscChargeRate * 100).ToString("0.00") + "% " + takeOrderFunction.getMiscChargeName(globalVariable.maskLang) + ":";
                    localItem1.vStrPrice = posCommonApi.FormatCurrency(globalVariable.currentOrder.vMiscCharge);
                    localItem1.vBackgroundColorObject = Color.Transparent;
                    listOrderTotalDisplay.Add(localItem1);
                }
                else
                {
                    localItem1 = new itemDisplay();

                    localItem1.vText = takeOrderFunction.getMiscChargeName(globalVariable.maskLang) + ":";
                    localItem1.vStrPrice = posCommonApi.FormatCurrency(globalVariable.currentOrder.vMiscCharge);
                    localItem1.vBackgroundColorObject = Color.Transparent;
                    listOrderTotalDisplay.Add(localItem1);

                }
            }

            if (globalVariable.currentOrder.vTip != 0)
            {
                if (globalVariable.currentOrder.vIsTipByPercent == true)
                {
                    localItem1 = new itemDisplay();

                    localItem1.vText = (globalVariable.currentOrder.vTipRate * 100).ToString("0.00") + "% " + msgTip + ":";
                    localItem1.vStrPrice = posCommonApi.FormatCurrency(globalVariable.currentOrder.vTip);
                    localItem1.vBackgroundColorObject = Color.Transparent;
                    listOrderTotalDisplay.Add(localItem1);
                }
                else
                {
                    localItem1 = new itemDisplay();

                    localItem1.vText = msgTip + ":";
                    localItem1.vStrPrice = posCommonApi.FormatCurrency(globalVariable.currentOrder.vTip);
                    localItem1.vBackgroundColorObject = Color.Transparent;
                    listOrderTotalDisplay.Add(localItem1);

                }
            }

            // A split amount row appears only when the order carries a non-zero vSplitAmount.
            if (globalVariable.currentOrder.vSplitAmount != 0)
            {
                localItem1 = new itemDisplay();

                localItem1.vText = msgSplitAmount + ":";
                localItem1.vStrPrice = posCommonApi.FormatCurrency(globalVariable.currentOrder.vSplitAmount);
                localItem1.vBackgroundColorObject = Color.Transparent;
                listOrderTotalDisplay.Add(localItem1);
            }

            if (globalVariable.currentOrder.vRoundOffMoney != 0)
            {
                localItem1 = new itemDisplay();

                localItem1.vText = msgRoundOffAmount + ":";
                localItem1.vStrPrice = posCommonApi.FormatCurrency(globalVariable.currentOrder.vRoundOffMoney);
                localItem1.vBackgroundColorObject = Color.Transparent;
                listOrderTotalDisplay.Add(localItem1);
            }

            //coupon
            if (globalVariable.currentOrder.vCoupon != 0
                && globalVariable.currentOrder.vIsAfterTaxCouponDisc == true)
            {
                string localDiscountTypeName = takeOrderFunction.getTypeCouponName(globalVariable.currentOrder.vXmlNote, globalVariable.currentOrder.getCouponType());

                if (globalVariable.currentOrder.vIsCouponByPercent == true)
                {
                    localItem1 = new itemDisplay();
                    localItem1.vText = (globalVariable.currentOrder.vCouponRate * 100).ToString("0.00") + "% " + localDiscountTypeName + ":";
                    localItem1.vStrPrice = posCommonApi.FormatCurrency(globalVariable.currentOrder.vCoupon);
                    localItem1.vBackgroundColorObject = Color.Transparent;
                    localItem1.vForegroundColorObject = localImportColor;
                    listOrderTotalDisplay.Add(localItem1);
                }
                else
                {
                    localItem1 = new itemDisplay();

                    localItem1.vText = localDiscountTypeName + ":";
                    localItem1.vStrPrice = posCommonApi.FormatCurrency(globalVariable.currentOrder.vCoupon);
                    localItem1.vBackgroundColorObject = Color.Transparent;
                    localItem1.vForegroundColorObject = localImportColor;
                    listOrderTotalDisplay.Add(localItem1);

                }
            }

            //total amount
            localItem1 = new itemDisplay();

            // The total row is always added, even when it is zero.
            localItem1.vText = msgTotal + ":";
            localItem1.vStrPrice = posCommonApi.FormatCurrency(globalVariable.currentOrder.vTotal);
            localItem1.vBackgroundColorObject = Color.Transparent;
            listOrderTotalDisplay.Add(localItem1);


            //show cart information
            localConfirmImgButton.vText = "Cart (" + globalVariable.currentOrder.vTotalOrderDishCount + ")";
            imgBtnConfirm.setData(localConfirmImgButton);

        }


        /// <summary>
        /// Each time the page appears, an expired order is reported and the page returns to the
        /// root. Otherwise the controls are set up and the order is drawn.
        /// </summary>
        protected async override void OnAppearing()
        {
            base.OnAppearing();
            // Clears the shared back-button lock flag on every appearance.
            globalVariable.globleIsDisableBackButton = false;

            //check if this order is expire
            if (takeOrderFunction.isOrderExpire(globalVariable.currentOrder, DateTime.Now, globalVariable.globleNHourOrderExpire) == true)
            {
                await DisplayAlert("Expired", "The order was expired", "Ok");
                await Navigation.PopToRootAsync();
                return;
            }

            // An order with an empty vOrderID is not displayed and the page pops to the root.
            // There is no return here, so the tab bar and button lines below still run.
            if (globalVariable.currentOrder.vOrderID == "")
            {
                await Navigation.PopToRootAsync();
            }
            else
            {
                // initialSystemControl must run before displayItemTodgOrderItem so that the cart
                // button data already has its image when the totals update its text.
                initialSystemControl();
                displayItemTodgOrderItem();
            }

            Shell.SetTabBarIsVisible(this, false);
            btnPayWCreditCard.IsEnabled = true;
            imgBtnConfirm.IsEnabled = true;
        }

        /// <summary>
        /// Fills the go-back and cart button data, sets which buttons and panels are visible from
        /// restaurant settings and the order type, and then starts a background fetch of the
        /// delivery address.
        /// </summary>
        private void initialSystemControl()
        {
            // An exception while filling the button data is ignored, and the visibility settings
            // below still apply.
            try
            {
                //show System Button
                localGoBackImgButton.vText = "Go Back";
                localGoBackImgButton.vIsShowText = defineVariable.restaurant.vClientMobileSystemButtonIsShowText;
                localGoBackImgButton.vUrlImage = "goBack.png";
                imgBtnGoBack.setData(localGoBackImgButton);

                localConfirmImgButton.vText = "Cart";
                localConfirmImgButton.vIsShowText = defineVariable.restaurant.vClientMobileSystemButtonIsShowText;
                localConfirmImgButton.vUrlImage = "cart.png";
                imgBtnConfirm.setData(localConfirmImgButton);

            }
            catch (Exception ex) { }

            // The tip button is hidden when the restaurant setting vNoTipSettingCreditCardTran is
            // on.
            if (defineVariable.restaurant.vNoTipSettingCreditCardTran == true)
            {
                btnTip.IsVisible = false;
            }
            else
            {
                btnTip.IsVisible = true;
            }

            //check is use Coupon for web order
            if (defineVariable.restaurant.vIsUseCouponWebOrder == true)
            {
                btnCoupon.IsVisible = true;
            }
            else
            {
                btnCoupon.IsVisible = false;
            }

            //Use Reward Point for Redeem?
            if (defineVariable.restaurant.vIsUseRewardPointforWebOrder == true)
            {
                btnUseRewardForRedeem.IsVisible = true;
            }
            else
            {
                btnUseRewardForRedeem.IsVisible = false;
            }

            // The delivery address panel is shown only for orders of type "Delivery".
            if (globalVariable.currentOrder.vOrderType == "Delivery")
            {
                sLDeliveryAddress.IsVisible = true;
            }
            else
            {
                sLDeliveryAddress.IsVisible = false;
            }

            // An order with tables shows guest count and table name, for example "Guest(s):2
            // Table:" followed by the table name. Otherwise the order type picks the matching
            // optional label. When that label is empty, sLTableInfo keeps whatever visibility it
            // already had. Only an order type not covered here hides it explicitly.
            if (globalVariable.currentOrder.vTables != "")
            {
                lblTableInfoAndGuestNo.Text = "Guest(s):" + globalVariable.currentOrder.vGuestNo.ToString() + " Table:"
                    + takeOrderFunction.getTableName(globalVariable.currentOrder.vTables);

                sLTableInfo.IsVisible = true;
            }
            else if (globalVariable.currentOrder.vOrderType == "PickUp")
            {
                string localTypeName = globalVariable.currentOrder.getPickupOptional1();

                if (localTypeName != "")
                {
                    lblTableInfoAndGuestNo.Text = localTypeName;
                    sLTableInfo.IsVisible = true;
                }
            }
            else if (globalVariable.currentOrder.vOrderType == "Delivery")
            {
                string localTypeName = globalVariable.currentOrder.getDeliveryOptional1();

                if (localTypeName != "")
                {

                    lblTableInfoAndGuestNo.Text = localTypeName;
                    sLTableInfo.IsVisible = true;
                }
            }
            else if (globalVariable.currentOrder.vOrderType == "Stay")
            {
                string localTypeName = globalVariable.currentOrder.getStayOptional1();


                if (localTypeName != "")
                {
                    lblTableInfoAndGuestNo.Text = localTypeName;

                    sLTableInfo.IsVisible = true;
                }
            }
            else
            {
                sLTableInfo.IsVisible = false;
            }
            // This runs off the UI thread and is not awaited, so OnAppearing continues and draws
            // the order before the fee is known. The address is fetched for the logged-in user
            // whatever the order type.
            Task.Run(async () =>
            {
                //get address and calc delivery fee
                localDeliveryAddress = await globalVariable.posWcf.getDefaultDeliveryAddress(globalVariable.globleLoginUserInfo.vLoginID);

                await setDeliveryFeeByMile(localDeliveryAddress.getMapAddress(), false);

                // Control updates are sent back to the main thread because Xamarin.Forms views
                // must be changed there. The totals are redrawn so the fee set by
                // setDeliveryFeeByMile appears.
                Device.BeginInvokeOnMainThread(() =>
                {
                    btnDeliveryAddress.Text = localDeliveryAddress.ToString();
                    displayOrderTotalDetail();
                });
            });
        }

        private async void btnMinus_Clicked(object sender, EventArgs e)
        {
            await minusButton(sender);
        }

        /// <summary>
        /// Lowers the quantity of the dish or sub-dish carried in the tapped button's
        /// CommandParameter, rechecks free-item eligibility and redraws. The list is disabled
        /// meanwhile so further taps cannot start while the change is in progress.
        /// </summary>
        private async Task minusButton(object sender)
        {
            lvOrderDetailDisplay.IsEnabled = false;

            ImageButton localButton = (ImageButton)sender;

            // A dish is identified by vOrderDishID and a sub-dish by vOrderSubDishID. Any other
            // parameter type changes nothing, but the list is still redrawn.
            if (localButton.CommandParameter is orderDish)
            {
                orderDish localOrderDish = (orderDish)localButton.CommandParameter;
                await addRemoveItem(true, localOrderDish.vOrderDishID, localOrderDish.vQuantity);
            }
            else if (localButton.CommandParameter is orderSubDish)
            {
                orderSubDish localOrderDish = (orderSubDish)localButton.CommandParameter;
                await addRemoveItem(true, localOrderDish.vOrderSubDishID, localOrderDish.vQuantity);
            }

            // Only after a decrease is free-item eligibility checked again. When the order no
            // longer qualifies after recalculation, its free coupon item is removed.
            if (globalVariable.currentOrder.getFreeItemEligibleAmountForOrder() > 0)
            {
                globalVariable.currentOrder.calculateOrder();
                if (takeOrderFunction.isFreeItemEligibleForOrder(globalVariable.currentOrder, globalVariable.currentOrder.getFreeItemEligibleAmountForOrder()) == false)
                {
                    //not get free items
                    globalVariable.currentOrder.removeFreeCouponItem();
                }
            }

            displayItemTodgOrderItem();
            lvOrderDetailDisplay.IsEnabled = true;
        }

        private async void btnPlus_Clicked(object sender, EventArgs e)
        {
            await plusButton(sender);
        }

        /// <summary>
        /// Raises the quantity of the tapped dish or sub-dish and redraws. A dish for which
        /// isFreeCouponItem returns true cannot be increased.
        /// </summary>
        private async Task plusButton(object sender)
        {
            lvOrderDetailDisplay.IsEnabled = false;

            ImageButton localButton = (ImageButton)sender;

            if (localButton.CommandParameter is orderDish)
            {
                orderDish localOrderDish = (orderDish)localButton.CommandParameter;
                // For a free coupon item the alert is shown and the list is re-enabled before
                // returning, because the normal re-enable at the end is skipped.
                if (localOrderDish.isFreeCouponItem() == true)
                {
                    await DisplayAlert("Not Allow", "Not Allow", "Ok");
                    lvOrderDetailDisplay.IsEnabled = true;
                    return;
                }
                await addRemoveItem(false, localOrderDish.vOrderDishID, localOrderDish.vQuantity);
            }
            else if (localButton.CommandParameter is orderSubDish)
            {
                orderSubDish localOrderDish = (orderSubDish)localButton.CommandParameter;
                await addRemoveItem(false, localOrderDish.vOrderSubDishID, localOrderDish.vQuantity);
            }

            displayItemTodgOrderItem();
            lvOrderDetailDisplay.IsEnabled = true;
        }

        /// <summary>
        /// Changes an item's quantity by one. It returns false only for the quantity -1. Every
        /// other quantity returns true, including an empty ID, which changes nothing.
        /// </summary>
        public async Task<bool> addRemoveItem(bool initIsRemove, string initID, double initQty)
        {
            double localCurrentQty = initQty;
            // A quantity of -1 marks a fixed item that is neither added to nor removed.
            if (localCurrentQty == -1)
            {
                //this is a fixed item and void remove or add
                return false;
            }

            if (initID != "")
            {
                if (initIsRemove == true)
                {
                    localCurrentQty = localCurrentQty - 1;
                }
                else
                {
                    localCurrentQty = localCurrentQty + 1;
                }

                // A result of zero or less deletes the item; otherwise the new quantity is set.
                // Removing from quantity 1 gives 0 and deletes it, and adding to 3 sets 4 through
                // changeQtSelectItem.
                if (localCurrentQty <= 0)
                {
                    //delete the item
                    await deleteCurrentSelectItem(initID);
                }
                else
                {
                    await changeQtSelectItem(initID, localCurrentQty);
                }

            }
            return true;
        }

    }
}

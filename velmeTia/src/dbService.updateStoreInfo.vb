' Writes every column of one storeInfo row back to the database from a storeInfo object, and
' reports whether exactly one row changed. updateStoreInfo builds a single UPDATE statement with
' positional ? markers. It then adds one parameter per marker, in the same order, from the
' object's fields. Next it opens the connection, passes the command through
' qualifyParameterDBCommand and executes it. The row is chosen by the object's ID, and also by a
' caller-supplied store ID when one is given. Errors are reported through displayError rather than
' thrown, so the caller sees only a True or False result.
Partial Public Class dbService



    ''' <summary>
    ''' Returns True only when the statement affects exactly one row. Zero rows or any exception
    ''' gives False; zero rows means no row has the ID, or the row with that ID has a different
    ''' storeID. When initStoreID is non-empty it narrows the match. When it is left at the default
    ''' empty string, ID alone decides which row is updated.
    ''' </summary>
    Function updateStoreInfo(ByVal initStoreInfo As storeInfo, Optional ByVal initStoreID As String = "") As Boolean
        'generate sql statement
        Dim bolSuccess As Boolean
        ' The statement text is built up with a StringBuilder in pieces and assigned to Cmd only
        ' after every parameter has been added.
        Dim sqlStr As New Text.StringBuilder
        Dim Cn As System.Data.Common.DbConnection
        Dim Cmd As System.Data.Common.DbCommand
        ' State records the connection state before this method opens anything, so the Finally
        ' block can tell whether this method opened the connection and must close it.
        Dim State As ConnectionState


        ' The method creates its own connection from DBfactory with rstConString on each call
        ' rather than reusing one held by the class.
        Cn = DBfactory.CreateConnection
        Cn.ConnectionString = rstConString
        Cmd = Cn.CreateCommand
        Cmd.CommandType = CommandType.Text
        Cmd.Connection = Cn
        ' The ? markers are positional, not named. Each marker is filled by the parameter at the
        ' same position in Cmd's parameter list. The column order in these appends and the order
        ' of the cmdParameterAdd calls below must stay in step, so adding, removing or moving a
        ' column means editing both places identically.
        sqlStr.Append("UPDATE [restaurantPos].[dbo].[storeInfo]")
        sqlStr.Append(" SET [storeName] =? ,[title] =? ,[addressNumber] = ?,[streetName] = ?")
        sqlStr.Append(" ,[address1] =? ,[address2] = ? , [city] = ? ,[zipCode] = ?,[state] =?,[phone1] = ?")
        sqlStr.Append(" ,[phone2] = ?,[fax1] = ?,[fax2] = ?,[openTime] = ? ,[openHours] = ?,[lunchTime] = ?")
        sqlStr.Append(" ,discountByPercent = ? ,[tipByPercent]= ?,[miniDelivery]= ?,[deliveryFee]= ?,[taxRate] = ? ")
        sqlStr.Append(" ,[isDeliveryPrintPacking] = ? ,[isPickUpPrintPacking] = ?  ,[isStayPrintPacking] = ?")
        sqlStr.Append(" ,[isToGoPrintPacking] = ?,[isDineInPrintPacking] = ? ,[isBarInPrintPacking] = ?")
        sqlStr.Append(",[isDeliveryPrintCheck] =? ,[isPickUpPrintCheck] = ? ,[isStayPrintCheck] =?")
        sqlStr.Append(",[isToGoPrintCheck] = ? ,[isDineInPrintCheck] = ?  ,[isBarInPrintCheck] = ? ,[isPrintAfterPay] =?")
        sqlStr.Append(",[taxForStay] = ?,[taxForToGo] = ?,[taxForDelivery] = ?")
        sqlStr.Append(",[taxForPickUp] = ?,[taxForDineIn] = ?,[taxForBar] = ?,[numberOfGuestForAutoTip]= ?,[isEnableAutoTip] = ?")
        sqlStr.Append(",[isAutoPrinCoupon] = ?,[isDoubleRewardPoint] = ?,[rewardPointReachAt] = ?,[couponOrderAmountReachAt] = ?")
        sqlStr.Append(",[orderAmountConvertCouponAmountByPercentage] = ?,[rewardConvertRate] = ?,[numOfDaysCouponExpire] = ?,[couponNote] = ?")
        sqlStr.Append(",[receiptNote] = ?,[enableFingerPrint] = ? ,[isShowMenuNo] = ?,[dishName1FontSize]=?,[subDishName1FontSize] = ?,[dishName2FontSize] = ?,[subDishName2FontSize] = ? ,[itemDiscSch] = ?,[xmlSetting] = ?")
        sqlStr.Append(",[isByPosition] =? ,[isByPositionForName2Only] = ? ,[isRequestTaxIfOrderFoodInBar] = ? ,[TaxRateIfRequestTaxForBar] =?")
        sqlStr.Append(",[isDeliveryPrintKitchen] = ?,[isPickUpPrintKitchen] = ?,[isStayPrintKitchen] = ?,[isToGoPrintKitchen] =?")
        sqlStr.Append(",[isDineInPrintKitchen] = ?,[isBarInPrintKitchen] = ?")
        sqlStr.Append(",[sendBeforeNMinuteForAutoSendOrder] = ? ,[afterNMinutesShowWarningForTable] = ?")
        sqlStr.Append(",[isRoundOffForTotal] =?,[isShowTaxIsIncludeIt] = ? ,[isRequireSignInTimeCardBeforeWorking] =?  ,[numOfMinsForScreenSaver] =?,[numOfReceipt] = ?,[isPrintSingleDish]=?,[numOfItemPopAlpha]=?")
        sqlStr.Append(",[isUseCreditCardCompany] = ?,[chargeProMachineNameOrIP] =?,[chargeProPorts] = ? ,[chargeServerID] =?,[doNotAutoGoBackDish]=? ,[onlyShowAddressForDelivery] = ? ,[storeTitleFontSize] =?,[isPrintBriefReceipt] = ?")
        ' storeID is one of the SET columns, so the row's stored store ID is overwritten with the
        ' object's vStoreID. Meanwhile the WHERE clause may filter on the caller's initStoreID.
        ' For example, initStoreID "A" with vStoreID "B" matches the row filed under "A" and
        ' leaves it under "B".
        sqlStr.Append(",[isStayPrintCallingNo] = ?,[isToGoPrintCallingNo] = ?, [printBarCodeOnButtom] = ?,[printBarCodeOnTop] = ?,[myMailInfo]= ?,[noOrderTableColor] =?,[storeID]=?,[lastUpdateTime]=?")
        sqlStr.Append(",[maxInvoiceNo] = ?,[isUseRestInvoiceNo] = ? ,[isRoundOffAmount] = ?,[isAutoMiscCharge] = ?,[numberOfGuestForAutoMiscCharge] = ?,[autoMiscChargeRate] = ?,[doNotIncludeTaxforMisCharge] = ?,[sqlSettingForCMS] = ?,[sqlSettingForGift] = ?,[sqlSettingForReward] = ?")
        sqlStr.Append(",[lastSynTime] = ?,[cmsSiteKey] = ?,[cmsSiteCode] = ?")
        ' The target row is picked by ID, and the ID is sent as a string parameter, not a number.
        sqlStr.Append("  WHERE ID = ?")
        ' The extra condition is appended only for a non-empty initStoreID. The matching test
        ' before the last parameter must use the same condition, or the marker count and parameter
        ' count will differ.
        If initStoreID <> "" Then
            sqlStr.Append("  and storeID = ?")
        End If


        ' The names passed here act only as labels, since binding follows the order of addition.
        ' Each call therefore sits at the position of its column in the SET list above.
        cmdParameterAdd("@storeName", DbType.String, initStoreInfo.vStoreName, Cmd)
        cmdParameterAdd("@title", DbType.String, initStoreInfo.vTitle, Cmd)
        cmdParameterAdd("@addressNumber", DbType.String, initStoreInfo.vAddressNumber, Cmd)
        cmdParameterAdd("@streetName", DbType.String, initStoreInfo.vStreetName, Cmd)
        cmdParameterAdd("@address1", DbType.String, initStoreInfo.vAddress1, Cmd)
        cmdParameterAdd("@address2", DbType.String, initStoreInfo.vAddress2, Cmd)
        cmdParameterAdd("@city", DbType.String, initStoreInfo.vCity, Cmd)
        cmdParameterAdd("@zipCode", DbType.String, initStoreInfo.vZipCode, Cmd)
        cmdParameterAdd("@state", DbType.String, initStoreInfo.vState, Cmd)
        cmdParameterAdd("@phone1", DbType.String, initStoreInfo.vPhone1, Cmd)
        cmdParameterAdd("@phone2", DbType.String, initStoreInfo.vPhone2, Cmd)
        cmdParameterAdd("@fax1", DbType.String, initStoreInfo.vFax1, Cmd)
        cmdParameterAdd("@fax2", DbType.String, initStoreInfo.vFax2, Cmd)
        ' openTime, openHours and lunchTime are all sent as DateTime values, including openHours.
        cmdParameterAdd("@openTime", DbType.DateTime, initStoreInfo.vOpentTime, Cmd)
        cmdParameterAdd("@openHours", DbType.DateTime, initStoreInfo.vOpenHours, Cmd)
        cmdParameterAdd("@lunchTime", DbType.DateTime, initStoreInfo.vLunchTime, Cmd)
        ' Percentages, amounts and rates such as discount, tip, minimum delivery, fee and tax are
        ' typed Double.
        cmdParameterAdd("@discountByPercent", DbType.Double, initStoreInfo.vDiscountByPercent, Cmd)
        cmdParameterAdd("@tipByPercent", DbType.Double, initStoreInfo.vTipByPercent, Cmd)
        cmdParameterAdd("@miniDelivery", DbType.Double, initStoreInfo.vMiniDelivery, Cmd)
        cmdParameterAdd("@deliveryFee", DbType.Double, initStoreInfo.vDeliveryFee, Cmd)
        cmdParameterAdd("@taxRate", DbType.Double, initStoreInfo.vTaxRate, Cmd)
        cmdParameterAdd("@isDeliveryPrintPacking", DbType.Boolean, initStoreInfo.vIsDeliveryPrintPacking, Cmd)
        cmdParameterAdd("@isPickUpPrintPacking", DbType.Boolean, initStoreInfo.vIsPickUpPrintPacking, Cmd)
        cmdParameterAdd("@isStayPrintPacking", DbType.Boolean, initStoreInfo.vIsStayPrintPacking, Cmd)
        cmdParameterAdd("@isToGoPrintPacking", DbType.Boolean, initStoreInfo.vIsToGoPrintPacking, Cmd)
        cmdParameterAdd("@isDineInPrintPacking", DbType.Boolean, initStoreInfo.vIsDineInPrintPacking, Cmd)
        cmdParameterAdd("@isBarInPrintPacking", DbType.Boolean, initStoreInfo.vIsBarInPrintPacking, Cmd)
        cmdParameterAdd("@isDeliveryPrintCheck", DbType.Boolean, initStoreInfo.vIsDeliveryPrintCheck, Cmd)
        cmdParameterAdd("@isPickUpPrintCheck", DbType.Boolean, initStoreInfo.vIsPickUpPrintCheck, Cmd)
        cmdParameterAdd("@isStayPrintCheck", DbType.Boolean, initStoreInfo.vIsStayPrintCheck, Cmd)
        cmdParameterAdd("@isToGoPrintCheck", DbType.Boolean, initStoreInfo.vIsToGoPrintCheck, Cmd)
        cmdParameterAdd("@isDineInPrintCheck", DbType.Boolean, initStoreInfo.vIsDineInPrintCheck, Cmd)
        cmdParameterAdd("@isBarInPrintCheck", DbType.Boolean, initStoreInfo.vIsBarInPrintCheck, Cmd)
        cmdParameterAdd("@isPrintAfterPay", DbType.Boolean, initStoreInfo.vIsPrintAfterPay, Cmd)
        cmdParameterAdd("@taxForStay", DbType.Double, initStoreInfo.vTaxForStay, Cmd)
        cmdParameterAdd("@taxForToGo", DbType.Double, initStoreInfo.vTaxForToGo, Cmd)
        cmdParameterAdd("@taxForDelivery", DbType.Double, initStoreInfo.vTaxForDelivery, Cmd)
        cmdParameterAdd("@taxForPickUp", DbType.Double, initStoreInfo.vTaxForPickUp, Cmd)
        cmdParameterAdd("@taxForDineIn", DbType.Double, initStoreInfo.vTaxForDineIn, Cmd)
        cmdParameterAdd("@taxForBar", DbType.Double, initStoreInfo.vTaxForBar, Cmd)
        ' Guest counts, day counts, font sizes and receipt counts are typed Int32. The caller's
        ' object must hold values that fit that type.
        cmdParameterAdd("@numberOfGuestForAutoTip", DbType.Int32, initStoreInfo.vNumberOfGuestAutoTip, Cmd)
        cmdParameterAdd("@isEnableAutoTip", DbType.Boolean, initStoreInfo.vIsEnableAutoTip, Cmd)
        cmdParameterAdd("@isAutoPrinCoupon", DbType.Boolean, initStoreInfo.vIsAutoPrintCoupon, Cmd)
        cmdParameterAdd("@isDoubleRewardPoint", DbType.Boolean, initStoreInfo.vIsDoubleRewardPoint, Cmd)
        cmdParameterAdd("@rewardPointReachAt", DbType.Double, initStoreInfo.vRewardPointReachAt, Cmd)
        cmdParameterAdd("@couponOrderAmountReachAt", DbType.Double, initStoreInfo.vCouponOrderAmountReachAt, Cmd)
        cmdParameterAdd("@orderAmountConvertCouponAmountByPercentage", DbType.Double, initStoreInfo.vOrderAmountConvertCouponAmountByPercentage, Cmd)
        cmdParameterAdd("@rewardConvertRate", DbType.Double, initStoreInfo.vRewardConvertRate, Cmd)
        cmdParameterAdd("@numOfDaysCouponExpire", DbType.Int32, initStoreInfo.vNumOfDaysCouponExpire, Cmd)
        cmdParameterAdd("@couponNote", DbType.String, initStoreInfo.vCouponNote, Cmd)
        cmdParameterAdd("@receiptNote", DbType.String, initStoreInfo.vReceiptNote, Cmd)
        cmdParameterAdd("@enableFingerPrint", DbType.Boolean, initStoreInfo.vEnableFingerPrint, Cmd)
        cmdParameterAdd("@isShowMenuNo", DbType.Boolean, initStoreInfo.vIsShowMenuNo, Cmd)
        cmdParameterAdd("@dishName1FontSize", DbType.Int32, initStoreInfo.vDishName1FontSize, Cmd)
        cmdParameterAdd("@subDishName1FontSize", DbType.Int32, initStoreInfo.vSubDishName1FontSize, Cmd)
        cmdParameterAdd("@dishName2FontSize", DbType.Int32, initStoreInfo.vDishName2FontSize, Cmd)
        cmdParameterAdd("@subDishName2FontSize", DbType.Int32, initStoreInfo.vSubDishName2FontSize, Cmd)
        cmdParameterAdd("@itemDiscSch", DbType.String, initStoreInfo.vitemDiscSche, Cmd)
        cmdParameterAdd("@xmlSetting", DbType.String, initStoreInfo.vXmlSetting, Cmd)
        cmdParameterAdd("@isByPosition", DbType.Boolean, initStoreInfo.vIsByPosition, Cmd)
        cmdParameterAdd("@isByPositionForName2Only", DbType.Boolean, initStoreInfo.vIsByPositionForName2Only, Cmd)
        cmdParameterAdd("@isRequestTaxIfOrderFoodInBar", DbType.Boolean, initStoreInfo.vIsRequestTaxIfOrderFoodInBar, Cmd)
        cmdParameterAdd("@TaxRateIfRequestTaxForBar", DbType.Double, initStoreInfo.vTaxRateIfRequestTaxForBar, Cmd)
        cmdParameterAdd("@isDeliveryPrintKitchen", DbType.Boolean, initStoreInfo.vIsDeliveryPrintKitchen, Cmd)
        cmdParameterAdd("@isPickUpPrintKitchen", DbType.Boolean, initStoreInfo.vIsPickUpPrintKitchen, Cmd)
        cmdParameterAdd("@isStayPrintKitchen", DbType.Boolean, initStoreInfo.vIsStayPrintKitchen, Cmd)
        cmdParameterAdd("@isToGoPrintKitchen", DbType.Boolean, initStoreInfo.vIsToGoPrintKitchen, Cmd)
        cmdParameterAdd("@isDineInPrintKitchen", DbType.Boolean, initStoreInfo.vIsDineInPrintKitchen, Cmd)
        cmdParameterAdd("@isBarInPrintKitchen", DbType.Boolean, initStoreInfo.vIsBarInPrintKitchen, Cmd)
        ' These minute settings, like numOfMinsForScreenSaver further down, are typed Double
        ' rather than Int32.
        cmdParameterAdd("@sendBeforeNMinuteForAutoSendOrder", DbType.Double, initStoreInfo.vSendBeforeNMinuteForAutoSendOrder, Cmd)
        cmdParameterAdd("@afterNMinutesShowWarningForTable", DbType.Double, initStoreInfo.vAfterNMinutesShowWarningForTable, Cmd)
        cmdParameterAdd("@isRoundOffForTotal", DbType.Boolean, initStoreInfo.vIsRoundOffForTotal, Cmd)
        cmdParameterAdd("@isShowTaxIsIncludeIt", DbType.Boolean, initStoreInfo.vIsShowTaxIsIncludeIt, Cmd)
        cmdParameterAdd("@isRequireSignInTimeCardBeforeWorking", DbType.Boolean, initStoreInfo.vIsRequireSignInTimeCardBeforeWorking, Cmd)
        cmdParameterAdd("@numOfMinsForScreenSaver", DbType.Double, initStoreInfo.vNumOfMinsForScreenSaver, Cmd)
        cmdParameterAdd("@numOfReceipt", DbType.Int32, initStoreInfo.vNumOfReceipt, Cmd)
        cmdParameterAdd("@isPrintSingleDish", DbType.Boolean, initStoreInfo.vIsPrintSingleDish, Cmd)
        cmdParameterAdd("@numOfItemPopAlpha", DbType.Int32, initStoreInfo.vNumOfItemPopApha, Cmd)
        cmdParameterAdd("@isUseCreditCardCompany", DbType.Boolean, initStoreInfo.vIsUseCreditCardCompany, Cmd)
        cmdParameterAdd("@chargeProMachineNameOrIP", DbType.String, initStoreInfo.vChargeProMachineNameOrIP, Cmd)
        cmdParameterAdd("@chargeProPorts", DbType.String, initStoreInfo.vChargeProPorts, Cmd)
        cmdParameterAdd("@chargeServerID", DbType.String, initStoreInfo.vChargeServerID, Cmd)
        cmdParameterAdd("@doNotAutoGoBackDish", DbType.Boolean, initStoreInfo.vDoNotAutoGoBackDish, Cmd)
        cmdParameterAdd("@onlyShowAddressForDelivery", DbType.Boolean, initStoreInfo.vOnlyShowAddressForDelivery, Cmd)
        cmdParameterAdd("@storeTitleFontSize", DbType.Int32, initStoreInfo.vStoreTitleFontSize, Cmd)
        cmdParameterAdd("@isPrintBriefReceipt", DbType.Boolean, initStoreInfo.vIsPrintBriefReceipt, Cmd)
        cmdParameterAdd("@isStayPrintCallingNo", DbType.Boolean, initStoreInfo.vIsStayPrintCallingNo, Cmd)
        cmdParameterAdd("@isToGoPrintCallingNo", DbType.Boolean, initStoreInfo.visToGoPrintCallingNo, Cmd)
        cmdParameterAdd("@printBarCodeOnButtom", DbType.Boolean, initStoreInfo.vPrintBarCodeOnButtom, Cmd)
        cmdParameterAdd("@printBarCodeOnTop", DbType.Boolean, initStoreInfo.vPrintBarCodeOnTop, Cmd)
        ' myMailInfo is the only value read through getMyMailInfo rather than a v-prefixed field.
        ' Whatever that member returns is stored as text.
        cmdParameterAdd("@myMailInfo", DbType.String, initStoreInfo.getMyMailInfo, Cmd)
        cmdParameterAdd("@noOrderTableColor", DbType.String, initStoreInfo.vNoOrderTableColor, Cmd)
        cmdParameterAdd("@storeID", DbType.String, initStoreInfo.vStoreID, Cmd)
        ' lastUpdateTime takes the local clock at the moment of the call rather than a value from
        ' the object. Each execution stamps the row with the current time, even when the other
        ' values are unchanged.
        cmdParameterAdd("@lastUpdateTime", DbType.DateTime, Date.Now, Cmd)
        ' maxInvoiceNo is sent as Double even though it is a count-like setting.
        cmdParameterAdd("@maxInvoiceNo", DbType.Double, initStoreInfo.vMaxInvoiceNo, Cmd)
        cmdParameterAdd("@isUseRestInvoiceNo", DbType.Boolean, initStoreInfo.vIsUseRestInvoiceNo, Cmd)
        cmdParameterAdd("@isRoundOffAmount", DbType.Boolean, initStoreInfo.vIsRoundOffAmount, Cmd)
        cmdParameterAdd("@isAutoMiscCharge", DbType.Boolean, initStoreInfo.vIsAutoMiscCharge, Cmd)
        cmdParameterAdd("@numberOfGuestForAutoMiscCharge", DbType.Int32, initStoreInfo.vNumberOfGuestForAutoMiscCharge, Cmd)
        cmdParameterAdd("@autoMiscChargeRate", DbType.Double, initStoreInfo.vAutoMiscChargeRate, Cmd)
        cmdParameterAdd("@doNotIncludeTaxforMisCharge", DbType.Boolean, initStoreInfo.vDoNotIncludeTaxforMisCharge, Cmd)
        cmdParameterAdd("@sqlSettingForCMS", DbType.String, initStoreInfo.vSqlSettingForCMS, Cmd)
        cmdParameterAdd("@sqlSettingForGift", DbType.String, initStoreInfo.vSqlSettingForGift, Cmd)
        cmdParameterAdd("@sqlSettingForReward", DbType.String, initStoreInfo.vSqlSettingForReward, Cmd)
        ' lastSynTime, by contrast, is copied from the object, so saving here does not advance it.
        cmdParameterAdd("@lastSynTime", DbType.DateTime, initStoreInfo.vLastSynTime, Cmd)
        cmdParameterAdd("@cmsSiteKey", DbType.String, initStoreInfo.vCmsSiteKey, Cmd)
        cmdParameterAdd("@cmsSiteCode", DbType.String, initStoreInfo.vCmsSiteCode, Cmd)
        ' @ID fills the WHERE ID marker and is the 108th parameter added. It must stay after every
        ' SET-list parameter for the positional binding to line up.
        cmdParameterAdd("@ID", DbType.String, initStoreInfo.vID, Cmd)
        If initStoreID <> "" Then
            ' This is the 109th parameter. Its name differs from @storeID, but binding is by
            ' position, so it fills the trailing "and storeID = ?" marker with the caller's value,
            ' not the object's.
            cmdParameterAdd("@storeID1", DbType.String, initStoreID, Cmd)
        End If


        ' The command text is assigned only now, once all parameters exist. Nothing reaches the
        ' database until ExecuteNonQuery.
        Cmd.CommandText = sqlStr.ToString
        ' Cn was just created and never opened, so State is normally Closed here.
        State = Cn.State
        Try
            ' The connection is opened only when it is closed, so a connection already open is
            ' used as it is.
            If Cn.State = ConnectionState.Closed Then
                Cn.Open()
            End If
            ' qualifyParameterDBCommand runs after the connection is open and right before
            ' execution. Whatever it does to Cmd therefore sees the final text and the full
            ' parameter list.
            qualifyParameterDBCommand(Cmd)
            ' ExecuteNonQuery returns the count of affected rows, and only exactly 1 counts as
            ' success. If two rows share the ID, both are changed but the method still returns
            ' False.
            If Cmd.ExecuteNonQuery = 1 Then
                bolSuccess = True
            Else
                bolSuccess = False
            End If
        Catch ex As Exception
            ' Any exception from opening, preparing or executing lands here and sets the result to
            ' False.
            bolSuccess = False
            ' The exception goes to displayError with the sql error type and is not rethrown. The
            ' caller learns of it only through the False return value.
            displayError(ex, defineVariable.errorType.sql, True, "", True)
        Finally
            ' The connection is closed only if it was closed before this method opened it. For the
            ' connection created above, that is the usual case. This runs whether the update
            ' succeeded, affected the wrong number of rows, or threw.
            If State = ConnectionState.Closed Then
                Cn.Close()
            End If
        End Try
        ' The value returned is the one set by the row-count test or by the Catch block. No other
        ' path assigns it.
        Return bolSuccess
    End Function

End Class

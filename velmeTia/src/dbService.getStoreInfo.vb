Imports System.Text
Imports Microsoft.VisualBasic.FileIO
Imports Newtonsoft.Json


Partial Public Class dbService

    ''' <summary>
    ''' Loads one storeInfo row into a new storeInfo object, copying both its columns and the
    ''' options stored in its xmlSetting column. A non-empty initStoreID selects the row by storeID;
    ''' an empty argument selects the row whose ID is '1'. Every fallback value below is applied
    ''' inside the read loop, so when no row matches, the object carries only the defaults storeInfo
    ''' sets itself. Any exception not caught by an inner Try is passed to displayError and then
    ''' swallowed. The caller always gets an object back and cannot tell a full load from one that
    ''' stopped partway.
    ''' </summary>
    Public Function getStoreInfo(Optional initStoreID As String = "") As storeInfo
        ' The SQL text is built here and copied into the command once, after the branch below
        ' picks one of its two fixed statements. Nothing else is appended, so the command always
        ' carries exactly one SELECT against the storeInfo table.
        Dim strSQL As New StringBuilder
        ' This object is created before any database work and is the value returned on every path:
        ' a row that loads fully, a row that stops partway, no row at all, or a failed connection.
        ' Whatever its constructor sets is the baseline that every skipped field falls back to.
        Dim currentStoreInfo As New storeInfo
        ' A new connection and command are built on every call; nothing is shared between calls.
        Dim conn As Common.DbConnection = DBfactory.CreateConnection
        ' The connection string is read from rstConString at the moment of the call. A change to
        ' that value takes effect on the next call to this method and does not affect a load
        ' already in progress.
        conn.ConnectionString = rstConString
        ' The command is created from the same factory-made connection, so its provider type
        ' matches both the connection and the parameter that cmdParameterAdd attaches to it
        ' further down.
        Dim cmd As Common.DbCommand = conn.CreateCommand
        ' Text means the statement built above is sent as SQL. It is not looked up as the name of
        ' a stored procedure.
        cmd.CommandType = CommandType.Text
        cmd.Connection = conn
        ' In Visual Basic, Nothing compares equal to "", so passing Nothing also takes the ID =
        ' '1' branch.
        If initStoreID <> "" Then
            ' There is no ORDER BY, so if several rows share a storeID the server chooses which
            ' one Top 1 returns.
            strSQL.Append(" SELECT Top 1 * FROM [restaurantPos].[dbo].[storeInfo] ")
            ' The storeID is bound as a parameter rather than joined into the SQL text.
            strSQL.Append(" where storeID = ? ")
            ' The statement uses a positional ? while the parameter is named @storeID. Under
            ' positional binding, the order of the parameters on cmd is what pairs the value with
            ' the placeholder. Any further ? added to this WHERE clause needs its own
            ' cmdParameterAdd call, placed in the same order as the placeholders in the text.
            cmdParameterAdd("@storeID", DbType.String, initStoreID, cmd)
        Else
            ' The ID is a fixed literal on this branch, so no parameter is added.
            strSQL.Append(" SELECT Top 1 * FROM [restaurantPos].[dbo].[storeInfo] Where ID = '1'")
        End If

        ' The text is set before the connection opens and before qualifyParameterDBCommand runs,
        ' so that call sees the final SQL and its parameter.
        cmd.CommandText = strSQL.ToString
        ' Captured before Open so that Finally closes the connection only if it was closed when
        ' this method started.
        Dim org_state As ConnectionState = conn.State
        ' The reader is declared without a value and is assigned only when ExecuteReader returns.
        ' If Open or qualifyParameterDBCommand fails, no reader is ever created.
        Dim dr As Common.DbDataReader
        ' Everything that touches the database sits inside this Try: opening, preparing,
        ' executing, and every column read that has no inner Try of its own. An exception from any
        ' of these skips the rest of the loop and goes straight to the outer Catch.
        Try
            ' The connection is created a few statements earlier in this same call. Its state is
            ' therefore Closed at this point, and in practice Open always runs.
            If conn.State = ConnectionState.Closed Then
                ' An unreachable server or an unusable rstConString surfaces here. The exception
                ' goes to the outer Catch, and the caller receives a storeInfo that holds only its
                ' constructor defaults.
                conn.Open()
            End If

            ' Runs once both the text and the parameter are in place, just before execution.
            qualifyParameterDBCommand(cmd)
            ' CommandBehavior.Default does not close the connection when the reader closes, which
            ' is why Finally closes it explicitly.
            dr = cmd.ExecuteReader(CommandBehavior.Default)

            ' Because of Top 1, this loop runs at most once. All fallbacks live inside the loop.
            ' An empty result therefore returns a storeInfo with none of them applied, for example
            ' an empty printing font name instead of "Terminal".
            Do While dr.Read
                ' Inside this With block every leading dot refers to currentStoreInfo. That
                ' includes the .vXmlSetting argument passed to each tag read, so the XML settings
                ' are parsed from the property set earlier in the loop, never from the reader
                ' directly.
                With currentStoreInfo
                    ' ToString turns the ID into text whatever its column type, so a numeric ID of
                    ' 1 is stored as "1". That matches the quoted '1' used by the default query
                    ' branch.
                    .vID = dr("ID").ToString
                    ' The title, name and address columns go through mySecurity.Decrypt. The phone
                    ' and fax columns below are taken as stored. Any code that writes this table
                    ' must treat the same columns the same way for the values to read back
                    ' unchanged.
                    .vTitle = mySecurity.Decrypt(dr("title").ToString)
                    ' Each encrypted column is converted to text before Decrypt sees it, so a NULL
                    ' column reaches Decrypt as an empty string. An exception thrown by Decrypt is
                    ' not caught inside the loop. It ends the load here, before any setting
                    ' further down is read.
                    .vStoreName = mySecurity.Decrypt(dr("storeName").ToString)
                    ' The address is split across separate columns (number, street, two free
                    ' lines, city, state and zip), and each one is decrypted on its own. This
                    ' method does not build a combined address from them.
                    .vAddressNumber = mySecurity.Decrypt(dr("addressNumber").ToString)
                    .vStreetName = mySecurity.Decrypt(dr("streetName").ToString)
                    .vAddress1 = mySecurity.Decrypt(dr("address1").ToString)
                    .vAddress2 = mySecurity.Decrypt(dr("address2").ToString)
                    .vCity = mySecurity.Decrypt(dr("city").ToString)
                    .vState = mySecurity.Decrypt(dr("state").ToString)
                    ' The zip code is kept as the decrypted string rather than converted to a
                    ' number, so leading zeros in the decrypted text are preserved.
                    .vZipCode = mySecurity.Decrypt(dr("zipCode").ToString)
                    ' DBNull.ToString returns "", so a NULL phone or fax becomes an empty string
                    ' rather than an error.
                    .vPhone1 = dr("phone1").ToString
                    ' Phone and fax values are copied as they sit in the table, with no decryption
                    ' and no reformatting. Whatever separators are stored in the text reach the
                    ' property unchanged.
                    .vPhone2 = dr("phone2").ToString
                    .vFax1 = dr("fax1").ToString
                    .vFax2 = dr("fax2").ToString
                    ' These three time columns may be NULL. When they are, the property keeps the
                    ' value storeInfo gave it. The property name vOpentTime is spelled this way.
                    If Not Convert.IsDBNull(dr("openTime")) Then .vOpentTime = CType(dr("openTime"), Date)
                    ' openHours is read as a Date, the same type as the open time before it and
                    ' the lunch time after it. CType throws if a non-NULL value cannot convert to
                    ' Date, and that failure is not guarded, so it ends the load at this point.
                    If Not Convert.IsDBNull(dr("openHours")) Then .vOpenHours = CType(dr("openHours"), Date)
                    If Not Convert.IsDBNull(dr("lunchTime")) Then .vLunchTime = CType(dr("lunchTime"), Date)
                    ' These columns have no NULL check. CDbl, CBool and CInt all throw on DBNull.
                    ' That exception goes to the outer Catch, which ends the load and leaves every
                    ' later field at its default, including every XML setting. So the columns from
                    ' here through receiptNote must always hold a value.
                    .vDiscountByPercent = CDbl(dr("discountByPercent"))
                    ' CDbl widens a decimal or integer column to Double, so a stored 10 reads as
                    ' 10.0. A value that cannot convert to a number throws into the outer Catch,
                    ' the same as a NULL does.
                    .vTipByPercent = CDbl(dr("tipByPercent"))
                    .vMiniDelivery = CDbl(dr("miniDelivery"))
                    .vDeliveryFee = CDbl(dr("deliveryFee"))
                    ' The general tax rate is stored separately from the six per-order-type tax
                    ' values read a little further down. This method never derives one from the
                    ' other.
                    .vTaxRate = CDbl(dr("taxRate"))

                    ' Same rule as the numeric columns above: CBool on DBNull throws and ends the
                    ' load.
                    .vIsDeliveryPrintPacking = CBool(dr("isDeliveryPrintPacking"))
                    ' The six packing flags cover delivery, pick up, stay, to go, dine in and bar.
                    ' The same six order types recur in the check flags, the per-type tax values,
                    ' the kitchen flags, the after-pay kitchen tags, the tip suggestions, the
                    ' order-type discounts and the printer name tags. A change to that set of
                    ' order types touches every one of those families.
                    .vIsPickUpPrintPacking = CBool(dr("isPickUpPrintPacking"))
                    .vIsStayPrintPacking = CBool(dr("isStayPrintPacking"))
                    .vIsToGoPrintPacking = CBool(dr("isToGoPrintPacking"))
                    .vIsDineInPrintPacking = CBool(dr("isDineInPrintPacking"))
                    .vIsBarInPrintPacking = CBool(dr("isBarInPrintPacking"))

                    ' CBool turns a numeric 0 into False and any other number into True, so a bit
                    ' column holding 1 gives True. Here a NULL throws and stops the load, unlike
                    ' the flags read through valDB further down.
                    .vIsDeliveryPrintCheck = CBool(dr("isDeliveryPrintCheck"))
                    .vIsPickUpPrintCheck = CBool(dr("isPickUpPrintCheck"))
                    .vIsStayPrintCheck = CBool(dr("isStayPrintCheck"))
                    .vIsToGoPrintCheck = CBool(dr("isToGoPrintCheck"))
                    .vIsDineInPrintCheck = CBool(dr("isDineInPrintCheck"))
                    .vIsBarInPrintCheck = CBool(dr("isBarInPrintCheck"))

                    '2014-07-29: new perpose for order printing check when they choose pay
                    .vIsPrintAfterPay = CBool(dr("isPrintAfterPay"))

                    ' Each order type has its own tax value. A NULL in any of these six throws and
                    ' stops the load before the auto tip, coupon and reward columns are read.
                    .vTaxForStay = CDbl(dr("taxForStay"))
                    .vTaxForToGo = CDbl(dr("taxForToGo"))
                    .vTaxForDelivery = CDbl(dr("taxForDelivery"))
                    .vTaxForPickUp = CDbl(dr("taxForPickUp"))
                    .vTaxForDineIn = CDbl(dr("taxForDineIn"))
                    .vTaxForBar = CDbl(dr("taxForBar"))
                    '--2014-01-21 for AutoTip
                    .vNumberOfGuestAutoTip = CInt(dr("numberOfGuestForAutoTip"))
                    ' The guest threshold read just before this flag comes from a column named
                    ' numberOfGuestForAutoTip, while the property is vNumberOfGuestAutoTip. Each
                    ' name has to stay as written on its own side.
                    .vIsEnableAutoTip = CBool(dr("isEnableAutoTip"))
                    '--- 2014-01-30 for Auto coupon discount
                    .vIsAutoPrintCoupon = CBool(dr("isAutoPrinCoupon"))
                    ' From here through numOfDaysCouponExpire, every coupon and reward column is
                    ' converted without a NULL check. Each of these columns must hold a value, or
                    ' the load ends at the first NULL.
                    .vIsDoubleRewardPoint = CBool(dr("isDoubleRewardPoint"))
                    ' The reward threshold is a Double, so a fractional point threshold such as
                    ' 99.5 is kept exactly as stored and not rounded.
                    .vRewardPointReachAt = CDbl(dr("rewardPointReachAt"))
                    .vCouponOrderAmountReachAt = CDbl(dr("couponOrderAmountReachAt"))
                    .vOrderAmountConvertCouponAmountByPercentage = CDbl(dr("orderAmountConvertCouponAmountByPercentage"))
                    .vRewardConvertRate = CDbl(dr("rewardConvertRate"))
                    ' CInt takes the expiry day count from any numeric column. A value outside the
                    ' Int32 range throws OverflowException, which ends the load the same way a
                    ' NULL would.
                    .vNumOfDaysCouponExpire = CInt(dr("numOfDaysCouponExpire"))
                    ' The coupon note is plain text. A NULL becomes an empty string rather than an
                    ' error, so this column may be NULL even though its numeric neighbours may
                    ' not.
                    .vCouponNote = dr("couponNote").ToString
                    ' The receipt note is the last value in the unguarded run of columns. Once it
                    ' has been read, every numeric column that has no NULL check has converted
                    ' successfully.
                    .vReceiptNote = dr("receiptNote").ToString

                    ' Unlike the columns above, these may be NULL. A NULL leaves the property at
                    ' its default.
                    If Not Convert.IsDBNull(dr("enableFingerPrint")) Then .vEnableFingerPrint = CBool(dr("enableFingerPrint"))
                    If Not Convert.IsDBNull(dr("isShowMenuNo")) Then .vIsShowMenuNo = CBool(dr("isShowMenuNo"))
                    ' CInt accepts the font size from any numeric column type and rounds half to
                    ' even, so a stored 10.5 becomes 10 and a stored 11.5 becomes 12.
                    If Not Convert.IsDBNull(dr("dishName1FontSize")) Then .vDishName1FontSize = CInt(dr("dishName1FontSize"))
                    If Not Convert.IsDBNull(dr("subDishName1FontSize")) Then .vSubDishName1FontSize = CInt(dr("subDishName1FontSize"))
                    If Not Convert.IsDBNull(dr("dishName2FontSize")) Then .vDishName2FontSize = CInt(dr("dishName2FontSize"))
                    If Not Convert.IsDBNull(dr("subDishName2FontSize")) Then .vSubDishName2FontSize = CInt(dr("subDishName2FontSize"))
                    ' The column is itemDiscSch and the property is vitemDiscSche. The value is
                    ' kept as raw text and is not interpreted anywhere in this method.
                    .vitemDiscSche = dr("itemDiscSch").ToString
                    ' Every XML tag read below parses this text. A NULL xmlSetting becomes "", so
                    ' every tag read works on empty text and each property gets whatever that read
                    ' produces.
                    .vXmlSetting = dr("xmlSetting").ToString
                    ' Not (x = 0) maps zero to False and any other value to True, so both 1 and -1
                    ' give True.
                    .vIsByPosition = Not (PosCommonApi.valDB(dr("isByPosition"), 0) = 0)
                    ' This flag and the one before it follow the same not-zero test, but each
                    ' reads its own column. Turning one on has no effect on the other here.
                    .vIsByPositionForName2Only = Not (PosCommonApi.valDB(dr("isByPositionForName2Only"), 0) = 0)
                    .vIsRequestTaxIfOrderFoodInBar = Not (PosCommonApi.valDB(dr("isRequestTaxIfOrderFoodInBar"), 0) = 0)
                    ' This value is the bar tax rate itself, not a flag. It is therefore stored as
                    ' valDB returns it and is not compared with 0.
                    .vTaxRateIfRequestTaxForBar = PosCommonApi.valDB(dr("TaxRateIfRequestTaxForBar"), 0)
                    ' The kitchen flags go through valDB and a not-zero test, while the packing
                    ' and check flags above use CBool directly. CBool throws on NULL, whereas what
                    ' these lines do with NULL depends on valDB. Keep this difference in mind when
                    ' copying a line from one family into the other.
                    .vIsDeliveryPrintKitchen = Not (PosCommonApi.valDB(dr("isDeliveryPrintKitchen"), 0) = 0)
                    .vIsPickUpPrintKitchen = Not (PosCommonApi.valDB(dr("isPickUpPrintKitchen"), 0) = 0)
                    .vIsStayPrintKitchen = Not (PosCommonApi.valDB(dr("isStayPrintKitchen"), 0) = 0)
                    .vIsToGoPrintKitchen = Not (PosCommonApi.valDB(dr("isToGoPrintKitchen"), 0) = 0)
                    .vIsDineInPrintKitchen = Not (PosCommonApi.valDB(dr("isDineInPrintKitchen"), 0) = 0)
                    .vIsBarInPrintKitchen = Not (PosCommonApi.valDB(dr("isBarInPrintKitchen"), 0) = 0)

                    ' These minute counts are stored as valDB returns them, with no lower limit
                    ' applied. Only the web-order check interval further down is raised to at
                    ' least 1.
                    .vSendBeforeNMinuteForAutoSendOrder = PosCommonApi.valDB(dr("sendBeforeNMinuteForAutoSendOrder"), 0)
                    .vAfterNMinutesShowWarningForTable = PosCommonApi.valDB(dr("afterNMinutesShowWarningForTable"), 0)
                    ' Rounding the total is a separate setting from isRoundOffAmount, which is
                    ' read later, and from the isOnlyRoundOffCash tag. This method never lets one
                    ' of these override another.
                    .vIsRoundOffForTotal = Not (PosCommonApi.valDB(dr("isRoundOffForTotal"), 0) = 0)
                    .vIsShowTaxIsIncludeIt = Not (PosCommonApi.valDB(dr("isShowTaxIsIncludeIt"), 0) = 0)
                    .vIsRequireSignInTimeCardBeforeWorking = Not (PosCommonApi.valDB(dr("isRequireSignInTimeCardBeforeWorking"), 0) = 0)
                    ' The screen saver minutes are stored as valDB returns them. A value of 0
                    ' stays 0, because this method applies no default to it.
                    .vNumOfMinsForScreenSaver = PosCommonApi.valDB(dr("numOfMinsForScreenSaver"), 0)
                    ' Same half-to-even rounding: 1.5 receipts becomes 2 and 2.5 becomes 2.
                    .vNumOfReceipt = CInt(PosCommonApi.valDB(dr("numOfReceipt"), 0))
                    ' The single-dish printing flag uses the same not-zero test as its neighbours,
                    ' so both 1 and -1 give True.
                    .vIsPrintSingleDish = Not (PosCommonApi.valDB(dr("isPrintSingleDish"), 0) = 0)
                    ' The column is numOfItemPopAlpha but the property is vNumOfItemPopApha. Each
                    ' side has to keep its own spelling.
                    .vNumOfItemPopApha = CInt(PosCommonApi.valDB(dr("numOfItemPopAlpha"), 0))
                    .vIsUseCreditCardCompany = Not (PosCommonApi.valDB(dr("isUseCreditCardCompany"), 0) = 0)
                    ' The three charge-processing values are plain text copied from their columns
                    ' with no decryption. A NULL becomes an empty string.
                    .vChargeProMachineNameOrIP = dr("chargeProMachineNameOrIP").ToString
                    .vChargeProPorts = dr("chargeProPorts").ToString
                    .vChargeServerID = dr("chargeServerID").ToString
                    ' This is the only flag in this run that is NULL-checked and converted with
                    ' CBool. A NULL keeps the storeInfo default instead of being treated as 0.
                    If Not Convert.IsDBNull(dr("doNotAutoGoBackDish")) Then .vDoNotAutoGoBackDish = CBool(dr("doNotAutoGoBackDish"))
                    .vOnlyShowAddressForDelivery = Not (PosCommonApi.valDB(dr("onlyShowAddressForDelivery"), 0) = 0)
                    ' The title font size goes through valDB and then CInt, so a fractional stored
                    ' size is rounded to a whole number before it is assigned.
                    .vStoreTitleFontSize = CInt(PosCommonApi.valDB(dr("storeTitleFontSize"), 0))
                    .vIsPrintBriefReceipt = Not (PosCommonApi.valDB(dr("isPrintBriefReceipt"), 0) = 0)
                    .vIsStayPrintCallingNo = CStr(PosCommonApi.valDB(dr("isStayPrintCallingNo"), 0))
                    .visToGoPrintCallingNo = Not (PosCommonApi.valDB(dr("isToGoPrintCallingNo"), 0) = 0)
                    ' The bottom and top bar code flags are read independently, so both can be
                    ' True at once. This method does not make them exclusive.
                    .vPrintBarCodeOnButtom = Not (PosCommonApi.valDB(dr("printBarCodeOnButtom"), 0) = 0)
                    .vPrintBarCodeOnTop = Not (PosCommonApi.valDB(dr("printBarCodeOnTop"), 0) = 0)
                    ' The mail settings arrive as one string and are passed to setMyMailInfo
                    ' without decryption.
                    .setMyMailInfo(dr("myMailInfo").ToString)
                    ' The colour is kept as stored text. It is not parsed into a colour value
                    ' here.
                    .vNoOrderTableColor = dr("noOrderTableColor").ToString
                    ' On the storeID branch this echoes the value that selected the row. On the ID
                    ' '1' branch it is the only way the caller learns which store was loaded.
                    .vStoreID = dr("storeID").ToString

                    '... Add these sync information
                    Try
                        ' CType to DateTime throws on DBNull or a non-date value. The empty Catch
                        ' leaves vLastUpdateTime unchanged and the load continues, so this column
                        ' may be NULL even though the neighbouring numeric columns may not.
                        .vLastUpdateTime = CType(dr("lastUpdateTime"), DateTime)
                    Catch ex As Exception

                    End Try

                    ' The highest invoice number is copied as valDB returns it. This method reads
                    ' the number but never increments or writes it.
                    .vMaxInvoiceNo = PosCommonApi.valDB(dr("maxInvoiceNo"), 0)
                    Try
                        ' Same pattern: a NULL rest-invoice time leaves the property at its prior
                        ' value instead of ending the load.
                        .vLastRestInvoiceTime = CType(dr("lastRestInvoiceTime"), DateTime)
                    Catch ex As Exception

                    End Try

                    ' This flag belongs with the rest-invoice time read just above. Both are
                    ' loaded independently, and a failed time read does not change this flag.
                    .vIsUseRestInvoiceNo = Not (PosCommonApi.valDB(dr("isUseRestInvoiceNo"), 0) = 0)
                    ' This amount-rounding flag is separate from isRoundOffForTotal, read earlier.
                    ' Both end up on the object as stored.
                    .vIsRoundOffAmount = Not (PosCommonApi.valDB(dr("isRoundOffAmount"), 0) = 0)
                    .vIsAutoMiscCharge = Not (PosCommonApi.valDB(dr("isAutoMiscCharge"), 0) = 0)
                    ' The guest threshold for the automatic misc charge goes through CInt, so a
                    ' fractional stored count is rounded half to even before the comparison code
                    ' elsewhere sees it.
                    .vNumberOfGuestForAutoMiscCharge = CInt(PosCommonApi.valDB(dr("numberOfGuestForAutoMiscCharge"), 0))
                    ' The misc charge rate is kept as valDB returns it, with no conversion to a
                    ' percentage or a fraction in this method.
                    .vAutoMiscChargeRate = PosCommonApi.valDB(dr("autoMiscChargeRate"), 0)
                    ' The column name is doNotIncludeTaxforMisCharge, with a lowercase f and a
                    ' single s in Mis. It must match the table exactly, because a missing column
                    ' name throws and ends the load.
                    .vDoNotIncludeTaxforMisCharge = Not (PosCommonApi.valDB(dr("doNotIncludeTaxforMisCharge"), 0) = 0)
                    ' These three strings are assigned before getSqlSettingInfo reads them. A NULL
                    ' column becomes an empty string, and that empty string is what the parse then
                    ' receives.
                    .vSqlSettingForCMS = dr("sqlSettingForCMS").ToString
                    .vSqlSettingForGift = dr("sqlSettingForGift").ToString
                    .vSqlSettingForReward = dr("sqlSettingForReward").ToString
                    ' Parsed from the strings assigned just above. Those assignments must come
                    ' first, because the parse reads the properties, not the columns.
                    .vCMSSqlInfo = PosCommonApi.getSqlSettingInfo(.vSqlSettingForCMS)
                    ' getSqlSettingInfo runs outside any inner Try. An exception from any of these
                    ' three parses ends the load before lastSynTime, the site key and code, and
                    ' every XML setting.
                    .vGiftSqlInfo = PosCommonApi.getSqlSettingInfo(.vSqlSettingForGift)
                    .vRewardSqlInfo = PosCommonApi.getSqlSettingInfo(.vSqlSettingForReward)

                    Try
                        ' Same pattern: a NULL last sync time is skipped and the load continues.
                        .vLastSynTime = CType(dr("lastSynTime"), DateTime)
                    Catch ex As Exception

                    End Try

                    ' The CMS site key and code are plain text copies. They are the last values
                    ' taken straight from table columns before the XML groups begin.
                    .vCmsSiteKey = dr("cmsSiteKey").ToString
                    .vCmsSiteCode = dr("cmsSiteCode").ToString

                    ' Each group of XML settings has its own Try, so a failure in one group does
                    ' not stop the other groups from loading. Inside a group the lines run in
                    ' order, and the first exception skips the rest of that group. The empty Catch
                    ' leaves the skipped properties at their prior values and records nothing, so
                    ' a half-loaded group looks the same as missing tags.
                    Try
                        ' This is the first XML group. Every tag read receives the full
                        ' vXmlSetting text plus a tag name, and that tag name is the only thing
                        ' tying a value to its property. None of these values passes through
                        ' mySecurity.Decrypt the way the name and address columns do.
                        .vIsPrintColorForRequest = PosCommonApi.getSingleTagXml(.vXmlSetting, "ReqC")
                        .vIsPrintColorForIngredia = PosCommonApi.getSingleTagXml(.vXmlSetting, "IngC")
                        .vIsPrintColorForWith = PosCommonApi.getSingleTagXml(.vXmlSetting, "WitC")
                    Catch ex As Exception

                    End Try

                    ' This web-order group holds nine tag reads, three parses, two nested time
                    ' reads and the interval floor. A failure on any of the first twelve steps
                    ' skips everything after it in the group.
                    Try
                        .vStrWebOrderMenuSqlInfo = PosCommonApi.getSingleTagXml(.vXmlSetting, "strWebOrderMenuSqlInfo")
                        .vStrWebOrderSqlInfo = PosCommonApi.getSingleTagXml(.vXmlSetting, "strWebOrderSqlInfo")
                        .vStrWebOrderRemoteSqlInfo = PosCommonApi.getSingleTagXml(.vXmlSetting, "strWebOrderRemoteSqlInfo")
                        ' Val turns the method tag's text into a number before assignment. The
                        ' flag-style reads around it are assigned exactly as they come back.
                        .vWebOrderMethod = PosCommonApi.Val(PosCommonApi.getSingleTagXml(.vXmlSetting, "webOrderMethod"))
                        .vIsRealTimeWebOrderPayment = PosCommonApi.getSingleTagXml(.vXmlSetting, "isRealTimeWebOrderPayment")
                        .vIsPrintWebOrderReceiptOnly = PosCommonApi.getSingleTagXml(.vXmlSetting, "isPrintWebOrderReceiptOnly")
                        .vIsAutoSendToKitchenWebOrder = PosCommonApi.getSingleTagXml(.vXmlSetting, "isAutoSendToKitchenWebOrder")
                        ' The check interval is read here and then raised to at least 1 at the end
                        ' of this group.
                        .vNMinuteCheckWebOrder = PosCommonApi.Val(PosCommonApi.getSingleTagXml(.vXmlSetting, "nMinuteCheckWebOrder"))
                        ' The next-day close value is kept as tag text. Unlike the open and close
                        ' times below, it is not converted with CDate.
                        .vWebOrderCloseTimeNextDay = PosCommonApi.getSingleTagXml(.vXmlSetting, "webOrderCloseTimeNextDay")
                        ' Same ordering rule: each SQL info object is built from a string read
                        ' earlier in this group. If any of those reads throws, these three parses
                        ' are skipped as well.
                        .vWebOrderMenuSqlInfo = PosCommonApi.getSqlSettingInfo(.vStrWebOrderMenuSqlInfo)
                        .vWebOrderRemoteSqlInfo = PosCommonApi.getSqlSettingInfo(.vStrWebOrderRemoteSqlInfo)
                        .vWebOrderSqlInfo = PosCommonApi.getSqlSettingInfo(.vStrWebOrderSqlInfo)

                        ' Nested because CDate throws on empty or non-date text. The open time
                        ' then keeps its prior value, and the close time and the interval floor
                        ' below still run.
                        Try
                            ' CDate parses using the current culture. A time-only text such as
                            ' 10:30 PM gives a Date whose date part is January 1 of year 1, with a
                            ' time of 22:30.
                            .vWebOrderOpenTime = CDate(PosCommonApi.getSingleTagXml(.vXmlSetting, "webOrderOpenTime"))
                        Catch ex As Exception

                        End Try

                        Try
                            ' The close time is parsed the same way as the open time. If this text
                            ' fails to convert, the open time already read stays in place.
                            .vWebOrderCloseTime = CDate(PosCommonApi.getSingleTagXml(.vXmlSetting, "webOrderCloseTime"))
                        Catch ex As Exception

                        End Try

                        ' Raises the web-order check interval to at least one minute: 0 becomes 1,
                        ' -5 becomes 1, and 3 stays 3. This sits at the end of the group, so it
                        ' only runs if every read and parse above it in the group succeeded. The
                        ' two time reads have their own nested Try so that a bad time string does
                        ' not skip this step.
                        If (.vNMinuteCheckWebOrder <= 0) Then
                            .vNMinuteCheckWebOrder = 1
                        End If
                    Catch ex As Exception

                    End Try

                    Try
                        ' The logo name is read first in its group. A failure in the height or
                        ' width conversion that follows still leaves the name set.
                        .vRstLogoName = PosCommonApi.getSingleTagXml(.vXmlSetting, "rstLogoName")
                        ' CInt rounds halves to the nearest even number, so a height of 120.5
                        ' becomes 120 and 121.5 becomes 122. A height outside the Int32 range
                        ' throws, and the width read on the next line is skipped.
                        .vLogoHeight = CInt(PosCommonApi.Val(PosCommonApi.getSingleTagXml(.vXmlSetting, "logoHeight")))
                        ' The width is read after the height. A width that cannot convert leaves
                        ' the height set and the width at its prior value.
                        .vLogoWidth = CInt(PosCommonApi.Val(PosCommonApi.getSingleTagXml(.vXmlSetting, "logoWidth")))
                    Catch ex As Exception

                    End Try

                    Try
                        ' The tag names in this group are shorter than the property names, for
                        ' example miniWODelivery and WOAmex. The XML keys must stay exactly as
                        ' written.
                        .vMiniWebOrderForDelivery = PosCommonApi.Val(PosCommonApi.getSingleTagXml(.vXmlSetting, "miniWODelivery"))
                        ' These values control which card types web orders accept. If the
                        ' minimum-delivery Val before them throws, all five card values are
                        ' skipped together.
                        .vWebOrderAmex = PosCommonApi.getSingleTagXml(.vXmlSetting, "WOAmex")
                        .vWebOrderVisa = PosCommonApi.getSingleTagXml(.vXmlSetting, "WOVisa")
                        .vWebOrderDiscover = PosCommonApi.getSingleTagXml(.vXmlSetting, "WODiscover")
                        .vWebOrderMaster = PosCommonApi.getSingleTagXml(.vXmlSetting, "WOMaster")
                        ' The other-card value is the last read in this group, so any earlier
                        ' failure in the group leaves it at its prior value.
                        .vWebOrderOtherCreditCard = PosCommonApi.getSingleTagXml(.vXmlSetting, "WOOtherCC")
                    Catch ex As Exception

                    End Try

                    Try
                        ' The table fore colour sits alone in its Try, so a failure here affects
                        ' no other setting.
                        .vTableForeColor = PosCommonApi.getSingleTagXml(.vXmlSetting, "tableForeColor")
                    Catch ex As Exception

                    End Try

                    Try
                        ' If the bar tip suggestion read throws, all seven later tip values in
                        ' this group keep their prior values.
                        .vBarTipSuggestion = PosCommonApi.getSingleTagXml(.vXmlSetting, "barTipSuggestion")
                        ' The tag dineTipSuggestion feeds vDineInTipSuggestion, so searching for
                        ' one name will not find the other.
                        .vDineInTipSuggestion = PosCommonApi.getSingleTagXml(.vXmlSetting, "dineTipSuggestion")
                        .vDeliveryTipSuggestion = PosCommonApi.getSingleTagXml(.vXmlSetting, "deliveryTipSuggestion")
                        .vTipSuggestionText = PosCommonApi.getSingleTagXml(.vXmlSetting, "TipSuggestionText")
                        .vToGoTipSuggestion = PosCommonApi.getSingleTagXml(.vXmlSetting, "toGoTipSuggestion")
                        .vStayTipSuggestion = PosCommonApi.getSingleTagXml(.vXmlSetting, "stayTipSuggestion")
                        .vPickUpTipSuggestion = PosCommonApi.getSingleTagXml(.vXmlSetting, "pickUpTipSuggestion")
                        ' The include-tax tip flag is read last in this group. It is set only if
                        ' all seven tip reads before it succeeded.
                        .vTipSuggestionIncludeTax = PosCommonApi.getSingleTagXml(.vXmlSetting, "tipSuggestionIncludeTax")
                    Catch ex As Exception

                    End Try

                    Try
                        ' Email, about-us and direction share one group. A failure on email skips
                        ' the other two.
                        .vEmail = PosCommonApi.getSingleTagXml(.vXmlSetting, "email")
                        .vAboutUs = PosCommonApi.getSingleTagXml(.vXmlSetting, "aboutUs")
                        .vDirection = PosCommonApi.getSingleTagXml(.vXmlSetting, "direction")
                    Catch ex As Exception

                    End Try

                    Try
                        ' This is the only group whose Catch sets a value: any failure here makes
                        ' the credit card method 0 instead of leaving its prior value.
                        .vCreditCardMethod = PosCommonApi.Val(PosCommonApi.getSingleTagXml(.vXmlSetting, "CreditCardMethod"))
                    Catch ex As Exception
                        .vCreditCardMethod = 0
                    End Try


                    Try
                        ' The tag is WOOCash, with two O's, unlike the WO prefix on the card tags.
                        ' It also sits in its own Try, so a failure in the card group does not
                        ' skip it.
                        .vWebOrderCash = PosCommonApi.getSingleTagXml(.vXmlSetting, "WOOCash")
                    Catch ex As Exception

                    End Try
                    '12/02/2013

                    Try
                        ' These after-pay kitchen settings cover six order types. The stay read
                        ' comes first, so a failure there skips the other five.
                        .vStayAfterPaySendKitchen = PosCommonApi.getSingleTagXml(.vXmlSetting, "stayAfterPaySendKitchen")
                        ' The tag is toGoAfterPaySendKitchen and the property is
                        ' vTogoAfterPaySendKitchen. The key must keep the capital G.
                        .vTogoAfterPaySendKitchen = PosCommonApi.getSingleTagXml(.vXmlSetting, "toGoAfterPaySendKitchen")
                        .vPickUpAfterPaySendKitchen = PosCommonApi.getSingleTagXml(.vXmlSetting, "pickUpAfterPaySendKitchen")
                        .vDineAfterPaySendKitchen = PosCommonApi.getSingleTagXml(.vXmlSetting, "dineAfterPaySendKitchen")
                        .vBarAfterPaySendKitchen = PosCommonApi.getSingleTagXml(.vXmlSetting, "barAfterPaySendKitchen")
                        .vDeliveryAfterPaySendKitchen = PosCommonApi.getSingleTagXml(.vXmlSetting, "deliveryAfterPaySendKitchen")
                    Catch ex As Exception

                    End Try

                    Try
                        .vDoNotPrintPriceForKitchenReceipt = PosCommonApi.getSingleTagXml(.vXmlSetting, "doNotPrintPriceForKitchenReceipt")
                        ' The packing copy count goes through Val, so the property receives a
                        ' number rather than the tag text.
                        .vNumOfPrintingForPackingReceipt = PosCommonApi.Val(PosCommonApi.getSingleTagXml(.vXmlSetting, "numOfPrintingForPackingReceipt"))
                        ' The runner copy count is converted the same way. A failure on the
                        ' packing count before it skips this read.
                        .vNumOfPrintingForRunnerReceipt = PosCommonApi.Val(PosCommonApi.getSingleTagXml(.vXmlSetting, "numOfPrintingForRunnerReceipt"))
                    Catch ex As Exception

                    End Try

                    Try
                        ' This group holds the dine-in detail flag followed by six order-type
                        ' visibility flags. A failure on the first read skips all six.
                        .vDoNotShowDetailForDineInBeforeEnterOrder = PosCommonApi.getSingleTagXml(.vXmlSetting, "doNotShowDetailForDineInBeforeEnterOrder")
                        .vDoNotShowOrderTypeBar = PosCommonApi.getSingleTagXml(.vXmlSetting, "doNotShowOrderTypeBar")
                        .vDoNotShowOrderTypeDelivery = PosCommonApi.getSingleTagXml(.vXmlSetting, "doNotShowOrderTypeDelivery")
                        .vDoNotShowOrderTypeDineIn = PosCommonApi.getSingleTagXml(.vXmlSetting, "doNotShowOrderTypeDineIn")
                        .vDoNotShowOrderTypePickUp = PosCommonApi.getSingleTagXml(.vXmlSetting, "doNotShowOrderTypePickUp")
                        .vDoNotShowOrderTypeStay = PosCommonApi.getSingleTagXml(.vXmlSetting, "doNotShowOrderTypeStay")
                        .vDoNotShowOrderTypeToGo = PosCommonApi.getSingleTagXml(.vXmlSetting, "doNotShowOrderTypeToGo")
                    Catch ex As Exception

                    End Try

                    Try
                        'Date: 2/20/2014
                        .vChargeProSetupString = PosCommonApi.getSingleTagXml(.vXmlSetting, "chargeProSetupString")
                        ' A tag value of exactly "Error" is cleared to empty, so that text never
                        ' becomes the charge setup string. Any other text passes through,
                        ' including empty text.
                        If .vChargeProSetupString = "Error" Then
                            .vChargeProSetupString = ""
                        End If
                    Catch ex As Exception

                    End Try

                    Try
                        .vCreditCardNoteOnReceipt = PosCommonApi.getSingleTagXml(.vXmlSetting, "CreditCardNoteOnReceipt")
                        ' The same "Error" rule is applied to the receipt note and then,
                        ' separately, to the merchant ID. If the note read throws, the merchant ID
                        ' read is skipped too.
                        If .vCreditCardNoteOnReceipt = "Error" Then
                            .vCreditCardNoteOnReceipt = ""
                        End If
                        ' The merchant ID is read only after the receipt note has been read and
                        ' checked.
                        .vMerchantID = PosCommonApi.getSingleTagXml(.vXmlSetting, "MerchantID")
                        If .vMerchantID = "Error" Then
                            .vMerchantID = ""
                        End If

                    Catch ex As Exception

                    End Try

                    ' The exit-payment seconds go through Val and then CInt. A fractional tag is
                    ' rounded to a whole second, half to even, and a number outside the Int32
                    ' range throws into the empty Catch.
                    Try
                        '12/03/2013
                        .vNSecondExitingPayment = CInt(PosCommonApi.Val(PosCommonApi.getSingleTagXml(.vXmlSetting, "NSecondExitingPayment")))
                    Catch ex As Exception

                    End Try

                    Try
                        ' The kitchen address flag sits alone in its Try, so its failure skips
                        ' nothing else.
                        .vIsShowAddressInKitchenReceipt = PosCommonApi.getSingleTagXml(.vXmlSetting, "isShowAddressInKitchenReceipt")
                    Catch ex As Exception

                    End Try


                    'Date: 2/27/2014 03.03
                    Try
                        ' The store-info print flag comes first. A failure on it skips the brief
                        ' order-history flag after it.
                        .vDoNotPrintStoreInfo = PosCommonApi.getSingleTagXml(.vXmlSetting, "doNotPrintStoreInfo")
                        .vIsPrintBriefCustomerOrderHistory = PosCommonApi.getSingleTagXml(.vXmlSetting, "isPrintBriefCustomerOrderHistory")
                    Catch ex As Exception

                    End Try
                    'From Date: 04/28/2014
                    Try
                        ' The web-order card retention days go through Val. The plain order
                        ' retention days later in this group use a differently spelled tag.
                        .vKeepNDayForWebOrderCC = PosCommonApi.Val(PosCommonApi.getSingleTagXml(.vXmlSetting, "keepNDayForWebOrderCC"))
                        .vIsDisableSelectTimeForWebOrder = PosCommonApi.getSingleTagXml(.vXmlSetting, "isDisableSelectTimeForWebOrder")
                        ' This tag is spelled keeNDayForOrderCC, unlike its neighbour
                        ' keepNDayForWebOrderCC. The key must match the stored XML exactly.
                        .vkeepNDayForOrderCC = PosCommonApi.Val(PosCommonApi.getSingleTagXml(.vXmlSetting, "keeNDayForOrderCC"))
                    Catch ex As Exception

                    End Try
                    'From Date: 04/30/2014
                    Try
                        ' The e-form link is stored as returned. This method does not check its
                        ' format.
                        .vChargeItProEFormLink = PosCommonApi.getSingleTagXml(.vXmlSetting, "ChargeItProEFormLink")
                    Catch ex As Exception

                    End Try

                    Try
                        ' The FAQ text is stored as returned, in its own Try.
                        .vWebOrderFAQ = PosCommonApi.getSingleTagXml(.vXmlSetting, "webOrderFAQ")
                    Catch ex As Exception

                    End Try

                    Try
                        ' The source key and pin share one group. The pin is read only if the
                        ' source key read succeeded.
                        .vChargeItProSourceKey = PosCommonApi.getSingleTagXml(.vXmlSetting, "chargeItProSourceKey")
                        .vChargeItProPin = PosCommonApi.getSingleTagXml(.vXmlSetting, "chargeItProPin")
                    Catch ex As Exception

                    End Try

                    Try
                        ' The tag is groupByDish and the property is vIsGroupByDish. A search for
                        ' one name will not find the other.
                        .vIsGroupByDish = PosCommonApi.getSingleTagXml(.vXmlSetting, "groupByDish")
                    Catch ex As Exception

                    End Try

                    Try
                        ' The kitchen display flag sits alone in its Try.
                        .vUseKitchenDisplay = PosCommonApi.getSingleTagXml(.vXmlSetting, "useKitchenDisplay")
                    Catch ex As Exception

                    End Try

                    Try
                        ' This flag is read alone in its own Try, so no other setting depends on
                        ' it loading.
                        .vIsSkipMostPassword = PosCommonApi.getSingleTagXml(.vXmlSetting, "isSkipMostPassword")
                    Catch ex As Exception

                    End Try

                    Try
                        ' The image flags for the POS and for web orders are separate values. A
                        ' failure on the first skips the second.
                        .vDoNotUseImageForPos = PosCommonApi.getSingleTagXml(.vXmlSetting, "doNotUseImageForPos")
                        .vDoNotUseImageForWebOrder = PosCommonApi.getSingleTagXml(.vXmlSetting, "doNotUseImageForWebOrder")
                    Catch ex As Exception

                    End Try

                    Try
                        ' The delivery-fee tax flag is separate from the misc-charge tax column
                        ' read earlier.
                        .vDoNotIncludedTaxForDeliveryFee = PosCommonApi.getSingleTagXml(.vXmlSetting, "doNotIncludedTaxForDeliveryFee")
                    Catch ex As Exception

                    End Try

                    Try
                        ' The background colour and the button layout flag share one group. The
                        ' colour is read first.
                        .vSystemBackGroundColor = PosCommonApi.getSingleTagXml(.vXmlSetting, "systemBackGroundColor")
                        .vUse12ButtonFoodType = PosCommonApi.getSingleTagXml(.vXmlSetting, "use12ButtonFoodType")
                    Catch ex As Exception

                    End Try

                    Try
                        ' The master enable flag comes first, then six per-type enable flags, then
                        ' six per-type discount values, in a fixed order. A failure at the master
                        ' flag skips all twelve that follow.
                        .vEnableOrderTypeDisc = PosCommonApi.getSingleTagXml(.vXmlSetting, "enableOrderTypeDisc")
                        .vEnableBarOrderTypeDisc = PosCommonApi.getSingleTagXml(.vXmlSetting, "enableBarOrderTypeDisc")
                        .vEnableDineInOrderTypeDisc = PosCommonApi.getSingleTagXml(.vXmlSetting, "enableDineInOrderTypeDisc")
                        .vEnableToGoOrderTypeDisc = PosCommonApi.getSingleTagXml(.vXmlSetting, "enableToGoOrderTypeDisc")
                        .vEnableStayOrderTypeDisc = PosCommonApi.getSingleTagXml(.vXmlSetting, "enableStayOrderTypeDisc")
                        .vEnablePickUpOrderTypeDisc = PosCommonApi.getSingleTagXml(.vXmlSetting, "enablePickUpOrderTypeDisc")
                        .vEnableDeliveryOrderTypeDisc = PosCommonApi.getSingleTagXml(.vXmlSetting, "enableDeliveryOrderTypeDisc")
                        ' The per-type discount values are stored as tag text. They are not
                        ' converted with Val here.
                        .vBarOrderTypeDisc = PosCommonApi.getSingleTagXml(.vXmlSetting, "barOrderTypeDisc")
                        .vDineInOrderTypeDisc = PosCommonApi.getSingleTagXml(.vXmlSetting, "dineInOrderTypeDisc")
                        .vToGoOrderTypeDisc = PosCommonApi.getSingleTagXml(.vXmlSetting, "toGoOrderTypeDisc")
                        .vStayOrderTypeDisc = PosCommonApi.getSingleTagXml(.vXmlSetting, "stayOrderTypeDisc")
                        .vPickUpOrderTypeDisc = PosCommonApi.getSingleTagXml(.vXmlSetting, "pickUpOrderTypeDisc")
                        .vDeliveryOrderTypeDisc = PosCommonApi.getSingleTagXml(.vXmlSetting, "deliveryOrderTypeDisc")
                    Catch ex As Exception

                    End Try

                    '08/05
                    Try
                        ' The card invoice-number and sequence-number print flags share one group.
                        ' The card time flag has its own group below.
                        .vDoNotPrintCCInvoiceNo = PosCommonApi.getSingleTagXml(.vXmlSetting, "doNotPrintCCInvoiceNo")
                        .vDoNotPrintCCSeqNo = PosCommonApi.getSingleTagXml(.vXmlSetting, "doNotPrintCCSeqNo")
                    Catch ex As Exception

                    End Try

                    '08/07
                    Try
                        ' The card time print flag is isolated in its own Try.
                        .vDoNotPrintCCTime = PosCommonApi.getSingleTagXml(.vXmlSetting, "doNotPrintCCTime")
                    Catch ex As Exception

                    End Try

                    '08/19
                    Try
                        .vDoNotStretchLargeImageForSecondDisplay = PosCommonApi.getSingleTagXml(.vXmlSetting, "doNotStretchLargeImageForSecondDisplay")
                        ' The receipt note font size goes through Val. A failure on the image
                        ' stretch flag before it skips it.
                        .vReceiptNoteFontSize = PosCommonApi.Val(PosCommonApi.getSingleTagXml(.vXmlSetting, "receiptNoteFontSize"))
                    Catch ex As Exception

                    End Try

                    '09/2014
                    Try
                        ' The session end times are kept as text and not converted with CDate, so
                        ' their format is not checked here.
                        .vUseAllTimeSession = PosCommonApi.getSingleTagXml(.vXmlSetting, "useAllTimeSession")
                        .vDinnerEndTime = PosCommonApi.getSingleTagXml(.vXmlSetting, "dinnerEndTime")
                        .vBreakfastEndTime = PosCommonApi.getSingleTagXml(.vXmlSetting, "breakfastEndTime")
                    Catch ex As Exception

                    End Try

                    '10/2014
                    Try
                        ' These three flags share one group. The unlock flag is read first.
                        .vUnlockPCCharge = PosCommonApi.getSingleTagXml(.vXmlSetting, "unlockPCCharge")
                        .vShowSelectAutoSize = PosCommonApi.getSingleTagXml(.vXmlSetting, "showSelectAutoSize")
                        .vDisableAddingOrderLog = PosCommonApi.getSingleTagXml(.vXmlSetting, "disableAddingOrderLog")
                    Catch ex As Exception

                    End Try

                    '12/2014
                    Try
                        ' The quick-quantity flag sits alone in its Try.
                        .vDoNotShowQuickQuantity = PosCommonApi.getSingleTagXml(.vXmlSetting, "doNotShowQuickQuantity")
                    Catch ex As Exception

                    End Try

                    '1/26/2015
                    Try
                        ' The quick discount preset is kept as raw text.
                        .vQuickDiscountPreSet = PosCommonApi.getSingleTagXml(.vXmlSetting, "quickDiscountPreSet")
                    Catch ex As Exception

                    End Try

                    '2/8/2015
                    Try
                        ' The sub-dish quantity flag comes before the display-name flag. A failure
                        ' on the first skips the second.
                        .vAlwayShowQtForSubDish = PosCommonApi.getSingleTagXml(.vXmlSetting, "alwayShowQtForSubDish")
                        .vUseDishDisplayNameForButton = PosCommonApi.getSingleTagXml(.vXmlSetting, "useDishDisplayNameForButton")
                    Catch ex As Exception

                    End Try

                    '2/18/2015
                    Try
                        ' The layout switch flag sits alone in its Try.
                        .vSwitchLeftOrRightOrderInputLayout = PosCommonApi.getSingleTagXml(.vXmlSetting, "switchLeftOrRightOrderInputLayout")
                    Catch ex As Exception

                    End Try


                    '3/11/2015
                    Try
                        ' The table-group kitchen printing flag for dine-in sits alone in its Try.
                        .vPrintToKitByTableGroupForDineIn = PosCommonApi.getSingleTagXml(.vXmlSetting, "printToKitByTableGroupForDineIn")
                    Catch ex As Exception

                    End Try

                    '3/17/2015
                    Try
                        ' The card entry flag sits alone in its Try.
                        .vShowCCEntry = PosCommonApi.getSingleTagXml(.vXmlSetting, "showCCEntry")
                    Catch ex As Exception

                    End Try

                    '3/23/2015
                    Try
                        ' The auto-with-by-size and request button flags share one group.
                        .vAutoWithBySize = PosCommonApi.getSingleTagXml(.vXmlSetting, "autoWithBySize")
                        .vShowRequestButton = PosCommonApi.getSingleTagXml(.vXmlSetting, "showRequestButton")
                    Catch ex As Exception

                    End Try

                    '3/28/2015
                    Try
                        ' The after-pay order number flag and the multi-pay receipt flag share one
                        ' group.
                        .vPrintOrderNumberAfterPay = PosCommonApi.getSingleTagXml(.vXmlSetting, "printOrderNumberAfterPay")
                        .vDoNotPrintMultiPayReceipt = PosCommonApi.getSingleTagXml(.vXmlSetting, "doNotPrintMultiPayReceipt")
                    Catch ex As Exception

                    End Try

                    '4/8/2015
                    Try
                        ' The request restore flag is read before the first-page flag.
                        .vRestoreRequestOrignalSetting = PosCommonApi.getSingleTagXml(.vXmlSetting, "restoreRequestOrignalSetting")
                        .vAlwayShowFirstPageOfDishOnMenu = PosCommonApi.getSingleTagXml(.vXmlSetting, "alwayShowFirstPageOfDishOnMenu")
                    Catch ex As Exception

                    End Try

                    '4/22/2015
                    Try
                        ' The sub-item fallback flag sits alone in its Try.
                        .vShowAllSubItemWhenNoItemFound = PosCommonApi.getSingleTagXml(.vXmlSetting, "showAllSubItemWhenNoItemFound")
                    Catch ex As Exception


                    End Try


                    '5/20/2015
                    Try
                        ' These four font sizes are assigned straight from the tag text without
                        ' Val, while many other numeric tags in this method go through Val. Any
                        ' conversion happens in the assignment itself.
                        .vOrderHeaderFontSize = PosCommonApi.getSingleTagXml(.vXmlSetting, "orderHeaderFontSize")
                        .vOrderInvoiceNoFontSize = PosCommonApi.getSingleTagXml(.vXmlSetting, "orderInvoiceNoFontSize")
                        .vOrderSubtotalFontSize = PosCommonApi.getSingleTagXml(.vXmlSetting, "orderSubtotalFontSize")
                        .vOrderWebOrderFontSize = PosCommonApi.getSingleTagXml(.vXmlSetting, "orderWebOrderFontSize")
                    Catch ex As Exception

                    End Try

                    '5/28
                    Try
                        ' The web-order email flag sits alone in its Try.
                        .vIsUseEmailForWebOrder = PosCommonApi.getSingleTagXml(.vXmlSetting, "isUseEmailForWebOrder")
                    Catch ex As Exception


                    End Try

                    '6/2
                    Try
                        ' The preset amount and the price preset share one group. The amount is
                        ' read first.
                        .vQuickDiscountPreAmt = PosCommonApi.getSingleTagXml(.vXmlSetting, "quickDiscountPreAmt")
                        .vQuickPreAmtForPrice = PosCommonApi.getSingleTagXml(.vXmlSetting, "quickPreAmtForPrice")
                    Catch ex As Exception


                    End Try

                    '6/32015
                    Try
                        ' The category button count goes through Val and has its own Try, so it
                        ' loads even when the preset group fails.
                        .vNumberOfMenuFoodTypeBotton = PosCommonApi.Val(PosCommonApi.getSingleTagXml(.vXmlSetting, "numberOfMenuFoodTypeBotton"))
                    Catch ex As Exception


                    End Try

                    Try
                        ' The sub-category button count is first in this group. A failure on it
                        ' skips all five map address values and the use-map flag.
                        .vNumberOfMenuSubFoodTypeBotton = PosCommonApi.Val(PosCommonApi.getSingleTagXml(.vXmlSetting, "numberOfMenuSubFoodTypeBotton"))
                        ' The map address fields are plain text from the XML. They are separate
                        ' from the decrypted address columns, and neither set overwrites the other
                        ' here.
                        .vMapStreetNumber = PosCommonApi.getSingleTagXml(.vXmlSetting, "mapStreetNumber")
                        .vMapStreetName = PosCommonApi.getSingleTagXml(.vXmlSetting, "mapStreetName")
                        .vMapCity = PosCommonApi.getSingleTagXml(.vXmlSetting, "mapCity")
                        .vMapState = PosCommonApi.getSingleTagXml(.vXmlSetting, "mapState")
                        .vMapZipCode = PosCommonApi.getSingleTagXml(.vXmlSetting, "mapZipCode")

                        ' The use-map flag is read after the five map fields, so it is set only if
                        ' all of them succeeded.
                        .vIsUseStoreMapAddress = PosCommonApi.getSingleTagXml(.vXmlSetting, "isUseStoreMapAddress")

                    Catch ex As Exception


                    End Try


                    '2/11/2016
                    Try
                        ' The open-order flag and the serial object flag share one group.
                        .vDoNotShowOpenOrderInMakeANewOrder = PosCommonApi.getSingleTagXml(.vXmlSetting, "doNotShowOpenOrderInMakeANewOrder")
                        .vDoNotUseSerialObject = PosCommonApi.getSingleTagXml(.vXmlSetting, "doNotUseSerialObject")
                    Catch ex As Exception


                    End Try

                    Try
                        ' This group holds five domain values. The update interval is kept as tag
                        ' text, not converted with Val.
                        .vDomainID = PosCommonApi.getSingleTagXml(.vXmlSetting, "domainID")
                        .vDomainUpdateLink = PosCommonApi.getSingleTagXml(.vXmlSetting, "domainUpdateLink")
                        .vDomainPort = PosCommonApi.getSingleTagXml(.vXmlSetting, "domainPort")
                        .vDomainAutoUpdateIntervalInMinutes = PosCommonApi.getSingleTagXml(.vXmlSetting, "domainAutoUpdateIntervalInMinutes")
                        .vDomainEnable = PosCommonApi.getSingleTagXml(.vXmlSetting, "domainEnable")
                    Catch ex As Exception

                    End Try
                    Try
                        ' The reward point flag comes before the domain password and the
                        ' send-to-kitchen choice. A failure on it skips both.
                        .vIsAllowUseCurrentOrderOrderRewardPoint = PosCommonApi.getSingleTagXml(.vXmlSetting, "isAllowUseCurrentOrderOrderRewardPoint")
                        .vDomainPassword = PosCommonApi.getSingleTagXml(.vXmlSetting, "domainPassword")
                        .vAllowUserChooseSendToKitchenOrNot = PosCommonApi.getSingleTagXml(.vXmlSetting, "allowUserChooseSendToKitchenOrNot")

                    Catch ex As Exception

                    End Try

                    Try
                        ' The cash-in/cash-out flag sits alone in its Try.
                        .vUseCashInCashOut = PosCommonApi.getSingleTagXml(.vXmlSetting, "useCashInCashOut")
                    Catch ex As Exception

                    End Try

                    Try

                        ' This ten-line group starts with the report mode flag and ends with
                        ' doNotGoBackDishEvenAutoWith. Its line-feed count is the only value in
                        ' the group converted with Val.
                        .vIsUseReportMode = PosCommonApi.getSingleTagXml(.vXmlSetting, "isUseReportMode")
                        .vEnableSystemControlSetting = PosCommonApi.getSingleTagXml(.vXmlSetting, "enableSystemControlSetting")
                        .vSystemLabelForeColor = PosCommonApi.getSingleTagXml(.vXmlSetting, "systemLabelForeColor")

                        .vdoNotOverwriteCustInfoByPhoneNo = PosCommonApi.getSingleTagXml(.vXmlSetting, "doNotOverwriteCustInfoByPhoneNo")
                        .vUseIngredientReportForCMS = PosCommonApi.getSingleTagXml(.vXmlSetting, "useIngredientReportForCMS")
                        .vUseIngredientInventory = PosCommonApi.getSingleTagXml(.vXmlSetting, "useIngredientInventory")
                        .vEnableGenerateIngreditReport = PosCommonApi.getSingleTagXml(.vXmlSetting, "enableGenerateIngreditReport")
                        .vAutoGenerateIngredientReportItemTime = PosCommonApi.getSingleTagXml(.vXmlSetting, "autoGenerateIngredientReportItemTime")
                        ' The kitchen end line-feed count goes through Val. The top line-feed
                        ' counts read in the large group below are kept as text.
                        .vPrintNLineFeeForKitchenReceiptAtEnd = PosCommonApi.Val(PosCommonApi.getSingleTagXml(.vXmlSetting, "printNLineFeeForKitchenReceiptAtEnd"))
                        ' Read again at the start of the next group. An exception on any earlier
                        ' line in this group skips this line, but the value still gets set there.
                        .vDoNotGoBackDishEvenAutoWith = PosCommonApi.getSingleTagXml(.vXmlSetting, "doNotGoBackDishEvenAutoWith")

                    Catch ex As Exception

                    End Try

                    Try
                        ' This repeats the read from the group above. The value is still set when
                        ' that group stopped early on one of the lines before its own read of this
                        ' tag.
                        .vDoNotGoBackDishEvenAutoWith = PosCommonApi.getSingleTagXml(.vXmlSetting, "doNotGoBackDishEvenAutoWith")
                        ' Everything after the repeated read in this group depends on that read
                        ' succeeding first.
                        .vDoNotShowIssueCoupon = PosCommonApi.getSingleTagXml(.vXmlSetting, "doNotShowIssueCoupon")
                        .vShowWarningIfOrderIsNotSendToKitchen = PosCommonApi.getSingleTagXml(.vXmlSetting, "showWarningIfOrderIsNotSendToKitchen")
                        .vIsBoldFontForReceiptPrint = PosCommonApi.getSingleTagXml(.vXmlSetting, "isBoldFontForReceiptPrint")
                        .vSeperateLineAsDishButton = PosCommonApi.getSingleTagXml(.vXmlSetting, "seperateLineAsDishButton")

                        .vUseOrderDisplayForInputDish = PosCommonApi.getSingleTagXml(.vXmlSetting, "useOrderDisplayForInputDish")

                        ' The three dish colours are kept as text and not parsed here.
                        .vStrDishBackgroundColor = PosCommonApi.getSingleTagXml(.vXmlSetting, "strDishBackgroundColor")
                        .vStrDishSendTokitchenColor = PosCommonApi.getSingleTagXml(.vXmlSetting, "strDishSendTokitchenColor")
                        .vStrDishNotSendKitchenColor = PosCommonApi.getSingleTagXml(.vXmlSetting, "strDishNotSendKitchenColor")
                        .vDisableAddTipButtonOnAllOrder = PosCommonApi.getSingleTagXml(.vXmlSetting, "disableAddTipButtonOnAllOrder")


                    Catch ex As Exception

                    End Try

                    Try
                        ' The tip suggestion note comes before the card server ID flag.
                        .vTipSuggestionNote = PosCommonApi.getSingleTagXml(.vXmlSetting, "tipSuggestionNote")
                        .vEnableCreditCardServerID = PosCommonApi.getSingleTagXml(.vXmlSetting, "enableCreditCardServerID")
                    Catch ex As Exception

                    End Try

                    Try
                        ' The no-tax cash flag sits alone in its Try.
                        .vUseNoTaxPayByCash = PosCommonApi.getSingleTagXml(.vXmlSetting, "useNoTaxPayByCash")
                    Catch ex As Exception
                    End Try

                    Try
                        ' Starts from the isShowMenuNo column. If the tag read on the next line
                        ' throws, the display-button setting keeps that column's value instead of
                        ' the storeInfo default.
                        .vIsShowMenuNoOnDisplayButton = .vIsShowMenuNo
                        .vIsShowMenuNoOnDisplayButton = PosCommonApi.getSingleTagXml(.vXmlSetting, "isShowMenuNoOnDisplayButton")
                        .visRequestManageForSignInIfForgotSignOut = PosCommonApi.getSingleTagXml(.vXmlSetting, "isRequestManageForSignInIfForgotSignOut")
                        .vIsNotifyNotCloseOrderForReport = PosCommonApi.getSingleTagXml(.vXmlSetting, "isNotifyNotCloseOrderForReport")
                        .vIsSendCreditCardTipInOneTime = PosCommonApi.getSingleTagXml(.vXmlSetting, "isSendCreditCardTipInOneTime")
                        .vdoNotPrintCustomerCopyReceipt = PosCommonApi.getSingleTagXml(.vXmlSetting, "doNotPrintCustomerCopyReceipt")
                        ' The report method goes through Val. The flags around it are assigned as
                        ' tag text.
                        .vIntReportMethod = PosCommonApi.Val(PosCommonApi.getSingleTagXml(.vXmlSetting, "intReportMethod"))
                        .vDoNotPrintSplitInfoForSubDish = PosCommonApi.getSingleTagXml(.vXmlSetting, "doNotPrintSplitInfoForSubDish")

                        .vdoNotNeedConfimForAddingTip = PosCommonApi.getSingleTagXml(.vXmlSetting, "doNotNeedConfimForAddingTip")
                        ' The runner exception printer is kept as a name string.
                        .vRunnerExceptionPrinter = PosCommonApi.getSingleTagXml(.vXmlSetting, "runnerExceptionPrinter")
                    Catch ex As Exception

                    End Try

                    Try
                        ' The liquor discount maximum is kept as tag text, unlike
                        ' maxPercentDiscount later, which goes through Val.
                        .vMaxLiqourDiscForPreferedAccount = PosCommonApi.getSingleTagXml(.vXmlSetting, "maxLiqourDiscForPreferedAccount")
                        .vScheduleDiscountDesription = PosCommonApi.getSingleTagXml(.vXmlSetting, "scheduleDiscountDesription")

                        .vLiqourDiscountDescription = PosCommonApi.getSingleTagXml(.vXmlSetting, "liqourDiscountDescription")
                        .vDisableVipDiscount = PosCommonApi.getSingleTagXml(.vXmlSetting, "disableVipDiscount")
                        .vDoNotShowRequestFtForAutoRequest = PosCommonApi.getSingleTagXml(.vXmlSetting, "doNotShowRequestFtForAutoRequest")
                        .vDisableVoidButton = PosCommonApi.getSingleTagXml(.vXmlSetting, "disableVoidButton")
                        .vShowHappyHourButton = PosCommonApi.getSingleTagXml(.vXmlSetting, "showHappyHourButton")
                        .vHappyHourDiscDescription = PosCommonApi.getSingleTagXml(.vXmlSetting, "happyHourDiscDescription")

                        .vHappyHourStrDiscount = PosCommonApi.getSingleTagXml(.vXmlSetting, "happyHourStrDiscount")
                        .vEnableRealTimeOutStockWithoutReloadSetting = PosCommonApi.getSingleTagXml(.vXmlSetting, "enableRealTimeOutStockWithoutReloadSetting")


                        ' The card receipt font size is assigned as tag text without Val.
                        .vCreditCardReceiptFontSize = PosCommonApi.getSingleTagXml(.vXmlSetting, "creditCardReceiptFontSize")

                        .vIsAllDiscountAfterTax = PosCommonApi.getSingleTagXml(.vXmlSetting, "isAllDiscountAfterTax")
                        .vUseDefaultAreaCode = PosCommonApi.getSingleTagXml(.vXmlSetting, "useDefaultAreaCode")
                        ' The default area code is kept as text, so a leading zero in the tag is
                        ' preserved.
                        .vDefaultAreaCode = PosCommonApi.getSingleTagXml(.vXmlSetting, "defaultAreaCode")

                        .vDisableMultiPagePrint = PosCommonApi.getSingleTagXml(.vXmlSetting, "disableMultiPagePrint")

                        .vAllowChangeDishUpAfterSendToKitchen = PosCommonApi.getSingleTagXml(.vXmlSetting, "allowChangeDishUpAfterSendToKitchen")

                        .vIsAfterTaxCouponDisc = PosCommonApi.getSingleTagXml(.vXmlSetting, "isAfterTaxCouponDisc")
                        .vDoNotUseMultiThreadPrinting = PosCommonApi.getSingleTagXml(.vXmlSetting, "doNotUseMultiThreadPrinting")
                        ' The keypad method goes through Val and is the last read in its group.
                        .vIntKeyPadMethod = PosCommonApi.Val(PosCommonApi.getSingleTagXml(.vXmlSetting, "intKeyPadMethod"))

                    Catch ex As Exception

                    End Try
                    Try
                        .vDoNotShowPecentageForTip = PosCommonApi.getSingleTagXml(.vXmlSetting, "doNotShowPecentageForTip")
                        .vDoNotCapitalDishName = PosCommonApi.getSingleTagXml(.vXmlSetting, "doNotCapitalDishName")
                        .vShowOriginalTotal = PosCommonApi.getSingleTagXml(.vXmlSetting, "showOriginalTotal")
                        .vUseOriginalTotalCalculateTip = PosCommonApi.getSingleTagXml(.vXmlSetting, "useOriginalTotalCalculateTip")
                        .vShowTotalOrderDiscount = PosCommonApi.getSingleTagXml(.vXmlSetting, "showTotalOrderDiscount")
                        .vWebOrderStrDiscount = PosCommonApi.getSingleTagXml(.vXmlSetting, "webOrderStrDiscount")
                        .vIsPrintCopyRunnerToReceipt = PosCommonApi.getSingleTagXml(.vXmlSetting, "isPrintCopyRunnerToReceipt")
                        ' The kitchen print method and the hide code both go through Val. A
                        ' failure on the kitchen method skips the hide code and its zero rule.
                        .vPrintKitchenMethod = PosCommonApi.Val(PosCommonApi.getSingleTagXml(.vXmlSetting, "printKitchenMethod"))
                        .vHideCode = PosCommonApi.Val(PosCommonApi.getSingleTagXml(.vXmlSetting, "hideCode"))
                        ' Zero is treated as unset and becomes 5, so a hide code of 0 can never be
                        ' kept. Negative values pass through unchanged. This only runs if every
                        ' line above it in this group succeeded; otherwise the hide code keeps its
                        ' prior value.
                        If (.vHideCode = 0) Then
                            .vHideCode = 5
                        End If
                        .vEnableSlideShow = PosCommonApi.getSingleTagXml(.vXmlSetting, "enableSlideShow")

                        .vSelectEmployeeTypeMethod = PosCommonApi.getSingleTagXml(.vXmlSetting, "selectEmployeeTypeMethod")
                        ' The receipt copy count is taken without Val, unlike the packing and
                        ' runner copy counts read earlier through Val.
                        .vNumOfPrintingForReceipt = PosCommonApi.getSingleTagXml(.vXmlSetting, "numOfPrintingForReceipt")


                        ' The penny round-off method goes through Val.
                        .vTypeMethodPennyRoundOff = PosCommonApi.Val(PosCommonApi.getSingleTagXml(.vXmlSetting, "typeMethodPennyRoundOff"))

                        ' The packing copy setting is kept as raw text and not split here.
                        .vStrNumberOfCopySettingForPacking = PosCommonApi.getSingleTagXml(.vXmlSetting, "strNumberOfCopySettingForPacking")

                        .vIsAlwayPopUpEnterPriceForAddingSubDish = PosCommonApi.getSingleTagXml(.vXmlSetting, "isAlwayPopUpEnterPriceForAddingSubDish")
                        .vIsAlwayPopUpEnterPriceForMoreSubDish = PosCommonApi.getSingleTagXml(.vXmlSetting, "isAlwayPopUpEnterPriceForMoreSubDish")
                        .vIsAlwayPopUpEnterPriceForOnSideSubDish = PosCommonApi.getSingleTagXml(.vXmlSetting, "isAlwayPopUpEnterPriceForOnSideSubDish")

                        .vIsRequireMgmPasswordForDuplicateCCTran = PosCommonApi.getSingleTagXml(.vXmlSetting, "isRequireMgmPasswordForDuplicateCCTran")
                        .visPopUpSelectPrintCheckType = PosCommonApi.getSingleTagXml(.vXmlSetting, "isPopUpSelectPrintCheckType")
                        .vdoNotShowPrintTopLineOnReceipt = PosCommonApi.getSingleTagXml(.vXmlSetting, "doNotShowPrintTopLineOnReceipt")
                        .visShowViewOrderLogButton = PosCommonApi.getSingleTagXml(.vXmlSetting, "isShowViewOrderLogButton")
                        .vdoNotShowSaleReturnButtonForAddEditGiftCard = PosCommonApi.getSingleTagXml(.vXmlSetting, "doNotShowSaleReturnButtonForAddEditGiftCard")
                        .vdoNotPrintLogoOnCreditCard = PosCommonApi.getSingleTagXml(.vXmlSetting, "doNotPrintLogoOnCreditCard")

                        ' The sub-dish print method and the time card method go through Val.
                        .vPrintSubDishMethod = PosCommonApi.Val(PosCommonApi.getSingleTagXml(.vXmlSetting, "printSubDishMethod"))
                        .vIntTimeCardMethod = PosCommonApi.Val(PosCommonApi.getSingleTagXml(.vXmlSetting, "intTimeCardMethod"))

                        .vEnableBeforeSignOutPopUpAskForReportTip = PosCommonApi.getSingleTagXml(.vXmlSetting, "enableBeforeSignOutPopUpAskForReportTip")
                        ' The auto sign-out flag is the last read in this long group. Any earlier
                        ' failure in the group leaves it at its prior value.
                        .vEnableAutoSignOutForTimeCard = PosCommonApi.getSingleTagXml(.vXmlSetting, "enableAutoSignOutForTimeCard")
                    Catch ex As Exception

                    End Try
                    Try
                        ' The empty top lines and the tip credit go through Val.
                        .vNEmpetyLineOnTopReceipt = PosCommonApi.Val(PosCommonApi.getSingleTagXml(.vXmlSetting, "nEmpetyLineOnTopReceipt"))
                        .vTipCredit = PosCommonApi.Val(PosCommonApi.getSingleTagXml(.vXmlSetting, "tipCredit"))

                        ' The spread-hour threshold goes through Val.
                        .vspreadHourAfterNHourForADay = PosCommonApi.Val(PosCommonApi.getSingleTagXml(.vXmlSetting, "spreadHourAfterNHourForADay"))


                        .vSpreadHourRate = PosCommonApi.Val(PosCommonApi.getSingleTagXml(.vXmlSetting, "spreadHourRate"))
                        ' The weekly regular hours go through Val.
                        .vTotalReguarHourPerWeekForTimeCard = PosCommonApi.Val(PosCommonApi.getSingleTagXml(.vXmlSetting, "totalReguarHourPerWeekForTimeCard"))

                        ' The employee rate flag is read last in this group.
                        .vUseCurrentEmployeeRate = PosCommonApi.getSingleTagXml(.vXmlSetting, "useCurrentEmployeeRate")
                    Catch ex As Exception

                    End Try
                    Try
                        ' The FTP password, port, server, flag and user name are read as separate
                        ' text values. The port stays text.
                        .vFtpWebOrderPassword = PosCommonApi.getSingleTagXml(.vXmlSetting, "ftpWebOrderPassword")
                        .vFtpWebOrderPort = PosCommonApi.getSingleTagXml(.vXmlSetting, "ftpWebOrderPort")
                        .vFtpWebOrderServer = PosCommonApi.getSingleTagXml(.vXmlSetting, "ftpWebOrderServer")
                        .vIsUseFtpServerGetNewWebOrder = PosCommonApi.getSingleTagXml(.vXmlSetting, "isUseFtpServerGetNewWebOrder")
                        .vFtpWebOrderUserName = PosCommonApi.getSingleTagXml(.vXmlSetting, "ftpWebOrderUserName")
                        ' The reservation report font size goes through Val.
                        .vReservationReportFontSize = PosCommonApi.Val(PosCommonApi.getSingleTagXml(.vXmlSetting, "reservationReportFontSize"))

                        .vIsShowAllSubDishForOrderDetailList = PosCommonApi.getSingleTagXml(.vXmlSetting, "isShowAllSubDishForOrderDetailList")
                        .vDoNotAllowToChangeOrderType = PosCommonApi.getSingleTagXml(.vXmlSetting, "doNotAllowToChangeOrderType")
                        .vUseOrderTypeInvoiceSeq = PosCommonApi.getSingleTagXml(.vXmlSetting, "useOrderTypeInvoiceSeq")
                        .vdoNotAllowToPayZeroOrder = PosCommonApi.getSingleTagXml(.vXmlSetting, "doNotAllowToPayZeroOrder")
                        .vShowContinueToPaySplitOrder = PosCommonApi.getSingleTagXml(.vXmlSetting, "showContinueToPaySplitOrder")

                        .vDoNotShowUpExistingCardNumber = PosCommonApi.getSingleTagXml(.vXmlSetting, "doNotShowUpExistingCardNumber")
                        .vIsDisplaySizeNameOnEndOfDish = PosCommonApi.getSingleTagXml(.vXmlSetting, "isDisplaySizeNameOnEndOfDish")
                        ' maxAppeDiscForPreferedAccount is kept as tag text, not converted with
                        ' Val.
                        .vMaxAppeDiscForPreferedAccount = PosCommonApi.getSingleTagXml(.vXmlSetting, "maxAppeDiscForPreferedAccount")
                        .vAppeDiscountDescription = PosCommonApi.getSingleTagXml(.vXmlSetting, "appeDiscountDescription")

                    Catch ex As Exception

                    End Try
                    Try
                        .vDoNotPrintPackingName = PosCommonApi.getSingleTagXml(.vXmlSetting, "doNotPrintPackingName")
                        .visPrintOrderNumberInOneLine = PosCommonApi.getSingleTagXml(.vXmlSetting, "isPrintOrderNumberInOneLine")
                        .vIsPrintTotalCountForLabel = PosCommonApi.getSingleTagXml(.vXmlSetting, "isPrintTotalCountForLabel")
                        .vEnableHardRestrictMode = PosCommonApi.getSingleTagXml(.vXmlSetting, "enableHardRestrictMode")
                        .vDoNotShowDineButtonInTakeOutScreen = PosCommonApi.getSingleTagXml(.vXmlSetting, "doNotShowDineButtonInTakeOutScreen")
                        .vShowAdditionalTipFieldInCreditCardReceipt = PosCommonApi.getSingleTagXml(.vXmlSetting, "showAdditionalTipFieldInCreditCardReceipt")
                        ' This value is stored whole as returned. It is not parsed in this method.
                        .vXmlFoodFamilyGroupOfPercentageForSale = PosCommonApi.getSingleTagXml(.vXmlSetting, "xmlFoodFamilyGroupOfPercentageForSale")

                        ' The two percentage limits go through Val.
                        .vMaxPercentDiscount = PosCommonApi.Val(PosCommonApi.getSingleTagXml(.vXmlSetting, "maxPercentDiscount"))
                        .vMaxPercentCouponDisc = PosCommonApi.Val(PosCommonApi.getSingleTagXml(.vXmlSetting, "maxPercentCouponDisc"))

                        .vIsShowTimeCardTotalByTimeSession = PosCommonApi.getSingleTagXml(.vXmlSetting, "isShowTimeCardTotalByTimeSession")
                        .vDoNotShowTotalWageOnTimeCardReport = PosCommonApi.getSingleTagXml(.vXmlSetting, "doNotShowTotalWageOnTimeCardReport")
                        .vFirstCategoryPageByOrderTypeSetting = PosCommonApi.getSingleTagXml(.vXmlSetting, "firstCategoryPageByOrderTypeSetting")
                        .vAlertTextForSendToPrinter = PosCommonApi.getSingleTagXml(.vXmlSetting, "alertTextForSendToPrinter")
                        ' The no-tip card setting is kept as tag text.
                        .vNoTipSettingCreditCardTran = PosCommonApi.getSingleTagXml(.vXmlSetting, "noTipSettingCreditCardTran")


                        .vDoNotCheckTotalForCreditCardCloseBatch = PosCommonApi.getSingleTagXml(.vXmlSetting, "doNotCheckTotalForCreditCardCloseBatch")
                        .vDoNotShowCCreditNumberForNewOrder = PosCommonApi.getSingleTagXml(.vXmlSetting, "doNotShowCCreditNumberForNewOrder")
                        .vIsPrintSignOutNoteForTimeCard = PosCommonApi.getSingleTagXml(.vXmlSetting, "isPrintSignOutNoteForTimeCard")
                        .vIsEmptySpaceBetweenDishNameForReceipt = PosCommonApi.getSingleTagXml(.vXmlSetting, "isEmptySpaceBetweenDishNameForReceipt")
                        .vIsEmptySpaceBetweenDishNameForPacking = PosCommonApi.getSingleTagXml(.vXmlSetting, "isEmptySpaceBetweenDishNameForPacking")
                        .vIsEmptySpaceBetweenDishNameForKitchen = PosCommonApi.getSingleTagXml(.vXmlSetting, "isEmptySpaceBetweenDishNameForKitchen")
                        .vIsShowOrderTipForTimeCardReport = PosCommonApi.getSingleTagXml(.vXmlSetting, "isShowOrderTipForTimeCardReport")
                        .vIsPickUpPrintCallingNo = PosCommonApi.getSingleTagXml(.vXmlSetting, "isPickUpPrintCallingNo")
                        ' The enable flag is followed by six per-type printer names. A failure on
                        ' the flag skips all six.
                        .vEnableKitchenPrinterExName = PosCommonApi.getSingleTagXml(.vXmlSetting, "enableKitchenPrinterExName")
                        .vPrinterNameExDelivery = PosCommonApi.getSingleTagXml(.vXmlSetting, "printerNameExDelivery")
                        .vPrinterNameExBar = PosCommonApi.getSingleTagXml(.vXmlSetting, "printerNameExBar")
                        .vPrinterNameExDineIn = PosCommonApi.getSingleTagXml(.vXmlSetting, "printerNameExDineIn")
                        .vPrinterNameExPickUp = PosCommonApi.getSingleTagXml(.vXmlSetting, "printerNameExPickUp")
                        .vPrinterNameExStay = PosCommonApi.getSingleTagXml(.vXmlSetting, "printerNameExStay")
                        .vPrinterNameExToGo = PosCommonApi.getSingleTagXml(.vXmlSetting, "printerNameExToGo")
                    Catch ex As Exception
                    End Try
                    ' This is outside every Try, so the fallback applies even when the group above
                    ' stopped early, provided a row was read.
                    If .vAlertTextForSendToPrinter = "" Then
                        .vAlertTextForSendToPrinter = "^_^  ^_^"
                    End If
                    Try
                        ' The printing font is read first, so a failure on it skips every later
                        ' read in this group, including all fourteen group discounts. The two font
                        ' fallbacks after the group still run.
                        .vFontNameForPrinting = PosCommonApi.getSingleTagXml(.vXmlSetting, "fontNameForPrinting")
                        .vDisplayFontNameForButton = PosCommonApi.getSingleTagXml(.vXmlSetting, "displayFontNameForButton")
                        ' The dish and category font sizes are kept as tag text.
                        .vDisplayFontSizeForDishButton = PosCommonApi.getSingleTagXml(.vXmlSetting, "displayFontSizeForDishButton")
                        .vDisplayFontSizeForCategoryButton = PosCommonApi.getSingleTagXml(.vXmlSetting, "displayFontSizeForCategoryButton")
                        .vDoNotChangeFontSizeForDishButton = PosCommonApi.getSingleTagXml(.vXmlSetting, "doNotChangeFontSizeForDishButton")
                        .vDoNotChangeFontSizeForCategoryButton = PosCommonApi.getSingleTagXml(.vXmlSetting, "doNotChangeFontSizeForCategoryButton")


                        .visUseAutoSubDishFollowByOrderDishDisplayScreen = PosCommonApi.getSingleTagXml(.vXmlSetting, "isUseAutoSubDishFollowByOrderDishDisplayScreen")
                        .vDoNotDoItemDiscountForLiqour = PosCommonApi.getSingleTagXml(.vXmlSetting, "doNotDoItemDiscountForLiqour")
                        .vIsShowPopSelectDiscountForAllDishItem = PosCommonApi.getSingleTagXml(.vXmlSetting, "isShowPopSelectDiscountForAllDishItem")
                        .vEnablePackingPrinterExName = PosCommonApi.getSingleTagXml(.vXmlSetting, "enablePackingPrinterExName")
                        .vRequirePasswordForOpenDrawer = PosCommonApi.getSingleTagXml(.vXmlSetting, "requirePasswordForOpenDrawer")

                        ' The invoice start number goes through Val.
                        .vInvoiceNoStartWithNNumber = PosCommonApi.Val(PosCommonApi.getSingleTagXml(.vXmlSetting, "invoiceNoStartWithNNumber"))

                        ' The fourteen group discount tags carry an xml prefix that the properties
                        ' lack. Each property holds its tag text unchanged.
                        .vGroupDisc1 = PosCommonApi.getSingleTagXml(.vXmlSetting, "xmlGroupDisc1")
                        .vGroupDisc2 = PosCommonApi.getSingleTagXml(.vXmlSetting, "xmlGroupDisc2")
                        .vGroupDisc3 = PosCommonApi.getSingleTagXml(.vXmlSetting, "xmlGroupDisc3")
                        .vGroupDisc4 = PosCommonApi.getSingleTagXml(.vXmlSetting, "xmlGroupDisc4")
                        .vGroupDisc5 = PosCommonApi.getSingleTagXml(.vXmlSetting, "xmlGroupDisc5")
                        .vGroupDisc6 = PosCommonApi.getSingleTagXml(.vXmlSetting, "xmlGroupDisc6")
                        .vGroupDisc7 = PosCommonApi.getSingleTagXml(.vXmlSetting, "xmlGroupDisc7")

                        .vGroupDisc8 = PosCommonApi.getSingleTagXml(.vXmlSetting, "xmlGroupDisc8")
                        .vGroupDisc9 = PosCommonApi.getSingleTagXml(.vXmlSetting, "xmlGroupDisc9")
                        .vGroupDisc10 = PosCommonApi.getSingleTagXml(.vXmlSetting, "xmlGroupDisc10")

                        .vGroupDisc11 = PosCommonApi.getSingleTagXml(.vXmlSetting, "xmlGroupDisc11")
                        .vGroupDisc12 = PosCommonApi.getSingleTagXml(.vXmlSetting, "xmlGroupDisc12")
                        .vGroupDisc13 = PosCommonApi.getSingleTagXml(.vXmlSetting, "xmlGroupDisc13")
                        .vGroupDisc14 = PosCommonApi.getSingleTagXml(.vXmlSetting, "xmlGroupDisc14")

                    Catch ex As Exception

                    End Try

                    ' These font fallbacks are outside the Try, so a font name that is empty or
                    ' was skipped still becomes "Terminal" or "Arial".
                    If .vFontNameForPrinting = "" Then
                        .vFontNameForPrinting = "Terminal"
                    End If
                    If .vDisplayFontNameForButton = "" Then
                        .vDisplayFontNameForButton = "Arial"
                    End If
                    ' This Try holds close to four hundred assignments in a single block. The
                    ' first line that throws ends the whole block, so every setting after it keeps
                    ' the value storeInfo gave it. That includes the section and continue symbol
                    ' defaults near the end. A new setting added here carries the same risk: if
                    ' its tag text can't convert to the property's type, every later line in the
                    ' block is skipped.
                    Try
                        ' The tag is spelled isShowDeliveyFeeOnOrderScreen, without the r. Keep it
                        ' as written.
                        .vIsShowDeliveyFeeOnOrderScreen = PosCommonApi.getSingleTagXml(.vXmlSetting, "isShowDeliveyFeeOnOrderScreen")
                        .vIsUseLowestPriceForAutoDiscount = PosCommonApi.getSingleTagXml(.vXmlSetting, "isUseLowestPriceForAutoDiscount")
                        .vCancelGroupDiscountIfUseDiscCoupon = PosCommonApi.getSingleTagXml(.vXmlSetting, "cancelGroupDiscountIfUseDiscCoupon")

                        .vRequirePasswordForOpenPrice = PosCommonApi.getSingleTagXml(.vXmlSetting, "requirePasswordForOpenPrice")
                        .vDoNotAllowOnlineOrderThisTime = PosCommonApi.getSingleTagXml(.vXmlSetting, "doNotAllowOnlineOrderThisTime")
                        .vEnableExtraTipButton = PosCommonApi.getSingleTagXml(.vXmlSetting, "enableExtraTipButton")
                        .vIsUseCookingStylePrice = PosCommonApi.getSingleTagXml(.vXmlSetting, "isUseCookingStylePrice")
                        .vIsShowPayByPaymentTypeButton = PosCommonApi.getSingleTagXml(.vXmlSetting, "isShowPayByPaymentTypeButton")
                        .vIsAutoRefillStockIn = PosCommonApi.getSingleTagXml(.vXmlSetting, "isAutoRefillStockIn")
                        .vIsUse24HourTimeForIngredientReport = PosCommonApi.getSingleTagXml(.vXmlSetting, "isUse24HourTimeForIngredientReport")
                        .vUseRunnerKitchenDisplay = PosCommonApi.getSingleTagXml(.vXmlSetting, "useRunnerKitchenDisplay")
                        .vLimitCreditCardForPaid = PosCommonApi.getSingleTagXml(.vXmlSetting, "limitCreditCardForPaid")
                        .vLimitAmountForDelivery = PosCommonApi.getSingleTagXml(.vXmlSetting, "limitAmountForDelivery")
                        ' The time card tip type and the gift card method go through Val.
                        .vTypeTipTimeCardReport = PosCommonApi.Val(PosCommonApi.getSingleTagXml(.vXmlSetting, "typeTipTimeCardReport"))
                        .vGiftCardMethod = PosCommonApi.Val(PosCommonApi.getSingleTagXml(.vXmlSetting, "giftCardMethod"))
                        ' The open time detail is kept as text, separate from the parsed web-order
                        ' open time.
                        .vWebOrderOpenTimeDetail = PosCommonApi.getSingleTagXml(.vXmlSetting, "webOrderOpenTimeDetail")
                        .vIsUseWeorderOpenTimeDetail = PosCommonApi.getSingleTagXml(.vXmlSetting, "isUseWeorderOpenTimeDetail")
                        .vWebOrderDeliveryWithinNMiles = PosCommonApi.getSingleTagXml(.vXmlSetting, "webOrderDeliveryWithinNMiles")

                        .vIsDeliveryPrintCallingNo = PosCommonApi.getSingleTagXml(.vXmlSetting, "isDeliveryPrintCallingNo")
                        .vIsPrintPaidStatusOnCallingReceipt = PosCommonApi.getSingleTagXml(.vXmlSetting, "isPrintPaidStatusOnCallingReceipt")
                        .vEnableReceiptPrinterExName = PosCommonApi.getSingleTagXml(.vXmlSetting, "enableReceiptPrinterExName")

                        .vIsUseSaveWebOrderInPosSystem = PosCommonApi.getSingleTagXml(.vXmlSetting, "isUseSaveWebOrderInPosSystem")
                        .vSqlSettingForCustomer = PosCommonApi.getSingleTagXml(.vXmlSetting, "sqlSettingForCustomer")
                        ' Built from the string read on the line above. A failure earlier in the
                        ' large group skips both lines.
                        .vCustomerSqlInfo = PosCommonApi.getSqlSettingInfo(.vSqlSettingForCustomer)
                        .vIsEnableSynDataFromCMS = PosCommonApi.getSingleTagXml(.vXmlSetting, "isEnableSynDataFromCMS")
                        .vIsUseWsWebServerGetNewOrder = PosCommonApi.getSingleTagXml(.vXmlSetting, "isUseWsWebServerGetNewOrder")
                        ' The web services address, login ID and password are stored as tag text.
                        .vWsWebOrderWebServicesAddress = PosCommonApi.getSingleTagXml(.vXmlSetting, "wsWebOrderWebServicesAddress")
                        .vWsWeborderLoginID = PosCommonApi.getSingleTagXml(.vXmlSetting, "wsWeborderLoginID")
                        .vWsWebOrderPassword = PosCommonApi.getSingleTagXml(.vXmlSetting, "wsWebOrderPassword")
                        .vIsShowTotalDeliveryOnTakeOutScreen = PosCommonApi.getSingleTagXml(.vXmlSetting, "isShowTotalDeliveryOnTakeOutScreen")
                        .vDoNotPrintCashierLiabilityReport = PosCommonApi.getSingleTagXml(.vXmlSetting, "doNotPrintCashierLiabilityReport")
                        .vUseCounterReport = PosCommonApi.getSingleTagXml(.vXmlSetting, "useCounterReport")
                        .vIsShowPriceChangeOnReceipt = PosCommonApi.getSingleTagXml(.vXmlSetting, "isShowPriceChangeOnReceipt")

                        .vIsPrintEmployeeSaleReportForSignOut = PosCommonApi.getSingleTagXml(.vXmlSetting, "isPrintEmployeeSaleReportForSignOut")
                        ' The globalTransport user ID, password and URL are read as text.
                        .vGlobalTransportUserID = PosCommonApi.getSingleTagXml(.vXmlSetting, "globalTransportUserID")
                        .vGlobalTransportPassword = PosCommonApi.getSingleTagXml(.vXmlSetting, "globalTransportPassword")
                        .vGlobalTransportWsUrl = PosCommonApi.getSingleTagXml(.vXmlSetting, "globalTransportWsUrl")
                        .vIsShowAccountReceived = PosCommonApi.getSingleTagXml(.vXmlSetting, "isShowAccountReceived")
                        .vIsPopUpSelectDiscountType = PosCommonApi.getSingleTagXml(.vXmlSetting, "isPopUpSelectDiscountType")
                        .vIsOnlyOpenDrawerEmployeeCanOpen = PosCommonApi.getSingleTagXml(.vXmlSetting, "isOnlyOpenDrawerEmployeeCanOpen")
                        .vIsPrintInvoiceTime = PosCommonApi.getSingleTagXml(.vXmlSetting, "isPrintInvoiceTime")
                        .vIsShowEmployeeSaleReportButtonOnTimeCard = PosCommonApi.getSingleTagXml(.vXmlSetting, "isShowEmployeeSaleReportButtonOnTimeCard")
                        .vDoNotPrintDiscountOnKitchen = PosCommonApi.getSingleTagXml(.vXmlSetting, "doNotPrintDiscountOnKitchen")
                        .vIsEnableSynchGiftCardTransaction = PosCommonApi.getSingleTagXml(.vXmlSetting, "isEnableSynchGiftCardTransaction")
                        .vDoNotPrintNumberOfPrint = PosCommonApi.getSingleTagXml(.vXmlSetting, "doNotPrintNumberOfPrint")
                        .vIsUseAutoSendEmail = PosCommonApi.getSingleTagXml(.vXmlSetting, "isUseAutoSendEmail")
                        .vIsShowTipFieldOnReceipt = PosCommonApi.getSingleTagXml(.vXmlSetting, "isShowTipFieldOnReceipt")
                        .vDoNotUseDeliveryForWebOrder = PosCommonApi.getSingleTagXml(.vXmlSetting, "doNotUseDeliveryForWebOrder")
                        .vDoNotUsePickupForWebOrder = PosCommonApi.getSingleTagXml(.vXmlSetting, "doNotUsePickupForWebOrder")
                        .vNEmptySpaceBetweenDishName = PosCommonApi.getSingleTagXml(.vXmlSetting, "nEmptySpaceBetweenDishName")
                        .vUseTableGroupAdvanceSetting = PosCommonApi.getSingleTagXml(.vXmlSetting, "useTableGroupAdvanceSetting")
                        .vRequirePasswordForMemo = PosCommonApi.getSingleTagXml(.vXmlSetting, "requirePasswordForMemo")
                        .vIsSetAutoBatchCreditCard = PosCommonApi.getSingleTagXml(.vXmlSetting, "isSetAutoBatchCreditCard")
                        ' The auto batch time is kept as text and not converted with CDate.
                        .vAutoBatchCreditCardTime = PosCommonApi.getSingleTagXml(.vXmlSetting, "autoBatchCreditCardTime")
                        .vSettingForKitchenPrinterAndDisplayXml = PosCommonApi.getSingleTagXml(.vXmlSetting, "settingForKitchenPrinterAndDisplayXml")
                        .vIsEnableAutoSettingForKitchenPrinterAndDisplayXml = PosCommonApi.getSingleTagXml(.vXmlSetting, "isEnableAutoSettingForKitchenPrinterAndDisplayXml")
                        .vIsEnableAutoGenerateIngredientReportforAllStore = PosCommonApi.getSingleTagXml(.vXmlSetting, "isEnableAutoGenerateIngredientReportforAllStore")
                        .vIsEnableUpdateIngredientInStockForCMS = PosCommonApi.getSingleTagXml(.vXmlSetting, "isEnableUpdateIngredientInStockForCMS")
                        ' The central kitchen store ID is text, separate from the vStoreID column.
                        .vCentralKitchenStoreID = PosCommonApi.getSingleTagXml(.vXmlSetting, "centralKitchenStoreID")
                        .vIsPopUpSelectPaymentType = PosCommonApi.getSingleTagXml(.vXmlSetting, "isPopUpSelectPaymentType")
                        .vIsUseChargeitProWebServicePayment = PosCommonApi.getSingleTagXml(.vXmlSetting, "isUseChargeitProWebServicePayment")
                        .vNEmptyLinesAfterDishNameOnReceipt = PosCommonApi.getSingleTagXml(.vXmlSetting, "nEmptyLinesAfterDishNameOnReceipt")
                        .vLessThanNDishAndPrintEmptyLine = PosCommonApi.getSingleTagXml(.vXmlSetting, "lessThanNDishAndPrintEmptyLine")
                        .vDoNotShowRefundOnLastPayment = PosCommonApi.getSingleTagXml(.vXmlSetting, "doNotShowRefundOnLastPayment")
                        .vIsShowEmployeeLoginIDOnTimeCardReport = PosCommonApi.getSingleTagXml(.vXmlSetting, "isShowEmployeeLoginIDOnTimeCardReport")
                        .vDailyReportFooter = PosCommonApi.getSingleTagXml(.vXmlSetting, "dailyReportFooter")
                        .vDoNotAutoAddChangeForTipWhenPayCreditCard = PosCommonApi.getSingleTagXml(.vXmlSetting, "doNotAutoAddChangeForTipWhenPayCreditCard")
                        .vIsPopUpSelectAuthCodeForCreditCard = PosCommonApi.getSingleTagXml(.vXmlSetting, "isPopUpSelectAuthCodeForCreditCard")
                        .vIsPopUpSelectAuthCodeForCheck = PosCommonApi.getSingleTagXml(.vXmlSetting, "isPopUpSelectAuthCodeForCheck")
                        .vIsShowAddCCTipButton = PosCommonApi.getSingleTagXml(.vXmlSetting, "isShowAddCCTipButton")
                        .vDoNotPrintVoidReceipt = PosCommonApi.getSingleTagXml(.vXmlSetting, "doNotPrintVoidReceipt")
                        .vDoNotPrintVoidPackingReceipt = PosCommonApi.getSingleTagXml(.vXmlSetting, "doNotPrintVoidPackingReceipt")
                        .vDoNotPrintVoidKitchenReceipt = PosCommonApi.getSingleTagXml(.vXmlSetting, "doNotPrintVoidKitchenReceipt")
                        ' The receipt total font size is assigned as tag text.
                        .vOrderReceiptTotalFontSize = PosCommonApi.getSingleTagXml(.vXmlSetting, "orderReceiptTotalFontSize")
                        .vIsEnableUseTimesessionForMenu = PosCommonApi.getSingleTagXml(.vXmlSetting, "isEnableUseTimesessionForMenu")
                        .vIsShowGuestInfoOnDineTableLayout = PosCommonApi.getSingleTagXml(.vXmlSetting, "isShowGuestInfoOnDineTableLayout")
                        .vDoNotAllowDeleteScaleItem = PosCommonApi.getSingleTagXml(.vXmlSetting, "doNotAllowDeleteScaleItem")
                        .vIsAllowEnterChildrenAgeForGuest = PosCommonApi.getSingleTagXml(.vXmlSetting, "isAllowEnterChildrenAgeForGuest")
                        .vDisplayTableOrderTextType = PosCommonApi.getSingleTagXml(.vXmlSetting, "displayTableOrderTextType")
                        .vIsRequestCertifiedBuffetDish = PosCommonApi.getSingleTagXml(.vXmlSetting, "isRequestCertifiedBuffetDish")
                        .vIsCertifiedOrderByTotalItem = PosCommonApi.getSingleTagXml(.vXmlSetting, "isCertifiedOrderByTotalItem")
                        ' The four social link values are stored as tag text.
                        .vFaceBookLink = PosCommonApi.getSingleTagXml(.vXmlSetting, "faceBookLink")
                        .vYelpLink = PosCommonApi.getSingleTagXml(.vXmlSetting, "yelpLink")
                        .vGoogleLink = PosCommonApi.getSingleTagXml(.vXmlSetting, "googleLink")
                        .vTwitterLink = PosCommonApi.getSingleTagXml(.vXmlSetting, "twitterLink")
                        .vIsUseTimeSessionWebOrderDiscount = PosCommonApi.getSingleTagXml(.vXmlSetting, "isUseTimeSessionWebOrderDiscount")
                        .vWebOrderlunchStrDiscount = PosCommonApi.getSingleTagXml(.vXmlSetting, "webOrderlunchStrDiscount")
                        .vWebOrderdinnerStrDiscount = PosCommonApi.getSingleTagXml(.vXmlSetting, "webOrderdinnerStrDiscount")
                        .vHomePageCouponImage = PosCommonApi.getSingleTagXml(.vXmlSetting, "homePageCouponImage")
                        .vHomePageCouponLink = PosCommonApi.getSingleTagXml(.vXmlSetting, "homePageCouponLink")
                        .vDoNotUsePaymentAccount = PosCommonApi.getSingleTagXml(.vXmlSetting, "doNotUsePaymentAccount")
                        .vDoNotUsePaymentAmex = PosCommonApi.getSingleTagXml(.vXmlSetting, "doNotUsePaymentAmex")
                        .vDoNotUsePaymentCash = PosCommonApi.getSingleTagXml(.vXmlSetting, "doNotUsePaymentCash")
                        .vDoNotUsePaymentCheck = PosCommonApi.getSingleTagXml(.vXmlSetting, "doNotUsePaymentCheck")
                        .vDoNotUsePaymentDebit = PosCommonApi.getSingleTagXml(.vXmlSetting, "doNotUsePaymentDebit")
                        .vDoNotUsePaymentDiscover = PosCommonApi.getSingleTagXml(.vXmlSetting, "doNotUsePaymentDiscover")
                        .vDoNotUsePaymentEBT = PosCommonApi.getSingleTagXml(.vXmlSetting, "doNotUsePaymentEBT")
                        .vDoNotUsePaymentFoodStamp = PosCommonApi.getSingleTagXml(.vXmlSetting, "doNotUsePaymentFoodStamp")
                        .vDoNotUsePaymentGiftcard = PosCommonApi.getSingleTagXml(.vXmlSetting, "doNotUsePaymentGiftcard")
                        .vDoNotUsePaymentMaster = PosCommonApi.getSingleTagXml(.vXmlSetting, "doNotUsePaymentMaster")
                        .vDoNotUsePaymentMisc = PosCommonApi.getSingleTagXml(.vXmlSetting, "doNotUsePaymentMisc")
                        .vDoNotUsePaymentMisc1 = PosCommonApi.getSingleTagXml(.vXmlSetting, "doNotUsePaymentMisc1")
                        .vDoNotUsePaymentMisc2 = PosCommonApi.getSingleTagXml(.vXmlSetting, "doNotUsePaymentMisc2")
                        .vDoNotUsePaymentMisc3 = PosCommonApi.getSingleTagXml(.vXmlSetting, "doNotUsePaymentMisc3")
                        .vDoNotUsePaymentMisc4 = PosCommonApi.getSingleTagXml(.vXmlSetting, "doNotUsePaymentMisc4")
                        .vDoNotUsePaymentOtherCreditCard = PosCommonApi.getSingleTagXml(.vXmlSetting, "doNotUsePaymentOtherCreditCard")
                        .vDoNotUsePaymentVisa = PosCommonApi.getSingleTagXml(.vXmlSetting, "doNotUsePaymentVisa")
                        .vDoNotUsePopUpMiscPaymentType = PosCommonApi.getSingleTagXml(.vXmlSetting, "doNotUsePopUpMiscPaymentType")
                        .vUseMorePaymenTypeOnPaymentScreen = PosCommonApi.getSingleTagXml(.vXmlSetting, "useMorePaymenTypeOnPaymentScreen")
                        .vIsShowDetailForPrintTableName = PosCommonApi.getSingleTagXml(.vXmlSetting, "isShowDetailForPrintTableName")
                        .vDoNotShowPageDownAndUpForCategoryOnOrderScreen = PosCommonApi.getSingleTagXml(.vXmlSetting, "doNotShowPageDownAndUpForCategoryOnOrderScreen")
                        .vIsOnlyRoundOffCash = PosCommonApi.getSingleTagXml(.vXmlSetting, "isOnlyRoundOffCash")
                        .vIsPrintRewardPointCostValueOnReceipt = PosCommonApi.getSingleTagXml(.vXmlSetting, "isPrintRewardPointCostValueOnReceipt")
                        .vDoNotaskCustomerInfoForPickup = PosCommonApi.getSingleTagXml(.vXmlSetting, "doNotaskCustomerInfoForPickup")
                        .vIsShowPaidOrderOnTableUntilClearTable = PosCommonApi.getSingleTagXml(.vXmlSetting, "isShowPaidOrderOnTableUntilClearTable")
                        .vOtherTimeCardLink = PosCommonApi.getSingleTagXml(.vXmlSetting, "otherTimeCardLink")
                        .vOtherScheduleLink = PosCommonApi.getSingleTagXml(.vXmlSetting, "otherScheduleLink")
                        .vDoNotAllowDeleteForIngredientItemForStock = PosCommonApi.getSingleTagXml(.vXmlSetting, "doNotAllowDeleteForIngredientItemForStock")
                        ' The top and bottom line-feed counts are kept as text, unlike the kitchen
                        ' end count read earlier through Val.
                        .vPrintNLineFeeForReceiptAtTop = PosCommonApi.getSingleTagXml(.vXmlSetting, "printNLineFeeForReceiptAtTop")
                        .vPrintNLineFeeForReceiptAtBottom = PosCommonApi.getSingleTagXml(.vXmlSetting, "printNLineFeeForReceiptAtBottom")
                        .vPrintNLineFeeForKitchenReceiptAtTop = PosCommonApi.getSingleTagXml(.vXmlSetting, "printNLineFeeForKitchenReceiptAtTop")

                        .vUseAssignDriverDepartAndArrived = PosCommonApi.getSingleTagXml(.vXmlSetting, "useAssignDriverDepartAndArrived")
                        .vPrintDishNameMethod = PosCommonApi.getSingleTagXml(.vXmlSetting, "printDishNameMethod")
                        .vIsShowClearTableButton = PosCommonApi.getSingleTagXml(.vXmlSetting, "isShowClearTableButton")
                        .vIsShowTipReportUnderManageScreen = PosCommonApi.getSingleTagXml(.vXmlSetting, "isShowTipReportUnderManageScreen")
                        .vBackgroundLayoutColorForTable = PosCommonApi.getSingleTagXml(.vXmlSetting, "backgroundLayoutColorForTable")
                        .vIsPrintSellByDateInLabel = PosCommonApi.getSingleTagXml(.vXmlSetting, "isPrintSellByDateInLabel")
                        .vIsUseTerminalSettingForChargeProSetupString = PosCommonApi.getSingleTagXml(.vXmlSetting, "isUseTerminalSettingForChargeProSetupString")
                        ' The tax-included rate is assigned as tag text.
                        .vTaxIncludeAmountRate = PosCommonApi.getSingleTagXml(.vXmlSetting, "taxIncludeAmountRate")
                        .vIsShowTaxIncludeAmount = PosCommonApi.getSingleTagXml(.vXmlSetting, "isShowTaxIncludeAmount")
                        .vIsShowShortReportUnderManageScreen = PosCommonApi.getSingleTagXml(.vXmlSetting, "isShowShortReportUnderManageScreen")
                        .vDoNotUseSavePasswordFuncton = PosCommonApi.getSingleTagXml(.vXmlSetting, "doNotUseSavePasswordFuncton")
                        .vIsPrintCloseInputDishForm = PosCommonApi.getSingleTagXml(.vXmlSetting, "isPrintCloseInputDishForm")
                        .vDoNotIncludeHosterGuest = PosCommonApi.getSingleTagXml(.vXmlSetting, "doNotIncludeHosterGuest")
                        .vKitchenPrintSectionSymbolLine = PosCommonApi.getSingleTagXml(.vXmlSetting, "kitchenPrintSectionSymbolLine")
                        .vKitchenPrintContinueSymbolLine = PosCommonApi.getSingleTagXml(.vXmlSetting, "kitchenPrintContinueSymbolLine")

                        ' These defaults are inside the large group. They apply only if every
                        ' assignment above them in that group succeeded. If one of those throws,
                        ' both symbols keep whatever storeInfo set, which may be empty.
                        If .vKitchenPrintSectionSymbolLine = "" Then
                            .vKitchenPrintSectionSymbolLine = "="
                        End If
                        If .vKitchenPrintContinueSymbolLine = "" Then
                            .vKitchenPrintContinueSymbolLine = "-"
                        End If
                        ' These reads come after the symbol defaults, so they run only if the
                        ' defaults above ran.
                        .vIsShowTotalSaleInTipReport = PosCommonApi.getSingleTagXml(.vXmlSetting, "isShowTotalSaleInTipReport")
                        .vIsEnableFingerPrintForPassword = PosCommonApi.getSingleTagXml(.vXmlSetting, "isEnableFingerPrintForPassword")
                        .vIsShowPayoutInMainScreen = PosCommonApi.getSingleTagXml(.vXmlSetting, "isShowPayoutInMainScreen")
                        .vIsAllowBreakDownQtyDiscount = PosCommonApi.getSingleTagXml(.vXmlSetting, "isAllowBreakDownQtyDiscount")
                        .vIsRequirePasswordForReprintEvenAddNewItem = PosCommonApi.getSingleTagXml(.vXmlSetting, "isRequirePasswordForReprintEvenAddNewItem")
                        .vIsMergeSubNameToDishNameForKitchen = PosCommonApi.getSingleTagXml(.vXmlSetting, "isMergeSubNameToDishNameForKitchen")
                        .vIsShowTipFieldOnReceiptOnlyWebOrder = PosCommonApi.getSingleTagXml(.vXmlSetting, "isShowTipFieldOnReceiptOnlyWebOrder")
                        .vIsShowCouponIDButtonOnPayment = PosCommonApi.getSingleTagXml(.vXmlSetting, "isShowCouponIDButtonOnPayment")
                        .vIsPrintCreditCardReceiptWithSignature = PosCommonApi.getSingleTagXml(.vXmlSetting, "isPrintCreditCardReceiptWithSignature")
                        .vIsTipIncludeTaxForPercentage = PosCommonApi.getSingleTagXml(.vXmlSetting, "isTipIncludeTaxForPercentage")
                        .vIsMiscChargeIncludeTaxForPercentage = PosCommonApi.getSingleTagXml(.vXmlSetting, "isMiscChargeIncludeTaxForPercentage")
                        .vIsUseStartEndCategory = PosCommonApi.getSingleTagXml(.vXmlSetting, "isUseStartEndCategory")
                        .vIsPrintQtyCountOnPackingReceipt = PosCommonApi.getSingleTagXml(.vXmlSetting, "isPrintQtyCountOnPackingReceipt")
                        .vIsShowDeliveryFeeOnTop = PosCommonApi.getSingleTagXml(.vXmlSetting, "isShowDeliveryFeeOnTop")
                        .vIsUseDoNotPrintForSpecificPrinter = PosCommonApi.getSingleTagXml(.vXmlSetting, "isUseDoNotPrintForSpecificPrinter")
                        .vIsAllowReturnMode = PosCommonApi.getSingleTagXml(.vXmlSetting, "isAllowReturnMode")
                        .vDoNotPopUpSelectDateForReservation = PosCommonApi.getSingleTagXml(.vXmlSetting, "doNotPopUpSelectDateForReservation")
                        .vIsAllowSelectSendDishByWithoutSelectParentDish = PosCommonApi.getSingleTagXml(.vXmlSetting, "isAllowSelectSendDishByWithoutSelectParentDish")
                        .vIsUseTerminalSettingFromServer = PosCommonApi.getSingleTagXml(.vXmlSetting, "isUseTerminalSettingFromServer")
                        .vIsShowEatInAndTakeOut = PosCommonApi.getSingleTagXml(.vXmlSetting, "isShowEatInAndTakeOut")
                        .vIsUseCountDishAsGuest = PosCommonApi.getSingleTagXml(.vXmlSetting, "isUseCountDishAsGuest")
                        .vEnableAdvanceCreditCardSetting = PosCommonApi.getSingleTagXml(.vXmlSetting, "enableAdvanceCreditCardSetting")
                        ' The advance card receipt setting is kept as text.
                        .vAdvanceCreditCardReceiptSetting = PosCommonApi.getSingleTagXml(.vXmlSetting, "advanceCreditCardReceiptSetting")
                        .vWebReququestReportIsEnable = PosCommonApi.getSingleTagXml(.vXmlSetting, "webReququestReportIsEnable")
                        ' The web report store ID, token and URL are stored as tag text.
                        .vWebRequestReportStoreID = PosCommonApi.getSingleTagXml(.vXmlSetting, "webRequestReportStoreID")
                        .vWebRequestReportTokenID = PosCommonApi.getSingleTagXml(.vXmlSetting, "webRequestReportTokenID")
                        .vWebRequestReportUrl = PosCommonApi.getSingleTagXml(.vXmlSetting, "webRequestReportUrl")
                        .vIsUseLocalFolderGetNewWebOrder = PosCommonApi.getSingleTagXml(.vXmlSetting, "isUseLocalFolderGetNewWebOrder")
                        .vIsUsePopSelectSendAllForHibachTable = PosCommonApi.getSingleTagXml(.vXmlSetting, "isUsePopSelectSendAllForHibachTable")
                        .vIsRequestCertifiedLiqourDish = PosCommonApi.getSingleTagXml(.vXmlSetting, "isRequestCertifiedLiqourDish")
                        .vIsPrintSignInNoteForTimeCard = PosCommonApi.getSingleTagXml(.vXmlSetting, "isPrintSignInNoteForTimeCard")
                        .vDoNotUseMultiPaymentButton = PosCommonApi.getSingleTagXml(.vXmlSetting, "doNotUseMultiPaymentButton")
                        .vIsPrintHibachiSeatNo = PosCommonApi.getSingleTagXml(.vXmlSetting, "isPrintHibachiSeatNo")
                        .vTypeReceiptHibachiReceipt = PosCommonApi.getSingleTagXml(.vXmlSetting, "typeReceiptHibachiReceipt")
                        ' The hibachi box count is kept as text.
                        .vNTimeHibachiBoxForReceipt = PosCommonApi.getSingleTagXml(.vXmlSetting, "nTimeHibachiBoxForReceipt")
                        .vFlipHibachiTable = PosCommonApi.getSingleTagXml(.vXmlSetting, "flipHibachiTable")
                        .vDoNotAllowSignOutIfTheOrderIsNotclosedYet = PosCommonApi.getSingleTagXml(.vXmlSetting, "doNotAllowSignOutIfTheOrderIsNotclosedYet")
                        .vIsUseCalculateOverTimeBySingleWeekForTimeCard = PosCommonApi.getSingleTagXml(.vXmlSetting, "isUseCalculateOverTimeBySingleWeekForTimeCard")

                        ' The misc payment flags are split: Misc through Misc4 appear earlier in
                        ' this block and Misc5 through Misc9 appear here.
                        .vDoNotUsePaymentMisc5 = PosCommonApi.getSingleTagXml(.vXmlSetting, "doNotUsePaymentMisc5")
                        .vDoNotUsePaymentMisc6 = PosCommonApi.getSingleTagXml(.vXmlSetting, "doNotUsePaymentMisc6")
                        .vDoNotUsePaymentMisc7 = PosCommonApi.getSingleTagXml(.vXmlSetting, "doNotUsePaymentMisc7")
                        .vDoNotUsePaymentMisc8 = PosCommonApi.getSingleTagXml(.vXmlSetting, "doNotUsePaymentMisc8")
                        .vDoNotUsePaymentMisc9 = PosCommonApi.getSingleTagXml(.vXmlSetting, "doNotUsePaymentMisc9")
                        .vDoNotUsePaymentWeChatPay = PosCommonApi.getSingleTagXml(.vXmlSetting, "doNotUsePaymentWeChatPay")
                        .vDoNotUsePaymentAliPay = PosCommonApi.getSingleTagXml(.vXmlSetting, "doNotUsePaymentAliPay")
                        .vDoNotOpenCashdrawerIfTotalisUnderAmount = PosCommonApi.getSingleTagXml(.vXmlSetting, "doNotOpenCashdrawerIfTotalisUnderAmount")
                        .vIsUseWechatAndAliPayProcessingPayment = PosCommonApi.getSingleTagXml(.vXmlSetting, "isUseWechatAndAliPayProcessingPayment")
                        .vCitconStoreCode = PosCommonApi.getSingleTagXml(.vXmlSetting, "citconStoreCode")
                        ' The tag is citonTimeZone, while the one above it is citconStoreCode.
                        ' Keep each key as written.
                        .vCitonTimeZone = PosCommonApi.getSingleTagXml(.vXmlSetting, "citonTimeZone")
                        ' The menu number format's fallback sits outside this block, so it still
                        ' becomes "[menu#]" if this read is skipped.
                        .vMenuNoPrintFormat = PosCommonApi.getSingleTagXml(.vXmlSetting, "menuNoPrintFormat")
                        .vSubOrderDishNamePrefix = PosCommonApi.getSingleTagXml(.vXmlSetting, "subOrderDishNamePrefix")
                        .vSubOrderdishNamePost = PosCommonApi.getSingleTagXml(.vXmlSetting, "subOrderdishNamePost")
                        ' The title font fallback to Terminal sits outside this block and is
                        ' separate from the printing font fallback.
                        .vTitleFontNameForPrinting = PosCommonApi.getSingleTagXml(.vXmlSetting, "titleFontNameForPrinting")
                        .vNSpaceBetweenQtyAndDishForDishPrinting = PosCommonApi.getSingleTagXml(.vXmlSetting, "nSpaceBetweenQtyAndDishForDishPrinting")
                        ' The column count, row count and font offset are compared with 0 after
                        ' the block to apply their defaults.
                        .vMyAutoSubItemLayoutNColumnItem = PosCommonApi.getSingleTagXml(.vXmlSetting, "myAutoSubItemLayoutNColumnItem")
                        .vMyAutoSubItemLayoutNRowItem = PosCommonApi.getSingleTagXml(.vXmlSetting, "myAutoSubItemLayoutNRowItem")
                        .vMyAutosubItemLayoutFontSizePlus = PosCommonApi.getSingleTagXml(.vXmlSetting, "myAutosubItemLayoutFontSizePlus")
                        .vIsEnableScaleItemUseFingerprintForNewOrder = PosCommonApi.getSingleTagXml(.vXmlSetting, "isEnableScaleItemUseFingerprintForNewOrder")
                        ' The dish separator and the on-top symbol get their defaults after the
                        ' block.
                        .vSeperateDishLine = PosCommonApi.getSingleTagXml(.vXmlSetting, "seperateDishLine")
                        .vPrintLineSymbolForOnTopDish = PosCommonApi.getSingleTagXml(.vXmlSetting, "printLineSymbolForOnTopDish")
                        .vIntTipSuggetionPrintingVersion = PosCommonApi.getSingleTagXml(.vXmlSetting, "intTipSuggetionPrintingVersion")
                        .vIsPrintTipDetailReportForTimeCardSignOut = PosCommonApi.getSingleTagXml(.vXmlSetting, "isPrintTipDetailReportForTimeCardSignOut")

                        .vIsDisplayListItemHorizontal = PosCommonApi.getSingleTagXml(.vXmlSetting, "isDisplayListItemHorizontal")
                        .vIsUseScreenForCallingNo = PosCommonApi.getSingleTagXml(.vXmlSetting, "isUseScreenForCallingNo")
                        .vIsUseAutoTipByTotalAmount = PosCommonApi.getSingleTagXml(.vXmlSetting, "isUseAutoTipByTotalAmount")
                        .vTotalAmountOverCertainAmountAndAutoTipIsEnable = PosCommonApi.getSingleTagXml(.vXmlSetting, "totalAmountOverCertainAmountAndAutoTipIsEnable")


                        ' These dish layout values have no fallback after the block, unlike the
                        ' sub-item layout values.
                        .vMyDishItemLayoutNRowItem = PosCommonApi.getSingleTagXml(.vXmlSetting, "myDishItemLayoutNRowItem")
                        .vMyDishItemLayoutNColumnItem = PosCommonApi.getSingleTagXml(.vXmlSetting, "myDishItemLayoutNColumnItem")
                        .vMyDishItemLayoutFontSizePlus = PosCommonApi.getSingleTagXml(.vXmlSetting, "myDishItemLayoutFontSizePlus")
                        .vIsUseCurrentTimeForItemDiscountSchedule = PosCommonApi.getSingleTagXml(.vXmlSetting, "isUseCurrentTimeForItemDiscountSchedule")
                        .vIsShowMultiPaymentAmountOnOriginalReceipt = PosCommonApi.getSingleTagXml(.vXmlSetting, "isShowMultiPaymentAmountOnOriginalReceipt")

                        .vIsShowInvoiceNoOnTop = PosCommonApi.getSingleTagXml(.vXmlSetting, "isShowInvoiceNoOnTop")
                        ' The invoice-number font size is kept as text.
                        .vIntFontSizeforInvoiceNoOnly = PosCommonApi.getSingleTagXml(.vXmlSetting, "intFontSizeforInvoiceNoOnly")
                        .vIsShowPriceOnButtonForMenu = PosCommonApi.getSingleTagXml(.vXmlSetting, "isShowPriceOnButtonForMenu")
                        .vSelfOrderOrderQuantityLimitPerItem = PosCommonApi.getSingleTagXml(.vXmlSetting, "selfOrderOrderQuantityLimitPerItem")
                        .vSelfOrderDoNotAllowSelfInputRequest = PosCommonApi.getSingleTagXml(.vXmlSetting, "selfOrderDoNotAllowSelfInputRequest")

                        ' The mobile menu heights are kept as text.
                        .vClientMobileMenuDishItemHeight = PosCommonApi.getSingleTagXml(.vXmlSetting, "clientMobileMenuDishItemHeight")
                        .vClientMobileMenuFoodTypeHeight = PosCommonApi.getSingleTagXml(.vXmlSetting, "clientMobileMenuFoodTypeHeight")

                        .vClientMobileMenuColumnCountHorizontal = PosCommonApi.getSingleTagXml(.vXmlSetting, "clientMobileMenuColumnCountHorizontal")
                        .vClientMobileMenuColumnCountVertical = PosCommonApi.getSingleTagXml(.vXmlSetting, "clientMobileMenuColumnCountVertical")
                        .vClientMobileMenuItemDonotUsebackGroundColor = PosCommonApi.getSingleTagXml(.vXmlSetting, "clientMobileMenuItemDonotUsebackGroundColor")
                        .vClientMobileOrderTypeItemHeight = PosCommonApi.getSingleTagXml(.vXmlSetting, "clientMobileOrderTypeItemHeight")
                        .vClientMobileAItemImagePercentageOfWidthVertical = PosCommonApi.getSingleTagXml(.vXmlSetting, "clientMobileAItemImagePercentageOfWidthVertical")
                        .vClientMobileAItemImagePercentageOfWidthHorizontal = PosCommonApi.getSingleTagXml(.vXmlSetting, "clientMobileAItemImagePercentageOfWidthHorizontal")
                        .vClientMobibeItemImageThumbSize = PosCommonApi.getSingleTagXml(.vXmlSetting, "clientMobibeItemImageThumbSize")
                        .vClientMobibeOrderTypeImageThumbSize = PosCommonApi.getSingleTagXml(.vXmlSetting, "clientMobibeOrderTypeImageThumbSize")
                        .vClientMobileAItemImageSize = PosCommonApi.getSingleTagXml(.vXmlSetting, "clientMobileAItemImageSize")
                        .vClientMobileMenuLayoutType = PosCommonApi.getSingleTagXml(.vXmlSetting, "clientMobileMenuLayoutType")
                        .vSelfOrderDoNotShowEnglishNChinese = PosCommonApi.getSingleTagXml(.vXmlSetting, "selfOrderDoNotShowEnglishNChinese")
                        .vSelfOrderDoNotShowExitButton = PosCommonApi.getSingleTagXml(.vXmlSetting, "selfOrderDoNotShowExitButton")
                        .vClientMobileBackgroundImageSize = PosCommonApi.getSingleTagXml(.vXmlSetting, "clientMobileBackgroundImageSize")
                        .vClientMobileImageHeightLessThanItemHeight = PosCommonApi.getSingleTagXml(.vXmlSetting, "clientMobileImageHeightLessThanItemHeight")
                        .vClientMobileIsPopupEnterGuestNumber = PosCommonApi.getSingleTagXml(.vXmlSetting, "clientMobileIsPopupEnterGuestNumber")

                        .vClientMobileLabelFontSize = PosCommonApi.getSingleTagXml(.vXmlSetting, "clientMobileLabelFontSize")
                        .vClientMobileTitleLabelFontSize = PosCommonApi.getSingleTagXml(.vXmlSetting, "clientMobileTitleLabelFontSize")
                        .vClientMobileButtonFontSize = PosCommonApi.getSingleTagXml(.vXmlSetting, "clientMobileButtonFontSize")
                        .vClientMobileAfterDoneMessage = PosCommonApi.getSingleTagXml(.vXmlSetting, "clientMobileAfterDoneMessage")
                        .vClientMobileIsAllowChangeTable = PosCommonApi.getSingleTagXml(.vXmlSetting, "clientMobileIsAllowChangeTable")
                        .vClientMobileSystemButtonIsShowText = PosCommonApi.getSingleTagXml(.vXmlSetting, "clientMobileSystemButtonIsShowText")

                        .vClientMobileIsShowCallServerButton = PosCommonApi.getSingleTagXml(.vXmlSetting, "clientMobileIsShowCallServerButton")
                        .vClientMobileIsShowPriceOnEmenu = PosCommonApi.getSingleTagXml(.vXmlSetting, "clientMobileIsShowPriceOnEmenu")
                        .vClientMobileUseEmenuFontSettingForIphoneToo = PosCommonApi.getSingleTagXml(.vXmlSetting, "clientMobileUseEmenuFontSettingForIphoneToo")

                        ' The self-order layout counts are kept as text.
                        .vSelfOrderLayoutNRowsDish = PosCommonApi.getSingleTagXml(.vXmlSetting, "selfOrderLayoutNRowsDish")
                        .vSelfOrderlayoutNColumnsDish = PosCommonApi.getSingleTagXml(.vXmlSetting, "selfOrderlayoutNColumnsDish")
                        .vSelfOrderlayoutNColumnsFoodType = PosCommonApi.getSingleTagXml(.vXmlSetting, "selfOrderlayoutNColumnsFoodType")
                        .vSelfOrderLayoutNRowsFoodType = PosCommonApi.getSingleTagXml(.vXmlSetting, "selfOrderLayoutNRowsFoodType")

                        ' The self-order colours and font are stored as tag text.
                        .vSelfOrderBackgroundColor = PosCommonApi.getSingleTagXml(.vXmlSetting, "selfOrderBackgroundColor")
                        .vSelfOrderForeColor = PosCommonApi.getSingleTagXml(.vXmlSetting, "selfOrderForeColor")
                        .vSelfOrderSelectColor = PosCommonApi.getSingleTagXml(.vXmlSetting, "selfOrderSelectColor")
                        .vSelfOrderFontSize = PosCommonApi.getSingleTagXml(.vXmlSetting, "selfOrderFontSize")
                        .vSelfOrderFontName = PosCommonApi.getSingleTagXml(.vXmlSetting, "selfOrderFontName")
                        .vSelfOrderIsDisplayAllSelection = PosCommonApi.getSingleTagXml(.vXmlSetting, "selfOrderIsDisplayAllSelection")
                        .vIsShowManualModifyTotalOnReport = PosCommonApi.getSingleTagXml(.vXmlSetting, "isShowManualModifyTotalOnReport")

                        .vSelfOrderButtonBackGroundColor = PosCommonApi.getSingleTagXml(.vXmlSetting, "selfOrderButtonBackGroundColor")
                        .vSelfOrderControlButtonForeColor = PosCommonApi.getSingleTagXml(.vXmlSetting, "selfOrderControlButtonForeColor")
                        .vSelfOrderIsShowRewardFunction = PosCommonApi.getSingleTagXml(.vXmlSetting, "selfOrderIsShowRewardFunction")

                        .vSelfOrderDoNotShowLabel = PosCommonApi.getSingleTagXml(.vXmlSetting, "selfOrderDoNotShowLabel")
                        .vSelfOrderTopScreenSpace = PosCommonApi.getSingleTagXml(.vXmlSetting, "selfOrderTopScreenSpace")
                        .vSelfOrderButtomScreenSpace = PosCommonApi.getSingleTagXml(.vXmlSetting, "selfOrderButtomScreenSpace")


                        .vDoNotShowCashStatementInReport = PosCommonApi.getSingleTagXml(.vXmlSetting, "doNotShowCashStatementInReport")
                        .vSelfOrderDoNotShowPageButtonInItemList = PosCommonApi.getSingleTagXml(.vXmlSetting, "selfOrderDoNotShowPageButtonInItemList")
                        .vDoNotAllowChangeQtForScaleItem = PosCommonApi.getSingleTagXml(.vXmlSetting, "doNotAllowChangeQtForScaleItem")
                        .vStayInTableLayoutEvenInTakeOutMode = PosCommonApi.getSingleTagXml(.vXmlSetting, "stayInTableLayoutEvenInTakeOutMode")
                        .vRememberLastActionForTableLayout = PosCommonApi.getSingleTagXml(.vXmlSetting, "rememberLastActionForTableLayout")
                        .vClientMobilePopUpMessageAtEnterNewOrder = PosCommonApi.getSingleTagXml(.vXmlSetting, "clientMobilePopUpMessageAtEnterNewOrder")
                        .vClientMobileIsPopUpMessageAtEnterNewOrder = PosCommonApi.getSingleTagXml(.vXmlSetting, "clientMobileIsPopUpMessageAtEnterNewOrder")

                        .vSelfOrderIsShowHistoryButton = PosCommonApi.getSingleTagXml(.vXmlSetting, "selfOrderIsShowHistoryButton")
                        ' The history minutes are kept as text.
                        .vSelfOrderLoadNMinutesHistory = PosCommonApi.getSingleTagXml(.vXmlSetting, "selfOrderLoadNMinutesHistory")
                        .vSelfOrderDishLayoutLabelHeight = PosCommonApi.getSingleTagXml(.vXmlSetting, "selfOrderDishLayoutLabelHeight")
                        .vTipSuggestionNote2 = PosCommonApi.getSingleTagXml(.vXmlSetting, "tipSuggestionNote2")
                        .vTipSuggestionFontSizePlus = PosCommonApi.getSingleTagXml(.vXmlSetting, "tipSuggestionFontSizePlus")
                        .vIsUsesuggestionNote2AfterSetTipAmount = PosCommonApi.getSingleTagXml(.vXmlSetting, "isUsesuggestionNote2AfterSetTipAmount")
                        .vIsUseManuallyEnterCallingNo = PosCommonApi.getSingleTagXml(.vXmlSetting, "isUseManuallyEnterCallingNo")
                        .vManuallyCallingNoFontSizePlus = PosCommonApi.getSingleTagXml(.vXmlSetting, "manuallyCallingNoFontSizePlus")
                        .vIsPrintingNameOnKitchenReceipt = PosCommonApi.getSingleTagXml(.vXmlSetting, "isPrintingNameOnKitchenReceipt")
                        .vSelfOrderPopEnterCallingNo = PosCommonApi.getSingleTagXml(.vXmlSetting, "selfOrderPopEnterCallingNo")
                        .vIsAllowSaveOrderInOrderTypeBar = PosCommonApi.getSingleTagXml(.vXmlSetting, "isAllowSaveOrderInOrderTypeBar")
                        .vSelfOrderMobileAddToCartMethod = PosCommonApi.getSingleTagXml(.vXmlSetting, "selfOrderMobileAddToCartMethod")
                        ' The portrait and landscape percentages are kept as text.
                        .vSelfOrderMobileOrderDetailPortraitNPercentage = PosCommonApi.getSingleTagXml(.vXmlSetting, "selfOrderMobileOrderDetailPortraitNPercentage")
                        .vSelfOrderMobileOrderDetaillandscapeNPercentage = PosCommonApi.getSingleTagXml(.vXmlSetting, "selfOrderMobileOrderDetaillandscapeNPercentage")
                        .vSelfOrderAllowSelectPrintingForReceipt = PosCommonApi.getSingleTagXml(.vXmlSetting, "selfOrderAllowSelectPrintingForReceipt")
                        .vSelfOrderAllowSelectTipAmount = PosCommonApi.getSingleTagXml(.vXmlSetting, "selfOrderAllowSelectTipAmount")
                        .vSelfOrderShowTapToOrderLabelOnNewOrder = PosCommonApi.getSingleTagXml(.vXmlSetting, "selfOrderShowTapToOrderLabelOnNewOrder")
                        .vIsShowTotalBeforeTipAmountOnReceipt = PosCommonApi.getSingleTagXml(.vXmlSetting, "isShowTotalBeforeTipAmountOnReceipt")
                        .vIsUseReportCountOneCheckForSplitOrder = PosCommonApi.getSingleTagXml(.vXmlSetting, "isUseReportCountOneCheckForSplitOrder")

                        .vDisableGiftCard = PosCommonApi.getSingleTagXml(.vXmlSetting, "disableGiftCard")
                        .vDisableReward = PosCommonApi.getSingleTagXml(.vXmlSetting, "disableReward")
                        .vDisableIssueCoupon = PosCommonApi.getSingleTagXml(.vXmlSetting, "disableIssueCoupon")
                        .vIsPopUpSelectTerminalNoForBatchClose = PosCommonApi.getSingleTagXml(.vXmlSetting, "isPopUpSelectTerminalNoForBatchClose")
                        .vNumOfCharacterPerLineForModifyNoteForReport = PosCommonApi.getSingleTagXml(.vXmlSetting, "numOfCharacterPerLineForModifyNoteForReport")
                        .vIsSaveSelfOrderForWebOrderBeforePay = PosCommonApi.getSingleTagXml(.vXmlSetting, "isSaveSelfOrderForWebOrderBeforePay")
                        ' The online order store ID is separate from the storeID column.
                        .vOnlineOrderStoreID = PosCommonApi.getSingleTagXml(.vXmlSetting, "onlineOrderStoreID")
                        .vIsAllowModifyTimeCardInTimeCardScreen = PosCommonApi.getSingleTagXml(.vXmlSetting, "isAllowModifyTimeCardInTimeCardScreen")

                        .vIsShowSurchargeButton = PosCommonApi.getSingleTagXml(.vXmlSetting, "isShowSurchargeButton")
                        .vIsUseAutoSurcharge = PosCommonApi.getSingleTagXml(.vXmlSetting, "isUseAutoSurcharge")
                        ' The surcharge string is kept as raw text.
                        .vAutoStrSurcharge = PosCommonApi.getSingleTagXml(.vXmlSetting, "autoStrSurcharge")
                        .vIsAutoNoSurChargeForCashPayment = PosCommonApi.getSingleTagXml(.vXmlSetting, "isAutoNoSurChargeForCashPayment")
                        .vSelfOrderLoadAllOptionFontSize = PosCommonApi.getSingleTagXml(.vXmlSetting, "selfOrderLoadAllOptionFontSize")
                        .vSelfOrderOptionItemWidthPercentage = PosCommonApi.getSingleTagXml(.vXmlSetting, "selfOrderOptionItemWidthPercentage")

                        .vAutoAdjustDaylightSavingTime = PosCommonApi.getSingleTagXml(.vXmlSetting, "autoAdjustDaylightSavingTime")
                        ' The time zone ID is kept as text and is not validated here.
                        .vSystemTimeZoneID = PosCommonApi.getSingleTagXml(.vXmlSetting, "systemTimeZoneID")
                        ' The five time section IDs are stored as text.
                        .vTimeSectionIDStr1 = PosCommonApi.getSingleTagXml(.vXmlSetting, "timeSectionIDStr1")
                        .vTimeSectionIDStr2 = PosCommonApi.getSingleTagXml(.vXmlSetting, "timeSectionIDStr2")
                        .vTimeSectionIDStr3 = PosCommonApi.getSingleTagXml(.vXmlSetting, "timeSectionIDStr3")
                        .vTimeSectionIDStr4 = PosCommonApi.getSingleTagXml(.vXmlSetting, "timeSectionIDStr4")
                        .vTimeSectionIDStr5 = PosCommonApi.getSingleTagXml(.vXmlSetting, "timeSectionIDStr5")

                        ' The after-done and help messages get their fallbacks outside the block.
                        .vSelfOrderAfterDoneMsg = PosCommonApi.getSingleTagXml(.vXmlSetting, "selfOrderAfterDoneMsg")
                        .vSelfOrderHelpMsg = PosCommonApi.getSingleTagXml(.vXmlSetting, "selfOrderHelpMsg")

                        .vIsUseTaxIncludedForLiqour = PosCommonApi.getSingleTagXml(.vXmlSetting, "isUseTaxIncludedForLiqour")
                        .vIsAutoSendReportAfterBatchClose = PosCommonApi.getSingleTagXml(.vXmlSetting, "isAutoSendReportAfterBatchClose")
                        .vIsShowTipDetailReportBeforeSignOut = PosCommonApi.getSingleTagXml(.vXmlSetting, "isShowTipDetailReportBeforeSignOut")
                        .vIsShowOtherDetailOnTimeCardReport = PosCommonApi.getSingleTagXml(.vXmlSetting, "isShowOtherDetailOnTimeCardReport")
                        .vDoNotShowViewMyHourInTimeCard = PosCommonApi.getSingleTagXml(.vXmlSetting, "doNotShowViewMyHourInTimeCard")
                        .vIsPrintAllEmployeeTimeCardReportShort = PosCommonApi.getSingleTagXml(.vXmlSetting, "isPrintAllEmployeeTimeCardReportShort")

                        .vMyFoodTypeItemLayoutNRowItem = PosCommonApi.getSingleTagXml(.vXmlSetting, "myFoodTypeItemLayoutNRowItem")
                        .vMyFoodTypeItemLayoutNColumnItem = PosCommonApi.getSingleTagXml(.vXmlSetting, "myFoodTypeItemLayoutNColumnItem")
                        .vIsUseLargeSummaryReport = PosCommonApi.getSingleTagXml(.vXmlSetting, "isUseLargeSummaryReport")
                        .vDisableAddDishForOrderHistory = PosCommonApi.getSingleTagXml(.vXmlSetting, "disableAddDishForOrderHistory")
                        .vIsAlwayShowSearchAbbrButtonForCookingStyle = PosCommonApi.getSingleTagXml(.vXmlSetting, "isAlwayShowSearchAbbrButtonForCookingStyle")
                        .vIsAlwayShowSearchAbbrButtonForAccessory = PosCommonApi.getSingleTagXml(.vXmlSetting, "isAlwayShowSearchAbbrButtonForAccessory")
                        .vIsAlwayShowSEarchAbbrButtonForRequest = PosCommonApi.getSingleTagXml(.vXmlSetting, "isAlwayShowSEarchAbbrButtonForRequest")
                        .vDoNotIncludeAutoOptionForSelfOrder = PosCommonApi.getSingleTagXml(.vXmlSetting, "doNotIncludeAutoOptionForSelfOrder")
                        .vServerAllPhyicalNetworkMacAddress = PosCommonApi.getSingleTagXml(.vXmlSetting, "serverAllPhyicalNetworkMacAddress")
                        .vIsPrintOrderDishByAlphabet = PosCommonApi.getSingleTagXml(.vXmlSetting, "isPrintOrderDishByAlphabet")
                        .vIsReportVoidOrderTransactionInMail = PosCommonApi.getSingleTagXml(.vXmlSetting, "isReportVoidOrderTransactionInMail")
                        .vIsReportVoidDishTransactionInMail = PosCommonApi.getSingleTagXml(.vXmlSetting, "isReportVoidDishTransactionInMail")
                        .vIsShowOrderPaymentDetailInReport = PosCommonApi.getSingleTagXml(.vXmlSetting, "isShowOrderPaymentDetailInReport")
                        .vDoNotIncludedTaxForSurcharge = PosCommonApi.getSingleTagXml(.vXmlSetting, "doNotIncludedTaxForSurcharge")
                        ' The discount type setting is kept as raw text.
                        .vStrDiscountTypeSetting = PosCommonApi.getSingleTagXml(.vXmlSetting, "strDiscountTypeSetting")

                        .vDoNotUseCouponAmount = PosCommonApi.getSingleTagXml(.vXmlSetting, "doNotUseCouponAmount")
                        .vIntTipSuggetionPrintingVerisionForReceipt = PosCommonApi.getSingleTagXml(.vXmlSetting, "intTipSuggetionPrintingVerisionForReceipt")
                        .vEnableAutoSignInForTimeCard = PosCommonApi.getSingleTagXml(.vXmlSetting, "enableAutoSignInForTimeCard")
                        .vIsUseQuickDiscountTypeButton = PosCommonApi.getSingleTagXml(.vXmlSetting, "isUseQuickDiscountTypeButton")
                        ' The quick discount method, type and string are stored as text.
                        .vQuickDiscountTypeMethod = PosCommonApi.getSingleTagXml(.vXmlSetting, "quickDiscountTypeMethod")
                        .vQuickDiscountType = PosCommonApi.getSingleTagXml(.vXmlSetting, "quickDiscountType")
                        .vQuickDiscountTypeStrDiscount = PosCommonApi.getSingleTagXml(.vXmlSetting, "quickDiscountTypeStrDiscount")
                        .vIsUseAutoDailyReport = PosCommonApi.getSingleTagXml(.vXmlSetting, "isUseAutoDailyReport")
                        ' The auto daily report time is kept as text.
                        .vAutoDailyReportTime = PosCommonApi.getSingleTagXml(.vXmlSetting, "autoDailyReportTime")
                        .vIsPrintRewardPointOnReceipt = PosCommonApi.getSingleTagXml(.vXmlSetting, "isPrintRewardPointOnReceipt")
                        .vStoreWebsite = PosCommonApi.getSingleTagXml(.vXmlSetting, "storeWebsite")
                        .vTypeRewardPointHostService = PosCommonApi.getSingleTagXml(.vXmlSetting, "typeRewardPointHostService")
                        ' The URI, client ID and secret are read as plain text.
                        .vHeroHostServiceWebApiUri = PosCommonApi.getSingleTagXml(.vXmlSetting, "heroHostServiceWebApiUri")
                        .vHeroHostServiceClientID = PosCommonApi.getSingleTagXml(.vXmlSetting, "heroHostServiceClientID")
                        .vHeroHostserviceClientSecret = PosCommonApi.getSingleTagXml(.vXmlSetting, "heroHostserviceClientSecret")
                        .vIsUseCustomerSelfScanForGettingRewardPoint = PosCommonApi.getSingleTagXml(.vXmlSetting, "isUseCustomerSelfScanForGettingRewardPoint")
                        .vIsOnlyPrintQRCodeRewardPointAfterPaid = PosCommonApi.getSingleTagXml(.vXmlSetting, "isOnlyPrintQRCodeRewardPointAfterPaid")
                        ' The store app client ID and secret are stored as tag text.
                        .vStoreAppClientID = PosCommonApi.getSingleTagXml(.vXmlSetting, "storeAppClientID")
                        .vStoreAppClientSecret = PosCommonApi.getSingleTagXml(.vXmlSetting, "storeAppClientSecret")
                        ' The expiry days are kept as text.
                        .vNDayExpireForCustomerSelfScanQRCodeRewardPoint = PosCommonApi.getSingleTagXml(.vXmlSetting, "nDayExpireForCustomerSelfScanQRCodeRewardPoint")
                        .vDoNotAllowPrintOrderBeforePay = PosCommonApi.getSingleTagXml(.vXmlSetting, "doNotAllowPrintOrderBeforePay")
                        .vIsUseRealTimeGetData = PosCommonApi.getSingleTagXml(.vXmlSetting, "isUseRealTimeGetData")
                        .vSendToFriendMsg = PosCommonApi.getSingleTagXml(.vXmlSetting, "sendToFriendMsg")
                        .vTypeStoreApp = PosCommonApi.getSingleTagXml(.vXmlSetting, "typeStoreApp")
                        .vEnableCriticalLog = PosCommonApi.getSingleTagXml(.vXmlSetting, "enableCriticalLog")
                        .vDisableQuickCashPayButton = PosCommonApi.getSingleTagXml(.vXmlSetting, "disableQuickCashPayButton")
                        .vHeroHostServiceStoreID = PosCommonApi.getSingleTagXml(.vXmlSetting, "heroHostServiceStoreID")
                        .vTypeGiftCardHostService = PosCommonApi.getSingleTagXml(.vXmlSetting, "typeGiftCardHostService")
                        .vIsUseWsWebServerGetNewReservation = PosCommonApi.getSingleTagXml(.vXmlSetting, "isUseWsWebServerGetNewReservation")
                        .vMsgSelfOrderPleaseEnterCallingNoText = PosCommonApi.getSingleTagXml(.vXmlSetting, "msgSelfOrderPleaseEnterCallingNoText")
                        ' This is the last line of the block. A failure anywhere earlier in the
                        ' block leaves it at its prior value.
                        .vIsUseWsWebServerGetNewClientMessage = PosCommonApi.getSingleTagXml(.vXmlSetting, "isUseWsWebServerGetNewClientMessage")
                    Catch ex As Exception

                    End Try

                    ' Outside the Try, so this message fallback applies whether or not the large
                    ' group finished. The {Invoice#} token stays literal here; this method does
                    ' not fill it in.
                    If .vSelfOrderAfterDoneMsg = "" Then
                        ' vbCrLf splits the fallback into three lines. The fallback replaces only
                        ' an empty value, so a configured message is kept as written.
                        .vSelfOrderAfterDoneMsg = "Thank You." & vbCrLf & "Please bring the ticket for pick up." & vbCrLf & "Invoice#:{Invoice#}"
                    End If

                    If .vSelfOrderHelpMsg = "" Then
                        ' The help message fallback applies only when the value is empty.
                        .vSelfOrderHelpMsg = "Someone will come to you for helping"
                    End If


                    ' Read from a table column even though it comes after the XML groups. A NULL
                    ' or non-date value leaves the prior value in place.
                    Try
                        '.. Purpose: simulate time for making report by daily, weekly, monthly, quaterly and yearly 
                        '.. later will call: force a restaurant to do maintainsystem when 24 hours of clock is triggered
                        .vLastTimeMaintainSystem = CType(dr("lastTimeMaintainSystem"), DateTime)
                    Catch ex As Exception

                    End Try

                    ' From here to the end of the loop the fallbacks are outside any Try and run
                    ' for every row read.
                    If .vMenuNoPrintFormat = "" Then
                        ' An empty format becomes "[menu#]"; any non-empty format stays as it is.
                        .vMenuNoPrintFormat = "[menu#]"
                    End If

                    If .vTitleFontNameForPrinting = "" Then
                        ' This title font fallback is separate from the printing font fallback
                        ' above.
                        .vTitleFontNameForPrinting = "Terminal"
                    End If
                    ' Zero means unset: 0 columns becomes 5 and 0 rows becomes 3.
                    If (.vMyAutoSubItemLayoutNColumnItem = 0) Then
                        ' A configured 4 columns stays 4. Only an exact 0 is replaced, and
                        ' negative values are kept.
                        .vMyAutoSubItemLayoutNColumnItem = 5
                    End If

                    If (.vMyAutoSubItemLayoutNRowItem = 0) Then
                        ' A configured 2 rows stays 2. Only 0 becomes 3.
                        .vMyAutoSubItemLayoutNRowItem = 3
                    End If

                    ' A font offset of zero becomes -3, so an offset of exactly 0 cannot be
                    ' stored. A stored 0 and a missing tag give the same result.
                    If (.vMyAutosubItemLayoutFontSizePlus = 0) Then
                        .vMyAutosubItemLayoutFontSizePlus = -3
                    End If

                    If (.vSeperateDishLine = "") Then
                        ' The dish separator falls back to "-". It is a separate property from the
                        ' continue symbol.
                        .vSeperateDishLine = "-"
                    End If
                    If (.vPrintLineSymbolForOnTopDish = "") Then
                        ' The on-top dish symbol falls back to "^".
                        .vPrintLineSymbolForOnTopDish = "^"
                    End If


                End With

            Loop
            ' Closed on the normal path, before Finally closes the connection.
            dr.Close()

        Catch ex As Exception
            ' Reports the failure and continues. Fields set before the failure keep their new
            ' values, the rest keep their defaults, and no exception reaches the caller.
            displayError(ex, defineVariable.errorType.sql, True, "", True)

        Finally
            ' A connection that was already open on entry is left open. Only one this method
            ' opened gets closed.
            If org_state = ConnectionState.Closed Then
                ' The connection is created inside this call, so org_state is Closed and this
                ' Close runs on every path.
                conn.Close()
            End If
        End Try
        ' Returned both on success and after a reported error.
        getStoreInfo = currentStoreInfo
    End Function
End Class

' Writes restaurant setup records to the database: one method inserts a store settings row, and
' two others insert or update a menu food type row. Each method follows the same path. It builds
' the SQL text in a StringBuilder, creates a connection from DBfactory with rstConString, and
' binds every value through cmdParameterAdd in the order its column appears. It then opens the
' connection, passes the command to qualifyParameterDBCommand and runs it. Success means exactly
' one affected row; any exception goes to displayError and yields False, and the connection is
' closed in a Finally block.
Imports System.Data.Common
Imports System.Text
Imports Newtonsoft.Json

Partial Public Class dbService

#Region "type"
    ''' <summary>
    ''' Inserts one storeInfo row built from the fields of initStoreInfo and returns True only when
    ''' the database reports exactly one inserted row. The new connection is created here and is
    ''' closed before returning, so the caller supplies no connection or transaction.
    ''' </summary>
    Public Function addNewStoreInfo(ByVal initStoreInfo As storeInfo, Optional ByVal initStoreID As String = "") As Boolean

        ' Holds the INSERT text, which is built in pieces so the long column list stays readable;
        ' the pieces are joined only when CommandText is set further down.
        Dim sb As New StringBuilder()
        ' DBfactory chooses the provider type, so oConnection and the command made from it are
        ' provider-specific objects behind the generic DbConnection and DbCommand types.
        Dim oConnection As DbConnection = DBfactory.CreateConnection()
        Dim oCmd As DbCommand
        oConnection.ConnectionString = rstConString

        ' The command is created from this connection, and the same connection is also assigned
        ' explicitly, so the open and close below act on the connection the command runs against.
        oCmd = oConnection.CreateCommand()
        oCmd.CommandType = CommandType.Text
        oCmd.Connection = oConnection
        ' The database and schema are written into the table name, so the row goes to
        ' restaurantPos.dbo whatever default database rstConString selects.
        sb.Append("INSERT INTO [restaurantPos].[dbo].[storeInfo]")
        sb.Append(" ([ID],[storeName],[title],[addressNumber],[streetName]")
        sb.Append(",[address1],[address2],[zipCode] ,[city],[state],[phone1]")
        sb.Append(",[phone2],[fax1],[fax2],[openTime],[openHours],[lunchTime],[discountByPercent],[tipByPercent],[miniDelivery],[deliveryFee],[taxRate]")
        sb.Append(",[isDeliveryPrintPacking],[isPickUpPrintPacking],[isStayPrintPacking]")
        sb.Append(",[isToGoPrintPacking],[isDineInPrintPacking],[isBarInPrintPacking]")
        sb.Append(" ,[isDeliveryPrintCheck],[isPickUpPrintCheck],[isStayPrintCheck]")
        sb.Append(",[isToGoPrintCheck],[isDineInPrintCheck],[isBarInPrintCheck],[isPrintAfterPay]")
        sb.Append(",[taxForStay],[taxForToGo],[taxForDelivery],[taxForPickUp],[taxForDineIn],[taxForBar],[numberOfGuestForAutoTip],[isEnableAutoTip]")
        sb.Append(",[isAutoPrinCoupon],[isDoubleRewardPoint],[rewardPointReachAt],[couponOrderAmountReachAt]")
        sb.Append(",[orderAmountConvertCouponAmountByPercentage],[rewardConvertRate],[numOfDaysCouponExpire],[couponNote],[receiptNote],[enableFingerPrint]")
        sb.Append(",[isShowMenuNo],[dishName1FontSize],[subDishName1FontSize],[dishName2FontSize],[subDishName2FontSize],[itemDiscSch],[xmlSetting]")
        sb.Append(",[isByPosition],[isByPositionForName2Only],[isRequestTaxIfOrderFoodInBar],[TaxRateIfRequestTaxForBar]")
        sb.Append(",[isDeliveryPrintKitchen],[isPickUpPrintKitchen],[isStayPrintKitchen]")
        sb.Append(",[isToGoPrintKitchen],[isDineInPrintKitchen],[isBarInPrintKitchen]")
        sb.Append(",[sendBeforeNMinuteForAutoSendOrder],[afterNMinutesShowWarningForTable]")
        sb.Append(",[isRoundOffForTotal],[isShowTaxIsIncludeIt],[isRequireSignInTimeCardBeforeWorking],[numOfMinsForScreenSaver],[numOfReceipt],[isPrintSingleDish],[numOfItemPopAlpha]")
        sb.Append(",[isUseCreditCardCompany],[chargeProMachineNameOrIP],[chargeProPorts],[chargeServerID],[doNotAutoGoBackDish],[onlyShowAddressForDelivery],[storeTitleFontSize],[isPrintBriefReceipt]")
        sb.Append(",[isStayPrintCallingNo],[isToGoPrintCallingNo],[printBarCodeOnButtom],[printBarCodeOnTop],[myMailInfo],[noOrderTableColor],[storeID],[lastUpdateTime],[maxInvoiceNo],[isUseRestInvoiceNo]")
        sb.Append(",[isRoundOffAmount],[isAutoMiscCharge],[numberOfGuestForAutoMiscCharge],[autoMiscChargeRate],[doNotIncludeTaxforMisCharge],[sqlSettingForCMS],[sqlSettingForGift],[sqlSettingForReward]")
        sb.Append(",[lastSynTime],[cmsSiteKey],[cmsSiteCode]")
        sb.Append(")")


        ' The markers are unnamed, so a value reaches a column only by position: the Nth
        ' cmdParameterAdd call below fills the Nth column in the list above. Adding, removing or
        ' reordering a column means changing the column list, this marker list and the parameter
        ' calls together.
        sb.Append(" VALUES (?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?")

        sb.Append(" )")
        ' The "@" names passed here only label the parameters; it is the order of these calls that
        ' pairs them with the column list.
        cmdParameterAdd("@ID", DbType.String, initStoreInfo.vID, oCmd)
        cmdParameterAdd("@storeName", DbType.String, initStoreInfo.vStoreName, oCmd)
        cmdParameterAdd("@title", DbType.String, initStoreInfo.vTitle, oCmd)
        cmdParameterAdd("@addressNumber", DbType.String, initStoreInfo.vAddressNumber, oCmd)
        cmdParameterAdd("@streetName", DbType.String, initStoreInfo.vStreetName, oCmd)
        cmdParameterAdd("@address1", DbType.String, initStoreInfo.vAddress1, oCmd)
        cmdParameterAdd("@address2", DbType.String, initStoreInfo.vAddress2, oCmd)
        cmdParameterAdd("@zipCode", DbType.String, initStoreInfo.vZipCode, oCmd)
        cmdParameterAdd("@city", DbType.String, initStoreInfo.vCity, oCmd)
        cmdParameterAdd("@state", DbType.String, initStoreInfo.vState, oCmd)
        cmdParameterAdd("@phone1", DbType.String, initStoreInfo.vPhone1, oCmd)
        cmdParameterAdd("@phone2", DbType.String, initStoreInfo.vPhone2, oCmd)
        cmdParameterAdd("@fax1", DbType.String, initStoreInfo.vFax1, oCmd)
        cmdParameterAdd("@fax2", DbType.String, initStoreInfo.vFax2, oCmd)
        ' The three time settings are sent as DbType.DateTime, so the storeInfo members must hold
        ' values the provider can convert to a date.
        cmdParameterAdd("@openTime", DbType.DateTime, initStoreInfo.vOpentTime, oCmd)
        cmdParameterAdd("@openHours", DbType.DateTime, initStoreInfo.vOpenHours, oCmd)
        cmdParameterAdd("@lunchTime", DbType.DateTime, initStoreInfo.vLunchTime, oCmd)
        ' Money amounts, percentages and rates in this block are sent as Double, not Decimal, so
        ' they carry binary floating-point precision into the columns.
        cmdParameterAdd("@discountByPercent", DbType.Double, initStoreInfo.vDiscountByPercent, oCmd)
        cmdParameterAdd("@tipByPercent", DbType.Double, initStoreInfo.vTipByPercent, oCmd)
        cmdParameterAdd("@miniDelivery", DbType.Double, initStoreInfo.vMiniDelivery, oCmd)
        cmdParameterAdd("@deliveryFee", DbType.Double, initStoreInfo.vDeliveryFee, oCmd)
        cmdParameterAdd("@taxRate", DbType.Double, initStoreInfo.vTaxRate, oCmd)

        ' Each service mode (delivery, pick up, stay, to go, dine in, bar) has its own flag. The
        ' same six-mode pattern repeats below for check printing and kitchen printing, in the same
        ' mode order as the column list.
        cmdParameterAdd("@isDeliveryPrintPacking", DbType.Boolean, initStoreInfo.vIsDeliveryPrintPacking, oCmd)
        cmdParameterAdd("@isPickUpPrintPacking", DbType.Boolean, initStoreInfo.vIsPickUpPrintPacking, oCmd)
        cmdParameterAdd("@isStayPrintPacking", DbType.Boolean, initStoreInfo.vIsStayPrintPacking, oCmd)
        cmdParameterAdd("@isToGoPrintPacking", DbType.Boolean, initStoreInfo.vIsToGoPrintPacking, oCmd)
        cmdParameterAdd("@isDineInPrintPacking", DbType.Boolean, initStoreInfo.vIsDineInPrintPacking, oCmd)
        cmdParameterAdd("@isBarInPrintPacking", DbType.Boolean, initStoreInfo.vIsBarInPrintPacking, oCmd)

        cmdParameterAdd("@isDeliveryPrintCheck", DbType.Boolean, initStoreInfo.vIsDeliveryPrintCheck, oCmd)
        cmdParameterAdd("@isPickUpPrintCheck", DbType.Boolean, initStoreInfo.vIsPickUpPrintCheck, oCmd)
        cmdParameterAdd("@isStayPrintCheck", DbType.Boolean, initStoreInfo.vIsStayPrintCheck, oCmd)
        cmdParameterAdd("@isToGoPrintCheck", DbType.Boolean, initStoreInfo.vIsToGoPrintCheck, oCmd)
        cmdParameterAdd("@isDineInPrintCheck", DbType.Boolean, initStoreInfo.vIsDineInPrintCheck, oCmd)
        cmdParameterAdd("@isBarInPrintCheck", DbType.Boolean, initStoreInfo.vIsBarInPrintCheck, oCmd)
        cmdParameterAdd("@isPrintAfterPay", DbType.Boolean, initStoreInfo.vIsPrintAfterPay, oCmd)
        cmdParameterAdd("@taxForStay", DbType.Double, initStoreInfo.vTaxForStay, oCmd)
        cmdParameterAdd("@taxForToGo", DbType.Double, initStoreInfo.vTaxForToGo, oCmd)
        cmdParameterAdd("@taxForDelivery", DbType.Double, initStoreInfo.vTaxForDelivery, oCmd)
        cmdParameterAdd("@taxForPickUp", DbType.Double, initStoreInfo.vTaxForPickUp, oCmd)
        cmdParameterAdd("@taxForDineIn", DbType.Double, initStoreInfo.vTaxForDineIn, oCmd)
        cmdParameterAdd("@taxForBar", DbType.Double, initStoreInfo.vTaxForBar, oCmd)
        ' Counts such as the guest threshold for auto tip go in as Int32, while similar minute
        ' settings further down go in as Double, so each parameter's DbType has to match its own
        ' column's type.
        cmdParameterAdd("@numberOfGuestForAutoTip", DbType.Int32, initStoreInfo.vNumberOfGuestAutoTip, oCmd)
        cmdParameterAdd("@isEnableAutoTip", DbType.Boolean, initStoreInfo.vIsEnableAutoTip, oCmd)
        cmdParameterAdd("@isAutoPrinCoupon", DbType.Boolean, initStoreInfo.vIsAutoPrintCoupon, oCmd)
        cmdParameterAdd("@isDoubleRewardPoint", DbType.Boolean, initStoreInfo.vIsDoubleRewardPoint, oCmd)
        cmdParameterAdd("@rewardPointReachAt", DbType.Double, initStoreInfo.vRewardPointReachAt, oCmd)
        cmdParameterAdd("@couponOrderAmountReachAt", DbType.Double, initStoreInfo.vCouponOrderAmountReachAt, oCmd)
        cmdParameterAdd("@orderAmountConvertCouponAmountByPercentage", DbType.Double, initStoreInfo.vOrderAmountConvertCouponAmountByPercentage, oCmd)
        cmdParameterAdd("@rewardConvertRate", DbType.Double, initStoreInfo.vRewardConvertRate, oCmd)
        cmdParameterAdd("@numOfDaysCouponExpire", DbType.Int32, initStoreInfo.vNumOfDaysCouponExpire, oCmd)
        cmdParameterAdd("@couponNote", DbType.String, initStoreInfo.vCouponNote, oCmd)
        cmdParameterAdd("@receiptNote", DbType.String, initStoreInfo.vReceiptNote, oCmd)
        cmdParameterAdd("@enableFingerPrint", DbType.Boolean, initStoreInfo.vEnableFingerPrint, oCmd)

        cmdParameterAdd("@isShowMenuNo", DbType.Boolean, initStoreInfo.vIsShowMenuNo, oCmd)
        cmdParameterAdd("@dishName1FontSize", DbType.Int32, initStoreInfo.vDishName1FontSize, oCmd)
        cmdParameterAdd("@subDishName1FontSize", DbType.Int32, initStoreInfo.vSubDishName1FontSize, oCmd)
        cmdParameterAdd("@dishName2FontSize", DbType.Int32, initStoreInfo.vDishName2FontSize, oCmd)
        cmdParameterAdd("@subDishName2FontSize", DbType.Int32, initStoreInfo.vSubDishName2FontSize, oCmd)
        ' The column itemDiscSch is filled from the storeInfo member vitemDiscSche; the two names
        ' differ, so match them by position rather than by spelling.
        cmdParameterAdd("@itemDiscSch", DbType.String, initStoreInfo.vitemDiscSche, oCmd)

        ' The XML setting is stored as plain text; nothing here parses or checks it.
        cmdParameterAdd("@xmlSetting", DbType.String, initStoreInfo.vXmlSetting, oCmd)
        cmdParameterAdd("@isByPosition", DbType.Boolean, initStoreInfo.vIsByPosition, oCmd)
        cmdParameterAdd("@isByPositionForName2Only", DbType.Boolean, initStoreInfo.vIsByPositionForName2Only, oCmd)
        cmdParameterAdd("@isRequestTaxIfOrderFoodInBar", DbType.Boolean, initStoreInfo.vIsRequestTaxIfOrderFoodInBar, oCmd)
        cmdParameterAdd("@TaxRateIfRequestTaxForBar", DbType.Double, initStoreInfo.vTaxRateIfRequestTaxForBar, oCmd)

        cmdParameterAdd("@isDeliveryPrintKitchen", DbType.Boolean, initStoreInfo.vIsDeliveryPrintKitchen, oCmd)
        cmdParameterAdd("@isPickUpPrintKitchen", DbType.Boolean, initStoreInfo.vIsPickUpPrintKitchen, oCmd)
        cmdParameterAdd("@isStayPrintKitchen", DbType.Boolean, initStoreInfo.vIsStayPrintKitchen, oCmd)
        cmdParameterAdd("@isToGoPrintKitchen", DbType.Boolean, initStoreInfo.vIsToGoPrintKitchen, oCmd)
        cmdParameterAdd("@isDineInPrintKitchen", DbType.Boolean, initStoreInfo.vIsDineInPrintKitchen, oCmd)
        cmdParameterAdd("@isBarInPrintKitchen", DbType.Boolean, initStoreInfo.vIsBarInPrintKitchen, oCmd)
        ' Minute counts for automatic order sending and table warnings are Doubles, so fractional
        ' minutes pass through unchanged.
        cmdParameterAdd("@sendBeforeNMinuteForAutoSendOrder", DbType.Double, initStoreInfo.vSendBeforeNMinuteForAutoSendOrder, oCmd)
        cmdParameterAdd("@afterNMinutesShowWarningForTable", DbType.Double, initStoreInfo.vAfterNMinutesShowWarningForTable, oCmd)
        cmdParameterAdd("@isRoundOffForTotal", DbType.Boolean, initStoreInfo.vIsRoundOffForTotal, oCmd)
        cmdParameterAdd("@isShowTaxIsIncludeIt", DbType.Boolean, initStoreInfo.vIsShowTaxIsIncludeIt, oCmd)
        cmdParameterAdd("@isRequireSignInTimeCardBeforeWorking", DbType.Boolean, initStoreInfo.vIsRequireSignInTimeCardBeforeWorking, oCmd)
        cmdParameterAdd("@numOfMinsForScreenSaver", DbType.Double, initStoreInfo.vNumOfMinsForScreenSaver, oCmd)
        cmdParameterAdd("@numOfReceipt", DbType.Int32, initStoreInfo.vNumOfReceipt, oCmd)
        cmdParameterAdd("@isPrintSingleDish", DbType.Boolean, initStoreInfo.vIsPrintSingleDish, oCmd)
        cmdParameterAdd("@numOfItemPopAlpha", DbType.Int32, initStoreInfo.vNumOfItemPopApha, oCmd)

        cmdParameterAdd("@isUseCreditCardCompany", DbType.Boolean, initStoreInfo.vIsUseCreditCardCompany, oCmd)
        ' The credit card machine name, ports and server ID are stored as strings exactly as the
        ' storeInfo object holds them.
        cmdParameterAdd("@chargeProMachineNameOrIP", DbType.String, initStoreInfo.vChargeProMachineNameOrIP, oCmd)
        cmdParameterAdd("@chargeProPorts", DbType.String, initStoreInfo.vChargeProPorts, oCmd)
        cmdParameterAdd("@chargeServerID", DbType.String, initStoreInfo.vChargeServerID, oCmd)
        cmdParameterAdd("@doNotAutoGoBackDish", DbType.Boolean, initStoreInfo.vDoNotAutoGoBackDish, oCmd)
        cmdParameterAdd("@onlyShowAddressForDelivery", DbType.Boolean, initStoreInfo.vOnlyShowAddressForDelivery, oCmd)
        cmdParameterAdd("@storeTitleFontSize", DbType.Int32, initStoreInfo.vStoreTitleFontSize, oCmd)
        cmdParameterAdd("@isPrintBriefReceipt", DbType.Boolean, initStoreInfo.vIsPrintBriefReceipt, oCmd)

        cmdParameterAdd("@isStayPrintCallingNo", DbType.Boolean, initStoreInfo.vIsStayPrintCallingNo, oCmd)
        cmdParameterAdd("@isToGoPrintCallingNo", DbType.Boolean, initStoreInfo.visToGoPrintCallingNo, oCmd)
        cmdParameterAdd("@printBarCodeOnButtom", DbType.Boolean, initStoreInfo.vPrintBarCodeOnButtom, oCmd)
        cmdParameterAdd("@printBarCodeOnTop", DbType.Boolean, initStoreInfo.vPrintBarCodeOnTop, oCmd)
        ' This value comes from getMyMailInfo on the storeInfo object, not from a v-prefixed
        ' field, so the stored text is whatever that member returns at insert time.
        cmdParameterAdd("@myMailInfo", DbType.String, initStoreInfo.getMyMailInfo, oCmd)
        cmdParameterAdd("@noOrderTableColor", DbType.String, initStoreInfo.vNoOrderTableColor, oCmd)

        cmdParameterAdd("@storeID", DbType.String, initStoreInfo.vStoreID, oCmd)
        ' lastUpdateTime is not taken from the object; it is stamped with the local clock at the
        ' moment the parameters are built.
        cmdParameterAdd("@lastUpdateTime", DbType.DateTime, Date.Now, oCmd)
        cmdParameterAdd("@maxInvoiceNo", DbType.Double, initStoreInfo.vMaxInvoiceNo, oCmd)
        cmdParameterAdd("@isUseRestInvoiceNo", DbType.Boolean, initStoreInfo.vIsUseRestInvoiceNo, oCmd)

        cmdParameterAdd("@isRoundOffAmount", DbType.Boolean, initStoreInfo.vIsRoundOffAmount, oCmd)
        cmdParameterAdd("@isAutoMiscCharge", DbType.Boolean, initStoreInfo.vIsAutoMiscCharge, oCmd)
        cmdParameterAdd("@numberOfGuestForAutoMiscCharge", DbType.Int32, initStoreInfo.vNumberOfGuestForAutoMiscCharge, oCmd)
        cmdParameterAdd("@autoMiscChargeRate", DbType.Double, initStoreInfo.vAutoMiscChargeRate, oCmd)
        cmdParameterAdd("@doNotIncludeTaxforMisCharge", DbType.Boolean, initStoreInfo.vDoNotIncludeTaxforMisCharge, oCmd)

        ' The three SQL setting strings are saved as text only and are not run by this method.
        cmdParameterAdd("@sqlSettingForCMS", DbType.String, initStoreInfo.vSqlSettingForCMS, oCmd)
        cmdParameterAdd("@sqlSettingForGift", DbType.String, initStoreInfo.vSqlSettingForGift, oCmd)
        cmdParameterAdd("@sqlSettingForReward", DbType.String, initStoreInfo.vSqlSettingForReward, oCmd)
        ' Unlike lastUpdateTime, lastSynTime is copied from the object, so the caller controls the
        ' stored sync time.
        cmdParameterAdd("@lastSynTime", DbType.DateTime, initStoreInfo.vLastSynTime, oCmd)
        cmdParameterAdd("@cmsSiteKey", DbType.String, initStoreInfo.vCmsSiteKey, oCmd)
        cmdParameterAdd("@cmsSiteCode", DbType.String, initStoreInfo.vCmsSiteCode, oCmd)

        ' CommandText is assigned after the parameters have been added; only the final text and
        ' parameter order matter when ExecuteNonQuery runs.
        oCmd.CommandText = sb.ToString
        ' The state is read before any Open call, so the Finally block can tell whether this
        ' method opened the connection itself. A connection just created by the factory starts out
        ' Closed, so here it is always opened and then closed again.
        Dim currentState As ConnectionState = oConnection.State
        Try
            ' The connection is opened only when it is closed, which keeps this line from throwing
            ' if the state were already Open.
            If oConnection.State = ConnectionState.Closed Then oConnection.Open()
            ' qualifyParameterDBCommand is given the fully built command after the connection is
            ' open and before execution, so any parameter or text changes it makes must be in
            ' place before ExecuteNonQuery.
            qualifyParameterDBCommand(oCmd)
            ' An INSERT of one VALUES row normally reports 1. Any other count, for example 0 when
            ' nothing was written, returns False without raising an error.
            If oCmd.ExecuteNonQuery = 1 Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            ' Database errors are handed to displayError with the SQL error type and True for its
            ' flag, and the exception is not rethrown. Callers therefore only ever see False,
            ' whether the statement failed or affected a different number of rows.
            displayError(ex, defineVariable.errorType.sql, True, "", True)
            Return False
        Finally
            ' The Finally block runs after each Return above as well, so the connection this
            ' method opened is closed on success, on a count mismatch and after an exception.
            If currentState = ConnectionState.Closed Then oConnection.Close()
        End Try


    End Function

    ''' <summary>
    ''' Inserts one menuFoodType row from initMenuFoodType and returns True only for exactly one
    ''' inserted row. isShowMsgWindows is passed straight to displayError, so a caller running in
    ''' bulk can pass False to keep errors from showing a message window.
    ''' </summary>
    Public Function addNewFoodType(ByVal initMenuFoodType As menuFoodType, Optional ByVal isShowMsgWindows As Boolean = True) As Boolean
        Dim sb As New StringBuilder()
        Dim oConnection As DbConnection = DBfactory.CreateConnection()
        Dim oCmd As DbCommand
        oConnection.ConnectionString = rstConString

        oCmd = oConnection.CreateCommand()
        oCmd.CommandType = CommandType.Text
        oCmd.Connection = oConnection
        ' The table name again fixes the database and schema, independent of the connection
        ' string.
        sb.Append("INSERT INTO [restaurantPos].[dbo].[menuFoodType]")
        sb.Append(" ([foodTypeID],[name1],[name2],[image]")
        sb.Append(",[foodType],[foodTypeGroup],[position],[familyGroup],[color],[type],[linkFoodTypeID],[printOnTopIndex],[isLiquor],[storeID],[lastUpdateTime],[isWebOrder] ,[timeSectionXml],[xmlFoodType],[setRequestForFoodType],[mainGroup],[popUpAlphaSelect],[isAppetizer])")
        ' There is one unnamed marker per column in the list above, so the parameter calls below
        ' must keep the same order as that list.
        sb.Append("VALUES (?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?)")
        cmdParameterAdd("@foodTypeID", DbType.String, initMenuFoodType.vFoodTypeID, oCmd)
        ' name1 and name2 come from indexes 0 and 1 of vFoodTypeName, so the name collection must
        ' have at least two entries, or reading index 1 fails before any SQL runs.
        cmdParameterAdd("@name1", DbType.String, initMenuFoodType.vFoodTypeName(0), oCmd)
        cmdParameterAdd("@name2", DbType.String, initMenuFoodType.vFoodTypeName(1), oCmd)
        cmdParameterAdd("@image", DbType.String, initMenuFoodType.vImage, oCmd)
        cmdParameterAdd("@foodType", DbType.String, initMenuFoodType.vFoodType, oCmd)
        cmdParameterAdd("@foodTypeGroup", DbType.String, initMenuFoodType.vFoodTypeGroup, oCmd)
        cmdParameterAdd("@position", DbType.Int32, initMenuFoodType.vPosition, oCmd)
        cmdParameterAdd("@familyGroup", DbType.String, initMenuFoodType.vFamilyGroup, oCmd)
        cmdParameterAdd("@color", DbType.String, initMenuFoodType.vColor, oCmd)
        cmdParameterAdd("@type", DbType.String, initMenuFoodType.vType, oCmd)
        cmdParameterAdd("@linkFoodTypeID", DbType.String, initMenuFoodType.vLinkFoodTypeID, oCmd)
        ' printOnTopIndex is sent as a Double even though the name suggests an index, so its
        ' column type must accept a floating value.
        cmdParameterAdd("@printOnTopIndex", DbType.Double, initMenuFoodType.vPrintOnTopIndex, oCmd)
        ' isLiquor is bound as Int32, not Boolean like the other flags in this method, so the
        ' member value must be convertible to an integer.
        cmdParameterAdd("@isLiquor", DbType.Int32, initMenuFoodType.vIsLiquor, oCmd)
        cmdParameterAdd("@storeID", DbType.String, initMenuFoodType.vStoreID, oCmd)
        ' As in the store insert, lastUpdateTime is the local time when the insert runs, not a
        ' value carried by the object.
        cmdParameterAdd("@lastUpdateTime", DbType.DateTime, Date.Now, oCmd)
        cmdParameterAdd("@isWebOrder", DbType.Boolean, initMenuFoodType.vIsWebOrder, oCmd)
        ' The time-section XML, the XML food type and the request setting are stored as strings
        ' without parsing.
        cmdParameterAdd("@timeSectionXml", DbType.String, initMenuFoodType.vTimeSectionXml, oCmd)
        cmdParameterAdd("@xmlFoodType", DbType.String, initMenuFoodType.vXmlFoodType, oCmd)
        cmdParameterAdd("@setRequestForFoodType", DbType.String, initMenuFoodType.vSetRequestForFoodType, oCmd)
        cmdParameterAdd("@mainGroup", DbType.String, initMenuFoodType.vMainGroup, oCmd)
        cmdParameterAdd("@popUpAlphaSelect", DbType.Boolean, initMenuFoodType.vPopUpAlphaSelect, oCmd)
        cmdParameterAdd("@isAppetizer", DbType.Boolean, initMenuFoodType.vIsAppetizer, oCmd)
        oCmd.CommandText = sb.ToString
        Dim currentState As ConnectionState = oConnection.State
        Try
            If oConnection.State = ConnectionState.Closed Then oConnection.Open()
            qualifyParameterDBCommand(oCmd)
            ' True only for a single reported row; any other row count gives False with no
            ' message.
            If oCmd.ExecuteNonQuery = 1 Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            ' Unlike the other two methods, the message-window choice here comes from the caller
            ' instead of always being True.
            displayError(ex, defineVariable.errorType.sql, isShowMsgWindows, "", True)
            Return False
        Finally
            ' This closes the connection that this method opened, including after the Return
            ' statements inside Try.
            If currentState = ConnectionState.Closed Then oConnection.Close()
        End Try

    End Function
    ''' <summary>
    ''' Overwrites every stored field of the menuFoodType row whose foodTypeID matches
    ''' initMenuFoodType.vFoodTypeID and returns True only when exactly one row changed. The ID
    ''' itself is never changed; it is used only to find the row.
    ''' </summary>
    Public Function updateFoodType(ByVal initMenuFoodType As menuFoodType) As Boolean
        Dim sb As New StringBuilder()
        Dim oConnection As DbConnection = DBfactory.CreateConnection()
        Dim oCmd As DbCommand
        oConnection.ConnectionString = rstConString

        oCmd = oConnection.CreateCommand()
        oCmd.CommandType = CommandType.Text
        oCmd.Connection = oConnection
        sb.Append("UPDATE [restaurantPos].[dbo].[menuFoodType]")
        ' foodTypeID is not in the SET list, so this method cannot move a row to a new ID; that
        ' would need a delete and a new insert.
        sb.Append(" SET [name1] = ?,[name2] =?,[image] = ?,[foodType] = ?")
        sb.Append(",[foodTypeGroup] = ?,[position] = ?,[familyGroup] = ?")
        ' The WHERE marker comes after all the SET markers, so its value must be the last
        ' parameter added. Some column names here have no brackets while others do; that makes no
        ' difference to the positional binding.
        sb.Append(",[color] = ? ,type = ? ,linkFoodTypeID = ?,printOnTopIndex =? ,isLiquor = ?,storeID = ?,lastUpdateTime = ?,isWebOrder = ? ,[timeSectionXml] = ?,[xmlFoodType] = ?,[setRequestForFoodType] = ?, [mainGroup]=? ,[popUpAlphaSelect]= ?, [isAppetizer] = ? WHERE foodTypeID =?")


        ' These calls follow the SET order, not the order used in addNewFoodType, because
        ' foodTypeID moves from first position to last.
        cmdParameterAdd("@name1", DbType.String, initMenuFoodType.vFoodTypeName(0), oCmd)
        cmdParameterAdd("@name2", DbType.String, initMenuFoodType.vFoodTypeName(1), oCmd)
        cmdParameterAdd("@image", DbType.String, initMenuFoodType.vImage, oCmd)
        cmdParameterAdd("@foodType", DbType.String, initMenuFoodType.vFoodType, oCmd)
        cmdParameterAdd("@foodTypeGroup", DbType.String, initMenuFoodType.vFoodTypeGroup, oCmd)
        cmdParameterAdd("@position", DbType.Int32, initMenuFoodType.vPosition, oCmd)
        cmdParameterAdd("@familyGroup", DbType.String, initMenuFoodType.vFamilyGroup, oCmd)
        cmdParameterAdd("@color", DbType.String, initMenuFoodType.vColor, oCmd)
        cmdParameterAdd("@type", DbType.String, initMenuFoodType.vType, oCmd)
        cmdParameterAdd("@linkFoodTypeID", DbType.String, initMenuFoodType.vLinkFoodTypeID, oCmd)
        cmdParameterAdd("@printOnTopIndex", DbType.Double, initMenuFoodType.vPrintOnTopIndex, oCmd)
        ' isLiquor is again an Int32 here, matching the insert, so inserted and updated rows store
        ' the flag the same way.
        cmdParameterAdd("@isLiquor", DbType.Int32, initMenuFoodType.vIsLiquor, oCmd)
        cmdParameterAdd("@storeID", DbType.String, initMenuFoodType.vStoreID, oCmd)
        ' Each successful update resets lastUpdateTime to the current local time, even when no
        ' other field value changed.
        cmdParameterAdd("@lastUpdateTime", DbType.DateTime, Date.Now, oCmd)
        cmdParameterAdd("@isWebOrder", DbType.Boolean, initMenuFoodType.vIsWebOrder, oCmd)
        cmdParameterAdd("@timeSectionXml", DbType.String, initMenuFoodType.vTimeSectionXml, oCmd)
        cmdParameterAdd("@xmlFoodType", DbType.String, initMenuFoodType.vXmlFoodType, oCmd)
        cmdParameterAdd("@setRequestForFoodType", DbType.String, initMenuFoodType.vSetRequestForFoodType, oCmd)
        cmdParameterAdd("@mainGroup", DbType.String, initMenuFoodType.vMainGroup, oCmd)
        cmdParameterAdd("@popUpAlphaSelect", DbType.Boolean, initMenuFoodType.vPopUpAlphaSelect, oCmd)
        cmdParameterAdd("@isAppetizer", DbType.Boolean, initMenuFoodType.vIsAppetizer, oCmd)
        ' The matching ID goes last to fill the WHERE marker. If it were added first, as in the
        ' insert, every value would shift one column.
        cmdParameterAdd("@foodTypeID", DbType.String, initMenuFoodType.vFoodTypeID, oCmd)
        oCmd.CommandText = sb.ToString
        Dim currentState As ConnectionState = oConnection.State
        Try
            If oConnection.State = ConnectionState.Closed Then oConnection.Open()
            qualifyParameterDBCommand(oCmd)
            ' Example: with no row for the given foodTypeID, ExecuteNonQuery returns 0 and the
            ' method returns False with no error shown. If two rows shared that ID, it would
            ' return 2 and the method would return False even though both rows were updated.
            If oCmd.ExecuteNonQuery = 1 Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            ' Errors always show a message window here (the flag is True), then the method returns
            ' False without rethrowing.
            displayError(ex, defineVariable.errorType.sql, True, "", True)
            Return False
        Finally
            ' The method closes the connection only if it was closed on entry, and for a new
            ' factory connection that always holds.
            If currentState = ConnectionState.Closed Then oConnection.Close()
        End Try
    End Function

#End Region


End Class

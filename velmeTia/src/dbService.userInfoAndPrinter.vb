Option Explicit On
Imports System.Text
Imports velmeTia.posCommonApi


Partial Public Class dbService

    ''' <summary>
    ''' Writes every editable column of one employeeInfo row, matched by the ID at the end, from a
    ''' userInfo object and returns True only when exactly one row changed. It returns False when no
    ''' row has that ID or when the statement throws, so the caller cannot tell the two cases apart
    ''' from the result. storeID and typeUser are not part of this statement, so those values on
    ''' initUserInfo are ignored here and stay as they were in the row.
    ''' </summary>
    Function UpdateUserInfo(initUserInfo As userInfo) As Boolean
        Dim sql As New System.Text.StringBuilder
        Dim cn As System.Data.Common.DbConnection
        Dim cm As System.Data.Common.DbCommand

        ' A new connection is built from the shared factory for each call and pointed at the
        ' employee database string, so nothing is held open between calls.
        cn = DBfactory.CreateConnection
        cn.ConnectionString = empConString
        cm = cn.CreateCommand
        cm.CommandType = CommandType.Text
        cm.Connection = cn
        ' The table is named with its full database and schema prefix, so this update goes to that
        ' database whatever the connection string's default catalog is.
        sql.Append("UPDATE [employeePos].[dbo].[employeeInfo]")
        sql.Append(" SET [loginID] = ? ,[password] =? ,[firstName] = ?")
        sql.Append(",[lastName] = ?,[phoneNo] = ?,[streetNumber] = ?")
        sql.Append(",[streetName] = ?,[address] = ?,[city] = ?")
        sql.Append(",[state] = ?,[zip] = ?,[startDate] = ?,[endDate] =?")
        sql.Append(",[jobTitle] = ?,[doRemoveLock] = ?,[doCashier] = ?")
        sql.Append(",[doMgm] =?,[doViewDailySummary] = ?,[doSplit] = ?")
        sql.Append(",[doCash] =?,[doGift] = ?,[doMiscPayment] = ?")
        sql.Append(",[doCreditCard] = ?,[doCloseOut] =?,[doOtherCard] = ?")
        sql.Append(",[doCreateNewOrder] = ?,[doModifyOtherOrder] = ?")
        sql.Append(",[doDiscount] = ?,[doChangePriceDown] = ?")
        sql.Append(",[doVoidOrder] = ?,[doOpenCloseOrder] = ?")
        sql.Append(",[hourRate] = ?,[overTimeHourRate] = ?")
        sql.Append(",[shiftID] = ?,[fingerPrint] = ?")
        sql.Append(",[doBoss] = ? ,[doViewReport] = ?,[doReprint]=?,[lastUpdateTime]=? ,[doManageEmployee]= ?,[doDeleteDish]=?")
        sql.Append(",[doOpenCashDrawer] = ?  ,[doChangeTable] = ? ,[xmlInfo] =  ?,[doBackOffice] = ?,[doTipAndServiceCh] = ?")
        sql.AppendLine(" ,[doNotShowOnTimeCard] = ?")
        ' The placeholders are split over several Append and AppendLine calls, and the line breaks
        ' that AppendLine adds are only whitespace to the server. What matters is that the count
        ' and order of ? markers here match the cmdParameterAdd calls below one for one.
        sql.AppendLine(" ,[unActive] = ?,[autoSignInSignOut]=?,[isUseTipCredit] = ? ,[doNotAskReportTip] =? ,[doShutOffProgram] = ? ,[doSystemSetting] = ?,[lunchHourRate] = ? ,[LunchOTHourRate] = ?")
        sql.AppendLine(" ,[dinnerTipRate] = ?,[lunchTipRate] = ? ,[doTimeCardReport] = ?")
        ' ID is the last marker, so its parameter must be added last. If a new SET column is
        ' added, its parameter has to go before the @ID call or every value after it shifts by one
        ' column.
        sql.Append(" WHERE ID= ?")
        ' The ? markers are filled in the order the parameters are added, not by these @ names, so
        ' each call must sit in the same position as its column in the SET list above.
        cmdParameterAdd("@loginID", DbType.String, initUserInfo.vLoginID, cm)
        cmdParameterAdd("@password", DbType.String, initUserInfo.vPassword, cm)
        cmdParameterAdd("@firstName", DbType.String, initUserInfo.vFirstName, cm)
        cmdParameterAdd("@lastName", DbType.String, initUserInfo.vLastName, cm)
        cmdParameterAdd("@phoneNo", DbType.String, initUserInfo.vPhoneNo, cm)
        cmdParameterAdd("@streetNumber", DbType.String, initUserInfo.vStreetNumber, cm)
        cmdParameterAdd("@streetName", DbType.String, initUserInfo.vStreetName, cm)
        cmdParameterAdd("@address", DbType.String, initUserInfo.vAddress, cm)
        cmdParameterAdd("@city", DbType.String, initUserInfo.vCity, cm)
        cmdParameterAdd("@state", DbType.String, initUserInfo.vState, cm)
        cmdParameterAdd("@zip", DbType.String, initUserInfo.vZip, cm)
        ' Start and end dates are sent as DateTime. Whatever vEndDate holds, including a default
        ' date, is written as is.
        cmdParameterAdd("@startDate", DbType.DateTime, initUserInfo.vStartDate, cm)
        cmdParameterAdd("@endDate", DbType.DateTime, initUserInfo.vEndDate, cm)
        cmdParameterAdd("@jobTitle", DbType.String, initUserInfo.vJobTitle, cm)
        cmdParameterAdd("@doRemoveLock", DbType.Boolean, initUserInfo.vDoRemoveLock, cm)
        cmdParameterAdd("@doCashier", DbType.Boolean, initUserInfo.vDoCashier, cm)
        cmdParameterAdd("@doMgm", DbType.Boolean, initUserInfo.vDoMgm, cm)
        cmdParameterAdd("@doViewDailySummary", DbType.Boolean, initUserInfo.vDoViewDailySummary, cm)
        cmdParameterAdd("@doSplit", DbType.Boolean, initUserInfo.vDoSplit, cm)
        cmdParameterAdd("@doCash", DbType.Boolean, initUserInfo.vDoCash, cm)
        cmdParameterAdd("@doGift", DbType.Boolean, initUserInfo.vDoGift, cm)
        cmdParameterAdd("@doMiscPayment", DbType.Boolean, initUserInfo.vDoMiscPayment, cm)
        cmdParameterAdd("@doCreditCard", DbType.Boolean, initUserInfo.vDoCreditCard, cm)
        cmdParameterAdd("@doClostOut", DbType.Boolean, initUserInfo.vDoCloseOut, cm)
        cmdParameterAdd("@doOtherCard", DbType.Boolean, initUserInfo.vDoOtherCard, cm)
        cmdParameterAdd("@doCreateNewOrder", DbType.Boolean, initUserInfo.vDoCreatedNewOrder, cm)
        cmdParameterAdd("@doModifyOtherOrder", DbType.Boolean, initUserInfo.vDoModifyOtherOrder, cm)
        cmdParameterAdd("@doDiscount", DbType.Boolean, initUserInfo.vDoDiscount, cm)
        cmdParameterAdd("@doChangePriceDown", DbType.Boolean, initUserInfo.vDoChangePriceDown, cm)
        cmdParameterAdd("@doVoidOrder", DbType.Boolean, initUserInfo.vDoVoidOrder, cm)
        cmdParameterAdd("@doOpenCloseOrder", DbType.Boolean, initUserInfo.vDoOpenCloseOrder, cm)
        ' The four pay rates and two tip rates are sent as Double, so the database columns receive
        ' floating-point values, not decimals.
        cmdParameterAdd("@hourRate", DbType.Double, initUserInfo.vHourRate, cm)
        cmdParameterAdd("@overTimeHourRate", DbType.Double, initUserInfo.vOverTimeHourRate, cm)
        cmdParameterAdd("@shiftID", DbType.String, initUserInfo.vShiftID, cm)
        cmdParameterAdd("@fingerPrint", DbType.String, initUserInfo.vFingerPrint, cm)
        cmdParameterAdd("@doBoss", DbType.Boolean, initUserInfo.vDoBoss, cm)
        cmdParameterAdd("@doViewReport", DbType.Boolean, initUserInfo.vDoViewReport, cm)
        cmdParameterAdd("@doReprint", DbType.Boolean, initUserInfo.vDoRePrint, cm)
        ' The update stamps the current local time rather than the object's own vLastUpdateTime,
        ' so each successful save moves lastUpdateTime forward.
        cmdParameterAdd("@lastUpdateTime", DbType.DateTime, Date.Now, cm)
        cmdParameterAdd("@doManageEmployee", DbType.Boolean, initUserInfo.vDoManageEmployee, cm)
        cmdParameterAdd("@doDeleteDish", DbType.Boolean, initUserInfo.vDoDeleteDish, cm)
        cmdParameterAdd("@doOpenCashDrawer", DbType.Boolean, initUserInfo.vDoOpenCashDrawer, cm)
        cmdParameterAdd("@doChangeTable", DbType.Boolean, initUserInfo.vDoChangeTable, cm)
        cmdParameterAdd("@xmlInfo", DbType.String, initUserInfo.vXmlInfo, cm)
        cmdParameterAdd("@doBackOffice", DbType.Boolean, initUserInfo.vDoBackOffice, cm)
        cmdParameterAdd("@doTipAndServiceCh", DbType.Boolean, initUserInfo.vDoTipAndServiceCharge, cm)
        cmdParameterAdd("@doNotShowOnTimeCard", DbType.Boolean, initUserInfo.vDoNotShowOnTimeCard, cm)
        cmdParameterAdd("@unActive", DbType.Boolean, initUserInfo.vUnActive, cm)
        cmdParameterAdd("@autoSignInSignOut", DbType.Boolean, initUserInfo.vAutoSignInSignOut, cm)
        cmdParameterAdd("@isUseTipCredit", DbType.Boolean, initUserInfo.vIsUseTipCredit, cm)
        cmdParameterAdd("@doNotAskReportTip", DbType.Boolean, initUserInfo.vDoNotAskReportTip, cm)
        cmdParameterAdd("@doShutOffProgram", DbType.Boolean, initUserInfo.vDoShutOffProgram, cm)
        cmdParameterAdd("@doSystemSetting", DbType.Boolean, initUserInfo.vDoSystemSetting, cm)
        cmdParameterAdd("@lunchHourRate", DbType.Double, initUserInfo.vLunchHourRate, cm)
        cmdParameterAdd("@LunchOTHourRate", DbType.Double, initUserInfo.vLunchOTHourRate, cm)
        cmdParameterAdd("@dinnerTipRate", DbType.Double, initUserInfo.vDinnerTipRate, cm)
        cmdParameterAdd("@lunchTipRate", DbType.Double, initUserInfo.vLunchTipRate, cm)
        ' The doTimeCardReport column is filled from the property named vDoManageTimeCardReport.
        ' The insert below pairs the same two, so both statements read that flag from one place.
        cmdParameterAdd("@doTimeCardReport", DbType.Boolean, initUserInfo.vDoManageTimeCardReport, cm)
        ' ID is bound as a string, matching the WHERE ID = ? that closes the statement.
        cmdParameterAdd("@ID", DbType.String, initUserInfo.vID, cm)
        cm.CommandText = sql.ToString
        ' The starting state is saved so the Finally block closes only a connection this method
        ' opened. A new connection starts Closed, so it is always closed here.
        Dim startState As ConnectionState = cn.State
        Try
            If cn.State = ConnectionState.Closed Then cn.Open()
            ' The parameters are passed through qualifyParameterDBCommand after the connection
            ' opens and just before execution, the same order used by every method in this class.
            qualifyParameterDBCommand(cm)
            ' ExecuteNonQuery gives the number of affected rows. For example, 1 means the employee
            ' was found and updated, and 0 means no row matched the ID.
            If cm.ExecuteNonQuery = 1 Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            ' Any database or conversion error is shown through displayError as an SQL error and
            ' turned into False rather than thrown to the caller.
            displayError(ex, defineVariable.errorType.sql, True, "", True)
            Return False
        Finally
            If startState = ConnectionState.Closed Then cn.Close()
        End Try

    End Function
    ''' <summary>
    ''' Inserts a full employeeInfo row from a userInfo object and returns True when one row was
    ''' written, or False after showing the error. Unlike the update, it also writes ID, storeID,
    ''' typeUser and the object's own lastUpdateTime.
    ''' </summary>
    Function addNewUserInfo(initUserInfo As userInfo) As Boolean
        Dim sql As New System.Text.StringBuilder
        Dim cn As System.Data.Common.DbConnection
        Dim cm As System.Data.Common.DbCommand

        cn = DBfactory.CreateConnection
        cn.ConnectionString = empConString
        cm = cn.CreateCommand
        cm.CommandType = CommandType.Text
        cm.Connection = cn
        ' This table name has no database prefix, so the row lands in the default catalog of the
        ' employee connection string. The update above names its database explicitly.
        sql.AppendLine(" INSERT INTO [employeeInfo]")
        ' ID comes first in the column list, and the @ID parameter is therefore the first one
        ' added.
        sql.AppendLine(" ([ID]")
        sql.AppendLine(" ,[loginID]")
        sql.AppendLine(" ,[password]")
        sql.AppendLine(" ,[firstName]")
        sql.AppendLine(" ,[lastName]")
        sql.AppendLine(" ,[phoneNo]")
        sql.AppendLine(" ,[streetNumber]")
        sql.AppendLine(" ,[streetName]")
        sql.AppendLine(" ,[address]")
        sql.AppendLine(" ,[city]")
        sql.AppendLine(" ,[state]")
        sql.AppendLine(" ,[zip]")
        sql.AppendLine(" ,[startDate]")
        sql.AppendLine(" ,[endDate]")
        sql.AppendLine(" ,[jobTitle]")
        sql.AppendLine(" ,[doRemoveLock]")
        sql.AppendLine(" ,[doCashier]")
        sql.AppendLine(" ,[doMgm]")
        sql.AppendLine(" ,[doViewDailySummary]")
        sql.AppendLine(" ,[doSplit]")
        sql.AppendLine(" ,[doCash]")
        sql.AppendLine(" ,[doGift]")
        sql.AppendLine(" ,[doMiscPayment]")
        sql.AppendLine(" ,[doCreditCard]")
        sql.AppendLine(" ,[doCloseOut]")
        sql.AppendLine(" ,[doOtherCard]")
        sql.AppendLine(" ,[doCreateNewOrder]")
        sql.AppendLine(" ,[doModifyOtherOrder]")
        sql.AppendLine(" ,[doDiscount]")
        sql.AppendLine(" ,[doChangePriceDown]")
        sql.AppendLine(" ,[doVoidOrder]")
        sql.AppendLine(" ,[doOpenCloseOrder]")
        sql.AppendLine(" ,[hourRate]")
        sql.AppendLine(" ,[overTimeHourRate]")
        sql.AppendLine(" ,[shiftID]")
        sql.AppendLine(" ,[fingerPrint]")
        sql.AppendLine(" ,[doBoss]")
        sql.AppendLine(" ,[doViewReport]")
        sql.AppendLine(" ,[doReprint]")
        ' storeID sits between doReprint and lastUpdateTime here, and its parameter must stay in
        ' that same place below.
        sql.AppendLine(" ,[storeID]")
        sql.AppendLine(" ,[lastUpdateTime]")
        sql.AppendLine(" ,[doManageEmployee]")
        sql.AppendLine(" ,[doDeleteDish]")
        sql.AppendLine(" ,[doOpenCashDrawer]")
        sql.AppendLine(" ,[doChangeTable]")
        sql.AppendLine(" ,[xmlInfo]")
        sql.AppendLine(" ,[doBackoffice]")
        sql.AppendLine(" ,[doTipAndServiceCh]")
        sql.AppendLine(" ,[doNotShowOnTimeCard]")
        sql.AppendLine(" ,[unActive]")
        sql.AppendLine(" ,[autoSignInSignOut]")
        sql.AppendLine(" ,[isUseTipCredit]")
        sql.AppendLine(" ,[doNotAskReportTip]")
        sql.AppendLine(" ,[doShutOffProgram]")
        sql.AppendLine(" ,[doSystemSetting]")
        sql.AppendLine(" ,[lunchHourRate]")
        sql.AppendLine(" ,[LunchOTHourRate]")
        ' lunchTipRate comes before dinnerTipRate here, the reverse of the update's SET list. Each
        ' statement's parameter calls follow its own column order.
        sql.AppendLine(" ,[lunchTipRate]")
        sql.AppendLine(" ,[dinnerTipRate]")
        ' typeUser is only set when the row is created. UpdateUserInfo never changes it.
        sql.AppendLine(" ,[typeUser]")
        sql.AppendLine(" ,[doTimeCardReport])")
        ' There must be exactly one ? per column listed above, and they are filled left to right
        ' by the parameters added in the With block.
        sql.AppendLine(" VALUES (?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?)")
        With initUserInfo
            ' The With block reads every value from the same initUserInfo, in the exact column
            ' order of the INSERT list.
            cmdParameterAdd("@ID", DbType.String, .vID, cm)
            cmdParameterAdd("@loginID", DbType.String, .vLoginID, cm)
            cmdParameterAdd("@password", DbType.String, .vPassword, cm)
            cmdParameterAdd("@firstName", DbType.String, .vFirstName, cm)
            cmdParameterAdd("@lastName", DbType.String, .vLastName, cm)
            cmdParameterAdd("@phoneNo", DbType.String, .vPhoneNo, cm)
            cmdParameterAdd("@streetNumber", DbType.String, .vStreetNumber, cm)
            cmdParameterAdd("@streetName", DbType.String, .vStreetName, cm)
            cmdParameterAdd("@address", DbType.String, .vAddress, cm)
            cmdParameterAdd("@city", DbType.String, .vCity, cm)
            cmdParameterAdd("@state", DbType.String, .vState, cm)
            cmdParameterAdd("@zip", DbType.String, .vZip, cm)
            cmdParameterAdd("@startDate", DbType.DateTime, .vStartDate, cm)
            cmdParameterAdd("@endDate", DbType.DateTime, .vEndDate, cm)
            cmdParameterAdd("@jobTitle", DbType.String, .vJobTitle, cm)
            cmdParameterAdd("@doRemoveLock", DbType.Boolean, .vDoRemoveLock, cm)
            cmdParameterAdd("@doCashier", DbType.Boolean, .vDoCashier, cm)
            cmdParameterAdd("@doMgm", DbType.Boolean, .vDoMgm, cm)
            cmdParameterAdd("@doViewDailySummary", DbType.Boolean, .vDoViewDailySummary, cm)
            cmdParameterAdd("@doSplit", DbType.Boolean, .vDoSplit, cm)
            cmdParameterAdd("@doCash", DbType.Boolean, .vDoCash, cm)
            cmdParameterAdd("@doGift", DbType.Boolean, .vDoGift, cm)
            cmdParameterAdd("@doMiscPayment", DbType.Boolean, .vDoMiscPayment, cm)
            cmdParameterAdd("@doCreditCard", DbType.Boolean, .vDoCreditCard, cm)
            cmdParameterAdd("@doCloseOut", DbType.Boolean, .vDoCloseOut, cm)
            cmdParameterAdd("@doOtherCard", DbType.Boolean, .vDoOtherCard, cm)
            cmdParameterAdd("@doCreateNewOrder", DbType.Boolean, .vDoCreatedNewOrder, cm)
            cmdParameterAdd("@doModifyOtherOrder", DbType.Boolean, .vDoModifyOtherOrder, cm)
            cmdParameterAdd("@doDiscount", DbType.Boolean, .vDoDiscount, cm)
            cmdParameterAdd("@doChangePriceDown", DbType.Boolean, .vDoChangePriceDown, cm)
            cmdParameterAdd("@doVoidOrder", DbType.Boolean, .vDoVoidOrder, cm)
            cmdParameterAdd("@doOpenCloseOrder", DbType.Boolean, .vDoOpenCloseOrder, cm)
            cmdParameterAdd("@hourRate", DbType.Double, .vHourRate, cm)
            cmdParameterAdd("@overTimeHourRate", DbType.Double, .vOverTimeHourRate, cm)
            cmdParameterAdd("@shiftID", DbType.String, .vShiftID, cm)
            cmdParameterAdd("@fingerPrint", DbType.String, .vFingerPrint, cm)
            cmdParameterAdd("@doBoss", DbType.Boolean, .vDoBoss, cm)
            cmdParameterAdd("@doViewReport", DbType.Boolean, .vDoViewReport, cm)
            cmdParameterAdd("@doReprint", DbType.Boolean, .vDoRePrint, cm)
            cmdParameterAdd("@storeID", DbType.String, .vStoreID, cm)
            ' The insert keeps the caller's timestamp instead of Date.Now, so the caller decides
            ' the first lastUpdateTime value.
            cmdParameterAdd("@lastUpdateTime", DbType.DateTime, .vLastUpdateTime, cm)
            cmdParameterAdd("@doManageEmployee", DbType.Boolean, .vDoManageEmployee, cm)
            cmdParameterAdd("@doDeleteDish", DbType.Boolean, .vDoDeleteDish, cm)
            cmdParameterAdd("@doOpenCashDrawer", DbType.Boolean, .vDoOpenCashDrawer, cm)
            cmdParameterAdd("@doChangeTable", DbType.Boolean, .vDoChangeTable, cm)
            cmdParameterAdd("@xmlInfo", DbType.String, .vXmlInfo, cm)
            cmdParameterAdd("@doBackoffice", DbType.Boolean, .vDoBackOffice, cm)
            cmdParameterAdd("@doTipAndServiceCh", DbType.Boolean, .vDoTipAndServiceCharge, cm)
            cmdParameterAdd("@doNotShowOnTimeCard", DbType.Boolean, .vDoNotShowOnTimeCard, cm)
            cmdParameterAdd("@unActive", DbType.Boolean, .vUnActive, cm)
            cmdParameterAdd("@autoSignInSignOut", DbType.Boolean, .vAutoSignInSignOut, cm)
            cmdParameterAdd("@isUseTipCredit", DbType.Boolean, .vIsUseTipCredit, cm)
            cmdParameterAdd("@doNotAskReportTip", DbType.Boolean, .vDoNotAskReportTip, cm)
            cmdParameterAdd("@doShutOffProgram", DbType.Boolean, .vDoShutOffProgram, cm)
            cmdParameterAdd("@doSystemSetting", DbType.Boolean, .vDoSystemSetting, cm)
            cmdParameterAdd("@lunchHourRate", DbType.Double, .vLunchHourRate, cm)
            cmdParameterAdd("@LunchOTHourRate", DbType.Double, .vLunchOTHourRate, cm)
            cmdParameterAdd("@lunchTipRate", DbType.Double, .vLunchTipRate, cm)
            cmdParameterAdd("@dinnerTipRate", DbType.Double, .vDinnerTipRate, cm)
            ' typeUser is the only Int32 parameter in this insert. The other values are strings,
            ' booleans, dates or doubles.
            cmdParameterAdd("@typeUser", DbType.Int32, .vTypeUser, cm)
            cmdParameterAdd("@doTimeCardReport", DbType.Boolean, .vDoManageTimeCardReport, cm)
        End With
        cm.CommandText = sql.ToString
        Dim startState As ConnectionState = cn.State
        Try
            If cn.State = ConnectionState.Closed Then cn.Open()
            qualifyParameterDBCommand(cm)
            ' A duplicate ID or another constraint failure throws and ends in the Catch, so False
            ' here means the insert reported a row count other than 1.
            If cm.ExecuteNonQuery = 1 Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            displayError(ex, defineVariable.errorType.sql, True, "", True)
            Return False
        Finally
            If startState = ConnectionState.Closed Then cn.Close()
        End Try

    End Function
    ''' <summary>
    ''' Loads one row of the printer table by its ID into a printerInfo. If no row matches, an empty
    ''' printerInfo is returned, and on any error a fresh empty one replaces the partly filled
    ''' object. initIsShowMsg controls both display flags passed to displayError, so callers can
    ''' suppress the message.
    ''' </summary>
    Function getSinglePrinter(initDeviceName As String, Optional initIsShowMsg As Boolean = True) As printerInfo
        Dim sql As New System.Text.StringBuilder
        Dim tmpPrinter As New printerInfo
        Dim cn As System.Data.Common.DbConnection
        Dim cm As System.Data.Common.DbCommand
        Dim dr As System.Data.Common.DbDataReader

        cn = DBfactory.CreateConnection
        ' Printer data comes from the restaurant connection string, not the employee one used by
        ' the methods above.
        cn.ConnectionString = rstConString
        cm = cn.CreateCommand
        cm.CommandType = CommandType.Text
        cm.Connection = cn
        sql.Append("SELECT * FROM [restaurantPos].[dbo].[printer]")
        ' The closing bracket of the table name separates it from where, so no space is needed
        ' before the WHERE clause.
        sql.Append("where ID = ?")
        cmdParameterAdd("@ID", DbType.String, initDeviceName, cm)
        cm.CommandText = sql.ToString
        Dim startState As ConnectionState = cn.State
        Try
            If cn.State = ConnectionState.Closed Then cn.Open()
            qualifyParameterDBCommand(cm)
            ' The default reader behavior leaves the connection open after the reader closes, so
            ' the Finally block still decides when to close it.
            dr = cm.ExecuteReader(CommandBehavior.Default)
            ' Every returned row overwrites the same object, so if more than one row shared an ID,
            ' the last row read would win.
            While dr.Read
                tmpPrinter.vID = dr("ID").ToString
                tmpPrinter.vDescription = dr("description").ToString
                tmpPrinter.vDeviceName = dr("deviceName").ToString
                ' printerIndex, language and shrinkX go through CInt directly, so a NULL in any of
                ' them throws and is handled by the Catch below.
                tmpPrinter.vIndex = CInt(dr("printerIndex"))
                tmpPrinter.vIp = dr("ip").ToString
                tmpPrinter.vLanguage = CInt(dr("language"))
                tmpPrinter.vShrinkX = CInt(dr("shrinkX"))
                ' The kitchen-routing and color flags are true when valDB's result for the field
                ' is nonzero. For example, a stored 1 gives True and 0 gives False.
                tmpPrinter.vIsBarInPrintKitchen = valDB(dr("isBarInPrintKitchen"), 0) <> 0
                tmpPrinter.vIsDeliveryPrintKitchen = valDB(dr("isDeliveryPrintKitchen"), 0) <> 0
                tmpPrinter.vIsDineInPrintKitchen = valDB(dr("isDineInPrintKitchen"), 0) <> 0
                tmpPrinter.vIsPickUpPrintKitchen = valDB(dr("isPickUpPrintKitchen"), 0) <> 0
                tmpPrinter.vIsToGoPrintKitchen = valDB(dr("isToGoPrintKitchen"), 0) <> 0
                tmpPrinter.vIsStayPrintKitchen = valDB(dr("isStayPrintKitchen"), 0) <> 0
                tmpPrinter.vIsColor = valDB(dr("isColor"), 0) <> 0
                ' The font size goes through the same valDB call with 0 as its second argument
                ' before the integer conversion.
                tmpPrinter.vIntFontSize = CInt(valDB(dr("intFontSize"), 0))
                tmpPrinter.vXmlNote = dr("xmlNote").ToString
            End While
            dr.Close()
        Catch ex As Exception
            ' The object is reset so a caller never gets a printer half-filled from a row that
            ' failed partway through.
            tmpPrinter = New printerInfo
            displayError(ex, defineVariable.errorType.sql, initIsShowMsg, "", initIsShowMsg)
        Finally
            If startState = ConnectionState.Closed Then cn.Close()
        End Try
        ' The caller receives either the filled printer, or a default printerInfo when no row
        ' matched or an error occurred.
        Return tmpPrinter

    End Function
    ''' <summary>
    ''' Reports whether a printer row exists, looking it up by ID when one is given and by
    ''' printerIndex otherwise. The result is False both when no row matches and when the query
    ''' fails.
    ''' </summary>
    Function isPrinterExistInDB(initID As String, Optional initPrinterIndex As Integer = -1) As Boolean
        Dim isExist As Boolean
        Dim sql As New System.Text.StringBuilder
        Dim tmpPrinter As New printerInfo
        Dim cn As System.Data.Common.DbConnection
        Dim cm As System.Data.Common.DbCommand
        Dim dr As System.Data.Common.DbDataReader

        cn = DBfactory.CreateConnection
        cn.ConnectionString = rstConString
        cm = cn.CreateCommand
        cm.CommandType = CommandType.Text
        cm.Connection = cn
        ' A non-empty ID takes priority, and initPrinterIndex is ignored in that case.
        If initID <> "" Then
            sql.Append("SELECT ID FROM [restaurantPos].[dbo].[printer]")
            sql.Append("where ID = ?")
            cmdParameterAdd("@ID", DbType.String, initID, cm)
        Else
            ' With an empty ID and no index given, the default of -1 is used, so the query looks
            ' for printerIndex = -1.
            sql.Append("SELECT [printerIndex] FROM [restaurantPos].[dbo].[printer] where [printerIndex] = ?")
            cmdParameterAdd("@printerIndex", DbType.Int32, initPrinterIndex, cm)
        End If
        cm.CommandText = sql.ToString
        Dim startState As ConnectionState = cn.State
        Try
            If cn.State = ConnectionState.Closed Then cn.Open()
            qualifyParameterDBCommand(cm)
            dr = cm.ExecuteReader(CommandBehavior.Default)
            ' Any single returned row is enough to set the flag. The loop only drains the rest of
            ' the reader.
            While dr.Read
                isExist = True
            End While
            dr.Close()
        Catch ex As Exception
            ' A failed query counts as not existing, after the error is shown.
            isExist = False
            displayError(ex, defineVariable.errorType.sql, True, "", True)
        Finally
            If startState = ConnectionState.Closed Then cn.Close()
        End Try
        Return isExist

    End Function

End Class

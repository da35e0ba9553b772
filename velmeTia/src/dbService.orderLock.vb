' Saves a full order row and manages the orderLock table, which records that an order is open on a
' given terminal. It also runs startup housekeeping that purges records older than a week. Every
' method builds its own connection from DBfactory and trnConString, adds parameters in the order
' of the '?' placeholders, passes the command through qualifyParameterDBCommand, and in Finally
' closes the connection only if it was closed on entry. addLockOrder writes lock rows stamped with
' this terminal's number and computerName. isOrderLock and getOrderLockTerminal read them,
' deleteLockOrder removes them per order, and deleteLockOrderForStartUp clears those left by the
' same computer and terminal pair. Most methods report success only when exactly one row is
' affected.
Imports System.Data
Imports System.Linq
Imports Newtonsoft
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq
Imports System.Data.Common

Partial Public Class dbService

    ''' <summary>
    ''' Writes every column of the order row matched by vOrderID from initOrder, then saves the
    ''' order's customer info. It returns True only when the UPDATE touches exactly one row and
    ''' saveOrderCustomer succeeds. Because initOrder is ByRef, the caller sees the changes made
    ''' here to vSerializeOrder and vCustomerInfo.vCustomerID.
    ''' </summary>
    Public Function updateOrderTable(ByRef initOrder As order, Optional initDoNotUseSerializeObject As Boolean = False) As Boolean
        Dim flagSuccess As Boolean

        ' vSerializeOrder is refreshed only when the restaurant setting allows serialization and
        ' the caller has not opted out. When the restaurant setting is True, the field keeps
        ' whatever value the order already carried, and that value is written to serializeOrder.
        If defineVariable.restaurant.vDoNotUseSerialObject = False Then

            If initDoNotUseSerializeObject = False Then

                Try
                    ' Cleared first so the field is empty rather than stale if serialization
                    ' throws. The exception is swallowed and the update still runs, with a blank
                    ' serializeOrder.
                    initOrder.vSerializeOrder = ""
                    initOrder.vSerializeOrder = SerializeAnObject(initOrder)
                Catch ex As Exception

                End Try

            Else
                ' With the caller's opt-out, the column is explicitly blanked instead of keeping
                ' an older snapshot.
                initOrder.vSerializeOrder = ""
            End If

        End If

        ' A freshly created connection is closed, so the state captured below is Closed and the
        ' Finally block closes the connection this method opens.
        Dim conn As DbConnection = DBfactory.CreateConnection
        conn.ConnectionString = trnConString
        Dim cmd As DbCommand = conn.CreateCommand
        cmd.Connection = conn
        cmd.CommandType = CommandType.Text

        Dim state As ConnectionState = conn.State
        If conn.State = ConnectionState.Closed Then
            conn.Open()
        End If

        Try
            cmd.Parameters.Clear()
            ' The placeholders are positional, so the parameters below must be added in exactly
            ' the same order as the columns, and binding follows that order, not the names. Adding
            ' or removing a column means adding or removing its parameter at the matching
            ' position.
            cmd.CommandText = "UPDATE [transactionPos].[dbo].[order] SET [orderID] = ? ,[storeID] =? ,[terminalNo] = ? ,[customerID] = ? ,[customerFName] = ? ,[customerLName] =? ,[invoiceNo] = ? ,[guestNo] = ? ,[tables] = ? ,[checkInTime] = ? ,[checkOutTime] = ? ,[initialOrderBy] = ? ,[initialOrderTime] = ? ,[modifyOrderBy] = ? ,[modifyOrderTime] = ? ,[deleteOrderBy] = ? ,[deleteOrderTime] = ? ,[invoiceOrderBy] = ? ,[invoiceOrderTime] = ? ,[orderStatus] = ? ,[orderType] = ? ,[tax] = ? ,[taxRate] = ? ,[discount] = ? ,[discountRate] = ? ,[tip] = ? ,[tipRate] = ? ,[subTotal] = ? ,[total] = ? ,[changeAmount] = ? ,[paidAmount] = ? ,[paymentType] = ? ,[paymentTypeID] = ? ,[remark] = ? ,[deliveryFee] = ? ,[splitAmount] = ? ,[splitStatus] = ? ,[gratuity] = ? ,[splitOrderID] = ? ,[isAutoSent]= ? ,[isDiscountbyPercent] = ?  ,[isTipByPercent] = ?  ,[autoSendTime] = ? ,[lastUpdateTime] = ? ,[lastAddDishTime] = ? ,[printNumReceipt] = ? ,[printNumTakeout] = ? ,[printNumkitchen] = ? ,[ticketNo] = ? ,[assignDeliveryEmpID] =?  ,[miniDeliveryMoney] = ? ,[deliveryChargeFee] = ?,[isAutoTip] = ?,[numberOfGuestForAutoTip] = ? ,[autoTipRate] = ?,[isNoTax] = ? ,[coupon] = ?,[couponRate] = ? ,[couponID] = ? ,[rewardID] = ? ,[isAutoSendByDish] = ?,[xmlCategory] = ?,[isCouponByPercent] = ?,[discountID] = ? ,[vipID] = ? ,[vipDiscount] = ? ,[vipDiscountRate] = ? ,[isVipByPercentage] = ? ,[authCode] = ? ,[asOfDay] = ? ,[asOfTime] = ? ,[tableGroup] = ? ,[taxID] = ?,[taxRateIfRequestTaxForBar] = ? ,[RoundOffMoney] = ? ,[isRequestTaxIfOrderFoodInBar] = ? ,[originalOrderID] = ? ,[isRoundOffAmount]=?,[isAutoMiscCharge]=?,[numberOfGuestForAutoMiscCharge]=?,[autoMiscChargeRate]=?,[doNotIncludeTaxforMisCharge]=?,[miscCharge]=?,[miscChargeRate]=?,[isMiscChargeByPercent]=?,[typeOrder]=?,[isPayByWebOrder] = ?,[xmlNote] = ?,[webOrderXmlNote] = ? ,[webOrderInvoiceNo] = ?, doNotIncludedTaxForDeliveryFee = ?,[depositAmount]=?,[isClosedOrder]=?,[serializeOrder]=?,[secondInitialOrderBy] = ? ,[isAllDiscountAfterTax] = ?,[totalItemDiscount] =? ,[isAfterTaxCouponDisc] = ? ,originalTotal = ?, useOriginalTotalCalculateTip =? ,totalOrderDiscount = ?,sychroTime = ?,hostStatus=?,HostByID=?,childrenGuestNo=?,[deliveryDepartTime]=?,[deliveryArrivedTime]=?,[deliveryStatus]=?,[closedOutID]=?,[isClosedOut]=?,[isclearForTable]=? ,[surcharge]= ? ,[strSurcharge] = ? WHERE [orderID] = ?"

            With initOrder
                ' orderID is both set and used as the key; writing back the same value leaves the
                ' row's identity unchanged.
                cmdParameterAdd("@orderID", DbType.String, .vOrderID, cmd)
                cmdParameterAdd("@storeID", DbType.String, .vStoreID, cmd)
                cmdParameterAdd("@terminalNo", DbType.String, .vTerminalNo, cmd)
                cmdParameterAdd("@customerID", DbType.String, .vCustomerID, cmd)
                cmdParameterAdd("@customerFName", DbType.String, .vCustomerFName, cmd)
                cmdParameterAdd("@customerLName", DbType.String, .vCustomerLName, cmd)
                cmdParameterAdd("@invoiceNo", DbType.Double, .vInvoiceNo, cmd)
                cmdParameterAdd("@guestNo", DbType.Int32, .vGuestNo, cmd)
                cmdParameterAdd("@tables", DbType.String, .vTables, cmd)
                cmdParameterAdd("@checkInTime", DbType.DateTime, .vCheckInTime, cmd)
                cmdParameterAdd("@checkOutTime", DbType.DateTime, .vCheckOutTime, cmd)
                cmdParameterAdd("@initialOrderBy", DbType.String, .vInitialOrderBy, cmd)
                cmdParameterAdd("@initialOrderTime", DbType.DateTime, .vInitialOrderTime, cmd)
                cmdParameterAdd("@modifyOrderBy", DbType.String, .vModifyOrderBy, cmd)
                cmdParameterAdd("@modifyOrderTime", DbType.DateTime, .vModifyOrderTime, cmd)
                cmdParameterAdd("@deleteOrderBy", DbType.String, .vDeleteOrderBy, cmd)
                cmdParameterAdd("@deleteOrderTime", DbType.DateTime, .vDeleteOrderTime, cmd)
                cmdParameterAdd("@invoiceOrderBy", DbType.String, .vInvoiceOrderBy, cmd)
                cmdParameterAdd("@invoiceOrderTime", DbType.DateTime, .vInvoiceOrderTime, cmd)
                cmdParameterAdd("@orderStatus", DbType.String, .vOrderStatus, cmd)
                cmdParameterAdd("@orderType", DbType.String, .vOrderType, cmd)
                cmdParameterAdd("@tax", DbType.Double, .vTax, cmd)
                cmdParameterAdd("@taxRate", DbType.Double, .vTaxRate, cmd)
                cmdParameterAdd("@discount", DbType.Double, .vDiscount, cmd)
                cmdParameterAdd("@discountRate", DbType.Double, .vDiscountRate, cmd)
                cmdParameterAdd("@tip", DbType.Double, .vTip, cmd)
                cmdParameterAdd("@tipRate", DbType.Double, .vTipRate, cmd)
                cmdParameterAdd("@subTotal", DbType.Double, .vSubTotal, cmd)
                cmdParameterAdd("@total", DbType.Double, .vTotal, cmd)
                cmdParameterAdd("@changeAmount", DbType.Double, .vChangeAmount, cmd)
                cmdParameterAdd("@paidAmount", DbType.Double, .vPaidAmount, cmd)
                cmdParameterAdd("@paymentType", DbType.String, .vPaymentType, cmd)
                cmdParameterAdd("@paymentTypeID", DbType.String, .vPaymentTypeID, cmd)
                cmdParameterAdd("@remark", DbType.String, .vRemark, cmd)
                cmdParameterAdd("@deliveryFee", DbType.Double, .vDeliveryFee, cmd)
                cmdParameterAdd("@splitAmount", DbType.Double, .vSplitAmount, cmd)
                cmdParameterAdd("@splitStatus", DbType.Int32, .vSplitStatus, cmd)
                cmdParameterAdd("@gratuity", DbType.Double, .vGratuity, cmd)
                cmdParameterAdd("@splitOrderID", DbType.String, .vSplitOrderID, cmd)
                cmdParameterAdd("@isAutoSent", DbType.Boolean, .vIsAutoSent, cmd)
                cmdParameterAdd("@isDiscountbyPercent", DbType.Boolean, .vIsDiscountByPercent, cmd)
                cmdParameterAdd("@isTipByPercent", DbType.Boolean, .vIsTipByPercent, cmd)
                cmdParameterAdd("@autoSendTime", DbType.DateTime, .vAutoSendTime, cmd)
                cmdParameterAdd("@lastUpdateTime", DbType.DateTime, .vLastUpdateTime, cmd)
                cmdParameterAdd("@lastAddDishTime", DbType.DateTime, .vLastAddDishTime, cmd)
                cmdParameterAdd("@printNumReceipt", DbType.Int32, .vPrintNumReceipt, cmd)
                cmdParameterAdd("@printNumTakeout", DbType.Int32, .vPrintNumTakeout, cmd)
                cmdParameterAdd("@printNumkitchen", DbType.Int32, .vPrintNumKitchen, cmd)
                cmdParameterAdd("@ticketNo", DbType.Double, .vTicketNo, cmd)
                cmdParameterAdd("@assignDeliveryEmpID", DbType.String, .vAssignDeliveryEmpId, cmd)
                cmdParameterAdd("@miniDeliveryMoney", DbType.Double, .vMiniDeliveryMoney, cmd)
                cmdParameterAdd("@deliveryChargeFee", DbType.Double, .vDeliveryChargeFee, cmd)
                cmdParameterAdd("@isAutoTip", DbType.Boolean, .vIsAutoTip, cmd)
                cmdParameterAdd("@numberOfGuestForAutoTip", DbType.Int32, .vNumberOfGuestForAutoTip, cmd)
                cmdParameterAdd("@autoTipRate", DbType.Double, .vAutoTipRate, cmd)
                cmdParameterAdd("@isNoTax", DbType.Boolean, .vIsNoTax, cmd)
                cmdParameterAdd("@coupon", DbType.Double, .vCoupon, cmd)
                cmdParameterAdd("@couponRate", DbType.Double, .vCouponRate, cmd)
                cmdParameterAdd("@couponID", DbType.String, .vCouponID, cmd)
                cmdParameterAdd("@rewardID", DbType.String, .vRewardID, cmd)
                cmdParameterAdd("@isAutoSendByDish", DbType.Boolean, .vIsAutoSendByDish, cmd)
                cmdParameterAdd("@xmlCategory", DbType.String, .vXmlCategory, cmd)
                cmdParameterAdd("@isCouponByPercent", DbType.Boolean, .vIsCouponByPercent, cmd)
                cmdParameterAdd("@discountID", DbType.String, .vDiscountID, cmd)
                cmdParameterAdd("@vipID", DbType.String, .vVipID, cmd)
                cmdParameterAdd("@vipDiscount", DbType.Double, .vVipDiscount, cmd)
                cmdParameterAdd("@vipDiscountRate", DbType.Double, .vVipDiscountRate, cmd)
                cmdParameterAdd("@isVipByPercentage", DbType.Boolean, .vIsVipByPercentage, cmd)
                cmdParameterAdd("@authCode", DbType.String, .vAuthCode, cmd)
                cmdParameterAdd("@asOfDay", DbType.String, .vAsOfDay, cmd)
                cmdParameterAdd("@asOfTime", DbType.String, .vAsOfTime, cmd)
                cmdParameterAdd("@tableGroup", DbType.String, .vTableGroup, cmd)
                cmdParameterAdd("@taxID", DbType.String, .vTaxID, cmd)
                cmdParameterAdd("@taxRateIfRequestTaxForBar", DbType.Double, .vTaxRateIfRequestTaxForBar, cmd)
                cmdParameterAdd("@roundOffMoney", DbType.Double, .vRoundOffMoney, cmd)
                cmdParameterAdd("@isRequestTaxIfOrderFoodInBar", DbType.Boolean, .vIsRequestTaxIfOrderFoodInBar, cmd)
                cmdParameterAdd("@originalOrderID", DbType.String, .vOriginalOrderID, cmd)
                cmdParameterAdd("@isRoundOffAmount", DbType.Boolean, .vIsRoundOffAmount, cmd)
                cmdParameterAdd("@isAutoMiscCharge", DbType.Boolean, .vIsAutoMiscCharge, cmd)
                cmdParameterAdd("@numberOfGuestForAutoMiscCharge", DbType.Int32, .vNumberOfGuestForAutoMiscCharge, cmd)
                cmdParameterAdd("@autoMiscChargeRate", DbType.Double, .vAutoMiscChargeRate, cmd)
                cmdParameterAdd("@doNotIncludeTaxforMisCharge", DbType.Boolean, .vDoNotIncludeTaxforMisCharge, cmd)
                cmdParameterAdd("@miscCharge", DbType.Double, .vMiscCharge, cmd)
                cmdParameterAdd("@miscChargeRate", DbType.Double, .vMiscChargeRate, cmd)
                cmdParameterAdd("@isMiscChargeByPercent", DbType.Boolean, .vIsMiscChargeByPercent, cmd)
                cmdParameterAdd("@typeOrder", DbType.Int32, .vTypeOrder, cmd)
                cmdParameterAdd("@isPayByWebOrder", DbType.Boolean, .vIsPayByWebOrder, cmd)
                cmdParameterAdd("@xmlNote", DbType.String, .vXmlNote, cmd)
                cmdParameterAdd("@webOrderXmlNote", DbType.String, .vWebOrderXmlNote, cmd)
                cmdParameterAdd("@webOrderInvoiceNo", DbType.Double, .vWebOrderInvoiceNo, cmd)
                cmdParameterAdd("@doNotIncludedTaxForDeliveryFee", DbType.Boolean, .vDoNotIncludedTaxForDeliveryFee, cmd)
                cmdParameterAdd("@depositAmount", DbType.Double, .vDepositAmount, cmd)
                cmdParameterAdd("isClosedOrder", DbType.Boolean, .vIsClosedOrder, cmd)
                cmdParameterAdd("@serializeOrder", DbType.String, .vSerializeOrder, cmd)
                cmdParameterAdd("@secondInitialOrderBy", DbType.String, .vSecondInitialOrderBy, cmd)
                cmdParameterAdd("@isAllDiscountAfterTax", DbType.Boolean, .vIsAllDiscountAfterTax, cmd)
                cmdParameterAdd("@totalItemDiscount", DbType.Double, .vTotalItemDiscount, cmd)
                cmdParameterAdd("@isAfterTaxCouponDisc", DbType.Boolean, .vIsAfterTaxCouponDisc, cmd)
                cmdParameterAdd("@originalTotal", DbType.Double, .vOriginalTotal, cmd)
                cmdParameterAdd("@useOriginalTotalCalculateTip", DbType.Boolean, .vUseOriginalTotalCalculateTip, cmd)
                cmdParameterAdd("@totalOrderDiscount", DbType.Double, .vTotalOrderDiscount, cmd)
                cmdParameterAdd("@sychroTime", DbType.DateTime, .vSychroTime, cmd)
                cmdParameterAdd("@hostStatus", DbType.Int32, .vHostStatus, cmd)
                cmdParameterAdd("@hostByID", DbType.String, .vHostByID, cmd)
                cmdParameterAdd("@childrenGuestNo", DbType.Double, .vChildrenGuestNo, cmd)
                cmdParameterAdd("@deliveryDepartTime", DbType.DateTime, .vDeliveryDepartTime, cmd)
                cmdParameterAdd("@deliveryArrivedTime", DbType.DateTime, .vDeliveryArrivedTime, cmd)
                cmdParameterAdd("@deliveryStatus", DbType.Int32, .vDeliveryStatus, cmd)
                cmdParameterAdd("@closedOutID", DbType.String, .vClosedOutID, cmd)
                cmdParameterAdd("@isClosedOut", DbType.Boolean, .vIsClosedOut, cmd)
                cmdParameterAdd("@isclearForTable", DbType.Boolean, .vIsClearForTable, cmd)
                cmdParameterAdd("@surcharge", DbType.Double, .vSurcharge, cmd)
                cmdParameterAdd("@strSurcharge", DbType.String, .vStrSurcharge, cmd)
                ' A second copy of the order ID fills the WHERE placeholder, which comes after
                ' every SET placeholder.
                cmdParameterAdd("@orderID1", DbType.String, .vOrderID, cmd)
            End With

            qualifyParameterDBCommand(cmd)

            ' Zero rows means no order with that ID exists; the flag then stays False, but the
            ' customer save below still runs.
            If cmd.ExecuteNonQuery = 1 Then
                flagSuccess = True
            End If

            ' The customer record is keyed by the order ID, so the customer info is stamped with
            ' it before saving; this changes the caller's object.
            initOrder.vCustomerInfo.vCustomerID = initOrder.vOrderID

            ' A failed customer save turns the result to False even though the order row has
            ' already been updated; that update is not undone here.
            If saveOrderCustomer(initOrder.vCustomerInfo, trnConString) = False Then
                flagSuccess = False
            End If

        Catch ex As Exception
            ' Exceptions are reported through displayError with the message shown, and the method
            ' returns whatever the flag held when the exception was raised.
            displayError(ex, errorType.sql, True, "", True)
        Finally
            ' Closes only a connection this method opened, since state was captured before Open.
            If state = ConnectionState.Closed Then
                conn.Close()
            End If
        End Try
        Return flagSuccess
    End Function
    ''' <summary>
    ''' Returns True when at least one orderLock row exists for initOrderID. Errors go through
    ''' displayError, with the on-screen message controlled by initIsShowMsg, and yield False, so a
    ''' failed query looks the same as an unlocked order.
    ''' </summary>
    Public Function isOrderLock(initOrderID As String, Optional initIsShowMsg As Boolean = True) As Boolean
        Dim flagOrderLock As Boolean
        Dim conn As DbConnection = DBfactory.CreateConnection
        conn.ConnectionString = trnConString
        Dim cmd As DbCommand = conn.CreateCommand
        Dim tmpOrder As New order
        cmd.Connection = conn
        cmd.CommandType = CommandType.Text
        ' Only existence matters, so the orderID column alone is selected.
        cmd.CommandText = "SELECT [orderID] FROM [transactionPos].[dbo].[orderLock] where orderID = ?"

        cmdParameterAdd("@orderID", DbType.String, initOrderID, cmd)
        Dim state As ConnectionState = conn.State
        Try
            Dim dr As DbDataReader
            If conn.State = ConnectionState.Closed Then
                conn.Open()
            End If

            qualifyParameterDBCommand(cmd)
            dr = cmd.ExecuteReader(CommandBehavior.Default)
            ' Each row only sets the flag, so one matching row is enough and duplicates change
            ' nothing.
            While dr.Read
                flagOrderLock = True
            End While
            dr.Close()
        Catch ex As Exception
            displayError(ex, errorType.sql, initIsShowMsg, "", True)
        Finally
            If state = ConnectionState.Closed Then
                conn.Close()
            End If
        End Try

        Return flagOrderLock
    End Function
    ''' <summary>
    ''' Returns the terminal number stored in the lock row for initOrderID. It gives 0 when no lock
    ''' row exists, because the Integer keeps its default, and -1 when the query fails, so callers
    ''' can tell "no lock" from "could not check".
    ''' </summary>
    Public Function getOrderLockTerminal(initOrderID As String) As Integer
        Dim _lockTerminal As Integer
        Dim conn As DbConnection = DBfactory.CreateConnection
        conn.ConnectionString = trnConString
        Dim cmd As DbCommand = conn.CreateCommand
        Dim tmpOrder As New order
        cmd.Connection = conn
        cmd.CommandType = CommandType.Text
        ' terminalNo here is the value addLockOrder stores from rstTerminalInfo.vTerminalNo.
        cmd.CommandText = "SELECT terminalNo FROM [transactionPos].[dbo].[orderLock] where orderID = ?"

        cmdParameterAdd("@orderID", DbType.String, initOrderID, cmd)

        Dim state As ConnectionState = conn.State
        Try
            Dim dr As DbDataReader
            If conn.State = ConnectionState.Closed Then
                conn.Open()
            End If

            qualifyParameterDBCommand(cmd)
            dr = cmd.ExecuteReader(CommandBehavior.Default)

            While dr.Read
                ' If several lock rows exist for the order, each read overwrites the value, so the
                ' last row returned wins.
                _lockTerminal = CInt(valDB(dr("terminalNo"), 0))
            End While
            dr.Close()
        Catch ex As Exception
            ' -1 marks a failure, distinct from the 0 returned when there is no lock row; it is
            ' set before the error is reported.
            _lockTerminal = -1
            displayError(ex, errorType.sql, True, "", True)
        Finally
            If state = ConnectionState.Closed Then
                conn.Close()
            End If
        End Try
        Return _lockTerminal
    End Function
    ''' <summary>
    ''' Records that this terminal has opened initOrderID by inserting one orderLock row. The row
    ''' has openTime from initTime, a blank openBywho, lockLevel 1, and this terminal's number and
    ''' computer name. Returns True only if exactly one row is inserted; any exception, such as a
    ''' rejected insert, gives False, with a message shown only when initIsShowMsg is True.
    ''' </summary>
    Public Function addLockOrder(initOrderID As String, initTime As Date, Optional initIsShowMsg As Boolean = True) As Boolean
        Dim flagSuccess As Boolean
        Dim conn As DbConnection = DBfactory.CreateConnection
        conn.ConnectionString = trnConString
        Dim cmd As DbCommand = conn.CreateCommand
        cmd.Connection = conn
        cmd.CommandType = CommandType.Text
        cmd.CommandText = "INSERT INTO [transactionPos].[dbo].[orderLock] ([orderID],[openBywho],[openTime],[lockLevel],[terminalNo],[computerName])" _
            & "VALUES(?,?,?,?,?,?)"

        ' Added in the column order of the INSERT, since the VALUES placeholders bind by position.
        cmdParameterAdd("@orderID", DbType.String, initOrderID, cmd)
        cmdParameterAdd("@openBywho", DbType.String, "", cmd)
        cmdParameterAdd("@openTime", DbType.DateTime, initTime, cmd)
        cmdParameterAdd("@lockLevel", DbType.Int32, 1, cmd)
        ' getOrderLockTerminal later returns this number, and this number together with
        ' computerName is what deleteLockOrderForStartUp matches.
        cmdParameterAdd("@terminalNo", DbType.Int32, rstTerminalInfo.vTerminalNo, cmd)
        cmdParameterAdd("@computerName", DbType.String, computerName, cmd)

        Dim state As ConnectionState = conn.State
        Try
            If conn.State = ConnectionState.Closed Then
                conn.Open()
            End If

            qualifyParameterDBCommand(cmd)
            If cmd.ExecuteNonQuery = 1 Then
                flagSuccess = True
            Else
                flagSuccess = False
            End If
        Catch ex As Exception
            flagSuccess = False
            displayError(ex, errorType.sql, initIsShowMsg, "", True)
        Finally
            If state = ConnectionState.Closed Then
                conn.Close()
            End If
        End Try
        Return flagSuccess
    End Function
    ''' <summary>
    ''' Removes the lock row for one order. Returns True only when exactly one row is deleted; no
    ''' row, several rows, or an exception all give False, and exceptions are swallowed without any
    ''' message.
    ''' </summary>
    Public Function deleteLockOrder(initOrderID As String) As Boolean
        Dim flagSuccess As Boolean
        Dim conn As DbConnection = DBfactory.CreateConnection
        conn.ConnectionString = trnConString
        Dim cmd As DbCommand = conn.CreateCommand
        cmd.Connection = conn
        cmd.CommandType = CommandType.Text
        ' Matches on the order ID alone, so the lock is removed whichever terminal recorded it.
        cmd.CommandText = "DELETE FROM [transactionPos].[dbo].[orderLock] WHERE  orderID = ?"

        cmdParameterAdd("@orderID", DbType.String, initOrderID, cmd)

        Dim state As ConnectionState = conn.State
        Try
            If conn.State = ConnectionState.Closed Then
                conn.Open()
            End If

            qualifyParameterDBCommand(cmd)
            If cmd.ExecuteNonQuery = 1 Then
                flagSuccess = True
            Else
                flagSuccess = False
            End If
        Catch ex As Exception
            flagSuccess = False
        Finally
            If state = ConnectionState.Closed Then
                conn.Close()
            End If
        End Try

        Return flagSuccess
    End Function
    ''' <summary>
    ''' At startup, clears every lock recorded by this computer and terminal. The result is True
    ''' only when exactly one row is removed, so False also covers the ordinary cases of no leftover
    ''' locks or several. Errors are swallowed silently.
    ''' </summary>
    Public Function deleteLockOrderForStartUp() As Boolean
        Dim flagSuccess As Boolean
        Dim conn As DbConnection = DBfactory.CreateConnection
        conn.ConnectionString = trnConString
        Dim cmd As DbCommand = conn.CreateCommand
        cmd.Connection = conn
        cmd.CommandType = CommandType.Text
        cmd.CommandText = "DELETE FROM [transactionPos].[dbo].[orderLock] WHERE  computerName = ? and terminalNo = ?"

        ' Must be added as computerName then terminalNo, matching the order of the placeholders in
        ' the WHERE clause.
        cmdParameterAdd("@computerName", DbType.String, computerName, cmd)
        cmdParameterAdd("terminalNo", DbType.String, rstTerminalInfo.vTerminalNo, cmd)

        Dim state As ConnectionState = conn.State
        Try
            If conn.State = ConnectionState.Closed Then
                conn.Open()
            End If

            qualifyParameterDBCommand(cmd)
            If cmd.ExecuteNonQuery = 1 Then
                flagSuccess = True
            Else
                flagSuccess = False
            End If
        Catch ex As Exception
            flagSuccess = False
        Finally
            If state = ConnectionState.Closed Then
                conn.Close()
            End If
        End Try

        Return flagSuccess
    End Function
    ''' <summary>
    ''' Purges print-order data older than seven days before the time returned by getSqlDateAndTime,
    ''' leaving the delete to clearPrintOrderDB and returning its success. For example, a returned
    ''' time of noon on the 10th gives a cutoff of noon on the 3rd.
    ''' </summary>
    Public Function deletePrintOrderDbForStartUp() As Boolean
        Dim flagSuccess As Boolean

        Dim sqlDate As String = getSqlDateAndTime()

        Dim olddate As Date = DateAdd(DateInterval.Day, -7, CDate(sqlDate))
        If clearPrintOrderDB(olddate) Then
            flagSuccess = True
        End If
        Return flagSuccess
    End Function
    ''' <summary>
    ''' Deletes callerIDLog entries more than seven days older than the time from getSqlDateAndTime.
    ''' If that string is not a date, the method returns False before any connection is opened.
    ''' Success means exactly one row deleted, so clearing zero or many old entries also reports
    ''' False, and exceptions are swallowed.
    ''' </summary>
    Public Function deleteCallerIDLogForStartUp() As Boolean
        Dim flagSuccess As Boolean
        Dim conn As DbConnection = DBfactory.CreateConnection
        conn.ConnectionString = trnConString
        Dim cmd As DbCommand = conn.CreateCommand
        cmd.Connection = conn
        cmd.CommandType = CommandType.Text
        ' Strict less-than: an entry stamped exactly at the cutoff is kept.
        cmd.CommandText = "DELETE FROM [transactionPos].[dbo].[callerIDLog] WHERE phoneTime < ?"

        Dim sqlDateAndTime As String = getSqlDateAndTime()

        If isDate(sqlDateAndTime) Then
            ' Example: a time of 08:00 on the 20th gives a cutoff of 08:00 on the 13th, so entries
            ' from before that instant are removed.
            Dim _oldDate As Date = DateAdd(DateInterval.Day, -7, CDate(sqlDateAndTime))
            cmdParameterAdd("@phoneTime", DbType.DateTime, _oldDate, cmd)
        Else
            Return False
        End If

        Dim state As ConnectionState = conn.State
        Try
            If conn.State = ConnectionState.Closed Then
                conn.Open()
            End If

            qualifyParameterDBCommand(cmd)
            If cmd.ExecuteNonQuery = 1 Then
                flagSuccess = True
            Else
                flagSuccess = False
            End If
        Catch ex As Exception
            flagSuccess = False
        Finally
            If state = ConnectionState.Closed Then
                conn.Close()
            End If
        End Try
        Return flagSuccess
    End Function
    ''' <summary>
    ''' The same seven-day purge as the caller-ID log, applied to tableStatus rows by createDate. It
    ''' has the same early False on an unparsable time and the same exactly-one-row rule for
    ''' success.
    ''' </summary>
    Public Function deleteTableStatusForStartUp() As Boolean
        Dim flagSuccess As Boolean
        Dim conn As DbConnection = DBfactory.CreateConnection
        conn.ConnectionString = trnConString
        Dim cmd As DbCommand = conn.CreateCommand
        cmd.Connection = conn
        cmd.CommandType = CommandType.Text
        ' Strict less-than, so rows created exactly at the cutoff survive.
        cmd.CommandText = "DELETE FROM [transactionPos].[dbo].[tableStatus] WHERE createDate < ?"
        Dim sqlDateAndTime As String = getSqlDateAndTime()

        ' Checked before the connection is created or opened, so an unparsable time does no
        ' database work.
        If isDate(sqlDateAndTime) Then
            Dim _oldDate As Date = DateAdd(DateInterval.Day, -7, CDate(sqlDateAndTime))
            cmdParameterAdd("@createDate", DbType.DateTime, _oldDate, cmd)
        Else
            Return False
        End If

        Dim state As ConnectionState = conn.State
        Try
            If conn.State = ConnectionState.Closed Then
                conn.Open()
            End If

            qualifyParameterDBCommand(cmd)
            If cmd.ExecuteNonQuery = 1 Then
                flagSuccess = True
            Else
                flagSuccess = False
            End If
        Catch ex As Exception
            flagSuccess = False
        Finally
            If state = ConnectionState.Closed Then
                conn.Close()
            End If
        End Try
        Return flagSuccess
    End Function

End Class

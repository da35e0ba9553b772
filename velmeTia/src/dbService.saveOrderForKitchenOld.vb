Imports System.Drawing
Imports System.Data.Common
Imports System.Net.Mail

Imports System.Xml.Serialization
Imports System.Runtime.InteropServices
Imports Newtonsoft.Json


Partial Public Class dbService

    ''' <summary>
    ''' Writes one order, its dishes and their sub-dishes into the kitchen-display tables for the
    ''' given printer. Rows that already exist for that printer are updated and the rest are
    ''' inserted, then the customer details are saved. Returns True only when no statement threw and
    ''' the customer save succeeded. For example, an order with two dishes, the first holding three
    ''' sub-dishes, runs six existence checks and six write statements: one for the order, two for
    ''' the dishes and three for the sub-dishes.
    ''' </summary>
    Public Function saveOrderForKitchenDBOld(ByVal initOrder As order, ByVal initListOrderDish As List(Of orderDish), ByVal initPrinterName As String) As Boolean
        ' False means no failure has happened yet. See the inverted return at the end.
        Dim result As Boolean

        ' The connection comes from the class-level DBfactory, so the provider behind every
        ' statement in this method, and the dialect of the SQL text below, is whatever that
        ' factory was set up with. The ? markers used throughout are the positional placeholder
        ' style of providers such as OLE DB and ODBC.
        Dim dbCon As DbConnection = DBfactory.CreateConnection()
        ' Every table written here, the order, dish and sub-dish tables alike, is reached through
        ' this one class-level connection string. The existence checks called below are given only
        ' an ID and a printer name, not this connection or command, so they do their own lookups
        ' apart from this object.
        dbCon.ConnectionString = logConString
        ' One command object is created here and reused for every statement in the method. Each
        ' statement overwrites CommandText and rebuilds the Parameters collection, so the command
        ' carries no state from one write to the next beyond what is left in those two properties.
        Dim dbCmd As DbCommand = dbCon.CreateCommand
        ' This one printer name is used in every existence check, every WHERE clause and every
        ' inserted row, so all rows written by a single call belong to that printer.
        Dim printerName As String = initPrinterName
        ' Binding the command to dbCon means every ExecuteNonQuery below runs over this method's
        ' own connection, the one opened just after and closed in the Finally block.
        dbCmd.Connection = dbCon
        ' CommandType.Text makes the provider run CommandText as literal SQL rather than as a
        ' stored procedure name. Each statement below is therefore a plain UPDATE or INSERT string
        ' whose values arrive only through the positional parameters.
        dbCmd.CommandType = CommandType.Text

        ' The state is read before opening so that the Finally block closes the connection only if
        ' this method was the one that opened it.
        Dim state As ConnectionState = dbCon.State

        'if connection was closed, open it
        If dbCon.State = ConnectionState.Closed Then
            ' The connection is opened before the Try block, so a failure to connect throws to the
            ' caller rather than being reported through the return value.
            dbCon.Open()
        End If

        ' The Try covers the order row, the dish loop and the nested sub-dish loop. The customer
        ' save at the end sits outside it, so its own exceptions are not handled by this Catch.
        Try

            ' A row counts as existing only for this order ID together with this printer name, so
            ' the same order sent to two printers ends up as two separate rows. The check and the
            ' write that follows are separate statements.
            If isExistInOrderKitchenDisplay(initOrder.vOrderID, printerName) Then
                ' Every statement reuses this one command object, so its parameter list must be
                ' cleared before the next statement's parameters are added. Otherwise leftover
                ' values would fill the next statement's first ? markers.
                dbCmd.Parameters.Clear()

                ' The unnamed ? markers are filled in the order the parameters are added, not by
                ' the names passed to cmdParameterAdd. The parameters below must therefore follow
                ' this statement's column order exactly: 91 SET values, then orderID and
                ' printerName for the WHERE clause, 93 in all. Adding, removing or moving a column
                ' here without the same change below shifts every later value into the wrong
                ' column.
                dbCmd.CommandText = "UPDATE [order] " & _
                                             "SET [orderID] = ? " & _
                                             ",[storeID] =? " & _
                                             ",[terminalNo] = ? " & _
                                             ",[customerID] = ? " & _
                                             ",[customerFName] = ? " & _
                                             ",[customerLName] =? " & _
                                             ",[invoiceNo] = ? " & _
                                             ",[guestNo] = ? " & _
                                             ",[tables] = ? " & _
                                             ",[checkInTime] = ? " & _
                                             ",[checkOutTime] = ? " & _
                                             ",[initialOrderBy] = ? " & _
                                             ",[initialOrderTime] = ? " & _
                                             ",[modifyOrderBy] = ? " & _
                                             ",[modifyOrderTime] = ? " & _
                                             ",[deleteOrderBy] = ? " & _
                                             ",[deleteOrderTime] = ? " & _
                                             ",[invoiceOrderBy] = ? " & _
                                             ",[invoiceOrderTime] = ? " & _
                                             ",[orderStatus] = ? " & _
                                             ",[orderType] = ? " & _
                                             ",[tax] = ? " & _
                                             ",[taxRate] = ? " & _
                                             ",[discount] = ? " & _
                                             ",[discountRate] = ? " & _
                                             ",[tip] = ? " & _
                                             ",[tipRate] = ? " & _
                                             ",[subTotal] = ? " & _
                                             ",[total] = ? " & _
                                             ",[changeAmount] = ? " & _
                                             ",[paidAmount] = ? " & _
                                             ",[paymentType] = ? " & _
                                             ",[paymentTypeID] = ? " & _
                                             ",[remark] = ? " & _
                                             ",[deliveryFee] = ? " & _
                                             ",[splitAmount] = ? " & _
                                             ",[splitStatus] = ? " & _
                                             ",[gratuity] = ? " & _
                                             ",[splitOrderID] = ? " & _
                                             ",[isAutoSent]= ? " & _
                                             ",[isDiscountbyPercent] = ?  " & _
                                             ",[isTipByPercent] = ?  " & _
                                             ",[autoSendTime] = ? " & _
                                             ",[lastUpdateTime] = ? " & _
                                             ",[lastAddDishTime] = ? " & _
                                             ",[printNumReceipt] = ? " & _
                                             ",[printNumTakeout] = ? " & _
                                             ",[printNumkitchen] = ? " & _
                                             ",[ticketNo] = ? " & _
                                             ",[assignDeliveryEmpID] =?  " & _
                                             ",[miniDeliveryMoney] = ? " & _
                                             ",[deliveryChargeFee] = ?" & _
                                             ",[isAutoTip] = ?" & _
                                             ",[numberOfGuestForAutoTip] = ? " & _
                                             ",[autoTipRate] = ?" & _
                                             ",[isNoTax] = ? " & _
                                             ",[coupon] = ?" & _
                                             ",[couponRate] = ? " & _
                                             ",[couponID] = ? " & _
                                             ",[rewardID] = ? " & _
                                             ",[isAutoSendByDish] = ?" & _
                                             ",[xmlCategory] = ? " & _
                                             ",[isCouponByPercent] = ?" & _
                                             ",[discountID] = ? " & _
                                             ",[vipID] = ? " & _
                                             ",[vipDiscount] = ? " & _
                                             ",[vipDiscountRate] = ? " & _
                                             ",[isVipByPercentage] = ? " & _
                                             ",[authCode] = ? " & _
                                             ",[asOfDay] = ? " & _
                                             ",[asOfTime] = ? " & _
                                             ",[tableGroup] = ? " & _
                                             ",[taxID] = ? " & _
                                             ",[taxRateIfRequestTaxForBar] = ? " & _
                                             ",[RoundOffMoney] = ? " & _
                                             ",[isRequestTaxIfOrderFoodInBar] = ?" & _
                                             ",[originalOrderID] = ? " & _
                                             ",[isRoundOffAmount]=?" & _
                                             ",[isAutoMiscCharge]=?" & _
                                             ",[numberOfGuestForAutoMiscCharge]=?" & _
                                             ",[autoMiscChargeRate]=?" & _
                                             ",[doNotIncludeTaxforMisCharge]=?" & _
                                             ",[miscCharge]=?" & _
                                             ",[miscChargeRate]=?" & _
                                             ",[isMiscChargeByPercent]=?" & _
                                             ",[typeOrder]=?" & _
                                             ",[isPayByWebOrder] = ?" & _
                                             ",[xmlNote] = ?" & _
                                             ",[webOrderXmlNote] = ? " & _
                                             ",[webOrderInvoiceNo] = ?" & _
                                             ",[ID]=? " & _
                                             "WHERE [orderID] = ? and [printerName] = ?"

                ' Inside this block each leading-dot member is read from the order passed in by
                ' the caller. Apart from the freshly built ID and the method's printer name, every
                ' value the update writes comes from that object as it stands at the time of the
                ' call.
                With initOrder
                    ' orderID is both set here and matched in the WHERE clause with the same
                    ' value, so the row's key never changes through this update.
                    cmdParameterAdd("@orderID", DbType.String, .vOrderID, dbCmd)
                    ' Store ID and terminal number are bound as strings, so whatever text the
                    ' order holds is written unchanged, with no numeric conversion on the way.
                    cmdParameterAdd("@storeID", DbType.String, .vStoreID, dbCmd)
                    cmdParameterAdd("@terminalNo", DbType.String, .vTerminalNo, dbCmd)
                    cmdParameterAdd("@customerID", DbType.String, .vCustomerID, dbCmd)
                    cmdParameterAdd("@customerFName", DbType.String, .vCustomerFName, dbCmd)
                    cmdParameterAdd("@customerLName", DbType.String, .vCustomerLName, dbCmd)
                    ' Invoice number is bound with DbType.Double, so it goes to the provider as a
                    ' floating-point number whatever the member's declared type is. A value that
                    ' cannot be converted to a double fails when the statement runs, and that
                    ' failure ends up in the Catch block.
                    cmdParameterAdd("@invoiceNo", DbType.Double, .vInvoiceNo, dbCmd)
                    ' Guest count is bound as Int32. Together with the other Int32 members below,
                    ' it must fit that range when the provider converts it.
                    cmdParameterAdd("@guestNo", DbType.Int32, .vGuestNo, dbCmd)
                    cmdParameterAdd("@tables", DbType.String, .vTables, dbCmd)
                    ' The time members are bound as DateTime. The check-in, check-out, initial,
                    ' modify, delete and invoice times that follow all travel in this same form,
                    ' paired with the matching name column before each time.
                    cmdParameterAdd("@checkInTime", DbType.DateTime, .vCheckInTime, dbCmd)
                    cmdParameterAdd("@checkOutTime", DbType.DateTime, .vCheckOutTime, dbCmd)
                    cmdParameterAdd("@initialOrderBy", DbType.String, .vInitialOrderBy, dbCmd)
                    cmdParameterAdd("@initialOrderTime", DbType.DateTime, .vInitialOrderTime, dbCmd)
                    cmdParameterAdd("@modifyOrderBy", DbType.String, .vModifyOrderBy, dbCmd)
                    cmdParameterAdd("@modifyOrderTime", DbType.DateTime, .vModifyOrderTime, dbCmd)
                    cmdParameterAdd("@deleteOrderBy", DbType.String, .vDeleteOrderBy, dbCmd)
                    cmdParameterAdd("@deleteOrderTime", DbType.DateTime, .vDeleteOrderTime, dbCmd)
                    cmdParameterAdd("@invoiceOrderBy", DbType.String, .vInvoiceOrderBy, dbCmd)
                    cmdParameterAdd("@invoiceOrderTime", DbType.DateTime, .vInvoiceOrderTime, dbCmd)
                    ' Order status and order type are sent as strings. Later in the list typeOrder
                    ' is sent as Int32 into its own column, so the two similarly named values are
                    ' written side by side and are not the same column.
                    cmdParameterAdd("@orderStatus", DbType.String, .vOrderStatus, dbCmd)
                    cmdParameterAdd("@orderType", DbType.String, .vOrderType, dbCmd)
                    ' From tax onward the money amounts and rates are bound as DbType.Double, so
                    ' each is carried as a floating-point value. This covers tax, discount, tip,
                    ' totals, paid and change amounts, and the same typing is repeated in the
                    ' insert branch.
                    cmdParameterAdd("@tax", DbType.Double, .vTax, dbCmd)
                    cmdParameterAdd("@taxRate", DbType.Double, .vTaxRate, dbCmd)
                    cmdParameterAdd("@discount", DbType.Double, .vDiscount, dbCmd)
                    cmdParameterAdd("@discountRate", DbType.Double, .vDiscountRate, dbCmd)
                    cmdParameterAdd("@tip", DbType.Double, .vTip, dbCmd)
                    cmdParameterAdd("@tipRate", DbType.Double, .vTipRate, dbCmd)
                    cmdParameterAdd("@subTotal", DbType.Double, .vSubTotal, dbCmd)
                    cmdParameterAdd("@total", DbType.Double, .vTotal, dbCmd)
                    cmdParameterAdd("@changeAmount", DbType.Double, .vChangeAmount, dbCmd)
                    cmdParameterAdd("@paidAmount", DbType.Double, .vPaidAmount, dbCmd)
                    ' Payment type and payment type ID are both bound as strings. The ID is
                    ' therefore stored as text like the other ID columns in this statement.
                    cmdParameterAdd("@paymentType", DbType.String, .vPaymentType, dbCmd)
                    cmdParameterAdd("@paymentTypeID", DbType.String, .vPaymentTypeID, dbCmd)
                    cmdParameterAdd("@remark", DbType.String, .vRemark, dbCmd)
                    cmdParameterAdd("@deliveryFee", DbType.Double, .vDeliveryFee, dbCmd)
                    cmdParameterAdd("@splitAmount", DbType.Double, .vSplitAmount, dbCmd)
                    ' Split status is an Int32, while the split order ID two lines below is a
                    ' string. Both are written as they come from the order without any check that
                    ' they fit together.
                    cmdParameterAdd("@splitStatus", DbType.Int32, .vSplitStatus, dbCmd)
                    cmdParameterAdd("@gratuity", DbType.Double, .vGratuity, dbCmd)
                    cmdParameterAdd("@splitOrderID", DbType.String, .vSplitOrderID, dbCmd)
                    ' The isX flags from here on are bound as DbType.Boolean. Each therefore maps
                    ' to the provider's boolean or bit representation rather than to text.
                    cmdParameterAdd("@isAutoSent", DbType.Boolean, .vIsAutoSent, dbCmd)
                    cmdParameterAdd("@isDiscountbyPercent", DbType.Boolean, .vIsDiscountByPercent, dbCmd)
                    cmdParameterAdd("@isTipByPercent", DbType.Boolean, .vIsTipByPercent, dbCmd)
                    ' Auto-send time, last update time and last-add-dish time are written exactly
                    ' as the order holds them. This method sets none of them itself, so the row
                    ' keeps whatever timestamps the caller last put on the order.
                    cmdParameterAdd("@autoSendTime", DbType.DateTime, .vAutoSendTime, dbCmd)
                    cmdParameterAdd("@lastUpdateTime", DbType.DateTime, .vLastUpdateTime, dbCmd)
                    cmdParameterAdd("@lastAddDishTime", DbType.DateTime, .vLastAddDishTime, dbCmd)
                    ' The three print counters are Int32 and are copied from the order as they
                    ' are. Nothing here increments them, so a count only changes in the table when
                    ' the caller changed it on the order first.
                    cmdParameterAdd("@printNumReceipt", DbType.Int32, .vPrintNumReceipt, dbCmd)
                    cmdParameterAdd("@printNumTakeout", DbType.Int32, .vPrintNumTakeout, dbCmd)
                    cmdParameterAdd("@printNumkitchen", DbType.Int32, .vPrintNumKitchen, dbCmd)
                    ' Ticket number, like invoice number, is bound as a Double rather than as an
                    ' integer type.
                    cmdParameterAdd("@ticketNo", DbType.Double, .vTicketNo, dbCmd)
                    cmdParameterAdd("@assignDeliveryEmpID", DbType.String, .vAssignDeliveryEmpId, dbCmd)
                    cmdParameterAdd("@miniDeliveryMoney", DbType.Double, .vMiniDeliveryMoney, dbCmd)
                    cmdParameterAdd("@deliveryChargeFee", DbType.Double, .vDeliveryChargeFee, dbCmd)
                    cmdParameterAdd("@isAutoTip", DbType.Boolean, .vIsAutoTip, dbCmd)
                    cmdParameterAdd("@numberOfGuestForAutoTip", DbType.Int32, .vNumberOfGuestForAutoTip, dbCmd)
                    cmdParameterAdd("@autoTipRate", DbType.Double, .vAutoTipRate, dbCmd)
                    cmdParameterAdd("@isNoTax", DbType.Boolean, .vIsNoTax, dbCmd)
                    cmdParameterAdd("@coupon", DbType.Double, .vCoupon, dbCmd)
                    cmdParameterAdd("@couponRate", DbType.Double, .vCouponRate, dbCmd)
                    cmdParameterAdd("@couponID", DbType.String, .vCouponID, dbCmd)
                    cmdParameterAdd("@rewardID", DbType.String, .vRewardID, dbCmd)
                    cmdParameterAdd("@isAutoSendByDish", DbType.Boolean, .vIsAutoSendByDish, dbCmd)
                    ' xmlCategory is bound as a plain string. Whatever XML text the order holds is
                    ' stored as is, with no parsing or validation here.
                    cmdParameterAdd("@xmlCategory", DbType.String, .vXmlCategory, dbCmd)
                    cmdParameterAdd("@isCouponByPercent", DbType.Boolean, .vIsCouponByPercent, dbCmd)
                    cmdParameterAdd("@discountID", DbType.String, .vDiscountID, dbCmd)
                    cmdParameterAdd("@vipID", DbType.String, .vVipID, dbCmd)
                    cmdParameterAdd("@vipDiscount", DbType.Double, .vVipDiscount, dbCmd)
                    cmdParameterAdd("@vipDiscountRate", DbType.Double, .vVipDiscountRate, dbCmd)
                    cmdParameterAdd("@isVipByPercentage", DbType.Boolean, .vIsVipByPercentage, dbCmd)
                    ' Auth code and the two asOf values are bound as strings. asOfDay and asOfTime
                    ' are therefore stored as text and not as DateTime, unlike the other time
                    ' columns.
                    cmdParameterAdd("@authCode", DbType.String, .vAuthCode, dbCmd)
                    cmdParameterAdd("@asOfDay", DbType.String, .vAsOfDay, dbCmd)
                    cmdParameterAdd("@asOfTime", DbType.String, .vAsOfTime, dbCmd)
                    cmdParameterAdd("@tableGroup", DbType.String, .vTableGroup, dbCmd)
                    cmdParameterAdd("@taxID", DbType.String, .vTaxID, dbCmd)
                    cmdParameterAdd("@taxRateIfRequestTaxForBar", DbType.Double, .vTaxRateIfRequestTaxForBar, dbCmd)
                    ' The parameter name uses a lower-case first letter while the column is
                    ' [RoundOffMoney]. Only the position of the value matters for the binding, not
                    ' how its name is spelled.
                    cmdParameterAdd("@roundOffMoney", DbType.Double, .vRoundOffMoney, dbCmd)
                    cmdParameterAdd("@isRequestTaxIfOrderFoodInBar", DbType.Boolean, .vIsRequestTaxIfOrderFoodInBar, dbCmd)
                    cmdParameterAdd("@originalOrderID", DbType.String, .vOriginalOrderID, dbCmd)
                    cmdParameterAdd("@isRoundOffAmount", DbType.Boolean, .vIsRoundOffAmount, dbCmd)
                    cmdParameterAdd("@isAutoMiscCharge", DbType.Boolean, .vIsAutoMiscCharge, dbCmd)
                    cmdParameterAdd("@numberOfGuestForAutoMiscCharge", DbType.Int32, .vNumberOfGuestForAutoMiscCharge, dbCmd)
                    cmdParameterAdd("@autoMiscChargeRate", DbType.Double, .vAutoMiscChargeRate, dbCmd)
                    cmdParameterAdd("@doNotIncludeTaxforMisCharge", DbType.Boolean, .vDoNotIncludeTaxforMisCharge, dbCmd)
                    cmdParameterAdd("@miscCharge", DbType.Double, .vMiscCharge, dbCmd)
                    cmdParameterAdd("@miscChargeRate", DbType.Double, .vMiscChargeRate, dbCmd)
                    cmdParameterAdd("@isMiscChargeByPercent", DbType.Boolean, .vIsMiscChargeByPercent, dbCmd)
                    ' typeOrder is the only order value bound as Int32 near the end of the list.
                    ' Its place between isMiscChargeByPercent and isPayByWebOrder has to match the
                    ' SET list exactly.
                    cmdParameterAdd("@typeOrder", DbType.Int32, .vTypeOrder, dbCmd)
                    cmdParameterAdd("@isPayByWebOrder", DbType.Boolean, .vIsPayByWebOrder, dbCmd)
                    ' The two XML note members are stored as strings. The web-order invoice number
                    ' that follows is a Double, the same as the ordinary invoice number.
                    cmdParameterAdd("@xmlNote", DbType.String, .vXmlNote, dbCmd)
                    cmdParameterAdd("@webOrderXmlNote", DbType.String, .vWebOrderXmlNote, dbCmd)
                    cmdParameterAdd("@webOrderInvoiceNo", DbType.Double, .vWebOrderInvoiceNo, dbCmd)
                    ' The row's ID gets a freshly built value on every update, so it does not stay
                    ' the same from one save to the next. Rows are always located by orderID and
                    ' printerName, never by ID.
                    cmdParameterAdd("@ID", DbType.String, posCommonApi.buildNewID("k", ""), dbCmd)
                    ' The last two values fill the WHERE clause and must stay last, after the 91
                    ' SET values.
                    cmdParameterAdd("@orderID1", DbType.String, .vOrderID, dbCmd)
                    ' The printer name comes from the method argument and not from the order. This
                    ' update never changes the row's printerName column and only uses the name to
                    ' pick the row.
                    cmdParameterAdd("@printerName", DbType.String, printerName, dbCmd)
                End With

                ' This runs on the complete parameter list just before execution. A parameter
                ' added after this call would not go through that step.
                Call qualifyParameterDBCommand(dbCmd)
                ' The command already holds its final text and all 93 parameters at this point, so
                ' running it here sends the whole order row in one statement.
                With dbCmd
                    ' The affected-row count is ignored. An update that matches no row, for
                    ' example because the row disappeared after the existence check, writes
                    ' nothing and is not treated as a failure.
                    .ExecuteNonQuery()
                End With

            Else

                ' The insert branch clears the parameters as well. Whichever branch runs, its
                ' statement therefore starts from an empty list, even though the command object is
                ' shared.
                dbCmd.Parameters.Clear()

                ' This lists 92 columns: the same 91 as the update plus printerName, which the
                ' update only uses to find the row. The 92 parameters below must follow this
                ' column order one for one, because the ? markers are filled by position.
                dbCmd.CommandText = "INSERT INTO [order](" & _
                                                             "[orderID]" & _
                                                            ",[storeID]" & _
                                                            ",[terminalNo]" & _
                                                            ",[customerID]" & _
                                                            ",[customerFName]" & _
                                                            ",[customerLName]" & _
                                                            ",[invoiceNo]" & _
                                                            ",[guestNo]" & _
                                                            ",[tables]" & _
                                                            ",[checkInTime]" & _
                                                            ",[checkOutTime]" & _
                                                            ",[initialOrderBy]" & _
                                                            ",[initialOrderTime]" & _
                                                            ",[modifyOrderBy]" & _
                                                            ",[modifyOrderTime]" & _
                                                            ",[deleteOrderBy]" & _
                                                            ",[deleteOrderTime]" & _
                                                            ",[invoiceOrderBy]" & _
                                                            ",[invoiceOrderTime]" & _
                                                            ",[orderStatus]" & _
                                                            ",[orderType]" & _
                                                             ",[tax]" & _
                                                             ",[taxRate]" & _
                                                             ",[discount]" & _
                                                             ",[discountRate]" & _
                                                             ",[tip]" & _
                                                             ",[tipRate]" & _
                                                             ",[subTotal]" & _
                                                             ",[total]" & _
                                                              ",[changeAmount]" & _
                                                              ",[paidAmount]" & _
                                                              ",[paymentType]" & _
                                                              ",[paymentTypeID]" & _
                                                              ",[remark]" & _
                                                              ",[deliveryFee]" & _
                                                             ",[splitAmount]" & _
                                                             ",[splitStatus]" & _
                                                             ",[gratuity]" & _
                                                             ",[splitOrderID]" & _
                                                             ",[isAutoSent]" & _
                                                              ",[isDiscountbyPercent]" & _
                                                              ",[isTipByPercent]" & _
                                                             ",[autoSendTime]" & _
                                                             ",[lastUpdateTime]" & _
                                                             ",[lastAddDishTime]" & _
                                                             ",[printNumReceipt]" & _
                                                             ",[printNumTakeout]" & _
                                                             ",[printNumkitchen]" & _
                                                              ",[ticketNo]" & _
                                                             ",[assignDeliveryEmpID]" & _
                                                             ",[miniDeliveryMoney]" & _
                                                             ",[deliveryChargeFee]" & _
                                                             ",[isAutoTip]" & _
                                                             ",[numberOfGuestForAutoTip]" & _
                                                             ",[autoTipRate]" & _
                                                             ",[isNoTax]" & _
                                                             ",[coupon]" & _
                                                             ",[couponRate]" & _
                                                             ",[couponID]" & _
                                                             ",[rewardID]" & _
                                                             ",[isAutoSendByDish]" & _
                                                             ",[xmlCategory]" & _
                                                             ",[isCouponByPercent]" & _
                                                             ",[discountID]" & _
                                                             ",[vipID]" & _
                                                             ",[vipDiscount]" & _
                                                             ",[vipDiscountRate]" & _
                                                             ",[isVipByPercentage]" & _
                                                             ",[authCode]" & _
                                                             ",[asOfDay]" & _
                                                             ",[asOfTime]" & _
                                                             ",[tableGroup]" & _
                                                             ",[taxID]" & _
                             ",[taxRateIfRequestTaxForBar]" & _
                             ",[RoundOffMoney]" & _
                             ",[isRequestTaxIfOrderFoodInBar]" & _
                             ",[originalOrderID]" & _
                             ",[isRoundOffAmount]" & _
                             ",[isAutoMiscCharge]" & _
                             ",[numberOfGuestForAutoMiscCharge]" & _
                             ",[autoMiscChargeRate]" & _
                             ",[doNotIncludeTaxforMisCharge]" & _
                             ",[miscCharge]" & _
                             ",[miscChargeRate]" & _
                             ",[isMiscChargeByPercent]" & _
                             ",[typeOrder]" & _
                             ",[isPayByWebOrder]" & _
                             ",[xmlNote]" & _
                             ",[webOrderXmlNote]" & _
                             ",[webOrderInvoiceNo]" & _
                             ",[ID]" & _
                             ",[printerName]" & _
                                             ")" & _
                            "VALUES(" & _
                                          "?" & _
                                          ",?" & _
                                          ",?" & _
                                          ",?" & _
                                          ",?" & _
                                          ",?" & _
                                          ",?" & _
                                          ",?" & _
                                          ",?" & _
                                          ",?" & _
                                          ",?" & _
                                          ",?" & _
                                          ",?" & _
                                          ",?" & _
                                          ",?" & _
                                          ",?" & _
                                          ",?" & _
                                          ",?" & _
                                          ",?" & _
                                          ",?" & _
                                          ",?" & _
                                          ",?" & _
                                          ",?" & _
                                          ",?" & _
                                          ",?" & _
                                          ",?" & _
                                          ",?" & _
                                          ",?" & _
                                          ",?" & _
                                          ",?" & _
                                          ",?" & _
                                          ",?" & _
                                          ",?" & _
                                          ",?" & _
                                          ",?" & _
                                          ",?" & _
                                          ",?" & _
                                          ",?" & _
                                          ",?" & _
                                          ",?" & _
                                          ",?" & _
                                          ",?" & _
                                          ",?" & _
                                          ",?" & _
                                          ",?" & _
                                          ",?" & _
                                          ",?" & _
                                          ",?" & _
                                          ",?" & _
                                          ",?" & _
                                          ",?" & _
                                          ",?" & _
                                          ",?" & _
                                          ",?" & _
                                          ",?" & _
                                          ",?" & _
                                          ",?" & _
                                          ",?" & _
                                          ",?" & _
                                          ",?" & _
                                          ",?" & _
                                          ",?" & _
                                          ",?" & _
                                          ",?" & _
                                          ",?" & _
                                          ",?" & _
                                          ",?" & _
                                          ",?" & _
                                          ",?" & _
                                          ",?" & _
                                          ",?" & _
                                          ",?" & _
                                          ",?" & _
                                          ",?" & _
                                          ",?" & _
                                          ",?" & _
                                          ",?" & _
                                          ",?" & _
                                          ",?" & _
                                          ",?" & _
                                          ",?" & _
                                          ",?" & _
                                          ",?" & _
                                          ",?" & _
                                          ",?" & _
                                          ",?" & _
                                          ",?" & _
                                          ",?" & _
                                          ",?" & _
                                          ",?" & _
                                          ",?" & _
                                          ",?" & _
                                      ")"

                ' The insert binds the same 91 order values in the same order as the update
                ' branch, then the new ID, then the printer name. A column added to one branch has
                ' to be added at the same position in the other branch, or the two paths will
                ' write different shapes of row.
                With initOrder
                    ' The numeric suffixes keep each parameter name distinct, but binding still
                    ' goes strictly by position.
                    cmdParameterAdd("@orderID2", DbType.String, .vOrderID, dbCmd)
                    ' From here the values match the update list one for one. Only the numbered
                    ' parameter names differ, because binding is by position, not by name.
                    cmdParameterAdd("@storeID3", DbType.String, .vStoreID, dbCmd)
                    cmdParameterAdd("@terminalNo4", DbType.String, .vTerminalNo, dbCmd)
                    cmdParameterAdd("@customerID5", DbType.String, .vCustomerID, dbCmd)
                    cmdParameterAdd("@customerFName6", DbType.String, .vCustomerFName, dbCmd)
                    cmdParameterAdd("@customerLName7", DbType.String, .vCustomerLName, dbCmd)
                    ' As in the update, the invoice number is bound as a Double.
                    cmdParameterAdd("@invoiceNo8", DbType.Double, .vInvoiceNo, dbCmd)
                    cmdParameterAdd("@guestNo9", DbType.Int32, .vGuestNo, dbCmd)
                    cmdParameterAdd("@tables10", DbType.String, .vTables, dbCmd)
                    cmdParameterAdd("@checkInTime11", DbType.DateTime, .vCheckInTime, dbCmd)
                    cmdParameterAdd("@checkOutTime12", DbType.DateTime, .vCheckOutTime, dbCmd)
                    cmdParameterAdd("@initialOrderBy13", DbType.String, .vInitialOrderBy, dbCmd)
                    cmdParameterAdd("@initialOrderTime14", DbType.DateTime, .vInitialOrderTime, dbCmd)
                    cmdParameterAdd("@modifyOrderBy15", DbType.String, .vModifyOrderBy, dbCmd)
                    cmdParameterAdd("@modifyOrderTime16", DbType.DateTime, .vModifyOrderTime, dbCmd)
                    cmdParameterAdd("@deleteOrderBy17", DbType.String, .vDeleteOrderBy, dbCmd)
                    cmdParameterAdd("@deleteOrderTime18", DbType.DateTime, .vDeleteOrderTime, dbCmd)
                    cmdParameterAdd("@invoiceOrderBy19", DbType.String, .vInvoiceOrderBy, dbCmd)
                    cmdParameterAdd("@invoiceOrderTime20", DbType.DateTime, .vInvoiceOrderTime, dbCmd)
                    cmdParameterAdd("@orderStatus21", DbType.String, .vOrderStatus, dbCmd)
                    cmdParameterAdd("@orderType22", DbType.String, .vOrderType, dbCmd)
                    cmdParameterAdd("@tax23", DbType.Double, .vTax, dbCmd)
                    cmdParameterAdd("@taxRate24", DbType.Double, .vTaxRate, dbCmd)
                    cmdParameterAdd("@discount25", DbType.Double, .vDiscount, dbCmd)
                    cmdParameterAdd("@discountRate26", DbType.Double, .vDiscountRate, dbCmd)
                    cmdParameterAdd("@tip27", DbType.Double, .vTip, dbCmd)
                    cmdParameterAdd("@tipRate28", DbType.Double, .vTipRate, dbCmd)
                    cmdParameterAdd("@subTotal29", DbType.Double, .vSubTotal, dbCmd)
                    cmdParameterAdd("@total30", DbType.Double, .vTotal, dbCmd)
                    cmdParameterAdd("@changeAmount31", DbType.Double, .vChangeAmount, dbCmd)
                    cmdParameterAdd("@paidAmount32", DbType.Double, .vPaidAmount, dbCmd)
                    cmdParameterAdd("@paymentType33", DbType.String, .vPaymentType, dbCmd)
                    cmdParameterAdd("@paymentTypeID34", DbType.String, .vPaymentTypeID, dbCmd)
                    cmdParameterAdd("@remark35", DbType.String, .vRemark, dbCmd)
                    cmdParameterAdd("@deliveryFee36", DbType.Double, .vDeliveryFee, dbCmd)
                    cmdParameterAdd("@splitAmount37", DbType.Double, .vSplitAmount, dbCmd)
                    cmdParameterAdd("@splitStatus38", DbType.Int32, .vSplitStatus, dbCmd)
                    cmdParameterAdd("@gratuity39", DbType.Double, .vGratuity, dbCmd)
                    cmdParameterAdd("@splitOrderID40", DbType.String, .vSplitOrderID, dbCmd)
                    cmdParameterAdd("@isAutoSent41", DbType.Boolean, .vIsAutoSent, dbCmd)
                    cmdParameterAdd("@isDiscountbyPercent42", DbType.Boolean, .vIsDiscountByPercent, dbCmd)
                    cmdParameterAdd("@isTipByPercent43", DbType.Boolean, .vIsTipByPercent, dbCmd)
                    cmdParameterAdd("@autoSendTime44", DbType.DateTime, .vAutoSendTime, dbCmd)
                    cmdParameterAdd("@lastUpdateTime45", DbType.DateTime, .vLastUpdateTime, dbCmd)
                    cmdParameterAdd("@lastAddDishTime46", DbType.DateTime, .vLastAddDishTime, dbCmd)
                    cmdParameterAdd("@printNumReceipt47", DbType.Int32, .vPrintNumReceipt, dbCmd)
                    cmdParameterAdd("@printNumTakeout48", DbType.Int32, .vPrintNumTakeout, dbCmd)
                    cmdParameterAdd("@printNumkitchen49", DbType.Int32, .vPrintNumKitchen, dbCmd)
                    cmdParameterAdd("@ticketNo50", DbType.Double, .vTicketNo, dbCmd)
                    cmdParameterAdd("@assignDeliveryEmpID51", DbType.String, .vAssignDeliveryEmpId, dbCmd)
                    cmdParameterAdd("@miniDeliveryMoney52", DbType.Double, .vMiniDeliveryMoney, dbCmd)
                    cmdParameterAdd("@deliveryChargeFee53", DbType.Double, .vDeliveryChargeFee, dbCmd)
                    cmdParameterAdd("@isAutoTip54", DbType.Boolean, .vIsAutoTip, dbCmd)
                    cmdParameterAdd("@numberOfGuestForAutoTip55", DbType.Int32, .vNumberOfGuestForAutoTip, dbCmd)
                    cmdParameterAdd("@autoTipRate56", DbType.Double, .vAutoTipRate, dbCmd)
                    cmdParameterAdd("@isNoTax57", DbType.Boolean, .vIsNoTax, dbCmd)
                    cmdParameterAdd("@coupon58", DbType.Double, .vCoupon, dbCmd)
                    cmdParameterAdd("@couponRate59", DbType.Double, .vCouponRate, dbCmd)
                    cmdParameterAdd("@couponID60", DbType.String, .vCouponID, dbCmd)
                    cmdParameterAdd("@rewardID61", DbType.String, .vRewardID, dbCmd)
                    cmdParameterAdd("@isAutoSendByDish62", DbType.Boolean, .vIsAutoSendByDish, dbCmd)
                    cmdParameterAdd("@xmlCategory63", DbType.String, .vXmlCategory, dbCmd)
                    cmdParameterAdd("@isCouponByPercent64", DbType.Boolean, .vIsCouponByPercent, dbCmd)
                    cmdParameterAdd("@discountID65", DbType.String, .vDiscountID, dbCmd)
                    cmdParameterAdd("@vipID66", DbType.String, .vVipID, dbCmd)
                    cmdParameterAdd("@vipDiscount67", DbType.Double, .vVipDiscount, dbCmd)
                    cmdParameterAdd("@vipDiscountRate68", DbType.Double, .vVipDiscountRate, dbCmd)
                    cmdParameterAdd("@isVipByPercentage69", DbType.Boolean, .vIsVipByPercentage, dbCmd)
                    cmdParameterAdd("@authCode70", DbType.String, .vAuthCode, dbCmd)
                    cmdParameterAdd("@asOfDay71", DbType.String, .vAsOfDay, dbCmd)
                    cmdParameterAdd("@asOfTime72", DbType.String, .vAsOfTime, dbCmd)
                    cmdParameterAdd("@tableGroup73", DbType.String, .vTableGroup, dbCmd)
                    cmdParameterAdd("@taxID74", DbType.String, .vTaxID, dbCmd)
                    cmdParameterAdd("@taxRateIfRequestTaxForBar75", DbType.Double, .vTaxRateIfRequestTaxForBar, dbCmd)
                    cmdParameterAdd("@roundOffMoney76", DbType.Double, .vRoundOffMoney, dbCmd)
                    cmdParameterAdd("@isRequestTaxIfOrderFoodInBar77", DbType.Boolean, .vIsRequestTaxIfOrderFoodInBar, dbCmd)
                    cmdParameterAdd("@originalOrderID78", DbType.String, .vOriginalOrderID, dbCmd)
                    cmdParameterAdd("@isRoundOffAmount79", DbType.Boolean, .vIsRoundOffAmount, dbCmd)
                    cmdParameterAdd("@isAutoMiscCharge80", DbType.Boolean, .vIsAutoMiscCharge, dbCmd)
                    cmdParameterAdd("@numberOfGuestForAutoMiscCharge81", DbType.Int32, .vNumberOfGuestForAutoMiscCharge, dbCmd)
                    cmdParameterAdd("@autoMiscChargeRate82", DbType.Double, .vAutoMiscChargeRate, dbCmd)
                    cmdParameterAdd("@doNotIncludeTaxforMisCharge83", DbType.Boolean, .vDoNotIncludeTaxforMisCharge, dbCmd)
                    cmdParameterAdd("@miscCharge84", DbType.Double, .vMiscCharge, dbCmd)
                    cmdParameterAdd("@miscChargeRate85", DbType.Double, .vMiscChargeRate, dbCmd)
                    cmdParameterAdd("@isMiscChargeByPercent86", DbType.Boolean, .vIsMiscChargeByPercent, dbCmd)
                    cmdParameterAdd("@typeOrder87", DbType.Int32, .vTypeOrder, dbCmd)
                    cmdParameterAdd("@isPayByWebOrder88", DbType.Boolean, .vIsPayByWebOrder, dbCmd)
                    cmdParameterAdd("@xmlNote89", DbType.String, .vXmlNote, dbCmd)
                    cmdParameterAdd("@webOrderXmlNote90", DbType.String, .vWebOrderXmlNote, dbCmd)
                    cmdParameterAdd("@webOrderInvoiceNo91", DbType.Double, .vWebOrderInvoiceNo, dbCmd)
                    ' The new row receives a freshly built ID in the same way as the update path,
                    ' so the ID of an order row is never read from the order object.
                    cmdParameterAdd("@ID92", DbType.String, posCommonApi.buildNewID("k", ""), dbCmd)
                    ' Storing the printer name in the new row is what lets a later call with the
                    ' same order ID and printer name find this row in its existence check and take
                    ' the update path instead of inserting again.
                    cmdParameterAdd("@printerName93", DbType.String, printerName, dbCmd)
                End With

                ' As in the update branch, this runs once all 92 parameters are in place and just
                ' before execution.
                Call qualifyParameterDBCommand(dbCmd)
                With dbCmd
                    ' The affected-row count is ignored here as well. Any error the database
                    ' raises, for example from a constraint on the order table, throws into the
                    ' Catch block and stops the dish loop from starting.
                    .ExecuteNonQuery()
                End With

            End If

            ' An empty dish list skips this loop, leaving only the order row and the customer
            ' details. A Nothing list throws here and is caught below, and the method returns
            ' False after the order row has already been saved.
            For intD As Integer = 0 To initListOrderDish.Count - 1

                ' The dish lookup below receives only the dish ID and the printer name, not this
                ' command, so clearing here does not affect the check. It leaves the list empty
                ' for the update statement that follows; the insert branch clears again on its
                ' own.
                dbCmd.Parameters.Clear()
                ' Dishes are matched by orderDishID together with printer name, so each printer
                ' keeps its own copy of every dish.
                If isExistInOrderDishKitchenDisplay(initListOrderDish(intD).vOrderDishID, printerName) Then

                    ' This takes 26 SET values plus orderDishID and printerName for the WHERE
                    ' clause, 28 parameters in all, added below in that order.
                    dbCmd.CommandText = "UPDATE [orderDish]" & _
                                  "SET [orderDishID] = ? " & _
                                  ",[orderID] = ? " & _
                                   ",[quantity] = ? " & _
                                  ",[itemID] = ? " & _
                                  ",[tables] =? " & _
                                  ",[size] = ? " & _
                                      ",[changeStatus] = ? " & _
                                  ",[status] = ? " & _
                                  ",[price] = ? " & _
                                  ",[taxRate] = ? " & _
                                  ",[printTime] = ? " & _
                                  ",[clickTime] = ? " & _
                                   ",[modifyBy] = ? " & _
                                  ",[addBy] = ? " & _
                                  ",[deletedBy] = ? " & _
                                  ",[comment] = ? " & _
                                   ",[printToWhere] = ? " & _
                                  ",[type] = ? " & _
                                  ",[lastQuantity] =? " & _
                                  ",[category] = ? " & _
                                  ",[priceChange] = ? " & _
                                  ",[deletedStatus] = ? " & _
                                  ",[taxID] = ? " & _
                                  ",[itemType] = ? " & _
                                  ",[isLiquor] = ? " & _
                                  ",[ID] = ?  " & _
                                  "WHERE [orderDishID] = ? and printerName = ? "

                    ' Every value is read through .Item(intD), so a change to the loop index
                    ' changes which dish supplies all of these values.
                    With initListOrderDish
                        ' Each dish row is keyed by its own vOrderDishID, and its position in the
                        ' list has no effect on the key. Two entries in the list with the same
                        ' dish ID and printer would each write that one row, and the later entry
                        ' would overwrite the earlier.
                        cmdParameterAdd("@orderDishID", DbType.String, .Item(intD).vOrderDishID, dbCmd)
                        ' The dish's orderID comes from the dish object itself, not from
                        ' initOrder. A dish whose vOrderID differs from the order passed in is
                        ' written under its own order ID.
                        cmdParameterAdd("@orderID94", DbType.String, .Item(intD).vOrderID, dbCmd)
                        ' Quantity is bound as a Double, so fractional quantities pass through
                        ' unchanged. Last quantity further down is bound the same way.
                        cmdParameterAdd("@quantity", DbType.Double, .Item(intD).vQuantity, dbCmd)
                        cmdParameterAdd("@itemID", DbType.String, .Item(intD).vItemID, dbCmd)
                        ' Tables is copied from the dish and is not taken from the order, so a
                        ' dish row can carry a different table value from its order row.
                        cmdParameterAdd("@tables95", DbType.String, .Item(intD).vTables, dbCmd)
                        cmdParameterAdd("@size", DbType.String, .Item(intD).vSize, dbCmd)
                        cmdParameterAdd("@changeStatus", DbType.String, .Item(intD).vChangeStatus, dbCmd)
                        cmdParameterAdd("@status", DbType.String, .Item(intD).vStatus, dbCmd)
                        cmdParameterAdd("@price", DbType.Double, .Item(intD).vPrice, dbCmd)
                        cmdParameterAdd("@taxRate96", DbType.Double, .Item(intD).vTaxRate, dbCmd)
                        ' Print time and click time are written as the dish holds them. This
                        ' method stamps no time of its own on the dish.
                        cmdParameterAdd("@printTime", DbType.DateTime, .Item(intD).vPrintTime, dbCmd)
                        cmdParameterAdd("@clickTime", DbType.DateTime, .Item(intD).vClickTime, dbCmd)
                        cmdParameterAdd("@modifyBy", DbType.String, .Item(intD).vModifyBy, dbCmd)
                        cmdParameterAdd("@addBy", DbType.String, .Item(intD).vAddBy, dbCmd)
                        cmdParameterAdd("@deletedBy", DbType.String, .Item(intD).vDeletedBy, dbCmd)
                        cmdParameterAdd("@comment", DbType.String, .Item(intD).vComment, dbCmd)
                        ' printToWhere and type are bound as Int32 and stored as numbers, not as
                        ' text.
                        cmdParameterAdd("@printToWhere", DbType.Int32, .Item(intD).vPrintToWhere, dbCmd)
                        cmdParameterAdd("@type", DbType.Int32, .Item(intD).vType, dbCmd)
                        cmdParameterAdd("@lastQuantity", DbType.Double, .Item(intD).vLastQuantity, dbCmd)
                        cmdParameterAdd("@category", DbType.String, .Item(intD).vCategory, dbCmd)
                        ' priceChange and deletedStatus are Int32 values copied as they are. A
                        ' deleted dish is still written like any other dish, with its deleted
                        ' status carried in this column.
                        cmdParameterAdd("@priceChange", DbType.Int32, .Item(intD).vPriceChange, dbCmd)
                        cmdParameterAdd("@deletedStatus", DbType.Int32, .Item(intD).vDeletedStatus, dbCmd)
                        cmdParameterAdd("@taxID97", DbType.String, .Item(intD).vTaxID, dbCmd)
                        cmdParameterAdd("@itemType", DbType.Int32, .Item(intD).vItemType, dbCmd)
                        ' isLiquor is the last SET value taken from the dish itself. After it come
                        ' the generated ID and the two WHERE values.
                        cmdParameterAdd("@isLiquor", DbType.Boolean, .Item(intD).vIsLiquor, dbCmd)
                        ' As with the order row, the dish row gets a new ID on every update.
                        cmdParameterAdd("@ID98", DbType.String, posCommonApi.buildNewID("k", ""), dbCmd)
                        ' The WHERE values come after all 26 SET values, matching the order of the
                        ' ? markers.
                        cmdParameterAdd("@orderDishID99", DbType.String, .Item(intD).vOrderDishID, dbCmd)
                        ' The printer name is taken from the method argument, so every dish in
                        ' this call is matched against the same printer as the order row.
                        cmdParameterAdd("@printerName100", DbType.String, printerName, dbCmd)
                    End With

                    ' This is called with the complete 28-entry list, the same pattern the order
                    ' statements follow.
                    Call qualifyParameterDBCommand(dbCmd)
                    With dbCmd
                        .ExecuteNonQuery()
                    End With

                Else

                    ' Clearing here undoes nothing already run. The dish update branch has its own
                    ' clear, and this branch needs an empty list before its 27 parameters.
                    dbCmd.Parameters.Clear()
                    ' This has 27 columns, including printerName. The 27 parameters below follow
                    ' this order one for one.
                    dbCmd.CommandText = "INSERT INTO [orderDish](" & _
                                               "[orderDishID]" & _
                                               ",[orderID]" & _
                                                ",[quantity]" & _
                                               ",[itemID]" & _
                                               ",[tables]" & _
                                               ",[size]" & _
                                                       ",[changeStatus]" & _
                                               ",[status]" & _
                                               ",[price]" & _
                                               ",[taxRate]" & _
                                               ",[printTime]" & _
                                               ",[clickTime]" & _
                                                ",[modifyBy]" & _
                                               ",[addBy]" & _
                                               ",[deletedBy]" & _
                                               ",[comment]" & _
                                                ",[printToWhere]" & _
                                               ",[type]" & _
                                               ",[lastQuantity]" & _
                                               ",[category]" & _
                                               ",[priceChange]" & _
                                               ",[deletedStatus]" & _
                                               ",[taxID]" & _
                                               ",[itemType]" & _
                                               ",[isLiquor]" & _
                                               ",[ID]" & _
                                               ",[printerName]" & _
                                               ")" & _
                                       "VALUES(" & _
                                                     "?" & _
                                                     ",?" & _
                                                     ",?" & _
                                                     ",?" & _
                                                     ",?" & _
                                                     ",?" & _
                                                     ",?" & _
                                                     ",?" & _
                                                     ",?" & _
                                                     ",?" & _
                                                     ",?" & _
                                                     ",?" & _
                                                     ",?" & _
                                                     ",?" & _
                                                     ",?" & _
                                                     ",?" & _
                                                     ",?" & _
                                                     ",?" & _
                                                     ",?" & _
                                                     ",?" & _
                                                     ",?" & _
                                                     ",?" & _
                                                     ",?" & _
                                                     ",?" & _
                                                     ",?" & _
                                                     ",?" & _
                                                     ",?" & _
                                               ")"

                    ' The insert reads the current dish through .Item(intD) in the same way as the
                    ' update, so the dish written here is always the one the loop index points to.
                    With initListOrderDish
                        ' The dish ID bound here is the key that later existence checks use with
                        ' the printer name. Once this insert succeeds, a repeat save of the same
                        ' dish to the same printer takes the update path.
                        cmdParameterAdd("@orderDishID101", DbType.String, .Item(intD).vOrderDishID, dbCmd)
                        cmdParameterAdd("@orderID102", DbType.String, .Item(intD).vOrderID, dbCmd)
                        cmdParameterAdd("@quantity103", DbType.Double, .Item(intD).vQuantity, dbCmd)
                        cmdParameterAdd("@ itemID ", DbType.String, .Item(intD).vItemID, dbCmd)
                        ' The values from tables to isLiquor appear in the same order as the
                        ' update's SET list, which keeps the two branches writing the same
                        ' columns.
                        cmdParameterAdd("@tables104", DbType.String, .Item(intD).vTables, dbCmd)
                        cmdParameterAdd("@size105", DbType.String, .Item(intD).vSize, dbCmd)
                        cmdParameterAdd("@changeStatus106", DbType.String, .Item(intD).vChangeStatus, dbCmd)
                        cmdParameterAdd("@status107", DbType.String, .Item(intD).vStatus, dbCmd)
                        cmdParameterAdd("@price108", DbType.Double, .Item(intD).vPrice, dbCmd)
                        cmdParameterAdd("@taxRate109", DbType.Double, .Item(intD).vTaxRate, dbCmd)
                        cmdParameterAdd("@printTime110", DbType.DateTime, .Item(intD).vPrintTime, dbCmd)
                        cmdParameterAdd("@clickTime111", DbType.DateTime, .Item(intD).vClickTime, dbCmd)
                        cmdParameterAdd("@modifyBy112", DbType.String, .Item(intD).vModifyBy, dbCmd)
                        cmdParameterAdd("@addBy113", DbType.String, .Item(intD).vAddBy, dbCmd)
                        cmdParameterAdd("@deletedBy114", DbType.String, .Item(intD).vDeletedBy, dbCmd)
                        cmdParameterAdd("@comment115", DbType.String, .Item(intD).vComment, dbCmd)
                        cmdParameterAdd("@printToWhere116", DbType.Int32, .Item(intD).vPrintToWhere, dbCmd)
                        cmdParameterAdd("@type117", DbType.Int32, .Item(intD).vType, dbCmd)
                        cmdParameterAdd("@lastQuantity118", DbType.Double, .Item(intD).vLastQuantity, dbCmd)
                        cmdParameterAdd("@category119", DbType.String, .Item(intD).vCategory, dbCmd)
                        cmdParameterAdd("@priceChange120", DbType.Int32, .Item(intD).vPriceChange, dbCmd)
                        cmdParameterAdd("@deletedStatus121", DbType.Int32, .Item(intD).vDeletedStatus, dbCmd)
                        cmdParameterAdd("@taxID122", DbType.String, .Item(intD).vTaxID, dbCmd)
                        cmdParameterAdd("@itemType123", DbType.Int32, .Item(intD).vItemType, dbCmd)
                        cmdParameterAdd("@isLiquor124", DbType.Boolean, .Item(intD).vIsLiquor, dbCmd)
                        ' The new dish row gets a generated ID in the same way as the update
                        ' branch.
                        cmdParameterAdd("@ID125", DbType.String, posCommonApi.buildNewID("k", ""), dbCmd)
                        ' The printer name goes into the last column, so the new dish row belongs
                        ' to the same printer as the order row written above.
                        cmdParameterAdd("@printerName126", DbType.String, printerName, dbCmd)
                    End With

                    ' This is run on the full 27-parameter list immediately before execution.
                    Call qualifyParameterDBCommand(dbCmd)
                    With dbCmd
                        ' The dish insert runs before any of its sub-dishes are written. A
                        ' sub-dish failure further down therefore leaves this dish row in place.
                        .ExecuteNonQuery()
                    End With

                End If

                ' This wraps the sub-dish loop of the current dish. .Item(intD) below always
                ' refers to that dish, and its sub-dishes are reached through
                ' .Item(intD).vSubDish(intS).
                With initListOrderDish

                    dbCmd.Parameters.Clear()
                    ' A dish with no sub-dishes skips this loop. A Nothing vSubDish throws, which
                    ' ends the whole save through the Catch block and leaves every later dish
                    ' unwritten.
                    For intS As Integer = 0 To .Item(intD).vSubDish.Count - 1

                        ' Sub-dishes are matched by orderSubDishID together with printer name,
                        ' like dishes and orders.
                        If isExistInOrderSubDishKitchenDisplay(.Item(intD).vSubDish(intS).vOrderSubDishID, printerName) Then
                            ' Each sub-dish clears the shared command's parameters again, so
                            ' values from the previous sub-dish or from the dish statement never
                            ' carry into this one.
                            dbCmd.Parameters.Clear()

                            ' This takes 20 SET values plus orderSubDishID and printerName for the
                            ' WHERE clause, 22 parameters in all.
                            dbCmd.CommandText = "UPDATE [orderSubDish]" & _
                                                    "SET [orderSubDishID] = ? " & _
                                                        ",[orderDishID] = ? " & _
                                                        ",[quantity] = ? " & _
                                                        ",[itemID] = ? " & _
                                                        ",[status] = ? " & _
                                                        ",[price] = ? " & _
                                                        ",[taxRate] = ? " & _
                                                        ",[comment] = ? " & _
                                                        ",[clickTime] = ? " & _
                                                        ",[printToWhere] = ? " & _
                                                        ",[type] = ? " & _
                                                        ",[color] = ? " & _
                                                         ",[prefixComment] = ? " & _
                                                        ",[cookingStyleAction] = ? " & _
                                                        ",[lastQuantity] = ? " & _
                                                        ",[priceChange] = ? " & _
                                                        ",[deletedStatus] = ? " & _
                                                        ",[taxID] = ? " & _
                                                        ",[itemType] = ? " & _
                                                         ",[id] = ? " & _
                                                "WHERE orderSubDishID = ? and printerName = ?"

                            ' The sub-dish row is keyed by its own vOrderSubDishID. With the
                            ' printer name, it is the same pair used in the existence check above.
                            cmdParameterAdd("@orderSubDishID", DbType.String, .Item(intD).vSubDish(intS).vOrderSubDishID, dbCmd)
                            ' The link to the parent dish comes from the sub-dish's own
                            ' vOrderDishID, not from .Item(intD).vOrderDishID. A sub-dish whose
                            ' stored dish ID differs from the dish it sits under is written with
                            ' its own value.
                            cmdParameterAdd("@orderDishID127", DbType.String, .Item(intD).vSubDish(intS).vOrderDishID, dbCmd)
                            ' Quantity, price and tax rate are bound as Double, as they are for
                            ' dishes.
                            cmdParameterAdd("@quantity128", DbType.Double, .Item(intD).vSubDish(intS).vQuantity, dbCmd)
                            cmdParameterAdd("@itemID129", DbType.String, .Item(intD).vSubDish(intS).vItemID, dbCmd)
                            cmdParameterAdd("@status130", DbType.String, .Item(intD).vSubDish(intS).vStatus, dbCmd)
                            cmdParameterAdd("@price131", DbType.Double, .Item(intD).vSubDish(intS).vPrice, dbCmd)
                            cmdParameterAdd("@taxRate132", DbType.Double, .Item(intD).vSubDish(intS).vTaxRate, dbCmd)
                            cmdParameterAdd("@comment133", DbType.String, .Item(intD).vSubDish(intS).vComment, dbCmd)
                            ' Click time is the only DateTime in the sub-dish statements. The
                            ' sub-dish tables have no print-time or modify columns.
                            cmdParameterAdd("@clickTime134", DbType.DateTime, .Item(intD).vSubDish(intS).vClickTime, dbCmd)
                            cmdParameterAdd("@printToWhere135", DbType.Int32, .Item(intD).vSubDish(intS).vPrintToWhere, dbCmd)
                            cmdParameterAdd("@type136", DbType.Int32, .Item(intD).vSubDish(intS).vType, dbCmd)
                            ' Color and prefixComment are stored as strings copied from the
                            ' sub-dish, with no conversion.
                            cmdParameterAdd("@color", DbType.String, .Item(intD).vSubDish(intS).vColor, dbCmd)

                            cmdParameterAdd("@prefixComment", DbType.String, .Item(intD).vSubDish(intS).vPrefixComment, dbCmd)
                            ' cookingStyleAction is bound as Int32 and appears only in the
                            ' sub-dish statements, not in the dish ones.
                            cmdParameterAdd("@cookingStyleAction", DbType.Int32, .Item(intD).vSubDish(intS).vCookingStyleAction, dbCmd)
                            ' lastQuantity, priceChange and deletedStatus follow in the same order
                            ' and with the same types as in the dish statements.
                            cmdParameterAdd("@lastQuantity137", DbType.Double, .Item(intD).vSubDish(intS).vLastQuantity, dbCmd)
                            cmdParameterAdd("@priceChange138", DbType.Int32, .Item(intD).vSubDish(intS).vPriceChange, dbCmd)
                            cmdParameterAdd("@deletedStatus139", DbType.Int32, .Item(intD).vSubDish(intS).vDeletedStatus, dbCmd)
                            ' Tax ID and item type are read from the parent dish, not from the
                            ' sub-dish. Every sub-dish row therefore carries the same two values
                            ' as its dish.
                            cmdParameterAdd("@taxID140", DbType.String, .Item(intD).vTaxID, dbCmd)
                            cmdParameterAdd("@itemType141", DbType.Int32, .Item(intD).vItemType, dbCmd)
                            ' The sub-dish row also gets a new ID on every update.
                            cmdParameterAdd("@ID142", DbType.String, posCommonApi.buildNewID("k", ""), dbCmd)
                            ' The WHERE values repeat the sub-dish ID and the printer name after
                            ' the generated ID. The key is both written and matched with the same
                            ' value, so it does not change.
                            cmdParameterAdd("@orderSubDishID143", DbType.String, .Item(intD).vSubDish(intS).vOrderSubDishID, dbCmd)
                            ' This is the 22nd and last parameter, which fills the printerName
                            ' marker in the WHERE clause.
                            cmdParameterAdd("@printerName144", DbType.String, printerName, dbCmd)

                            ' It is called on the full list of 22 parameters immediately before
                            ' the sub-dish update runs.
                            Call qualifyParameterDBCommand(dbCmd)
                            With dbCmd
                                ' The affected-row count is ignored here too, so an update that
                                ' matches nothing does not stop the loop from going on to the next
                                ' sub-dish.
                                .ExecuteNonQuery()
                            End With

                        Else

                            ' The insert branch clears the list itself before its 21 parameters
                            ' are added.
                            dbCmd.Parameters.Clear()
                            ' This has 21 columns, including printerName. The 21 parameters below
                            ' follow this order.
                            dbCmd.CommandText = "INSERT INTO [orderSubDish](" & _
                                                   "[orderSubDishID]" & _
                                                   ",[orderDishID]" & _
                                                   ",[quantity]" & _
                                                   ",[itemID]" & _
                                                   ",[status]" & _
                                                   ",[price]" & _
                                                   ",[taxRate]" & _
                                                   ",[comment]" & _
                                                   ",[clickTime]" & _
                                                   ",[printToWhere]" & _
                                                   ",[type]" & _
                                                   ",[color]" & _
                                                    ",[prefixComment]" & _
                                                   ",[cookingStyleAction]" & _
                                                   ",[lastQuantity]" & _
                                                   ",[priceChange]" & _
                                                    ",[deletedStatus]" & _
                                                    ",[taxID]" & _
                                                    ",[itemType]" & _
                                                    ",[ID]" & _
                                                    ",[printerName]" & _
                                                 ")" & _
                                           "VALUES(" & _
                                                         "?" & _
                                                         ",?" & _
                                                         ",?" & _
                                                         ",?" & _
                                                         ",?" & _
                                                         ",?" & _
                                                         ",?" & _
                                                         ",?" & _
                                                         ",?" & _
                                                         ",?" & _
                                                         ",?" & _
                                                         ",?" & _
                                                         ",?" & _
                                                         ",?" & _
                                                         ",?" & _
                                                         ",?" & _
                                                         ",?" & _
                                                         ",?" & _
                                                         ",?" & _
                                                         ",?" & _
                                                         ",?" & _
                                                   ")"

                            ' The 21 values follow the 21 columns of the insert: the same 20
                            ' values as the update's SET list, then the printer name.
                            cmdParameterAdd("@orderSubDishID145", DbType.String, .Item(intD).vSubDish(intS).vOrderSubDishID, dbCmd)
                            ' As in the update, the parent dish ID is read from the sub-dish
                            ' object rather than from the dish being looped over.
                            cmdParameterAdd("@orderDishID146", DbType.String, .Item(intD).vSubDish(intS).vOrderDishID, dbCmd)
                            cmdParameterAdd("@quantity147", DbType.Double, .Item(intD).vSubDish(intS).vQuantity, dbCmd)
                            cmdParameterAdd("@itemID148", DbType.String, .Item(intD).vSubDish(intS).vItemID, dbCmd)
                            cmdParameterAdd("@status149", DbType.String, .Item(intD).vSubDish(intS).vStatus, dbCmd)
                            cmdParameterAdd("@price150", DbType.Double, .Item(intD).vSubDish(intS).vPrice, dbCmd)
                            cmdParameterAdd("@taxRate151", DbType.Double, .Item(intD).vSubDish(intS).vTaxRate, dbCmd)
                            cmdParameterAdd("@comment152", DbType.String, .Item(intD).vSubDish(intS).vComment, dbCmd)
                            cmdParameterAdd("@clickTime153", DbType.DateTime, .Item(intD).vSubDish(intS).vClickTime, dbCmd)
                            cmdParameterAdd("@printToWhere154", DbType.Int32, .Item(intD).vSubDish(intS).vPrintToWhere, dbCmd)
                            cmdParameterAdd("@type155", DbType.Int32, .Item(intD).vSubDish(intS).vType, dbCmd)
                            ' Color is at the same position as in the update, between type and
                            ' prefixComment, and it must stay there to keep the value aligned with
                            ' its column.
                            cmdParameterAdd("@color156", DbType.String, .Item(intD).vSubDish(intS).vColor, dbCmd)

                            cmdParameterAdd("@prefixComment157", DbType.String, .Item(intD).vSubDish(intS).vPrefixComment, dbCmd)
                            cmdParameterAdd("@cookingStyleAction158", DbType.Int32, .Item(intD).vSubDish(intS).vCookingStyleAction, dbCmd)
                            cmdParameterAdd("@lastQuantity159", DbType.Double, .Item(intD).vSubDish(intS).vLastQuantity, dbCmd)
                            cmdParameterAdd("@priceChange160", DbType.Int32, .Item(intD).vSubDish(intS).vPriceChange, dbCmd)
                            cmdParameterAdd("@deletedStatus161", DbType.Int32, .Item(intD).vSubDish(intS).vDeletedStatus, dbCmd)
                            ' As in the update, taxID and itemType come from the parent dish
                            ' rather than the sub-dish.
                            cmdParameterAdd("@taxID162", DbType.String, .Item(intD).vTaxID, dbCmd)
                            cmdParameterAdd("@itemType163", DbType.Int32, .Item(intD).vItemType, dbCmd)
                            ' The new sub-dish row also gets a generated ID and not one taken from
                            ' the sub-dish object.
                            cmdParameterAdd("@ID164", DbType.String, posCommonApi.buildNewID("k", ""), dbCmd)
                            ' With the printer name stored, a later save of this sub-dish to the
                            ' same printer finds the row and updates it instead of inserting
                            ' another.
                            cmdParameterAdd("@printerName165", DbType.String, printerName, dbCmd)
                            ' It is called once the 21st parameter is in place and before
                            ' execution, the same as every other statement here.
                            Call qualifyParameterDBCommand(dbCmd)
                            With dbCmd
                                ' After this insert the loop moves on to the next sub-dish, and
                                ' after the last one it moves on to the next dish, which starts
                                ' again from its own existence check.
                                .ExecuteNonQuery()
                            End With

                        End If


                    Next

                End With

            Next

            Call qualifyParameterDBCommand(dbCmd)
            Call qualifyParameterDBCommand(dbCmd)
            Call qualifyParameterDBCommand(dbCmd)

        Catch ex As Exception
            ' Any exception from any statement lands here and skips the rest of the Try block.
            ' There is no transaction, so whatever was already written stays in the tables. For
            ' example, if the third of five dishes fails, the order row and the first two dishes
            ' with their sub-dishes remain, and dishes four and five are never written.
            result = True
            ' The exception is passed to displayError tagged with the SQL error type. The Catch
            ' block itself does not rethrow, so the caller sees the failure only through the False
            ' return.
            displayError(ex, defineVariable.errorType.sql, False, "", True)
        Finally
            ' This compares against the state saved before opening. A connection that was already
            ' open when the method started is left open.
            If state = ConnectionState.Closed Then
                ' This runs whether or not an exception was caught, so the connection opened at
                ' the start is closed before the customer save below runs.
                dbCon.Close()
            End If
        End Try

        ' This runs outside the Try block, so the customer details are saved even after a failure
        ' above. A Nothing initOrder or vCustomerInfo throws here to the caller instead of making
        ' the method return False. The caller's customer object is changed in place: its customer
        ' ID becomes the order ID.
        initOrder.vCustomerInfo.vCustomerID = initOrder.vOrderID
        ' A False from the customer save is counted as a failure, but it does not undo the order
        ' and dish rows already written.
        If saveOrderCustomerKitchenDisplay(initOrder.vCustomerInfo, initPrinterName) = False Then
            ' A failed customer save sets the same flag as an exception in the Try block, so the
            ' method returns False in both cases.
            result = True
        End If

        ' The flag is inverted. result stays False while everything succeeds and is set to True on
        ' any failure, so this returns True only when no exception was caught and the customer
        ' save also reported success. A caller gets the same False for a failed order or dish
        ' write as for a failed customer write, with no way to tell them apart.
        saveOrderForKitchenDBOld = Not result

    End Function

End Class

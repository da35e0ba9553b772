' Builds and runs two summary queries against the order table of the transactionPos database, each
' covering the check-in window passed in and leaving out voided orders. One method splits order
' totals by payment method and adds card tips and miscellaneous charges; the other splits totals
' by order type and adds tax, tip and delivery fee. Both follow the same path: open a connection
' from DBfactory with trnConString, build one SELECT of scalar subqueries, add a value for every ?
' marker in order, pass the command through qualifyParameterDBCommand, read the single row into a
' returnData, and close the connection in Finally. Errors go to displayError rather than to the
' caller, so a returnData comes back either way.
Imports System.Data.Common
Imports System.Text

Partial Public Class dbService
    ''' <summary>
    ''' Returns, for each payment type, the sum of total over non-void orders whose checkInTime lies
    ''' in the window, plus card tips and miscellaneous charges. Both ends of the window are
    ''' inclusive because the SQL uses BETWEEN, and a start later than the stop matches no rows, so
    ''' every column comes back NULL. Example: a non-void Cash order of 20, a Void Cash order of 15
    ''' and a non-void Visa order of 30 with tip 5 give cash 20, visa 30 and TipCard 5. Amex and the
    ''' other payment columns are NULL before valDB handles them.
    ''' </summary>
    Public Function getPaymentReport(initStartTime As Date, initStopTime As DateTime) As returnData
        ' A freshly created connection starts Closed, so the state captured before the Try is
        ' Closed and this method both opens and closes it.
        Dim conn As DbConnection = DBfactory.CreateConnection
        conn.ConnectionString = trnConString

        Dim cmd As DbCommand = conn.CreateCommand
        Dim JR As DbDataReader
        Dim chSQL As New StringBuilder
        Dim returnValue As New List(Of returnData)
        Dim ndata As New returnData

        cmd.Connection = conn
        cmd.CommandType = CommandType.Text

        ' The SELECT has no FROM clause, so it yields exactly one row whose columns are the scalar
        ' subqueries below. Each subquery is a SUM over matching rows and returns NULL when
        ' nothing matches. [order] needs its brackets because ORDER is a reserved word in T-SQL.
        chSQL.Append("select ")
        ' Each payment subquery takes four markers in a fixed order: excluded status, payment
        ' type, window start, window end. An order whose orderStatus is NULL also drops out, since
        ' NULL <> 'Void' is not true in SQL.
        chSQL.Append("(SELECT sum(total) FROM [transactionPos].[dbo].[order] where orderStatus <>? and paymentType = ? and checkInTime between ? and ? ) as cash")
        chSQL.Append(",(SELECT sum(total) FROM [transactionPos].[dbo].[order] where orderStatus <>? and paymentType =? and checkInTime between ? and ?) as amex")
        chSQL.Append(",(SELECT sum(total) FROM [transactionPos].[dbo].[order] where orderStatus <>? and paymentType =? and checkInTime between ? and ?) as visa")
        chSQL.Append(",(SELECT sum(total) FROM [transactionPos].[dbo].[order] where orderStatus <>? and paymentType =? and checkInTime between ? and ?) as discover")
        chSQL.Append(",(SELECT sum(total) FROM [transactionPos].[dbo].[order] where orderStatus <>? and paymentType =? and checkInTime between ? and ?) as otherCreditCard")
        chSQL.Append(",(SELECT sum(total) FROM [transactionPos].[dbo].[order] where orderStatus <>? and paymentType =? and checkInTime between ? and ?) as masterCard")
        chSQL.Append(",(SELECT sum(total) FROM [transactionPos].[dbo].[order] where orderStatus <>? and paymentType =? and checkInTime between ? and ?) as giftCard")
        chSQL.Append(",(SELECT sum(total) FROM [transactionPos].[dbo].[order] where orderStatus <>? and paymentType =? and checkInTime between ? and ?) as misc")
        chSQL.Append(",(SELECT sum(total) FROM [transactionPos].[dbo].[order] where orderStatus <>? and paymentType =? and checkInTime between ? and ?) as checkA")
        chSQL.Append(",(SELECT sum(total) FROM [transactionPos].[dbo].[order] where orderStatus <>? and paymentType =? and checkInTime between ? and ?) as debit")
        chSQL.Append(",(SELECT sum(total) FROM [transactionPos].[dbo].[order] where orderStatus <>? and paymentType =? and checkInTime between ? and ?) as misc2")
        chSQL.Append(",(SELECT sum(total) FROM [transactionPos].[dbo].[order] where orderStatus <>? and paymentType =? and checkInTime between ? and ?) as misc3")
        chSQL.Append(",(SELECT sum(total) FROM [transactionPos].[dbo].[order] where orderStatus <>? and paymentType =? and checkInTime between ? and ?) as misc4")
        chSQL.Append(",(SELECT sum(total) FROM [transactionPos].[dbo].[order] where orderStatus <>? and paymentType =? and checkInTime between ? and ?) as misc5")
        chSQL.Append(",(SELECT sum(total) FROM [transactionPos].[dbo].[order] where orderStatus <>? and paymentType =? and checkInTime between ? and ?) as misc6")
        chSQL.Append(",(SELECT sum(total) FROM [transactionPos].[dbo].[order] where orderStatus <>? and paymentType =? and checkInTime between ? and ?) as misc7")
        chSQL.Append(",(SELECT sum(total) FROM [transactionPos].[dbo].[order] where orderStatus <>? and paymentType =? and checkInTime between ? and ?) as misc8")
        chSQL.Append(",(SELECT sum(total) FROM [transactionPos].[dbo].[order] where orderStatus <>? and paymentType =? and checkInTime between ? and ?) as misc9")
        chSQL.Append(",(SELECT sum(total) FROM [transactionPos].[dbo].[order] where orderStatus <>? and paymentType =? and checkInTime between ? and ?) as weChatPay")
        chSQL.Append(",(SELECT sum(total) FROM [transactionPos].[dbo].[order] where orderStatus <>? and paymentType =? and checkInTime between ? and ?) as aliPay")
        ' Tips are summed only over the five card types bound by @paymentType79 to @paymentType83,
        ' so tips on cash, gift card, debit, check, wallet or misc payments are not in TipCard.
        ' This subquery takes eight markers: status, five types, start, end.
        chSQL.Append(",(SELECT sum(tip) FROM [transactionPos].[dbo].[order] where orderStatus <>? and ( paymentType =? or  paymentType =? or  paymentType =? or  paymentType =? or  paymentType =? ) and checkInTime between ? and ?) as TipCard")
        ' Adds miscCharge across every payment type. isnull turns a missing charge into 0 for each
        ' row, but the SUM itself is still NULL when no non-void order falls in the window. Three
        ' markers: status, start, end.
        chSQL.Append(",(SELECT sum(isnull(miscCharge,0)) FROM [transactionPos].[dbo].[order] where orderStatus <>? and checkInTime between ? and ?) as miscCharge")
        cmd.CommandText = chSQL.ToString

        ' The ? markers carry no names, so each value is tied to its marker by the order of these
        ' calls. Twenty blocks of four, then eight for TipCard and three for miscCharge, make 91
        ' values to match the 91 markers above. Inserting, removing or reordering a subquery means
        ' moving these calls to match.
        cmdParameterAdd("@orderStatus", DbType.String, "Void", cmd)
        cmdParameterAdd("@paymentType", DbType.String, "Cash", cmd)
        cmdParameterAdd("@checkInTime", DbType.DateTime, initStartTime, cmd)
        cmdParameterAdd("@checkInTime1", DbType.DateTime, initStopTime, cmd)
        cmdParameterAdd("@orderStatus2", DbType.String, "Void", cmd)
        cmdParameterAdd("@paymentType3", DbType.String, "Amex", cmd)
        cmdParameterAdd("@checkInTime4", DbType.DateTime, initStartTime, cmd)
        cmdParameterAdd("@checkInTime5", DbType.DateTime, initStopTime, cmd)
        cmdParameterAdd("@orderStatus6", DbType.String, "Void", cmd)
        cmdParameterAdd("@paymentType7", DbType.String, "Visa", cmd)
        cmdParameterAdd("@checkInTime8", DbType.DateTime, initStartTime, cmd)
        cmdParameterAdd("@checkInTime9", DbType.DateTime, initStopTime, cmd)
        cmdParameterAdd("@orderStatus10", DbType.String, "Void", cmd)
        cmdParameterAdd("@paymentType11", DbType.String, "Discover", cmd)
        cmdParameterAdd("@checkInTime12", DbType.DateTime, initStartTime, cmd)
        cmdParameterAdd("@checkInTime13", DbType.DateTime, initStopTime, cmd)
        cmdParameterAdd("@orderStatus14", DbType.String, "Void", cmd)
        cmdParameterAdd("@paymentType15", DbType.String, "OtherCreditCard", cmd)
        cmdParameterAdd("@checkInTime16", DbType.DateTime, initStartTime, cmd)
        cmdParameterAdd("@checkInTime17", DbType.DateTime, initStopTime, cmd)
        cmdParameterAdd("@orderStatus18", DbType.String, "Void", cmd)
        cmdParameterAdd("@paymentType19", DbType.String, "MasterCard", cmd)
        cmdParameterAdd("@checkInTime20", DbType.DateTime, initStartTime, cmd)
        cmdParameterAdd("@checkInTime21", DbType.DateTime, initStopTime, cmd)
        cmdParameterAdd("@orderStatus22", DbType.String, "Void", cmd)
        cmdParameterAdd("@paymentType23", DbType.String, "GiftCard", cmd)
        cmdParameterAdd("@checkInTime24", DbType.DateTime, initStartTime, cmd)
        cmdParameterAdd("@checkInTime25", DbType.DateTime, initStopTime, cmd)
        cmdParameterAdd("@orderStatus26", DbType.String, "Void", cmd)
        cmdParameterAdd("@paymentType27", DbType.String, "Misc", cmd)
        cmdParameterAdd("@checkInTime28", DbType.DateTime, initStartTime, cmd)
        cmdParameterAdd("@checkInTime29", DbType.DateTime, initStopTime, cmd)
        cmdParameterAdd("@orderStatus30", DbType.String, "Void", cmd)
        cmdParameterAdd("@paymentType31", DbType.String, "Check", cmd)
        cmdParameterAdd("@checkInTime32", DbType.DateTime, initStartTime, cmd)
        cmdParameterAdd("@checkInTime33", DbType.DateTime, initStopTime, cmd)
        cmdParameterAdd("@orderStatus34", DbType.String, "Void", cmd)
        cmdParameterAdd("@paymentType35", DbType.String, "Debit", cmd)
        cmdParameterAdd("@checkInTime36", DbType.DateTime, initStartTime, cmd)
        cmdParameterAdd("@checkInTime37", DbType.DateTime, initStopTime, cmd)
        cmdParameterAdd("@orderStatus38", DbType.String, "Void", cmd)
        cmdParameterAdd("@paymentType39", DbType.String, "Misc2", cmd)
        cmdParameterAdd("@checkInTime40", DbType.DateTime, initStartTime, cmd)
        cmdParameterAdd("@checkInTime41", DbType.DateTime, initStopTime, cmd)
        cmdParameterAdd("@orderStatus42", DbType.String, "Void", cmd)
        cmdParameterAdd("@paymentType43", DbType.String, "Misc3", cmd)
        cmdParameterAdd("@checkInTime44", DbType.DateTime, initStartTime, cmd)
        cmdParameterAdd("@checkInTime45", DbType.DateTime, initStopTime, cmd)
        cmdParameterAdd("@orderStatus46", DbType.String, "Void", cmd)
        cmdParameterAdd("@paymentType47", DbType.String, "Misc4", cmd)
        cmdParameterAdd("@checkInTime48", DbType.DateTime, initStartTime, cmd)
        cmdParameterAdd("@checkInTime49", DbType.DateTime, initStopTime, cmd)
        cmdParameterAdd("@orderStatus50", DbType.String, "Void", cmd)
        cmdParameterAdd("@paymentType51", DbType.String, "Misc5", cmd)
        cmdParameterAdd("@checkInTime52", DbType.DateTime, initStartTime, cmd)
        cmdParameterAdd("@checkInTime53", DbType.DateTime, initStopTime, cmd)
        cmdParameterAdd("@orderStatus54", DbType.String, "Void", cmd)
        cmdParameterAdd("@paymentType55", DbType.String, "Misc6", cmd)
        cmdParameterAdd("@checkInTime56", DbType.DateTime, initStartTime, cmd)
        cmdParameterAdd("@checkInTime57", DbType.DateTime, initStopTime, cmd)
        cmdParameterAdd("@orderStatus58", DbType.String, "Void", cmd)
        cmdParameterAdd("@paymentType59", DbType.String, "Misc7", cmd)
        cmdParameterAdd("@checkInTime60", DbType.DateTime, initStartTime, cmd)
        cmdParameterAdd("@checkInTime61", DbType.DateTime, initStopTime, cmd)
        cmdParameterAdd("@orderStatus62", DbType.String, "Void", cmd)
        cmdParameterAdd("@paymentType63", DbType.String, "Misc8", cmd)
        cmdParameterAdd("@checkInTime64", DbType.DateTime, initStartTime, cmd)
        cmdParameterAdd("@checkInTime65", DbType.DateTime, initStopTime, cmd)
        cmdParameterAdd("@orderStatus66", DbType.String, "Void", cmd)
        cmdParameterAdd("@paymentType67", DbType.String, "Misc9", cmd)
        cmdParameterAdd("@checkInTime68", DbType.DateTime, initStartTime, cmd)
        cmdParameterAdd("@checkInTime69", DbType.DateTime, initStopTime, cmd)
        cmdParameterAdd("@orderStatus70", DbType.String, "Void", cmd)
        cmdParameterAdd("@paymentType71", DbType.String, "WeChatPay", cmd)
        cmdParameterAdd("@checkInTime72", DbType.DateTime, initStartTime, cmd)
        cmdParameterAdd("@checkInTime73", DbType.DateTime, initStopTime, cmd)
        cmdParameterAdd("@orderStatus74", DbType.String, "Void", cmd)
        cmdParameterAdd("@paymentType75", DbType.String, "AliPay", cmd)
        cmdParameterAdd("@checkInTime76", DbType.DateTime, initStartTime, cmd)
        cmdParameterAdd("@checkInTime77", DbType.DateTime, initStopTime, cmd)
        ' Values for the TipCard subquery. The five card types may come in any order since they
        ' sit inside one OR group, but they must stay between the status value and the two window
        ' values.
        cmdParameterAdd("@orderStatus78", DbType.String, "Void", cmd)
        cmdParameterAdd("@paymentType79", DbType.String, "Amex", cmd)
        cmdParameterAdd("@paymentType80", DbType.String, "Visa", cmd)
        cmdParameterAdd("@paymentType81", DbType.String, "MasterCard", cmd)
        cmdParameterAdd("@paymentType82", DbType.String, "Discover", cmd)
        cmdParameterAdd("@paymentType83", DbType.String, "OtherCreditCard", cmd)
        cmdParameterAdd("@checkInTime84", DbType.DateTime, initStartTime, cmd)
        cmdParameterAdd("@checkInTime85", DbType.DateTime, initStopTime, cmd)
        ' Values for the miscCharge subquery, which is last in the SQL and therefore last here.
        cmdParameterAdd("@orderStatus86", DbType.String, "Void", cmd)
        cmdParameterAdd("@checkInTime87", DbType.DateTime, initStartTime, cmd)
        cmdParameterAdd("@checkInTime88", DbType.DateTime, initStopTime, cmd)

        ' Recorded so that Finally closes the connection only if this method opened it. With the
        ' connection created above, it is Closed here, so the close always runs.
        Dim initState As ConnectionState = conn.State
        Try
            If conn.State = ConnectionState.Closed Then
                conn.Open()
            End If

            ' Runs after every value has been added and before execution, so whatever it does to
            ' the command sees the full parameter list.
            qualifyParameterDBCommand(cmd)
            JR = cmd.ExecuteReader(CommandBehavior.Default)
            ' The loop body runs once for the single row. ndata is replaced by a new returnData,
            ' so the instance made at declaration is returned only if no row is read or execution
            ' fails first.
            While JR.Read
                ndata = New returnData

                ' Each column is read by its alias, not by position, so the order of these
                ' assignments need not follow the SQL. Every value goes through valDB with 0 as
                ' the second argument, and that is where a NULL sum for an unmatched payment type
                ' arrives.
                ndata.vCash = valDB(JR("cash"), 0)
                ndata.vAmex = valDB(JR("amex"), 0)
                ndata.vDiscover = valDB(JR("discover"), 0)
                ndata.vMasterCard = valDB(JR("masterCard"), 0)
                ndata.vOtherCreditCard = valDB(JR("otherCreditCard"), 0)
                ndata.vVisa = valDB(JR("visa"), 0)
                ndata.vMisc = valDB(JR("misc"), 0)
                ndata.vGiftCard = valDB(JR("giftCard"), 0)
                ' The alias in the SQL is TipCard, so this lookup depends on the reader matching
                ' column names without regard to case.
                ndata.vTip = valDB(JR("tipCard"), 0)
                ' The checkA column holds the sum for the Check payment type and lands in vCheck.
                ndata.vCheck = valDB(JR("checkA"), 0)
                ndata.vDebit = valDB(JR("debit"), 0)
                ndata.vMisc2 = valDB(JR("misc2"), 0)
                ndata.vMisc3 = valDB(JR("misc3"), 0)
                ' miscCharge is read among the misc columns but comes from the last subquery;
                ' reading by name keeps that harmless.
                ndata.vMiscCharge = valDB(JR("miscCharge"), 0)
                ndata.vMisc4 = valDB(JR("misc4"), 0)
                ndata.vMisc5 = valDB(JR("misc5"), 0)
                ndata.vMisc6 = valDB(JR("misc6"), 0)
                ndata.vMisc7 = valDB(JR("misc7"), 0)
                ndata.vMisc8 = valDB(JR("misc8"), 0)
                ndata.vMisc9 = valDB(JR("misc9"), 0)
                ndata.vWeChatPay = valDB(JR("weChatPay"), 0)
                ndata.vAliPay = valDB(JR("aliPay"), 0)

            End While
            ' Reached only when reading succeeds. If an exception is thrown above, control skips
            ' to Catch and Finally still closes the connection.
            JR.Close()

        Catch ex As Exception
            Dim returnValue1 As New List(Of returnData)
            ' The exception is reported through displayError and not rethrown, so execution
            ' continues through Finally to the return below.
            displayError(ex, defineVariable.errorType.sql, True, "", True)
        Finally
            ' Closes only what this method opened, restoring the state seen before the Try.
            If initState = ConnectionState.Closed Then
                conn.Close()
            End If
        End Try
        ' On success this is the filled instance. On failure it is whatever ndata held when the
        ' exception hit: the declared instance if no row was read, or a partly filled one if
        ' reading a column failed.
        Return ndata

    End Function
    ''' <summary>
    ''' Returns the sum of total over non-void orders for each of six order types inside the
    ''' inclusive check-in window, plus tax, tip and delivery fee over those six types together.
    ''' Connection, parameter and error handling work as in getPaymentReport. Example: a non-void
    ''' Stay order of 40 with tax 3, a DineIn order of 25 with tax 2 and tip 4, and a Void Bar order
    ''' of 10 give stay 40, dineIn 25, bar NULL, tax 5 and tip 4 before valDB.
    ''' </summary>
    Public Function getSaleReportForOrderType(initStartTime As Date, initStopTime As DateTime) As returnData
        Dim conn As DbConnection = DBfactory.CreateConnection
        conn.ConnectionString = trnConString

        Dim cmd As DbCommand = conn.CreateCommand
        Dim JR As DbDataReader
        Dim chSQL As New StringBuilder
        Dim returnValue As New List(Of returnData)
        Dim ndata As New returnData

        cmd.Connection = conn
        cmd.CommandType = CommandType.Text

        ' One row of nine scalar subqueries. As in getPaymentReport, each SUM is NULL when no
        ' order matches.
        chSQL.Append("select ")
        ' Each order-type subquery takes four markers: excluded status, order type, start, end.
        chSQL.Append("(SELECT sum(total) FROM [transactionPos].[dbo].[order] where orderStatus <> ? and orderType = ? and checkInTime between ? and ? ) as stay")
        chSQL.Append(",(SELECT sum(total) FROM [transactionPos].[dbo].[order] where orderStatus <> ? and orderType = ? and checkInTime between ? and ?) as togo")
        chSQL.Append(",(SELECT sum(total) FROM [transactionPos].[dbo].[order] where orderStatus <> ? and orderType = ? and checkInTime between ? and ?) as delivery")
        chSQL.Append(",(SELECT sum(total) FROM [transactionPos].[dbo].[order] where orderStatus <> ? and orderType = ? and checkInTime between ? and ?) as pickUp")
        chSQL.Append(",(SELECT sum(total) FROM [transactionPos].[dbo].[order] where orderStatus <> ? and orderType = ? and checkInTime between ? and ?) as dineIn")
        chSQL.Append(",(SELECT sum(total) FROM [transactionPos].[dbo].[order] where orderStatus <> ? and orderType = ? and checkInTime between ? and ?) as bar")
        ' Tax, tip and delivery fee are limited to the six listed order types, so an order with
        ' any other orderType, or a NULL one, counts toward none of them. Each of these three
        ' subqueries takes nine markers: status, six types, start, end. Unlike TipCard in
        ' getPaymentReport, this tip sum spans every payment type.
        chSQL.Append(",(SELECT sum(tax) FROM [transactionPos].[dbo].[order] where orderStatus <> ? and ( orderType =? or  orderType =? or  orderType =? or  orderType =? or  orderType =? or orderType =? ) and checkInTime between ? and ?) as tax")
        chSQL.Append(",(SELECT sum(tip) FROM [transactionPos].[dbo].[order] where orderStatus <> ? and ( orderType =? or  orderType =? or  orderType =? or  orderType =? or  orderType =? or orderType =? ) and checkInTime between ? and ?) as tip")
        chSQL.Append(",(SELECT sum(deliveryFee) FROM [transactionPos].[dbo].[order] where orderStatus <> ? and ( orderType =? or  orderType =? or  orderType =? or  orderType =? or  orderType =? or orderType =? ) and checkInTime between ? and ?) as deliveryFee")
        cmd.CommandText = chSQL.ToString

        ' As in getPaymentReport, values bind by the order they are added. Six blocks of four and
        ' three blocks of nine make 51 values, matching the 51 markers above.
        cmdParameterAdd("@orderStatus", DbType.String, "Void", cmd)
        cmdParameterAdd("@orderType", DbType.String, "Stay", cmd)
        cmdParameterAdd("@checkInTime", DbType.DateTime, initStartTime, cmd)
        cmdParameterAdd("@checkInTime1", DbType.DateTime, initStopTime, cmd)
        cmdParameterAdd("@orderStatus2", DbType.String, "Void", cmd)
        cmdParameterAdd("@orderType3", DbType.String, "ToGo", cmd)
        cmdParameterAdd("@checkInTime4", DbType.DateTime, initStartTime, cmd)
        cmdParameterAdd("@checkInTime5", DbType.DateTime, initStopTime, cmd)


        cmdParameterAdd("@orderStatus6", DbType.String, "Void", cmd)
        cmdParameterAdd("@orderType7", DbType.String, "Delivery", cmd)
        cmdParameterAdd("@checkInTime8", DbType.DateTime, initStartTime, cmd)
        cmdParameterAdd("@checkInTime9", DbType.DateTime, initStopTime, cmd)
        cmdParameterAdd("@orderStatus10", DbType.String, "Void", cmd)
        cmdParameterAdd("@orderType11", DbType.String, "PickUp", cmd)
        cmdParameterAdd("@checkInTime12", DbType.DateTime, initStartTime, cmd)
        cmdParameterAdd("@checkInTime13", DbType.DateTime, initStopTime, cmd)


        cmdParameterAdd("@orderStatus14", DbType.String, "Void", cmd)
        cmdParameterAdd("@orderType15", DbType.String, "DineIn", cmd)
        cmdParameterAdd("@checkInTime16", DbType.DateTime, initStartTime, cmd)
        cmdParameterAdd("@checkInTime17", DbType.DateTime, initStopTime, cmd)
        cmdParameterAdd("@orderStatus18", DbType.String, "Void", cmd)
        cmdParameterAdd("@orderType19", DbType.String, "Bar", cmd)
        cmdParameterAdd("@checkInTime20", DbType.DateTime, initStartTime, cmd)
        cmdParameterAdd("@checkInTime21", DbType.DateTime, initStopTime, cmd)

        ' Nine values for the tax subquery. The two blocks that follow repeat the same six types
        ' for tip and deliveryFee, in the same positions.
        cmdParameterAdd("@orderStatus22", DbType.String, "Void", cmd)
        cmdParameterAdd("@orderType23", DbType.String, "Stay", cmd)
        cmdParameterAdd("@orderType24", DbType.String, "ToGo", cmd)
        cmdParameterAdd("@orderType25", DbType.String, "Delivery", cmd)
        cmdParameterAdd("@orderType26", DbType.String, "PickUp", cmd)
        cmdParameterAdd("@orderType27", DbType.String, "DineIn", cmd)
        cmdParameterAdd("@orderType28", DbType.String, "Bar", cmd)
        cmdParameterAdd("@checkInTime29", DbType.DateTime, initStartTime, cmd)
        cmdParameterAdd("@checkInTime30", DbType.DateTime, initStopTime, cmd)

        cmdParameterAdd("@orderStatus31", DbType.String, "Void", cmd)
        cmdParameterAdd("@orderType32", DbType.String, "Stay", cmd)
        cmdParameterAdd("@orderType33", DbType.String, "ToGo", cmd)
        cmdParameterAdd("@orderType34", DbType.String, "Delivery", cmd)
        cmdParameterAdd("@orderType35", DbType.String, "PickUp", cmd)
        cmdParameterAdd("@orderType36", DbType.String, "DineIn", cmd)
        cmdParameterAdd("@orderType37", DbType.String, "Bar", cmd)
        cmdParameterAdd("@checkInTime38", DbType.DateTime, initStartTime, cmd)
        cmdParameterAdd("@checkInTime39", DbType.DateTime, initStopTime, cmd)

        cmdParameterAdd("@orderStatus40", DbType.String, "Void", cmd)
        cmdParameterAdd("@orderType41", DbType.String, "Stay", cmd)
        cmdParameterAdd("@orderType42", DbType.String, "ToGo", cmd)
        cmdParameterAdd("@orderType43", DbType.String, "Delivery", cmd)
        cmdParameterAdd("@orderType44", DbType.String, "PickUp", cmd)
        cmdParameterAdd("@orderType45", DbType.String, "DineIn", cmd)
        cmdParameterAdd("@orderType46", DbType.String, "Bar", cmd)
        cmdParameterAdd("@checkInTime47", DbType.DateTime, initStartTime, cmd)
        cmdParameterAdd("@checkInTime48", DbType.DateTime, initStopTime, cmd)

        ' Same guard as in getPaymentReport: the fresh connection is Closed here, so it is opened
        ' below and closed in Finally.
        Dim initState As ConnectionState = conn.State
        Try
            If conn.State = ConnectionState.Closed Then
                conn.Open()
            End If

            qualifyParameterDBCommand(cmd)
            JR = cmd.ExecuteReader(CommandBehavior.Default)
            ' The result is a single row, so this runs once and replaces the instance made at
            ' declaration.
            While JR.Read
                ndata = New returnData

                ndata.vStayTotal = valDB(JR("stay"), 0)
                ' The SQL alias is togo, so this lookup, like tipCard in getPaymentReport, depends
                ' on the reader matching names without regard to case.
                ndata.vToGoTotal = valDB(JR("toGo"), 0)
                ndata.vDeliveryTotal = valDB(JR("delivery"), 0)
                ndata.vPickUptotal = valDB(JR("pickUp"), 0)
                ndata.vDineInTotal = valDB(JR("dineIn"), 0)
                ndata.vBartotal = valDB(JR("bar"), 0)

                ' These three values come from the combined subqueries and cover all six order
                ' types at once, unlike the per-type columns above.
                ndata.vTax = valDB(JR("tax"), 0)
                ndata.vTip = valDB(JR("tip"), 0)
                ndata.vDeliveryFee = valDB(JR("deliveryFee"), 0)
            End While
            JR.Close()

        Catch ex As Exception
            Dim returnValue1 As New List(Of returnData)
            ' Reported and swallowed, so the caller gets ndata as it stood when the failure
            ' occurred.
            displayError(ex, defineVariable.errorType.sql, True, "", True)
        Finally
            If initState = ConnectionState.Closed Then
                conn.Close()
            End If
        End Try
        Return ndata

    End Function

End Class

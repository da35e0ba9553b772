' Reads tip-related employee data and extra-tip totals from the employee database, and inserts,
' updates or deletes single rows of the gift card transaction table. Each method creates its own
' connection from DBfactory with trnConString or gftConString, builds SQL with "?" placeholders,
' and adds parameters with cmdParameterAdd in the same order as those placeholders. Every command
' goes through qualifyParameterDBCommand just before it runs. In Finally, the connection is closed
' only when it was closed before the method started. Exceptions are reported through displayError
' and turned into an empty list, a fresh returnData, 0 or False, so callers never see them.
Imports System.Data.Common
Imports System.Text
Imports Newtonsoft.Json

Partial Public Class dbService

    ''' <summary>
    ''' Returns one userInfo for each employee who signed in between initStartTime and initStopTime,
    ''' both ends included by BETWEEN, and whose dinner or lunch tip rate is above zero. The query
    ''' does not use initEmployeeID or initStoreID.
    ''' </summary>
    Public Function getListWorkingEmployeeForTimeCardSession(ByVal initStartTime As DateTime, ByVal initStopTime As DateTime, Optional ByVal initEmployeeID As String = "", Optional ByVal initStoreID As String = "") As List(Of userInfo)
        Dim connection As DbConnection
        connection = DBfactory.CreateConnection()
        connection.ConnectionString = trnConString
        Dim command As DbCommand
        command = connection.CreateCommand()
        Dim sqlStr As New StringBuilder
        Dim result As List(Of userInfo)
        result = New List(Of userInfo)
        command.Connection = connection
        command.CommandType = CommandType.Text
        ' The outer query reads whole employeeInfo rows, and the subquery supplies the matching
        ' IDs, so an employee with three time cards in the range still produces one row.
        sqlStr.AppendLine(" SELECT * FROM [employeePos].[dbo].[employeeInfo]")
        sqlStr.AppendLine(" where ID in ( ")

        sqlStr.Append("SELECT distinct [employeeID]")
        sqlStr.Append(" FROM [dbo].[timeCard] inner join [employeePos].[dbo].[employeeInfo] as emp")
        sqlStr.Append(" on timecard.employeeID =emp.ID ")
        ' The two placeholders take the start time and then the stop time, matching the order of
        ' the two cmdParameterAdd calls below.
        sqlStr.Append(" where signInTime between ? and ? and (emp.dinnerTipRate > 0 or emp.lunchtipRate > 0 )")
        sqlStr.AppendLine(" )")
        command.CommandText = sqlStr.ToString
        cmdParameterAdd("@signInTime", DbType.DateTime, initStartTime, command)
        cmdParameterAdd("@signInTime1", DbType.DateTime, initStopTime, command)
        Dim returnUser As userInfo
        Dim iniConState As ConnectionState

        ' The starting state is saved so Finally closes the connection only if this method opened
        ' it.
        iniConState = connection.State
        Dim dataReader As DbDataReader
        Try
            If connection.State = ConnectionState.Closed Then
                connection.Open()
            End If
            ' Runs after all parameters have been added and before execution, so it sees the
            ' finished command.
            qualifyParameterDBCommand(command)
            dataReader = command.ExecuteReader(CommandBehavior.Default)
            While dataReader.Read
                returnUser = New userInfo
                With returnUser
                    ' Text columns go through ToString, so a DBNull value becomes an empty string
                    ' instead of raising an error.
                    .vID = dataReader.Item("ID").ToString
                    .vLoginID = dataReader.Item("loginID").ToString
                    .vPassword = dataReader.Item("password").ToString
                    .vFirstName = dataReader.Item("firstName").ToString
                    .vLastName = dataReader.Item("lastName").ToString
                    .vJobTitle = dataReader.Item("jobTitle").ToString
                    .vPhoneNo = dataReader.Item("phoneNo").ToString
                    .vStreetNumber = dataReader.Item("streetNumber").ToString
                    .vStreetName = dataReader.Item("streetName").ToString
                    .vAddress = dataReader.Item("address").ToString
                    .vCity = dataReader.Item("city").ToString
                    .vState = dataReader.Item("state").ToString
                    .vZip = dataReader.Item("zip").ToString
                    ' These columns are assigned without valDB. If a target property's type cannot
                    ' hold DBNull, a null in any of them throws, and the outer Catch replaces the
                    ' whole list with an empty one.
                    .vStartDate = dataReader.Item("startDate")
                    .vEndDate = dataReader.Item("endDate")
                    .vDoRemoveLock = dataReader.Item("doRemoveLock")
                    .vDoCreatedNewOrder = dataReader.Item("doCreateNewOrder")
                    .vDoCashier = dataReader.Item("doCashier")
                    .vDoMgm = dataReader.Item("doMgm")
                    .vDoViewDailySummary = dataReader.Item("doViewDailySummary")
                    .vDoSplit = dataReader.Item("doSplit")
                    .vDoCash = dataReader.Item("doCash")
                    .vDoGift = dataReader.Item("doGift")
                    .vDoCreditCard = dataReader.Item("doCreditCard")
                    .vDoCloseOut = dataReader.Item("doCloseOut")
                    .vDoOtherCard = dataReader.Item("doOtherCard")
                    .vDoModifyOtherOrder = dataReader.Item("doModifyOtherOrder")
                    .vDoDiscount = dataReader.Item("doDiscount")
                    .vDoChangePriceDown = dataReader.Item("doChangePriceDown")
                    .vDoVoidOrder = dataReader.Item("doVoidOrder")
                    .vDoOpenCloseOrder = dataReader.Item("doOpenCloseOrder")
                    .vDoMiscPayment = dataReader.Item("doMiscPayment")
                    .vHourRate = dataReader.Item("hourRate")
                    .vOverTimeHourRate = dataReader.Item("overTimeHourRate")
                    .vShiftID = dataReader.Item("shiftID").ToString
                    .vFingerPrint = dataReader.Item("fingerPrint").ToString
                    ' The valDB result is compared with 0, so any nonzero stored value becomes
                    ' True.
                    .vDoViewReport = valDB(dataReader.Item("doViewReport"), 0) <> 0
                    .vDoBoss = valDB(dataReader.Item("doBoss"), 0) <> 0
                    .vDoRePrint = valDB(dataReader.Item("doRePrint"), 0) <> 0
                    ' Any error reading lastUpdateTime is swallowed, so vLastUpdateTime keeps its
                    ' default and the row is still added to the list.
                    Try
                        .vLastUpdateTime = dataReader.Item("lastUpdateTime")
                    Catch ex As Exception
                    End Try
                    .vDoManageEmployee = valDB(dataReader("doManageEmployee"), 0) <> 0
                    .vDoDeleteDish = valDB(dataReader.Item("doDeleteDish"), 0) <> 0
                    ' These two flags, and doTipAndServiceCh below, pass -1 instead of 0 as
                    ' valDB's second argument. If that argument is the value used for a missing
                    ' field, these flags default to True while their 0-fallback neighbours default
                    ' to False.
                    .vDoOpenCashDrawer = valDB(dataReader.Item("doOpenCashDrawer"), -1) <> 0
                    .vDoChangeTable = valDB(dataReader.Item("doChangeTable"), -1) <> 0
                    .vXmlInfo = dataReader.Item("xmlInfo").ToString

                    .vDoBackOffice = valDB(dataReader.Item("doBackOffice"), 0) <> 0
                    .vDoTipAndServiceCharge = valDB(dataReader.Item("doTipAndServiceCh"), -1) <> 0
                    .vDoNotShowOnTimeCard = valDB(dataReader.Item("doNotShowOnTimeCard"), 0) <> 0
                    .vUnActive = valDB(dataReader.Item("unActive"), 0) <> 0
                    .vAutoSignInSignOut = valDB(dataReader.Item("autoSignInSignOut"), 0) <> 0
                    .vIsUseTipCredit = valDB(dataReader.Item("isUseTipCredit"), 0) <> 0
                    .vDoNotAskReportTip = valDB(dataReader.Item("doNotAskReportTip"), 0) <> 0
                    .vDoShutOffProgram = valDB(dataReader.Item("doShutOffProgram"), 0) <> 0
                    .vDoSystemSetting = valDB(dataReader.Item("doSystemSetting"), 0) <> 0
                    ' The rates are kept as numbers rather than compared with zero. Any lunch or
                    ' dinner tip rate above zero is what put this employee in the result.
                    .vLunchHourRate = valDB(dataReader.Item("lunchHourRate"), 0)
                    .vLunchOTHourRate = valDB(dataReader.Item("LunchOTHourRate"), 0)
                    .vDinnerTipRate = valDB(dataReader.Item("dinnerTipRate"), 0)
                    .vLunchTipRate = valDB(dataReader.Item("lunchTipRate"), 0)
                End With
                ' Each row is added once it is fully filled, so the list order follows the order
                ' the reader returns rows in.
                result.Add(returnUser)

            End While
            dataReader.Close()
        Catch ex As Exception
            ' Rows already read are thrown away, so a failed query and a range with no qualifying
            ' employees both give an empty list.
            result = New List(Of userInfo)
            displayError(ex, defineVariable.errorType.sql, True, "", True)
        Finally
            If iniConState = ConnectionState.Closed Then
                connection.Close()
            End If
        End Try
        Return result
    End Function
    ''' <summary>
    ''' Returns the number of qualifying employees and the sum of their tip rates times 100, using
    ''' the same employee filter as getListWorkingEmployeeForTimeCardSession. No division is done
    ''' here. Example: lunch rates of 0.05 and 0.10 give vCount 2 and vTotalTipRate 15.
    ''' </summary>
    Public Function getAverageOfTotalTipRateForTotalWorkingEmployee(ByVal initStartTime As DateTime, ByVal initStopTime As DateTime, Optional ByVal initEmployeeID As String = "", Optional ByVal initStoreID As String = "", Optional ByVal initTimeSession As defineVariable.timeSession = defineVariable.timeSession.allDay) As returnData
        Dim connection As DbConnection
        connection = DBfactory.CreateConnection()
        connection.ConnectionString = trnConString
        Dim command As DbCommand
        command = connection.CreateCommand()
        Dim result As returnData
        result = New returnData
        command.Connection = connection
        command.CommandType = CommandType.Text
        Dim sqlStr As New StringBuilder
        ' Only the lunch session reads lunchTipRate. Every other session, including the allDay
        ' default, reads dinnerTipRate.
        If initTimeSession = defineVariable.timeSession.lunch Then
            sqlStr.AppendLine(" SELECT count (*) as countA,sum(lunchTipRate*100) as TotalTipRate FROM [employeePos].[dbo].[employeeInfo]")
        Else
            sqlStr.AppendLine(" SELECT count (*) as countA,sum(dinnerTipRate*100) as TotalTipRate FROM [employeePos].[dbo].[employeeInfo]")
        End If

        sqlStr.AppendLine(" where ID in ( ")

        sqlStr.Append("SELECT distinct [employeeID]")
        sqlStr.Append(" FROM [employeePos].[dbo].[timeCard] inner join [employeePos].[dbo].[employeeInfo] as emp")
        sqlStr.Append(" on timecard.employeeID =emp.ID ")
        ' An employee qualifies when either rate is above zero. In the lunch session, someone with
        ' lunch 0 and dinner 0.08 still adds 1 to countA but 0 to the sum. With a second employee
        ' at lunch 0.10, the result is count 2 and total 10.
        sqlStr.Append(" where signInTime between ? and ? and (emp.dinnerTipRate > 0 or emp.lunchtipRate > 0 )")
        sqlStr.AppendLine(" )")
        command.CommandText = sqlStr.ToString
        cmdParameterAdd("@signInTime", DbType.DateTime, initStartTime, command)
        cmdParameterAdd("@signInTime1", DbType.DateTime, initStopTime, command)
        Dim iniConState As ConnectionState

        iniConState = connection.State
        Dim dataReader As DbDataReader
        Try
            If connection.State = ConnectionState.Closed Then
                connection.Open()
            End If
            qualifyParameterDBCommand(command)
            dataReader = command.ExecuteReader(CommandBehavior.Default)
            ' The aggregate query returns a single row, so the loop assigns once. When no employee
            ' qualifies, COUNT gives 0 and SUM gives NULL, which goes through valDB with 0 as its
            ' second argument.
            While dataReader.Read
                result = New returnData
                result.vCount = CInt(valDB(dataReader.Item("countA"), 0))
                ' The total is passed through myMathRound with 2 as its second argument before it
                ' is stored.
                result.vTotalTipRate = myMathRound(valDB(dataReader.Item("totalTipRate"), 0), 2)

            End While
            dataReader.Close()
        Catch ex As Exception
            ' On error the caller gets a new returnData, with vCount and vTotalTipRate at their
            ' defaults.
            result = New returnData
            displayError(ex, defineVariable.errorType.sql, True, "", True)
        Finally
            If iniConState = ConnectionState.Closed Then
                connection.Close()
            End If
        End Try
        Return result
    End Function
    ''' <summary>
    ''' Sums extraTip.tip over an inclusive transactionTime range. Each optional filter is applied
    ''' only when its argument differs from its default: "" for strings, False for the card flag, -1
    ''' for the terminal.
    ''' </summary>
    Public Function getTotalExtraTipWorkingEmployee(ByVal initStartTime As DateTime, ByVal initStopTime As DateTime, Optional ByVal initPaymentType As String = "", Optional ByVal initIsCreditCardTip As Boolean = False, Optional ByVal initTerminalNo As Integer = -1, Optional ByVal initEmployeeID As String = "", Optional ByVal initStoreID As String = "") As Double
        Dim connection As DbConnection
        connection = DBfactory.CreateConnection()
        connection.ConnectionString = trnConString
        Dim command As DbCommand
        command = connection.CreateCommand()
        Dim result As Double
        Dim sqlStr As New StringBuilder
        result = 0
        command.Connection = connection
        command.CommandType = CommandType.Text
        ' The time-range parameters are added right away, before any optional filter, because
        ' their placeholders come first in the text.
        sqlStr.Append("SELECT sum([tip]) as tip FROM [extraTip] where transactionTime between  ? and  ? ")
        cmdParameterAdd("@transactionTime", DbType.DateTime, initStartTime, command)
        cmdParameterAdd("@transactionTime1", DbType.DateTime, initStopTime, command)
        ' This filter and the card filter below are joined with AND. initPaymentType "Cash" with
        ' initIsCreditCardTip True matches no rows: SUM is NULL and the result is 0.
        If initPaymentType <> "" Then
            sqlStr.AppendLine(" and paymentType = ? ")
            cmdParameterAdd("@paymentType", DbType.String, initPaymentType, command)
        End If
        If initIsCreditCardTip Then
            ' Only these five card names count as credit card tips, and the parameters below are
            ' added in the same order as the five placeholders.
            sqlStr.AppendLine(" and (paymentType = ? or paymentType = ? or paymentType = ? or paymentType = ? or paymentType = ?) ")
            cmdParameterAdd("@paymentType2", DbType.String, "Amex", command)
            cmdParameterAdd("@paymentType3", DbType.String, "Visa", command)
            cmdParameterAdd("@paymentType4", DbType.String, "MasterCard", command)
            cmdParameterAdd("@paymentType5", DbType.String, "Discover", command)
            cmdParameterAdd("@paymentType6", DbType.String, "OtherCreditCard", command)
        End If
        ' Because -1 means "no terminal filter", terminal number -1 itself cannot be selected.
        If initTerminalNo <> -1 Then
            sqlStr.Append(" and terminalNo = ? ")
            cmdParameterAdd("@terminalNo", DbType.Int32, initTerminalNo, command)
        End If
        If initEmployeeID <> "" Then
            ' Filters on the employee recorded as giving the tip, tipByEmployeeID, not on the time
            ' card.
            sqlStr.Append(" and tipByEmployeeID = ? ")
            cmdParameterAdd("@tipByEmployeeID", DbType.String, initEmployeeID, command)
        End If

        If initStoreID <> "" Then
            sqlStr.Append(" and storeID = ? ")
            cmdParameterAdd("@storeID", DbType.String, initStoreID, command)
        End If
        ' CommandText is set only after every conditional append, because the final text depends
        ' on which filters were added.
        command.CommandText = sqlStr.ToString
        Dim iniConState As ConnectionState

        iniConState = connection.State
        Dim dataReader As DbDataReader
        Try
            If connection.State = ConnectionState.Closed Then
                connection.Open()
            End If
            qualifyParameterDBCommand(command)
            dataReader = command.ExecuteReader(CommandBehavior.Default)
            While dataReader.Read
                ' SUM returns one row, and that row is NULL when nothing matches, so valDB gets 0
                ' as its second argument before myMathRound.
                result = myMathRound(valDB(dataReader.Item("tip"), 0), 2)

            End While
            dataReader.Close()
        Catch ex As Exception
            ' A failed query returns 0, the same value as a range with no tips.
            result = 0
            displayError(ex, defineVariable.errorType.sql, True, "", True)
        Finally
            If iniConState = ConnectionState.Closed Then
                connection.Close()
            End If
        End Try
        Return result
    End Function
    ''' <summary>
    ''' Inserts one giftCardTranPos row built from initGiftCardTran. Returns True only when the
    ''' statement runs without error and reports at least one affected row.
    ''' </summary>
    Public Function addGiftCardTransactionOnly(ByVal initGiftCardTran As giftCardTran) As Boolean
        Dim connection As DbConnection
        connection = DBfactory.CreateConnection()
        ' Uses the gift card connection string rather than trnConString, unlike the tip queries
        ' above.
        connection.ConnectionString = gftConString
        Dim command As DbCommand
        command = connection.CreateCommand()
        Dim sqlStr As StringBuilder
        sqlStr = New StringBuilder
        command.Connection = connection
        command.CommandType = CommandType.Text
        ' isFailed starts False and is set only by a row count of 0 or by an exception.
        Dim isFailed As Boolean
        Dim iniConState As ConnectionState

        iniConState = connection.State
        Try
            If (connection.State = ConnectionState.Closed) Then
                connection.Open()
            End If

            sqlStr = New StringBuilder
            ' Clearing leaves the command with only the 22 parameters added below, one per
            ' placeholder.
            command.Parameters.Clear()
            sqlStr.Append("INSERT INTO [giftCardPos].[dbo].[giftCardTranPos]")
            sqlStr.Append(" ([ID],[giftCardID],[orderID],[purchaseAmount]")
            sqlStr.Append(" ,[invoiceTime],[remark],[tranAction]")
            sqlStr.Append(" ,[operatorByName],[operatorByID],[terminal]")
            sqlStr.Append(" ,[storeID],[ip],[paymentType],[GiftInvoiceNo]")
            sqlStr.Append(" ,[orderInvoiceNo],[type],[lastUpdateTime],[tipAmount],[discountAmount],[finalReceivedAmount],[changeAmount],[paidAmount])")
            ' The 22 placeholders are filled in column-list order, so adding a column means adding
            ' a matching placeholder and a cmdParameterAdd call in the same position.
            sqlStr.Append("  VALUES ( ?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?)") '22 values
            command.CommandText = sqlStr.ToString
            With initGiftCardTran
                cmdParameterAdd("@ID", DbType.String, .vID, command)
                cmdParameterAdd("@giftCardID", DbType.String, .vGiftCardID, command)
                cmdParameterAdd("@orderID", DbType.String, .vOrderID, command)
                cmdParameterAdd("@purchaseAmount", DbType.Double, .vPurchaseAmount, command)
                cmdParameterAdd("@invoiceTime", DbType.DateTime, .vInvoiceTime, command)
                cmdParameterAdd("@remark", DbType.String, .vRemark, command)
                cmdParameterAdd("@tranAction", DbType.String, .vTranAction, command)
                cmdParameterAdd("@operatorByName", DbType.String, .vOperatorByName, command)
                cmdParameterAdd("@operatorByID", DbType.String, .vOperatorById, command)
                cmdParameterAdd("@terminal", DbType.Int32, .vTerminal, command)
                cmdParameterAdd("@storeID", DbType.String, .vStoreID, command)
                cmdParameterAdd("@ip", DbType.String, .vIp, command)
                cmdParameterAdd("@paymentType", DbType.String, .vPaymentType, command)
                ' The two invoice numbers are bound as Double, not as String or Int32.
                cmdParameterAdd("@GiftInvoiceNo", DbType.Double, .vGiftInvoiceNo, command)
                cmdParameterAdd("@orderInvoiceNo", DbType.Double, .vOrderInvoiceNo, command)
                cmdParameterAdd("@type", DbType.Int32, .vType, command)
                ' lastUpdateTime is stamped with the local clock when the insert runs. It is not
                ' taken from initGiftCardTran.
                cmdParameterAdd("@lastUpdateTime", DbType.DateTime, Date.Now, command)
                cmdParameterAdd("@tipAmount", DbType.Double, .vTipAmount, command)
                cmdParameterAdd("@discountAmount", DbType.Double, .vDiscountAmount, command)
                cmdParameterAdd("@finalReceivedAmount", DbType.Double, .vFinalReceivedAmount, command)
                cmdParameterAdd("@changeAmount", DbType.Double, .vChangeAmount, command)
                cmdParameterAdd("@paidAmount", DbType.Double, .vPaidAmount, command)
            End With
            qualifyParameterDBCommand(command)
            ' A statement that runs but affects zero rows counts as failure, the same as an
            ' exception.
            If command.ExecuteNonQuery = 0 Then isFailed = True
        Catch ex As Exception
            isFailed = True
            displayError(ex, defineVariable.errorType.sql, True, "", True)
        Finally
            If iniConState = ConnectionState.Closed Then
                connection.Close()
            End If
        End Try
        ' The result is True unless isFailed was set by a zero row count or by the Catch block.
        If isFailed Then
            addGiftCardTransactionOnly = False
        Else
            addGiftCardTransactionOnly = True
        End If
    End Function
    ''' <summary>
    ''' Overwrites every column of the row whose ID equals initGiftCardTran.vID. Returns False on
    ''' error or when no row has that ID.
    ''' </summary>
    Public Function updateGiftCardTransactionOnly(ByVal initGiftCardTran As giftCardTran) As Boolean
        Dim connection As DbConnection
        connection = DBfactory.CreateConnection()
        connection.ConnectionString = gftConString
        Dim command As DbCommand
        command = connection.CreateCommand()
        Dim sqlStr As StringBuilder
        sqlStr = New StringBuilder
        command.Connection = connection
        command.CommandType = CommandType.Text
        Dim isFailed As Boolean
        Dim iniConState As ConnectionState

        iniConState = connection.State
        Try
            If (connection.State = ConnectionState.Closed) Then
                connection.Open()
            End If


            sqlStr = New StringBuilder
            command.Parameters.Clear()
            ' The SET list follows the insert's column order, minus ID, which moves to the WHERE
            ' clause.
            sqlStr.AppendLine(" UPDATE [dbo].[giftCardTranPos]")
            sqlStr.AppendLine(" SET [giftCardID] = ?")
            sqlStr.AppendLine(" ,[orderID] = ?")
            sqlStr.AppendLine(" ,[purchaseAmount] = ?")
            sqlStr.AppendLine(" ,[invoiceTime] = ?")
            sqlStr.AppendLine(" ,[remark] = ?")
            sqlStr.AppendLine(" ,[tranAction] = ?")
            sqlStr.AppendLine(" ,[operatorByName] = ?")
            sqlStr.AppendLine(" ,[operatorByID] = ?")
            sqlStr.AppendLine(" ,[terminal] = ?")
            sqlStr.AppendLine(" ,[storeID] = ?")
            sqlStr.AppendLine(" ,[ip] = ?")
            sqlStr.AppendLine(" ,[paymentType] = ?")
            sqlStr.AppendLine(" ,[GiftInvoiceNo] = ?")
            sqlStr.AppendLine(" ,[orderInvoiceNo] = ?")
            sqlStr.AppendLine(" ,[type] = ?")
            sqlStr.AppendLine(" ,[lastUpdateTime] = ?")
            sqlStr.AppendLine(" ,[tipAmount] = ?")
            sqlStr.AppendLine(" ,[discountAmount] = ?")
            sqlStr.AppendLine(" ,[finalReceivedAmount] = ?")
            sqlStr.AppendLine(" ,[changeAmount] = ?")
            sqlStr.AppendLine(" ,[paidAmount] = ?")
            ' The ID placeholder is last, so its parameter must be added after all 21 SET
            ' parameters. Moving it earlier would shift every value into the wrong column.
            sqlStr.AppendLine(" WHERE ID = ?")

            command.CommandText = sqlStr.ToString
            With initGiftCardTran

                cmdParameterAdd("@giftCardID", DbType.String, .vGiftCardID, command)
                cmdParameterAdd("@orderID", DbType.String, .vOrderID, command)
                cmdParameterAdd("@purchaseAmount", DbType.Double, .vPurchaseAmount, command)
                cmdParameterAdd("@invoiceTime", DbType.DateTime, .vInvoiceTime, command)
                cmdParameterAdd("@remark", DbType.String, .vRemark, command)
                cmdParameterAdd("@tranAction", DbType.String, .vTranAction, command)
                cmdParameterAdd("@operatorByName", DbType.String, .vOperatorByName, command)
                cmdParameterAdd("@operatorByID", DbType.String, .vOperatorById, command)
                cmdParameterAdd("@terminal", DbType.Int32, .vTerminal, command)
                cmdParameterAdd("@storeID", DbType.String, .vStoreID, command)
                cmdParameterAdd("@ip", DbType.String, .vIp, command)
                cmdParameterAdd("@paymentType", DbType.String, .vPaymentType, command)
                cmdParameterAdd("@GiftInvoiceNo", DbType.Double, .vGiftInvoiceNo, command)
                cmdParameterAdd("@orderInvoiceNo", DbType.Double, .vOrderInvoiceNo, command)
                cmdParameterAdd("@type", DbType.Int32, .vType, command)
                ' Each update restamps lastUpdateTime with the current local time.
                cmdParameterAdd("@lastUpdateTime", DbType.DateTime, Date.Now, command)
                cmdParameterAdd("@tipAmount", DbType.Double, .vTipAmount, command)
                cmdParameterAdd("@discountAmount", DbType.Double, .vDiscountAmount, command)
                cmdParameterAdd("@finalReceivedAmount", DbType.Double, .vFinalReceivedAmount, command)
                cmdParameterAdd("@changeAmount", DbType.Double, .vChangeAmount, command)
                cmdParameterAdd("@paidAmount", DbType.Double, .vPaidAmount, command)
                cmdParameterAdd("@ID", DbType.String, .vID, command)
            End With

            qualifyParameterDBCommand(command)
            ' Zero affected rows means no row had that ID, and the method returns False.
            If command.ExecuteNonQuery = 0 Then isFailed = True
        Catch ex As Exception
            isFailed = True
            displayError(ex, defineVariable.errorType.sql, True, "", True)
        Finally
            If iniConState = ConnectionState.Closed Then
                connection.Close()
            End If
        End Try
        If isFailed Then
            updateGiftCardTransactionOnly = False
        Else
            updateGiftCardTransactionOnly = True
        End If
    End Function
    ''' <summary>
    ''' Deletes the giftCardTranPos row with ID initID. Returns False on error or when no row
    ''' matched, so deleting an ID that is already gone returns False.
    ''' </summary>
    Public Function deleteGiftCardTransactionOnly(ByVal initID As String) As Boolean
        Dim connection As DbConnection
        connection = DBfactory.CreateConnection()
        connection.ConnectionString = gftConString
        Dim command As DbCommand
        command = connection.CreateCommand()
        Dim sqlStr As StringBuilder
        sqlStr = New StringBuilder
        command.Connection = connection
        command.CommandType = CommandType.Text
        Dim isFailed As Boolean
        Dim iniConState As ConnectionState

        iniConState = connection.State
        Try
            If (connection.State = ConnectionState.Closed) Then
                connection.Open()
            End If

            sqlStr = New StringBuilder
            command.Parameters.Clear()
            ' The DELETE has one placeholder, filled by the single @ID parameter added two lines
            ' below.
            sqlStr.AppendLine(" DELETE FROM [dbo].[giftCardTranPos] where ID = ?")
            command.CommandText = sqlStr.ToString
            cmdParameterAdd("@ID", DbType.String, initID, command)
            qualifyParameterDBCommand(command)
            ' As in the insert and update, a zero row count is treated as failure even though no
            ' exception occurred.
            If command.ExecuteNonQuery = 0 Then isFailed = True
        Catch ex As Exception
            isFailed = True
            displayError(ex, defineVariable.errorType.sql, True, "", True)
        Finally
            If iniConState = ConnectionState.Closed Then
                connection.Close()
            End If
        End Try
        If isFailed Then
            deleteGiftCardTransactionOnly = False
        Else
            deleteGiftCardTransactionOnly = True
        End If
    End Function
End Class

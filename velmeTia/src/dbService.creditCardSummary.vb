' Reads the creditCardTran table to produce the next sequence number for the open batch,
' per-card-type and overall totals, full transaction rows, and the list of servers with open-batch
' activity. Every method follows the same path: it creates its own connection from DBfactory with
' trnConString, builds SQL text with ? placeholders, and adds parameters in the same order as
' those placeholders. It then opens the connection if needed, calls qualifyParameterDBCommand
' before executing, and maps each row into creditCardTran or returnData objects. Failures go to
' displayError and the method returns an empty or default result instead of throwing. The only
' state shared across calls is globleErrorMessage, which getAllCreditCardTran resets and sets.
Imports System.Text
Imports Newtonsoft.Json
Partial Public Class dbService

    ''' <summary>
    ''' Returns the next creditSeq for the open batch, which is the highest stored creditSeq among
    ''' rows with isBatchClose = False, plus one. A return of 0 means the query failed. Callers must
    ''' treat 0 as an error rather than as a sequence number.
    ''' </summary>
    Public Function getCreditCardSeq() As Double
        Dim returnNo As Double
        Dim falseCount As Double

        Dim conTrn As Common.DbConnection = DBfactory.CreateConnection()
        conTrn.ConnectionString = trnConString

        Dim cmdTrn As Common.DbCommand = conTrn.CreateCommand()

        Dim readData As Common.DbDataReader
        cmdTrn.Connection = conTrn
        cmdTrn.CommandType = CommandType.Text
        cmdTrn.CommandTimeout = 60
        ' MAX over no matching rows still yields one row whose value is NULL, so the loop below
        ' runs once even when the open batch is empty.
        cmdTrn.CommandText = "SELECT max([creditSeq]) as creditSeq FROM [transactionPos].[dbo].[creditCardTran] where isBatchClose = ?"

        cmdParameterAdd("@isBatchClose", DbType.Boolean, False, cmdTrn)

        Dim previousConnectionState As ConnectionState = conTrn.State

        Try
            If conTrn.State = ConnectionState.Closed Then
                conTrn.Open()
            End If

            qualifyParameterDBCommand(cmdTrn)

            readData = cmdTrn.ExecuteReader(CommandBehavior.Default)
            While readData.Read
                ' A NULL maximum means no open-batch rows exist, so the count restarts and the
                ' method returns 1.
                If IsDBNull(readData("creditSeq")) Then
                    falseCount = 0
                Else
                    falseCount = CType(readData("creditSeq"), Double)
                End If
            End While
            readData.Close()
        Catch ex As Exception
            ' -1 marks a failed query for the branch after the Try, which turns it into a return
            ' value of 0.
            falseCount = -1
            displayError(ex, defineVariable.errorType.sql, False, "", True)
        Finally
            ' The connection is closed here only if this method found it closed and opened it, so
            ' a connection that was already open stays open.
            If previousConnectionState = ConnectionState.Closed Then
                conTrn.Close()
            End If
        End Try

        ' For example, a stored maximum of 41 gives 42, and an empty batch gives 0 + 1 = 1. A
        ' negative value other than -1 matches neither branch, so returnNo stays at its initial 0.
        If falseCount >= 0 Then
            returnNo = CInt(falseCount) + 1
        ElseIf falseCount = -1 Then
            returnNo = 0
        End If


        Return returnNo


    End Function

    ''' <summary>
    ''' Groups transactions inside a time window by accountCardType and returns one returnData per
    ''' card type with its row count, amount total and tip total. Voids and returns are left out.
    ''' When initServerID is not empty, only that server's rows are counted.
    ''' </summary>
    Public Function getTotalCreditCardCardTypeTransaction(ByVal initStartTime As Date, ByVal initStopTime As Date, Optional ByVal _
                                                           initServerID As String = "") As List(Of returnData)

        Dim conTran As Common.DbConnection = DBfactory.CreateConnection()
        conTran.ConnectionString = trnConString
        Dim cmdTrn As Common.DbCommand = conTran.CreateCommand()
        Dim tmpTran As New creditCardTran
        Dim readData As Common.DbDataReader
        Dim tmpListRecord As New returnData
        Dim tmpList As New List(Of returnData)
        Dim sb As New StringBuilder()

        cmdTrn.Connection = conTran
        cmdTrn.CommandType = CommandType.Text
        sb.Append("SELECT  count(*) as countA,accountCardType,sum([amountTotal]) as amountTotal,sum([amountTip]) as amountTip FROM [transactionPos].[dbo].[creditCardTran]")
        ' BETWEEN includes both initStartTime and initStopTime. The four parameters that follow
        ' must stay in the same order as these four placeholders.
        sb.Append(" where transactionTime between ? and  ?  and transactionType <> ? and transactionType <> ? ")
        cmdParameterAdd("@transactionTime", DbType.DateTime, initStartTime, cmdTrn)
        cmdParameterAdd("@transactionTime1", DbType.DateTime, initStopTime, cmdTrn)
        cmdParameterAdd("@transactionType", DbType.String, tranTypeCreditVoid, cmdTrn)
        cmdParameterAdd("@transactionType2", DbType.String, tranTypeCreditReturn, cmdTrn)
        ' The server filter is appended before GROUP BY, and its parameter is added last, matching
        ' the position of its placeholder.
        If initServerID <> "" Then
            sb.Append(" and serverID = ?")
            cmdParameterAdd("@serverID", DbType.String, initServerID, cmdTrn)
        End If
        ' For example, two Visa rows with totals 10 and 15 and tips 1 and 2 become one record with
        ' vCount 2, vTotal 25 and vTip 3.
        sb.Append(" group by accountCardType")

        cmdTrn.CommandText = sb.ToString
        Dim previousConnectionState As ConnectionState = conTran.State
        Try
            If conTran.State = ConnectionState.Closed Then
                conTran.Open()
            End If

            qualifyParameterDBCommand(cmdTrn)

            readData = cmdTrn.ExecuteReader(CommandBehavior.Default)
            While readData.Read
                ' A new record is created for each row. Reusing one instance would make every list
                ' entry point to the same object, holding only the last row's values.
                tmpListRecord = New returnData
                tmpListRecord.vPaymentType = readData("accountCardType").ToString
                tmpListRecord.vTip = valDB(readData("amountTip"), 0)
                tmpListRecord.vTotal = valDB(readData("amountTotal"), 0)
                tmpListRecord.vCount = valDB(readData("countA"), 0)

                tmpList.Add(tmpListRecord)
            End While
            readData.Close()
        Catch ex As Exception
            ' Any rows already read are discarded, so a failure yields an empty list rather than a
            ' partial one.
            tmpList = New List(Of returnData)
            displayError(ex, defineVariable.errorType.sql, True, "", True)
        Finally
            If previousConnectionState = ConnectionState.Closed Then
                conTran.Close()
            End If
        End Try


        Return tmpList
    End Function

    ''' <summary>
    ''' Uses the same per-card-type grouping as getTotalCreditCardCardTypeTransaction, but selects
    ''' rows still in the open batch (isBatchClose = False) instead of rows inside a time window.
    ''' </summary>
    Public Function getOpenBatchTotalCreditCardCardTypeTransaction(Optional ByVal _
                                                           initServerID As String = "") As List(Of returnData)

        Dim conTran As Common.DbConnection = DBfactory.CreateConnection()
        conTran.ConnectionString = trnConString
        Dim cmdTrn As Common.DbCommand = conTran.CreateCommand()
        Dim tmpTran As New creditCardTran
        Dim readData As Common.DbDataReader
        Dim tmpListRecord As New returnData
        Dim tmpList As New List(Of returnData)
        Dim sb As New StringBuilder()

        cmdTrn.Connection = conTran
        cmdTrn.CommandType = CommandType.Text
        sb.Append("SELECT  count(*) as countA,accountCardType,sum([amountTotal]) as amountTotal,sum([amountTip]) as amountTip FROM [transactionPos].[dbo].[creditCardTran]")
        ' The batch flag takes the place of the time range. The three parameters below follow the
        ' placeholder order: flag, void type, return type.
        sb.Append(" where isBatchClose= ? and transactionType <> ? and transactionType <> ? ")
        cmdParameterAdd("@isBatchClose", DbType.Boolean, False, cmdTrn)
        cmdParameterAdd("@transactionType", DbType.String, tranTypeCreditVoid, cmdTrn)
        cmdParameterAdd("@transactionType1", DbType.String, tranTypeCreditReturn, cmdTrn)

        If initServerID <> "" Then
            sb.Append(" and serverID = ?")
            cmdParameterAdd("@serverID", DbType.String, initServerID, cmdTrn)
        End If
        sb.Append(" group by accountCardType")

        cmdTrn.CommandText = sb.ToString
        Dim previousConnectionState As ConnectionState = conTran.State
        Try
            If conTran.State = ConnectionState.Closed Then
                conTran.Open()
            End If

            qualifyParameterDBCommand(cmdTrn)

            readData = cmdTrn.ExecuteReader(CommandBehavior.Default)
            While readData.Read
                tmpListRecord = New returnData
                tmpListRecord.vPaymentType = readData("accountCardType").ToString
                tmpListRecord.vTip = valDB(readData("amountTip"), 0)
                tmpListRecord.vTotal = valDB(readData("amountTotal"), 0)
                tmpListRecord.vCount = valDB(readData("countA"), 0)
                tmpList.Add(tmpListRecord)
            End While
            readData.Close()
        Catch ex As Exception
            tmpList = New List(Of returnData)
            displayError(ex, defineVariable.errorType.sql, True, "", True)
        Finally
            If previousConnectionState = ConnectionState.Closed Then
                conTran.Close()
            End If
        End Try
        Return tmpList
    End Function

    ''' <summary>
    ''' Returns full transaction rows in one of two modes. When initOrderID is given, it returns
    ''' every row for that order, whether its batch is open or closed, in no particular order.
    ''' Otherwise it returns open-batch rows sorted by creditSeq. An initTerminalNo other than -1
    ''' narrows either mode to one terminal.
    ''' </summary>
    Public Function getAllCreditCardTran(Optional ByVal initOrderID As String = "", Optional ByVal _
                                         initTerminalNo As Integer = -1) As List(Of creditCardTran)
        Dim conTran As Common.DbConnection = DBfactory.CreateConnection()
        conTran.ConnectionString = trnConString
        Dim cmdTrn As Common.DbCommand = conTran.CreateCommand()
        Dim readTran As Common.DbDataReader
        Dim tmpTran As New creditCardTran
        Dim strSql As New StringBuilder()
        Dim tmpList As New List(Of creditCardTran)

        ' The message is cleared first so a caller can tell, after the call, whether this query
        ' failed. An empty list alone does not show that.
        globleErrorMessage = ""

        cmdTrn.Connection = conTran
        cmdTrn.CommandType = CommandType.Text
        ' The order mode has no batch filter and no ORDER BY, so closed-batch rows for the order
        ' are included.
        If initOrderID <> "" Then
            strSql.Append("SELECT *  FROM [transactionPos].[dbo].[creditCardTran] where orderID = ?")
            cmdParameterAdd("@orderID", DbType.String, initOrderID, cmdTrn)
            If initTerminalNo <> -1 Then
                strSql.Append(" and terminalNo = ? ")
                cmdParameterAdd("@terminalNo", DbType.Int32, initTerminalNo, cmdTrn)
            End If
            cmdTrn.CommandText = strSql.ToString
        Else
            ' Only rows whose batch has not been closed are read in this mode.
            strSql.Append("SELECT *  FROM [transactionPos].[dbo].[creditCardTran] where isBatchClose = ? ")
            cmdParameterAdd("@isBatchClose", DbType.Boolean, False, cmdTrn)
            If initTerminalNo <> -1 Then
                strSql.Append(" and terminalNo = ? ")
                cmdParameterAdd("@terminalNo1", DbType.Int32, initTerminalNo, cmdTrn)
            End If
            ' There is no leading space here. The text relies on the fragments before it, both of
            ' which end with a space.
            strSql.Append("order by creditSeq ASC")

            cmdTrn.CommandText = strSql.ToString
        End If

        ' The captured state decides in Finally whether this method owns the close.
        Dim previousConnectionState As ConnectionState = conTran.State
        Try
            If conTran.State = ConnectionState.Closed Then
                conTran.Open()
            End If

            qualifyParameterDBCommand(cmdTrn)

            readTran = cmdTrn.ExecuteReader(CommandBehavior.Default)
            While readTran.Read
                tmpTran = New creditCardTran
                With tmpTran
                    .vAccount = readTran("account").ToString
                    .vAccountCardType = readTran("accountCardType").ToString
                    .vAmountBalance = valDB(readTran("amountBalance"), 0)
                    .vAmountTip = valDB(readTran("amountTip"), 0)
                    .vAmountTotal = valDB(readTran("amountTotal"), 0)
                    .vApprovedNum = readTran("approvedNum").ToString
                    .vBillName = readTran("billName").ToString
                    .vCreditSeq = valDB(readTran("creditSeq"), 0)
                    .vExpDate = readTran("expDate").ToString
                    .vID = readTran("ID").ToString
                    .vMaskAccount = readTran("maskAccount").ToString
                    .vOperatorName = readTran("operatorName").ToString
                    .vOrderID = readTran("orderID").ToString
                    .vOrderInvoiceNo = valDB(readTran("orderInvoiceNo"), 0)
                    .vResultMessage = readTran("resultMessage").ToString
                    .vTransactionReference = readTran("transactionReference").ToString
                    .vTransactionType = readTran("transactionType").ToString
                    .vUniqueTranSID = readTran("uniqueTranSID").ToString
                    .vTransactionTime = CType(readTran("transactionTime"), Date)
                    .vInitialOrderByID = readTran("initialOrderByID").ToString
                    .vInitialOrderByName = readTran("initialOrderByName").ToString
                    .vTypeGroup = readTran("typeGroup").ToString
                    .vTableName = readTran("tableName").ToString
                    .vXmlTran = readTran("xmlTran").ToString
                    ' A NULL closeBatchDate fails the cast. The exception is swallowed so the row
                    ' is still added, and vcloseBatchDate keeps the value a new creditCardTran
                    ' starts with.
                    Try
                        .vcloseBatchDate = CType(readTran("closeBatchDate"), Date)
                    Catch ex As Exception
                        'closeBatchDate return DBNull
                    End Try

                    ' Any non-zero isSwipe value counts as swiped. Only 0, or a value valDB
                    ' resolves to its 0 default, gives False.
                    .vIsSwipe = If(valDB(readTran("isSwipe"), 0) = 0, False, True)
                    .vTableGroupID = readTran("tableGroupID").ToString
                    .vTableGroupName = readTran("tableGroupName").ToString
                    .vServerID = readTran("serverID").ToString
                    .vPaymentType = readTran("paymentType").ToString
                    .vResultResponse = readTran("resultResponse").ToString
                    .vRemark = readTran("remark").ToString
                    .vDiscount = valDB(readTran("discount"), 0)

                    .vGiftCardTranID = readTran("giftCardTranID").ToString
                    .vAuthorizationMode = readTran("authorizationMode").ToString
                    .vAID = readTran("AID").ToString
                    .vTVR = readTran("TVR").ToString
                    .vIAD = readTran("IAD").ToString
                    .vTSI = readTran("TSI").ToString
                    .vARC = readTran("ARC").ToString
                    .vCardHolderVerificationMethod = readTran("CardHolderVerificationMethod").ToString
                    .vSignature = readTran("signature").ToString
                    ' -1 is passed as the default here, the same value the parameter uses to mean
                    ' "no terminal filter".
                    .vTerminalNo = valDB(readTran("terminalNo"), -1)

                    .vTC = readTran("TC").ToString
                    .vATC = readTran("ATC").ToString
                    .vAPPLAB = readTran("APPLAB").ToString

                    .vHostCode = readTran("hostCode").ToString
                    .vResultCode = readTran("resultCode").ToString

                End With
                tmpList.Add(tmpTran)
            End While
            readTran.Close()
        Catch ex As Exception
            ' "Error" is the signal callers can check in globleErrorMessage, since the returned
            ' list is replaced with an empty one.
            globleErrorMessage = "Error"
            tmpList = New List(Of creditCardTran)
            displayError(ex, defineVariable.errorType.sql, True, "", True)
        Finally
            If previousConnectionState = ConnectionState.Closed Then
                conTran.Close()
            End If
        End Try
        Return tmpList
    End Function

    ''' <summary>
    ''' Returns the count and amount total of open-batch transactions in a single returnData.
    ''' initIsSaleOrReturn = 0 selects sales and added tips. Any other value, including the default
    ''' -1, selects returns only.
    ''' </summary>
    Public Function getAllCreditCardTranOpenBatchTotal(Optional ByVal initTerminalNo As Integer = -1, Optional ByVal _
                                         initIsSaleOrReturn As Integer = -1) As returnData
        Dim conTran As Common.DbConnection = DBfactory.CreateConnection()
        conTran.ConnectionString = trnConString
        Dim cmdTrn As Common.DbCommand = conTran.CreateCommand()
        Dim readTran As Common.DbDataReader
        Dim strSql As New StringBuilder()
        Dim returnRec As New returnData

        cmdTrn.Connection = conTran
        cmdTrn.CommandType = CommandType.Text

        ' With no GROUP BY, this aggregate returns exactly one row even when nothing matches, so
        ' the loop sets returnRec once.
        strSql.Append("SELECT count(*) as CountA , sum(amountTotal) as amountTotal  FROM [transactionPos].[dbo].[creditCardTran] where isBatchClose = ? ")
        cmdParameterAdd("@isBatchClose", DbType.Boolean, False, cmdTrn)
        ' The parameters in each branch fill that branch's placeholders in order. The terminal
        ' parameter is added after them because its placeholder comes last.
        If initIsSaleOrReturn = 0 Then
            strSql.Append(" and ( transactionType = ? or transactionType = ? ) ")
            cmdParameterAdd("@transactionType", DbType.String, tranTypeCreditSale, cmdTrn)
            cmdParameterAdd("@transactionType1", DbType.String, tranTypeCreditAddTip, cmdTrn)
        Else
            strSql.Append(" and  transactionType = ? ")
            cmdParameterAdd("@transactionType2", DbType.String, tranTypeCreditReturn, cmdTrn)
        End If
        ' -1 skips the terminal filter and sums all terminals.
        If initTerminalNo <> -1 Then
            strSql.Append(" and terminalNo = ? ")
            cmdParameterAdd("@terminalNo", DbType.Int32, initTerminalNo, cmdTrn)
        End If
        cmdTrn.CommandText = strSql.ToString


        Dim previousConnectionState As ConnectionState = conTran.State
        Try
            If conTran.State = ConnectionState.Closed Then
                conTran.Open()
            End If

            qualifyParameterDBCommand(cmdTrn)

            readTran = cmdTrn.ExecuteReader(CommandBehavior.Default)
            While readTran.Read

                ' When nothing matches, COUNT is 0 and SUM is NULL. The total therefore goes
                ' through valDB with 0 as its default.
                returnRec.vCount = valDB(readTran("countA"), 0)
                returnRec.vTotal = valDB(readTran("amountTotal"), 0)

            End While
            readTran.Close()
        Catch ex As Exception
            ' Unlike the list methods, this one does not reset its result on error. The caller
            ' gets returnRec with whatever it held when the exception occurred.
            displayError(ex, defineVariable.errorType.sql, True, "", True)
        Finally
            If previousConnectionState = ConnectionState.Closed Then
                conTran.Close()
            End If
        End Try
        Return returnRec
    End Function

    ''' <summary>
    ''' Returns one server's open-batch transactions, leaving out voids and returns, sorted by
    ''' creditSeq. Unlike the summary methods, the serverID condition is always part of the query,
    ''' even when initServerID is left at its default.
    ''' </summary>
    Public Function getAllCreditCardTranByServerID(Optional ByVal _
                                              initServerID As String = "") As List(Of creditCardTran)
        Dim conTran As Common.DbConnection = DBfactory.CreateConnection()
        conTran.ConnectionString = trnConString
        Dim cmdTrn As Common.DbCommand = conTran.CreateCommand()
        Dim readTran As Common.DbDataReader
        Dim tmpTran As New creditCardTran
        Dim tmpList As New List(Of creditCardTran)

        cmdTrn.Connection = conTran
        cmdTrn.CommandType = CommandType.Text
        Dim strSql As New StringBuilder()

        strSql.Append("SELECT *  FROM [transactionPos].[dbo].[creditCardTran]")
        ' The four parameters below are added in the same order as these four placeholders.
        strSql.Append(" where isBatchClose= ? and transactionType <> ? and transactionType <> ? and serverID = ? ")
        cmdParameterAdd("@isBatchClose", DbType.Boolean, False, cmdTrn)
        cmdParameterAdd("@transactionType", DbType.String, tranTypeCreditVoid, cmdTrn)
        cmdParameterAdd("@transactionType1", DbType.String, tranTypeCreditReturn, cmdTrn)
        cmdParameterAdd("@serverID", DbType.String, initServerID, cmdTrn)

        strSql.Append(" order by creditSeq ASC")

        cmdTrn.CommandText = strSql.ToString
        Dim previousConnectionState As ConnectionState = conTran.State
        Try
            If conTran.State = ConnectionState.Closed Then
                conTran.Open()
            End If

            qualifyParameterDBCommand(cmdTrn)

            readTran = cmdTrn.ExecuteReader(CommandBehavior.Default)
            While readTran.Read
                tmpTran = New creditCardTran
                With tmpTran
                    .vAccount = readTran("account").ToString
                    .vAccountCardType = readTran("accountCardType").ToString
                    .vAmountBalance = valDB(readTran("amountBalance"), 0)
                    .vAmountTip = valDB(readTran("amountTip"), 0)
                    .vAmountTotal = valDB(readTran("amountTotal"), 0)
                    .vApprovedNum = readTran("approvedNum").ToString
                    .vBillName = readTran("billName").ToString
                    .vCreditSeq = valDB(readTran("creditSeq"), 0)
                    .vExpDate = readTran("expDate").ToString
                    .vID = readTran("ID").ToString
                    .vMaskAccount = readTran("maskAccount").ToString
                    .vOperatorName = readTran("operatorName").ToString
                    .vOrderID = readTran("orderID").ToString
                    .vOrderInvoiceNo = valDB(readTran("orderInvoiceNo"), 0)
                    .vResultMessage = readTran("resultMessage").ToString
                    .vTransactionReference = readTran("transactionReference").ToString
                    .vTransactionType = readTran("transactionType").ToString
                    .vUniqueTranSID = readTran("uniqueTranSID").ToString
                    .vTransactionTime = CType(readTran("transactionTime"), Date)
                    .vInitialOrderByID = readTran("initialOrderByID").ToString
                    .vInitialOrderByName = readTran("initialOrderByName").ToString
                    .vTypeGroup = readTran("typeGroup").ToString
                    .vTableName = readTran("tableName").ToString
                    .vXmlTran = readTran("xmlTran").ToString
                    Try
                        .vcloseBatchDate = CType(readTran("closeBatchDate"), Date)
                    Catch ex As Exception
                        'closeBatchDate return DBNull
                    End Try
                    .vIsSwipe = If(valDB(readTran("isSwipe"), 0) = 0, False, True)
                    .vTableGroupID = readTran("tableGroupID").ToString
                    .vTableGroupName = readTran("tableGroupName").ToString
                    .vServerID = readTran("serverID").ToString
                    .vPaymentType = readTran("paymentType").ToString
                    .vResultResponse = readTran("resultResponse").ToString
                    .vRemark = readTran("remark").ToString
                    .vDiscount = valDB(readTran("discount"), 0)

                    .vGiftCardTranID = readTran("giftCardTranID").ToString
                    .vAuthorizationMode = readTran("authorizationMode").ToString
                    .vAID = readTran("AID").ToString
                    .vTVR = readTran("TVR").ToString
                    .vIAD = readTran("IAD").ToString
                    .vTSI = readTran("TSI").ToString
                    .vARC = readTran("ARC").ToString
                    .vCardHolderVerificationMethod = readTran("CardHolderVerificationMethod").ToString
                    .vSignature = readTran("signature").ToString
                    ' This mapping stops at terminalNo. TC, ATC, APPLAB, hostCode and resultCode
                    ' are not read here, so those properties keep the values a new creditCardTran
                    ' starts with.
                    .vTerminalNo = valDB(readTran("terminalNo"), -1)

                End With
                tmpList.Add(tmpTran)
            End While
            readTran.Close()
        Catch ex As Exception
            tmpList = New List(Of creditCardTran)
            displayError(ex, defineVariable.errorType.sql, True, "", True)
        Finally
            If previousConnectionState = ConnectionState.Closed Then
                conTran.Close()
            End If
        End Try
        Return tmpList

    End Function

    ''' <summary>
    ''' Returns each distinct serverID that has open-batch transactions other than voids and
    ''' returns, sorted numerically, as strings.
    ''' </summary>
    Public Function getAllOpenBatchCreditCardServerID() As List(Of String)
        Dim conTran As Common.DbConnection = DBfactory.CreateConnection()
        conTran.ConnectionString = trnConString
        Dim cmdTrn As Common.DbCommand = conTran.CreateCommand()
        Dim readTran As Common.DbDataReader
        Dim tmpList As New List(Of String)

        cmdTrn.Connection = conTran
        cmdTrn.CommandType = CommandType.Text
        Dim strSql As New StringBuilder()

        ' Casting to int makes the sort numeric, so "9" comes before "10". If a serverID cannot be
        ' converted to int, the query raises an error and the method returns an empty list.
        strSql.Append("SELECT distinct Cast(serverID as int) as serverID  FROM [transactionPos].[dbo].[creditCardTran]")
        strSql.Append(" where isBatchClose= ? and transactionType <> ? and transactionType <> ?")
        cmdParameterAdd("@isBatchClose", DbType.Boolean, False, cmdTrn)
        cmdParameterAdd("@transactionType", DbType.String, tranTypeCreditVoid, cmdTrn)
        cmdParameterAdd("@transactionType1", DbType.String, tranTypeCreditReturn, cmdTrn)

        strSql.Append(" order by Cast(serverID as int) ASC")

        cmdTrn.CommandText = strSql.ToString
        Dim previousConnectionState As ConnectionState = conTran.State
        Try
            If conTran.State = ConnectionState.Closed Then
                conTran.Open()
            End If

            qualifyParameterDBCommand(cmdTrn)

            readTran = cmdTrn.ExecuteReader(CommandBehavior.Default)
            While readTran.Read
                ' The integer from the cast is turned back into text, so a stored value with
                ' leading zeros such as "07" comes back as "7".
                tmpList.Add(readTran("serverID").ToString)
            End While
            readTran.Close()
        Catch ex As Exception
            ' Values already collected are dropped on failure, leaving an empty list.
            tmpList = New List(Of String)
            displayError(ex, defineVariable.errorType.sql, True, "", True)
        Finally
            If previousConnectionState = ConnectionState.Closed Then
                conTran.Close()
            End If
        End Try
        Return tmpList

    End Function


    ''' <summary>
    ''' Totals the count, amount total and tip total of sale-side transactions inside a time window,
    ''' where BETWEEN includes both ends. Sale-side here means added tips, card sales, WeChat and
    ''' AliPay.
    ''' </summary>
    Public Function getAllCreditCardSummarySale(ByVal initStartTime As Date, ByVal initStopTime As Date) As returnData
        Dim conTran As Common.DbConnection = DBfactory.CreateConnection()
        conTran.ConnectionString = trnConString
        Dim cmdTrn As Common.DbCommand = conTran.CreateCommand()
        Dim readTran As Common.DbDataReader
        Dim tmpAct As New returnData
        cmdTrn.Connection = conTran
        cmdTrn.CommandType = CommandType.Text
        Dim sb As New StringBuilder

        sb.Append("SELECT count(*) as countA,sum([amountTotal]) as amountTotal,sum([amountTip]) as amountTip")
        sb.Append(" FROM [transactionPos].[dbo].[creditCardTran]")
        ' The four transaction types are joined with OR inside parentheses so that the time range
        ' applies to all of them. The parameter order below matches the placeholder order.
        sb.Append(" where transactionTime between ? and  ?  and (transactionType = ? or transactionType = ? or transactionType = ? or transactionType = ? )")
        cmdParameterAdd("@transactionTime", DbType.DateTime, initStartTime, cmdTrn)
        cmdParameterAdd("@transactionTime1", DbType.DateTime, initStopTime, cmdTrn)
        cmdParameterAdd("@transactionType", DbType.String, tranTypeCreditAddTip, cmdTrn)
        cmdParameterAdd("@transactionType2", DbType.String, tranTypeCreditSale, cmdTrn)
        cmdParameterAdd("@transactionType3", DbType.String, tranTypeWeChat, cmdTrn)
        cmdParameterAdd("@transactionType4", DbType.String, trantypeAliPay, cmdTrn)

        cmdTrn.CommandText = sb.ToString
        Dim previousConnectionState As ConnectionState = conTran.State
        Try
            If conTran.State = ConnectionState.Closed Then
                conTran.Open()
            End If

            qualifyParameterDBCommand(cmdTrn)

            readTran = cmdTrn.ExecuteReader(CommandBehavior.Default)
            While readTran.Read
                ' The aggregate yields one row, so this record is built once. When nothing
                ' matches, the count is 0 and the sums come through valDB with 0 as the default.
                tmpAct = New returnData
                tmpAct.vTip = valDB(readTran("amountTip"), 0)
                tmpAct.vTotal = valDB(readTran("amountTotal"), 0)
                tmpAct.vCount = valDB(readTran("countA"), 0)
            End While
            readTran.Close()
        Catch ex As Exception
            ' On failure the method returns a new, empty returnData instead of partially filled
            ' values.
            tmpAct = New returnData
            displayError(ex, defineVariable.errorType.sql, True, "", True)
        Finally
            If previousConnectionState = ConnectionState.Closed Then
                conTran.Close()
            End If
        End Try
        Return tmpAct
    End Function
    ''' <summary>
    ''' Uses the same sale-side totals as getAllCreditCardSummarySale, but over every row still in
    ''' the open batch instead of a time window.
    ''' </summary>
    Public Function getAllOpenBatchCreditCardSummarySale() As returnData
        Dim conTran As Common.DbConnection = DBfactory.CreateConnection()
        conTran.ConnectionString = trnConString
        Dim cmdTrn As Common.DbCommand = conTran.CreateCommand()
        Dim readTran As Common.DbDataReader
        Dim tmpAct As New returnData
        cmdTrn.Connection = conTran
        cmdTrn.CommandType = CommandType.Text
        Dim sb As New StringBuilder

        sb.Append("SELECT count(*) as countA,sum([amountTotal]) as amountTotal,sum([amountTip]) as amountTip")
        sb.Append(" FROM [transactionPos].[dbo].[creditCardTran]")
        ' The batch flag parameter is added first because its placeholder comes before the four
        ' transaction types.
        sb.Append(" where isBatchClose= ? and (transactionType = ? or transactionType = ? or transactionType = ? or transactionType = ? )")
        cmdParameterAdd("@isBatchClose", DbType.Boolean, False, cmdTrn)
        cmdParameterAdd("@transactionType", DbType.String, tranTypeCreditAddTip, cmdTrn)
        cmdParameterAdd("@transactionType1", DbType.String, tranTypeCreditSale, cmdTrn)
        cmdParameterAdd("@transactionType2", DbType.String, tranTypeWeChat, cmdTrn)
        cmdParameterAdd("@transactionType3", DbType.String, trantypeAliPay, cmdTrn)

        cmdTrn.CommandText = sb.ToString
        Dim previousConnectionState As ConnectionState = conTran.State
        Try
            If conTran.State = ConnectionState.Closed Then
                conTran.Open()
            End If
            qualifyParameterDBCommand(cmdTrn)
            readTran = cmdTrn.ExecuteReader(CommandBehavior.Default)
            While readTran.Read
                tmpAct = New returnData
                tmpAct.vTip = valDB(readTran("amountTip"), 0)
                tmpAct.vTotal = valDB(readTran("amountTotal"), 0)
                tmpAct.vCount = valDB(readTran("countA"), 0)
            End While
            readTran.Close()
        Catch ex As Exception
            tmpAct = New returnData
            displayError(ex, defineVariable.errorType.sql, True, "", True)
        Finally
            If previousConnectionState = ConnectionState.Closed Then
                conTran.Close()
            End If
        End Try
        Return tmpAct
    End Function

End Class

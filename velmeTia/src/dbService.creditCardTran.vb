' Reads and writes credit card transaction rows in the transactionPos database, and removes a
' whole order together with its dependent rows. Every method follows the same pattern. It creates
' its own connection from DBfactory with trnConString, builds SQL with positional ? placeholders
' and adds values through cmdParameterAdd in placeholder order. It then passes the command to
' qualifyParameterDBCommand just before executing, and closes the connection in Finally because
' the connection started out closed. Failures inside a Try go to displayError with errorType.sql
' and become a False or default return rather than an exception. Only deleteOrderDB uses a
' transaction; each credit card method runs one statement.
Imports System.Text
Imports velmeTia.defineVariable
Partial Public Class dbService


    ''' <summary>
    ''' Deletes everything stored for one order inside a single transaction, so either all seven
    ''' DELETE statements take effect or none do. It returns True after commit even when some or all
    ''' statements matched no rows, and returns False after rollback when any statement throws.
    ''' </summary>
    Public Function deleteOrderDB(ByVal initOrderID As String) As Boolean
        Dim cn As Common.DbConnection = DBfactory.CreateConnection
        cn.ConnectionString = trnConString
        Dim cmd As Common.DbCommand = cn.CreateCommand
        Dim trans As Common.DbTransaction
        Dim sqlStr As New StringBuilder
        cmd.Connection = cn
        cmd.CommandType = CommandType.Text
        ' A timeout of 0 removes the command time limit, so a slow delete waits instead of failing
        ' partway.
        cmd.CommandTimeout = 0
        ' The state is read from a connection that was just created, so it is Closed here, and the
        ' Finally block closes the connection this method opened.
        Dim vConnectionState As ConnectionState = cn.State
        If cn.State = ConnectionState.Closed Then
            cn.Open()
        End If
        ' Open and BeginTransaction run before the Try, so a failure here is neither rolled back
        ' nor passed to displayError; it reaches the caller as an exception instead of a False
        ' return.
        trans = cn.BeginTransaction()
        cmd.Transaction = trans
        Try
            ' The same command object is reused for every statement, so parameters are cleared
            ' first; each statement has exactly one ? placeholder and must carry exactly one
            ' value.
            cmd.Parameters.Clear()
            sqlStr = New StringBuilder
            sqlStr.Append("DELETE FROM [transactionPos].[dbo].[tableStatus] where orderID = ?")
            cmdParameterAdd("@orderID", DbType.String, initOrderID, cmd)
            cmd.CommandText = sqlStr.ToString
            ' Called after CommandText and the parameter are set and before execution, the same
            ' order used for every statement in this file.
            qualifyParameterDBCommand(cmd)
            cmd.ExecuteNonQuery()
            cmd.Parameters.Clear()
            sqlStr = New StringBuilder
            sqlStr.Append("DELETE FROM [transactionPos].[dbo].[orderLock] ")
            sqlStr.Append(" where orderID = ?")
            cmdParameterAdd("@orderID1", DbType.String, initOrderID, cmd)
            cmd.CommandText = sqlStr.ToString
            qualifyParameterDBCommand(cmd)
            cmd.ExecuteNonQuery()
            cmd.Parameters.Clear()
            sqlStr = New StringBuilder
            ' This must run before orderDish is deleted. The subquery finds the sub-dishes through
            ' this order's orderDish rows, so once those rows are gone it would match nothing and
            ' the sub-dish rows would stay behind.
            sqlStr.Append("DELETE FROM [transactionPos].[dbo].[orderSubDish] WHERE orderDishID in ( ")
            sqlStr.Append(" SELECT [orderDishID] FROM [transactionPos].[dbo].[orderDish]")
            sqlStr.Append(" where orderID = ? ")
            sqlStr.Append(" )")
            cmdParameterAdd("@orderID2", DbType.String, initOrderID, cmd)
            cmd.CommandText = sqlStr.ToString
            qualifyParameterDBCommand(cmd)
            cmd.ExecuteNonQuery()
            cmd.Parameters.Clear()
            sqlStr = New StringBuilder
            sqlStr.Append("DELETE FROM [transactionPos].[dbo].[orderDish] where orderID = ? ")
            cmdParameterAdd("@orderID3", DbType.String, initOrderID, cmd)
            cmd.CommandText = sqlStr.ToString
            qualifyParameterDBCommand(cmd)
            cmd.ExecuteNonQuery()
            cmd.Parameters.Clear()
            sqlStr = New StringBuilder
            sqlStr.Append("DELETE FROM [transactionPos].[dbo].[orderCustomerInfo]")
            sqlStr.Append(" where orderID = ? ")
            cmdParameterAdd("@orderID4", DbType.String, initOrderID, cmd)
            cmd.CommandText = sqlStr.ToString
            qualifyParameterDBCommand(cmd)
            cmd.ExecuteNonQuery()
            cmd.Parameters.Clear()
            sqlStr = New StringBuilder
            ' The order row is removed only after every other transactionPos row keyed by its
            ' orderID.
            sqlStr.Append("DELETE FROM [transactionPos].[dbo].[order] Where orderID = ?")
            cmdParameterAdd("@orderID5", DbType.String, initOrderID, cmd)
            cmd.CommandText = sqlStr.ToString
            qualifyParameterDBCommand(cmd)
            cmd.ExecuteNonQuery()
            cmd.Parameters.Clear()
            sqlStr = New StringBuilder
            ' The log table lives in the logPos database but is reached over the same connection
            ' and command, so it joins the same transaction and is rolled back with the rest.
            sqlStr.Append("DELETE FROM [logPos].[dbo].[orderLog] WHERE orderID = ?")
            cmdParameterAdd("@orderID6", DbType.String, initOrderID, cmd)
            cmd.CommandText = sqlStr.ToString
            qualifyParameterDBCommand(cmd)
            cmd.ExecuteNonQuery()
            trans.Commit()
            Return True
        Catch ex As Exception
            ' Rollback undoes every statement already executed in this call, including those that
            ' succeeded before the failing one.
            trans.Rollback()
            displayError(ex, errorType.sql, True, "", True)
            Return False
        Finally
            If vConnectionState = ConnectionState.Closed Then
                cn.Close()
            End If
        End Try
    End Function
    ''' <summary>
    ''' Inserts one creditCardTran row built from the fields of the given object and returns True
    ''' only when exactly one row was affected. initIsShowMsg is handed to displayError to control
    ''' whether a failure is shown; the return is False either way.
    ''' </summary>
    Public Function addNewCreditCardTran(ByVal initCreditCardTran As creditCardTran,
                                     Optional initIsShowMsg As Boolean = True) As Boolean
        Dim cn As Common.DbConnection = DBfactory.CreateConnection
        cn.ConnectionString = trnConString
        Dim cmd As Common.DbCommand = cn.CreateCommand
        Dim sqlStr As New StringBuilder
        Dim isSuccess As Boolean = False
        cmd.Connection = cn
        cmd.CommandType = CommandType.Text
        sqlStr.AppendLine(" INSERT INTO [transactionPos].[dbo].[creditCardTran]")
        sqlStr.AppendLine(" ([ID]")
        sqlStr.AppendLine(" ,[orderID]")
        sqlStr.AppendLine(" ,[maskAccount]")
        sqlStr.AppendLine(" ,[approvedNum]")
        sqlStr.AppendLine(" ,[uniqueTranSID]")
        sqlStr.AppendLine(" ,[accountCardType]")
        sqlStr.AppendLine(" ,[billName]")
        sqlStr.AppendLine(" ,[operatorName]")
        sqlStr.AppendLine(" ,[transactionType]")
        sqlStr.AppendLine(" ,[transactionReference]")
        sqlStr.AppendLine(" ,[resultMessage]")
        sqlStr.AppendLine(" ,[account]")
        sqlStr.AppendLine(" ,[expDate]")
        sqlStr.AppendLine(" ,[amountTotal]")
        sqlStr.AppendLine(" ,[amountTip]")
        sqlStr.AppendLine(" ,[amountBalance]")
        sqlStr.AppendLine(" ,[orderInvoiceNo]")
        sqlStr.AppendLine(" ,[creditSeq]")
        sqlStr.AppendLine(" ,[transactionTime]")
        sqlStr.AppendLine(" ,[initialOrderByID]")
        sqlStr.AppendLine(" ,[initialOrderByName]")
        sqlStr.AppendLine(" ,[typeGroup]")
        sqlStr.AppendLine(" ,[tableName]")
        sqlStr.AppendLine(" ,[xmlTran]")
        sqlStr.AppendLine(" ,[closeBatchDate]")
        sqlStr.AppendLine(" ,[isSwipe]")
        sqlStr.AppendLine(" ,[tableGroupName]")
        sqlStr.AppendLine(" ,[tableGroupID]")
        sqlStr.AppendLine(" ,[serverID],[paymentType],[resultResponse],[remark],[giftCardTranID],[discount],[lastUpdateTime],[storeID]")
        sqlStr.AppendLine(" ,[authorizationMode]")
        sqlStr.AppendLine(" ,[AID]")
        sqlStr.AppendLine(" ,[TVR]")
        sqlStr.AppendLine(" ,[IAD]")
        sqlStr.AppendLine(" ,[TSI]")
        sqlStr.AppendLine(" ,[ARC]")
        sqlStr.AppendLine(" ,[CardHolderVerificationMethod]")
        sqlStr.AppendLine(" ,[signature],[terminalNo],TC,ATC,APPLAB,hostCode,resultCode")
        sqlStr.AppendLine(")")
        ' The placeholders are filled by position, so the parameter calls below must follow the
        ' column list order exactly. Moving a column in one place without the other shifts every
        ' later value into the wrong column.
        sqlStr.AppendLine(" VALUES (?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?)")

        With initCreditCardTran
            ' Fifty values are added, one for each listed column, and the call order, which
            ' matches the column list, lines each value up with its placeholder.
            cmdParameterAdd("@ID", DbType.String, .vID, cmd)
            cmdParameterAdd("@orderID", DbType.String, .vOrderID, cmd)
            cmdParameterAdd("@maskAccount", DbType.String, .vMaskAccount, cmd)
            cmdParameterAdd("approvedNum", DbType.String, .vApprovedNum, cmd)
            cmdParameterAdd("@uniqueTranSID", DbType.String, .vUniqueTranSID, cmd)
            cmdParameterAdd("@accountCardType", DbType.String, .vAccountCardType, cmd)
            cmdParameterAdd("@billName", DbType.String, .vBillName, cmd)
            cmdParameterAdd("@operatorName", DbType.String, .vOperatorName, cmd)
            cmdParameterAdd("@transactionType", DbType.String, .vTransactionType, cmd)
            cmdParameterAdd("@transactionReferenc", DbType.String, .vTransactionReference, cmd)
            cmdParameterAdd("@resultMessage", DbType.String, .vResultMessage, cmd)

            cmdParameterAdd("@account", DbType.String, .vAccount, cmd)
            cmdParameterAdd("@expDate", DbType.String, .vExpDate, cmd)
            cmdParameterAdd("@amountTotal", DbType.Double, .vAmountTotal, cmd)
            cmdParameterAdd("@amountTip", DbType.Double, .vAmountTip, cmd)
            cmdParameterAdd("@amountBalance", DbType.Double, .vAmountBalance, cmd)

            cmdParameterAdd("@orderInvoiceNo", DbType.Double, .vOrderInvoiceNo, cmd)
            cmdParameterAdd("@creditSeq", DbType.Double, .vCreditSeq, cmd)
            cmdParameterAdd("@transactionTime", DbType.DateTime, .vTransactionTime, cmd)
            cmdParameterAdd("@initialOrderByID", DbType.String, .vInitialOrderByID, cmd)
            cmdParameterAdd("@initialOrderByName", DbType.String, .vInitialOrderByName, cmd)

            cmdParameterAdd("@typeGroup", DbType.String, .vTypeGroup, cmd)
            cmdParameterAdd("@tableName", DbType.String, .vTableName, cmd)
            cmdParameterAdd("@xmlTran", DbType.String, .vXmlTran, cmd)
            cmdParameterAdd("@closeBatchDate", DbType.DateTime, .vcloseBatchDate, cmd)
            ' Sent as a Boolean; getCreditCardTran reads it back as True for any non-zero stored
            ' value.
            cmdParameterAdd("@isSwipe", DbType.Boolean, .vIsSwipe, cmd)

            cmdParameterAdd("@tableGroupName", DbType.String, .vTableGroupName, cmd)
            cmdParameterAdd("@tableGroupID", DbType.String, .vTableGroupID, cmd)
            cmdParameterAdd("@serverID", DbType.String, .vServerID, cmd)
            cmdParameterAdd("@paymentType", DbType.String, .vPaymentType, cmd)
            cmdParameterAdd("@resultResponse", DbType.String, .vResultResponse, cmd)
            cmdParameterAdd("@remark", DbType.String, .vRemark, cmd)

            cmdParameterAdd("@giftCardTranID", DbType.String, .vGiftCardTranID, cmd)
            cmdParameterAdd("@discount", DbType.String, .vDiscount, cmd)
            ' lastUpdateTime ignores the object and is stamped from getServerTime while the
            ' command is built, before the connection is opened. A failure in that call therefore
            ' happens outside the Try and reaches the caller.
            cmdParameterAdd("@lastUpdateTime", DbType.DateTime, getServerTime, cmd)
            cmdParameterAdd("@storeID", DbType.String, .vStoreID, cmd)

            cmdParameterAdd("@authorizationMode", DbType.String, .vAuthorizationMode, cmd)
            cmdParameterAdd("@AID", DbType.String, .vAID, cmd)
            cmdParameterAdd("@TVR", DbType.String, .vTVR, cmd)
            cmdParameterAdd("@IAD", DbType.String, .vIAD, cmd)
            cmdParameterAdd("@TSI", DbType.String, .vTSI, cmd)
            cmdParameterAdd("@ARC", DbType.String, .vARC, cmd)
            cmdParameterAdd("@CardHolderVerificationMethod", DbType.String, .vCardHolderVerificationMethod, cmd)
            cmdParameterAdd("@signature", DbType.String, .vSignature, cmd)

            ' terminalNo is the only Int32 value here; getCreditCardTran reads it back with -1 as
            ' its default.
            cmdParameterAdd("@terminalNo", DbType.Int32, .vTerminalNo, cmd)

            cmdParameterAdd("@TC", DbType.String, .vTC, cmd)

            cmdParameterAdd("@ATC", DbType.String, .vATC, cmd)
            cmdParameterAdd("@APPLAB", DbType.String, .vAPPLAB, cmd)
            cmdParameterAdd("@hostCode", DbType.String, .vHostCode, cmd)
            cmdParameterAdd("@resultCode", DbType.String, .vResultCode, cmd)
        End With
        cmd.CommandText = sqlStr.ToString
        ' Captured before opening, so Finally closes the connection only when this method opened
        ' it.
        Dim vConnectionState As ConnectionState = cn.State

        Try
            If cn.State = ConnectionState.Closed Then
                cn.Open()
            End If

            qualifyParameterDBCommand(cmd)
            ' Any row count other than 1, including 0, is reported as failure, without an
            ' exception or a message.
            If cmd.ExecuteNonQuery = 1 Then
                isSuccess = True
            Else
                isSuccess = False
            End If
        Catch ex As Exception
            isSuccess = False
            displayError(ex, errorType.sql, initIsShowMsg, "", True)
        Finally
            If vConnectionState = ConnectionState.Closed Then
                cn.Close()
            End If
        End Try
        Return isSuccess
    End Function

    ''' <summary>
    ''' Overwrites every column of the row whose ID equals the object's vID and returns True only
    ''' when exactly one row changed. An ID that matches nothing gives 0 rows and False, with no
    ''' message shown.
    ''' </summary>
    Public Function updateCreditCardTran(ByVal initCreditCardTran As creditCardTran,
                                     Optional initIsShowMsg As Boolean = True) As Boolean
        Dim cn As Common.DbConnection = DBfactory.CreateConnection
        cn.ConnectionString = trnConString
        Dim cmd As Common.DbCommand = cn.CreateCommand
        Dim sqlStr As New StringBuilder
        Dim isSuccess As Boolean = False
        cmd.Connection = cn
        cmd.CommandType = CommandType.Text
        sqlStr.AppendLine(" UPDATE [transactionPos].[dbo].[creditCardTran]")
        sqlStr.AppendLine(" SET [orderID] = ?")
        sqlStr.AppendLine(" ,[maskAccount] = ?")
        sqlStr.AppendLine(" ,[approvedNum] = ?")
        sqlStr.AppendLine(" ,[uniqueTranSID] = ?")
        sqlStr.AppendLine(" ,[accountCardType] = ?")
        sqlStr.AppendLine(" ,[billName] = ?")
        sqlStr.AppendLine(" ,[operatorName] = ?")
        sqlStr.AppendLine(" ,[transactionType] = ?")
        sqlStr.AppendLine(" ,[transactionReference] = ?")
        sqlStr.AppendLine(" ,[resultMessage] = ?")
        sqlStr.AppendLine(" ,[account] = ?")
        sqlStr.AppendLine(" ,[expDate] = ?")
        sqlStr.AppendLine(" ,[amountTotal] = ?")
        sqlStr.AppendLine(" ,[amountTip] = ?")
        sqlStr.AppendLine(" ,[amountBalance] = ?")
        sqlStr.AppendLine(" ,[orderInvoiceNo] = ?")
        sqlStr.AppendLine(" ,[creditSeq] = ?")
        sqlStr.AppendLine(" ,[transactionTime] = ?")
        sqlStr.AppendLine(" ,[initialOrderByID] = ?")
        sqlStr.AppendLine(" ,[initialOrderByName] = ?")
        sqlStr.AppendLine(" ,[typeGroup] = ?")
        sqlStr.AppendLine(" ,[tableName] = ?")
        sqlStr.AppendLine(" ,[xmlTran] = ?")
        sqlStr.AppendLine(" ,[closeBatchDate] = ?")
        sqlStr.AppendLine(" ,[isSwipe] = ?")
        sqlStr.AppendLine(" ,[tableGroupName] = ?")
        sqlStr.AppendLine(" ,[tableGroupID] = ?")
        sqlStr.AppendLine(" ,[serverID] = ?")
        sqlStr.AppendLine(" ,[paymentType] = ?")
        sqlStr.AppendLine(" ,[resultResponse] =?")
        sqlStr.AppendLine(" ,[remark] =?")
        sqlStr.AppendLine(" ,[giftCardTranID] = ?")
        sqlStr.AppendLine(" ,[discount] = ?")
        sqlStr.AppendLine(", lastUpdateTime = ?")
        sqlStr.AppendLine(", storeID = ?")

        sqlStr.AppendLine(" ,[authorizationMode] = ?")
        sqlStr.AppendLine(" ,[AID] = ?")
        sqlStr.AppendLine(" ,[TVR] = ?")
        sqlStr.AppendLine(" ,[IAD] = ?")
        sqlStr.AppendLine(" ,[TSI] = ?")
        sqlStr.AppendLine(" ,[ARC] = ?")
        sqlStr.AppendLine(" ,[CardHolderVerificationMethod] = ?")
        sqlStr.AppendLine(" ,[signature] = ?")
        sqlStr.AppendLine(" ,[terminalNo] = ?,TC = ? ,ATC = ? ,APPLAB = ?,hostCode = ?,resultCode = ?")
        ' ID appears only in the WHERE clause, so its placeholder is the last one and its value
        ' must be added after all the SET values.
        sqlStr.AppendLine(" WHERE [ID] = ?")
        With initCreditCardTran
            cmdParameterAdd("@orderID", DbType.String, .vOrderID, cmd)
            cmdParameterAdd("@maskAccount", DbType.String, .vMaskAccount, cmd)
            cmdParameterAdd("approvedNum", DbType.String, .vApprovedNum, cmd)
            cmdParameterAdd("@uniqueTranSID", DbType.String, .vUniqueTranSID, cmd)
            cmdParameterAdd("@accountCardType", DbType.String, .vAccountCardType, cmd)
            cmdParameterAdd("@billName", DbType.String, .vBillName, cmd)
            cmdParameterAdd("@operatorName", DbType.String, .vOperatorName, cmd)
            cmdParameterAdd("@transactionType", DbType.String, .vTransactionType, cmd)
            cmdParameterAdd("@transactionReferenc", DbType.String, .vTransactionReference, cmd)
            cmdParameterAdd("@resultMessage", DbType.String, .vResultMessage, cmd)

            cmdParameterAdd("@account", DbType.String, .vAccount, cmd)
            cmdParameterAdd("@expDate", DbType.String, .vExpDate, cmd)
            cmdParameterAdd("@amountTotal", DbType.Double, .vAmountTotal, cmd)
            cmdParameterAdd("@amountTip", DbType.Double, .vAmountTip, cmd)
            cmdParameterAdd("@amountBalance", DbType.Double, .vAmountBalance, cmd)

            cmdParameterAdd("@orderInvoiceNo", DbType.Double, .vOrderInvoiceNo, cmd)
            cmdParameterAdd("@creditSeq", DbType.Double, .vCreditSeq, cmd)
            cmdParameterAdd("@transactionTime", DbType.DateTime, .vTransactionTime, cmd)
            cmdParameterAdd("@initialOrderByID", DbType.String, .vInitialOrderByID, cmd)
            cmdParameterAdd("@initialOrderByName", DbType.String, .vInitialOrderByName, cmd)

            cmdParameterAdd("@typeGroup", DbType.String, .vTypeGroup, cmd)
            cmdParameterAdd("@tableName", DbType.String, .vTableName, cmd)
            cmdParameterAdd("@xmlTran", DbType.String, .vXmlTran, cmd)
            cmdParameterAdd("@closeBatchDate", DbType.DateTime, .vcloseBatchDate, cmd)
            cmdParameterAdd("@isSwipe", DbType.Boolean, .vIsSwipe, cmd)

            cmdParameterAdd("@tableGroupName", DbType.String, .vTableGroupName, cmd)
            cmdParameterAdd("@tableGroupID", DbType.String, .vTableGroupID, cmd)
            cmdParameterAdd("@serverID", DbType.String, .vServerID, cmd)
            cmdParameterAdd("@paymentType", DbType.String, .vPaymentType, cmd)
            cmdParameterAdd("@resultResponse", DbType.String, .vResultResponse, cmd)
            cmdParameterAdd("@remark", DbType.String, .vRemark, cmd)

            cmdParameterAdd("@giftCardTranID", DbType.String, .vGiftCardTranID, cmd)
            cmdParameterAdd("@discount", DbType.String, .vDiscount, cmd)
            ' As in the insert, lastUpdateTime comes from getServerTime, so every update refreshes
            ' it whatever the object holds.
            cmdParameterAdd("@lastUpdateTime", DbType.DateTime, getServerTime, cmd)
            cmdParameterAdd("@storeID", DbType.String, .vStoreID, cmd)

            cmdParameterAdd("@authorizationMode", DbType.String, .vAuthorizationMode, cmd)
            cmdParameterAdd("@AID", DbType.String, .vAID, cmd)
            cmdParameterAdd("@TVR", DbType.String, .vTVR, cmd)
            cmdParameterAdd("@IAD", DbType.String, .vIAD, cmd)
            cmdParameterAdd("@TSI", DbType.String, .vTSI, cmd)
            cmdParameterAdd("@ARC", DbType.String, .vARC, cmd)
            cmdParameterAdd("@CardHolderVerificationMethod", DbType.String, .vCardHolderVerificationMethod, cmd)
            cmdParameterAdd("@signature", DbType.String, .vSignature, cmd)

            cmdParameterAdd("@terminalNo", DbType.Int32, .vTerminalNo, cmd)

            cmdParameterAdd("@TC", DbType.String, .vTC, cmd)
            cmdParameterAdd("@ATC", DbType.String, .vATC, cmd)
            cmdParameterAdd("@APPLAB", DbType.String, .vAPPLAB, cmd)
            cmdParameterAdd("@hostCode", DbType.String, .vHostCode, cmd)
            cmdParameterAdd("@resultCode", DbType.String, .vResultCode, cmd)

            ' Added last to match the WHERE placeholder at the end of the statement. Adding it
            ' first, as the insert does, would shift every value into the next column.
            cmdParameterAdd("@ID", DbType.String, .vID, cmd)

        End With
        cmd.CommandText = sqlStr.ToString
        Dim vConnectionState As ConnectionState = cn.State

        Try
            If cn.State = ConnectionState.Closed Then
                cn.Open()
            End If

            qualifyParameterDBCommand(cmd)
            If cmd.ExecuteNonQuery = 1 Then
                isSuccess = True
            Else
                isSuccess = False
            End If
        Catch ex As Exception
            isSuccess = False
            displayError(ex, errorType.sql, initIsShowMsg, "", True)
        Finally
            If vConnectionState = ConnectionState.Closed Then
                cn.Close()
            End If
        End Try
        Return isSuccess
    End Function


    ''' <summary>
    ''' Returns True when at least one creditCardTran row matches, otherwise False. A non-empty
    ''' initID takes priority, and initOrderID is used only when initID is empty; an order that
    ''' matches several rows still gives True.
    ''' </summary>
    Public Function isExsitCreditCardTran(ByVal initID As String, Optional initOrderID As String = "",
                                     Optional initIsShowMsg As Boolean = True) As Boolean
        Dim cn As Common.DbConnection = DBfactory.CreateConnection
        cn.ConnectionString = trnConString
        Dim cmd As Common.DbCommand = cn.CreateCommand
        Dim rdr As Common.DbDataReader
        Dim initOrder As New order
        cmd.Connection = cn
        cmd.CommandType = CommandType.Text
        ' When both arguments are empty, neither branch runs, so the command is executed with no
        ' query text and no parameter; any resulting error goes to the Catch.
        If initID <> "" Then
            cmd.CommandText = "SELECT ID " &
                                " FROM [transactionPos].[dbo].[creditCardTran] where ID = ?"
            cmdParameterAdd("@ID", DbType.String, initID, cmd)
        ElseIf initOrderID <> "" Then
            cmd.CommandText = "SELECT ID " &
                                " FROM [transactionPos].[dbo].[creditCardTran] where orderID = ?"
            cmdParameterAdd("@orderID", DbType.String, initOrderID, cmd)
        End If

        Dim vConnectionState As ConnectionState = cn.State
        Try
            If cn.State = ConnectionState.Closed Then
                cn.Open()
            End If

            qualifyParameterDBCommand(cmd)
            rdr = cmd.ExecuteReader(CommandBehavior.Default)
            ' The function's own name acts as the result variable. It starts as False and is set
            ' to True on the first row read; later rows set it again with no effect.
            While rdr.Read()
                isExsitCreditCardTran = True
            End While
            rdr.Close()
        Catch ex As Exception
            ' After an error the result keeps whatever was set before the failure, which is False
            ' unless a row had already been read.
            displayError(ex, errorType.sql, initIsShowMsg, "", True)
        Finally
            If vConnectionState = ConnectionState.Closed Then
                cn.Close()
            End If
        End Try
    End Function

    ''' <summary>
    ''' Loads one creditCardTran by ID, or by orderID when initID is empty, and returns it. When
    ''' nothing matches, or the query fails before the first row, the caller receives a new
    ''' creditCardTran with no fields set from the database. The return alone does not separate "not
    ''' found" from "failed".
    ''' </summary>
    Public Function getCreditCardTran(ByVal initID As String, Optional initOrderID As String = "",
                                      Optional initIsShowMsg As Boolean = True) As creditCardTran
        Dim cn As Common.DbConnection = DBfactory.CreateConnection
        cn.ConnectionString = trnConString
        Dim cmd As Common.DbCommand = cn.CreateCommand
        Dim rdr As Common.DbDataReader
        Dim initcreditCardTran As New creditCardTran
        cmd.Connection = cn
        cmd.CommandType = CommandType.Text
        If initID <> "" Then
            cmd.CommandText = "SELECT * " &
                                " FROM [transactionPos].[dbo].[creditCardTran] where ID = ?"
            cmdParameterAdd("@ID", DbType.String, initID, cmd)
        ElseIf initOrderID <> "" Then
            cmd.CommandText = "SELECT * " &
                                " FROM [transactionPos].[dbo].[creditCardTran] where orderID = ?"
            cmdParameterAdd("@orderID", DbType.String, initOrderID, cmd)
        End If

        Dim vConnectionState As ConnectionState = cn.State
        Try
            If cn.State = ConnectionState.Closed Then
                cn.Open()
            End If

            qualifyParameterDBCommand(cmd)
            rdr = cmd.ExecuteReader(CommandBehavior.Default)
            ' Every matching row overwrites the same object, so when an orderID matches several
            ' transactions, the last row read is the one returned.
            While rdr.Read()
                With initcreditCardTran
                    ' ToString on a DBNull column gives empty text, so null text columns come back
                    ' as empty strings rather than Nothing.
                    .vAccount = rdr("account").ToString
                    .vAccountCardType = rdr("accountCardType").ToString
                    .vAmountBalance = valDB(rdr("amountBalance"), 0)
                    .vAmountTip = valDB(rdr("amountTip"), 0)
                    .vAmountTotal = valDB(rdr("amountTotal"), 0)
                    .vApprovedNum = rdr("approvedNum").ToString
                    .vBillName = rdr("billName").ToString
                    .vCreditSeq = valDB(rdr("creditSeq"), 0)
                    .vExpDate = rdr("expDate").ToString
                    .vID = rdr("ID").ToString
                    .vMaskAccount = rdr("maskAccount").ToString
                    .vOperatorName = rdr("operatorName").ToString
                    .vOrderID = rdr("orderID").ToString
                    .vOrderInvoiceNo = valDB(rdr("orderInvoiceNo"), 0)
                    .vResultMessage = rdr("resultMessage").ToString
                    .vTransactionReference = rdr("transactionReference").ToString
                    .vTransactionType = rdr("transactionType").ToString
                    .vUniqueTranSID = rdr("uniqueTranSID").ToString
                    ' transactionTime is converted without a guard. A DBNull here makes CDate
                    ' throw, which jumps to the outer Catch and returns an object filled only up
                    ' to this point.
                    .vTransactionTime = CDate(rdr("transactionTime"))
                    .vInitialOrderByID = rdr("initialOrderByID").ToString
                    .vInitialOrderByName = rdr("initialOrderByName").ToString
                    .vTypeGroup = rdr("typeGroup").ToString
                    .vTableName = rdr("tableName").ToString
                    .vXmlTran = rdr("xmlTran").ToString
                    ' closeBatchDate and lastUpdateTime sit in empty Try blocks, so a DBNull or an
                    ' unconvertible value leaves the property as it was instead of aborting the
                    ' load.
                    Try
                        .vcloseBatchDate = CDate(rdr("closeBatchDate"))
                    Catch ex2 As Exception

                    End Try
                    ' Any non-zero stored value becomes True; for example, 1 gives True and 0
                    ' gives False.
                    .vIsSwipe = If(valDB(rdr("isSwipe"), 0) = 0, False, True)
                    .vTableGroupID = rdr("tableGroupID").ToString
                    .vTableGroupName = rdr("tableGroupName").ToString
                    .vServerID = rdr("serverID").ToString
                    .vPaymentType = rdr("paymentType").ToString
                    .vResultResponse = rdr("resultResponse").ToString
                    .vRemark = rdr("remark").ToString

                    .vDiscount = valDB(rdr("discount"), 0)


                    .vGiftCardTranID = rdr("giftCardTranID").ToString
                    Try
                        .vLastUpdateTime = CDate(rdr("lastUpdateTime"))
                    Catch ex As Exception

                    End Try

                    .vAuthorizationMode = rdr("authorizationMode").ToString
                    .vAID = rdr("AID").ToString
                    .vTVR = rdr("TVR").ToString
                    .vIAD = rdr("IAD").ToString
                    .vTSI = rdr("TSI").ToString
                    .vARC = rdr("ARC").ToString
                    .vCardHolderVerificationMethod = rdr("CardHolderVerificationMethod").ToString
                    .vSignature = rdr("signature").ToString

                    ' -1 is passed as the valDB default here, unlike the 0 used for the amounts,
                    ' and CInt then narrows the value. CInt rounds a fraction half to even, so 2.5
                    ' becomes 2 and 3.5 becomes 4.
                    .vTerminalNo = CInt(valDB(rdr("terminalNo"), -1))

                    .vTC = rdr("TC").ToString

                    .vATC = rdr("ATC").ToString
                    .vAPPLAB = rdr("APPLAB").ToString
                    .vHostCode = rdr("hostCode").ToString
                    .vResultCode = rdr("resultCode").ToString

                End With

            End While
            rdr.Close()
        Catch ex As Exception
            ' Errors end here after displayError, with initIsShowMsg also passed as the last
            ' argument, and the method still returns the empty or partly filled object below.
            displayError(ex, errorType.sql, initIsShowMsg, "", initIsShowMsg)
        Finally
            If vConnectionState = ConnectionState.Closed Then
                cn.Close()
            End If
        End Try
        Return initcreditCardTran
    End Function



End Class

Imports System.Text

Partial Public Class dbService
    '------------------------This region for giftCard      Start---------------------'


    Public Function isGiftCardExist(ByVal initGiftCardID As String) As Boolean
        ' When the gift card host is a RESTful server, globleRewardHostServices answers the check
        ' and no database connection is created. Otherwise the giftCard table behind gftConString
        ' is queried directly.
        If restaurant.vTypeGiftCardHostService = enumServerType.restfulServer Then
            Return globleRewardHostServices.isGiftCardExistWs(initGiftCardID)
        End If
        Dim cn As Data.Common.DbConnection = DBfactory.CreateConnection
        cn.ConnectionString = gftConString
        Dim cmd As Data.Common.DbCommand = cn.CreateCommand
        Dim myOrder As order
        Dim returnResult = False

        myOrder = New order
        cmd.Connection = cn
        cmd.CommandType = CommandType.Text
        ' Only ID is selected, because any matching row is enough to return True.
        cmd.CommandText = "SELECT [ID] FROM [giftCardPos].[dbo].[giftCard] where ID = ?"
        cmdParameterAdd("@ID", DbType.String, initGiftCardID, cmd)

        Dim dr As Data.Common.DbDataReader

        Dim cnState As ConnectionState
        cnState = cn.State
        Try
            ' ConnectionState.Closed has the value 0, so the connection is opened only when it is
            ' closed. The Finally block uses the saved cnState to close it only in that same case.
            If cn.State = 0 Then
                cn.Open()
            End If
            qualifyParameterDBCommand(cmd)
            dr = cmd.ExecuteReader(CommandBehavior.Default)
            ' The first row sets True and later rows keep it. With no rows returnResult stays
            ' False. A query error is displayed and also yields False, so a missing card looks the
            ' same as a failed lookup.
            While dr.Read
                returnResult = True
            End While
            dr.Close()
        Catch ex As Exception
            displayError(ex, errorType.sql, True, "", True)
        Finally
            If cnState = 0 Then
                cn.Close()
            End If
        End Try
        Return returnResult

    End Function
    ''' <summary>
    ''' Inserts a new card and its first transaction row as one unit. Both inserts share one
    ''' DbTransaction, so both rows are committed or neither is. The result is True only when each
    ''' insert affected a row and no exception occurred.
    ''' </summary>
    Public Function addNewGiftCardAndTransaction(ByVal initGiftCard As giftCard, ByVal initGiftCardTran As giftCardTran) As Boolean
        If restaurant.vTypeGiftCardHostService = enumServerType.restfulServer Then
            Return globleRewardHostServices.addNewGiftCardAndTransactionWs(initGiftCard, initGiftCardTran)
        End If
        Dim failed = False

        Dim cn As Data.Common.DbConnection = DBfactory.CreateConnection
        cn.ConnectionString = gftConString

        Dim cmd As Data.Common.DbCommand = cn.CreateCommand
        Dim myTrans As Data.Common.DbTransaction
        Dim sbStrSql As New System.Text.StringBuilder

        cmd.Connection = cn
        cmd.CommandType = CommandType.Text
        Dim cnState As ConnectionState
        cnState = cn.State
        ' Open and BeginTransaction run outside the Try. A failure to connect or to start the
        ' transaction therefore skips displayError and reaches the caller as an exception instead
        ' of a False result.
        If cn.State = 0 Then
            cn.Open()
        End If
        myTrans = cn.BeginTransaction
        cmd.Transaction = myTrans
        Try
            '-----------------------------------------------Insert giftCard-----------------------------------------------'
            sbStrSql.Append("INSERT INTO [giftCardPos].[dbo].[giftCard]")
            sbStrSql.Append(" ([ID],[purchaseAmount],[balance],[issueTime]")
            sbStrSql.Append(" ,[issueByName],[issueByID],[expireTime],[storeID]")
            sbStrSql.Append(" ,[remark],[terminal],[ip],[status],[lastBalance] ,[xmlSetting],[type])")
            ' There are fifteen placeholders, bound by position by the cmdParameterAdd calls below
            ' in the same order as the column list. A new column needs both a ? here and a
            ' parameter added at the matching position.
            sbStrSql.Append(" VALUES(?,?,?,?,?,?,?,?,?,?,?,?,?,?,?)")

            cmd.CommandText = sbStrSql.ToString
            With initGiftCard
                cmdParameterAdd("@ID", DbType.String, .vID, cmd)
                cmdParameterAdd("@purchaseAmount", DbType.Double, .vPurchaseAmount, cmd)
                cmdParameterAdd("@balance", DbType.Double, .vBalance, cmd)
                cmdParameterAdd("@issueTime", DbType.DateTime, .vIssueTime, cmd)
                cmdParameterAdd("@issueByName", DbType.String, .vIssueByName, cmd)
                cmdParameterAdd("@issueByID", DbType.String, .vIssueByID, cmd)
                cmdParameterAdd("@expireTime", DbType.DateTime, .vExpireTime, cmd)
                cmdParameterAdd("@storeID", DbType.String, .vStoreID, cmd)
                cmdParameterAdd("@remark", DbType.String, .vRemark, cmd)
                cmdParameterAdd("@terminal", DbType.Int32, .vTerminal, cmd)
                cmdParameterAdd("@ip", DbType.String, .vIp, cmd)
                cmdParameterAdd("@status", DbType.String, .vStatus, cmd)
                cmdParameterAdd("@lastBalance", DbType.Double, .vLastBalance, cmd)
                cmdParameterAdd("@xmlSetting", DbType.String, .vXmlSetting, cmd)
                cmdParameterAdd("@type", DbType.Int32, .vType, cmd)
            End With
            qualifyParameterDBCommand(cmd)
            ' An insert that reports zero rows only sets failed. The second insert still runs, and
            ' the choice between commit and rollback is made after both have executed.
            If cmd.ExecuteNonQuery = 0 Then
                failed = True
            End If
            '-----------------------------------------------Insert giftCard-----------------------------------------------'

            '-----------------------------------------------Insert giftCard Transaction-----------------------------------------------'
            sbStrSql = New System.Text.StringBuilder
            ' Binding is by position, so the first insert's parameters must be cleared. Left in
            ' place, they would be taken by the first placeholders of the next statement.
            cmd.Parameters.Clear()
            sbStrSql.Append("INSERT INTO [giftCardPos].[dbo].[giftCardTranPos]")
            sbStrSql.Append(" ([ID],[giftCardID],[orderID],[purchaseAmount]")
            sbStrSql.Append(" ,[invoiceTime],[remark],[tranAction]")
            sbStrSql.Append(" ,[operatorByName],[operatorByID],[terminal]")
            sbStrSql.Append(" ,[storeID],[ip],[paymentType],[GiftInvoiceNo]")
            sbStrSql.Append(" ,[orderInvoiceNo],[type],[lastUpdateTime],[tipAmount],[discountAmount],[finalReceivedAmount],[changeAmount],[paidAmount])")
            ' There are twenty-two placeholders, matched one for one by the parameter list that
            ' follows. The order of the adds, not the parameter names, decides which column
            ' receives each value.
            sbStrSql.Append("  VALUES ( ?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?)")
            cmd.CommandText = sbStrSql.ToString
            With initGiftCardTran
                cmdParameterAdd("@ID1", DbType.String, .vID, cmd)
                cmdParameterAdd("@giftCardID", DbType.String, .vGiftCardID, cmd)
                cmdParameterAdd("@orderID", DbType.String, .vOrderID, cmd)
                cmdParameterAdd("@purchaseAmount2", DbType.Double, .vPurchaseAmount, cmd)
                cmdParameterAdd("@invoiceTime", DbType.DateTime, .vInvoiceTime, cmd)
                cmdParameterAdd("@remark3", DbType.String, .vRemark, cmd)
                cmdParameterAdd("@tranAction", DbType.String, .vTranAction, cmd)
                cmdParameterAdd("@operatorByName", DbType.String, .vOperatorByName, cmd)
                cmdParameterAdd("@operatorByID", DbType.String, .vOperatorById, cmd)
                cmdParameterAdd("@terminal4", DbType.Int32, .vTerminal, cmd)
                cmdParameterAdd("@storeID5", DbType.String, .vStoreID, cmd)
                cmdParameterAdd("@ip6", DbType.String, .vIp, cmd)
                cmdParameterAdd("@paymentType", DbType.String, .vPaymentType, cmd)
                cmdParameterAdd("@GiftInvoiceNo", DbType.Double, .vGiftInvoiceNo, cmd)
                cmdParameterAdd("@orderInvoiceNo", DbType.Double, .vOrderInvoiceNo, cmd)
                cmdParameterAdd("@type7", DbType.Int32, .vType, cmd)
                ' lastUpdateTime is stamped with the local clock at insert time instead of being
                ' taken from initGiftCardTran.
                cmdParameterAdd("@lastUpdateTime", DbType.DateTime, Date.Now, cmd)
                cmdParameterAdd("@tipAmount", DbType.Double, .vTipAmount, cmd)
                cmdParameterAdd("@discountAmount", DbType.Double, .vDiscountAmount, cmd)
                cmdParameterAdd("@finalReceivedAmount", DbType.Double, .vFinalReceivedAmount, cmd)
                cmdParameterAdd("@changeAmount", DbType.Double, .vChangeAmount, cmd)
                cmdParameterAdd("@paidAmount", DbType.Double, .vPaidAmount, cmd)
            End With
            qualifyParameterDBCommand(cmd)
            If cmd.ExecuteNonQuery = 0 Then
                failed = True
            End If
            '-----------------------------------------------Insert giftCard Transaction-----------------------------------------------'
            If failed Then
                ' This rollback undoes the giftCard insert even when only the transaction insert
                ' reported zero rows, and the reverse.
                myTrans.Rollback()
            Else
                myTrans.Commit()
            End If
        Catch ex As Exception
            failed = True
            ' Whatever part of the two inserts ran before the exception is rolled back, the error
            ' is shown, and the method returns False.
            myTrans.Rollback()
            displayError(ex, errorType.sql, True, "", True)
        Finally
            If cnState = 0 Then
                cn.Close()
            End If
        End Try
        If failed Then
            Return False
        Else
            Return True
        End If
    End Function
    ''' <summary>
    ''' Removes a card and all its transaction rows inside one transaction. There is no RESTful
    ''' branch here, so this always runs against gftConString, whatever vTypeGiftCardHostService is
    ''' set to.
    ''' </summary>
    Public Function deleteGiftCardAndTransaction(ByVal initGiftCardID As String) As Boolean
        Dim failed = False

        Dim cn As Data.Common.DbConnection = DBfactory.CreateConnection
        cn.ConnectionString = gftConString

        Dim cmd As Data.Common.DbCommand = cn.CreateCommand

        Dim myTrans As Data.Common.DbTransaction
        Dim sbStrSql As New System.Text.StringBuilder

        cmd.Connection = cn
        cmd.CommandType = CommandType.Text
        Dim cnState As ConnectionState
        cnState = cn.State
        If cn.State = 0 Then
            cn.Open()
        End If
        myTrans = cn.BeginTransaction
        cmd.Transaction = myTrans
        Try
            '-----------------------------------------------Delete giftCard-----------------------------------------------'
            sbStrSql.Append("DELETE FROM [giftCardPos].[dbo].[giftCard] WHERE ID = ?")
            cmd.CommandText = sbStrSql.ToString

            cmdParameterAdd("@ID", DbType.String, initGiftCardID, cmd)
            qualifyParameterDBCommand(cmd)
            ' Only the card delete decides success. If no giftCard row has this ID, failed is set
            ' and the transaction delete that follows is rolled back too.
            If cmd.ExecuteNonQuery = 0 Then
                failed = True
            End If
            '-----------------------------------------------Delete giftCard-----------------------------------------------'

            '-----------------------------------------------Delete giftCard Transaction-----------------------------------------------'
            sbStrSql = New System.Text.StringBuilder
            cmd.Parameters.Clear()
            sbStrSql.Append("DELETE FROM [giftCardPos].[dbo].[giftCardTranPos] WHERE giftCardID = ?")
            cmd.CommandText = sbStrSql.ToString

            cmdParameterAdd("@giftCardID", DbType.String, initGiftCardID, cmd)
            qualifyParameterDBCommand(cmd)
            ' The row count is ignored here, so a card with no transaction history still deletes
            ' successfully. Every giftCardTranPos row with this giftCardID is removed.
            cmd.ExecuteNonQuery()
            '-----------------------------------------------Delete giftCard Transaction-----------------------------------------------'
            If failed Then
                myTrans.Rollback()
            Else
                myTrans.Commit()
            End If
        Catch ex As Exception
            failed = True
            myTrans.Rollback()
            displayError(ex, errorType.sql, True, "", True)
        Finally
            If cnState = 0 Then
                cn.Close()
            End If
        End Try
        If failed Then
            Return False
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' Applies one transaction to an existing card's balance and logs it in giftCardTranPos, both
    ''' inside one database transaction. vTranAction picks the UPDATE, and every branch uses
    ''' vPurchaseAmount as the amount.
    ''' </summary>
    Public Function updateGiftCardAndAddTransaction(ByVal initGiftCardTran As giftCardTran) As Boolean
        If restaurant.vTypeGiftCardHostService = enumServerType.restfulServer Then
            Return globleRewardHostServices.updateGiftCardAndAddTransactionWs(initGiftCardTran)
        End If
        Dim failed = False

        Dim cn As Data.Common.DbConnection = DBfactory.CreateConnection
        cn.ConnectionString = gftConString

        Dim cmd As Data.Common.DbCommand = cn.CreateCommand
        Dim myTrans As Data.Common.DbTransaction
        Dim sbStrSql As New System.Text.StringBuilder

        cmd.Connection = cn
        cmd.CommandType = CommandType.Text
        Dim cnState As ConnectionState
        cnState = cn.State
        If cn.State = 0 Then
            cn.Open()
        End If
        myTrans = cn.BeginTransaction
        cmd.Transaction = myTrans
        Try
            ' Only Sale, Return, Voided and Redim build an UPDATE. Any other action leaves
            ' sbStrSql empty, so the command text set after the branch is empty.
            If initGiftCardTran.vTranAction = "Sale" Then
                '-----------------------------------------------Update giftCard ""Sale""-----------------------------------------------'
                sbStrSql.Append("UPDATE [giftCardPos].[dbo].[giftCard]")
                ' Every SET expression in a SQL UPDATE reads the row as it was before the update,
                ' so lastBalance receives the old balance. For example, a balance of 50 and a Sale
                ' of 20 give lastBalance 50 and balance 30.
                sbStrSql.Append(" SET [lastBalance] = [balance],[balance] = [balance] - ? ")
                ' The balance >= ? guard blocks a sale larger than the balance. With balance 20
                ' and a sale of 25 no row matches and ExecuteNonQuery returns 0. That sets failed,
                ' so the log insert that still runs is rolled back.
                sbStrSql.Append(" WHERE ID = ? and balance >=?")
                With initGiftCardTran
                    ' The amount is bound twice, once for the subtraction and once for the guard,
                    ' because each ? takes its own parameter in order.
                    cmdParameterAdd("@balance", DbType.Double, .vPurchaseAmount, cmd)
                    cmdParameterAdd("@ID", DbType.String, .vGiftCardID, cmd)
                    cmdParameterAdd("@balance1", DbType.Double, .vPurchaseAmount, cmd)
                End With
            ElseIf initGiftCardTran.vTranAction = "Return" Or initGiftCardTran.vTranAction = "Voided" Then
                '-----------------------------------------------Update giftCard ""Return"" or  ""Voided""-----------------------------------------------'
                sbStrSql.Append("UPDATE [giftCardPos].[dbo].[giftCard]")
                ' Return and Voided subtract vPurchaseAmount with no balance guard, so a row is
                ' updated whenever the ID exists, whatever the current balance.
                sbStrSql.Append(" SET [lastBalance] = [balance], [balance] = [balance] - ? ")
                sbStrSql.Append(" WHERE ID = ? ")
                With initGiftCardTran
                    cmdParameterAdd("@balance2", DbType.Double, .vPurchaseAmount, cmd)
                    cmdParameterAdd("@ID3", DbType.String, .vGiftCardID, cmd)
                End With
            ElseIf initGiftCardTran.vTranAction = "Redim" Then
                '-----------------------------------------------Update giftCard ""Redim"" -----------------------------------------------'
                sbStrSql.Append("UPDATE [giftCardPos].[dbo].[giftCard]")
                ' Redim raises both balance and purchaseAmount by the same amount. For example,
                ' balance 30, purchaseAmount 50 and an amount of 25 give lastBalance 30, balance
                ' 55 and purchaseAmount 75.
                sbStrSql.Append(" SET [lastBalance] = [balance], [balance] = [balance] + ? , [purchaseAmount] = [purchaseAmount] + ? ")
                sbStrSql.Append(" WHERE ID = ? ")
                With initGiftCardTran
                    cmdParameterAdd("@balance4", DbType.Double, .vPurchaseAmount, cmd)
                    cmdParameterAdd("@purchaseAmount", DbType.Double, .vPurchaseAmount, cmd)
                    cmdParameterAdd("@ID5", DbType.String, .vGiftCardID, cmd)
                End With
            End If
            ' The command text is set after the branch so that whichever UPDATE was built is
            ' executed. An ID that matches no row returns 0 and sets failed.
            cmd.CommandText = sbStrSql.ToString
            qualifyParameterDBCommand(cmd)
            If cmd.ExecuteNonQuery = 0 Then
                failed = True
            End If

            '-----------------------------------------------Insert giftCard Transaction-----------------------------------------------'
            sbStrSql = New System.Text.StringBuilder
            ' The update's parameters must be cleared first, or they would fill the insert's first
            ' positions.
            cmd.Parameters.Clear()
            sbStrSql.Append("INSERT INTO [giftCardPos].[dbo].[giftCardTranPos]")
            sbStrSql.Append(" ([ID],[giftCardID],[orderID],[purchaseAmount]")
            sbStrSql.Append(" ,[invoiceTime],[remark],[tranAction]")
            sbStrSql.Append(" ,[operatorByName],[operatorByID],[terminal]")
            sbStrSql.Append(" ,[storeID],[ip],[paymentType],[GiftInvoiceNo]")
            sbStrSql.Append(" ,[orderInvoiceNo],[type],[lastUpdateTime],[tipAmount],[discountAmount],[finalReceivedAmount],[changeAmount],[paidAmount])")
            sbStrSql.Append("  VALUES ( ?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?)")
            cmd.CommandText = sbStrSql.ToString
            With initGiftCardTran
                cmdParameterAdd("@ID6", DbType.String, .vID, cmd)
                cmdParameterAdd("@giftCardID", DbType.String, .vGiftCardID, cmd)
                cmdParameterAdd("@orderID", DbType.String, .vOrderID, cmd)
                cmdParameterAdd("@purchaseAmount7", DbType.Double, .vPurchaseAmount, cmd)
                cmdParameterAdd("@invoiceTime", DbType.DateTime, .vInvoiceTime, cmd)
                cmdParameterAdd("@remark", DbType.String, .vRemark, cmd)
                cmdParameterAdd("@tranAction", DbType.String, .vTranAction, cmd)
                cmdParameterAdd("@operatorByName", DbType.String, .vOperatorByName, cmd)
                cmdParameterAdd("@operatorByID", DbType.String, .vOperatorById, cmd)
                cmdParameterAdd("@terminal", DbType.Int32, .vTerminal, cmd)
                cmdParameterAdd("@storeID", DbType.String, .vStoreID, cmd)
                cmdParameterAdd("@ip", DbType.String, .vIp, cmd)
                cmdParameterAdd("@paymentType", DbType.String, .vPaymentType, cmd)
                cmdParameterAdd("@GiftInvoiceNo", DbType.Double, .vGiftInvoiceNo, cmd)
                cmdParameterAdd("@orderInvoiceNo", DbType.Double, .vOrderInvoiceNo, cmd)
                cmdParameterAdd("@type", DbType.Int32, .vType, cmd)
                ' As in addNewGiftCardAndTransaction, lastUpdateTime comes from the local clock,
                ' not from initGiftCardTran.
                cmdParameterAdd("@lastUpdateTime", DbType.DateTime, Date.Now, cmd)
                cmdParameterAdd("@tipAmount", DbType.Double, .vTipAmount, cmd)
                cmdParameterAdd("@discountAmount", DbType.Double, .vDiscountAmount, cmd)
                cmdParameterAdd("@finalReceivedAmount", DbType.Double, .vFinalReceivedAmount, cmd)
                cmdParameterAdd("@changeAmount", DbType.Double, .vChangeAmount, cmd)
                cmdParameterAdd("@paidAmount", DbType.Double, .vPaidAmount, cmd)

            End With
            qualifyParameterDBCommand(cmd)
            If cmd.ExecuteNonQuery = 0 Then
                failed = True
            End If
            '-----------------------------------------------Insert giftCard Transaction-----------------------------------------------'
            If failed Then
                ' A rollback undoes the balance change when the log insert affected no rows, and
                ' undoes the log when the update matched nothing, so balance and history change
                ' together or not at all.
                myTrans.Rollback()
            Else
                myTrans.Commit()
            End If
        Catch ex As Exception
            failed = True
            myTrans.Rollback()
            displayError(ex, errorType.sql, True, "", True)
        Finally
            If cnState = 0 Then
                cn.Close()
            End If
        End Try
        If failed Then
            Return False
        Else
            Return True
        End If
    End Function
    ''' <summary>
    ''' Loads one card by ID, from the RESTful host service when that is configured and otherwise
    ''' from the giftCard table.
    ''' </summary>
    Public Function getGiftcard(ByVal initGiftCardID As String) As giftCard
        If restaurant.vTypeGiftCardHostService = enumServerType.restfulServer Then
            Return globleRewardHostServices.getGiftcardWs(initGiftCardID)
        End If
        Dim cn As Data.Common.DbConnection = DBfactory.CreateConnection
        cn.ConnectionString = gftConString
        Dim cmd As Data.Common.DbCommand = cn.CreateCommand
        Dim myGiftcard As giftCard
        myGiftcard = New giftCard

        cmd.Connection = cn
        cmd.CommandType = CommandType.Text
        cmd.CommandText = "SELECT *  FROM [giftCardPos].[dbo].[giftCard] where ID = ?"
        cmdParameterAdd("@ID", DbType.String, initGiftCardID, cmd)

        Dim dr As Data.Common.DbDataReader
        Dim cnState As ConnectionState
        cnState = cn.State
        Try
            If cn.State = 0 Then
                cn.Open()
            End If
            qualifyParameterDBCommand(cmd)
            dr = cmd.ExecuteReader(CommandBehavior.Default)
            ' If no row matches, the fresh giftCard created above is returned unchanged, so
            ' callers receive an empty card rather than Nothing.
            While dr.Read
                With myGiftcard
                    .vID = dr!ID.ToString
                    ' Numeric and date columns are assigned straight from the reader by implicit
                    ' conversion. Text columns go through ToString, and type goes through valDB
                    ' with 0.
                    .vPurchaseAmount = dr!purchaseAmount
                    .vBalance = dr!balance
                    .vIssueTime = dr!issueTime
                    .vIssueByID = dr!issueByID.ToString
                    .vExpireTime = dr!expireTime
                    .vStoreID = dr!storeID.ToString
                    .vRemark = dr!remark.ToString
                    .vTerminal = dr!terminal
                    .vIp = dr!ip.ToString
                    .vStatus = dr!status.ToString
                    .vLastBalance = dr!lastBalance
                    .vType = valDB(dr!type, 0)
                    .vXmlSetting = dr!xmlSetting.ToString
                End With
            End While
            dr.Close()
        Catch ex As Exception
            ' An exception discards any fields already copied and returns a new empty giftCard.
            myGiftcard = New giftCard
            displayError(ex, errorType.sql, True, "", True)
        Finally
            If cnState = 0 Then
                cn.Close()
            End If
        End Try
        Return myGiftcard
    End Function
    ''' <summary>
    ''' Returns cards newest first by issueTime, optionally filtered by a store and by a predicate
    ''' supplied by the caller.
    ''' </summary>
    Public Function getAllGiftcard(Optional ByVal initStoreID As String = "", Optional ByVal initClause As String = "") As List(Of giftCard)
        If restaurant.vTypeGiftCardHostService = enumServerType.restfulServer Then
            Return globleRewardHostServices.getAllGiftcardWs(initStoreID, initClause)
        End If
        Dim cn As Data.Common.DbConnection = DBfactory.CreateConnection
        cn.ConnectionString = gftConString
        Dim cmd As Data.Common.DbCommand = cn.CreateCommand
        Dim Clause As String = ""
        Dim myGiftcard As giftCard
        Dim returnGiftcards As New List(Of giftCard)
        myGiftcard = New giftCard

        cmd.Connection = cn
        cmd.CommandType = CommandType.Text
        cmd.CommandText = "SELECT *  FROM [giftCardPos].[dbo].[giftCard]"

        ' initClause is placed verbatim after Where and has no parameter of its own. It must be a
        ' complete predicate with no ? in it, or the positional storeID binding would shift.
        If initClause <> "" Then
            '------------------------Special condition------------------------'
            If Clause = "" Then Clause = " Where " & initClause Else Clause += " " & initClause
            ' The store filter is joined to initClause with and. If initClause holds an or that is
            ' not in parentheses, SQL precedence ties the store test to its last term only.
            If initStoreID <> "" Then Clause += " and storeID = ?" : cmdParameterAdd("@storeID", DbType.String, initStoreID, cmd)
        ElseIf initStoreID <> "" Then
            '------------------------Special condition------------------------'
            Clause = " where storeID = ?" : cmdParameterAdd("@storeID1", DbType.String, initStoreID, cmd)
        End If
        ' With neither initClause nor initStoreID, no WHERE is added and every card is returned.
        If Clause <> "" Then cmd.CommandText = cmd.CommandText & Clause
        cmd.CommandText = cmd.CommandText & " order by issueTime DESC"

        Dim dr As Data.Common.DbDataReader
        Dim cnState As ConnectionState
        cnState = cn.State
        Try
            If cn.State = 0 Then
                cn.Open()
            End If
            qualifyParameterDBCommand(cmd)
            dr = cmd.ExecuteReader(CommandBehavior.Default)
            ' A new giftCard is created for each row, so each list entry is a separate object and
            ' not the same instance filled again.
            While dr.Read
                myGiftcard = New giftCard
                With myGiftcard
                    .vID = dr!ID.ToString
                    .vPurchaseAmount = dr!purchaseAmount
                    .vBalance = dr!balance
                    .vIssueTime = dr!issueTime
                    .vIssueByID = dr!issueByID.ToString
                    .vExpireTime = dr!expireTime
                    .vStoreID = dr!storeID.ToString
                    .vRemark = dr!remark.ToString
                    .vTerminal = dr!terminal
                    .vIp = dr!ip.ToString
                    .vStatus = dr!status.ToString
                    .vLastBalance = dr!lastBalance
                    .vType = valDB(dr!type, 0)
                    .vXmlSetting = dr!xmlSetting.ToString
                End With
                returnGiftcards.Add(myGiftcard)
            End While
            dr.Close()
        Catch ex As Exception
            ' A failure partway through the read drops the rows already collected. The caller then
            ' gets an empty list, which looks the same as having no cards.
            returnGiftcards = New List(Of giftCard)
            displayError(ex, errorType.sql, True, "", True)
        Finally
            If cnState = 0 Then
                cn.Close()
            End If
        End Try
        Return returnGiftcards
    End Function
    ''' <summary>
    ''' Returns one card's transaction log with the newest invoiceTime first. An unknown ID and a
    ''' failed query both give an empty list.
    ''' </summary>
    Public Function getGiftcardTranHistory(ByVal initGiftCardID As String) As List(Of giftCardTran)
        If restaurant.vTypeGiftCardHostService = enumServerType.restfulServer Then
            Return globleRewardHostServices.getGiftcardTranHistoryWs(initGiftCardID)
        End If
        Dim cn As Data.Common.DbConnection = DBfactory.CreateConnection
        cn.ConnectionString = gftConString
        Dim cmd As Data.Common.DbCommand = cn.CreateCommand
        Dim myGiftcard As giftCardTran
        Dim returnGiftHistories As New List(Of giftCardTran)
        myGiftcard = New giftCardTran

        cmd.Connection = cn
        cmd.CommandType = CommandType.Text
        cmd.CommandText = "SELECT * FROM [giftCardPos].[dbo].[giftCardTranPos] where [giftCardID] = ? order By invoiceTime DESC"
        cmdParameterAdd("@ID", DbType.String, initGiftCardID, cmd)

        Dim dr As Data.Common.DbDataReader
        Dim cnState As ConnectionState
        cnState = cn.State
        Try
            If cn.State = 0 Then
                cn.Open()
            End If
            qualifyParameterDBCommand(cmd)
            dr = cmd.ExecuteReader(CommandBehavior.Default)
            While dr.Read
                myGiftcard = New giftCardTran
                With myGiftcard
                    .vID = dr!ID.ToString
                    .vGiftCardID = dr!giftCardID.ToString
                    .vOrderID = dr!orderID.ToString
                    .vPurchaseAmount = dr!purchaseAmount
                    .vInvoiceTime = dr!invoiceTime
                    .vRemark = dr!remark.ToString
                    .vTranAction = dr!tranAction.ToString
                    .vOperatorByName = dr!operatorByName.ToString
                    .vOperatorById = dr!operatorByID.ToString
                    .vTerminal = dr!terminal
                    .vStoreID = dr!storeID.ToString
                    .vIp = dr!ip.ToString
                    .vPaymentType = dr!paymentType.ToString
                    .vGiftInvoiceNo = dr!giftInvoiceNo
                    .vOrderInvoiceNo = dr!orderInvoiceNo
                    .vType = dr!type
                    ' lastUpdateTime is read inside its own Try. A NULL or an unconvertible value
                    ' leaves the field at its default instead of discarding the whole history.
                    Try
                        .vLastUpdateTime = dr!lastUpdateTime
                    Catch ex As Exception

                    End Try
                    ' The amount columns go through valDB with 0, unlike purchaseAmount,
                    ' giftInvoiceNo and type above, which are assigned directly from the reader.
                    .vTipAmount = valDB(dr!tipAmount, 0)
                    .vDiscountAmount = valDB(dr!discountAmount, 0)
                    .vFinalReceivedAmount = valDB(dr!finalReceivedAmount, 0)
                    .vChangeAmount = valDB(dr!changeAmount, 0)
                    .vPaidAmount = valDB(dr!paidAmount, 0)
                End With
                returnGiftHistories.Add(myGiftcard)
            End While
            dr.Close()
        Catch ex As Exception
            returnGiftHistories = New List(Of giftCardTran)
            displayError(ex, errorType.sql, True, "", True)
        Finally
            If cnState = 0 Then
                cn.Close()
            End If
        End Try
        Return returnGiftHistories
    End Function
    '------------------------This region for giftCard   End---------------------'
End Class

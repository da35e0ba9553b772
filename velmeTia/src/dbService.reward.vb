' Reads and writes loyalty reward accounts and their point transactions, either locally or through
' a remote service. Every public method first checks restaurant.vTypeRewardPointHostService; when
' it is 1 the call goes to globleRewardHostServices and the local database is not touched.
' Otherwise each method builds its own connection from DBfactory and rwdConString, adds values
' with cmdParameterAdd, and calls qualifyParameterDBCommand before executing. Failures go to
' displayError and come back as False or an empty reward. The three methods that write both tables
' (reward and rewardTran) run the two statements in one transaction, so both rows change together
' or neither does.
Imports System.Data.Common
Imports System.Xml.Serialization
Imports velmeTia.defineVariable

Partial Public Class dbService

#Region "Rewards"

    ''' <summary>
    ''' Removes the reward row and the rewardTran rows whose [ID] equals initID, inside one
    ''' transaction. Returns True only when the reward delete hit at least one row and nothing
    ''' threw.
    ''' </summary>
    Public Function deleteRewardAndTransaction(ByVal initID As String) As Boolean
        ' In host-service mode the remote result is returned as is, and none of the local steps
        ' below run.
        If restaurant.vTypeRewardPointHostService = 1 Then
            Return globleRewardHostServices.deleteRewardAndTransactionWs(initID)
        End If
        Dim isError As Boolean

        Dim rwdConnection As System.Data.Common.DbConnection
        Dim rwdCmd As System.Data.Common.DbCommand

        Dim sbStbExpSQL As New System.Text.StringBuilder
        Dim rwdTrans As System.Data.Common.DbTransaction

        'Let assume there is no error and negate if the err variable is true
        isError = False

        ' The connection is created fresh here, so the state saved below is Closed and the Finally
        ' block always closes it again.
        rwdConnection = DBfactory.CreateConnection
        rwdConnection.ConnectionString = rwdConString
        rwdCmd = rwdConnection.CreateCommand

        rwdCmd.Connection = rwdConnection
        rwdCmd.CommandType = CommandType.Text

        Dim rwdCurrState As ConnectionState
        rwdCurrState = rwdConnection.State

        ' Opening the connection and starting the transaction happen before the Try. An exception
        ' here goes straight to the caller, without displayError and without a False result.
        If rwdConnection.State = ConnectionState.Closed Then
            rwdConnection.Open()
        End If

        rwdTrans = rwdConnection.BeginTransaction
        rwdCmd.Transaction = rwdTrans

        Try
            sbStbExpSQL.Append("DELETE FROM [rewardPos].[dbo].[reward] WHERE [ID] = ?")

            rwdCmd.CommandText = sbStbExpSQL.ToString

            cmdParameterAdd("@ID", DbType.String, initID, rwdCmd)
            qualifyParameterDBCommand(rwdCmd)

            ' The affected-row count is converted to Boolean, so 0 rows (no reward with that ID)
            ' counts as an error and leads to a rollback. One or more rows counts as success.
            If rwdCmd.ExecuteNonQuery Then
            Else
                isError = True
            End If

            ' A new builder and a cleared parameter list keep the first statement's SQL and its
            ' @ID value off the second command.
            sbStbExpSQL = New System.Text.StringBuilder
            rwdCmd.Parameters.Clear()
            sbStbExpSQL.Append("DELETE FROM [rewardPos].[dbo].[rewardTran] WHERE [ID] = ?")

            rwdCmd.CommandText = sbStbExpSQL.ToString

            cmdParameterAdd("@ID1", DbType.String, initID, rwdCmd)
            qualifyParameterDBCommand(rwdCmd)

            ' This row count is not checked, so a reward with no rewardTran rows is still deleted
            ' and committed.
            rwdCmd.ExecuteNonQuery()

            ' The commit happens only if the first delete matched a row. Otherwise both deletes
            ' are undone.
            If isError Then
                rwdTrans.Rollback()
            Else
                rwdTrans.Commit()
            End If

        Catch ex As Exception
            ' Any failure in either statement undoes both deletes before the error is shown.
            isError = True
            rwdTrans.Rollback()
            displayError(ex, errorType.sql, True, "", True)

        Finally
            If rwdCurrState = ConnectionState.Closed Then
                rwdConnection.Close()
            End If

        End Try

        If isError Then
            Return False
        Else
            Return True
        End If

    End Function

    ''' <summary>
    ''' Inserts a new reward row and its first rewardTran row in one transaction. Returns True only
    ''' if each insert reports at least one affected row and nothing threw.
    ''' </summary>
    Public Function addNewRewardAndTransaction(ByVal initReward As reward, ByVal initRewardTran As rewardTran) As Boolean
        If restaurant.vTypeRewardPointHostService = 1 Then
            Return globleRewardHostServices.addNewRewardAndTransactionWs(initReward, initRewardTran)
        End If
        Dim isError As Boolean

        Dim rwdConnection As System.Data.Common.DbConnection
        Dim rwdCmd As System.Data.Common.DbCommand

        Dim sbStbExpSQL As New System.Text.StringBuilder
        Dim rwdTrans As System.Data.Common.DbTransaction

        'Let assume there is no error and negate if the err variable is true
        isError = False

        rwdConnection = DBfactory.CreateConnection
        rwdConnection.ConnectionString = rwdConString
        rwdCmd = rwdConnection.CreateCommand

        rwdCmd.CommandType = CommandType.Text
        rwdCmd.Connection = rwdConnection

        Dim rwdCurrState As ConnectionState
        rwdCurrState = rwdConnection.State

        If rwdConnection.State = ConnectionState.Closed Then
            rwdConnection.Open()
        End If

        ' The transaction spans both inserts, so a failed transaction insert also removes the
        ' reward row that was just written.
        rwdTrans = rwdConnection.BeginTransaction
        rwdCmd.Transaction = rwdTrans

        Try
            ' The column list has 32 entries. The parameters below are added in the same order,
            ' one per column, so a column added or moved here needs the matching cmdParameterAdd
            ' line moved too.
            sbStbExpSQL.Append("INSERT INTO [rewardPos].[dbo].[reward]")
            sbStbExpSQL.Append(" ([ID],[rewardID],[password],[currentPoint],[previewPoint]")
            sbStbExpSQL.Append(",[issueTime],[email],[issueBy],[remark],[firstName]")
            sbStbExpSQL.Append(" ,[lastName],[businessName],[streetNumber],[streetName]")
            sbStbExpSQL.Append(" ,[apartmentNo],[address],[city],[state]")
            sbStbExpSQL.Append("  ,[zip],[phoneNo],[phoneNoExtension]")
            sbStbExpSQL.AppendLine(" ,[storeID]")
            sbStbExpSQL.AppendLine(" ,[xmlSetting]")
            sbStbExpSQL.AppendLine(" ,[strDiscount]")
            sbStbExpSQL.AppendLine(" ,[lastUpdateTime]")
            sbStbExpSQL.AppendLine(" ,[expireTime]")
            sbStbExpSQL.AppendLine(" ,[unActive]")
            sbStbExpSQL.AppendLine(" ,[level]")
            sbStbExpSQL.AppendLine(" ,[birthday] ,[enableVipDisc],[enableLiqourDisc],[enableAppeDisc]")
            sbStbExpSQL.AppendLine(" )")
            sbStbExpSQL.Append(" VALUES")
            sbStbExpSQL.Append("(?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?)")

            rwdCmd.CommandText = sbStbExpSQL.ToString
            ' The parameter order follows the column order above. The names only need to be unique
            ' within this command.
            With initReward
                cmdParameterAdd("@ID", DbType.String, .vID, rwdCmd)
                cmdParameterAdd("@rewardID", DbType.String, .vRewardID, rwdCmd)
                cmdParameterAdd("@password", DbType.String, .vPassword, rwdCmd)
                cmdParameterAdd("@currentPoint", DbType.Double, .vCurrentPoint, rwdCmd)
                cmdParameterAdd("@previewPoint", DbType.Double, .vPreviousPoint, rwdCmd)
                cmdParameterAdd("@issueTime", DbType.DateTime, .vIssueTime, rwdCmd)
                cmdParameterAdd("@email", DbType.String, .vEmail, rwdCmd)
                cmdParameterAdd("@issueBy", DbType.String, .vIssueBy, rwdCmd)
                cmdParameterAdd("@remark", DbType.String, .vRemark, rwdCmd)
                cmdParameterAdd("@firstName", DbType.String, .vFirstName, rwdCmd)
                cmdParameterAdd("@lastName", DbType.String, .vLastName, rwdCmd)
                cmdParameterAdd("@businessName", DbType.String, .vBussinessName, rwdCmd)
                cmdParameterAdd("@streetNumber", DbType.String, .vStreetNumber, rwdCmd)
                cmdParameterAdd("@streetName", DbType.String, .vStreetName, rwdCmd)
                cmdParameterAdd("@apartmentNo", DbType.String, .vAptNo, rwdCmd)
                cmdParameterAdd("@address", DbType.String, .vAddress, rwdCmd)
                cmdParameterAdd("@city", DbType.String, .vCity, rwdCmd)
                cmdParameterAdd("@state", DbType.String, .vState, rwdCmd)
                cmdParameterAdd("@zip", DbType.String, .vZip, rwdCmd)
                cmdParameterAdd("@phoneNo", DbType.String, .vPhoneNo, rwdCmd)
                cmdParameterAdd("@phoneNoExtension", DbType.String, .vPhoneNoExtension, rwdCmd)
                cmdParameterAdd("@storeID", DbType.String, .vStoreID, rwdCmd)
                cmdParameterAdd("@xmlSetting", DbType.String, .vXmlSetting, rwdCmd)
                cmdParameterAdd("@strDiscount", DbType.String, .vStrDiscount, rwdCmd)
                cmdParameterAdd("@lastUpdateTime", DbType.DateTime, .vLastUpdateTime, rwdCmd)
                cmdParameterAdd("@expireTime", DbType.DateTime, .vExpireTime, rwdCmd)
                cmdParameterAdd("@unActive", DbType.Boolean, .vUnActive, rwdCmd)
                cmdParameterAdd("@level", DbType.Int32, .vLevel, rwdCmd)
                cmdParameterAdd("@birthday", DbType.DateTime, .vBirthday, rwdCmd)
                cmdParameterAdd("@enableVipDisc", DbType.Boolean, .vEnableVipDisc, rwdCmd)
                cmdParameterAdd("@enableLiqourDisc", DbType.Boolean, .vEnableLiqourDisc, rwdCmd)
                cmdParameterAdd("@enableAppeDisc", DbType.Boolean, .vEnableAppeDisc, rwdCmd)

            End With
            qualifyParameterDBCommand(rwdCmd)
            ' A count of 0 is treated as a failed insert, and the whole transaction is rolled back
            ' at the end.
            If rwdCmd.ExecuteNonQuery Then
            Else
                isError = True
            End If


            ' The builder and parameter list are reset so the transaction insert starts with no
            ' leftover SQL or values from the reward insert.
            sbStbExpSQL = New System.Text.StringBuilder
            rwdCmd.Parameters.Clear()

            sbStbExpSQL.Append("INSERT INTO [rewardPos].[dbo].[rewardTran]")
            sbStbExpSQL.Append(" ([ID],[rewardID],[orderID],[remark]")
            sbStbExpSQL.Append(" ,[tranAction],[operatorByName],[storeID]")
            sbStbExpSQL.Append(" ,[point],[terminal],[invoiceTime],[operatorByID],[lastUpdateTime])")
            sbStbExpSQL.Append(" VALUES (?,?,?,?,?,?,?,?,?,?,?,?)")
            rwdCmd.CommandText = sbStbExpSQL.ToString
            With initRewardTran
                cmdParameterAdd("@ID1", DbType.String, .vID, rwdCmd)
                cmdParameterAdd("@rewardID2", DbType.String, .vRewardID, rwdCmd)
                cmdParameterAdd("@orderID", DbType.String, .vOrderID, rwdCmd)
                cmdParameterAdd("@remark3", DbType.String, .vRemark, rwdCmd)
                cmdParameterAdd("@tranAction", DbType.String, .vTranAction, rwdCmd)
                cmdParameterAdd("@operatorByName", DbType.String, .vOperatorByName, rwdCmd)
                cmdParameterAdd("@storeID4", DbType.String, .vStoreID, rwdCmd)
                cmdParameterAdd("@point", DbType.Double, .vPoint, rwdCmd)
                cmdParameterAdd("@terminal", DbType.Int32, .vTerminal, rwdCmd)
                cmdParameterAdd("@invoiceTime", DbType.DateTime, .vInvoiceTime, rwdCmd)
                cmdParameterAdd("@operatorByID", DbType.String, .vOperatorByID, rwdCmd)
                ' The transaction's lastUpdateTime is taken from the current clock at the moment
                ' of saving, not from initRewardTran.
                cmdParameterAdd("@lastUpdateTime5", DbType.DateTime, Date.Now, rwdCmd)

            End With

            qualifyParameterDBCommand(rwdCmd)

            If rwdCmd.ExecuteNonQuery Then

            Else
                isError = True
            End If

            ' Both inserts have already run at this point. The flag decides whether they are kept
            ' together or dropped together.
            If isError Then
                rwdTrans.Rollback()
            Else
                rwdTrans.Commit()

            End If

        Catch ex As Exception
            ' An exception in either insert rolls back both rows, then the error is shown and
            ' False is returned.
            isError = True
            rwdTrans.Rollback()
            displayError(ex, errorType.sql, True, "", True)


        Finally
            If rwdCurrState = ConnectionState.Closed Then
                rwdConnection.Close()
            End If

        End Try

        If isError Then
            Return False
        Else
            Return True
        End If


    End Function

    ''' <summary>
    ''' Overwrites the profile fields of the reward row with the matching [ID]. No transaction is
    ''' used, because only one statement runs.
    ''' </summary>
    Public Function updateRewardInfo(ByVal initReward As reward) As Boolean
        If restaurant.vTypeRewardPointHostService = 1 Then
            Return globleRewardHostServices.updateRewardInfoWs(initReward)
        End If
        Dim rwdConnection As System.Data.Common.DbConnection
        Dim rwdCmd As System.Data.Common.DbCommand

        Dim sbStbExpSQL As New System.Text.StringBuilder

        rwdConnection = DBfactory.CreateConnection
        rwdConnection.ConnectionString = rwdConString
        rwdCmd = rwdConnection.CreateCommand
        rwdCmd.CommandType = CommandType.Text

        rwdCmd.Connection = rwdConnection

        ' The SET list leaves out currentPoint and previewPoint. Point balances change only
        ' through updateRewardAndRewardTran, so saving a profile cannot overwrite them.
        sbStbExpSQL.Append(" UPDATE [rewardPos].[dbo].[reward]")
        sbStbExpSQL.Append(" SET [rewardID] = ?,[password] = ?")
        sbStbExpSQL.Append(" ,[issueTime] = ?,[email] =?")
        sbStbExpSQL.Append(" ,[issueBy] = ?,[remark] = ?,[firstName] = ?")
        sbStbExpSQL.Append(" ,[lastName] = ?,[businessName] =?,[streetNumber] = ?")
        sbStbExpSQL.Append(" ,[streetName] =?,[apartmentNo] = ?,[address] = ?")
        sbStbExpSQL.Append(" ,[city] = ?,[state] = ?,[zip] = ?,[phoneNo] =?,[phoneNoExtension] = ?")

        sbStbExpSQL.AppendLine(" ,[storeID] = ?")
        sbStbExpSQL.AppendLine(" ,[xmlSetting] = ?")
        sbStbExpSQL.AppendLine(" ,[strDiscount] = ?")
        sbStbExpSQL.AppendLine(" ,[lastUpdateTime] = ?")
        sbStbExpSQL.AppendLine(" ,[expireTime] = ?")
        sbStbExpSQL.AppendLine(" ,[unActive] = ?")
        sbStbExpSQL.AppendLine(" ,[level] = ?")
        sbStbExpSQL.AppendLine(" ,[birthday] = ? ,[enableVipDisc] = ?,[enableLiqourDisc] = ?, enableAppeDisc = ?")
        sbStbExpSQL.Append(" WHERE [ID] = ?")

        ' The parameters are added before CommandText is assigned. What matters is that their
        ' order matches the SET list, with @ID last for the WHERE placeholder.
        With initReward
            cmdParameterAdd("@rewardID", DbType.String, .vRewardID, rwdCmd)
            cmdParameterAdd("@password", DbType.String, .vPassword, rwdCmd)
            cmdParameterAdd("@issueTime", DbType.DateTime, .vIssueTime, rwdCmd)
            cmdParameterAdd("@email", DbType.String, .vEmail, rwdCmd)
            cmdParameterAdd("@issueBy", DbType.String, .vIssueBy, rwdCmd)
            cmdParameterAdd("@remark", DbType.String, .vRemark, rwdCmd)
            cmdParameterAdd("@firstName", DbType.String, .vFirstName, rwdCmd)
            cmdParameterAdd("@lastName", DbType.String, .vLastName, rwdCmd)
            cmdParameterAdd("@businessName", DbType.String, .vBussinessName, rwdCmd)
            cmdParameterAdd("@streetNumber", DbType.String, .vStreetNumber, rwdCmd)
            cmdParameterAdd("@streetName", DbType.String, .vStreetName, rwdCmd)
            cmdParameterAdd("@apartmentNo", DbType.String, .vAptNo, rwdCmd)
            cmdParameterAdd("@address", DbType.String, .vAddress, rwdCmd)
            cmdParameterAdd("@city", DbType.String, .vCity, rwdCmd)
            cmdParameterAdd("@state", DbType.String, .vState, rwdCmd)
            cmdParameterAdd("@zip", DbType.String, .vZip, rwdCmd)
            cmdParameterAdd("@phoneNo", DbType.String, .vPhoneNo, rwdCmd)
            cmdParameterAdd("@phoneNoExtension", DbType.String, .vPhoneNoExtension, rwdCmd)
            cmdParameterAdd("@storeID", DbType.String, .vStoreID, rwdCmd)
            cmdParameterAdd("@xmlSetting", DbType.String, .vXmlSetting, rwdCmd)
            cmdParameterAdd("@strDiscount", DbType.String, .vStrDiscount, rwdCmd)
            cmdParameterAdd("@lastUpdateTime", DbType.DateTime, .vLastUpdateTime, rwdCmd)
            cmdParameterAdd("@expireTime", DbType.DateTime, .vExpireTime, rwdCmd)
            cmdParameterAdd("@unActive", DbType.Boolean, .vUnActive, rwdCmd)
            cmdParameterAdd("@level", DbType.Int32, .vLevel, rwdCmd)
            cmdParameterAdd("@birthday", DbType.DateTime, .vBirthday, rwdCmd)
            cmdParameterAdd("@enableVipDisc", DbType.Boolean, .vEnableVipDisc, rwdCmd)
            cmdParameterAdd("@enableLiqourDisc", DbType.Boolean, .vEnableLiqourDisc, rwdCmd)
            cmdParameterAdd("@enableAppeDisc", DbType.Boolean, .vEnableAppeDisc, rwdCmd)
            cmdParameterAdd("@ID", DbType.String, .vID, rwdCmd)


        End With


        rwdCmd.CommandText = sbStbExpSQL.ToString

        Dim rwdCurrState As ConnectionState
        rwdCurrState = rwdConnection.State
        ' Unlike the transactional methods, the connection is opened inside the Try. A failure to
        ' connect is shown and returns False.
        Try
            If rwdConnection.State = ConnectionState.Closed Then
                rwdConnection.Open()
            End If


            qualifyParameterDBCommand(rwdCmd)
            ' Exactly one row must change. An unknown ID (0 rows) returns False. So does a
            ' duplicated ID (2 rows), although those changes remain saved.
            If rwdCmd.ExecuteNonQuery = 1 Then
                Return True
            Else
                Return False
            End If

        Catch ex As Exception
            displayError(ex, errorType.sql, True, "", True)
            Return False
        Finally
            If rwdCurrState = ConnectionState.Closed Then
                rwdConnection.Close()
            End If
        End Try


    End Function

    ''' <summary>
    ''' Applies a transaction's points to the reward balance and records the transaction, both
    ''' inside one transaction. The balance row is found by rewardID, not by [ID].
    ''' </summary>
    Public Function updateRewardAndRewardTran(ByVal initRewardTran As rewardTran) As Boolean
        If restaurant.vTypeRewardPointHostService = 1 Then
            Return globleRewardHostServices.updateRewardAndRewardTranWs(initRewardTran)
        End If
        Dim isError As Boolean

        Dim rwdConnection As System.Data.Common.DbConnection
        Dim rwdCmd As System.Data.Common.DbCommand

        Dim sbStbExpSQL As New System.Text.StringBuilder
        Dim rwdTrans As System.Data.Common.DbTransaction

        'Let assume there is no error and negate if the err variable is true
        isError = False

        rwdConnection = DBfactory.CreateConnection
        rwdConnection.ConnectionString = rwdConString
        rwdCmd = rwdConnection.CreateCommand


        rwdCmd.Connection = rwdConnection
        rwdCmd.CommandType = CommandType.Text

        Dim rwdCurrState As ConnectionState
        rwdCurrState = rwdConnection.State

        If rwdConnection.State = ConnectionState.Closed Then
            rwdConnection.Open()
        End If

        rwdTrans = rwdConnection.BeginTransaction
        rwdCmd.Transaction = rwdTrans

        Try
            ' "Return" and "Redim" add vPoint to the balance. For example, currentPoint 50 with
            ' vPoint 10 becomes 60, and previewPoint becomes 50.
            If initRewardTran.vTranAction = "Return" Or initRewardTran.vTranAction = "Redim" Then

                sbStbExpSQL.Append("UPDATE [rewardPos].[dbo].[reward]")
                ' The right-hand sides of a SQL UPDATE read the row's values from before the
                ' update. So previewPoint gets the old currentPoint, even though currentPoint is
                ' changed in the same statement.
                sbStbExpSQL.Append(" SET [previewPoint] =  [currentPoint], [currentPoint] =  [currentPoint] + ? ")
                sbStbExpSQL.Append(" WHERE [rewardID] = ?")
                cmdParameterAdd("@currentPoint", DbType.Double, initRewardTran.vPoint, rwdCmd)
                cmdParameterAdd("@rewardID", DbType.String, initRewardTran.vRewardID, rwdCmd)


            ElseIf initRewardTran.vTranAction = "Voided" Or initRewardTran.vTranAction = "Sale" Then
                ' "Voided" and "Sale" subtract vPoint. For example, currentPoint 50 with vPoint 10
                ' becomes 40, and previewPoint becomes 50. The comparisons are exact and
                ' case-sensitive, so any other action text builds no update statement and adds no
                ' parameters.
                sbStbExpSQL.Append("UPDATE [rewardPos].[dbo].[reward]")
                sbStbExpSQL.Append(" SET [previewPoint] =  [currentPoint], [currentPoint] =  [currentPoint] - ? ")
                sbStbExpSQL.Append(" WHERE [rewardID] = ?")
                cmdParameterAdd("@currentPoint1", DbType.Double, initRewardTran.vPoint, rwdCmd)
                cmdParameterAdd("@rewardID2", DbType.String, initRewardTran.vRewardID, rwdCmd)

            End If

            rwdCmd.CommandText = sbStbExpSQL.ToString

            qualifyParameterDBCommand(rwdCmd)


            ' If no reward has this rewardID, 0 rows change and isError is set. The insert below
            ' still runs, but the rollback at the end discards it.
            If rwdCmd.ExecuteNonQuery Then
            Else
                isError = True
            End If


            sbStbExpSQL = New System.Text.StringBuilder
            rwdCmd.Parameters.Clear()

            ' Records the transaction itself. The same insert appears in
            ' addNewRewardAndTransaction, so column changes need to be made in both places.
            sbStbExpSQL.Append("INSERT INTO [rewardPos].[dbo].[rewardTran]")
            sbStbExpSQL.Append(" ([ID],[rewardID],[orderID],[remark]")
            sbStbExpSQL.Append(" ,[tranAction],[operatorByName],[storeID]")
            sbStbExpSQL.Append(" ,[point],[terminal],[invoiceTime],[operatorByID],[lastUpdateTime])")
            sbStbExpSQL.Append(" VALUES (?,?,?,?,?,?,?,?,?,?,?,?)")
            rwdCmd.CommandText = sbStbExpSQL.ToString
            With initRewardTran
                cmdParameterAdd("@ID", DbType.String, .vID, rwdCmd)
                cmdParameterAdd("@rewardID3", DbType.String, .vRewardID, rwdCmd)
                cmdParameterAdd("@orderID", DbType.String, .vOrderID, rwdCmd)
                cmdParameterAdd("@remark", DbType.String, .vRemark, rwdCmd)
                cmdParameterAdd("@tranAction", DbType.String, .vTranAction, rwdCmd)
                cmdParameterAdd("@operatorByName", DbType.String, .vOperatorByName, rwdCmd)
                cmdParameterAdd("@storeID", DbType.String, .vStoreID, rwdCmd)
                cmdParameterAdd("@point", DbType.Double, .vPoint, rwdCmd)
                cmdParameterAdd("@terminal", DbType.Int32, .vTerminal, rwdCmd)
                cmdParameterAdd("@invoiceTime", DbType.DateTime, .vInvoiceTime, rwdCmd)
                cmdParameterAdd("@operatorByID", DbType.String, .vOperatorByID, rwdCmd)
                cmdParameterAdd("@lastUpdateTime", DbType.DateTime, Date.Now, rwdCmd)

            End With

            qualifyParameterDBCommand(rwdCmd)

            If rwdCmd.ExecuteNonQuery Then

            Else
                isError = True
            End If


            ' Commit only when both the balance update and the transaction insert reported
            ' affected rows.
            If isError Then
                rwdTrans.Rollback()
            Else
                rwdTrans.Commit()

            End If

        Catch ex As Exception
            ' Any exception rolls back both the balance change and the insert, so the points are
            ' never half applied.
            isError = True
            rwdTrans.Rollback()
            displayError(ex, errorType.sql, True, "", True)


        Finally
            If rwdCurrState = ConnectionState.Closed Then
                rwdConnection.Close()
            End If

        End Try

        If isError Then
            Return False
        Else
            Return True
        End If


    End Function

    ''' <summary>
    ''' Loads the reward whose rewardID column matches. Note that the delete and update methods
    ''' match on [ID] instead. The result is never Nothing: not found and error both give a fresh
    ''' reward.
    ''' </summary>
    Public Function getReward(ByVal initRewardID As String) As reward
        If restaurant.vTypeRewardPointHostService = 1 Then
            Return globleRewardHostServices.getRewardWs(initRewardID)
        End If
        Dim rwdConnection As System.Data.Common.DbConnection
        Dim rwdCmd As System.Data.Common.DbCommand

        Dim rwdDbReader As System.Data.Common.DbDataReader

        ' If no row matches, this default instance is returned unchanged.
        Dim rwdRet As New reward


        rwdConnection = DBfactory.CreateConnection
        rwdConnection.ConnectionString = rwdConString
        rwdCmd = rwdConnection.CreateCommand
        rwdCmd.Connection = rwdConnection
        rwdCmd.CommandType = CommandType.Text
        rwdCmd.CommandText = "SELECT * FROM [rewardPos].[dbo].[reward] where rewardID = ?"
        cmdParameterAdd("@rewardID", DbType.String, initRewardID, rwdCmd)

        Dim rwdCurState As ConnectionState
        rwdCurState = rwdConnection.State
        Try
            If rwdConnection.State = ConnectionState.Closed Then
                rwdConnection.Open()
            End If



            qualifyParameterDBCommand(rwdCmd)
            rwdDbReader = rwdCmd.ExecuteReader(Data.CommandBehavior.Default)

            ' Each matching row overwrites the same object, so if rewardID is duplicated, the last
            ' row the reader returns wins.
            While rwdDbReader.Read
                With rwdRet
                    ' ToString turns a database NULL into an empty string, so the text fields
                    ' never fail on NULL.
                    .vID = rwdDbReader("ID").ToString
                    .vRewardID = rwdDbReader("rewardID").ToString
                    .vPassword = rwdDbReader("password").ToString
                    ' CDbl and CDate throw on a NULL value. A NULL in currentPoint, previewPoint
                    ' or issueTime ends the read in the outer Catch, which returns an empty
                    ' reward.
                    .vCurrentPoint = CDbl(rwdDbReader("currentPoint"))
                    .vPreviousPoint = CDbl(rwdDbReader("previewPoint"))
                    .vIssueTime = CDate(rwdDbReader("issueTime"))
                    .vIssueBy = rwdDbReader("issueBy").ToString
                    .vRemark = rwdDbReader("remark").ToString
                    .vFirstName = rwdDbReader("firstName").ToString
                    .vLastName = rwdDbReader("lastName").ToString
                    .vBussinessName = rwdDbReader("businessName").ToString
                    .vStreetNumber = rwdDbReader("streetNumber").ToString
                    .vStreetName = rwdDbReader("streetName").ToString
                    .vAptNo = rwdDbReader("apartmentNo").ToString
                    .vAddress = rwdDbReader("address").ToString
                    .vCity = rwdDbReader("city").ToString
                    .vState = rwdDbReader("state").ToString
                    .vZip = rwdDbReader("zip").ToString
                    .vPhoneNo = rwdDbReader("phoneNo").ToString
                    .vPhoneNoExtension = rwdDbReader("phoneNoExtension").ToString
                    .vEmail = rwdDbReader("email").ToString
                    .vStoreID = rwdDbReader("storeID").ToString
                    .vXmlSetting = rwdDbReader("xmlSetting").ToString
                    .vStrDiscount = rwdDbReader("strDiscount").ToString

                    ' The optional dates are each read in their own Try. A NULL or unconvertible
                    ' value leaves that property as the new reward had it, and the rest of the row
                    ' still loads.
                    Try
                        .vLastUpdateTime = CDate(rwdDbReader("lastUpdateTime"))
                    Catch ex As Exception

                    End Try

                    Try
                        ' expireTime and sychroTime go through ToString first, so a NULL becomes
                        ' an empty string, which CDate rejects, and the value is skipped.
                        .vExpireTime = CDate(rwdDbReader("expireTime").ToString)
                    Catch ex As Exception

                    End Try
                    ' The flag columns are read through valDB with 0 as its second argument, and
                    ' any non-zero result counts as True.
                    .vUnActive = valDB(rwdDbReader("unActive"), 0) <> 0
                    .vLevel = CInt(valDB(rwdDbReader("level"), 0))

                    Try
                        .vBirthday = CDate(rwdDbReader("birthday"))
                    Catch ex As Exception

                    End Try

                    Try
                        .vSychroTime = CDate(rwdDbReader("sychroTime").ToString)
                    Catch ex As Exception

                    End Try
                    .vEnableVipDisc = valDB(rwdDbReader("enableVipDisc"), 0) <> 0
                    .vEnableLiqourDisc = valDB(rwdDbReader("enableLiqourDisc"), 0) <> 0
                    .vEnableAppeDisc = valDB(rwdDbReader("enableAppeDisc"), 0) <> 0

                End With

            End While
            rwdDbReader.Close()

        Catch ex As Exception
            ' Any fields already filled from a failed row are dropped, and the caller gets the
            ' same empty reward as for no match.
            rwdRet = New reward
            displayError(ex, errorType.sql, True, "", True)
        Finally
            ' The connection was created closed, so it is closed again here whether the read
            ' succeeded or not.
            If rwdCurState = ConnectionState.Closed Then
                rwdConnection.Close()
            End If
        End Try

        Return rwdRet

    End Function

#End Region

End Class

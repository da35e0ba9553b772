Imports System.Data.Common
Imports System.Text

Partial Public Class dbService

    ''' <summary>
    ''' Looks up one deduction item by ID, or by itemID and type when no ID is given.
    ''' </summary>
    Function getItemDeduct(ByVal initItemID As String, ByVal initType As Integer, Optional initID As String = "") As itemDeduct
        ' Every method here builds its connection from the DBfactory and cusConString members in
        ' the same way, so a change to either one affects all of them.
        Dim objConnection As System.Data.Common.DbConnection = DBfactory.CreateConnection
        objConnection.ConnectionString = cusConString

        Dim objCommand As System.Data.Common.DbCommand
        objCommand = objConnection.CreateCommand()
        Dim objsqlReader As Common.DbDataReader
        Dim currentRecord As New itemDeduct(0)

        objCommand.Connection = objConnection
        objCommand.CommandType = CommandType.Text
        ' A non-empty initID selects by ID alone and ignores initItemID and initType.
        If initID = "" Then
            ' The "?" placeholders are positional. The cmdParameterAdd calls must therefore add
            ' the itemID value before the type value, whatever names they carry.
            objCommand.CommandText = "SELECT *  FROM [customerPos].[dbo].[itemDeduct] where itemID = ? and type = ?"
            cmdParameterAdd("@itemID", DbType.String, initItemID, objCommand)
            cmdParameterAdd("@type", DbType.Int32, initType, objCommand)
        Else
            ' This branch binds a single parameter for its single placeholder. initItemID and
            ' initType are never added to the command.
            objCommand.CommandText = "SELECT *  FROM [customerPos].[dbo].[itemDeduct] where ID = ?"
            cmdParameterAdd("@ID", DbType.String, initID, objCommand)
        End If
        ' The connection is closed afterward only if it was closed before the call, so a
        ' connection found open is left open.
        Dim originalConnectionState As ConnectionState = objConnection.State
        Try
            If objConnection.State = ConnectionState.Closed Then
                objConnection.Open()
            End If

            ' Each method here calls this on the command only after its text and parameters are
            ' complete, just before the command runs.
            qualifyParameterDBCommand(objCommand)
            ' CommandBehavior.Default does not close the connection when the reader closes.
            ' Closing the connection stays with the Finally block.
            objsqlReader = objCommand.ExecuteReader(CommandBehavior.Default)
            ' Each row overwrites the same record, so when several rows match, the last one read
            ' is returned. With no rows, the blank itemDeduct(0) is returned.
            While objsqlReader.Read

                ' Text columns go through ToString, so a database NULL there becomes an empty
                ' string. The other columns, such as amounts, times, flags, counts and terminalNo,
                ' are assigned exactly as the reader returns them.
                currentRecord.vID = objsqlReader("ID").ToString
                currentRecord.vItemID = objsqlReader("itemID").ToString
                currentRecord.vAmount = objsqlReader("amount")
                currentRecord.vAmountRate = objsqlReader("amountRate")
                currentRecord.vExpireTime = objsqlReader("expireTime")
                currentRecord.vInvoiceTime = objsqlReader("invoiceTime")
                currentRecord.vIsPercentage = objsqlReader("isPercentage")
                currentRecord.vIssueTime = objsqlReader("issueTime")
                currentRecord.vItemDescription = objsqlReader("itemDescription")
                currentRecord.vNumOfUse = objsqlReader("numOfUse")
                currentRecord.vTotalUse = objsqlReader("totalUse")
                currentRecord.vType = objsqlReader("type")
                currentRecord.vOperatorByID = objsqlReader("operatorByID").ToString
                currentRecord.vOperatorByName = objsqlReader("operatorByName").ToString
                currentRecord.vTerminalNo = objsqlReader("terminalNo")

                ' The store and contact columns are filled here but not in
                ' getAllItemDeductSummary. Only a record from this method carries them.
                currentRecord.vStoreID = objsqlReader("storeID").ToString
                currentRecord.vFirstName = objsqlReader("firstName").ToString
                currentRecord.vLastName = objsqlReader("lastName").ToString
                currentRecord.vBussinessName = objsqlReader("businessName").ToString
                currentRecord.vStreetNumber = objsqlReader("streetNumber").ToString
                currentRecord.vStreetName = objsqlReader("streetName").ToString
                currentRecord.vAptNo = objsqlReader("apartmentNo").ToString
                currentRecord.vAddress = objsqlReader("address").ToString
                currentRecord.vCity = objsqlReader("city").ToString
                currentRecord.vState = objsqlReader("state").ToString
                currentRecord.vZip = objsqlReader("zip").ToString
                currentRecord.vEmail = objsqlReader("email").ToString
                currentRecord.vPhoneNo = objsqlReader("phoneNo").ToString
                currentRecord.vPhoneNoExtension = objsqlReader("phoneNoExtension").ToString
                currentRecord.vRemark = objsqlReader("remark").ToString
            End While
            ' This line is reached only when the loop ends without error. The Finally block then
            ' closes the connection if this method opened it.
            objsqlReader.Close()
        Catch ex As Exception
            ' On failure a blank record is returned, the same as when nothing matches, so callers
            ' cannot tell the two apart.
            currentRecord = New itemDeduct(0)
            ' Every Catch in this file makes this same displayError call with the sql error type
            ' before producing its failure result.
            displayError(ex, defineVariable.errorType.sql, True, "", True)
        Finally
            If originalConnectionState = ConnectionState.Closed Then
                objConnection.Close()
            End If
        End Try
        ' The returned record is never Nothing, because both the initial value and the failure
        ' value are new itemDeduct(0) instances.
        Return currentRecord
    End Function

    ''' <summary>
    ''' Inserts the item with the ID the caller supplies; no ID is generated here.
    ''' </summary>
    Function addNewItemDeduct(ByVal initItemDeduct As itemDeduct) As Boolean
        Dim objConnection As System.Data.Common.DbConnection
        Dim objCommand As System.Data.Common.DbCommand
        ' The statement is built with AppendLine. The line breaks it adds are only whitespace to
        ' SQL.
        Dim strSQL As New StringBuilder
        objConnection = DBfactory.CreateConnection
        objConnection.ConnectionString = cusConString
        objCommand = objConnection.CreateCommand
        objCommand.CommandType = CommandType.Text
        objCommand.Connection = objConnection

        ' Thirty columns are listed with ID first. A column added here needs a matching "?" in
        ' VALUES and a cmdParameterAdd call at the same position.
        strSQL.AppendLine(" INSERT INTO [customerPos].[dbo].[itemDeduct]")
        strSQL.AppendLine(" ([ID]")
        strSQL.AppendLine(" ,[itemID]")
        strSQL.AppendLine(" ,[itemDescription]")
        strSQL.AppendLine(" ,[amount]")
        strSQL.AppendLine(" ,[amountRate]")
        strSQL.AppendLine(" ,[isPercentage]")
        strSQL.AppendLine(" ,[totalUse]")
        strSQL.AppendLine(" ,[numOfUse]")
        strSQL.AppendLine(" ,[type]")
        strSQL.AppendLine(" ,[expireTime]")
        strSQL.AppendLine(" ,[issueTime]")
        strSQL.AppendLine(" ,[invoiceTime]")
        strSQL.AppendLine(" ,[operatorByID]")
        strSQL.AppendLine(" ,[operatorByName]")
        strSQL.AppendLine(" ,[terminalNo]")
        strSQL.AppendLine(" ,[storeID]")
        strSQL.AppendLine(" ,[firstName]")
        strSQL.AppendLine(" ,[lastName]")
        strSQL.AppendLine(" ,[businessName]")
        strSQL.AppendLine(" ,[streetNumber]")
        strSQL.AppendLine(" ,[streetName]")
        strSQL.AppendLine(" ,[apartmentNo]")
        strSQL.AppendLine(" ,[address]")
        strSQL.AppendLine(" ,[city]")
        strSQL.AppendLine(" ,[state]")
        strSQL.AppendLine(" ,[zip]")
        strSQL.AppendLine(" ,[email]")
        strSQL.AppendLine(" ,[phoneNo]")
        strSQL.AppendLine(" ,[phoneNoExtension]")
        strSQL.AppendLine(" ,[remark])")
        ' The 30 placeholders bind by position, so the parameters below must stay in the same
        ' order as the column list above.
        strSQL.AppendLine(" VALUES (?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?)")

        With initItemDeduct
            ' The DbType follows each column's role: Double for amount and amountRate, Boolean for
            ' isPercentage, Int32 for totalUse, numOfUse, type and terminalNo, DateTime for the
            ' three times, and String for the rest.
            cmdParameterAdd("@ID", DbType.String, .vID, objCommand)
            cmdParameterAdd("@itemID", DbType.String, .vItemID, objCommand)
            cmdParameterAdd("@itemDescription", DbType.String, .vItemDescription, objCommand)
            cmdParameterAdd("@amount", DbType.Double, .vAmount, objCommand)
            cmdParameterAdd("@amountRate", DbType.Double, .vAmountRate, objCommand)
            cmdParameterAdd("@isPercentage", DbType.Boolean, .vIsPercentage, objCommand)
            cmdParameterAdd("@totalUse", DbType.Int32, .vTotalUse, objCommand)
            cmdParameterAdd("@numOfUse", DbType.Int32, .vNumOfUse, objCommand)
            cmdParameterAdd("@type", DbType.Int32, .vType, objCommand)
            cmdParameterAdd("@expireTime", DbType.DateTime, .vExpireTime, objCommand)
            cmdParameterAdd("@issueTime", DbType.DateTime, .vIssueTime, objCommand)
            cmdParameterAdd("@invoiceTime", DbType.DateTime, .vInvoiceTime, objCommand)
            cmdParameterAdd("@operatorByID", DbType.String, .vOperatorByID, objCommand)
            cmdParameterAdd("@operatorByName", DbType.String, .vOperatorByName, objCommand)
            cmdParameterAdd("@terminalNo", DbType.Int32, .vTerminalNo, objCommand)
            cmdParameterAdd("@storeID", DbType.String, .vStoreID, objCommand)
            cmdParameterAdd("@firstName", DbType.String, .vFirstName, objCommand)
            cmdParameterAdd("@lastName", DbType.String, .vLastName, objCommand)
            cmdParameterAdd("@businessName", DbType.String, .vBussinessName, objCommand)
            cmdParameterAdd("@streetNumber", DbType.String, .vStreetNumber, objCommand)
            cmdParameterAdd("@streetName", DbType.String, .vStreetName, objCommand)
            cmdParameterAdd("@apartmentNo", DbType.String, .vAptNo, objCommand)
            cmdParameterAdd("@address", DbType.String, .vAddress, objCommand)
            cmdParameterAdd("@city", DbType.String, .vCity, objCommand)
            cmdParameterAdd("@state", DbType.String, .vState, objCommand)
            cmdParameterAdd("@zip", DbType.String, .vZip, objCommand)
            cmdParameterAdd("@email", DbType.String, .vEmail, objCommand)
            cmdParameterAdd("@phoneNo", DbType.String, .vPhoneNo, objCommand)
            cmdParameterAdd("@phoneNoExtension", DbType.String, .vPhoneNoExtension, objCommand)
            cmdParameterAdd("@remark", DbType.String, .vRemark, objCommand)
        End With

        objCommand.CommandText = strSQL.ToString
        Dim originalConnectionState As ConnectionState = objConnection.State
        Try
            If objConnection.State = ConnectionState.Closed Then
                objConnection.Open()
            End If
            qualifyParameterDBCommand(objCommand)
            ' Succeeds only when exactly one row is inserted.
            If objCommand.ExecuteNonQuery() <> 1 Then Return False
            Return True
        Catch ex As Exception
            displayError(ex, defineVariable.errorType.sql, True, "", True)
            ' Any exception, including the database rejecting the row, is reported and turned into
            ' False. The caller sees the same result as for an insert that affected no row.
            Return False
        Finally
            If originalConnectionState = ConnectionState.Closed Then
                objConnection.Close()
            End If
        End Try
    End Function

    ''' <summary>
    ''' Records initNumOfUse uses against the item with the given itemID and type, with rules that
    ''' differ by type.
    ''' </summary>
    Function updateDeductItemTran(ByVal initItemID As String, ByVal initNumOfUse As Integer, ByVal initType As Integer) As Boolean
        Dim objConnection As System.Data.Common.DbConnection
        Dim objCommand As System.Data.Common.DbCommand
        Dim strSQL As New StringBuilder
        objConnection = DBfactory.CreateConnection
        objConnection.ConnectionString = cusConString
        objCommand = objConnection.CreateCommand
        objCommand.CommandType = CommandType.Text
        objCommand.Connection = objConnection

        ' Only types 1, 2 and 3 build a statement, and type 1 is the only one with a usage limit.
        If initType = 1 Then
            strSQL.Append("UPDATE [customerPos].[dbo].[itemDeduct]")
            ' Only type 1 stamps invoiceTime with the current time. The type 2 and 3 statements
            ' leave the stored invoiceTime unchanged.
            strSQL.Append(" SET [numOfUse] = [numOfUse] + ?,[invoiceTime] = ?")
            ' The extra guard stops a type 1 increment from pushing numOfUse past totalUse. With
            ' totalUse 5 and numOfUse 4, adding 1 updates the row, but adding 2 matches no row and
            ' the method returns False.
            strSQL.Append(" WHERE itemID = ? and type = ? and totalUse >= numOfUse + ?")
            ' Parameters are added in placeholder order: the SET increment, invoiceTime, itemID,
            ' type, and then the increment again for the guard.
            cmdParameterAdd("@numOfUse", DbType.Int32, initNumOfUse, objCommand)
            ' Date.Now is the local clock of the machine running this code, not the database
            ' server's clock.
            cmdParameterAdd("@invoiceTime", DbType.DateTime, Date.Now, objCommand)
            cmdParameterAdd("@itemID", DbType.String, initItemID, objCommand)
            cmdParameterAdd("@type", DbType.Int32, initType, objCommand)
            ' The use count is bound a second time under its own name because "?" placeholders
            ' bind by position, so each occurrence needs its own parameter.
            cmdParameterAdd("@numOfUse1", DbType.Int32, initNumOfUse, objCommand)
        ElseIf initType = 2 Then
            ' Types 2 and 3 build the same statement with no upper limit, so numOfUse can pass
            ' totalUse. With totalUse 5 and numOfUse 5, adding 1 still updates the row.
            strSQL.Append("UPDATE [customerPos].[dbo].[itemDeduct]")
            strSQL.Append(" SET [numOfUse] = [numOfUse] + ?")
            strSQL.Append(" WHERE itemID = ? and type = ? ")
            ' The numbered suffixes only keep the names distinct. Binding is still positional, in
            ' the order increment, itemID, type.
            cmdParameterAdd("@numOfUse2", DbType.Int32, initNumOfUse, objCommand)
            cmdParameterAdd("@itemID3", DbType.String, initItemID, objCommand)
            cmdParameterAdd("@type4", DbType.Int32, initType, objCommand)
        ElseIf initType = 3 Then
            strSQL.Append("UPDATE [customerPos].[dbo].[itemDeduct]")
            strSQL.Append(" SET [numOfUse] = [numOfUse] + ?")
            strSQL.Append(" WHERE itemID = ? and type = ? ")
            cmdParameterAdd("@numOfUse5", DbType.Int32, initNumOfUse, objCommand)
            cmdParameterAdd("@itemID6", DbType.String, initItemID, objCommand)
            cmdParameterAdd("@type7", DbType.Int32, initType, objCommand)
        End If

        ' For a type other than 1, 2 or 3 no branch ran, so the text is empty and no parameter
        ' exists. No row can change, and the method returns False through either the row-count
        ' check or the Catch block.
        objCommand.CommandText = strSQL.ToString
        Dim originalConnectionState As ConnectionState = objConnection.State
        Try
            If objConnection.State = ConnectionState.Closed Then
                objConnection.Open()
            End If
            qualifyParameterDBCommand(objCommand)
            ' Exactly one row must change. Zero rows (unknown itemID, wrong type, or the type 1
            ' limit) return False. Several rows sharing itemID and type also return False, though
            ' the update has already been applied to all of them.
            If objCommand.ExecuteNonQuery() <> 1 Then Return False
            Return True
        Catch ex As Exception
            displayError(ex, defineVariable.errorType.sql, True, "", True)
            Return False
        Finally
            If originalConnectionState = ConnectionState.Closed Then
                objConnection.Close()
            End If
        End Try
    End Function

    ''' <summary>
    ''' Returns the next itemID for a type as a string, or "" when the lookup fails.
    ''' </summary>
    Function getMaxItemDeductItemID(ByVal initType As Integer) As String
        Dim objConnection As System.Data.Common.DbConnection = DBfactory.CreateConnection
        objConnection.ConnectionString = cusConString

        Dim objCommand As System.Data.Common.DbCommand
        objCommand = objConnection.CreateCommand()
        objCommand.Connection = objConnection
        objCommand.CommandType = CommandType.Text
        ' All itemIDs of the type are fetched and the maximum is found in code, so the values are
        ' compared as numbers rather than as strings. As text, "999" would rank above "1000"; the
        ' numeric comparison below picks 1000.
        objCommand.CommandText = "SELECT [itemID] FROM [customerPos].[dbo].[itemDeduct] where type = ?"
        cmdParameterAdd("@type", DbType.Int32, initType, objCommand)

        Dim objsqlReader As Common.DbDataReader
        ' A Double starts at 0 in VB. With no rows the loop never runs, the value stays 0, and the
        ' 1000 start below applies.
        Dim currentRecord As Double
        Dim originalConnectionState As ConnectionState = objConnection.State
        Try
            If objConnection.State = ConnectionState.Closed Then
                objConnection.Open()
            End If

            qualifyParameterDBCommand(objCommand)
            objsqlReader = objCommand.ExecuteReader(CommandBehavior.Default)
            While objsqlReader.Read

                ' The running maximum starts at 0 and Math.Max only keeps the larger value.
                ' itemIDs that convert to negative numbers never replace it, so -1 can come only
                ' from the Catch block.
                currentRecord = Math.Max(currentRecord, CDbl(posCommonApi.Val(objsqlReader("itemID").ToString)))
            End While
            objsqlReader.Close()
        Catch ex As Exception
            currentRecord = -1
            displayError(ex, defineVariable.errorType.sql, True, "", True)
        Finally
            If originalConnectionState = ConnectionState.Closed Then
                objConnection.Close()
            End If
        End Try
        ' -1 marks a failed query and yields an empty string. A parsed maximum of 0 starts
        ' numbering at 1000. Otherwise the next number is max + 1, so a maximum itemID of "1057"
        ' gives "1058". The Double result is converted to String on return.
        If currentRecord = -1 Then
            Return ""
        ElseIf currentRecord = 0 Then
            ' This branch also covers a type whose itemIDs all convert to 0 or less. For example,
            ' the values "0" and "-5" still give "1000".
            Return 1000 + currentRecord
        Else
            ' Nothing is written here. Two calls made before any insert with the returned number
            ' give the same result.
            Return currentRecord + 1
        End If
    End Function

    ''' <summary>
    ''' Checks how many rows share the given itemID and type.
    ''' </summary>
    Function isDuplicateDeductItem(ByVal initItemID As String, ByVal initType As Integer) As Boolean
        Dim objConnection As System.Data.Common.DbConnection = DBfactory.CreateConnection
        objConnection.ConnectionString = cusConString

        Dim objCommand As System.Data.Common.DbCommand = objConnection.CreateCommand()
        objCommand.Connection = objConnection

        objCommand.CommandType = CommandType.Text
        ' count(*) always yields exactly one row, even when nothing matches. The loop therefore
        ' runs once and reads the value under the alias counts.
        objCommand.CommandText = "SELECT count(*) as counts FROM [customerPos].[dbo].[itemDeduct] where itemID = ? and type = ?"
        cmdParameterAdd("@itemID", DbType.String, initItemID, objCommand)
        cmdParameterAdd("@type", DbType.Int32, initType, objCommand)
        Dim objsqlReader As Common.DbDataReader
        ' This variable holds the count as a Double. The value -1 is set only on the failure path.
        Dim currentRecord As Double
        Dim originalConnectionState As ConnectionState = objConnection.State
        Try
            If objConnection.State = ConnectionState.Closed Then
                objConnection.Open()
            End If
            qualifyParameterDBCommand(objCommand)
            objsqlReader = objCommand.ExecuteReader(CommandBehavior.Default)
            While objsqlReader.Read

                currentRecord = objsqlReader("counts")
            End While
            objsqlReader.Close()
        Catch ex As Exception
            currentRecord = -1
            displayError(ex, defineVariable.errorType.sql, True, "", True)
        Finally
            If originalConnectionState = ConnectionState.Closed Then
                objConnection.Close()
            End If
        End Try
        ' Only a count above one returns True. A single matching row, no row, or a failed query
        ' (count set to -1) all return False.
        If currentRecord > 1 Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Deletes by ID and returns True when at least one row was removed. It returns False when no
    ''' row has that ID or the statement fails; a failure is also reported through displayError.
    ''' </summary>
    Function deletedItemDeduct(ByVal initID As String) As Boolean
        Dim objConnection As System.Data.Common.DbConnection
        Dim objCommand As System.Data.Common.DbCommand
        Dim strSQL As New StringBuilder
        objConnection = DBfactory.CreateConnection
        objConnection.ConnectionString = cusConString
        objCommand = objConnection.CreateCommand
        objCommand.CommandType = CommandType.Text
        objCommand.Connection = objConnection

        ' Only ID is matched here, so itemID and type play no part. The row is removed outright,
        ' not flagged.
        strSQL.Append("DELETE FROM [customerPos].[dbo].[itemDeduct] where ID = ?")

        cmdParameterAdd("@ID", DbType.String, initID, objCommand)

        objCommand.CommandText = strSQL.ToString
        Dim originalConnectionState As ConnectionState = objConnection.State
        Try
            If objConnection.State = ConnectionState.Closed Then
                objConnection.Open()
            End If
            qualifyParameterDBCommand(objCommand)
            ' Any number of deleted rows above zero counts as success, unlike the updates, which
            ' require exactly one row.
            If objCommand.ExecuteNonQuery() = 0 Then Return False
            Return True
        Catch ex As Exception
            displayError(ex, defineVariable.errorType.sql, True, "", True)
            Return False
        Finally
            If originalConnectionState = ConnectionState.Closed Then
                objConnection.Close()
            End If
        End Try
    End Function

    ''' <summary>
    ''' Overwrites every column of the row with the item's ID, numOfUse included. Uses recorded
    ''' since the item was read are replaced by the count it carries.
    ''' </summary>
    Function updateDeductItem(ByVal initItemDeduct As itemDeduct) As Boolean
        Dim objConnection As System.Data.Common.DbConnection
        Dim objCommand As System.Data.Common.DbCommand
        Dim strSQL As New StringBuilder
        objConnection = DBfactory.CreateConnection
        objConnection.ConnectionString = cusConString
        objCommand = objConnection.CreateCommand
        objCommand.CommandType = CommandType.Text
        objCommand.Connection = objConnection

        ' ID appears only in the WHERE clause and never in SET, so this method cannot change a
        ' row's ID. itemID and type can change, which changes what getItemDeduct and
        ' updateDeductItemTran find for the old and new pairs.
        strSQL.AppendLine(" UPDATE [customerPos].[dbo].[itemDeduct]")
        strSQL.AppendLine(" SET [itemID] = ?")
        strSQL.AppendLine(" ,[itemDescription] = ?")
        strSQL.AppendLine(" ,[amount] = ?")
        strSQL.AppendLine(" ,[amountRate] = ?")
        strSQL.AppendLine(" ,[isPercentage] = ?")
        strSQL.AppendLine(" ,[totalUse] = ?")
        strSQL.AppendLine(" ,[numOfUse] = ?")
        strSQL.AppendLine(" ,[type] = ?")
        strSQL.AppendLine(" ,[expireTime] = ?")
        strSQL.AppendLine(" ,[issueTime] = ?")
        strSQL.AppendLine(" ,[invoiceTime] = ?")
        strSQL.AppendLine(" ,[operatorByID] = ?")
        strSQL.AppendLine(" ,[operatorByName] = ?")
        strSQL.AppendLine(" ,[terminalNo] = ?")
        strSQL.AppendLine(" ,[storeID] = ?")
        strSQL.AppendLine(" ,[firstName] = ?")
        strSQL.AppendLine(" ,[lastName] = ?")
        strSQL.AppendLine(" ,[businessName] = ?")
        strSQL.AppendLine(" ,[streetNumber] = ?")
        strSQL.AppendLine(" ,[streetName] = ?")
        strSQL.AppendLine(" ,[apartmentNo] = ?")
        strSQL.AppendLine(" ,[address] = ?")
        strSQL.AppendLine(" ,[city] = ?")
        strSQL.AppendLine(" ,[state] = ?")
        strSQL.AppendLine(" ,[zip] = ?")
        strSQL.AppendLine(" ,[email] = ?")
        strSQL.AppendLine(" ,[phoneNo] = ?")
        strSQL.AppendLine(" ,[phoneNoExtension] = ?")
        strSQL.AppendLine(" ,[remark] = ?")
        strSQL.Append(" WHERE [ID] = ?")

        With initItemDeduct
            ' Parameters follow the SET list in exact order. A column added to SET needs its
            ' parameter inserted at the same position, before the ID parameter.
            cmdParameterAdd("@itemID", DbType.String, .vItemID, objCommand)
            cmdParameterAdd("@itemDescription", DbType.String, .vItemDescription, objCommand)
            cmdParameterAdd("@amount", DbType.Double, .vAmount, objCommand)
            cmdParameterAdd("@amountRate", DbType.Double, .vAmountRate, objCommand)
            cmdParameterAdd("@isPercentage", DbType.Boolean, .vIsPercentage, objCommand)
            cmdParameterAdd("@totalUse", DbType.Int32, .vTotalUse, objCommand)
            cmdParameterAdd("@numOfUse", DbType.Int32, .vNumOfUse, objCommand)
            cmdParameterAdd("@type", DbType.Int32, .vType, objCommand)
            cmdParameterAdd("@expireTime", DbType.DateTime, .vExpireTime, objCommand)
            cmdParameterAdd("@issueTime", DbType.DateTime, .vIssueTime, objCommand)
            cmdParameterAdd("@invoiceTime", DbType.DateTime, .vInvoiceTime, objCommand)
            cmdParameterAdd("@operatorByID", DbType.String, .vOperatorByID, objCommand)
            cmdParameterAdd("@operatorByName", DbType.String, .vOperatorByName, objCommand)
            cmdParameterAdd("@terminalNo", DbType.Int32, .vTerminalNo, objCommand)
            cmdParameterAdd("@storeID", DbType.String, .vStoreID, objCommand)
            cmdParameterAdd("@firstName", DbType.String, .vFirstName, objCommand)
            cmdParameterAdd("@lastName", DbType.String, .vLastName, objCommand)
            cmdParameterAdd("@businessName", DbType.String, .vBussinessName, objCommand)
            cmdParameterAdd("@streetNumber", DbType.String, .vStreetNumber, objCommand)
            cmdParameterAdd("@streetName", DbType.String, .vStreetName, objCommand)
            cmdParameterAdd("@apartmentNo", DbType.String, .vAptNo, objCommand)
            cmdParameterAdd("@address", DbType.String, .vAddress, objCommand)
            cmdParameterAdd("@city", DbType.String, .vCity, objCommand)
            cmdParameterAdd("@state", DbType.String, .vState, objCommand)
            cmdParameterAdd("@zip", DbType.String, .vZip, objCommand)
            cmdParameterAdd("@email", DbType.String, .vEmail, objCommand)
            cmdParameterAdd("@phoneNo", DbType.String, .vPhoneNo, objCommand)
            cmdParameterAdd("@phoneNoExtension", DbType.String, .vPhoneNoExtension, objCommand)
            cmdParameterAdd("@remark", DbType.String, .vRemark, objCommand)

            ' ID is added last because its placeholder sits in the WHERE clause after all the SET
            ' placeholders.
            cmdParameterAdd("@ID", DbType.String, .vID, objCommand)
        End With

        objCommand.CommandText = strSQL.ToString
        Dim originalConnectionState As ConnectionState = objConnection.State
        Try
            If objConnection.State = ConnectionState.Closed Then
                objConnection.Open()
            End If
            qualifyParameterDBCommand(objCommand)
            ' An ID that matches no row returns False without any error being reported. Only a
            ' single changed row counts as success.
            If objCommand.ExecuteNonQuery() <> 1 Then Return False
            Return True
        Catch ex As Exception
            displayError(ex, defineVariable.errorType.sql, True, "", True)
            Return False
        Finally
            If originalConnectionState = ConnectionState.Closed Then
                objConnection.Close()
            End If
        End Try
    End Function

    ''' <summary>
    ''' Lists items of one type issued between two times, optionally narrowed by terminal, employee
    ''' and store.
    ''' </summary>
    Function getAllItemDeductSummary(ByVal initStartTime As Date, ByVal initStopTime As Date, ByVal initType As Integer, Optional initTerminalNo As Integer = -1, Optional initEmployeeID As String = "", Optional initStoreID As String = "") As List(Of itemDeduct)
        Dim objConnection As System.Data.Common.DbConnection = DBfactory.CreateConnection
        objConnection.ConnectionString = cusConString

        Dim objCommand As System.Data.Common.DbCommand = objConnection.CreateCommand
        Dim objsqlReader As Common.DbDataReader
        ' This first instance is never added to the list, because each row read replaces it with a
        ' fresh record before the Add.
        Dim currentRecord As New itemDeduct(0)
        Dim returnListingOfRecord As New List(Of itemDeduct)
        Dim strSQL As New StringBuilder

        objCommand.Connection = objConnection
        objCommand.CommandType = CommandType.Text

        ' between includes both initStartTime and initStopTime.
        strSQL.Append("SELECT *  FROM [customerPos].[dbo].[itemDeduct] where type = ? and issueTime between ? and ? ")
        cmdParameterAdd("@type", DbType.Int32, initType, objCommand)
        ' Start and stop bind by position in that order. A start later than the stop matches no
        ' rows, since BETWEEN needs the low bound first.
        cmdParameterAdd("@issueTime", DbType.DateTime, initStartTime, objCommand)
        cmdParameterAdd("@issueTime1", DbType.DateTime, initStopTime, objCommand)
        ' -1 and empty strings mean no filter. Each clause is appended together with its parameter
        ' so placeholder order keeps matching parameter order.
        If initTerminalNo <> -1 Then
            strSQL.Append(" and [terminalNo] = ?")
            cmdParameterAdd("@terminalNo", DbType.Int32, initTerminalNo, objCommand)
        End If
        If initEmployeeID <> "" Then
            strSQL.Append(" and [operatorByID] = ?")
            cmdParameterAdd("@operatorByID", DbType.String, initEmployeeID, objCommand)
        End If
        If initStoreID <> "" Then
            strSQL.Append(" and [storeID] = ?")
            cmdParameterAdd("@storeID", DbType.String, initStoreID, objCommand)
        End If
        objCommand.CommandText = strSQL.ToString
        Dim originalConnectionState As ConnectionState = objConnection.State
        Try
            If objConnection.State = ConnectionState.Closed Then
                objConnection.Open()
            End If

            qualifyParameterDBCommand(objCommand)
            objsqlReader = objCommand.ExecuteReader(CommandBehavior.Default)
            While objsqlReader.Read
                ' A new record per row keeps the list entries from sharing one object.
                currentRecord = New itemDeduct(0)
                currentRecord.vID = objsqlReader("ID").ToString
                currentRecord.vItemID = objsqlReader("itemID").ToString
                ' Columns are handled as in getItemDeduct: text columns go through ToString and
                ' the others are assigned as returned.
                currentRecord.vAmount = objsqlReader("amount")
                currentRecord.vAmountRate = objsqlReader("amountRate")
                currentRecord.vExpireTime = objsqlReader("expireTime")
                currentRecord.vInvoiceTime = objsqlReader("invoiceTime")
                currentRecord.vIsPercentage = objsqlReader("isPercentage")
                currentRecord.vIssueTime = objsqlReader("issueTime")
                currentRecord.vItemDescription = objsqlReader("itemDescription")
                currentRecord.vNumOfUse = objsqlReader("numOfUse")
                currentRecord.vTotalUse = objsqlReader("totalUse")
                currentRecord.vType = objsqlReader("type")
                currentRecord.vOperatorByID = objsqlReader("operatorByID").ToString
                currentRecord.vOperatorByName = objsqlReader("operatorByName").ToString
                ' Only these columns are read. The store and contact fields keep the defaults of
                ' itemDeduct(0).
                currentRecord.vTerminalNo = objsqlReader("terminalNo")
                returnListingOfRecord.Add(currentRecord)
            End While
            objsqlReader.Close()
        Catch ex As Exception
            ' On failure any rows already read are discarded and an empty list is returned.
            returnListingOfRecord = New List(Of itemDeduct)
            displayError(ex, defineVariable.errorType.sql, True, "", True)
        Finally
            If originalConnectionState = ConnectionState.Closed Then
                objConnection.Close()
            End If
        End Try
        ' The query has no ORDER BY, so the list comes back in whatever order the database
        ' returns, not necessarily by issueTime.
        Return returnListingOfRecord
    End Function
End Class

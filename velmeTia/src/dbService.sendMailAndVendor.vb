' Reads and writes rows of a custSendInfo table and a vendor table, and lists distinct customer
' email addresses, all through ADO.NET's provider-neutral DbConnection and DbCommand types. Each
' method creates its own connection from DBfactory and sets a connection string field:
' cusConString for the send-info and email queries, invConString for vendors. It then builds SQL
' text in a StringBuilder with positional "?" placeholders, adds the values through
' cmdParameterAdd in placeholder order, and calls qualifyParameterDBCommand just before executing.
' Errors inside the Try blocks are reported through displayError and turned into False, an empty
' list or an empty object rather than rethrown.
Imports System.Text
Imports Newtonsoft.Json
Imports System.Web.HttpUtility

Partial Public Class dbService

#Region "send mail"
    ''' <summary>
    ''' Overwrites every column of the custSendInfo row whose ID equals vID, including createdDate,
    ''' so the caller must pass the stored createdDate to keep it. Returns True only when the
    ''' database reports at least one changed row.
    ''' </summary>
    Public Function updateCusSendInfo(initCustSendInfo As cusSendInfo) As Boolean
        Dim DBconnection As System.Data.Common.DbConnection
        Dim dbCommand As System.Data.Common.DbCommand
        Dim commandStringBuilder As New Text.StringBuilder
        Dim result As Boolean = False
        DBconnection = DBfactory.CreateConnection
        DBconnection.ConnectionString = cusConString
        dbCommand = DBconnection.CreateCommand
        dbCommand.CommandType = CommandType.Text
        dbCommand.Connection = DBconnection


        ' The placeholders are positional "?" marks, so the "@" names given to cmdParameterAdd do
        ' not bind by name. The order of the cmdParameterAdd calls below must match the order of
        ' the "?" marks in this text exactly.
        commandStringBuilder.AppendLine(" UPDATE [cusWarePos].[dbo].[custSendInfo]")
        commandStringBuilder.AppendLine(" SET [CustomerID] = ?")
        commandStringBuilder.AppendLine(" ,[toWho] = ?")
        commandStringBuilder.AppendLine(" ,[subject] = ?")
        commandStringBuilder.AppendLine(" ,[Body] = ?")
        commandStringBuilder.AppendLine(" ,[remark] = ?")
        commandStringBuilder.AppendLine(" ,[createdDate] = ?")
        commandStringBuilder.AppendLine(" ,[lastUpdateTime] = ?")
        commandStringBuilder.AppendLine(" ,[status] = ?")
        commandStringBuilder.AppendLine(" ,[type] = ?")
        commandStringBuilder.AppendLine(" ,[sendByID] = ?")
        commandStringBuilder.AppendLine(" WHERE ID = ?")
        With initCustSendInfo
            ' Values are taken from initCustSendInfo as they are. Nothing here checks or defaults
            ' them, so an empty vID simply matches no row.
            cmdParameterAdd("@CustomerID", DbType.String, .vCustomerID, dbCommand)
            cmdParameterAdd("@toWho", DbType.String, .vToWho, dbCommand)
            cmdParameterAdd("@subject", DbType.String, .vSubject, dbCommand)
            cmdParameterAdd("@Body", DbType.String, .vBody, dbCommand)
            cmdParameterAdd("@remark", DbType.String, .vRemark, dbCommand)
            cmdParameterAdd("@createdDate", DbType.DateTime, .vCreatedDate, dbCommand)
            cmdParameterAdd("@lastUpdateTime", DbType.DateTime, .vLastUpdateTime, dbCommand)
            cmdParameterAdd("@status", DbType.Int32, .vStatus, dbCommand)
            cmdParameterAdd("@type", DbType.Int32, .vType, dbCommand)
            cmdParameterAdd("@sendByID", DbType.String, .vSendIDBy, dbCommand)
            ' @ID is added last because the WHERE placeholder is the last "?" in the text. Moving
            ' this call up would shift every value into the wrong column.
            cmdParameterAdd("@ID", DbType.String, .vID, dbCommand)
        End With


        dbCommand.CommandText = commandStringBuilder.ToString

        ' The state is captured before opening so that the Finally block closes only a connection
        ' this method opened. A connection that was already open on entry is left open.
        Dim originalState = DBconnection.State
        Try
            If DBconnection.State = ConnectionState.Closed Then DBconnection.Open()
            ' Runs after CommandText and all parameters are set and just before execution, the
            ' same order used in every method here.
            qualifyParameterDBCommand(dbCommand)
            Dim rowEffected As Integer = dbCommand.ExecuteNonQuery()
            ' Zero affected rows means no row had that ID. For example, an unknown vID gives
            ' False, the same result as a failed command, so callers cannot tell the two apart
            ' from the return value.
            If rowEffected = 0 Then
                result = False
            Else
                result = True
            End If


        Catch ex As Exception
            ' Any exception from opening, preparing or executing is swallowed here and shown
            ' through displayError with the sql error type. Callers see only False.
            result = False
            displayError(ex, defineVariable.errorType.sql, True, "", True)
        Finally
            If originalState = ConnectionState.Closed Then DBconnection.Close()
        End Try
        Return result
    End Function


    ''' <summary>
    ''' Returns the send-info rows for one customer, newest first by createdDate. A non-empty
    ''' initSqlClause replaces the customer filter entirely, and in that case initCustID is ignored.
    ''' </summary>
    Public Function getAllCusSendInfo(initCustID As String, Optional initSqlClause As String = "") As List(Of cusSendInfo)
        Dim DBconnection As System.Data.Common.DbConnection
        Dim dbCommand As System.Data.Common.DbCommand
        Dim dataReader As System.Data.Common.DbDataReader
        Dim commandStringBuilder As New Text.StringBuilder
        Dim singleRecord As New cusSendInfo
        DBconnection = DBfactory.CreateConnection
        DBconnection.ConnectionString = cusConString
        dbCommand = DBconnection.CreateCommand
        dbCommand.CommandType = CommandType.Text
        dbCommand.Connection = DBconnection
        Dim result As New List(Of cusSendInfo)
        ' The trailing space after the table name separates it from whatever is appended next.
        commandStringBuilder.Append("SELECT * FROM [cusWarePos].[dbo].[custSendInfo] ")
        If initSqlClause <> "" Then
            ' The clause is appended verbatim and no parameters are added, so it must carry its
            ' own WHERE keyword and literal values. It must not contain an ORDER BY. For example,
            ' "where status = 1" yields "SELECT * FROM ... where status = 1 order by createdDate
            ' DESC".
            commandStringBuilder.Append(initSqlClause)
        Else
            commandStringBuilder.Append(" where CustomerID = ?")
            cmdParameterAdd("@CustomerID", DbType.String, initCustID, dbCommand)
        End If
        ' Appended in both branches, so results are always sorted newest createdDate first.
        commandStringBuilder.Append(" order by createdDate DESC")
        dbCommand.CommandText = commandStringBuilder.ToString

        Dim originalState = DBconnection.State
        Try
            If DBconnection.State = ConnectionState.Closed Then DBconnection.Open()
            qualifyParameterDBCommand(dbCommand)
            dataReader = dbCommand.ExecuteReader(CommandBehavior.Default)
            While dataReader.Read
                ' A fresh object is created for each row. Reusing one instance would leave every
                ' list entry pointing at the last row read.
                singleRecord = New cusSendInfo
                singleRecord.vID = dataReader("ID").ToString
                singleRecord.vCustomerID = dataReader("CustomerID").ToString
                singleRecord.vToWho = dataReader("toWho").ToString
                singleRecord.vSubject = dataReader("subject").ToString
                singleRecord.vBody = dataReader("Body").ToString
                singleRecord.vRemark = dataReader("remark").ToString
                ' These four columns are assigned without ToString and converted implicitly to the
                ' property types. A NULL in createdDate, lastUpdateTime, status or type therefore
                ' raises an exception, which sends control to the Catch block.
                singleRecord.vCreatedDate = dataReader("createdDate")
                singleRecord.vLastUpdateTime = dataReader("lastUpdateTime")
                singleRecord.vStatus = dataReader("status")
                singleRecord.vType = dataReader("type")
                singleRecord.vSendIDBy = dataReader("sendByID").ToString
                result.Add(singleRecord)
            End While
            dataReader.Close()


        Catch ex As Exception
            ' On failure the rows already read are discarded. An empty list can therefore mean
            ' either no matching rows or an error.
            result = New List(Of cusSendInfo)
            displayError(ex, defineVariable.errorType.sql, True, "", True)
        Finally
            If originalState = ConnectionState.Closed Then DBconnection.Close()
        End Try
        Return result
    End Function

    ''' <summary>
    ''' Looks up one send-info row by its ID. If no row matches, the blank cusSendInfo created at
    ''' the start is returned unchanged. If several rows match, each one overwrites the last, so the
    ''' final row read wins.
    ''' </summary>
    Public Function getCusSendInfo(initID As String) As cusSendInfo
        Dim DBconnection As System.Data.Common.DbConnection
        Dim dbCommand As System.Data.Common.DbCommand
        Dim dataReader As System.Data.Common.DbDataReader
        Dim commandStringBuilder As New Text.StringBuilder
        Dim result As New cusSendInfo
        DBconnection = DBfactory.CreateConnection
        DBconnection.ConnectionString = cusConString
        dbCommand = DBconnection.CreateCommand
        dbCommand.CommandType = CommandType.Text
        dbCommand.Connection = DBconnection
        Dim realResult As New List(Of cusSendInfo)
        commandStringBuilder.Append("SELECT * FROM [cusWarePos].[dbo].[custSendInfo] ")
        commandStringBuilder.Append(" where ID = ?")
        ' Unlike the list query, this lookup always filters by the parameterized ID and has no
        ' optional clause.
        cmdParameterAdd("@ID", DbType.String, initID, dbCommand)
        dbCommand.CommandText = commandStringBuilder.ToString

        Dim originalState = DBconnection.State
        Try
            If DBconnection.State = ConnectionState.Closed Then DBconnection.Open()
            qualifyParameterDBCommand(dbCommand)
            dataReader = dbCommand.ExecuteReader(CommandBehavior.Default)
            While dataReader.Read
                result = New cusSendInfo
                result.vID = dataReader("ID").ToString
                result.vCustomerID = dataReader("CustomerID").ToString
                result.vToWho = dataReader("toWho").ToString
                result.vSubject = dataReader("subject").ToString
                result.vBody = dataReader("Body").ToString
                result.vRemark = dataReader("remark").ToString
                result.vCreatedDate = dataReader("createdDate")
                result.vLastUpdateTime = dataReader("lastUpdateTime")
                result.vStatus = dataReader("status")
                result.vType = dataReader("type")
                result.vSendIDBy = dataReader("sendByID").ToString
            End While
            dataReader.Close()


        Catch ex As Exception
            ' After an error the caller receives a blank object, which looks the same as the
            ' no-match case.
            result = New cusSendInfo
            displayError(ex, defineVariable.errorType.application, True, "", True)
        Finally
            If originalState = ConnectionState.Closed Then DBconnection.Close()
        End Try
        Return result
    End Function

    ''' <summary>
    ''' Returns customerInfo objects with only vEmail filled in, one per distinct Email value in
    ''' customerPos's customerInfo table. It uses the same cusConString connection as the send-info
    ''' methods.
    ''' </summary>
    Public Function getAllCustomerEmailAddress(Optional initSqlClause As String = "") As List(Of customerInfo)
        Dim DBconnection As System.Data.Common.DbConnection
        Dim dbCommand As System.Data.Common.DbCommand
        Dim dataReader As System.Data.Common.DbDataReader
        Dim commandStringBuilder As New Text.StringBuilder
        Dim singleRecord As New customerInfo
        DBconnection = DBfactory.CreateConnection
        DBconnection.ConnectionString = cusConString
        dbCommand = DBconnection.CreateCommand
        dbCommand.CommandType = CommandType.Text
        dbCommand.Connection = DBconnection
        Dim result As New List(Of customerInfo)
        ' No space follows the table name, so initSqlClause must begin with a space. For example,
        ' " where Email <> ''" produces "...[customerInfo] where Email <> ''".
        commandStringBuilder.Append("SELECT distinct Email FROM [customerPos].[dbo].[customerInfo]")
        If initSqlClause <> "" Then
            commandStringBuilder.Append(initSqlClause)
        End If
        dbCommand.CommandText = commandStringBuilder.ToString

        Dim originalState = DBconnection.State
        Try
            If DBconnection.State = ConnectionState.Closed Then DBconnection.Open()
            qualifyParameterDBCommand(dbCommand)
            dataReader = dbCommand.ExecuteReader(CommandBehavior.Default)
            While dataReader.Read
                singleRecord = New customerInfo
                singleRecord.vEmail = dataReader("Email").ToString
                ' DISTINCT is applied by the database first, then addresses that fail
                ' posCommonApi.isValidEmailAddress are dropped. The list can therefore be shorter
                ' than the number of distinct values returned.
                If posCommonApi.isValidEmailAddress(singleRecord.vEmail) Then
                    result.Add(singleRecord)
                End If
            End While
            dataReader.Close()


        Catch ex As Exception
            ' As in the other readers, an error yields an empty list rather than the addresses
            ' gathered so far.
            result = New List(Of customerInfo)
            displayError(ex, defineVariable.errorType.sql, True, "", True)
        Finally
            If originalState = ConnectionState.Closed Then DBconnection.Close()
        End Try
        Return result
    End Function

    ''' <summary>
    ''' Inserts one vendor row into inventoryPos's vendor table using invConString, and returns True
    ''' when the insert affects a row. The caller supplies the ID. The method does not generate one.
    ''' </summary>
    Public Function addNewVendor(initVendor As vendor) As Boolean
        Dim DBconnection As System.Data.Common.DbConnection
        Dim dbCommand As System.Data.Common.DbCommand
        Dim commandStringBuilder As New Text.StringBuilder
        Dim result As Boolean = False
        DBconnection = DBfactory.CreateConnection
        DBconnection.ConnectionString = invConString
        dbCommand = DBconnection.CreateCommand
        dbCommand.CommandType = CommandType.Text
        dbCommand.Connection = DBconnection

        ' The 38 columns listed here, the "?" marks in VALUES and the 38 cmdParameterAdd calls
        ' below must stay in the same order and count. Adding a column means editing all three
        ' together.
        commandStringBuilder.AppendLine(" INSERT INTO [inventoryPos].[dbo].[vendor]")
        commandStringBuilder.AppendLine(" ([ID]")
        commandStringBuilder.AppendLine(" ,[accountNo]")
        commandStringBuilder.AppendLine(" ,[companyName]")
        commandStringBuilder.AppendLine(" ,[firstName]")
        commandStringBuilder.AppendLine(" ,[lastName]")
        commandStringBuilder.AppendLine(" ,[address1]")
        commandStringBuilder.AppendLine(" ,[address2]")
        commandStringBuilder.AppendLine(" ,[city]")
        commandStringBuilder.AppendLine(" ,[state]")
        commandStringBuilder.AppendLine(" ,[zipCode]")
        commandStringBuilder.AppendLine(" ,[workPhone]")
        commandStringBuilder.AppendLine(" ,[mobilePhone]")
        commandStringBuilder.AppendLine(" ,[faxPhone]")
        commandStringBuilder.AppendLine(" ,[email]")
        commandStringBuilder.AppendLine(" ,[note]")
        commandStringBuilder.AppendLine(" ,[Terms]")
        commandStringBuilder.AppendLine(" ,[defShipVia]")
        commandStringBuilder.AppendLine(" ,[saleContact]")
        commandStringBuilder.AppendLine(" ,[creditContact]")
        commandStringBuilder.AppendLine(" ,[creditPhone]")
        commandStringBuilder.AppendLine(" ,[webSite]")
        commandStringBuilder.AppendLine(" ,[BktPo]")
        commandStringBuilder.AppendLine(" ,[active]")
        commandStringBuilder.AppendLine(" ,[timeCreated]")
        commandStringBuilder.AppendLine(" ,[creditLimit]")
        commandStringBuilder.AppendLine(" ,[onOrder]")
        commandStringBuilder.AppendLine(" ,[miniOrder]")
        commandStringBuilder.AppendLine(" ,[freeFreight]")
        commandStringBuilder.AppendLine(" ,[fob]")
        commandStringBuilder.AppendLine(" ,[leafTime]")
        commandStringBuilder.AppendLine(" ,[reviewPer]")
        commandStringBuilder.AppendLine(" ,[autoPrintReoderbyDay0]")
        commandStringBuilder.AppendLine(" ,[autoPrintReoderbyDay1]")
        commandStringBuilder.AppendLine(" ,[autoPrintReoderbyDay2]")
        commandStringBuilder.AppendLine(" ,[autoPrintReoderbyDay3]")
        commandStringBuilder.AppendLine(" ,[autoPrintReoderbyDay4]")
        commandStringBuilder.AppendLine(" ,[autoPrintReoderbyDay5]")
        ' This line also closes the column list's parenthesis, so a column added after it must
        ' move the ")" as well.
        commandStringBuilder.AppendLine(" ,[autoPrintReoderbyDay6])")
        commandStringBuilder.AppendLine(" VALUES (?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?)")

        With initVendor
            cmdParameterAdd("@ID", DbType.String, .vID, dbCommand)
            cmdParameterAdd("@accountNo", DbType.String, .vAccountNo, dbCommand)
            cmdParameterAdd("@companyName", DbType.String, .vCompanyName, dbCommand)
            cmdParameterAdd("@firstName", DbType.String, .vFirstName, dbCommand)
            cmdParameterAdd("@lastName", DbType.String, .vLastName, dbCommand)
            cmdParameterAdd("@address1", DbType.String, .vAddress1, dbCommand)
            cmdParameterAdd("@address2", DbType.String, .vAddress2, dbCommand)
            cmdParameterAdd("@city", DbType.String, .vCity, dbCommand)
            cmdParameterAdd("@state", DbType.String, .vState, dbCommand)
            cmdParameterAdd("@zipCode", DbType.String, .vZipCode, dbCommand)
            cmdParameterAdd("@workPhone", DbType.String, .vWorkPhone, dbCommand)
            cmdParameterAdd("@mobilePhone", DbType.String, .vMobilePhone, dbCommand)
            cmdParameterAdd("@faxPhone", DbType.String, .vFaxPhone, dbCommand)
            cmdParameterAdd("@email", DbType.String, .vEmail, dbCommand)
            cmdParameterAdd("@note", DbType.String, .vNote, dbCommand)
            cmdParameterAdd("@Terms", DbType.String, .vTerms, dbCommand)
            cmdParameterAdd("@defShipVia", DbType.String, .vDefShipVia, dbCommand)
            cmdParameterAdd("@saleContact", DbType.String, .vSaleContact, dbCommand)
            cmdParameterAdd("@creditContact", DbType.String, .vCreditContact, dbCommand)
            cmdParameterAdd("@creditPhone", DbType.String, .vCreditPhone, dbCommand)
            cmdParameterAdd("@webSite", DbType.String, .vWebSite, dbCommand)
            cmdParameterAdd("@BktPo", DbType.String, .vBktPo, dbCommand)
            ' active and the seven reorder-day flags are sent as DbType.Boolean. creditLimit
            ' through reviewPer are sent as DbType.Double.
            cmdParameterAdd("@active", DbType.Boolean, .vActive, dbCommand)
            cmdParameterAdd("@timeCreated", DbType.DateTime, .vTimeCreated, dbCommand)
            cmdParameterAdd("@creditLimit", DbType.Double, .vCreditLimit, dbCommand)
            cmdParameterAdd("@onOrder", DbType.Double, .vOnOrder, dbCommand)
            cmdParameterAdd("@miniOrder", DbType.Double, .vMiniOrder, dbCommand)
            cmdParameterAdd("@freeFreight", DbType.Double, .vFreeFreight, dbCommand)
            cmdParameterAdd("@fob", DbType.Double, .vFob, dbCommand)
            cmdParameterAdd("@leafTime", DbType.Double, .vLeafTime, dbCommand)
            cmdParameterAdd("@reviewPer", DbType.Double, .vReviewPer, dbCommand)
            ' Indexes 0 through 6 are read, so vAutoPrintReOrderByDay must hold at least seven
            ' elements. A shorter array throws here, before the Try block, so that exception
            ' reaches the caller instead of being reported and turned into False.
            cmdParameterAdd("@autoPrintReoderbyDay0", DbType.Boolean, .vAutoPrintReOrderByDay(0), dbCommand)
            cmdParameterAdd("@autoPrintReoderbyDay1", DbType.Boolean, .vAutoPrintReOrderByDay(1), dbCommand)
            cmdParameterAdd("@autoPrintReoderbyDay2", DbType.Boolean, .vAutoPrintReOrderByDay(2), dbCommand)
            cmdParameterAdd("@autoPrintReoderbyDay3", DbType.Boolean, .vAutoPrintReOrderByDay(3), dbCommand)
            cmdParameterAdd("@autoPrintReoderbyDay4", DbType.Boolean, .vAutoPrintReOrderByDay(4), dbCommand)
            cmdParameterAdd("@autoPrintReoderbyDay5", DbType.Boolean, .vAutoPrintReOrderByDay(5), dbCommand)
            cmdParameterAdd("@autoPrintReoderbyDay6", DbType.Boolean, .vAutoPrintReOrderByDay(6), dbCommand)
        End With


        dbCommand.CommandText = commandStringBuilder.ToString

        Dim originalState = DBconnection.State
        Try
            If DBconnection.State = ConnectionState.Closed Then DBconnection.Open()
            qualifyParameterDBCommand(dbCommand)
            Dim rowEffected As Integer = dbCommand.ExecuteNonQuery()
            ' A successful single-row insert reports 1 affected row. If the database rejects the
            ' row, the exception path below also produces False.
            If rowEffected = 0 Then
                result = False
            Else
                result = True
            End If


        Catch ex As Exception
            result = False
            displayError(ex, defineVariable.errorType.sql, True, "", True)
        Finally
            If originalState = ConnectionState.Closed Then DBconnection.Close()
        End Try
        Return result
    End Function

    ''' <summary>
    ''' Rewrites all 37 non-key columns of the vendor row whose ID equals vID, including
    ''' timeCreated. A caller that changes only the city must still pass every other field as
    ''' loaded, or those columns are overwritten with whatever the object holds.
    ''' </summary>
    Public Function updateVendor(initVendor As vendor) As Boolean
        Dim DBconnection As System.Data.Common.DbConnection
        Dim dbCommand As System.Data.Common.DbCommand
        Dim commandStringBuilder As New Text.StringBuilder
        Dim result As Boolean = False
        DBconnection = DBfactory.CreateConnection
        DBconnection.ConnectionString = invConString
        dbCommand = DBconnection.CreateCommand
        dbCommand.CommandType = CommandType.Text
        dbCommand.Connection = DBconnection


        ' The SET list has the same columns as the insert minus ID. The order must match the
        ' cmdParameterAdd calls below one for one.
        commandStringBuilder.AppendLine(" UPDATE [inventoryPos].[dbo].[vendor]")
        commandStringBuilder.AppendLine(" SET [accountNo] = ?")
        commandStringBuilder.AppendLine(" ,[companyName] = ?")
        commandStringBuilder.AppendLine(" ,[firstName] = ?")
        commandStringBuilder.AppendLine(" ,[lastName] = ?")
        commandStringBuilder.AppendLine(" ,[address1] = ?")
        commandStringBuilder.AppendLine(" ,[address2] = ?")
        commandStringBuilder.AppendLine(" ,[city] = ?")
        commandStringBuilder.AppendLine(" ,[state] = ?")
        commandStringBuilder.AppendLine(" ,[zipCode] = ?")
        commandStringBuilder.AppendLine(" ,[workPhone] = ?")
        commandStringBuilder.AppendLine(" ,[mobilePhone] = ?")
        commandStringBuilder.AppendLine(" ,[faxPhone] = ?")
        commandStringBuilder.AppendLine(" ,[email] = ?")
        commandStringBuilder.AppendLine(" ,[note] = ?")
        commandStringBuilder.AppendLine(" ,[Terms] = ?")
        commandStringBuilder.AppendLine(" ,[defShipVia] = ?")
        commandStringBuilder.AppendLine(" ,[saleContact] = ?")
        commandStringBuilder.AppendLine(" ,[creditContact] = ?")
        commandStringBuilder.AppendLine(" ,[creditPhone] = ?")
        commandStringBuilder.AppendLine(" ,[webSite] = ?")
        commandStringBuilder.AppendLine(" ,[BktPo] = ?")
        commandStringBuilder.AppendLine(" ,[active] = ?")
        commandStringBuilder.AppendLine(" ,[timeCreated] = ?")
        commandStringBuilder.AppendLine(" ,[creditLimit] = ?")
        commandStringBuilder.AppendLine(" ,[onOrder] = ?")
        commandStringBuilder.AppendLine(" ,[miniOrder] = ?")
        commandStringBuilder.AppendLine(" ,[freeFreight] = ?")
        commandStringBuilder.AppendLine(" ,[fob] = ?")
        commandStringBuilder.AppendLine(" ,[leafTime] = ?")
        commandStringBuilder.AppendLine(" ,[reviewPer] = ?")
        commandStringBuilder.AppendLine(" ,[autoPrintReoderbyDay0] = ?")
        commandStringBuilder.AppendLine(" ,[autoPrintReoderbyDay1] = ?")
        commandStringBuilder.AppendLine(" ,[autoPrintReoderbyDay2] = ?")
        commandStringBuilder.AppendLine(" ,[autoPrintReoderbyDay3] = ?")
        commandStringBuilder.AppendLine(" ,[autoPrintReoderbyDay4] = ?")
        commandStringBuilder.AppendLine(" ,[autoPrintReoderbyDay5] = ?")
        commandStringBuilder.AppendLine(" ,[autoPrintReoderbyDay6] = ?")
        ' The key comparison is the last placeholder, which is why @ID is the final parameter
        ' added below rather than the first, as it is in addNewVendor.
        commandStringBuilder.AppendLine(" WHERE  [ID] = ?")
        With initVendor
            cmdParameterAdd("@accountNo", DbType.String, .vAccountNo, dbCommand)
            cmdParameterAdd("@companyName", DbType.String, .vCompanyName, dbCommand)
            cmdParameterAdd("@firstName", DbType.String, .vFirstName, dbCommand)
            cmdParameterAdd("@lastName", DbType.String, .vLastName, dbCommand)
            cmdParameterAdd("@address1", DbType.String, .vAddress1, dbCommand)
            cmdParameterAdd("@address2", DbType.String, .vAddress2, dbCommand)
            cmdParameterAdd("@city", DbType.String, .vCity, dbCommand)
            cmdParameterAdd("@state", DbType.String, .vState, dbCommand)
            cmdParameterAdd("@zipCode", DbType.String, .vZipCode, dbCommand)
            cmdParameterAdd("@workPhone", DbType.String, .vWorkPhone, dbCommand)
            cmdParameterAdd("@mobilePhone", DbType.String, .vMobilePhone, dbCommand)
            cmdParameterAdd("@faxPhone", DbType.String, .vFaxPhone, dbCommand)
            cmdParameterAdd("@email", DbType.String, .vEmail, dbCommand)
            cmdParameterAdd("@note", DbType.String, .vNote, dbCommand)
            cmdParameterAdd("@Terms", DbType.String, .vTerms, dbCommand)
            cmdParameterAdd("@defShipVia", DbType.String, .vDefShipVia, dbCommand)
            cmdParameterAdd("@saleContact", DbType.String, .vSaleContact, dbCommand)
            cmdParameterAdd("@creditContact", DbType.String, .vCreditContact, dbCommand)
            cmdParameterAdd("@creditPhone", DbType.String, .vCreditPhone, dbCommand)
            cmdParameterAdd("@webSite", DbType.String, .vWebSite, dbCommand)
            cmdParameterAdd("@BktPo", DbType.String, .vBktPo, dbCommand)
            cmdParameterAdd("@active", DbType.Boolean, .vActive, dbCommand)
            cmdParameterAdd("@timeCreated", DbType.DateTime, .vTimeCreated, dbCommand)
            cmdParameterAdd("@creditLimit", DbType.Double, .vCreditLimit, dbCommand)
            cmdParameterAdd("@onOrder", DbType.Double, .vOnOrder, dbCommand)
            cmdParameterAdd("@miniOrder", DbType.Double, .vMiniOrder, dbCommand)
            cmdParameterAdd("@freeFreight", DbType.Double, .vFreeFreight, dbCommand)
            cmdParameterAdd("@fob", DbType.Double, .vFob, dbCommand)
            cmdParameterAdd("@leafTime", DbType.Double, .vLeafTime, dbCommand)
            cmdParameterAdd("@reviewPer", DbType.Double, .vReviewPer, dbCommand)
            ' The same seven-element requirement on vAutoPrintReOrderByDay applies here. A shorter
            ' array throws before the Try block and is not caught by this method.
            cmdParameterAdd("@autoPrintReoderbyDay0", DbType.Boolean, .vAutoPrintReOrderByDay(0), dbCommand)
            cmdParameterAdd("@autoPrintReoderbyDay1", DbType.Boolean, .vAutoPrintReOrderByDay(1), dbCommand)
            cmdParameterAdd("@autoPrintReoderbyDay2", DbType.Boolean, .vAutoPrintReOrderByDay(2), dbCommand)
            cmdParameterAdd("@autoPrintReoderbyDay3", DbType.Boolean, .vAutoPrintReOrderByDay(3), dbCommand)
            cmdParameterAdd("@autoPrintReoderbyDay4", DbType.Boolean, .vAutoPrintReOrderByDay(4), dbCommand)
            cmdParameterAdd("@autoPrintReoderbyDay5", DbType.Boolean, .vAutoPrintReOrderByDay(5), dbCommand)
            cmdParameterAdd("@autoPrintReoderbyDay6", DbType.Boolean, .vAutoPrintReOrderByDay(6), dbCommand)
            ' This must stay the last call so that it binds to the "WHERE [ID] = ?" placeholder.
            cmdParameterAdd("@ID", DbType.String, .vID, dbCommand)
        End With


        dbCommand.CommandText = commandStringBuilder.ToString

        Dim originalState = DBconnection.State
        Try
            If DBconnection.State = ConnectionState.Closed Then DBconnection.Open()
            qualifyParameterDBCommand(dbCommand)
            Dim rowEffected As Integer = dbCommand.ExecuteNonQuery()
            ' False here means no vendor had that ID, or, via the Catch block, that the update
            ' failed. A True result says nothing about which columns actually changed.
            If rowEffected = 0 Then
                result = False
            Else
                result = True
            End If


        Catch ex As Exception
            result = False
            displayError(ex, defineVariable.errorType.sql, True, "", True)
        Finally
            If originalState = ConnectionState.Closed Then DBconnection.Close()
        End Try
        Return result
    End Function


#End Region


End Class

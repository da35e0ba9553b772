' Runs the database work for customer remarks, customer address lookups, credit card transaction
' IDs, serialized order cleanup and refunds, plus bulk purges of old orders and remarks. Each
' method that touches the database creates its own connection from DBfactory with one of three
' connection strings (log, customer or transaction). It binds values with cmdParameterAdd in the
' same order as the ? markers, passes the command through qualifyParameterDBCommand just before
' executing it, and closes the connection in Finally when it started out closed. Caught failures
' are mostly reported through displayError and turned into a False, empty or blank return. The two
' purge methods wrap their deletes in a transaction, so a failure rolls all of them back.
Imports System.Data.Common
Imports System.Text

Partial Public Class dbService

#Disable Warning IDE0051 ' Remove unused private members
    ''' <summary>
    ''' Purges every order whose checkInTime is earlier than initBeforeStopTime, along with its
    ''' dishes, sub-dishes and customer info, in one transaction on the log database. Returns True
    ''' only after the commit succeeds.
    ''' </summary>
    Public Function clearPrintOrderDB(ByVal initBeforeStopTime As Date) As Boolean
#Enable Warning IDE0051 ' Remove unused private members
        Dim cn As System.Data.Common.DbConnection = DBfactory.CreateConnection
        cn.ConnectionString = logConString
        Dim cmd As DbCommand = cn.CreateCommand
        Dim tran As DbTransaction
        Dim sb As New StringBuilder
        cmd.Connection = cn
        cmd.CommandType = CommandType.Text
        ' A CommandTimeout of 0 removes the time limit, so a large purge is not cut off partway.
        cmd.CommandTimeout = 0
        ' A freshly created connection is Closed, so this saved state makes Finally close the
        ' connection this method opened.
        Dim myCurrentState As System.Data.ConnectionState = cn.State
        If cn.State = ConnectionState.Closed Then cn.Open()
        'Transaction for the multiple relative operation
        tran = cn.BeginTransaction()
        ' Attaching the transaction once is enough because the same command object is reused for
        ' all four deletes.
        cmd.Transaction = tran

        Try

            ' Deletes run child-first: sub-dishes, dishes, customer info, then orders. Each child
            ' delete finds its rows through the order table, so deleting the orders first would
            ' leave the children unmatched and never removed.
            cmd.Parameters.Clear()
            sb = New StringBuilder
            sb.Append("DELETE FROM [orderSubDish] WHERE orderDishID in ( ")
            sb.Append(" SELECT [orderDishID] FROM [orderDish]")
            sb.Append(" where orderID in (SELECT [orderID] FROM [order] Where [checkInTime]  < ? )")
            sb.Append(" )")
            ' Each statement has a single ? filled with the same cutoff. The names differ from
            ' step to step, and Parameters.Clear before each step leaves only one bound value.
            cmdParameterAdd("@checkInTime", DbType.DateTime, initBeforeStopTime, cmd)
            cmd.CommandText = sb.ToString()
            ' qualifyParameterDBCommand is called after the text and parameters are both set, the
            ' same sequence used by every method here.
            qualifyParameterDBCommand(cmd)
            cmd.ExecuteNonQuery()

            cmd.Parameters.Clear()
            sb = New StringBuilder
            sb.Append("DELETE FROM [orderDish] where orderID in ")
            sb.Append(" (SELECT [orderID] FROM [order] Where [checkInTime] < ? )")
            cmdParameterAdd("@checkInTime1", DbType.DateTime, initBeforeStopTime, cmd)
            cmd.CommandText = sb.ToString()
            qualifyParameterDBCommand(cmd)
            cmd.ExecuteNonQuery()

            cmd.Parameters.Clear()
            sb = New StringBuilder
            sb.Append("DELETE FROM [orderCustomerInfo]")
            sb.Append(" where orderID in (SELECT [orderID] FROM [order] Where [checkInTime] < ? )")
            cmdParameterAdd("@checkInTime2", DbType.DateTime, initBeforeStopTime, cmd)
            cmd.CommandText = sb.ToString()
            qualifyParameterDBCommand(cmd)
            cmd.ExecuteNonQuery()

            cmd.Parameters.Clear()
            sb = New StringBuilder
            sb.Append("DELETE FROM [order] Where [checkInTime] < ?")
            cmdParameterAdd("@checkInTime3", DbType.DateTime, initBeforeStopTime, cmd)
            cmd.CommandText = sb.ToString()
            qualifyParameterDBCommand(cmd)
            cmd.ExecuteNonQuery()

            ' The commit is reached only after all four deletes succeed; any exception skips it
            ' and rolls the whole purge back.
            tran.Commit()
            clearPrintOrderDB = True

        Catch ex As Exception
            ' Rollback undoes the deletes already run, so the order tables never end up half
            ' purged.
            tran.Rollback()
            clearPrintOrderDB = False
            displayError(ex, defineVariable.errorType.sql, True, "", True)
        Finally
            If myCurrentState = ConnectionState.Closed Then cn.Close()
        End Try
    End Function

#Disable Warning IDE0051 ' Remove unused private members
    ''' <summary>
    ''' Returns True when at least one remark row in the customer database matches all three values
    ''' exactly. No matching row or a failed query gives False.
    ''' </summary>
    Public Function isExistInCustomerRemarkDb(ByVal initRA As String, ByVal initRB As String, ByVal initCustomerID As String) As Boolean
#Enable Warning IDE0051 ' Remove unused private members
        isExistInCustomerRemarkDb = False
        Dim cn As System.Data.Common.DbConnection = DBfactory.CreateConnection
        cn.ConnectionString = cusConString
        Dim cmd As DbCommand = cn.CreateCommand
        cmd.Connection = cn
        cmd.CommandType = CommandType.Text
        cmd.CommandText = "SELECT * FROM [customerPos].[dbo].[remark] where rA=? and rB=? and CustomerID = ?"
        cmdParameterAdd("@rA", DbType.String, initRA, cmd)
        cmdParameterAdd("@rB", DbType.String, initRB, cmd)
        cmdParameterAdd("@CustomerID", DbType.String, initCustomerID, cmd)

        Dim dr As DbDataReader
        Dim myCurrentState As System.Data.ConnectionState = cn.State
        Try
            If cn.State = ConnectionState.Closed Then cn.Open()
            qualifyParameterDBCommand(cmd)
            dr = cmd.ExecuteReader(CommandBehavior.Default)
            ' One row is enough; reading on through duplicates just sets True again.
            While dr.Read()
                isExistInCustomerRemarkDb = True
            End While
            dr.Close()
        Catch ex As Exception
            displayError(ex, defineVariable.errorType.sql, True, "", True)
            ' Exit Function keeps the False assigned at the top as the result, and Finally still
            ' closes the connection.
            Exit Function
        Finally
            If myCurrentState = ConnectionState.Closed Then cn.Close()
        End Try
    End Function

    ''' <summary>
    ''' Inserts one remark row built from initCusRemark. isShowWindowsMsg is passed on to
    ''' displayError on failure. Returns True when a row was inserted, and False when none was or
    ''' the insert failed.
    ''' </summary>
    Public Function addCustomerRemarkDb(ByVal initCusRemark As customerRemark, Optional ByVal isShowWindowsMsg As Boolean = True) As Boolean
        Dim cn As System.Data.Common.DbConnection = DBfactory.CreateConnection
        cn.ConnectionString = cusConString
        Dim cmd As DbCommand = cn.CreateCommand
        Dim sb As New StringBuilder
        addCustomerRemarkDb = False

        cmd.Connection = cn
        cmd.CommandType = CommandType.Text
        ' Ten columns and ten ? markers. The parameters below are added in the same column order,
        ' so the two lists must change together.
        sb.AppendLine(" INSERT INTO [customerPos].[dbo].[remark]")
        sb.AppendLine(" ([ID]")
        sb.AppendLine(" ,[customerID]")
        sb.AppendLine(" ,[rA]")
        sb.AppendLine(" ,[rB]")
        sb.AppendLine(" ,[rC]")
        sb.AppendLine(" ,[rd]")
        sb.AppendLine(" ,[rE]")
        sb.AppendLine(" ,[createdTime]")
        sb.AppendLine(" ,[updateTime]")
        sb.AppendLine(" ,[type])")
        sb.AppendLine(" VALUES (?,?,?,?,?,?,?,?,?,?)")
        cmd.CommandText = sb.ToString
        With initCusRemark
            cmdParameterAdd("@ID", DbType.String, .vID, cmd)
            cmdParameterAdd("@customerID", DbType.String, .vCustomerID, cmd)
            cmdParameterAdd("@rA", DbType.String, .vRA, cmd)
            cmdParameterAdd("@rB", DbType.String, .vRB, cmd)
            cmdParameterAdd("@rC", DbType.String, .vRC, cmd)
            cmdParameterAdd("@rd", DbType.String, .vRD, cmd)
            cmdParameterAdd("@rE", DbType.String, .vRE, cmd)
            cmdParameterAdd("@createdTime", DbType.DateTime, .vCreatedTime, cmd)
            cmdParameterAdd("@updateTime", DbType.DateTime, .vUpdateTime, cmd)
            cmdParameterAdd("@type", DbType.Int32, .vType, cmd)
        End With
        Dim myCurrentState As System.Data.ConnectionState = cn.State
        Try
            If cn.State = ConnectionState.Closed Then cn.Open()
            qualifyParameterDBCommand(cmd)
            ' Both Return statements still run Finally, so the connection is closed before the
            ' result reaches the caller.
            If cmd.ExecuteNonQuery() = 0 Then
                Return False
            Else
                Return True
            End If


        Catch ex As Exception

            displayError(ex, defineVariable.errorType.sql, isShowWindowsMsg, "", True)
            ' The result stays at the False assigned before the Try.
            Exit Function
        Finally
            If myCurrentState = ConnectionState.Closed Then cn.Close()
        End Try
    End Function

#Disable Warning IDE0051 ' Remove unused private members
    ''' <summary>
    ''' Loads the remark with the given ID into a new customerRemark. If no row matches, the blank
    ''' object comes back unchanged; if several match, the fields hold the last row read.
    ''' </summary>
    Public Function getCustomerRemarkDB(ByVal initID As String) As customerRemark
#Enable Warning IDE0051 ' Remove unused private members
        Dim cn As System.Data.Common.DbConnection = DBfactory.CreateConnection
        cn.ConnectionString = cusConString
        Dim cmd As DbCommand = cn.CreateCommand
        Dim dr As DbDataReader
        getCustomerRemarkDB = New customerRemark
        cmd.Connection = cn
        cmd.CommandType = CommandType.Text
        cmd.CommandText = "SELECT * FROM [customerPos].[dbo].[remark] where ID = ?"
        cmdParameterAdd("@ID", DbType.String, initID, cmd)

        Dim myCurrentState As System.Data.ConnectionState = cn.State
        Try
            If cn.State = ConnectionState.Closed Then cn.Open()
            qualifyParameterDBCommand(cmd)
            dr = cmd.ExecuteReader(CommandBehavior.Default)
            While dr.Read()
                getCustomerRemarkDB.vID = dr.Item("ID").ToString
                getCustomerRemarkDB.vCustomerID = dr.Item("customerID").ToString

                getCustomerRemarkDB.vRA = dr.Item("rA").ToString
                getCustomerRemarkDB.vRB = dr.Item("rB").ToString
                getCustomerRemarkDB.vRC = dr.Item("rC").ToString
                getCustomerRemarkDB.vRD = dr.Item("rd").ToString
                getCustomerRemarkDB.vRE = dr.Item("rE").ToString
                ' CDate on a NULL createdTime or updateTime throws, which sends control to the
                ' Catch and yields a blank remark.
                getCustomerRemarkDB.vCreatedTime = CDate(dr.Item("createdTime"))
                getCustomerRemarkDB.vUpdateTime = CDate(dr.Item("updateTime"))
                ' type goes through valDB with a default argument of 0 before CInt.
                getCustomerRemarkDB.vType = CInt(valDB(dr.Item("type"), 0))
            End While
            dr.Close()

        Catch ex As Exception
            ' Replacing the object drops any fields filled before the failure, so callers never
            ' get a partly loaded remark.
            getCustomerRemarkDB = New customerRemark
            displayError(ex, defineVariable.errorType.sql, True, "", True)
            Exit Function
        Finally
            If myCurrentState = ConnectionState.Closed Then cn.Close()
        End Try
    End Function

#Disable Warning IDE0051 ' Remove unused private members
    ''' <summary>
    ''' Deletes every remark created before initBeforeStopTime in one transaction on the customer
    ''' database. Returns True after the commit and False after a rollback.
    ''' </summary>
    Public Function clearCustomerRemarkDB(ByVal initBeforeStopTime As Date) As Boolean
#Enable Warning IDE0051 ' Remove unused private members
        Dim cn As System.Data.Common.DbConnection = DBfactory.CreateConnection
        cn.ConnectionString = cusConString
        Dim cmd As DbCommand = cn.CreateCommand
        Dim tran As DbTransaction
        Dim sb As New StringBuilder
        cmd.Connection = cn
        cmd.CommandType = CommandType.Text
        cmd.CommandTimeout = 0
        Dim myCurrentState As System.Data.ConnectionState = cn.State
        If cn.State = ConnectionState.Closed Then cn.Open()
        'Transaction for the multiple relative operation
        tran = cn.BeginTransaction()
        cmd.Transaction = tran

        Try
            sb = New StringBuilder
            ' The comparison is strict, so remarks whose createdTime equals the cutoff are kept.
            sb.Append("DELETE FROM [customerPos].[dbo].[remark] WHERE createdTime < ?")
            cmdParameterAdd("@createdTime", DbType.DateTime, initBeforeStopTime, cmd)
            cmd.CommandText = sb.ToString()
            qualifyParameterDBCommand(cmd)
            cmd.ExecuteNonQuery()

            tran.Commit()
            clearCustomerRemarkDB = True
        Catch ex As Exception
            ' Rollback leaves all remarks in place when the delete fails.
            tran.Rollback()
            clearCustomerRemarkDB = False
            displayError(ex, defineVariable.errorType.sql, True, "", True)
        Finally
            If myCurrentState = ConnectionState.Closed Then cn.Close()
        End Try
    End Function

    ''' <summary>
    ''' Checks whether a customerInfo row has the same phone number, extension, street number,
    ''' street name and apartment number as initCustomer. All five must match exactly.
    ''' </summary>
    Public Function isExistInCustomerAddressDb(ByVal initCustomer As customerInfo) As Boolean
        isExistInCustomerAddressDb = False
        Dim cn As System.Data.Common.DbConnection = DBfactory.CreateConnection
        cn.ConnectionString = cusConString
        Dim cmd As DbCommand = cn.CreateCommand
        Dim dr As DbDataReader
        Dim sb As New StringBuilder
        cmd.Connection = cn
        cmd.CommandType = CommandType.Text
        sb.Append("SELECT phoneNo FROM [customerPos].[dbo].[customerInfo]")
        ' A NULL column never equals a parameter in SQL, so a stored NULL in any of these five
        ' fields leaves that row unmatched.
        sb.Append(" where [phoneNo] = ? and [phoneNoExtension] = ? and [streetNumber] = ? and [streetName] = ? and [apartmentNo] = ?")
        cmd.CommandText = sb.ToString()
        With initCustomer
            ' Parameters follow the order of the five ? markers in the WHERE clause.
            cmdParameterAdd("@phoneNo", DbType.String, .vPhoneNo, cmd)
            cmdParameterAdd("@phoneNoExtension", DbType.String, .vPhoneNoExtension, cmd)
            cmdParameterAdd("@streetNumber", DbType.String, .vStreetNumber, cmd)
            cmdParameterAdd("@streetName", DbType.String, .vStreetName, cmd)
            cmdParameterAdd("@apartmentNo", DbType.String, .vAptNo, cmd)
        End With
        Dim myCurrentState As System.Data.ConnectionState = cn.State
        Try
            If cn.State = ConnectionState.Closed Then cn.Open()
            qualifyParameterDBCommand(cmd)
            dr = cmd.ExecuteReader(CommandBehavior.Default)
            While dr.Read()
                isExistInCustomerAddressDb = True
            End While
            dr.Close()
        Catch ex As Exception
            displayError(ex, defineVariable.errorType.sql, True, "", True)
            Exit Function
        Finally
            If myCurrentState = ConnectionState.Closed Then cn.Close()
        End Try
    End Function
    ''' <summary>
    ''' Returns up to 20 rA/rB pairs from the customer's remarks, with the newest createdTime first.
    ''' </summary>
    Public Function getListRAAndRBFromCustomerRemark(ByVal initPhoneNo As String, ByVal initPhonenoExtension As String) As List(Of returnData)
        Dim cn As System.Data.Common.DbConnection = DBfactory.CreateConnection
        cn.ConnectionString = cusConString
        Dim cmd As DbCommand = cn.CreateCommand
        Dim dr As DbDataReader
        Dim myReturn As New returnData
        getListRAAndRBFromCustomerRemark = New List(Of returnData)
        Dim i As Integer = 0

        cmd.Connection = cn
        cmd.CommandType = CommandType.Text
        Dim sb As New StringBuilder
        sb.Append("SELECT Top 20 [rA],[rB] FROM [customerPos].[dbo].[remark] ")
        sb.Append(" where [customerID] = ?")
        sb.Append(" order by createdTime DESC")
        ' The customer ID is the phone number and extension joined with no separator. For example,
        ' "100" and "7" give the customer ID "1007".
        cmdParameterAdd("@customerID", DbType.String, initPhoneNo & initPhonenoExtension, cmd)
        cmd.CommandText = sb.ToString()
        Dim myCurrentState As System.Data.ConnectionState = cn.State
        Try
            If cn.State = ConnectionState.Closed Then cn.Open()
            qualifyParameterDBCommand(cmd)
            dr = cmd.ExecuteReader(CommandBehavior.Default)
            While dr.Read()
                myReturn = New returnData
                ' vID is the row's position in the list as a string: "0" for the newest, "1" for
                ' the next, and at most "19".
                myReturn.vID = CStr(i)
                myReturn.vRA = dr.Item("rA").ToString
                myReturn.vRB = dr.Item("rB").ToString
                i += 1
                getListRAAndRBFromCustomerRemark.Add(myReturn)
            End While
            dr.Close()

        Catch ex As Exception
            ' On failure, any rows already added are discarded and an empty list is returned.
            getListRAAndRBFromCustomerRemark = New List(Of returnData)
            displayError(ex, defineVariable.errorType.sql, True, "", True)
            Exit Function
        Finally
            If myCurrentState = ConnectionState.Closed Then cn.Close()
        End Try
    End Function

    ''' <summary>
    ''' Returns the IDs of credit card transactions that are not yet batch closed, chosen either by
    ''' credit sequence or by order. An initCCSeq above -1 takes precedence. For example, 0 uses the
    ''' sequence filter even if an order ID is passed, while -1 with order ID "A" looks up that
    ''' order's rows.
    ''' </summary>
    Public Function getCreditCardTranID(ByVal initCCSeq As Double, Optional initOrderIDForAddingTip As String = "") As List(Of String)
        Dim cn As System.Data.Common.DbConnection = DBfactory.CreateConnection
        cn.ConnectionString = trnConString
        Dim cmd As DbCommand = cn.CreateCommand
        Dim dr As DbDataReader
        Dim myReturnString As String = ""
        Dim myReturn As New List(Of String)
        Dim sb As New StringBuilder
        ' globleErrorMessage is cleared here and set to "Error" only in the Catch, so a caller can
        ' tell a failed query from a genuinely empty list.
        defineVariable.globleErrorMessage = ""
        cmd.Connection = cn
        cmd.CommandType = CommandType.Text
        If initCCSeq > -1 Then
            sb.Append("SELECT ID FROM [transactionPos].[dbo].[creditCardTran] where isBatchClose = ? and creditSeq = ?")
            cmdParameterAdd("@isBatchClose", DbType.Boolean, False, cmd)
            cmdParameterAdd("@creditSeq", DbType.Double, initCCSeq, cmd)
        ElseIf initOrderIDForAddingTip <> "" Then
            ' Only the order's rows whose transactionType equals one of the two codes taken from
            ' defineVariable are returned.
            sb.Append("SELECT ID FROM [transactionPos].[dbo].[creditCardTran] where isBatchClose = ? and orderID = ?  and ( transactionType = ? or transactionType = ? ) ")
            cmdParameterAdd("@isBatchClose1", DbType.Boolean, False, cmd)
            cmdParameterAdd("@orderID", DbType.String, initOrderIDForAddingTip, cmd)
            cmdParameterAdd("@transactionType", DbType.String, defineVariable.tranTypeCreditSale, cmd)
            cmdParameterAdd("@transactionType2", DbType.String, defineVariable.tranTypeCreditAddTip, cmd)

        End If
        ' When neither filter applies, sb is empty and so is the command text.
        cmd.CommandText = sb.ToString()
        Dim myCurrentState As System.Data.ConnectionState = cn.State
        Try
            If cn.State = ConnectionState.Closed Then cn.Open()
            qualifyParameterDBCommand(cmd)
            dr = cmd.ExecuteReader(CommandBehavior.Default)
            While dr.Read()
                myReturnString = dr.Item("ID").ToString
                myReturn.Add(myReturnString)
            End While
            dr.Close()
        Catch ex As Exception
            defineVariable.globleErrorMessage = "Error"
            myReturn = New List(Of String)
            displayError(ex, defineVariable.errorType.sql, True, "", True)
        Finally
            If myCurrentState = ConnectionState.Closed Then cn.Close()
        End Try
        ' The result is assigned after the Try, so the normal path and the failed path both return
        ' myReturn.
        getCreditCardTranID = myReturn
    End Function
    ''' <summary>
    ''' Sets the serializeOrder column to an empty string for transaction-database orders checked in
    ''' before initDate, touching only rows where it is not already empty. Returns True when the
    ''' update ran.
    ''' </summary>
    Public Function emptySerializeOrder(ByVal initDate As Date) As Boolean
        emptySerializeOrder = False
        Dim cn As DbConnection = DBfactory.CreateConnection
        cn.ConnectionString = trnConString
        Dim cmd As DbCommand = cn.CreateCommand


        cmd.Connection = cn
        cmd.CommandType = CommandType.Text
        ' The <> test skips rows that already hold an empty string. By SQL NULL rules, it also
        ' skips rows holding NULL.
        cmd.CommandText = "UPDATE [transactionPos].[dbo].[order] SET [serializeOrder] = ? WHERE checkInTime < ? and serializeOrder <> ?"
        cmdParameterAdd("@serializeOrder", DbType.String, "", cmd)
        cmdParameterAdd("@checkInTime", DbType.DateTime, initDate, cmd)
        cmdParameterAdd("@serializeOrder1", DbType.String, "", cmd)


        Dim myCurrentState As System.Data.ConnectionState = cn.State
        ' The connection is opened before the Try, so a failure to open propagates to the caller
        ' instead of returning False.
        If cn.State = ConnectionState.Closed Then cn.Open()
        Try
            qualifyParameterDBCommand(cmd)
            ' Any exception from the update is swallowed without a report, leaving the False set
            ' at the top as the result.
            cmd.ExecuteNonQuery()
            emptySerializeOrder = True
        Catch ex As Exception
        Finally
            If myCurrentState = ConnectionState.Closed Then cn.Close()
        End Try
    End Function
    ''' <summary>
    ''' Computes a cutoff seven days before the time returned by getSqlDateAndTime and hands it to
    ''' clearSerialOrderDB. Returns True only when that call does.
    ''' </summary>
    Public Function deleteEmptySerializeOrderAtStartup() As Boolean
        deleteEmptySerializeOrderAtStartup = False
        Dim sqlCKInTimeSel As String = getSqlDateAndTime()
        ' CDate parses the returned string, so it must be in a format the current culture reads.
        ' For example, noon on day 10 gives a cutoff of noon on day 3.
        Dim dateBeforeOneMonth As Date = posCommonApi.DateAdd(posCommonApi.DateInterval.Day, -7, CDate(sqlCKInTimeSel))
        If (clearSerialOrderDB(dateBeforeOneMonth, False)) Then
            ' Date.Now reads the local clock, not the time used for the cutoff. It is recorded
            ' only when clearSerialOrderDB reports success.
            defineVariable.lastClearOrderSerializeTime = Date.Now
            deleteEmptySerializeOrderAtStartup = True
        End If
    End Function
    ''' <summary>
    ''' Inserts one refund row into the transaction database. Returns True only when exactly one row
    ''' is affected; a failure is reported and returns False.
    ''' </summary>
    Public Function addNewRefund(ByVal initRefund As refund) As Boolean
        Dim sb As New StringBuilder
        Dim cn As DbConnection = DBfactory.CreateConnection
        cn.ConnectionString = trnConString
        Dim cmd As DbCommand = cn.CreateCommand
        cmd.CommandType = CommandType.Text
        cmd.Connection = cn

        sb.AppendLine(" INSERT INTO [transactionPos].[dbo].[refund]")
        sb.AppendLine(" ([ID]")
        sb.AppendLine(" ,[category]")
        sb.AppendLine(" ,[ItemDescription]")
        sb.AppendLine(" ,[refundTo]")
        sb.AppendLine(" ,[refundAmount]")
        sb.AppendLine(" ,[refundTime]")
        sb.AppendLine(" ,[refundBy]")
        sb.AppendLine(" ,[terminal]")
        sb.AppendLine(" ,[paymentType]")
        sb.AppendLine(" ,[storeID]")
        sb.AppendLine(" ,[lastUpdateTime])")
        ' Eleven columns and eleven ? markers. The parameters below follow the same order.
        sb.AppendLine(" VALUES (?,?,?,?,?,?,?,?,?,?,?)")


        With initRefund
            cmdParameterAdd("@ID", DbType.String, .vID, cmd)
            cmdParameterAdd("@category", DbType.String, .vCategory, cmd)
            cmdParameterAdd("@ItemDescription", DbType.String, .vItemDescription, cmd)
            cmdParameterAdd("@refundTo", DbType.String, .vRefundTo, cmd)
            cmdParameterAdd("@refundAmount", DbType.Double, .vRefundAmount, cmd)
            cmdParameterAdd("@refundTime", DbType.DateTime, .vRefundTime, cmd)
            cmdParameterAdd("@refundBy", DbType.String, .vRefundBy, cmd)
            cmdParameterAdd("@terminal", DbType.Int32, .vTerminal, cmd)
            cmdParameterAdd("@paymentType", DbType.String, .vPaymentType, cmd)
            cmdParameterAdd("@storeID", DbType.String, .vStoreID, cmd)
            ' lastUpdateTime comes from getServerTime at call time, not from the refund object, so
            ' any value the caller set there is not stored.
            cmdParameterAdd("@lastUpdateTime", DbType.DateTime, getServerTime(), cmd)

        End With


        cmd.CommandText = sb.ToString()

        Dim mycurrentState As ConnectionState = cn.State
        Try
            If cn.State = ConnectionState.Closed Then cn.Open()
            qualifyParameterDBCommand(cmd)
            If cmd.ExecuteNonQuery() = 1 Then
                addNewRefund = True
            Else
                addNewRefund = False
            End If

        Catch ex As Exception
            addNewRefund = False
            displayError(ex, defineVariable.errorType.sql, True, "", True)
            Exit Function
        Finally
            If mycurrentState = ConnectionState.Closed Then cn.Close()
        End Try
    End Function
    ''' <summary>
    ''' Overwrites every column of the refund whose ID equals initRefund.vID. Returns True only when
    ''' exactly one row changes, so an unknown ID returns False.
    ''' </summary>
    Public Function updateRefund(ByVal initRefund As refund) As Boolean
        Dim sb As New StringBuilder
        Dim cn As DbConnection = DBfactory.CreateConnection
        cn.ConnectionString = trnConString
        Dim cmd As DbCommand = cn.CreateCommand
        cmd.CommandType = CommandType.Text
        cmd.Connection = cn

        sb.AppendLine(" UPDATE [transactionPos].[dbo].[refund]")
        sb.AppendLine(" SET [category] = ?")
        sb.AppendLine(" ,[ItemDescription] = ?")
        sb.AppendLine(" ,[refundTo] = ?")
        sb.AppendLine(" ,[refundAmount] = ?")
        sb.AppendLine(" ,[refundTime] = ?")
        sb.AppendLine(" ,[refundBy] = ?")
        sb.AppendLine(" ,[terminal] = ?")
        sb.AppendLine(" ,[paymentType] = ?")
        sb.AppendLine(" ,[storeID] = ?")
        sb.AppendLine(" ,[lastUpdateTime] = ?")
        sb.AppendLine(" WHERE [ID] = ?")


        With initRefund
            cmdParameterAdd("@category", DbType.String, .vCategory, cmd)
            cmdParameterAdd("@ItemDescription", DbType.String, .vItemDescription, cmd)
            cmdParameterAdd("@refundTo", DbType.String, .vRefundTo, cmd)
            cmdParameterAdd("@refundAmount", DbType.Double, .vRefundAmount, cmd)
            cmdParameterAdd("@refundTime", DbType.DateTime, .vRefundTime, cmd)
            cmdParameterAdd("@refundBy", DbType.String, .vRefundBy, cmd)
            cmdParameterAdd("@terminal", DbType.Int32, .vTerminal, cmd)
            cmdParameterAdd("@paymentType", DbType.String, .vPaymentType, cmd)
            cmdParameterAdd("@storeID", DbType.String, .vStoreID, cmd)
            ' As in addNewRefund, the stored lastUpdateTime is taken from getServerTime rather
            ' than from the refund object.
            cmdParameterAdd("@lastUpdateTime", DbType.DateTime, getServerTime(), cmd)
            ' ID is added last because its ? is the last marker, the one in the WHERE clause.
            cmdParameterAdd("@ID", DbType.String, .vID, cmd)

        End With


        cmd.CommandText = sb.ToString()

        Dim mycurrentState As ConnectionState = cn.State
        Try
            If cn.State = ConnectionState.Closed Then cn.Open()
            qualifyParameterDBCommand(cmd)
            If cmd.ExecuteNonQuery() = 1 Then
                updateRefund = True
            Else
                updateRefund = False
            End If

        Catch ex As Exception
            updateRefund = False
            displayError(ex, defineVariable.errorType.application, True, "", True)
            Exit Function
        Finally
            If mycurrentState = ConnectionState.Closed Then cn.Close()
        End Try
    End Function

    ''' <summary>
    ''' Returns True when any refund row has the given ID. A failure is reported and returns False.
    ''' </summary>
    Public Function isRefundExist(initID As String) As Boolean
        isRefundExist = False
        Dim cn As DbConnection = DBfactory.CreateConnection
        cn.ConnectionString = trnConString
        Dim cmd As DbCommand = cn.CreateCommand
        Dim dr As DbDataReader
        Dim sb As New StringBuilder
        Dim myTipOut As New payOut
        cmd.Connection = cn
        cmd.CommandType = CommandType.Text
        sb.Append("SELECT * FROM [transactionPos].[dbo].[refund] where ID = ?")
        cmd.CommandText = sb.ToString()
        cmdParameterAdd("@ID", DbType.String, initID, cmd)
        Dim myCurrentState As System.Data.ConnectionState = cn.State

        Try
            If cn.State = ConnectionState.Closed Then cn.Open()
            qualifyParameterDBCommand(cmd)
            dr = cmd.ExecuteReader(CommandBehavior.Default)
            While dr.Read
                isRefundExist = True
            End While
            dr.Close()
        Catch ex As Exception
            isRefundExist = False
            displayError(ex, defineVariable.errorType.application, True, "", True)
            Exit Function
        Finally
            If myCurrentState = ConnectionState.Closed Then
                cn.Close()
            End If
        End Try
    End Function
    ''' <summary>
    ''' Loads the refund with the given ID; a missing row returns a blank refund. initShowMsg is
    ''' passed to displayError in the two positions where the other methods pass True.
    ''' </summary>
    Public Function getRefund(ByVal initID As String, Optional initShowMsg As Boolean = True) As refund
        Dim cn As DbConnection = DBfactory.CreateConnection
        cn.ConnectionString = trnConString
        Dim cmd As DbCommand = cn.CreateCommand
        Dim dr As DbDataReader
        Dim sb As New StringBuilder
        getRefund = New refund
        cmd.Connection = cn
        cmd.CommandType = CommandType.Text

        sb.Append("SELECT * FROM [transactionPos].[dbo].[refund] WHERE ID = ?")

        cmd.CommandText = sb.ToString()
        cmdParameterAdd("@ID", DbType.String, initID, cmd)

        Dim myCurrentState As System.Data.ConnectionState = cn.State
        Try
            If cn.State = ConnectionState.Closed Then cn.Open()
            qualifyParameterDBCommand(cmd)
            dr = cmd.ExecuteReader(CommandBehavior.Default)
            While dr.Read()

                getRefund.vID = dr.Item("ID").ToString
                getRefund.vCategory = dr.Item("category").ToString
                getRefund.vItemDescription = dr.Item("ItemDescription").ToString
                getRefund.vRefundTo = dr.Item("refundTo").ToString
                ' refundAmount and terminal go through valDB with 0 as the second argument before
                ' being stored.
                getRefund.vRefundAmount = valDB(dr.Item("refundAmount"), 0)
                ' Dates are turned into text and parsed back with CDate, so they pass through the
                ' current culture's format. A NULL column becomes an empty string, which CDate
                ' rejects, sending control to the Catch.
                getRefund.vRefundTime = CDate(dr.Item("refundTime").ToString)
                getRefund.vRefundBy = dr.Item("refundBy").ToString
                getRefund.vTerminal = CInt(valDB(dr.Item("terminal"), 0))
                getRefund.vPaymentType = dr.Item("paymentType").ToString
                getRefund.vStoreID = dr.Item("storeID").ToString
                getRefund.vLastUpdateTime = CDate(dr.Item("lastUpdateTime").ToString)


            End While
            dr.Close()

        Catch ex As Exception
            ' A fresh refund replaces any partly filled one, so a failure yields the same blank
            ' object as a missing row.
            getRefund = New refund
            displayError(ex, defineVariable.errorType.application, initShowMsg, "", initShowMsg)
            Exit Function
        Finally
            If myCurrentState = ConnectionState.Closed Then cn.Close()
        End Try
    End Function


End Class

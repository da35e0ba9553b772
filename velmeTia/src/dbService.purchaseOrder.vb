Imports System.Data.SqlClient
Imports System.Text
Imports Newtonsoft.Json
Partial Public Class dbService
    ''' <summary>
    ''' check if daily report already genrated by a kiosk
    ''' </summary>
    ''' <param name="initStartTime"></param>
    ''' <param name="initStopTime"></param>
    ''' <param name="initStoreID"></param>
    ''' <returns>
    ''' true - exist
    ''' false - no exist
    ''' </returns>
    ''' <remarks></remarks>
    Public Function isExistAutoGeneratorReportForIngredient(ByVal initStartTime As Date, ByVal initStopTime As Date, Optional ByVal initStoreID As String = "") As Boolean
        ' The result starts False, so a query that returns no rows reports that no report exists.
        isExistAutoGeneratorReportForIngredient = False
        Dim oDBConnect As Data.Common.DbConnection
        ' The connection is created here and is still Closed when its state is saved below, so the
        ' Finally block closes it on every path.
        oDBConnect = DBfactory.createconnection
        oDBConnect.ConnectionString = invConString
        Dim oDBCmd As Data.Common.DbCommand
        oDBCmd = oDBConnect.CreateCommand
        Dim oDBReader As Common.DbDataReader
        Dim oSBSqlClause As New StringBuilder
        Dim oAL As New ArrayList
        Dim [oR] As New returnData
        Dim invI As New invIngredient

        oDBCmd.Connection = oDBConnect
        oDBCmd.CommandType = CommandType.Text
        ' BETWEEN includes both ends, so a row created exactly at initStopTime counts. If
        ' initStopTime is midnight, rows created later that same day are left out. Only ID is
        ' selected because the rows are only counted as present or absent.
        oSBSqlClause.Append("SELECT [ID] FROM [inventoryPos].[dbo].[autoGenerateIngredientReport] where createdTime between ? and  ?")
        ' The two dates fill the two "?" marks in order, start first. The parameter names are
        ' labels only, so swapping these two calls would swap the bounds.
        cmdParameterAdd("@createdTime", DbType.DateTime, initStartTime, oDBCmd)
        cmdParameterAdd("@createdTime1", DbType.DateTime, initStopTime, oDBCmd)

        ' An empty initStoreID searches every store. Otherwise the storeID mark is appended after
        ' the two date marks, which matches the order of the parameters.
        If initStoreID <> "" Then
            oSBSqlClause.Append(" and storeID = ? ")
            cmdParameterAdd("@storeID", DbType.String, initStoreID, oDBCmd)
        End If

        oDBCmd.CommandText = oSBSqlClause.ToString
        Dim previousConnectionStateInSearchBarcode As ConnectionState = oDBConnect.State
        Try
            If oDBConnect.State = ConnectionState.Closed Then
                oDBConnect.Open()
            End If
            qualifyParameterDBCommand(oDBCmd)
            oDBReader = oDBCmd.ExecuteReader(CommandBehavior.Default)
            ' Each row read sets the result to True. One row and many rows give the same answer,
            ' and the loop still reads to the end before the reader is closed.
            Do While oDBReader.Read
                isExistAutoGeneratorReportForIngredient = True

            Loop
            oDBReader.Close()
        Catch ex As Exception
            ' A failed query also reports True, the same as a found report, and shows no error
            ' message. Callers cannot tell the two cases apart.
            isExistAutoGeneratorReportForIngredient = True
        Finally
            ' The state was recorded before Open, so the connection is closed only when this
            ' method opened it.
            If previousConnectionStateInSearchBarcode = ConnectionState.Closed Then
                oDBConnect.Close()
            End If
        End Try
    End Function
    ''' <summary>
    ''' execute SQL Statement
    ''' </summary>
    ''' <param name="initSqlStatement"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function exeSQLStatement(ByVal initConString As String, ByVal initSqlStatement As String, Optional ByVal initIsErrorMsg As Boolean = True, Optional ByVal initTimeout As Integer = -1) As Boolean
        ' Runs caller-supplied SQL against the connection string passed in, not a fixed one, so it
        ' can target any database that the factory's provider reaches.
        Dim oSBSqlClause As New StringBuilder
        Dim oDBConnect As Data.Common.DbConnection
        Dim oDBCmd As Data.Common.DbCommand
        Dim result As Boolean = False
        oDBConnect = DBfactory.CreateConnection
        oDBConnect.ConnectionString = initConString
        oDBCmd = oDBConnect.CreateCommand
        oDBCmd.CommandType = CommandType.Text
        oDBCmd.Connection = oDBConnect
        ' -1 is the sentinel for keeping the provider's default command timeout. Any other value,
        ' 0 included, is assigned as the timeout in seconds.
        If initTimeout <> -1 Then
            oDBCmd.CommandTimeout = initTimeout
        End If

        ' No parameters are added, so the statement text must carry every value itself. A "?" mark
        ' in it would have nothing to bind to.
        oDBCmd.CommandText = initSqlStatement


        Dim previousConnectionStateInSearchBarcode As ConnectionState = oDBConnect.State
        Try
            If oDBConnect.State = ConnectionState.Closed Then
                oDBConnect.Open()
            End If
            qualifyParameterDBCommand(oDBCmd)

            ' Any nonzero count counts as success. That includes -1, which ExecuteNonQuery returns
            ' for statements that are not INSERT, UPDATE or DELETE. So a DDL statement reports
            ' True, while an UPDATE that matches no rows reports False.
            If oDBCmd.ExecuteNonQuery = 0 Then
                result = False
            Else
                result = True
            End If

        Catch ex As Exception
            result = False
            ' initIsErrorMsg is passed through to displayError, so callers can silence the message
            ' when the statement is allowed to fail. The result is False either way.
            displayError(ex, defineVariable.errorType.sql, initIsErrorMsg, "", True)
        Finally
            If previousConnectionStateInSearchBarcode = ConnectionState.Closed Then
                oDBConnect.Close()
            End If
        End Try
        ' result is set on each path before this line, so the value from the Try or the Catch is
        ' what returns.
        Return result
    End Function
    ''' <summary>
    ''' add new PO
    ''' </summary>
    ''' <param name="initPO"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function addNewPO(ByVal initPO As PO) As Boolean
        Dim oDBConnect As Data.Common.DbConnection
        Dim oDBCmd As Data.Common.DbCommand
        Dim oSBSqlClause As New StringBuilder
        Dim result As Boolean = False
        oDBConnect = DBfactory.CreateConnection
        oDBConnect.ConnectionString = invConString
        oDBCmd = oDBConnect.CreateCommand
        oDBCmd.CommandType = CommandType.Text
        oDBCmd.Connection = oDBConnect
        ' AppendLine puts each column on its own line of the command text. The leading spaces and
        ' line breaks are whitespace to SQL and change nothing.
        oSBSqlClause.AppendLine(" INSERT INTO [inventoryPos].[dbo].[PO]")
        oSBSqlClause.AppendLine(" ([ID]")
        oSBSqlClause.AppendLine(" ,[customerID]")
        oSBSqlClause.AppendLine(" ,[shipTerm]")
        oSBSqlClause.AppendLine(" ,[shipMethod]")
        oSBSqlClause.AppendLine(" ,[job]")
        oSBSqlClause.AppendLine(" ,[paymentTerm]")
        oSBSqlClause.AppendLine(" ,[salePerson]")
        oSBSqlClause.AppendLine(" ,[description]")
        oSBSqlClause.AppendLine(" ,[orderBy]")
        oSBSqlClause.AppendLine(" ,[paymentID]")
        oSBSqlClause.AppendLine(" ,[poNum]")
        oSBSqlClause.AppendLine(" ,[deliveryDate]")
        oSBSqlClause.AppendLine(" ,[orderDate]")
        oSBSqlClause.AppendLine(" ,[expectDate]")
        oSBSqlClause.AppendLine(" ,[status]")
        oSBSqlClause.AppendLine(" ,[totalCost]")
        oSBSqlClause.AppendLine(" ,[creditBottle]")
        oSBSqlClause.AppendLine(" ,[total]")
        oSBSqlClause.AppendLine(" ,[totalRebate]")
        oSBSqlClause.AppendLine(" ,[balance]")
        oSBSqlClause.AppendLine(" ,[creditAmount]")
        oSBSqlClause.AppendLine(" ,[subtotal]")
        oSBSqlClause.AppendLine(" ,[invoiceDeposit]")
        oSBSqlClause.AppendLine(" ,[vendorAccountNo]")
        oSBSqlClause.AppendLine(" ,[vendorTel]")
        oSBSqlClause.AppendLine(" ,[vendorInvoiceNo]")
        oSBSqlClause.AppendLine(" ,[totalQty]")
        oSBSqlClause.AppendLine(" ,[totalCase]")
        oSBSqlClause.AppendLine(" ,[discount]")
        oSBSqlClause.AppendLine(" ,[strDiscount] ,[vendorID],[vendorCompanyName],[storeID],[type])")
        ' The 34 columns listed above and the 34 parameters below pair up by position, not by
        ' name. Adding or removing a column means changing the column list, these marks and the
        ' parameter list together, in the same place in each.
        oSBSqlClause.AppendLine(" VALUES (?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?)")
        With initPO
            ' This order must follow the column list exactly. For example, moving @poNum after
            ' @status would write the status text into poNum and the number into status.
            cmdParameterAdd("@ID", DbType.String, .vID, oDBCmd)
            cmdParameterAdd("@customerID", DbType.String, .vCustomerID, oDBCmd)
            cmdParameterAdd("@shipTerm", DbType.String, .vShipTerm, oDBCmd)
            cmdParameterAdd("@shipMethod", DbType.String, .vShipMethod, oDBCmd)
            cmdParameterAdd("@job", DbType.String, .vJob, oDBCmd)
            cmdParameterAdd("@paymentTerm", DbType.String, .vPaymentTerm, oDBCmd)
            cmdParameterAdd("@salePerson", DbType.String, .vSalePerson, oDBCmd)
            cmdParameterAdd("@description", DbType.String, .vDescription, oDBCmd)
            cmdParameterAdd("@orderBy", DbType.String, .vOrderBy, oDBCmd)
            cmdParameterAdd("@paymentID", DbType.String, .vPaymentID, oDBCmd)
            cmdParameterAdd("@poNum", DbType.Double, .vPoNum, oDBCmd)
            cmdParameterAdd("@deliveryDate", DbType.DateTime, .vDeliveryDate, oDBCmd)
            cmdParameterAdd("@orderDate", DbType.DateTime, .vOrderDate, oDBCmd)
            cmdParameterAdd("@expectDate", DbType.DateTime, .vExpectDate, oDBCmd)
            cmdParameterAdd("@status", DbType.String, .vStatus, oDBCmd)
            cmdParameterAdd("@totalCost", DbType.Double, .vTotalCost, oDBCmd)
            cmdParameterAdd("@creditBottle", DbType.Double, .vCreditBottle, oDBCmd)
            cmdParameterAdd("@total", DbType.Double, .vTotal, oDBCmd)
            cmdParameterAdd("@totalRebate", DbType.Double, .vTotalRebate, oDBCmd)
            cmdParameterAdd("@balance", DbType.Double, .vBalance, oDBCmd)
            cmdParameterAdd("@creditAmount", DbType.Double, .vCreditAmount, oDBCmd)
            cmdParameterAdd("@subtotal", DbType.Double, .vSubtotal, oDBCmd)
            cmdParameterAdd("@invoiceDeposit", DbType.Double, .vInvoiceDeposit, oDBCmd)
            cmdParameterAdd("@vendorAccountNo", DbType.String, .vVendorAccountNo, oDBCmd)
            cmdParameterAdd("@vendorTel", DbType.String, .vVendorTel, oDBCmd)
            cmdParameterAdd("@vendorInvoiceNo", DbType.String, .vVendorInvoiceNo, oDBCmd)
            cmdParameterAdd("@totalQty", DbType.Double, .vTotalQty, oDBCmd)
            cmdParameterAdd("@totalCase", DbType.Double, .vTotalCase, oDBCmd)
            cmdParameterAdd("@discount", DbType.Double, .vDiscount, oDBCmd)
            cmdParameterAdd("@strDiscount", DbType.String, .vStrDiscount, oDBCmd)
            cmdParameterAdd("@vendorID", DbType.String, .vVendorID, oDBCmd)
            cmdParameterAdd("@vendorCompanyName", DbType.String, .vVendorCompanyName, oDBCmd)
            cmdParameterAdd("@storeID", DbType.String, .vStoreID, oDBCmd)
            ' vTypePO is written to the type column, which getListPO reads back with NULL treated
            ' as 0.
            cmdParameterAdd("@type", DbType.Int32, .vTypePO, oDBCmd)
        End With

        oDBCmd.CommandText = oSBSqlClause.ToString

        Dim previousConnectionStateInSearchBarcode As ConnectionState = oDBConnect.State
        Try
            If oDBConnect.State = ConnectionState.Closed Then
                oDBConnect.Open()
            End If
            qualifyParameterDBCommand(oDBCmd)
            ' The caller supplies the ID, so a duplicate ID that the table rejects reaches the
            ' Catch and gives False rather than a second row.
            If oDBCmd.ExecuteNonQuery = 0 Then
                result = False
            Else
                result = True
            End If

        Catch ex As Exception
            result = False
            ' Unlike exeSQLStatement, this always passes True for the message flag, so a failed
            ' insert always reaches displayError with it set.
            displayError(ex, defineVariable.errorType.sql, True, "", True)
        Finally
            If previousConnectionStateInSearchBarcode = ConnectionState.Closed Then
                oDBConnect.Close()
            End If
        End Try
        Return result
    End Function
    ''' <summary>
    ''' update PO
    ''' </summary>
    ''' <param name="initPO"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function updatePO(ByVal initPO As PO) As Boolean
        Dim oDBConnect As Data.Common.DbConnection
        Dim oDBCmd As Data.Common.DbCommand
        Dim oSBSqlClause As New StringBuilder
        Dim result As Boolean = False
        oDBConnect = DBfactory.CreateConnection
        oDBConnect.ConnectionString = invConString
        oDBCmd = oDBConnect.CreateCommand
        oDBCmd.CommandType = CommandType.Text
        oDBCmd.Connection = oDBConnect

        ' The SET list repeats the insert's columns except ID, which moves to WHERE, so the two
        ' methods must be changed together when the PO table gains a column.
        oSBSqlClause.AppendLine(" UPDATE [inventoryPos].[dbo].[PO]")
        oSBSqlClause.AppendLine(" Set [customerID] = ?")
        oSBSqlClause.AppendLine(" ,[shipTerm] = ?")
        oSBSqlClause.AppendLine(" ,[shipMethod] = ?")
        oSBSqlClause.AppendLine(" ,[job] = ?")
        oSBSqlClause.AppendLine(" ,[paymentTerm] = ?")
        oSBSqlClause.AppendLine(" ,[salePerson] = ?")
        oSBSqlClause.AppendLine(" ,[description] = ?")
        oSBSqlClause.AppendLine(" ,[orderBy] = ?")
        oSBSqlClause.AppendLine(" ,[paymentID] = ?")
        oSBSqlClause.AppendLine(" ,[poNum] = ?")
        oSBSqlClause.AppendLine(" ,[deliveryDate] = ?")
        oSBSqlClause.AppendLine(" ,[orderDate] = ?")
        oSBSqlClause.AppendLine(" ,[expectDate] = ?")
        oSBSqlClause.AppendLine(" ,[status] = ?")
        oSBSqlClause.AppendLine(" ,[totalCost] = ?")
        oSBSqlClause.AppendLine(" ,[creditBottle] = ?")
        oSBSqlClause.AppendLine(" ,[total] = ?")
        oSBSqlClause.AppendLine(" ,[totalRebate] = ?")
        oSBSqlClause.AppendLine(" ,[balance] = ?")
        oSBSqlClause.AppendLine(" ,[creditAmount] = ?")
        oSBSqlClause.AppendLine(" ,[subtotal] = ?")
        oSBSqlClause.AppendLine(" ,[invoiceDeposit] = ?")
        oSBSqlClause.AppendLine(" ,[vendorAccountNo] = ?")
        oSBSqlClause.AppendLine(" ,[vendorTel] = ?")
        oSBSqlClause.AppendLine(" ,[vendorInvoiceNo] = ?")
        oSBSqlClause.AppendLine(" ,[totalQty] = ?")
        oSBSqlClause.AppendLine(" ,[totalCase] = ?")
        oSBSqlClause.AppendLine(" ,[discount] = ?")
        oSBSqlClause.AppendLine(" ,[strDiscount] = ?")
        oSBSqlClause.AppendLine(" ,[vendorID] = ?")
        oSBSqlClause.AppendLine(" ,[vendorCompanyName] = ?")
        oSBSqlClause.AppendLine(" ,[storeID] = ?")
        oSBSqlClause.AppendLine(" ,[type] = ?")
        oSBSqlClause.AppendLine(" WHERE [ID] = ?")
        With initPO
            cmdParameterAdd("@customerID", DbType.String, .vCustomerID, oDBCmd)
            cmdParameterAdd("@shipTerm", DbType.String, .vShipTerm, oDBCmd)
            cmdParameterAdd("@shipMethod", DbType.String, .vShipMethod, oDBCmd)
            cmdParameterAdd("@job", DbType.String, .vJob, oDBCmd)
            cmdParameterAdd("@paymentTerm", DbType.String, .vPaymentTerm, oDBCmd)
            cmdParameterAdd("@salePerson", DbType.String, .vSalePerson, oDBCmd)
            cmdParameterAdd("@description", DbType.String, .vDescription, oDBCmd)
            cmdParameterAdd("@orderBy", DbType.String, .vOrderBy, oDBCmd)
            cmdParameterAdd("@paymentID", DbType.String, .vPaymentID, oDBCmd)
            cmdParameterAdd("@poNum", DbType.Double, .vPoNum, oDBCmd)
            cmdParameterAdd("@deliveryDate", DbType.DateTime, .vDeliveryDate, oDBCmd)
            cmdParameterAdd("@orderDate", DbType.DateTime, .vOrderDate, oDBCmd)
            cmdParameterAdd("@expectDate", DbType.DateTime, .vExpectDate, oDBCmd)
            cmdParameterAdd("@status", DbType.String, .vStatus, oDBCmd)
            cmdParameterAdd("@totalCost", DbType.Double, .vTotalCost, oDBCmd)
            cmdParameterAdd("@creditBottle", DbType.Double, .vCreditBottle, oDBCmd)
            cmdParameterAdd("@total", DbType.Double, .vTotal, oDBCmd)
            cmdParameterAdd("@totalRebate", DbType.Double, .vTotalRebate, oDBCmd)
            cmdParameterAdd("@balance", DbType.Double, .vBalance, oDBCmd)
            cmdParameterAdd("@creditAmount", DbType.Double, .vCreditAmount, oDBCmd)
            cmdParameterAdd("@subtotal", DbType.Double, .vSubtotal, oDBCmd)
            cmdParameterAdd("@invoiceDeposit", DbType.Double, .vInvoiceDeposit, oDBCmd)
            cmdParameterAdd("@vendorAccountNo", DbType.String, .vVendorAccountNo, oDBCmd)
            cmdParameterAdd("@vendorTel", DbType.String, .vVendorTel, oDBCmd)
            cmdParameterAdd("@vendorInvoiceNo", DbType.String, .vVendorInvoiceNo, oDBCmd)
            cmdParameterAdd("@totalQty", DbType.Double, .vTotalQty, oDBCmd)
            cmdParameterAdd("@totalCase", DbType.Double, .vTotalCase, oDBCmd)
            cmdParameterAdd("@discount", DbType.Double, .vDiscount, oDBCmd)
            cmdParameterAdd("@strDiscount", DbType.String, .vStrDiscount, oDBCmd)
            cmdParameterAdd("@vendorID", DbType.String, .vVendorID, oDBCmd)
            cmdParameterAdd("@vendorCompanyName", DbType.String, .vVendorCompanyName, oDBCmd)
            cmdParameterAdd("@storeID", DbType.String, .vStoreID, oDBCmd)
            cmdParameterAdd("@type", DbType.Int32, .vTypePO, oDBCmd)

            ' @ID is added last because the WHERE mark follows all 33 SET marks in the text.
            cmdParameterAdd("@ID", DbType.String, .vID, oDBCmd)
        End With

        oDBCmd.CommandText = oSBSqlClause.ToString

        Dim previousConnectionStateInSearchBarcode As ConnectionState = oDBConnect.State
        Try
            If oDBConnect.State = ConnectionState.Closed Then
                oDBConnect.Open()
            End If
            qualifyParameterDBCommand(oDBCmd)
            ' 0 means no row has this ID, so nothing is inserted and False is returned. More than
            ' one matching row would still give True.
            If oDBCmd.ExecuteNonQuery = 0 Then
                result = False
            Else
                result = True
            End If

        Catch ex As Exception
            result = False
            displayError(ex, defineVariable.errorType.sql, True, "", True)
        Finally
            If previousConnectionStateInSearchBarcode = ConnectionState.Closed Then
                oDBConnect.Close()
            End If
        End Try
        Return result
    End Function
    ''' <summary>
    ''' check po exist
    ''' </summary>
    ''' <param name="initID"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function isPOExist(ByVal initID As String) As Boolean
        ' The result starts False, so an unknown ID returns False without any error being shown.
        isPOExist = False
        Dim oDBConnect As Data.Common.DbConnection
        oDBConnect = DBfactory.createconnection
        oDBConnect.ConnectionString = invConString
        Dim oDBCmd As Data.Common.DbCommand
        oDBCmd = oDBConnect.CreateCommand
        Dim oDBReader As Common.DbDataReader
        Dim oSBSqlClause As New StringBuilder
        Dim oPayOut As New payOut

        oDBCmd.Connection = oDBConnect
        oDBCmd.CommandType = CommandType.Text
        oSBSqlClause.Append("SELECT [ID] FROM [inventoryPos].[dbo].[PO] where ID =?")
        ' Setting CommandText before adding the parameter is fine, because parameters are bound
        ' only when the command runs.
        oDBCmd.CommandText = oSBSqlClause.ToString
        cmdParameterAdd("@ID", DbType.String, initID, oDBCmd)

        Dim previousConnectionStateInSearchBarcode As ConnectionState = oDBConnect.State
        Try
            If oDBConnect.State = ConnectionState.Closed Then
                oDBConnect.Open()
            End If
            qualifyParameterDBCommand(oDBCmd)
            oDBReader = oDBCmd.ExecuteReader(CommandBehavior.Default)
            ' Any matching row sets True. Duplicate IDs give the same answer as a single row.
            Do While oDBReader.Read
                isPOExist = True

            Loop
            oDBReader.Close()
        Catch ex As Exception
            ' An error also gives False, the same as a missing PO, but a message is shown through
            ' displayError.
            isPOExist = False
            displayError(ex, defineVariable.errorType.sql, True, "", True)
        Finally
            If previousConnectionStateInSearchBarcode = ConnectionState.Closed Then
                oDBConnect.Close()
            End If
        End Try
    End Function
    ''' <summary>
    ''' get PO List
    ''' </summary>
    ''' <param name="initStartTime"></param>
    ''' <param name="initStopTime"></param>
    ''' <param name="initInvoiceNo"></param>
    ''' <param name="initStatus"></param>
    ''' <param name="initSqlClause"></param>
    ''' <param name="initStoreID"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function getListPO(ByVal initStartTime As Date, ByVal initStopTime As Date, Optional ByVal initInvoiceNo As String = "", Optional ByVal initStatus As String = "", Optional ByVal initSqlClause As String = "", Optional ByVal initStoreID As String = "", Optional ByVal initType As Integer = -1) As List(Of PO)
        Dim oDBConnect As Data.Common.DbConnection
        oDBConnect = DBfactory.createconnection
        oDBConnect.ConnectionString = invConString
        Dim oDBCmd As Data.Common.DbCommand
        oDBCmd = oDBConnect.CreateCommand
        Dim oDBReader As Common.DbDataReader
        Dim oSBSqlClause As New StringBuilder
        Dim oPO As New PO
        Dim otmpListPO As New List(Of PO)


        oDBCmd.Connection = oDBConnect
        oDBCmd.CommandType = CommandType.Text
        ' SELECT * is read back by column name below, so the table's column order does not matter.
        ' Each named column must still exist, though, or the read throws and the method returns an
        ' empty list.
        oSBSqlClause.Append("SELECT * FROM [inventoryPos].[dbo].[PO] where orderDate between ? and ? ")
        cmdParameterAdd("@orderDate", DbType.DateTime, initStartTime, oDBCmd)
        cmdParameterAdd("@orderDate1", DbType.DateTime, initStopTime, oDBCmd)
        If initStatus <> "" Then
            oSBSqlClause.Append(" and status like ?")
            ' The status is wrapped in % signs, so it matches anywhere in the column. A filter of
            ' "open" would also match a status that contains "reopened".
            cmdParameterAdd("@status", DbType.String, "%" & initStatus & "%", oDBCmd)
        End If
        If initInvoiceNo <> "" Then
            ' The invoice number must match exactly. Unlike status, it is not wrapped in
            ' wildcards.
            oSBSqlClause.Append(" and vendorInvoiceNo = ?")
            cmdParameterAdd("@vendorInvoiceNo", DbType.String, initInvoiceNo, oDBCmd)
        End If

        ' initSqlClause is appended as raw text right after the earlier conditions and adds no
        ' parameters. It must begin with a connector such as "and". A "?" inside it would take the
        ' value of whichever parameter comes next in order, such as @storeID.
        If initSqlClause <> "" Then
            oSBSqlClause.Append(" " & initSqlClause)
        End If
        If initStoreID <> "" Then
            oSBSqlClause.Append(" and storeID = ? ")
            cmdParameterAdd("@storeID", DbType.String, initStoreID, oDBCmd)
        End If
        If initType <> -1 Then
            ' isnull maps a NULL type to 0, so initType 0 matches rows with type 0 and rows with
            ' no type. -1 is the sentinel for any type.
            oSBSqlClause.Append(" and isnull(type,0) = ? ")
            cmdParameterAdd("@type", DbType.Int32, initType, oDBCmd)
        End If
        ' Rows come back oldest order date first. Rows with the same order date have no fixed
        ' order among themselves.
        oSBSqlClause.Append(" order by orderDate ASC")
        oDBCmd.CommandText = oSBSqlClause.ToString
        Dim previousConnectionStateInSearchBarcode As ConnectionState = oDBConnect.State
        Try
            If oDBConnect.State = ConnectionState.Closed Then
                oDBConnect.Open()
            End If
            qualifyParameterDBCommand(oDBCmd)
            oDBReader = oDBCmd.ExecuteReader(CommandBehavior.Default)
            Do While oDBReader.Read
                ' A new PO is made for each row because the list holds references. Reusing one
                ' object would leave every list entry showing the last row.
                oPO = New PO
                oPO.vID = oDBReader("ID").ToString
                oPO.vCustomerID = oDBReader("customerID").ToString
                oPO.vShipTerm = oDBReader("shipTerm").ToString
                oPO.vShipMethod = oDBReader("shipMethod").ToString
                oPO.vJob = oDBReader("job").ToString
                oPO.vPaymentTerm = oDBReader("paymentTerm").ToString
                oPO.vSalePerson = oDBReader("salePerson").ToString
                oPO.vDescription = oDBReader("description").ToString
                oPO.vOrderBy = oDBReader("orderBy").ToString
                oPO.vPaymentID = oDBReader("paymentID").ToString
                ' Numeric columns go through valDB with 0 as its second argument, while text
                ' columns use ToString, which turns NULL into an empty string.
                oPO.vPoNum = valDB(oDBReader("poNum"), 0)
                ' The three dates use CDate directly. CDate on a database NULL throws, which jumps
                ' to the Catch and discards the whole list, not just that row.
                oPO.vDeliveryDate = CDate(oDBReader("deliveryDate"))
                oPO.vOrderDate = CDate(oDBReader("orderDate"))
                oPO.vExpectDate = CDate(oDBReader("expectDate"))
                oPO.vStatus = oDBReader("status").ToString
                oPO.vTotalCost = valDB(oDBReader("totalCost"), 0)
                oPO.vCreditBottle = valDB(oDBReader("creditBottle"), 0)
                oPO.vTotal = valDB(oDBReader("total"), 0)
                oPO.vTotalRebate = valDB(oDBReader("totalRebate"), 0)
                oPO.vBalance = valDB(oDBReader("balance"), 0)
                oPO.vCreditAmount = valDB(oDBReader("creditAmount"), 0)
                oPO.vSubtotal = valDB(oDBReader("subtotal"), 0)
                oPO.vInvoiceDeposit = valDB(oDBReader("invoiceDeposit"), 0)
                oPO.vVendorAccountNo = oDBReader("vendorAccountNo").ToString
                oPO.vVendorTel = oDBReader("vendorTel").ToString
                oPO.vVendorInvoiceNo = oDBReader("vendorInvoiceNo").ToString
                oPO.vTotalQty = valDB(oDBReader("totalQty"), 0)
                oPO.vTotalCase = valDB(oDBReader("totalCase"), 0)
                oPO.vDiscount = valDB(oDBReader("discount"), 0)
                oPO.vStrDiscount = oDBReader("strDiscount").ToString
                oPO.vVendorID = oDBReader("vendorID").ToString
                oPO.vVendorCompanyName = oDBReader("vendorCompanyName").ToString
                oPO.vStoreID = oDBReader("storeID").ToString
                oPO.vTypePO = CInt(valDB(oDBReader("type"), 0))
                otmpListPO.Add(oPO)
            Loop
            oDBReader.Close()

        Catch ex As Exception
            ' Rows already read are dropped, so any failure, even on the last row, returns an
            ' empty list. An empty list can mean an error or simply no matches.
            otmpListPO = New List(Of PO)
            displayError(ex, defineVariable.errorType.sql, True, "", True)
        Finally
            If previousConnectionStateInSearchBarcode = ConnectionState.Closed Then
                oDBConnect.Close()
            End If
        End Try
        ' The list is returned in both the normal and the error case and is never Nothing.
        getListPO = otmpListPO
    End Function
    ''' <summary>
    ''' get list vendorIninvoiceNo for PO
    ''' </summary>
    ''' <param name="initStartTime"></param>
    ''' <param name="initStopTime"></param>
    ''' <param name="initSqlClause"></param>
    ''' <param name="initStoreID"></param>
    ''' <param name="initType"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function getListVendorInvoiceNoGroupForPO(ByVal initStartTime As Date, ByVal initStopTime As Date, Optional ByVal initSqlClause As String = "", Optional ByVal initStoreID As String = "", Optional ByVal initType As Integer = -1) As List(Of String)
        Dim oDBConnect As Data.Common.DbConnection
        oDBConnect = DBfactory.createconnection
        oDBConnect.ConnectionString = invConString
        Dim oDBCmd As Data.Common.DbCommand
        oDBCmd = oDBConnect.CreateCommand
        Dim oDBReader As Common.DbDataReader
        Dim oSBSqlClause As New StringBuilder
        Dim oPO As New PO
        Dim otmpListVendorInvoiceNo As New List(Of String)


        oDBCmd.Connection = oDBConnect
        oDBCmd.CommandType = CommandType.Text
        ' DISTINCT gives one entry per invoice number across every PO in the range. For example,
        ' three POs sharing one invoice number yield a single string.
        oSBSqlClause.Append("SELECT distinct vendorInvoiceNo FROM [inventoryPos].[dbo].[PO] where orderDate between ? and ? ")
        cmdParameterAdd("@orderDate", DbType.DateTime, initStartTime, oDBCmd)
        cmdParameterAdd("@orderDate1", DbType.DateTime, initStopTime, oDBCmd)
        ' The raw clause comes before the storeID and type marks, so it must hold no "?" marks for
        ' the same positional reason as in getListPO.
        If initSqlClause <> "" Then
            oSBSqlClause.Append(" " & initSqlClause)
        End If
        If initStoreID <> "" Then
            oSBSqlClause.Append(" and storeID = ? ")
            cmdParameterAdd("@storeID", DbType.String, initStoreID, oDBCmd)
        End If
        If initType <> -1 Then
            oSBSqlClause.Append(" and isnull(type,0) = ? ")
            cmdParameterAdd("@type", DbType.Int32, initType, oDBCmd)
        End If
        oSBSqlClause.Append(" order by vendorInvoiceNo ASC")
        oDBCmd.CommandText = oSBSqlClause.ToString
        Dim previousConnectionStateInSearchBarcode As ConnectionState = oDBConnect.State
        Try
            If oDBConnect.State = ConnectionState.Closed Then
                oDBConnect.Open()
            End If
            qualifyParameterDBCommand(oDBCmd)
            oDBReader = oDBCmd.ExecuteReader(CommandBehavior.Default)
            Do While oDBReader.Read
                ' ToString turns a NULL invoice number into an empty string. So a NULL group and a
                ' group stored as an empty string both appear as "", giving two identical entries.
                otmpListVendorInvoiceNo.Add(oDBReader("vendorInvoiceNo").ToString)
            Loop
            oDBReader.Close()

        Catch ex As Exception
            ' As in getListPO, an error replaces any collected numbers with an empty list, so
            ' callers see no partial result.
            otmpListVendorInvoiceNo = New List(Of String)
            displayError(ex, defineVariable.errorType.sql, True, "", True)
        Finally
            If previousConnectionStateInSearchBarcode = ConnectionState.Closed Then
                oDBConnect.Close()
            End If
        End Try
        getListVendorInvoiceNoGroupForPO = otmpListVendorInvoiceNo
    End Function
End Class

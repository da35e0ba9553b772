' Provides data access for purchase orders and their items, employee lists for reports, gift card
' ID changes, shift time records, customer birthdays and customer send records, each in a separate
' method that opens its own connection. Each method builds SQL text with positional ? markers,
' binds values through cmdParameterAdd in the same order as the markers, then calls
' qualifyParameterDBCommand before executing. The connection state is recorded before opening, and
' the Finally block closes the connection only when it started closed. Errors are passed to
' displayError and turned into an empty list, False, -1 or a default object rather than thrown.
' Methods that change two tables use one transaction and roll both changes back when the main row
' is not found.
Imports System.Data.Common
Imports System.Text
Imports System.Xml.Serialization
Imports System.Data
Imports velmeTia.posCommonApi
Imports velmeTia.defineVariable


Partial Public Class dbService

    ''' <summary>
    ''' Returns every POItem row whose POID matches, one new poItem per row, in the order the reader
    ''' yields them. On any error the partly filled list is dropped and an empty list is returned
    ''' after displayError, so callers see the same result for a failed query and for a purchase
    ''' order with no items.
    ''' </summary>
    Public Function getALLPOItemByPOID(ByVal initID As String) As List(Of poItem)
        Dim vConnection As DbConnection = DBfactory.CreateConnection
        vConnection.ConnectionString = invConString
        Dim vCommmand As DbCommand = vConnection.CreateCommand
        Dim vDDR As DbDataReader
        Dim vSQLStr As New StringBuilder
        Dim vTempItem As New poItem
        Dim vTemplist As New List(Of poItem)
        vCommmand.Connection = vConnection
        vCommmand.CommandType = CommandType.Text
        ' The single ? marker is bound by position to the @POID parameter added below.
        vSQLStr.Append("SELECT * FROM [inventoryPos].[dbo].[POItem] where [POID] = ?")

        vCommmand.CommandText = vSQLStr.ToString
        Call cmdParameterAdd("@POID", DbType.String, initID, vCommmand)
        ' Recorded before opening so the Finally block closes the connection only if it was closed
        ' when this method began.
        Dim vCurrentState As ConnectionState = vConnection.State
        Try
            If vConnection.State = ConnectionState.Closed Then
                vConnection.Open()
            End If
            Call qualifyParameterDBCommand(vCommmand)
            vDDR = vCommmand.ExecuteReader(CommandBehavior.Default)
            While vDDR.Read
                ' A fresh object per row is needed; reusing one instance would make every list
                ' entry point to the same item holding the last row's values.
                vTempItem = New poItem
                With vTempItem
                    .vID = vDDR.Item("ID").ToString
                    .vStatus = vDDR.Item("status").ToString
                    .vProductID = vDDR.Item("productID").ToString
                    .vDescription = vDDR.Item("description").ToString
                    ' Numeric columns are read through valDB with 0 as the second argument, so
                    ' they are not converted with a direct cast here.
                    .vQty = valDB(vDDR.Item("qty"), 0)
                    .vPoNum = valDB(vDDR.Item("poNum"), 0)
                    .vReceivedQty = valDB(vDDR.Item("receivedQty"), 0)
                    .vInvImportQt = valDB(vDDR.Item("invImportQt"), 0)
                    .vPOID = vDDR.Item("POID").ToString
                    .vNumOfCase = valDB(vDDR.Item("numOfCase"), 0)
                    .vQtyInCase = valDB(vDDR.Item("qtyInCase"), 0)
                    .vUnitCost = valDB(vDDR.Item("unitCost"), 0)
                    .vRebate = valDB(vDDR.Item("rebate"), 0)
                    .vUnitPrice = valDB(vDDR.Item("unitPrice"), 0)
                    .vOriginalUnitPrice = valDB(vDDR.Item("originalUnitPrice"), 0)
                    .vCreditBottle = valDB(vDDR.Item("creditBottle"), 0)
                    .vNumOfCase = valDB(vDDR.Item("numOfCase"), 0)

                    .vCaseCost = valDB(vDDR.Item("caseCost"), 0)

                    .vBarCode = vDDR.Item("barCode").ToString
                    .vTotalCaseCost = valDB(vDDR.Item("totalCaseCost"), 0)
                    .vTotalPrice = valDB(vDDR.Item("totalPrice"), 0)
                    ' CInt rounds the value valDB returns; a stored type of 2 gives vType = 2.
                    .vType = CInt(valDB(vDDR.Item("type"), 0))
                    .vCountQty = valDB(vDDR.Item("count"), 0)
                    .vDifferentQty = valDB(vDDR.Item("differentQt"), 0)
                    .vVendorID = vDDR.Item("vendorID").ToString
                    .vVendorItemID = vDDR.Item("vendorItemID").ToString
                    .vVendorInvoiceNo = vDDR.Item("vendorInvoiceNo").ToString
                    .vPurchaseDate = vDDR.Item("purchaseDate").ToString
                    ' The column is turned into text and then parsed with CDate; if it is empty or
                    ' not a date, the exception is swallowed and vExpireDate keeps the value a new
                    ' poItem starts with.
                    Try
                        .vExpireDate = CDate(vDDR.Item("expireDate").ToString)
                    Catch ex As Exception

                    End Try

                    ' Any nonzero stored flag gives True; 0, or whatever valDB falls back to,
                    ' gives False.
                    .vNoExpireDate = Not (valDB(vDDR.Item("noExpireDate"), 0) = 0)
                    .vLastOnHandQty = valDB(vDDR.Item("lastOnHandQty"), 0)
                    ' Unlike expireDate, the raw column value goes straight to CDate; a failed
                    ' conversion leaves vOrderDate unchanged without reporting an error.
                    Try
                        .vOrderDate = CDate(vDDR.Item("orderDate"))
                    Catch ex As Exception

                    End Try
                End With
                vTemplist.Add(vTempItem)
            End While

            vDDR.Close()
        Catch ex As Exception
            vTemplist = New List(Of poItem)
            Call displayError(ex, defineVariable.errorType.sql, True)
        Finally
            If vCurrentState = ConnectionState.Closed Then
                vConnection.Close()
            End If
        End Try
        Return vTemplist
    End Function
    ''' <summary>
    ''' Returns the next purchase order number, one above the highest poNum in the PO table, or -1
    ''' if the query fails. For example, a highest poNum of 41 gives 42. The number is only read
    ''' here and nothing reserves it, so two callers that run this before either saves a PO can get
    ''' the same value.
    ''' </summary>
    Public Function getMaxPONum() As Double
        Dim vConnection As DbConnection = DBfactory.CreateConnection
        vConnection.ConnectionString = invConString
        Dim vCommmand As DbCommand = vConnection.CreateCommand
        Dim vDDR As DbDataReader
        Dim vSQLStr As New StringBuilder
        Dim vTempItem As New PO
        Dim vTempNum As Double = 0
        vCommmand.Connection = vConnection
        vCommmand.CommandType = CommandType.Text
        vSQLStr.Append("SELECT max(poNum) as maxPoNum FROM [inventoryPos].[dbo].[PO]")

        vCommmand.CommandText = vSQLStr.ToString

        Dim vCurrentState As ConnectionState = vConnection.State
        Try
            If vConnection.State = ConnectionState.Closed Then
                vConnection.Open()
            End If
            Call qualifyParameterDBCommand(vCommmand)
            vDDR = vCommmand.ExecuteReader(CommandBehavior.Default)
            ' An aggregate query yields a single row, so this loop runs once; if valDB returns 0
            ' for an empty table, the result after the increment is 1.
            While vDDR.Read
                vTempNum = valDB(vDDR.Item("maxPoNum"), 0)
            End While

            vDDR.Close()
            ' Only reached when the query succeeded, so the -1 error value set below is never
            ' incremented.
            vTempNum += 1
        Catch ex As Exception
            ' Callers must check for -1 before using the result as a PO number.
            vTempNum = -1
            Call displayError(ex, defineVariable.errorType.sql, True)
        Finally
            If vCurrentState = ConnectionState.Closed Then
                vConnection.Close()
            End If
        End Try
        Return vTempNum
    End Function
    ''' <summary>
    ''' Deletes one purchase order and all of its POItem rows in a single transaction and returns
    ''' True only when the PO row itself was found and deleted. If the connection cannot be opened,
    ''' it returns False at once without calling displayError.
    ''' </summary>
    Public Function deletePOandPOItem(ByVal initPOID As String) As Boolean
        Dim vSQLstr As New StringBuilder
        Dim vDbConnection As DbConnection = DBfactory.CreateConnection
        vDbConnection.ConnectionString = invConString
        Dim vDbCommand As DbCommand = vDbConnection.CreateCommand
        vDbCommand.CommandType = CommandType.Text
        vDbCommand.Connection = vDbConnection
        Dim vCurrentState As ConnectionState = vDbConnection.State
        Dim vtmpBoolean As Boolean
        Try
            If vDbConnection.State = ConnectionState.Closed Then
                vDbConnection.Open()
            End If
        Catch ex As Exception
            deletePOandPOItem = False
            Exit Function
        End Try

        Dim vDbTransaction As DbTransaction = vDbConnection.BeginTransaction
        Try
            vDbCommand.Transaction = vDbTransaction
            ' Item rows are deleted before the PO header row, inside the same transaction, so a
            ' later rollback also restores the items.
            vSQLstr.Append("DELETE FROM [inventoryPos].[dbo].[POItem] where POID = ?")

            Call cmdParameterAdd("@POID", DbType.String, initPOID, vDbCommand)
            vDbCommand.CommandText = vSQLstr.ToString
            Call qualifyParameterDBCommand(vDbCommand)
            vDbCommand.ExecuteNonQuery()

            vSQLstr = New StringBuilder
            ' The earlier @POID parameter is cleared so that the single ? in the second statement
            ' binds only to @POID1.
            vDbCommand.Parameters.Clear()
            vSQLstr.Append("DELETE FROM [inventoryPos].[dbo].[PO] where ID = ?")
            Call cmdParameterAdd("@POID1", DbType.String, initPOID, vDbCommand)
            vDbCommand.CommandText = vSQLstr.ToString
            Call qualifyParameterDBCommand(vDbCommand)
            ' Zero rows means no PO had this ID; the flag then rolls back the item deletes too,
            ' and the method returns False.
            If vDbCommand.ExecuteNonQuery = 0 Then
                vtmpBoolean = True
            End If
            If vtmpBoolean = True Then
                vDbTransaction.Rollback()
            Else
                vDbTransaction.Commit()
            End If

        Catch ex As Exception
            vtmpBoolean = True
            vDbTransaction.Rollback()
            Call displayError(ex, defineVariable.errorType.sql, True)
        Finally
            If vCurrentState = ConnectionState.Closed Then
                vDbConnection.Close()
            End If
        End Try
        If vtmpBoolean = True Then
            deletePOandPOItem = False
        Else
            deletePOandPOItem = True
        End If
    End Function

    ''' <summary>
    ''' Returns the distinct initialOrderBy values of orders with status Paid whose checkInTime
    ''' falls between the two times, inclusive at both ends because of BETWEEN. The optional filters
    ''' use -1 and an empty string to mean no filter. Each filter that is set adds both a SQL
    ''' condition and a parameter, and the two If chains must stay in the same order because the ?
    ''' markers are positional. For example, terminal 3 with store S1 and no employee gives five
    ''' markers bound to start, stop, Paid, 3 and S1.
    ''' </summary>
    Public Function getAllEmployeeListForReport(ByVal initStartTime As Date, ByVal initStopTime As Date, Optional initTerminalNo As Integer = -1, Optional initEmployeeID As String = "", Optional initStoreID As String = "") As List(Of String)
        Dim vConnection As DbConnection = DBfactory.CreateConnection
        ' Orders live in the transaction database, so this method uses trnConString rather than
        ' the inventory connection string.
        vConnection.ConnectionString = trnConString
        Dim vCommmand As DbCommand = vConnection.CreateCommand
        Dim vDDR As DbDataReader
        Dim vSQLStr As New StringBuilder
        Dim vTempItem As String
        Dim vTemplist As New List(Of String)
        vCommmand.Connection = vConnection
        vCommmand.CommandType = CommandType.Text
        vSQLStr.Append("SELECT distinct initialOrderBy")
        vSQLStr.Append(" FROM [transactionPos].[dbo].[order] ")
        vSQLStr.Append(" where [checkInTime] BETWEEN ? AND ?")
        vSQLStr.Append(" and [orderStatus] = ? ")
        If initTerminalNo <> -1 Then
            vSQLStr.Append(" and [terminalNo] = ?")
        End If
        If initEmployeeID <> "" Then
            vSQLStr.Append(" and [initialOrderBy] = ?")
        End If
        If initStoreID <> "" Then
            vSQLStr.Append(" and [storeID] = ?")
        End If
        vCommmand.CommandText = vSQLStr.ToString
        Call cmdParameterAdd("@checkInTime", DbType.DateTime, initStartTime, vCommmand)
        Call cmdParameterAdd("@checkInTime1", DbType.DateTime, initStopTime, vCommmand)
        ' The status is fixed here, so unpaid or other statuses never appear in the report list.
        Call cmdParameterAdd("@orderStatus", DbType.String, "Paid", vCommmand)
        If initTerminalNo <> -1 Then
            Call cmdParameterAdd("@terminalNo", DbType.Int32, initTerminalNo, vCommmand)
        End If
        If initEmployeeID <> "" Then
            Call cmdParameterAdd("@initialOrderBy", DbType.String, initEmployeeID, vCommmand)
        End If
        If initStoreID <> "" Then
            Call cmdParameterAdd("@storeID", DbType.String, initStoreID, vCommmand)
        End If
        Dim vCurrentState As ConnectionState = vConnection.State
        Try
            If vConnection.State = ConnectionState.Closed Then
                vConnection.Open()
            End If
            Call qualifyParameterDBCommand(vCommmand)
            vDDR = vCommmand.ExecuteReader(CommandBehavior.Default)
            While vDDR.Read
                vTempItem = vDDR.Item("initialOrderBy").ToString
                vTemplist.Add(vTempItem)
            End While
            vDDR.Close()
        Catch ex As Exception
            ' An error discards any names read so far, so the caller gets either the full list or
            ' an empty one.
            vTemplist = New List(Of String)
            Call displayError(ex, defineVariable.errorType.sql, True)
        Finally
            If vCurrentState = ConnectionState.Closed Then
                vConnection.Close()
            End If
        End Try
        Return vTemplist
    End Function

    ''' <summary>
    ''' Renames a gift card by updating its ID in giftCard and every matching giftCardID in
    ''' giftCardTranPos within one transaction. The method returns True only when the transaction
    ''' committed.
    ''' </summary>
    Public Function changeGiftCardID(ByVal initOriginalGiftCardID As String, ByVal initNewGiftCardID As String) As Boolean
        Dim vConnection As DbConnection = DBfactory.CreateConnection
        vConnection.ConnectionString = gftConString
        Dim vCommand As DbCommand = vConnection.CreateCommand
        Dim vCurrentState As ConnectionState
        Dim vtransaction As DbTransaction
        Dim vTempBoolean As Boolean
        Dim vsqlStr As New StringBuilder
        vCommand.Connection = vConnection
        vCommand.CommandType = CommandType.Text
        vCurrentState = vConnection.State
        Try
            If vConnection.State = ConnectionState.Closed Then
                vConnection.Open()
            End If
            ' Both updates share this transaction so the card row and its transaction rows never
            ' end up with different IDs.
            vtransaction = vConnection.BeginTransaction
            vCommand.Transaction = vtransaction
            vsqlStr.Append("UPDATE [giftCardPos].[dbo].[giftCard] SET [ID] = ? WHERE ID = ?")
            vCommand.CommandText = vsqlStr.ToString
            ' The parameter order, new ID then original ID, follows the SET ? then WHERE ? marker
            ' order.
            Call cmdParameterAdd("@ID", DbType.String, initNewGiftCardID, vCommand)
            Call cmdParameterAdd("@ID1", DbType.String, initOriginalGiftCardID, vCommand)
            qualifyParameterDBCommand(vCommand)
            ' Zero rows means no card had the original ID; the flag makes the method roll back and
            ' return False even though no exception occurred.
            If vCommand.ExecuteNonQuery = 0 Then
                vTempBoolean = True
            End If
            vsqlStr = New StringBuilder
            vCommand.Parameters.Clear()
            vsqlStr.Append("UPDATE [giftCardPos].[dbo].[giftCardTranPos] SET [giftCardID] = ? WHERE giftCardID = ?")
            vCommand.CommandText = vsqlStr.ToString
            Call cmdParameterAdd("@ID2", DbType.String, initNewGiftCardID, vCommand)
            Call cmdParameterAdd("@ID3", DbType.String, initOriginalGiftCardID, vCommand)
            qualifyParameterDBCommand(vCommand)
            ' The row count is not checked here, so a card with no transaction rows still commits.
            vCommand.ExecuteNonQuery()

            If vTempBoolean Then
                vtransaction.Rollback()
            Else
                vtransaction.Commit()
            End If
        Catch ex As Exception
            vTempBoolean = True
            If vtransaction IsNot Nothing Then vtransaction.Rollback()
            Call displayError(ex, defineVariable.errorType.sql, True)
        Finally
            If vCurrentState = ConnectionState.Closed Then
                vConnection.Close()
            End If
        End Try
        If vTempBoolean Then
            changeGiftCardID = False
        Else
            changeGiftCardID = True
        End If
    End Function

    ''' <summary>
    ''' Inserts one shiftTime row with its ID and xmlSetting text and returns True when the insert
    ''' reports at least one affected row. Any exception, for example one raised by the database for
    ''' an ID that is already stored, gives False after displayError.
    ''' </summary>
    Public Function addNewShiftTime(ByVal initShiftTime As shiftTime) As Boolean
        Dim vSQLStr As New StringBuilder
        Dim vResult As Boolean = False
        Dim vConnection As DbConnection = DBfactory.CreateConnection()
        vConnection.ConnectionString = empConString
        Dim vDBCommand As DbCommand = vConnection.CreateCommand
        vDBCommand.CommandType = CommandType.Text
        vDBCommand.Connection = vConnection
        vSQLStr.AppendLine(" INSERT INTO [employeePos].[dbo].[shiftTime]")
        vSQLStr.AppendLine(" ([ID]")
        vSQLStr.AppendLine(" ,[xmlSetting])")
        vSQLStr.AppendLine(" VALUES (?,?)")
        With initShiftTime
            Call cmdParameterAdd("@ID", DbType.String, .vID, vDBCommand)
            Call cmdParameterAdd("@xmlSetting", DbType.String, .vXmlSetting, vDBCommand)
        End With
        vDBCommand.CommandText = vSQLStr.ToString
        Dim vCurrentState As ConnectionState = vConnection.State
        Try
            If vConnection.State = ConnectionState.Closed Then
                vConnection.Open()
            End If
            Call qualifyParameterDBCommand(vDBCommand)
            If vDBCommand.ExecuteNonQuery = 0 Then
                vResult = False
            Else
                vResult = True
            End If
        Catch ex As Exception
            vResult = False
            Call displayError(ex, defineVariable.errorType.sql, True)
        Finally
            If vCurrentState = ConnectionState.Closed Then
                vConnection.Close()
            End If
        End Try
        Return vResult
    End Function

    ''' <summary>
    ''' Replaces the xmlSetting of the shiftTime row with the given ID and returns True only when a
    ''' row was updated. An ID that matches no row gives False without calling displayError, so
    ''' callers cannot tell it apart from a failure except by the error display.
    ''' </summary>
    Public Function updateShiftTime(ByVal initShiftTime As shiftTime) As Boolean
        Dim vSQLStr As New StringBuilder
        Dim vResult As Boolean = False
        Dim vConnection As DbConnection = DBfactory.CreateConnection()
        vConnection.ConnectionString = empConString
        Dim vDBCommand As DbCommand = vConnection.CreateCommand
        vDBCommand.CommandType = CommandType.Text
        vDBCommand.Connection = vConnection

        vSQLStr.AppendLine(" UPDATE [employeePos].[dbo].[shiftTime]")
        vSQLStr.AppendLine(" Set [xmlSetting] = ?")
        vSQLStr.AppendLine(" WHERE ID = ?")
        With initShiftTime
            ' xmlSetting is added before ID because SET comes before WHERE in the text and the
            ' markers bind by position.
            Call cmdParameterAdd("@xmlSetting", DbType.String, .vXmlSetting, vDBCommand)
            Call cmdParameterAdd("@ID", DbType.String, .vID, vDBCommand)
        End With
        vDBCommand.CommandText = vSQLStr.ToString
        Dim vCurrentState As ConnectionState = vConnection.State
        Try
            If vConnection.State = ConnectionState.Closed Then
                vConnection.Open()
            End If
            Call qualifyParameterDBCommand(vDBCommand)
            If vDBCommand.ExecuteNonQuery = 0 Then
                vResult = False
            Else
                vResult = True
            End If
        Catch ex As Exception
            vResult = False
            Call displayError(ex, defineVariable.errorType.sql, True)
        Finally
            If vCurrentState = ConnectionState.Closed Then
                vConnection.Close()
            End If
        End Try
        Return vResult
    End Function

    ''' <summary>
    ''' Deletes the shiftTime row with the given ID; False means either that no row matched or that
    ''' an error was reported through displayError.
    ''' </summary>
    Public Function deleteShiftTime(ByVal initShiftID As String) As Boolean
        Dim vSQLStr As New StringBuilder
        Dim vResult As Boolean = False
        Dim vConnection As DbConnection = DBfactory.CreateConnection()
        vConnection.ConnectionString = empConString
        Dim vDBCommand As DbCommand = vConnection.CreateCommand
        vDBCommand.CommandType = CommandType.Text
        vDBCommand.Connection = vConnection

        vSQLStr.AppendLine("DELETE FROM [employeePos].[dbo].[shiftTime] where ID =?")

        Call cmdParameterAdd("@ID", DbType.String, initShiftID, vDBCommand)

        vDBCommand.CommandText = vSQLStr.ToString
        Dim vCurrentState As ConnectionState = vConnection.State
        Try
            If vConnection.State = ConnectionState.Closed Then
                vConnection.Open()
            End If
            Call qualifyParameterDBCommand(vDBCommand)
            If vDBCommand.ExecuteNonQuery = 0 Then
                vResult = False
            Else
                vResult = True
            End If
        Catch ex As Exception
            vResult = False
            Call displayError(ex, defineVariable.errorType.sql, True)
        Finally
            If vCurrentState = ConnectionState.Closed Then
                vConnection.Close()
            End If
        End Try
        Return vResult
    End Function

    ''' <summary>
    ''' Returns the shiftTime row with the given ID as a shiftTime object. If no row matches or the
    ''' query fails, the returned object is a new shiftTime whose fields were never set, so callers
    ''' need to check vID rather than test for Nothing.
    ''' </summary>
    Public Function getSingleShiftTime(ByVal initShiftID As String) As shiftTime
        Dim vConnection As DbConnection = DBfactory.CreateConnection
        vConnection.ConnectionString = empConString
        Dim vCommmand As DbCommand = vConnection.CreateCommand
        Dim vDDR As DbDataReader
        Dim vSQLStr As New StringBuilder
        Dim vTemplist As New shiftTime
        vCommmand.Connection = vConnection
        vCommmand.CommandType = CommandType.Text
        vSQLStr.Append("SELECT  * FROM [employeePos].[dbo].[shiftTime] where ID = ?")
        Call cmdParameterAdd("@ID", DbType.String, initShiftID, vCommmand)
        vCommmand.CommandText = vSQLStr.ToString
        Dim vCurrentState As ConnectionState = vConnection.State

        Try
            If vConnection.State = ConnectionState.Closed Then
                vConnection.Open()
            End If
            Call qualifyParameterDBCommand(vCommmand)
            vDDR = vCommmand.ExecuteReader(CommandBehavior.Default)
            ' The same object is filled for every row, so if more than one row shared the ID, the
            ' last row read would win.
            While vDDR.Read
                With vTemplist
                    .vID = vDDR.Item("ID").ToString
                    .vXmlSetting = vDDR.Item("xmlSetting").ToString
                End With
            End While
            vDDR.Close()
        Catch ex As Exception
            Call displayError(ex, defineVariable.errorType.sql, True)
        Finally
            If vCurrentState = ConnectionState.Closed Then
                vConnection.Close()
            End If
        End Try
        Return vTemplist
    End Function

    ''' <summary>
    ''' Returns True when at least one shiftTime row has the given ID. Query errors are shown
    ''' through displayError and then give False, which is the same as the result for a missing ID.
    ''' </summary>
    Public Function isShiftTimeExist(ByVal initShiftID As String) As Boolean
        Dim vConnection As DbConnection = DBfactory.CreateConnection
        vConnection.ConnectionString = empConString
        Dim vCommmand As DbCommand = vConnection.CreateCommand
        Dim vDDR As DbDataReader
        Dim vSQLStr As New StringBuilder
        Dim vTempItem As New shiftTime
        Dim vBoolean As Boolean
        vCommmand.Connection = vConnection
        vCommmand.CommandType = CommandType.Text
        vSQLStr.Append("SELECT  * FROM [employeePos].[dbo].[shiftTime] where ID = ?")
        Call cmdParameterAdd("@ID", DbType.String, initShiftID, vCommmand)
        vCommmand.CommandText = vSQLStr.ToString

        Dim vCurrentState As ConnectionState = vConnection.State
        Try
            If vConnection.State = ConnectionState.Closed Then
                vConnection.Open()
            End If
            Call qualifyParameterDBCommand(vCommmand)
            vDDR = vCommmand.ExecuteReader(CommandBehavior.Default)
            While vDDR.Read
                vBoolean = True
            End While
            vDDR.Close()
        Catch ex As Exception
            Call displayError(ex, defineVariable.errorType.sql, True)
        Finally
            If vCurrentState = ConnectionState.Closed Then
                vConnection.Close()
            End If
        End Try
        Return vBoolean
    End Function

    ''' <summary>
    ''' Returns every shiftTime row sorted by ID in ascending order, or an empty list if the query
    ''' fails.
    ''' </summary>
    Public Function getAllShiftTime() As List(Of shiftTime)
        Dim vConnection As DbConnection = DBfactory.CreateConnection
        vConnection.ConnectionString = empConString
        Dim vCommmand As DbCommand = vConnection.CreateCommand
        Dim vDDR As DbDataReader
        Dim vSQLStr As New StringBuilder
        Dim vTempItem As New shiftTime
        Dim vTemplist As New List(Of shiftTime)
        vCommmand.Connection = vConnection
        vCommmand.CommandType = CommandType.Text
        vSQLStr.Append("SELECT  * FROM [employeePos].[dbo].[shiftTime] order by ID ASC")

        vCommmand.CommandText = vSQLStr.ToString
        Dim vCurrentState As ConnectionState = vConnection.State

        Try
            If vConnection.State = ConnectionState.Closed Then
                vConnection.Open()
            End If
            Call qualifyParameterDBCommand(vCommmand)
            vDDR = vCommmand.ExecuteReader(CommandBehavior.Default)
            While vDDR.Read
                vTempItem = New shiftTime
                With vTempItem
                    .vID = vDDR.Item("ID").ToString
                    .vXmlSetting = vDDR.Item("xmlSetting").ToString
                End With
                vTemplist.Add(vTempItem)
            End While
            vDDR.Close()
        Catch ex As Exception
            vTemplist = New List(Of shiftTime)
            Call displayError(ex, defineVariable.errorType.sql, True)
        Finally
            If vCurrentState = ConnectionState.Closed Then
                vConnection.Close()
            End If
        End Try
        Return vTemplist
    End Function
    ''' <summary>
    ''' Returns customers whose birthday, moved into the current year, falls between the two
    ''' parameters, inclusive at both ends. The SQL expression first drops the time of day with
    ''' DATEDIFF from day 0 and DATEADD back, then adds the difference between the current year and
    ''' the birth year. For example, a birthday of 15 March at 10:30 becomes 15 March of the current
    ''' year at midnight. Because every birthday is moved into the year of getdate(), only the part
    ''' of the range inside the current year can match.
    ''' </summary>
    Public Function getCustomerBirthday(ByVal initStartTime As Date, ByVal initStopTime As Date) As List(Of customerInfo)
        Dim vConnection As DbConnection = DBfactory.CreateConnection()
        vConnection.ConnectionString = cusConString
        Dim vCommmand As DbCommand = vConnection.CreateCommand
        Dim vDDR As DbDataReader
        Dim vSQLStr As New StringBuilder
        Dim vTempItem As New customerInfo
        Dim vTemplist As New List(Of customerInfo)
        vCommmand.CommandType = CommandType.Text
        vCommmand.Connection = vConnection
        vSQLStr.Append("SELECT [customerID],[firstName],[lastName],[birthday],[email],[PhoneNo],[phoneNoExtension] FROM [customerPos].[dbo].[customerInfo]")
        vSQLStr.Append(" where ")
        ' On SQL Server, a 29 February birthday moved into a non-leap year becomes 28 February
        ' through DATEADD.
        vSQLStr.Append(" DATEADD(year, year(getdate()) - year(birthday), DATEADD(day, DATEDIFF(day, 0, birthday), 0)) ")
        vSQLStr.Append(" between  ? and ? ")
        ' Sorting uses the stored birthday including its year, so results come out oldest birth
        ' date first, not in order of the coming birthday.
        vSQLStr.Append(" order by birthday ASC")
        vCommmand.CommandText = vSQLStr.ToString
        Call cmdParameterAdd("@birthday", DbType.DateTime, initStartTime, vCommmand)
        Call cmdParameterAdd("@birthday1", DbType.DateTime, initStopTime, vCommmand)

        Dim vCurrentState As ConnectionState = vConnection.State
        Try
            If vConnection.State = ConnectionState.Closed Then
                vConnection.Open()
            End If
            Call qualifyParameterDBCommand(vCommmand)
            vDDR = vCommmand.ExecuteReader(CommandBehavior.Default)
            While vDDR.Read
                vTempItem = New customerInfo
                With vTempItem
                    .vCustomerID = vDDR.Item("customerID").ToString
                    .vFirstName = vDDR.Item("firstName").ToString
                    .vLastName = vDDR.Item("lastName").ToString
                    .vEmail = vDDR.Item("email").ToString
                    ' A null or invalid birthday leaves vBirthday at the default of a new
                    ' customerInfo instead of dropping the customer.
                    Try
                        .vBirthday = CDate(vDDR.Item("birthday"))
                    Catch ex As Exception

                    End Try

                    .vPhoneNo = vDDR.Item("PhoneNo").ToString
                    .vPhoneNoExtension = vDDR.Item("phoneNoExtension").ToString

                End With
                vTemplist.Add(vTempItem)
            End While

            vDDR.Close()
        Catch ex As Exception
            vTemplist = New List(Of customerInfo)
            ' This method passes False as displayError's third argument, where the other methods
            ' in this class pass True.
            Call displayError(ex, defineVariable.errorType.sql, False)
        Finally
            If vCurrentState = ConnectionState.Closed Then
                vConnection.Close()
            End If
        End Try
        Return vTemplist
    End Function

    ''' <summary>
    ''' Inserts one customer send record, with recipient, subject, body, remark, timestamps, status,
    ''' type and sender ID, and returns True when a row was inserted. The connection uses
    ''' cusConString, while the table is named with the three-part cusWarePos database name, so that
    ''' database is reached through the customer connection.
    ''' </summary>
    Public Function addNewCusSendInfo(ByVal initCustSendInfo As cusSendInfo) As Boolean
        Dim vSQLStr As New StringBuilder
        Dim vResult As Boolean = False
        Dim vConnection As DbConnection = DBfactory.CreateConnection()
        vConnection.ConnectionString = cusConString
        Dim vDBCommand As DbCommand = vConnection.CreateCommand
        vDBCommand.CommandType = CommandType.Text
        vDBCommand.Connection = vConnection
        vSQLStr.AppendLine(" INSERT INTO [cusWarePos].[dbo].[custSendInfo]")
        vSQLStr.AppendLine(" ([ID]")
        vSQLStr.AppendLine(" ,[CustomerID]")
        vSQLStr.AppendLine(" ,[toWho]")
        vSQLStr.AppendLine(" ,[subject]")
        vSQLStr.AppendLine(" ,[Body]")
        vSQLStr.AppendLine(" ,[remark]")
        vSQLStr.AppendLine(" ,[createdDate]")
        vSQLStr.AppendLine(" ,[lastUpdateTime]")
        vSQLStr.AppendLine(" ,[status]")
        vSQLStr.AppendLine(" ,[type],[sendByID])")
        ' Eleven markers match the eleven columns listed above and the eleven parameters added
        ' below, all in the same order.
        vSQLStr.AppendLine(" VALUES (?,?,?,?,?,?,?,?,?,?,?)")

        With initCustSendInfo
            Call cmdParameterAdd("@ID", DbType.String, .vID, vDBCommand)
            Call cmdParameterAdd("@CustomerID", DbType.String, .vCustomerID, vDBCommand)
            Call cmdParameterAdd("@toWho", DbType.String, .vToWho, vDBCommand)
            Call cmdParameterAdd("@subject", DbType.String, .vSubject, vDBCommand)
            Call cmdParameterAdd("@Body", DbType.String, .vBody, vDBCommand)
            Call cmdParameterAdd("@remark", DbType.String, .vRemark, vDBCommand)
            Call cmdParameterAdd("@createdDate", DbType.DateTime, .vCreatedDate, vDBCommand)
            Call cmdParameterAdd("@lastUpdateTime", DbType.DateTime, .vLastUpdateTime, vDBCommand)
            Call cmdParameterAdd("@status", DbType.Int32, .vStatus, vDBCommand)
            Call cmdParameterAdd("@type", DbType.Int32, .vType, vDBCommand)
            ' The vSendIDBy field supplies the sendByID column, the last marker in the VALUES
            ' list.
            Call cmdParameterAdd("@sendByID", DbType.String, .vSendIDBy, vDBCommand)

        End With
        vDBCommand.CommandText = vSQLStr.ToString
        Dim vCurrentState As ConnectionState = vConnection.State
        Try
            If vConnection.State = ConnectionState.Closed Then
                vConnection.Open()
            End If
            Call qualifyParameterDBCommand(vDBCommand)
            If vDBCommand.ExecuteNonQuery = 0 Then
                vResult = False
            Else
                vResult = True
            End If
        Catch ex As Exception
            vResult = False
            Call displayError(ex, defineVariable.errorType.sql, True)
        Finally
            If vCurrentState = ConnectionState.Closed Then
                vConnection.Close()
            End If
        End Try
        Return vResult
    End Function

End Class

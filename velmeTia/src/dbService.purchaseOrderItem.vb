' Reads and writes purchase-order data in the inventoryPos database: one method loads a PO header
' row, and the others add, update, load, test for and delete single POItem rows by ID. Each method
' runs the same sequence. It creates its own connection from DBfactory with invConString, builds
' text SQL with ? markers and binds values through cmdParameterAdd. It then opens the connection
' if it is closed, passes the command to qualifyParameterDBCommand, executes it, and closes the
' connection in Finally only if it was closed beforehand. Errors are not thrown to the caller;
' they go to displayError, and the method returns False or a default object. addNewPOItem and
' updatePOItem bind the same poItem fields that getPOItem fills, so a loaded item can be edited
' and written back.
Imports System.Data.Common
Imports System.Text

Partial Public Class dbService


  ''' <summary>
  ''' Loads the PO header whose ID matches initID by copying columns into a fresh PO for each row
  ''' read. If several rows match, the last one read wins. If none match, the caller gets a PO
  ''' holding only default values, which looks the same as the result after a failure.
  ''' </summary>
  Public Function getPO(ByVal initID As String) As PO
    Dim conn As DbConnection = DBfactory.CreateConnection()
    conn.ConnectionString = invConString
    Dim cmd As DbCommand = conn.CreateCommand()
    Dim reader As DbDataReader
    Dim sqlStr As New StringBuilder
    Dim result As New PO
    cmd.Connection = conn
    cmd.CommandType = CommandType.Text
    sqlStr.Append("SELECT * FROM [inventoryPos].[dbo].[PO] where ID =?")
    cmd.CommandText = sqlStr.ToString
    ' The single ? marker in the query is filled by this one parameter.
    cmdParameterAdd("@ID", DbType.String, initID, cmd)
    ' Recorded before opening so that Finally closes only a connection this method opened. A newly
    ' created connection starts Closed, so in practice Finally closes it here.
    Dim prevConnState As ConnectionState = conn.State
    Try
      If conn.State = ConnectionState.Closed Then
        conn.Open()
      End If
      ' Called after the connection is open and just before execution, the same place it holds in
      ' every method here.
      qualifyParameterDBCommand(cmd)
      reader = cmd.ExecuteReader(CommandBehavior.Default)
      While reader.Read
        result.vID = reader("ID").ToString
        result.vCustomerID = reader("customerID").ToString
        result.vShipTerm = reader("shipTerm").ToString
        result.vShipMethod = reader("shipMethod").ToString
        result.vJob = reader("job").ToString
        result.vPaymentTerm = reader("paymentTerm").ToString
        result.vSalePerson = reader("salePerson").ToString
        result.vDescription = reader("description").ToString
        result.vOrderBy = reader("orderBy").ToString
        result.vPaymentID = reader("paymentID").ToString
        ' Numeric columns go through valDB with 0 as the second argument instead of a direct cast.
        ' Text columns use ToString, which turns a null column into an empty string instead of
        ' throwing.
        result.vPoNum = valDB(reader("poNum"), 0)
        ' These dates have no inner Try, unlike in getPOItem. A null date is skipped and the
        ' field keeps its default value.
        If Not IsDBNull(reader("deliveryDate")) Then result.vDeliveryDate = CDate(reader("deliveryDate"))
        If Not IsDBNull(reader("orderDate")) Then result.vOrderDate = CDate(reader("orderDate"))
        If Not IsDBNull(reader("expectDate")) Then result.vExpectDate = CDate(reader("expectDate"))
        result.vStatus = reader("status").ToString
        result.vTotalCost = valDB(reader("totalCost"), 0)
        result.vCreditBottle = valDB(reader("creditBottle"), 0)
        result.vTotal = valDB(reader("total"), 0)
        result.vTotalRebate = valDB(reader("totalRebate"), 0)
        result.vBalance = valDB(reader("balance"), 0)
        result.vCreditAmount = valDB(reader("creditAmount"), 0)
        result.vSubtotal = valDB(reader("subtotal"), 0)
        result.vInvoiceDeposit = valDB(reader("invoiceDeposit"), 0)
        result.vVendorAccountNo = reader("vendorAccountNo").ToString
        result.vVendorTel = reader("vendorTel").ToString
        result.vVendorInvoiceNo = reader("vendorInvoiceNo").ToString
        result.vTotalQty = valDB(reader("totalQty"), 0)
        result.vTotalCase = valDB(reader("totalCase"), 0)
        result.vDiscount = valDB(reader("discount"), 0)
        result.vStrDiscount = reader("strDiscount").ToString
        result.vVendorID = reader("vendorID").ToString
        result.vVendorCompanyName = reader("vendorCompanyName").ToString
        result.vStoreID = reader("storeID").ToString
        ' CInt rounds a fractional value to the nearest integer, with ties going to even: 2.5
        ' becomes 2 and 3.5 becomes 4.
        result.vTypePO = CInt(valDB(reader("type"), 0))
      End While
      reader.Close()
    Catch ex As Exception
      ' A failure on any column, such as a cast error, discards the fields already copied, so no
      ' half-filled PO is returned.
      result = New PO
      displayError(ex, errorType.sql, True, "", True)
    Finally
      If prevConnState = ConnectionState.Closed Then
        conn.Close()
      End If
    End Try
    Return result
  End Function

  ''' <summary>
  ''' Inserts one POItem row from initPOItem and returns True when the database reports at least one
  ''' row affected. The ID comes from the item as given; nothing here creates or checks it, so a
  ''' caller can use isPOItemExist before inserting.
  ''' </summary>
  Public Function addNewPOItem(ByVal initPOItem As poItem) As Boolean
    Dim sqlStr As New StringBuilder
    Dim result As Boolean = False
    Dim conn As DbConnection = DBfactory.CreateConnection()
    conn.ConnectionString = invConString
    Dim cmd As DbCommand = conn.CreateCommand()
    cmd.CommandType = CommandType.Text
    cmd.Connection = conn
    ' The column list holds 31 names and the VALUES clause holds 31 ? markers. Markers match
    ' parameters in the order those parameters are added below, so a new column needs a name, a
    ' marker and a cmdParameterAdd call at the same position.
    sqlStr.AppendLine(" INSERT INTO [inventoryPos].[dbo].[POItem]")
    sqlStr.AppendLine(" ([ID]")
    sqlStr.AppendLine(" ,[POID]")
    sqlStr.AppendLine(" ,[status]")
    sqlStr.AppendLine(" ,[productID]")
    sqlStr.AppendLine(" ,[description]")
    sqlStr.AppendLine(" ,[qty]")
    sqlStr.AppendLine(" ,[poNum]")
    sqlStr.AppendLine(" ,[receivedQty]")
    sqlStr.AppendLine(" ,[invImportQt]")
    sqlStr.AppendLine(" ,[numOfCase]")
    sqlStr.AppendLine(" ,[rebate]")
    sqlStr.AppendLine(" ,[unitPrice]")
    sqlStr.AppendLine(" ,[unitCost]")
    sqlStr.AppendLine(" ,[originalUnitPrice]")
    sqlStr.AppendLine(" ,[creditBottle]")
    sqlStr.AppendLine(" ,[qtyInCase]")
    sqlStr.AppendLine(" ,[caseCost]")
    sqlStr.AppendLine(" ,[barCode]")
    sqlStr.AppendLine(" ,[totalCaseCost]")
    sqlStr.AppendLine(" ,[totalPrice]")
    sqlStr.AppendLine(" ,[type]")
    sqlStr.AppendLine(" ,[count]")
    sqlStr.AppendLine(" ,[differentQt]")
    sqlStr.AppendLine(" ,[vendorID]")
    sqlStr.AppendLine(" ,[vendorItemID]")
    sqlStr.AppendLine(" ,[vendorInvoiceNo]")
    sqlStr.AppendLine(" ,[purchaseDate]")
    sqlStr.AppendLine(" ,[expireDate]")
    sqlStr.AppendLine(" ,[noExpireDate]")
    sqlStr.AppendLine(" ,[lastOnHandQty]")
    sqlStr.AppendLine(" ,[orderDate])")
    sqlStr.AppendLine(" VALUES (?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,? ,?,?,?,?,?,?,?,?,?,?)")
    With initPOItem
      cmdParameterAdd("@ID", DbType.String, .vID, cmd)
      cmdParameterAdd("@POID", DbType.String, .vPOID, cmd)
      cmdParameterAdd("@status", DbType.String, .vStatus, cmd)
      cmdParameterAdd("@productID", DbType.String, .vProductID, cmd)
      cmdParameterAdd("@description", DbType.String, .vDescription, cmd)
      cmdParameterAdd("@qty", DbType.Double, .vQty, cmd)
      cmdParameterAdd("@poNum", DbType.Double, .vPoNum, cmd)
      cmdParameterAdd("@receivedQty", DbType.Double, .vReceivedQty, cmd)
      cmdParameterAdd("@invImportQt", DbType.Double, .vInvImportQt, cmd)
      cmdParameterAdd("@numOfCase", DbType.Double, .vNumOfCase, cmd)
      cmdParameterAdd("@rebate", DbType.Double, .vRebate, cmd)
      cmdParameterAdd("@unitPrice", DbType.Double, .vUnitPrice, cmd)
      cmdParameterAdd("@unitCost", DbType.Double, .vUnitCost, cmd)
      cmdParameterAdd("@originalUnitPrice", DbType.Double, .vOriginalUnitPrice, cmd)
      cmdParameterAdd("@creditBottle", DbType.Double, .vCreditBottle, cmd)
      cmdParameterAdd("@qtyInCase", DbType.Double, .vQtyInCase, cmd)
      cmdParameterAdd("@caseCost", DbType.Double, .vCaseCost, cmd)
      cmdParameterAdd("@barCode", DbType.String, .vBarCode, cmd)
      cmdParameterAdd("@totalCaseCost", DbType.Double, .vTotalCaseCost, cmd)
      cmdParameterAdd("@totalPrice", DbType.Double, .vTotalPrice, cmd)
      cmdParameterAdd("@type", DbType.Int32, .vType, cmd)
      ' The count column is fed from vCountQty and differentQt from vDifferentQty, the same
      ' pairing getPOItem uses when reading.
      cmdParameterAdd("@count", DbType.Double, .vCountQty, cmd)
      cmdParameterAdd("@differentQt", DbType.Double, .vDifferentQty, cmd)
      cmdParameterAdd("@vendorID", DbType.String, .vVendorID, cmd)
      cmdParameterAdd("@vendorItemID", DbType.String, .vVendorItemID, cmd)
      cmdParameterAdd("@vendorInvoiceNo", DbType.String, .vVendorInvoiceNo, cmd)
      ' purchaseDate is bound as a string, not a date, and getPOItem reads it back with ToString,
      ' so its format is whatever text the item holds.
      cmdParameterAdd("@purchaseDate", DbType.String, .vPurchaseDate, cmd)
      cmdParameterAdd("@expireDate", DbType.DateTime, .vExpireDate, cmd)
      ' noExpireDate is bound as a Boolean; getPOItem rebuilds the flag by comparing the stored
      ' value with zero.
      cmdParameterAdd("@noExpireDate", DbType.Boolean, .vNoExpireDate, cmd)
      cmdParameterAdd("@lastOnHandQty", DbType.Double, .vLastOnHandQty, cmd)
      cmdParameterAdd("@orderDate", DbType.DateTime, .vOrderDate, cmd)
    End With
    cmd.CommandText = sqlStr.ToString
    Dim prevConnState As ConnectionState = conn.State
    Try
      If conn.State = ConnectionState.Closed Then
        conn.Open()
      End If
      qualifyParameterDBCommand(cmd)
      ' ExecuteNonQuery returns the number of rows changed: 0 maps to False and any other count to
      ' True. A failing statement also returns False through the Catch, so the caller cannot tell
      ' the two cases apart from the result alone.
      Dim rowAffected As Integer = cmd.ExecuteNonQuery
      If rowAffected = 0 Then
        result = False
      Else
        result = True
      End If
    Catch ex As Exception
      result = False
      displayError(ex, errorType.sql, True, "", True)

    Finally
      If prevConnState = ConnectionState.Closed Then
        conn.Close()
      End If
    End Try
    Return result
  End Function

  ''' <summary>
  ''' Overwrites every column except ID in the POItem row whose ID matches initPOItem.vID. It
  ''' returns False when no row has that ID (0 rows affected) or when the statement fails.
  ''' </summary>
  Public Function updatePOItem(ByVal initPOItem As poItem) As Boolean
    Dim sqlStr As New StringBuilder
    Dim result As Boolean = False
    Dim conn As DbConnection = DBfactory.CreateConnection()
    conn.ConnectionString = invConString
    Dim cmd As DbCommand = conn.CreateCommand()
    cmd.CommandType = CommandType.Text
    cmd.Connection = conn
    sqlStr.AppendLine(" UPDATE [inventoryPos].[dbo].[POItem]")
    sqlStr.AppendLine(" SET [POID] = ?")
    sqlStr.AppendLine(" ,[status] = ?")
    sqlStr.AppendLine(" ,[productID] = ?")
    sqlStr.AppendLine(" ,[description] = ?")
    sqlStr.AppendLine(" ,[qty] = ?")
    sqlStr.AppendLine(" ,[poNum] = ?")
    sqlStr.AppendLine(" ,[receivedQty] = ?")
    sqlStr.AppendLine(" ,[invImportQt] = ?")
    sqlStr.AppendLine(" ,[numOfCase] = ?")
    sqlStr.AppendLine(" ,[rebate] = ?")
    sqlStr.AppendLine(" ,[unitPrice] = ?")
    sqlStr.AppendLine(" ,[unitCost] = ?")
    sqlStr.AppendLine(" ,[originalUnitPrice] = ?")
    sqlStr.AppendLine(" ,[creditBottle] = ?")
    sqlStr.AppendLine(" ,[qtyInCase] = ?")
    sqlStr.AppendLine(" ,[caseCost] = ?")
    sqlStr.AppendLine(" ,[barCode] = ?")
    sqlStr.AppendLine(" ,[totalCaseCost] = ?")
    sqlStr.AppendLine(" ,[totalPrice] = ?")
    sqlStr.AppendLine(" ,[type] = ?")
    sqlStr.AppendLine(" ,[count] = ?")
    sqlStr.AppendLine(" ,[differentQt] = ?")
    sqlStr.AppendLine(" ,[vendorID] = ?")
    sqlStr.AppendLine(" ,[vendorItemID] = ?")
    sqlStr.AppendLine(" ,[vendorInvoiceNo] = ?")
    sqlStr.AppendLine(" ,[purchaseDate] = ?")
    sqlStr.AppendLine(" ,[expireDate] = ?")
    sqlStr.AppendLine(" ,[noExpireDate] = ?")
    sqlStr.AppendLine(" ,[lastOnHandQty] = ?")
    sqlStr.AppendLine(" ,[orderDate] = ?")
    sqlStr.AppendLine(" WHERE ID = ?")

    With initPOItem
      cmdParameterAdd("@POID", DbType.String, .vPOID, cmd)
      cmdParameterAdd("@status", DbType.String, .vStatus, cmd)
      cmdParameterAdd("@productID", DbType.String, .vProductID, cmd)
      cmdParameterAdd("@description", DbType.String, .vDescription, cmd)
      cmdParameterAdd("@qty", DbType.Double, .vQty, cmd)
      cmdParameterAdd("@poNum", DbType.Double, .vPoNum, cmd)
      cmdParameterAdd("@receivedQty", DbType.Double, .vReceivedQty, cmd)
      cmdParameterAdd("@invImportQt", DbType.Double, .vInvImportQt, cmd)
      cmdParameterAdd("@numOfCase", DbType.Double, .vNumOfCase, cmd)
      cmdParameterAdd("@rebate", DbType.Double, .vRebate, cmd)
      cmdParameterAdd("@unitPrice", DbType.Double, .vUnitPrice, cmd)
      cmdParameterAdd("@unitCost", DbType.Double, .vUnitCost, cmd)
      cmdParameterAdd("@originalUnitPrice", DbType.Double, .vOriginalUnitPrice, cmd)
      cmdParameterAdd("@creditBottle", DbType.Double, .vCreditBottle, cmd)
      cmdParameterAdd("@qtyInCase", DbType.Double, .vQtyInCase, cmd)
      cmdParameterAdd("@caseCost", DbType.Double, .vCaseCost, cmd)
      cmdParameterAdd("@barCode", DbType.String, .vBarCode, cmd)
      cmdParameterAdd("@totalCaseCost", DbType.Double, .vTotalCaseCost, cmd)
      cmdParameterAdd("@totalPrice", DbType.Double, .vTotalPrice, cmd)
      cmdParameterAdd("@type", DbType.Int32, .vType, cmd)
      cmdParameterAdd("@count", DbType.Double, .vCountQty, cmd)
      cmdParameterAdd("@differentQt", DbType.Double, .vDifferentQty, cmd)
      cmdParameterAdd("@vendorID", DbType.String, .vVendorID, cmd)
      cmdParameterAdd("@vendorItemID", DbType.String, .vVendorItemID, cmd)
      cmdParameterAdd("@vendorInvoiceNo", DbType.String, .vVendorInvoiceNo, cmd)
      cmdParameterAdd("@purchaseDate", DbType.String, .vPurchaseDate, cmd)
      cmdParameterAdd("@expireDate", DbType.DateTime, .vExpireDate, cmd)
      cmdParameterAdd("@noExpireDate", DbType.Boolean, .vNoExpireDate, cmd)
      cmdParameterAdd("@lastOnHandQty", DbType.Double, .vLastOnHandQty, cmd)
      cmdParameterAdd("@orderDate", DbType.DateTime, .vOrderDate, cmd)
      ' Thirty SET markers come before the WHERE marker, making 31 positional slots, so @ID must
      ' be added last. Adding it earlier would shift every value by one slot, and the WHERE clause
      ' would receive the orderDate value.
      cmdParameterAdd("@ID", DbType.String, .vID, cmd)
    End With
    cmd.CommandText = sqlStr.ToString
    Dim prevConnState As ConnectionState = conn.State
    Try
      If conn.State = ConnectionState.Closed Then
        conn.Open()
      End If
      qualifyParameterDBCommand(cmd)
      Dim rowAffected As Integer = cmd.ExecuteNonQuery
      If rowAffected = 0 Then
        result = False
      Else
        result = True
      End If
    Catch ex As Exception
      result = False
      displayError(ex, errorType.sql, True, "", True)

    Finally
      If prevConnState = ConnectionState.Closed Then
        conn.Close()
      End If
    End Try
    Return result
  End Function

  ''' <summary>
  ''' Loads one POItem by ID into a fresh poItem, using the same read loop and error handling as
  ''' getPO. The last matching row wins, and no match or an error gives a default poItem.
  ''' </summary>
  Public Function getPOItem(ByVal initID As String) As poItem
    Dim conn As DbConnection = DBfactory.CreateConnection()
    conn.ConnectionString = invConString
    Dim cmd As DbCommand = conn.CreateCommand()
    Dim reader As DbDataReader
    Dim sqlStr As New StringBuilder
    Dim result As New poItem
    cmd.Connection = conn
    cmd.CommandType = CommandType.Text
    sqlStr.Append("SELECT * FROM [inventoryPos].[dbo].[POItem] where ID = ?")
    cmd.CommandText = sqlStr.ToString
    cmdParameterAdd("@ID", DbType.String, initID, cmd)
    Dim prevConnState As ConnectionState = conn.State
    Try
      If conn.State = ConnectionState.Closed Then
        conn.Open()
      End If
      qualifyParameterDBCommand(cmd)
      reader = cmd.ExecuteReader(CommandBehavior.Default)
      While reader.Read
        With result
          .vID = reader("ID").ToString
          .vStatus = reader("status").ToString
          .vProductID = reader("productID").ToString
          .vDescription = reader("description").ToString
          .vQty = valDB(reader("qty"), 0)
          .vPoNum = valDB(reader("poNum"), 0)
          .vReceivedQty = valDB(reader("receivedQty"), 0)
          .vInvImportQt = valDB(reader("invImportQt"), 0)
          .vPOID = reader("POID").ToString
          .vNumOfCase = valDB(reader("numOfCase"), 0)
          .vQtyInCase = valDB(reader("qtyInCase"), 0)
          .vUnitCost = valDB(reader("unitCost"), 0)
          .vRebate = valDB(reader("rebate"), 0)
          .vUnitPrice = valDB(reader("unitPrice"), 0)
          .vOriginalUnitPrice = valDB(reader("originalUnitPrice"), 0)
          .vCreditBottle = valDB(reader("creditBottle"), 0)
          .vNumOfCase = valDB(reader("numOfCase"), 0)
          .vCaseCost = valDB(reader("caseCost"), 0)
          .vBarCode = reader("barCode").ToString
          .vTotalCaseCost = valDB(reader("totalCaseCost"), 0)
          .vTotalPrice = valDB(reader("totalPrice"), 0)
          .vType = CInt(valDB(reader("type"), 0))
          .vCountQty = valDB(reader("count"), 0)
          .vDifferentQty = valDB(reader("differentQt"), 0)
          .vVendorID = reader("vendorID").ToString
          .vVendorItemID = reader("vendorItemID").ToString
          .vVendorInvoiceNo = reader("vendorInvoiceNo").ToString
          .vPurchaseDate = reader("purchaseDate").ToString
          ' A null or unparsable expireDate makes CDate throw. The empty Catch keeps the field at
          ' its default and lets the rest of the row load; otherwise the outer Catch would discard
          ' the whole item.
          Try
            .vExpireDate = CDate(reader("expireDate").ToString)
          Catch ex As Exception
          End Try
          ' A stored 0 gives False and any other value, such as 1 or -1, gives True. This works
          ' whether the column comes back as a bit or as a number.
          .vNoExpireDate = Not (valDB(reader("noExpireDate"), 0) = 0)
          .vLastOnHandQty = valDB(reader("lastOnHandQty"), 0)
          Try
            ' CDate gets the raw column value here, so a null orderDate throws and is swallowed,
            ' leaving the default date while the row still loads.
            .vOrderDate = CDate(reader("orderDate"))
          Catch ex As Exception

          End Try

        End With
      End While
      reader.Close()
    Catch ex As Exception
      result = New poItem
      displayError(ex, errorType.sql, True, "", True)
    Finally
      If prevConnState = ConnectionState.Closed Then
        conn.Close()
      End If
    End Try
    Return result
  End Function

  ''' <summary>
  ''' Reports whether any POItem row has the given ID. The function name serves as the return
  ''' variable: it starts as False and becomes True when a row is read. Zero rows, or an error
  ''' reported through displayError, leave it False.
  ''' </summary>
  Public Function isPOItemExist(ByVal initID As String) As Boolean
    Dim conn As DbConnection = DBfactory.CreateConnection()
    conn.ConnectionString = invConString
    Dim cmd As DbCommand = conn.CreateCommand()
    Dim reader As DbDataReader
    Dim sqlStr As New StringBuilder
    Dim result As New poItem
    cmd.Connection = conn
    cmd.CommandType = CommandType.Text
    sqlStr.Append("SELECT * FROM [inventoryPos].[dbo].[POItem] where ID = ?")
    cmd.CommandText = sqlStr.ToString
    cmdParameterAdd("@ID", DbType.String, initID, cmd)
    Dim prevConnState As ConnectionState = conn.State
    Try
      If conn.State = ConnectionState.Closed Then
        conn.Open()
      End If
      qualifyParameterDBCommand(cmd)
      reader = cmd.ExecuteReader(CommandBehavior.Default)
      While reader.Read
        isPOItemExist = True
      End While
      reader.Close()
    Catch ex As Exception
      result = New poItem
      displayError(ex, errorType.sql, True, "", True)
    Finally
      If prevConnState = ConnectionState.Closed Then
        conn.Close()
      End If
    End Try
  End Function

  ''' <summary>
  ''' Deletes the POItem rows with the given ID and returns True if at least one was removed. An
  ''' unknown ID affects 0 rows and gives False, the same result as a failed statement.
  ''' </summary>
  Public Function deletePOItem(ByVal initID As String) As Boolean
    Dim sqlStr As New StringBuilder
    Dim result As Boolean = False
    Dim conn As DbConnection = DBfactory.CreateConnection()
    conn.ConnectionString = invConString
    Dim cmd As DbCommand = conn.CreateCommand()
    cmd.CommandType = CommandType.Text
    cmd.Connection = conn

    sqlStr.AppendLine("DELETE FROM [inventoryPos].[dbo].[POItem] WHERE ID = ?")
    ' The parameter is added before CommandText is set; only the order of parameters relative to
    ' the ? markers matters, not when the text is assigned.
    cmdParameterAdd("@ID", DbType.String, initID, cmd)
    cmd.CommandText = sqlStr.ToString
    Dim prevConnState As ConnectionState = conn.State
    Try
      If conn.State = ConnectionState.Closed Then
        conn.Open()
      End If
      qualifyParameterDBCommand(cmd)
      Dim rowAffected As Integer = cmd.ExecuteNonQuery
      If rowAffected = 0 Then
        result = False
      Else
        result = True
      End If
    Catch ex As Exception
      result = False
      displayError(ex, errorType.sql, True, "", True)

    Finally
      ' As in the other methods, only a connection that was closed on entry is closed here, so one
      ' opened elsewhere would stay open.
      If prevConnState = ConnectionState.Closed Then
        conn.Close()
      End If
    End Try
    Return result
  End Function


End Class

' Reads and writes database rows for item images, ingredient restocking, multi-store settings,
' purchase-order lines and delivery orders. Each method creates its own connection from DBfactory
' and a connection string kept by the class, then follows the same order of steps. It builds SQL
' with positional ? placeholders and adds parameters in that same order. It then sets the command
' text, opens the connection if it is closed, passes the command through
' qualifyParameterDBCommand, executes it, and closes the connection in Finally. Errors are caught
' inside every method, so callers get an empty, default or False result instead of an exception,
' and some methods also report the error through displayError.
Imports System.Data.Common
Imports System.Text
Partial Public Class dbService


    ''' <summary>
    ''' This procedure will get item image. Any error will return nothing
    ''' </summary>
    Public Function getItemImage(ByVal initItemID As String, ByVal initType As Integer, ByVal initSizeImage As Integer)
        ' Returns the image that posCommonApi.loadImageFromRawData builds from one blob column,
        ' chosen by initSizeImage. With no declared return type the result is an Object, and it is
        ' Nothing when no row matches or the query fails.
        Dim SQL As New StringBuilder
        Dim DBcon As DbConnection = DBfactory.CreateConnection
        DBcon.ConnectionString = rstConString
        Dim DBCmd As DbCommand = DBcon.CreateCommand
        Dim DBReader As DbDataReader
        Dim loadImage As Object = Nothing

        DBCmd.CommandType = CommandType.Text
        DBCmd.Connection = DBcon
        ' Size codes map to columns as 0 small, 1 medium, 2 large, 3 thumbnail1 and 4 thumbnail2.
        ' Any other value leaves the command text empty, so execution fails in the outer Try and
        ' Nothing is returned.
        If initSizeImage = 0 Then
            SQL.Append("SELECT  smallImage FROM [restaurantPos].[dbo].[itemImage] where itemID  = ? and type = ? ")
        ElseIf initSizeImage = 1 Then
            SQL.Append("SELECT  mediumImage FROM [restaurantPos].[dbo].[itemImage] where itemID  = ? and type = ? ")
        ElseIf initSizeImage = 2 Then
            SQL.Append("SELECT  largeImage FROM [restaurantPos].[dbo].[itemImage] where itemID  = ? and type = ? ")
        ElseIf initSizeImage = 3 Then
            SQL.Append("SELECT thumbnail1 FROM [restaurantPos].[dbo].[itemImage] where itemID  = ? and type = ? ")
        ElseIf initSizeImage = 4 Then
            SQL.Append("SELECT thumbnail2 FROM [restaurantPos].[dbo].[itemImage] where itemID  = ? and type = ? ")
        End If
        ' The ? placeholders bind by position, not by name, so itemID must be added before type to
        ' match the order in the WHERE clause.
        cmdParameterAdd("@itemID", DbType.String, initItemID, DBCmd)
        cmdParameterAdd("@type", DbType.Int32, initType, DBCmd)

        DBCmd.CommandText = SQL.ToString

        ' The state is read before opening, and a newly created connection is closed, so the
        ' Finally block closes the connection this method opened.
        Dim status As ConnectionState = DBcon.State
        Try
            If DBcon.State = ConnectionState.Closed Then
                DBcon.Open()
            End If
            qualifyParameterDBCommand(DBCmd)
            DBReader = DBCmd.ExecuteReader(CommandBehavior.Default)
            ' If several rows match, each one overwrites loadImage, so the last row read wins.
            While DBReader.Read
                Dim tmpData As Byte() = Nothing
                Try


                    ' The column read here must be the one selected above, because a name missing
                    ' from the result throws. A DBNull blob also fails the cast to Byte(). Either
                    ' way the inner Catch swallows the error and tmpData stays Nothing.
                    If initSizeImage = 0 Then
                        tmpData = CType(DBReader.Item("smallImage"), Byte())
                    ElseIf initSizeImage = 1 Then
                        tmpData = CType(DBReader.Item("mediumImage"), Byte())
                    ElseIf initSizeImage = 2 Then
                        tmpData = CType(DBReader.Item("largeImage"), Byte())
                    ElseIf initSizeImage = 3 Then
                        tmpData = CType(DBReader.Item("thumbnail1"), Byte())
                    ElseIf initSizeImage = 4 Then
                        tmpData = CType(DBReader.Item("thumbnail2"), Byte())
                    End If
                    If tmpData IsNot Nothing Then
                        loadImage = posCommonApi.loadImageFromRawData(tmpData)
                    End If
                Catch ex As Exception

                End Try
                ' This runs outside the inner handler, so an exception from the conversion here
                ' reaches the outer Catch and the method returns Nothing.
                If tmpData IsNot Nothing Then
                    loadImage = posCommonApi.loadImageFromRawData(tmpData)
                End If
            End While
            DBReader.Close()
        Catch ex As Exception
            ' Discards any image already loaded from an earlier row once a later step fails.
            loadImage = Nothing
        Finally
            If status = ConnectionState.Closed Then DBcon.Close()
        End Try

        Return loadImage
    End Function

    ''' <summary>
    ''' Lists the ID, itemID, type and storeID of every itemImage row of the given type, without the
    ''' image blobs. On an error the rows read so far are still returned, because the Catch leaves
    ''' result untouched.
    ''' </summary>
    Public Function getListItemImage(ByVal initType As Integer) As List(Of itemImage)
        Dim SQL As New StringBuilder
        Dim DBcon As DbConnection = DBfactory.CreateConnection
        DBcon.ConnectionString = rstConString
        Dim DBCmd As DbCommand = DBcon.CreateCommand
        Dim DBReader As DbDataReader
        Dim tmpImage As New itemImage
        Dim result As New List(Of itemImage)
        DBCmd.CommandType = CommandType.Text
        DBCmd.Connection = DBcon

        SQL.AppendLine(" SELECT [ID] ")
        SQL.AppendLine(" ,[itemID] ")
        SQL.AppendLine(" ,[type] ")
        SQL.AppendLine(" ,[storeID] ")
        ' The table name is not database-qualified, so it resolves in whatever database
        ' rstConString points to.
        SQL.AppendLine(" FROM [itemImage] where [type] = ? ")
        cmdParameterAdd("@type", DbType.Int32, initType, DBCmd)

        DBCmd.CommandText = SQL.ToString

        Dim status As ConnectionState = DBcon.State
        Try
            If DBcon.State = ConnectionState.Closed Then
                DBcon.Open()
            End If
            qualifyParameterDBCommand(DBCmd)
            DBReader = DBCmd.ExecuteReader(CommandBehavior.Default)
            While DBReader.Read
                ' A fresh object is needed for each row because the list stores references;
                ' reusing one instance would leave every entry showing the last row.
                tmpImage = New itemImage
                tmpImage.vID = DBReader.Item("ID").ToString
                tmpImage.vItemID = DBReader.Item("itemID").ToString
                ' The text columns use ToString, which turns DBNull into an empty string. The type
                ' column goes through valDB with 0 as its second argument.
                tmpImage.vType = valDB(DBReader.Item("type"), 0)
                tmpImage.vStoreID = DBReader.Item("storeID").ToString
                result.Add(tmpImage)
            End While
            DBReader.Close()
        Catch ex As Exception

        Finally
            If status = ConnectionState.Closed Then DBcon.Close()
        End Try

        Return result
    End Function
    ''' <summary>
    ''' This overload is chosen by its two arguments: it finds metadata by row ID and type, while
    ''' the three-argument version loads the picture by item ID. tmpImage starts as a new instance,
    ''' so a blank itemImage comes back when nothing matches or the query fails. If several rows
    ''' match, the last one wins.
    ''' </summary>
    Public Function getItemImage(ByVal initID As String, ByVal initType As Integer) As itemImage
        Dim SQL As New StringBuilder
        Dim DBcon As DbConnection = DBfactory.CreateConnection
        DBcon.ConnectionString = rstConString
        Dim DBCmd As DbCommand = DBcon.CreateCommand
        Dim DBReader As DbDataReader
        Dim tmpImage As New itemImage
        DBCmd.CommandType = CommandType.Text
        DBCmd.Connection = DBcon

        SQL.AppendLine(" SELECT [ID] ")
        SQL.AppendLine(" ,[itemID] ")
        SQL.AppendLine(" ,[type] ")
        SQL.AppendLine(" ,[storeID] ")
        SQL.AppendLine(" FROM [itemImage]  where [type] = ? and ID = ? ")
        ' type is added before ID because the WHERE clause lists type first and binding is
        ' positional.
        cmdParameterAdd("@type", DbType.Int32, initType, DBCmd)
        cmdParameterAdd("@ID", DbType.String, initID, DBCmd)

        DBCmd.CommandText = SQL.ToString

        Dim status As ConnectionState = DBcon.State
        Try
            If DBcon.State = ConnectionState.Closed Then
                DBcon.Open()
            End If
            qualifyParameterDBCommand(DBCmd)
            DBReader = DBCmd.ExecuteReader(CommandBehavior.Default)
            While DBReader.Read
                tmpImage = New itemImage
                tmpImage.vID = DBReader.Item("ID").ToString
                tmpImage.vItemID = DBReader.Item("itemID").ToString
                tmpImage.vType = valDB(DBReader.Item("type"), 0)
                tmpImage.vStoreID = DBReader.Item("storeID").ToString
            End While
            DBReader.Close()
        Catch ex As Exception

        Finally
            If status = ConnectionState.Closed Then DBcon.Close()
        End Try

        Return tmpImage
    End Function

    ''' <summary>
    ''' True when at least one itemImage row has the given ID, whatever its type. False when none
    ''' does or the query throws, since result starts False and the Catch leaves it unchanged.
    ''' </summary>
    Public Function isItemImageExist(ByVal initID As String) As Boolean
        Dim SQL As New StringBuilder
        Dim DBcon As DbConnection = DBfactory.CreateConnection
        DBcon.ConnectionString = rstConString
        Dim DBCmd As DbCommand = DBcon.CreateCommand
        Dim DBReader As DbDataReader
        Dim tmpImage As New itemImage
        Dim result As Boolean
        DBCmd.CommandType = CommandType.Text
        DBCmd.Connection = DBcon

        SQL.AppendLine(" SELECT [ID] ")
        SQL.AppendLine(" ,[itemID] ")
        SQL.AppendLine(" ,[type] ")
        SQL.AppendLine(" ,[storeID] ")
        SQL.AppendLine(" FROM [itemImage]  where ID = ? ")
        cmdParameterAdd("@ID", DbType.String, initID, DBCmd)

        DBCmd.CommandText = SQL.ToString

        Dim status As ConnectionState = DBcon.State
        Try
            If DBcon.State = ConnectionState.Closed Then
                DBcon.Open()
            End If
            qualifyParameterDBCommand(DBCmd)
            DBReader = DBCmd.ExecuteReader(CommandBehavior.Default)
            ' The loop only flags that a row exists; it still reads to the end before the reader
            ' is closed.
            While DBReader.Read
                result = True
            End While
            DBReader.Close()
        Catch ex As Exception

        Finally
            If status = ConnectionState.Closed Then DBcon.Close()
        End Try

        Return result
    End Function

    ''' <summary>
    ''' Records a restock in invIngredient. It sets instock to the new value, stores the previous
    ''' stock, the imported quantity and the date, and resets currentQtyUse to 0. Returns True only
    ''' when ExecuteNonQuery reports at least one updated row. Returns False when no row matches the
    ''' ID, and the store if one is given, or when the update throws.
    ''' </summary>
    Public Function restockingIngredientItemQtyDB(ByVal initIngredientItemID As String, ByVal initNewInStock As Double, ByVal initTotalQtyImport As Double, ByVal initLastRestockInStock As Double, ByVal initLastRestockDate As Date, Optional ByVal initStoreID As String = "", Optional ByVal initConString As String = "", Optional ByVal initIsShowMsg As Boolean = False) As Boolean
        Dim result As Boolean
        Dim conString As String = ""
        ' An empty initConString falls back to the class-level invConString, so callers can target
        ' another inventory database.
        If initConString <> "" Then
            conString = initConString
        Else
            conString = invConString
        End If
        Dim DBcon As DbConnection = DBfactory.CreateConnection
        DBcon.ConnectionString = conString
        Dim dbCommand As DbCommand = DBcon.CreateCommand
        Dim SQL As New StringBuilder
        ' CommandTimeout is in seconds, so the update may run up to six minutes before the
        ' provider gives up.
        dbCommand.CommandTimeout = 360
        dbCommand.Connection = DBcon
        dbCommand.CommandType = CommandType.Text
        ' The five SET values are added in the same order as their placeholders, followed by the
        ' ID and then the optional store.
        SQL.Append("UPDATE [inventoryPos].[dbo].[invIngredient] Set instock = ? ,lastRestockingInStock =  ? , lastRestockingImportQty = ? , lastRestockingDate = ? ,currentQtyUse = ? ")
        cmdParameterAdd("@inStock", DbType.Double, initNewInStock, dbCommand)
        cmdParameterAdd("@lastRestockingInStock", DbType.Double, initLastRestockInStock, dbCommand)
        cmdParameterAdd("@lastRestockingImportQty", DbType.Double, initTotalQtyImport, dbCommand)
        cmdParameterAdd("@lastRestockingDate", DbType.DateTime, initLastRestockDate, dbCommand)
        cmdParameterAdd("@currentQtyUse", DbType.Double, 0, dbCommand)
        SQL.Append(" where ID = ? ")
        cmdParameterAdd("@ID", DbType.String, initIngredientItemID, dbCommand)
        ' With an empty store ID the update matches by ID alone, so every row with that ID is
        ' updated.
        If initStoreID <> "" Then
            SQL.Append("  and storeID = ? ")
            cmdParameterAdd("@storeID", DbType.String, initStoreID, dbCommand)
        End If

        dbCommand.CommandText = SQL.ToString

        Dim status As ConnectionState = DBcon.State
        Try
            If DBcon.State = ConnectionState.Closed Then
                DBcon.Open()
            End If
            qualifyParameterDBCommand(dbCommand)
            If dbCommand.ExecuteNonQuery = 0 Then
                result = False
            Else
                result = True
            End If
        Catch ex As Exception
            ' Errors are shown only when the caller asks. Exit Try then jumps to Finally, and
            ' result keeps its default False.
            If initIsShowMsg Then displayError(ex, defineVariable.errorType.sql, True, "", True)
            Exit Try
        Finally
            If status = ConnectionState.Closed Then DBcon.Close()
        End Try
        Return result
    End Function

    ''' <summary>
    ''' Overwrites the editable columns of the multiStoreInfo row for the given store with the
    ''' values in initMultiStoreInfo. Returns True when at least one row changed, and False when no
    ''' row has that storeID or the update fails.
    ''' </summary>
    Public Function updateMultiStoreInfo(ByVal initMultiStoreInfo As multiStoreInfo) As Boolean
        Dim DBcon As DbConnection = DBfactory.CreateConnection
        DBcon.ConnectionString = rstConString
        Dim DBCmd As DbCommand = DBcon.CreateCommand
        Dim isUpdate = False
        Dim query As New StringBuilder
        DBCmd.Connection = DBcon
        DBCmd.CommandType = CommandType.Text
        ' The 26 SET placeholders and the trailing storeID placeholder are bound by position.
        ' Adding a column means inserting its ? and its parameter at the same place in both lists.
        query.AppendLine(" UPDATE [multiStoreInfo]")
        query.AppendLine(" SET [xmlSetting] = ?")
        query.AppendLine(" ,[isOpenToNextDay] = ?")
        query.AppendLine(" ,[lastUpdatetime] = ?")
        query.AppendLine(" ,[storeOpenTime] = ?")
        query.AppendLine(" ,[lastStoreInfoUpdateTime] = ?")
        query.AppendLine(" ,[isUseStoreForInventory] = ?")
        query.AppendLine(" ,[packingName] = ?")
        query.AppendLine(" ,[receiptName] = ?")
        query.AppendLine(" ,[storeName] = ?")
        query.AppendLine(" ,[isRemotePrint] = ?")
        query.AppendLine(" ,[autoGenerateIngredientReportItemTime] = ?")
        query.AppendLine(" ,[emailAddress] = ?")
        query.AppendLine(" ,[title] = ?")
        query.AppendLine(" ,[addressNumber] = ?")
        query.AppendLine(" ,[streetName] = ?")
        query.AppendLine(" ,[address1] = ?")
        query.AppendLine(" ,[address2] = ?")
        query.AppendLine(" ,[city] = ?")
        query.AppendLine(" ,[zipCode] = ?")
        query.AppendLine(" ,[state] = ?")
        query.AppendLine(" ,[phone1] = ?")
        query.AppendLine(" ,[phone2] = ?")
        query.AppendLine(" ,[fax1] = ?")
        query.AppendLine(" ,[fax2] = ?")
        query.AppendLine(" ,[openTime] = ?")
        query.AppendLine(" ,[openHours] = ?")
        query.AppendLine(" WHERE [storeID] = ?")
        With initMultiStoreInfo
            cmdParameterAdd("@xmlSetting", DbType.String, .vXmlSetting, DBCmd)
            cmdParameterAdd("@isOpenToNextDay", DbType.Boolean, .vIsOpenToNextDay, DBCmd)
            cmdParameterAdd("@lastUpdatetime", DbType.DateTime, .vLastUpdatetime, DBCmd)
            cmdParameterAdd("@storeOpenTime", DbType.DateTime, .vStoreOpenTime, DBCmd)
            cmdParameterAdd("@lastStoreInfoUpdateTime", DbType.DateTime, .vLastStoreInfoUpdateTime, DBCmd)
            cmdParameterAdd("@isUseStoreForInventory", DbType.Boolean, .vIsUseStoreForInventory, DBCmd)
            cmdParameterAdd("@packingName", DbType.String, .vPackingName, DBCmd)
            cmdParameterAdd("@receiptName", DbType.String, .vReceiptName, DBCmd)
            cmdParameterAdd("@storeName", DbType.String, .vStoreName, DBCmd)
            cmdParameterAdd("@isRemotePrint", DbType.Boolean, .vIsRemotePrint, DBCmd)
            cmdParameterAdd("@autoGenerateIngredientReportItemTime", DbType.DateTime, .vAutoGenerateIngredientReportItemTime, DBCmd)
            cmdParameterAdd("@emailAddress", DbType.String, .vEmailAddress, DBCmd)
            cmdParameterAdd("@title", DbType.String, .vTitle, DBCmd)
            cmdParameterAdd("@addressNumber", DbType.String, .vAddressNumber, DBCmd)
            cmdParameterAdd("@streetName", DbType.String, .vStreetName, DBCmd)
            cmdParameterAdd("@address1", DbType.String, .vAddress1, DBCmd)
            cmdParameterAdd("@address2", DbType.String, .vAddress2, DBCmd)
            cmdParameterAdd("@city", DbType.String, .vCity, DBCmd)
            cmdParameterAdd("@zipCode", DbType.String, .vZipCode, DBCmd)
            cmdParameterAdd("@state", DbType.String, .vState, DBCmd)
            cmdParameterAdd("@phone1", DbType.String, .vPhone1, DBCmd)
            cmdParameterAdd("@phone2", DbType.String, .vPhone2, DBCmd)
            cmdParameterAdd("@fax1", DbType.String, .vFax1, DBCmd)
            cmdParameterAdd("@fax2", DbType.String, .vFax2, DBCmd)
            cmdParameterAdd("@openTime", DbType.DateTime, .vOpenTime, DBCmd)
            cmdParameterAdd("@openHours", DbType.DateTime, .vOpenHours, DBCmd)
            cmdParameterAdd("@storeID", DbType.String, .vStoreID, DBCmd)

        End With

        DBCmd.CommandText = query.ToString
        Dim status As ConnectionState = DBcon.State
        Try
            If DBcon.State = ConnectionState.Closed Then
                DBcon.Open()
            End If
            qualifyParameterDBCommand(DBCmd)
            Dim result As Integer = DBCmd.ExecuteNonQuery
            If result <> 0 Then
                isUpdate = True
            End If
        Catch ex As Exception
            ' Unlike the restocking update, this one always reports a failure through displayError
            ' before returning False.
            displayError(ex, defineVariable.errorType.sql, True, "", True)
        Finally
            If status = ConnectionState.Closed Then DBcon.Close()
        End Try

        Return isUpdate
    End Function
    ''' <summary>
    ''' Lists purchase-order lines for one ingredient whose PO order date falls in the range, joined
    ''' with the PO header and the ingredient names, with the highest PO number first. Passing -1
    ''' for initTypeOrder or an empty initStoreID skips that filter.
    ''' </summary>
    Public Function getPOItemForAllTypeOrder(ByVal initStartTime As Date, ByVal initStopTime As Date, ByVal initIngredientItemID As String, Optional ByVal initTypeOrder As Integer = -1, Optional ByVal initStoreID As String = "") As List(Of poItem)
        Dim DBcon As DbConnection = DBfactory.CreateConnection
        DBcon.ConnectionString = invConString
        Dim DBCmd As DbCommand = DBcon.CreateCommand
        Dim DBReader As DbDataReader
        Dim SQL As New StringBuilder
        Dim tmp As New poItem
        Dim result As New List(Of poItem)
        DBCmd.Connection = DBcon
        DBCmd.CommandType = CommandType.Text
        SQL.AppendLine(" SELECT [POItem].[ID]")
        SQL.AppendLine("       ,[POItem].[POID]")
        SQL.AppendLine("       ,[POItem].[status]")
        SQL.AppendLine("       ,[POItem].[productID]")
        SQL.AppendLine("       ,[POItem].[qty]")
        SQL.AppendLine("       ,[PO].[poNum]")
        SQL.AppendLine("       ,[PO].[type] ,[PO].[orderDate],[lastOnHandQty],[PO].[poNum] ")
        SQL.AppendLine("       ,[POItem].[count]")
        SQL.AppendLine("       ,[POItem].[differentQt],[invIngredient].name1,[invIngredient].name2")
        SQL.AppendLine("   FROM  [POItem]")
        SQL.AppendLine("   inner join [PO] on poitem.POID = po.ID ")
        SQL.AppendLine(" inner join [invIngredient] on [invIngredient].ID = poitem.productID ")
        ' BETWEEN includes both ends, so a PO dated exactly at initStopTime is returned.
        SQL.AppendLine(" where [PO].orderDate between ? and ? and productID = ? ")
        cmdParameterAdd("@orderDate", DbType.DateTime, initStartTime, DBCmd)
        cmdParameterAdd("@orderDate1", DbType.DateTime, initStopTime, DBCmd)
        cmdParameterAdd("@productID", DbType.String, initIngredientItemID, DBCmd)

        ' The optional filters are appended after the three base parameters, in the same order as
        ' their ?s, and before ORDER BY so they stay inside the WHERE clause.
        If initTypeOrder <> -1 Then
            SQL.AppendLine(" and [PO].[type] = ? ")
            cmdParameterAdd("@type", DbType.Int32, initTypeOrder, DBCmd)
        End If

        If initStoreID <> "" Then
            SQL.AppendLine(" and po.storeID = ? ")
            cmdParameterAdd("@storeID", DbType.String, initStoreID, DBCmd)
        End If
        SQL.AppendLine(" order by po.ponum DESC ")
        DBCmd.CommandText = SQL.ToString
        Dim status As ConnectionState = DBcon.State
        Try
            If DBcon.State = ConnectionState.Closed Then
                DBcon.Open()
            End If
            qualifyParameterDBCommand(DBCmd)
            DBReader = DBCmd.ExecuteReader(CommandBehavior.Default)
            While DBReader.Read
                tmp = New poItem
                With tmp
                    .vID = DBReader.Item("ID").ToString
                    .vPOID = DBReader.Item("POID").ToString
                    .vStatus = DBReader.Item("status").ToString
                    .vProductID = DBReader.Item("productID").ToString
                    .vQty = valDB(DBReader.Item("qty"), 0)
                    .vPoNum = valDB(DBReader.Item("poNum"), 0)
                    .vType = valDB(DBReader.Item("type"), 0)
                    .vCountQty = valDB(DBReader.Item("count"), 0)
                    .vDifferentQty = valDB(DBReader.Item("differentQt"), 0)
                    .vLastOnHandQty = valDB(DBReader.Item("lastOnHandQty"), 0)

                    ' Any order date that fails to assign is skipped, and vOrderDate keeps the
                    ' value the new poItem starts with, so the line is still listed.
                    Try
                        .vOrderDate = DBReader.Item("orderDate")
                    Catch ex As Exception

                    End Try
                    ' name1 and name2 from invIngredient go into the first two slots of vName.
                    .vName(0) = DBReader.Item("name1").ToString
                    .vName(1) = DBReader.Item("name2").ToString
                End With
                result.Add(tmp)
            End While
            DBReader.Close()
        Catch ex As Exception
            ' On a failure the rows already read are dropped, so the caller gets an empty list
            ' rather than a partial one.
            result = New List(Of poItem)
            displayError(ex, defineVariable.errorType.sql, True, "", True)
        Finally
            If status = ConnectionState.Closed Then DBcon.Close()
        End Try

        Return result
    End Function

    ''' <summary>
    ''' Lists Delivery orders checked in within the range, together with the customer address stored
    ''' for each order. The left join keeps orders that have no orderCustomerInfo row, and their
    ''' customer fields come back empty through ToString.
    ''' </summary>
    Public Function getListOrderAndCustomerInfoForAssignDriver(ByVal initStartTime As Date, ByVal initStopTime As Date, Optional ByVal initAssignDriverID As String = "", Optional ByVal initIsShowAssignDriverToo As Boolean = False, Optional ByVal initLessThanDeliveryStatus As Integer = -1) As List(Of order)
        Dim DBcon As DbConnection = DBfactory.CreateConnection
        DBcon.ConnectionString = trnConString
        Dim DBCmd As DbCommand = DBcon.CreateCommand
        Dim DBReader As DbDataReader
        Dim tmp As New order
        Dim result As New List(Of order)
        Dim hasError As Boolean
        Dim tmpCusInfo As New customerInfo
        DBCmd.Connection = DBcon
        DBCmd.CommandType = CommandType.Text
        Dim SQL As New StringBuilder
        SQL.AppendLine(" SELECT ord.[orderID]")
        SQL.AppendLine("       ,ord.[invoiceNo]")
        SQL.AppendLine("       ,ord.[checkInTime]")
        SQL.AppendLine("       ,ord.[assignDeliveryEmpID]")
        SQL.AppendLine("       ,ord.[deliveryDepartTime]")
        SQL.AppendLine("       ,ord.[deliveryArrivedTime]")
        SQL.AppendLine("       ,ord.[deliveryStatus]")
        SQL.AppendLine("       ,cus.[firstName]")
        SQL.AppendLine("       ,cus.[lastName]")
        SQL.AppendLine("       ,cus.[businessName]")
        SQL.AppendLine("       ,cus.[streetNumber]")
        SQL.AppendLine("       ,cus.[streetName]")
        SQL.AppendLine("       ,cus.[apartmentNo]")
        SQL.AppendLine("       ,cus.[address]")
        SQL.AppendLine("       ,cus.[city]")
        SQL.AppendLine("       ,cus.[state]")
        SQL.AppendLine("       ,cus.[zip]")
        SQL.AppendLine("   FROM [order] as ord")
        SQL.AppendLine("   left join [orderCustomerInfo] as cus on ord.orderID =cus.orderID")
        SQL.AppendLine("   where checkInTime between ? and ? and orderType = ? ")
        cmdParameterAdd("@checkInTime", DbType.DateTime, initStartTime, DBCmd)
        cmdParameterAdd("@checkInTime1", DbType.DateTime, initStopTime, DBCmd)
        ' orderType is matched against the literal text Delivery, so only orders stored with
        ' exactly that value are returned.
        cmdParameterAdd("@orderType", DbType.String, "Delivery", DBCmd)
        ' When initIsShowAssignDriverToo is False, only orders whose assignDeliveryEmpID is the
        ' empty string are kept.
        If initIsShowAssignDriverToo = False Then
            SQL.AppendLine(" and assignDeliveryEmpID = ?  ")
            cmdParameterAdd("@assignDeliveryEmpID", DbType.String, "", DBCmd)
        End If

        ' This condition is ANDed with the one above. To list one driver's orders, the caller must
        ' pass initIsShowAssignDriverToo as True so the empty-driver filter is not also applied.
        If initAssignDriverID <> "" Then
            SQL.AppendLine(" and assignDeliveryEmpID = ?  ")
            cmdParameterAdd("@assignDeliveryEmpID2", DbType.String, initAssignDriverID, DBCmd)
        End If

        ' The comparison is strictly less than. For example, passing 2 keeps orders with
        ' deliveryStatus 0 and 1 but not 2.
        If initLessThanDeliveryStatus <> -1 Then
            SQL.AppendLine(" and deliveryStatus < ?")
            cmdParameterAdd("@deliveryStatus", DbType.Int32, initLessThanDeliveryStatus, DBCmd)
        End If

        DBCmd.CommandText = SQL.ToString

        Dim status As ConnectionState = DBcon.State
        Try
            If DBcon.State = ConnectionState.Closed Then
                DBcon.Open()
            End If
            qualifyParameterDBCommand(DBCmd)
            DBReader = DBCmd.ExecuteReader(CommandBehavior.Default)
            While DBReader.Read
                tmp = New order
                With tmp
                    .vOrderID = DBReader.Item("orderID").ToString
                    .vInvoiceNo = DBReader.Item("invoiceNo")
                    .vCheckInTime = DBReader.Item("checkInTime")
                    .vAssignDeliveryEmpId = DBReader.Item("assignDeliveryEmpID").ToString
                    ' Each delivery time is assigned in its own guard, so a value that fails to
                    ' assign leaves that field unchanged without dropping the order from the list.
                    Try
                        .vDeliveryDepartTime = DBReader.Item("deliveryDepartTime")
                    Catch ex As Exception

                    End Try
                    Try
                        .vDeliveryArrivedTime = DBReader.Item("deliveryArrivedTime")
                    Catch ex As Exception

                    End Try
                    .vDeliveryStatus = valDB(DBReader.Item("deliveryStatus"), 0)
                    With .vCustomerInfo
                        ' The customer ID is filled from the order ID, because the query selects
                        ' no customer ID column.
                        .vCustomerID = DBReader.Item("orderID").ToString
                        .vFirstName = DBReader.Item("firstName").ToString
                        .vLastName = DBReader.Item("lastName").ToString
                        .vBussinessName = DBReader.Item("businessName").ToString
                        .vStreetNumber = DBReader.Item("streetNumber").ToString
                        .vStreetName = DBReader.Item("streetName").ToString
                        .vAptNo = DBReader.Item("apartmentNo").ToString
                        .vAddress = DBReader.Item("address").ToString
                        .vCity = DBReader.Item("city").ToString
                        .vState = DBReader.Item("state").ToString
                        .vZip = DBReader.Item("zip").ToString
                    End With
                End With
                result.Add(tmp)
            End While
            DBReader.Close()
        Catch ex As Exception
            ' The flag is checked after Finally so that any rows gathered before the failure are
            ' replaced by an empty list.
            hasError = True
            displayError(ex, defineVariable.errorType.sql, True, "", True)
        Finally
            If status = ConnectionState.Closed Then DBcon.Close()
        End Try

        If hasError = True Then
            result = New List(Of order)
        End If


        Return result
    End Function
End Class

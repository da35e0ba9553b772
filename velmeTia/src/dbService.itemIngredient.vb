Partial Public Class dbService


    ''' <summary>
    ''' Looks up the ingredient row whose parentIngredientItemID matches and returns it as an
    ''' invIngredient, optionally limited to one store. If several rows match, each one overwrites
    ''' the same object, so the last row read is returned. If none match, or the query fails, the
    ''' caller gets a freshly constructed invIngredient. initIsShowMsg is passed to displayError for
    ''' both of its display flags.
    ''' </summary>
    Function getInvIngredientByParentItemID(initParentIngredientItemID As String,
                                            Optional initIsShowMsg As Boolean = True, Optional initStoreID As String = "") As invIngredient
        Dim vCon As System.Data.Common.DbConnection
        Dim vCmd As System.Data.Common.DbCommand

        Dim result As New invIngredient

        vCon = DBfactory.CreateConnection()

        vCon.ConnectionString = invConString
        vCmd = vCon.CreateCommand
        vCmd.CommandType = CommandType.Text
        vCmd.Connection = vCon

        Dim dr As System.Data.Common.DbDataReader
        Dim vSb As New System.Text.StringBuilder()
        ' The markers are positional question marks, so parameters must be added in the same order
        ' as their markers appear in the text; the store filter is appended after the ID for that
        ' reason.
        vSb.Append("SELECT * FROM [inventoryPos].[dbo].[invIngredient] where parentIngredientItemID = ?")
        cmdParameterAdd("@ID", DbType.String, initParentIngredientItemID, vCmd)

        ' An empty store ID means no store filter, so rows from every store can match.
        If initStoreID <> "" Then
            vSb.Append(" and storeID = ?")
            cmdParameterAdd("@storeID", DbType.String, initStoreID, vCmd)
        End If

        vCmd.CommandText = (vSb.ToString())

        ' The original state is remembered so the Finally block closes the connection only when
        ' this method was the one that opened it.
        Dim orgState As ConnectionState = vCon.State
        Try
            If vCon.State = ConnectionState.Closed Then
                vCon.Open()
            End If
            ' The command is passed through qualifyParameterDBCommand after the connection is open
            ' and before it runs, as every method in this class does.
            qualifyParameterDBCommand(vCmd)

            dr = vCmd.ExecuteReader(CommandBehavior.Default)
            Do While dr.Read
                ' Each row writes into the same result object rather than a new one; that is why
                ' only the last matching row survives.
                With result

                    .vID = dr("ID").ToString
                    .vCategory = dr("category").ToString
                    .vFamilyGroup = dr("familyGroup").ToString
                    .vName(0) = dr("name1").ToString
                    .vName(1) = dr("name2").ToString
                    .vQuantityPerBox = valDB(dr("quantityPerBox"), 0)
                    .vUnitCost = valDB(dr("unitCost"), 0)
                    .vUnitSellPrice = valDB(dr("unitSellPrice"), 0)
                    .vMinQty = valDB(dr("minQty"), 0)
                    .vExpectReceivedQt = valDB(dr("expectReceivedQt"), 0)
                    ' Reading a column that the reader does not return throws, so the optional
                    ' columns are wrapped in their own Try blocks and simply keep their default
                    ' when absent.
                    Try
                        .vUnitName = dr("unitName").ToString
                    Catch ex As Exception
                        'reserve value for new event not affect to existing data
                    End Try

                    ' Both lastUpdateTime and sychroTime feed vSychroTime; when both columns
                    ' exist, sychroTime is read second and wins.
                    Try
                        .vSychroTime = dr("lastUpdateTime")
                    Catch ex As Exception
                        'reserve value for new event not affect to existing data
                    End Try

                    Try
                        .vSychroTime = dr("sychroTime")
                    Catch ex As Exception
                        'reserve value for new event not affect to existing data
                    End Try

                    .vInStock = valDB(dr("inStock"), 0)
                    .vMarkUpPercentageInStock = valDB(dr("markUpPercentageInStock"), 0)
                    .vBoxUnitName = dr("boxUnitName").ToString
                    .vStoreID = dr("storeID").ToString
                    .vCaseCost = valDB(dr("caseCost"), 0)
                    .vStatus = valDB(dr("status"), 0)
                    .vMaxQty = valDB(dr("maxQty"), 0)
                    .vRoundToCaseInt = valDB(dr("roundToCaseInt"), 0)
                    .vParentIngredientItemID = dr("parentIngredientItemID").ToString
                    .vPredictedSalesQty = valDB(dr("predictedSalesQty"), 0)
                    .vIsUsePredicted = valDB(dr("isUsePredicted"), 0)


                End With

            Loop
            dr.Close()
        Catch ex As Exception
            ' On any failure the partly filled object is discarded so callers never see a
            ' half-loaded record.
            result = New invIngredient
            displayError(ex, errorType.sql, initIsShowMsg, "", initIsShowMsg)
        Finally
            If orgState = ConnectionState.Closed Then vCon.Close()
        End Try
        Return result
    End Function

    ''' <summary>
    ''' Returns every ingredient row matching the optional store, category and free-text filters,
    ''' ordered by name1. initNTopRow of -1 means no limit; any other value is written into a TOP
    ''' clause. On a failure the error is always shown, and the list gathered before the failure is
    ''' returned, which may be empty.
    ''' </summary>
    Function getAllInvIngredient(Optional initStoreID As String = "",
                                 Optional initSearchClause As String = "",
                                 Optional initNTopRow As Integer = -1, Optional initCategoryID As String = "") As List(Of invIngredient)
        Dim vCon As System.Data.Common.DbConnection
        Dim vCmd As System.Data.Common.DbCommand

        Dim dr As System.Data.Common.DbDataReader
        Dim result As New invIngredient

        vCon = DBfactory.CreateConnection()

        vCon.ConnectionString = invConString
        vCmd = vCon.CreateCommand
        vCmd.CommandType = CommandType.Text
        vCmd.Connection = vCon
        Dim vSb As New System.Text.StringBuilder()
        ' The row count is concatenated into the SQL text rather than bound, so it is an Integer;
        ' for example 10 produces "SELECT Top 10 * FROM ...".
        If initNTopRow = -1 Then
            vSb.Append("SELECT * FROM [inventoryPos].[dbo].[invIngredient] ")
        Else
            vSb.Append("SELECT Top " & initNTopRow & " * FROM [inventoryPos].[dbo].[invIngredient] ")
        End If

        If initStoreID <> "" Then
            vSb.Append(" where storeID = ?")
            cmdParameterAdd("@storeID", DbType.String, initStoreID, vCmd)
        End If

        If initCategoryID <> "" Then
            ' Whether to start with "where" or continue with "and" is decided by searching the
            ' text built so far for "where", which works because the base SELECT contains no such
            ' word. Example: store "S1" and category "C2" give "... where storeID = ? and category
            ' = ? order by name1 asc".
            If vSb.ToString.Contains("where") Then
                vSb.Append(" and category = ? ")
            Else
                vSb.Append(" where category = ? ")
            End If
            cmdParameterAdd("@category", DbType.String, initCategoryID, vCmd)
        End If

        ' initSearchClause is inserted verbatim as an SQL condition with no parameters bound for
        ' it, so it must be complete SQL text on its own, including quoted literals.
        If initSearchClause <> "" Then

            If vSb.ToString.Contains("where") Then
                vSb.Append(" and " & initSearchClause)
            Else
                vSb.Append(" where " & initSearchClause)
            End If

        End If

        ' Ordering is appended last so it follows whatever filters were added.
        vSb.Append(" order by name1 asc")
        vCmd.CommandText = (vSb.ToString())

        Dim result1 As New List(Of invIngredient)
        Dim orgState As ConnectionState = vCon.State
        Try
            If vCon.State = ConnectionState.Closed Then
                vCon.Open()
            End If
            qualifyParameterDBCommand(vCmd)

            dr = vCmd.ExecuteReader(CommandBehavior.Default)
            Do While dr.Read
                ' A new object per row is required here, since the list keeps references and
                ' reusing one instance would make every entry the same record.
                result = New invIngredient
                With result

                    .vID = dr("ID").ToString
                    .vCategory = dr("category").ToString
                    .vFamilyGroup = dr("familyGroup").ToString
                    .vName(0) = dr("name1").ToString
                    .vName(1) = dr("name2").ToString
                    .vQuantityPerBox = valDB(dr("quantityPerBox"), 0)
                    .vUnitCost = valDB(dr("unitCost"), 0)
                    .vUnitSellPrice = valDB(dr("unitSellPrice"), 0)
                    .vMinQty = valDB(dr("minQty"), 0)
                    .vExpectReceivedQt = valDB(dr("expectReceivedQt"), 0)
                    Try
                        .vUnitName = dr("unitName").ToString
                    Catch ex As Exception
                        'reserve value for new event not affect to existing data
                    End Try

                    Try
                        .vSychroTime = dr("lastUpdateTime")
                    Catch ex As Exception
                        'reserve value for new event not affect to existing data
                    End Try

                    Try
                        .vSychroTime = dr("sychroTime")
                    Catch ex As Exception
                        'reserve value for new event not affect to existing data
                    End Try

                    .vInStock = valDB(dr("inStock"), 0)
                    .vMarkUpPercentageInStock = valDB(dr("markUpPercentageInStock"), 0)
                    .vBoxUnitName = dr("boxUnitName").ToString
                    .vStoreID = dr("storeID").ToString
                    .vCaseCost = valDB(dr("caseCost"), 0)
                    .vStatus = valDB(dr("status"), 0)
                    .vMaxQty = valDB(dr("maxQty"), 0)
                    .vRoundToCaseInt = valDB(dr("roundToCaseInt"), 0)
                    .vParentIngredientItemID = dr("parentIngredientItemID").ToString
                    .vPredictedSalesQty = valDB(dr("predictedSalesQty"), 0)
                    .vIsUsePredicted = valDB(dr("isUsePredicted"), 0)

                End With

                ' Rows are added as they are read, so a failure partway through leaves the earlier
                ' rows in the list that is returned.
                result1.Add(result)
            Loop
            dr.Close()
        Catch ex As Exception
            result = New invIngredient
            displayError(ex, errorType.sql, True, "", True)
        Finally
            If orgState = ConnectionState.Closed Then vCon.Close()
        End Try
        Return result1

    End Function

    ''' <summary>
    ''' Inserts or updates depending on whether isInvIngredientExist finds the ID for that store. It
    ''' returns True only when the chosen add or update reports True; otherwise execution reaches
    ''' End Function and the Boolean default, False, is returned.
    ''' </summary>
    Function saveInvIngredient(initInvIngredient As invIngredient) As Boolean

        If isInvIngredientExist(initInvIngredient.vID, initInvIngredient.vStoreID) = False Then
            If addNewInvIngredientItem(initInvIngredient) = True Then Return True
        Else
            If updateInvIngredientItem(initInvIngredient) = True Then Return True
        End If

    End Function


    ''' <summary>
    ''' Returns True when any of the first eleven prices differs from the price at index 5, and
    ''' False when all eleven are equal. Example: eleven prices of 3.5 give False, and changing
    ''' index 2 to 4.0 gives True. The list must hold at least eleven entries or indexing throws.
    ''' </summary>
    Function isSelectItemSize(initDishPriceArrayList As List(Of Double)) As Boolean

        Dim vRefPrice As Double = 0

        vRefPrice = initDishPriceArrayList(5)

        ' Index 5 is compared with itself as well, which is harmless since that comparison is
        ' always equal.
        For i = 0 To 10

            If vRefPrice <> initDishPriceArrayList(i) Then
                isSelectItemSize = True
                Exit Function
            End If

        Next

    End Function

    ''' <summary>
    ''' Inserts one allIngredientForInv row from the given itemIngredient, stamping lastUpdateTime
    ''' with the local current time. It returns True when the insert affected at least one row, and
    ''' False on zero rows or on an exception, which is also displayed.
    ''' </summary>
    Function addNewItemIngredient(ByVal initItemIngredient As itemIngredient) As Boolean
        Dim vCon As System.Data.Common.DbConnection
        Dim vCmd As System.Data.Common.DbCommand
        Dim vSb As New System.Text.StringBuilder()

        vCon = DBfactory.CreateConnection()

        vCon.ConnectionString = invConString
        vCmd = vCon.CreateCommand
        vCmd.CommandType = CommandType.Text
        vCmd.Connection = vCon

        vSb.AppendLine(" INSERT INTO [inventoryPos].[dbo].[allIngredientForInv]")
        vSb.AppendLine(" ([ID]")
        vSb.AppendLine(" ,[itemID]")
        vSb.AppendLine(" ,[ingredientItemID]")
        vSb.AppendLine(" ,[type]")
        vSb.AppendLine(" ,[size]")
        vSb.AppendLine(" ,[quantity],[storeID],[lastUpdateTime])")
        ' Eight markers match the eight columns, and the parameters below are added in that same
        ' column order.
        vSb.AppendLine(" VALUES (?,?,?,?,?,?,?,?)")

        With initItemIngredient
            cmdParameterAdd("@ID", DbType.String, .vID, vCmd)
            cmdParameterAdd("@itemID", DbType.String, .vItemID, vCmd)
            cmdParameterAdd("@ingredientItemID", DbType.String, .vIngredientItemID, vCmd)
            cmdParameterAdd("@type", DbType.Int32, .vType, vCmd)
            cmdParameterAdd("@size", DbType.Int32, .vSize, vCmd)
            cmdParameterAdd("@quantity", DbType.Double, .vQuantity, vCmd)
            cmdParameterAdd("@storeID", DbType.String, .vStoreID, vCmd)
            ' The time comes from DateTime.Now rather than from the object, so any vLastUpdateTime
            ' held by the caller is ignored.
            cmdParameterAdd("@lastUpdateTime", DbType.DateTime, DateTime.Now, vCmd)
        End With

        vCmd.CommandText = (vSb.ToString())

        Dim orgState As ConnectionState = vCon.State
        Try
            If vCon.State = ConnectionState.Closed Then
                vCon.Open()
            End If
            qualifyParameterDBCommand(vCmd)
            If vCmd.ExecuteNonQuery() = 0 Then
                addNewItemIngredient = False
            Else
                addNewItemIngredient = True
            End If

        Catch ex As Exception
            addNewItemIngredient = False
            displayError(ex, errorType.sql, True, "", True)
        Finally
            If orgState = ConnectionState.Closed Then vCon.Close()
        End Try
    End Function

    ''' <summary>
    ''' Updates the allIngredientForInv row with the given ID, overwriting every column and setting
    ''' lastUpdateTime to now. It returns True when at least one row changed.
    ''' </summary>
    Function updateItemIngredient(ByVal initItemIngredient As itemIngredient) As Boolean
        Dim vCon As System.Data.Common.DbConnection
        Dim vCmd As System.Data.Common.DbCommand
        Dim vSb As New System.Text.StringBuilder()

        vCon = DBfactory.CreateConnection()

        vCon.ConnectionString = invConString
        vCmd = vCon.CreateCommand
        vCmd.CommandType = CommandType.Text
        vCmd.Connection = vCon

        vSb.AppendLine(" UPDATE [inventoryPos].[dbo].[allIngredientForInv]")
        vSb.AppendLine(" SET [itemID] = ?")
        vSb.AppendLine(" ,[ingredientItemID] = ?")
        vSb.AppendLine(" ,[type] = ?")
        vSb.AppendLine(" ,[size] = ?")
        vSb.AppendLine(" ,[quantity] = ?")
        vSb.AppendLine(" ,[storeID] = ?")
        vSb.AppendLine(" ,[lastUpdateTime] = ?")
        vSb.AppendLine(" WHERE [ID] = ?")

        With initItemIngredient
            ' Parameters follow the order of the markers: the seven SET values first, then the
            ' WHERE ID, then the optional store filter.
            cmdParameterAdd("@itemID", DbType.String, .vItemID, vCmd)
            cmdParameterAdd("@ingredientItemID", DbType.String, .vIngredientItemID, vCmd)
            cmdParameterAdd("@type", DbType.Int32, .vType, vCmd)
            cmdParameterAdd("@size", DbType.Int32, .vSize, vCmd)
            cmdParameterAdd("@quantity", DbType.Double, .vQuantity, vCmd)
            cmdParameterAdd("@storeID", DbType.String, .vStoreID, vCmd)
            cmdParameterAdd("@lastUpdateTime", DbType.DateTime, DateTime.Now, vCmd)
            cmdParameterAdd("@ID", DbType.String, .vID, vCmd)

            ' With a store ID, the same value is both assigned and required, so the update hits
            ' only a row that already belongs to that store. With an empty store ID there is no
            ' store filter and storeID is overwritten with the empty string.
            If initItemIngredient.vStoreID <> "" Then
                vSb.AppendLine(" and storeID = ?")
                ' A distinct name keeps this second store parameter from clashing with the
                ' @storeID already added for the SET clause.
                cmdParameterAdd("@storeID1", DbType.String, .vStoreID, vCmd)
            End If

        End With

        vCmd.CommandText = (vSb.ToString())

        Dim orgState As ConnectionState = vCon.State
        Try
            If vCon.State = ConnectionState.Closed Then
                vCon.Open()
            End If
            qualifyParameterDBCommand(vCmd)
            If vCmd.ExecuteNonQuery() = 0 Then
                updateItemIngredient = False
            Else
                updateItemIngredient = True
            End If

        Catch ex As Exception
            updateItemIngredient = False
            displayError(ex, errorType.sql, True, "", True)
        Finally
            If orgState = ConnectionState.Closed Then vCon.Close()
        End Try
    End Function

    ''' <summary>
    ''' Deletes the allIngredientForInv row with the given ID, optionally only when it belongs to
    ''' the given store. It returns False when no row matched, so a False here does not necessarily
    ''' mean an error occurred.
    ''' </summary>
    Function deleteItemIngredient(initID As String, Optional initStoreID As String = "") As Boolean

        Dim vCon As System.Data.Common.DbConnection
        Dim vCmd As System.Data.Common.DbCommand
        Dim vSb As New System.Text.StringBuilder()

        vCon = DBfactory.CreateConnection()

        vCon.ConnectionString = invConString
        vCmd = vCon.CreateCommand
        vCmd.CommandType = CommandType.Text
        vCmd.Connection = vCon

        vSb.AppendLine("DELETE FROM [inventoryPos].[dbo].[allIngredientForInv] WHERE ID = ?")
        cmdParameterAdd("@ID", DbType.String, initID, vCmd)

        If initStoreID <> "" Then
            vSb.AppendLine(" and storeID = ?")
            cmdParameterAdd("@storeID", DbType.String, initStoreID, vCmd)
        End If

        vCmd.CommandText = (vSb.ToString())

        Dim orgState As ConnectionState = vCon.State
        Try
            If vCon.State = ConnectionState.Closed Then
                vCon.Open()
            End If
            qualifyParameterDBCommand(vCmd)
            If vCmd.ExecuteNonQuery() = 0 Then
                deleteItemIngredient = False
            Else
                deleteItemIngredient = True
            End If

        Catch ex As Exception
            deleteItemIngredient = False
            displayError(ex, errorType.sql, True, "", True)
        Finally
            If orgState = ConnectionState.Closed Then vCon.Close()
        End Try

    End Function

    ''' <summary>
    ''' Deletes every allIngredientForInv row for one store. The parameter has no declared type, so
    ''' it is taken as Object and bound as a string.
    ''' </summary>
    Function deleteItemIngredientByStoreID(initStoreID) As Boolean

        Dim vCon As System.Data.Common.DbConnection
        Dim vCmd As System.Data.Common.DbCommand
        Dim vSb As New System.Text.StringBuilder()

        vCon = DBfactory.CreateConnection()

        vCon.ConnectionString = invConString
        vCmd = vCon.CreateCommand
        vCmd.CommandType = CommandType.Text
        vCmd.Connection = vCon

        vSb.AppendLine("DELETE FROM [inventoryPos].[dbo].[allIngredientForInv] WHERE storeID = ?")
        cmdParameterAdd("@storeID", DbType.String, initStoreID, vCmd)

        vCmd.CommandText = (vSb.ToString())

        Dim orgState As ConnectionState = vCon.State
        Try
            If vCon.State = ConnectionState.Closed Then
                vCon.Open()
            End If
            qualifyParameterDBCommand(vCmd)

            ' The affected row count is ignored, so the method returns True even when the store
            ' had no rows; it returns False only when an exception occurs.
            vCmd.ExecuteNonQuery()

            deleteItemIngredientByStoreID = True


        Catch ex As Exception
            deleteItemIngredientByStoreID = False
            displayError(ex, errorType.sql, True, "", True)
        Finally
            If orgState = ConnectionState.Closed Then vCon.Close()
        End Try

    End Function

    ''' <summary>
    ''' Reports whether an allIngredientForInv row exists, matched either by ingredientItemID or by
    ''' ID, optionally within one store. The return value starts as the Boolean default, False, and
    ''' becomes True only if a row is read, so both "not found" and a failed query return False.
    ''' </summary>
    Function isItemIngredientExist(ByVal initID As String, Optional ByVal initIngredientItemID As String = "", Optional ByVal initStoreID As String = "") As Boolean
        Dim vCon As System.Data.Common.DbConnection
        Dim vCmd As System.Data.Common.DbCommand
        Dim dr As System.Data.Common.DbDataReader
        Dim result As New inventoryItem

        vCon = DBfactory.CreateConnection()

        vCon.ConnectionString = invConString
        vCmd = vCon.CreateCommand
        vCmd.CommandType = CommandType.Text
        vCmd.Connection = vCon

        Dim vSb As New System.Text.StringBuilder()
        ' When an ingredient item ID is supplied it takes priority, and initID is then ignored
        ' entirely.
        If initIngredientItemID <> "" Then
            vSb.Append("SELECT ID FROM [inventoryPos].[dbo].[allIngredientForInv] where ingredientItemID = ? ")
            cmdParameterAdd("@ingredientItemID", DbType.String, initIngredientItemID, vCmd)
        Else
            vSb.Append("SELECT ID FROM [inventoryPos].[dbo].[allIngredientForInv] where ID = ? ")
            cmdParameterAdd("@ID", DbType.String, initID, vCmd)
        End If

        If initStoreID <> "" Then
            vSb.Append(" and storeID = ? ")
            cmdParameterAdd("@storeID", DbType.String, initStoreID, vCmd)
        End If
        vCmd.CommandText = (vSb.ToString())

        Dim orgState As ConnectionState = vCon.State
        Try
            If vCon.State = ConnectionState.Closed Then
                vCon.Open()
            End If

            qualifyParameterDBCommand(vCmd)

            dr = vCmd.ExecuteReader(CommandBehavior.Default)
            ' Any single row is enough; further rows just set True again.
            Do While dr.Read
                isItemIngredientExist = True
            Loop
            dr.Close()
        Catch ex As Exception
            result = New inventoryItem
            displayError(ex, errorType.sql, True, "", True)
        Finally
            If orgState = ConnectionState.Closed Then vCon.Close()
        End Try
    End Function

    ''' <summary>
    ''' Loads one allIngredientForInv row by ID into an itemIngredient. A missing ID, or an error,
    ''' yields a freshly constructed object, and if several rows share the ID the last one read is
    ''' kept.
    ''' </summary>
    Function getItemIngredient(initID As String) As itemIngredient
        Dim vCon As System.Data.Common.DbConnection
        Dim vCmd As System.Data.Common.DbCommand
        Dim dr As System.Data.Common.DbDataReader
        Dim result As New itemIngredient

        vCon = DBfactory.CreateConnection()

        vCon.ConnectionString = invConString
        vCmd = vCon.CreateCommand
        vCmd.CommandType = CommandType.Text
        vCmd.Connection = vCon

        vCmd.CommandText = ("SELECT * FROM [inventoryPos].[dbo].[allIngredientForInv] where ID = ?")
        cmdParameterAdd("@ID", DbType.String, initID, vCmd)

        Dim orgState As ConnectionState = vCon.State
        Try
            If vCon.State = ConnectionState.Closed Then
                vCon.Open()
            End If

            qualifyParameterDBCommand(vCmd)

            dr = vCmd.ExecuteReader(CommandBehavior.Default)
            Do While dr.Read
                With result
                    .vID = dr("ID").ToString
                    .vItemID = dr("itemID").ToString
                    .vIngredientItemID = dr("ingredientItemID").ToString
                    .vType = valDB(dr("type"), 0)
                    .vSize = valDB(dr("size"), 0)
                    .vQuantity = valDB(dr("quantity"), 0)
                    .vStoreID = dr("storeID").ToString
                    ' lastUpdateTime is read without conversion, so a missing column or a value
                    ' that cannot be assigned is caught and the field keeps its default.
                    Try
                        .vLastUpdateTime = dr("lastUpdateTime")
                    Catch ex As Exception
                        'reserve value for new event not affect to existing data
                    End Try
                End With
            Loop
            dr.Close()
        Catch ex As Exception
            result = New itemIngredient
            displayError(ex, errorType.sql, True, "", True)
        Finally
            If orgState = ConnectionState.Closed Then vCon.Close()
        End Try
        Return result
    End Function

    ''' <summary>
    ''' Lists the ingredients that make up an item of a given food type and size by joining its
    ''' allIngredientForInv rows to invIngredient for names and cost, with both cost and quantity
    ''' multiplied by initQuantity. A non-empty initConString replaces the usual connection string,
    ''' and errors are shown only when initIsShowMsg is True. On failure an empty list is returned.
    ''' </summary>
    Function getItemRelateIngredient(ByVal initItemID As String, ByVal initType As foodType, ByVal initSize As Integer, Optional ByVal initQuantity As Double = 1, Optional ByVal initStoreID As String = "", Optional ByVal initConString As String = "", Optional ByVal initIsShowMsg As Boolean = False) As List(Of invIngredient)
        Dim vCon As System.Data.Common.DbConnection
        Dim vCmd As System.Data.Common.DbCommand
        Dim dr As System.Data.Common.DbDataReader
        Dim result As invIngredient
        Dim result1 As List(Of invIngredient)
        Dim vConStr As String = ""

        If initConString <> "" Then
            vConStr = initConString
        Else
            vConStr = invConString
        End If


        vCon = DBfactory.CreateConnection()

        vCon.ConnectionString = vConStr
        vCmd = vCon.CreateCommand
        vCmd.CommandType = CommandType.Text
        vCmd.Connection = vCon
        ' The command timeout is set to 360 seconds, longer than the provider default, presumably
        ' to give this join time to finish.
        vCmd.CommandTimeout = 360

        result = New invIngredient
        result1 = New List(Of invIngredient)
        Dim vSb As New System.Text.StringBuilder()
        vSb.Append("SELECT itemIngred.ID ,invIngred.name1,invIngred.name2,invIngred.unitCost,itemIngred.quantity,itemIngred.ingredientItemID,[parentIngredientItemID]")
        vSb.Append(" FROM [inventoryPos].[dbo].[allIngredientForInv] as itemIngred")
        vSb.Append("  inner join  [inventoryPos].[dbo].[invIngredient] as invIngred")
        vSb.Append("  on itemIngred.ingredientItemID =invIngred.ID")
        ' The three markers are bound in the order type, size, itemID; the foodType enum is bound
        ' as its Int32 value.
        vSb.Append("  where type = ? and size = ? and itemID = ?")
        cmdParameterAdd("@type", DbType.Int32, initType, vCmd)
        cmdParameterAdd("@size", DbType.Int32, initSize, vCmd)
        cmdParameterAdd("@itemID", DbType.String, initItemID, vCmd)

        ' The store filter applies to the link table's storeID, not to the ingredient table's own
        ' storeID.
        If initStoreID <> "" Then
            vSb.Append("  and itemIngred.storeID = ? ")
            cmdParameterAdd("@storeID", DbType.String, initStoreID, vCmd)
        End If

        vCmd.CommandText = (vSb.ToString())

        Dim orgState As ConnectionState = vCon.State
        Try
            If vCon.State = ConnectionState.Closed Then
                vCon.Open()
            End If

            qualifyParameterDBCommand(vCmd)

            dr = vCmd.ExecuteReader(CommandBehavior.Default)
            Do While dr.Read
                result = New invIngredient
                ' vID holds the link row's ID, while the ingredient's own ID is carried in
                ' vIngredientItemID.
                result.vID = dr("ID").ToString
                With result
                    .vName(0) = dr("name1").ToString
                    .vName(1) = dr("name2").ToString
                    ' Both values are scaled by the requested quantity of the item. Example:
                    ' unitCost 2 and quantity 0.25 with initQuantity 4 give vUnitCost 8 and
                    ' vQuantity 1. The cost is not multiplied by the recipe quantity here.
                    .vUnitCost = valDB(dr("unitCost"), 0) * initQuantity
                    .vQuantity = valDB(dr("quantity"), 0) * initQuantity
                    .vIngredientItemID = dr("ingredientItemID").ToString
                    .vParentIngredientItemID = dr("parentIngredientItemID").ToString
                End With

                result1.Add(result)

            Loop
            dr.Close()
        Catch ex As Exception
            ' Rows read before the failure are dropped, so the caller gets either the complete
            ' list or an empty one.
            result1 = New List(Of invIngredient)
            displayError(ex, errorType.sql, initIsShowMsg, "", initIsShowMsg)
        Finally
            If orgState = ConnectionState.Closed Then vCon.Close()
        End Try

        Return result1

    End Function

End Class

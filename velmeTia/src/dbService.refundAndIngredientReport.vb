' Reads and writes refund, closed-out, ingredient-stock and ingredient-report rows for the
' dbService partial class. By default, refund and closed-out work uses trnConString and inventory
' work uses invConString. The query methods share one pattern. Each creates its own connection
' from DBfactory and builds SQL text with positional ? placeholders, which it fills through
' cmdParameterAdd in placeholder order. It then calls qualifyParameterDBCommand and executes the
' command. It closes the connection in Finally only if the connection started closed. Failures are
' caught and turned into an empty list, False, or a count of -1 rather than thrown. The
' tempIngredientReport table is filled one row at a time by addTempInvIngredientReport, read back
' through a join in getIngredientExpectInventorNeedReport, and cleared by the delete methods.
Imports System.Text
Imports Newtonsoft.Json
Imports System.Data
Imports System.Data.SqlTypes
Imports System.Collections.Generic


Partial Public Class dbService
#Region "refund"

    ''' <summary>
    ''' Returns refund rows whose refundTime lies within both bounds, ordered oldest first. The
    ''' employee filter applies only for a non-empty initEmpID, the terminal filter only for
    ''' initTerminalNo of 0 or more, and initConString replaces trnConString only when non-empty.
    ''' </summary>
    Public Function getAllRefund(ByVal initStartTime As Date, ByVal initStopTime As Date, Optional ByVal initEmpID As String = "",
                           Optional ByVal initTerminalNo As Integer = -1,
                           Optional ByVal initSqlClause As String = "",
                          Optional ByVal initConString As String = "") _
        As List(Of refund)

        Dim vConString As String
        vConString = trnConString
        If initConString <> "" Then vConString = initConString

        Dim connection As Common.DbConnection = DBfactory.CreateConnection
        connection.ConnectionString = vConString
        Dim command As Common.DbCommand = connection.CreateCommand

        Dim myReader As Common.DbDataReader
        Dim sqlStr As StringBuilder = New StringBuilder
        Dim itemData1 As refund = New refund
        Dim ItemList As List(Of refund) = New List(Of refund)

        '*3 set up for empty
        command.Connection = connection
        command.CommandType = CommandType.Text

        ' BETWEEN includes both ends, so a refund stamped exactly at initStopTime is returned.
        sqlStr.Append("SELECT * FROM [transactionPos].[dbo].[refund] " &
                      "WHERE refundTime between ? and ?")
        ' The placeholders are unnamed, so values bind by position, not by the "@" names. The two
        ' times must be added first, then refundBy, then terminal, matching the order in which
        ' their "?" markers are appended.
        Call cmdParameterAdd("@refundTime", DbType.DateTime, initStartTime, command)
        Call cmdParameterAdd("@refundTime1", DbType.DateTime, initStopTime, command)
        If initEmpID <> "" Then
            sqlStr.Append(" and refundBy = ? ")
            Call cmdParameterAdd("@refundBy", DbType.String, initEmpID, command)
        End If
        If initTerminalNo > -1 Then
            sqlStr.Append(" and terminal = ? ")
            Call cmdParameterAdd("@terminal", DbType.Int32, initTerminalNo, command)
        End If

        ' initSqlClause is appended as-is after " and ", so it must be a complete SQL condition
        ' that needs no parameters of its own. Any "?" inside it would shift the positional
        ' binding.
        If initSqlClause <> "" Then
            sqlStr.Append(" and " & initSqlClause)
        End If
        sqlStr.Append("  order by refundTime ASC")
        command.CommandText = sqlStr.ToString

        ' The connection was created just above and so starts Closed, which means the Finally
        ' block always closes it.
        Dim previousConnectionState = connection.State
        Try
            If connection.State = ConnectionState.Closed Then connection.Open()
            Call qualifyParameterDBCommand(command)
            myReader = command.ExecuteReader(CommandBehavior.Default)

            While myReader.Read
                ' A fresh refund object is created per row, so each list entry is independent.
                itemData1 = New refund
                itemData1.vID = myReader.Item("ID").ToString
                itemData1.vCategory = myReader.Item("category").ToString
                itemData1.vItemDescription = myReader.Item("ItemDescription").ToString
                itemData1.vRefundTo = myReader.Item("refundTo").ToString
                itemData1.vRefundAmount = valDB(myReader.Item("refundAmount"), 0)
                ' Times are stored as their string form, not as Date values.
                itemData1.vRefundTime = myReader.Item("refundTime").ToString
                itemData1.vRefundBy = myReader.Item("refundBy").ToString
                itemData1.vTerminal = valDB(myReader.Item("terminal"), 0)
                itemData1.vPaymentType = myReader.Item("paymentType").ToString
                itemData1.vStoreID = myReader.Item("storeID").ToString
                itemData1.vLastUpdateTime = myReader.Item("lastUpdateTime").ToString

                ItemList.Add(itemData1)
            End While

            myReader.Close()

        Catch ex As Exception
            ' On any failure the partly filled list is discarded, so callers get either every
            ' matching row or none.
            ItemList = New List(Of refund)
            displayError(ex, defineVariable.errorType.application, True, "", True)
        Finally
            If previousConnectionState = ConnectionState.Closed Then connection.Close()
        End Try

        Return ItemList

    End Function
    ''' <summary>
    ''' Returns one returnData with vCount rows and vTotal refundAmount over the same filters as
    ''' getAllRefund, always against trnConString. vCount = -1 marks a failed query, which keeps it
    ''' distinct from a real count of 0.
    ''' </summary>
    Public Function getTotalRefund(ByVal initStartTime As Date, ByVal initStopTime As Date, Optional ByVal initEmpID As String = "",
                          Optional ByVal initTerminalNo As Integer = -1,
                          Optional ByVal initSqlClause As String = "") _
        As returnData

        Dim connection As Common.DbConnection = DBfactory.CreateConnection
        connection.ConnectionString = trnConString
        Dim command As Common.DbCommand = connection.CreateCommand

        Dim myReader As Common.DbDataReader
        Dim sqlStr As StringBuilder = New StringBuilder
        Dim itemData1 As refund = New refund
        Dim ItemList As List(Of returnData) = New List(Of returnData)
        Dim itemDataX As returnData = New returnData

        '*3 set up for empty
        command.Connection = connection
        command.CommandType = CommandType.Text

        ' An aggregate with no GROUP BY always yields exactly one row, even when nothing matches.
        ' In that case count(*) is 0 and sum(refundAmount) is NULL, and both are passed through
        ' valDB with 0.
        sqlStr.Append("SELECT count(*) as CountA, sum(refundAmount) as refundAmount FROM [transactionPos].[dbo].[refund] " &
                      "WHERE refundTime between ? and ?")
        Call cmdParameterAdd("@refundTime", DbType.DateTime, initStartTime, command)
        Call cmdParameterAdd("@refundTime1", DbType.DateTime, initStopTime, command)
        If initEmpID <> "" Then
            sqlStr.Append(" and refundBy = ? ")
            Call cmdParameterAdd("@refundBy", DbType.String, initEmpID, command)
        End If
        If initTerminalNo > -1 Then
            sqlStr.Append(" and terminal = ? ")
            Call cmdParameterAdd("@terminal", DbType.Int32, initTerminalNo, command)
        End If

        If initSqlClause <> "" Then
            sqlStr.Append(" and " & initSqlClause)
        End If
        ' No ORDER BY is appended here, since ordering has no effect on a single aggregate row.
        command.CommandText = sqlStr.ToString

        Dim previousConnectionState = connection.State
        Try
            If connection.State = ConnectionState.Closed Then connection.Open()
            Call qualifyParameterDBCommand(command)
            myReader = command.ExecuteReader(CommandBehavior.Default)

            While myReader.Read
                itemDataX = New returnData
                itemDataX.vTotal = valDB(myReader.Item("refundAmount"), 0)
                itemDataX.vCount = valDB(myReader.Item("CountA"), 0)
            End While

            myReader.Close()

        Catch ex As Exception
            itemDataX = New returnData
            ' Set after the reset so a caller can tell an error apart from an empty period.
            itemDataX.vCount = -1
            displayError(ex, defineVariable.errorType.application, True, "", True)

        Finally
            If previousConnectionState = ConnectionState.Closed Then connection.Close()
        End Try

        Return itemDataX

    End Function

    ''' <summary>
    ''' Reports whether a connection to initConnectionString can be opened. True means Open
    ''' succeeded. Any exception, including a malformed connection string, gives False.
    ''' </summary>
    Public Function isConnectToDB(ByVal initConnectionString As String) As Boolean

        Dim isError As Boolean = True

        Dim connection As Common.DbConnection = DBfactory.CreateConnection
        connection.ConnectionString = initConnectionString

        Dim command As Common.DbCommand = connection.CreateCommand
        Dim sqlStr As StringBuilder = New StringBuilder
        Dim itemDataX As New storeInfo
        Dim sqlStatement As String = ""

        command.CommandType = CommandType.Text
        command.Connection = connection
        command.CommandTimeout = 1


        sqlStatement = sqlStr.ToString
        command.CommandText = sqlStatement

        Dim previousConnectionState = connection.State
        Try
            ' The result depends only on opening the connection. The command built above is never
            ' executed.
            If connection.State = ConnectionState.Closed Then connection.Open()

            isError = False
        Catch ex As Exception
            isError = True
        Finally
            If previousConnectionState = ConnectionState.Closed Then connection.Close()
        End Try
        If isError = True Then
            Return False
        Else
            Return True
        End If

    End Function

    ''' <summary>
    ''' Deletes every closedOut row whose startTime is earlier than initBeforeStopTime, inside a
    ''' transaction on trnConString. A row stamped exactly at the cutoff is kept because the
    ''' comparison is strict.
    ''' </summary>
    Public Function clearCloseOutDB(ByVal initBeforeStopTime As DateTime) As Boolean

        Dim connection As Common.DbConnection = DBfactory.CreateConnection
        connection.ConnectionString = trnConString
        Dim command As Common.DbCommand = connection.CreateCommand
        Dim tran As Common.DbTransaction


        Dim sqlStr As StringBuilder = New StringBuilder

        command.Connection = connection
        command.CommandType = CommandType.Text
        ' A CommandTimeout of 0 means ADO.NET waits without limit, so a large purge cannot time
        ' out.
        command.CommandTimeout = 0

        Dim previousConnectionState = connection.State
        ' Opening the connection and beginning the transaction happen before the Try, so an
        ' exception from either reaches the caller instead of returning False.
        If connection.State = ConnectionState.Closed Then connection.Open()
        tran = connection.BeginTransaction()
        command.Transaction = tran

        Try
            command.Parameters.Clear()
            sqlStr = New StringBuilder
            sqlStr.Append("DELETE FROM [transactionPos].[dbo].[closedOut] WHERE startTime < ?")
            Call cmdParameterAdd("@startTime", DbType.DateTime, initBeforeStopTime, command)
            command.CommandText = sqlStr.ToString
            Call qualifyParameterDBCommand(command)
            command.ExecuteNonQuery()

            ' The Return inside Try still runs the Finally block, so the connection is closed
            ' after the commit.
            tran.Commit()
            Return True

        Catch ex As Exception
            ' The rollback undoes the delete before the error is shown with the sql error type.
            tran.Rollback()
            displayError(ex, defineVariable.errorType.sql, True, "", True)
            Return False
        Finally
            If previousConnectionState = ConnectionState.Closed Then connection.Close()
        End Try

    End Function
#End Region
#Region "inventory"
#Region "ingredientTransfer"

    ''' <summary>
    ''' Subtracts initQuanity from the ingredient's inStock and adds it to currentQtyUse in one
    ''' UPDATE. For example, inStock 10, currentQtyUse NULL and quantity 2.5 give inStock 7.5 and
    ''' currentQtyUse 2.5, while a negative quantity reverses the movement. Returns False when no
    ''' row matches the ID (and store, if given) or on error.
    ''' </summary>
    Public Function updateIngredientInventoryDB(ByVal initID As String, ByVal initQuanity As Double, Optional ByVal initStoreID As String = "", Optional ByVal initConString As String = "", Optional ByVal initIsShowMsg As Boolean = False) As Boolean

        Dim initvConString As String = ""

        ' An empty initConString falls back to invConString.
        If initConString <> "" Then
            initvConString = initConString
        Else
            initvConString = invConString
        End If

        Dim connection As Common.DbConnection = DBfactory.CreateConnection
        connection.ConnectionString = initvConString
        Dim command As Common.DbCommand = connection.CreateCommand

        Dim sqlStr As StringBuilder = New StringBuilder

        '*3 set up for empty

        command.CommandTimeout = 360
        command.Connection = connection
        command.CommandType = CommandType.Text


        ' The quantity is bound twice, once per placeholder. isnull makes a NULL currentQtyUse
        ' count as 0, but inStock has no such guard, so a NULL inStock stays NULL under SQL
        ' arithmetic.
        sqlStr.Append("UPDATE [inventoryPos].[dbo].[invIngredient] SET [inStock] = [inStock] - ?, currentQtyUse= isnull(currentQtyUse,0) + ?  WHERE ID = ?")
        Call cmdParameterAdd("@inStock", DbType.Double, initQuanity, command)
        Call cmdParameterAdd("@currentQtyUse", DbType.Double, initQuanity, command)

        Call cmdParameterAdd("@ID", DbType.String, initID, command)

        ' The store condition is appended after "WHERE ID = ?", so its value must be added after
        ' @ID to keep the positional order.
        If initStoreID <> "" Then
            sqlStr.Append("  and storeID = ? ")
            Call cmdParameterAdd("@storeID", DbType.String, initStoreID, command)
        End If

        command.CommandText = sqlStr.ToString
        Dim previousConnectionState = connection.State
        Try
            If connection.State = ConnectionState.Closed Then connection.Open()


            Call qualifyParameterDBCommand(command)
            ' ExecuteNonQuery returns the affected row count, so 0 means no matching ingredient
            ' row was found.
            If command.ExecuteNonQuery = 0 Then
                Return False
            End If
            Return True

        Catch ex As Exception
            ' Errors are shown only when initIsShowMsg is True, which is False by default.
            displayError(ex, defineVariable.errorType.sql, initIsShowMsg, "", True)
            Return False
        Finally
            If previousConnectionState = ConnectionState.Closed Then connection.Close()
        End Try


    End Function


#End Region
#Region "tempIngredientReport"


    ''' <summary>
    ''' Inserts one tempIngredientReport row from an invIngredient, recording its quantity and unit
    ''' cost under a fresh ID from buildNewID("d", ""). The row is tagged with the ingredient's vID
    ''' and vStoreID. Returns False without any message when nothing is inserted or an error occurs.
    ''' </summary>
    Public Function addTempInvIngredientReport(ByVal initIngredient As invIngredient) As Boolean
        Dim sqlStr As StringBuilder = New StringBuilder
        Dim connection As Common.DbConnection = DBfactory.CreateConnection
        connection.ConnectionString = invConString
        Dim command As Common.DbCommand = connection.CreateCommand
        '*3 set up for empty

        command.CommandType = CommandType.Text
        command.Connection = connection

        ' Nine columns and nine placeholders. The cmdParameterAdd calls below must stay in this
        ' column order.
        sqlStr.AppendLine(" INSERT INTO [inventoryPos].[dbo].[tempIngredientReport]")
        sqlStr.AppendLine(" ([ID]")
        sqlStr.AppendLine(" ,[ingredientItemID]")
        sqlStr.AppendLine(" ,[saleQt]")
        sqlStr.AppendLine(" ,[saleTotalCost]")
        sqlStr.AppendLine(" ,[saleUnitCost]")
        sqlStr.AppendLine(" ,[saleDay]")
        sqlStr.AppendLine(" ,[timeCreated],[storeID],[lastUpdateTime])")
        sqlStr.AppendLine(" VALUES (?,?,?,?,?,?,?,?,?)")

        With initIngredient
            Call cmdParameterAdd("@ID", DbType.String, buildNewID("d", ""), command)
            Call cmdParameterAdd("@ingredientItemID", DbType.String, .vID, command)
            Call cmdParameterAdd("@saleQt", DbType.Double, .vQuantity, command)
            ' The total cost is derived here rather than read from the ingredient. For example, a
            ' quantity of 4 at a unit cost of 1.25 stores 5.
            Call cmdParameterAdd("@saleTotalCost", DbType.Double, .vQuantity * .vUnitCost, command)
            Call cmdParameterAdd("@saleUnitCost", DbType.Double, .vUnitCost, command)

            ' saleDay, timeCreated and lastUpdateTime each take their own Date.Now, so they can
            ' differ by the time between the three calls.
            Call cmdParameterAdd("@saleDay", DbType.DateTime, Date.Now, command)
            Call cmdParameterAdd("@timeCreated", DbType.DateTime, Date.Now, command)
            Call cmdParameterAdd("@storeID", DbType.String, .vStoreID, command)
            Call cmdParameterAdd("@lastUpdateTime", DbType.DateTime, Date.Now, command)

        End With

        command.CommandText = sqlStr.ToString
        Dim previousConnectionState = connection.State
        Try
            If connection.State = ConnectionState.Closed Then connection.Open()
            Call qualifyParameterDBCommand(command)
            If command.ExecuteNonQuery = 0 Then
                Return False
            End If
            Return True
        Catch ex As Exception
            Return False
        Finally
            If previousConnectionState = ConnectionState.Closed Then connection.Close()
        End Try

    End Function


    ''' <summary>
    ''' Clears tempIngredientReport for one store, or every row when initStoreID is empty. Returns
    ''' True even when nothing was deleted, so the result indicates only that the statement ran
    ''' without error.
    ''' </summary>
    Public Function deleteAllTempInvIngredientReport(Optional ByVal initStoreID As String = "") As Boolean
        Dim sqlStr As StringBuilder = New StringBuilder
        Dim connection As Common.DbConnection = DBfactory.CreateConnection
        connection.ConnectionString = invConString
        Dim command As Common.DbCommand = connection.CreateCommand
        '*3 set up for empty

        command.CommandType = CommandType.Text
        command.Connection = connection

        sqlStr.AppendLine("DELETE FROM [inventoryPos].[dbo].[tempIngredientReport]")
        If initStoreID <> "" Then
            sqlStr.AppendLine(" where storeID = ?")
            ' The "@ID" name is irrelevant because binding is positional. This single value fills
            ' the storeID placeholder.
            Call cmdParameterAdd("@ID", DbType.String, initStoreID, command)
        End If

        command.CommandText = sqlStr.ToString
        Dim previousConnectionState = connection.State
        Try
            If connection.State = ConnectionState.Closed Then connection.Open()
            Call qualifyParameterDBCommand(command)
            command.ExecuteNonQuery()

            Return True

        Catch ex As Exception
            displayError(ex, defineVariable.errorType.sql, True, "", True)
            Return False
        Finally
            If previousConnectionState = ConnectionState.Closed Then connection.Close()
        End Try

    End Function
    ''' <summary>
    ''' Deletes the tempIngredientReport row with initID, further limited to initStoreID when one is
    ''' given. Unlike deleteAllTempInvIngredientReport, it returns False when no row matched.
    ''' </summary>
    Public Function deleteTempInvIngredientReport(ByVal initID As String, Optional ByVal initStoreID As String = "") As Boolean
        Dim sqlStr As StringBuilder = New StringBuilder
        Dim connection As Common.DbConnection = DBfactory.CreateConnection
        connection.ConnectionString = invConString
        Dim command As Common.DbCommand = connection.CreateCommand
        '*3 set up for empty

        command.CommandType = CommandType.Text
        command.Connection = connection

        sqlStr.AppendLine("DELETE FROM [inventoryPos].[dbo].[tempIngredientReport] where ID = ?")
        Call cmdParameterAdd("@ID", DbType.String, initID, command)

        If initStoreID <> "" Then
            sqlStr.AppendLine(" and storeID = ?")
            Call cmdParameterAdd("@storeID", DbType.String, initStoreID, command)
        End If

        command.CommandText = sqlStr.ToString
        Dim previousConnectionState = connection.State
        Try
            If connection.State = ConnectionState.Closed Then connection.Open()
            Call qualifyParameterDBCommand(command)
            If command.ExecuteNonQuery = 0 Then
                Return False
            End If
            Return True
        Catch ex As Exception
            displayError(ex, defineVariable.errorType.sql, True, "", True)
            Return False
        Finally
            If previousConnectionState = ConnectionState.Closed Then connection.Close()
        End Try

    End Function


#End Region
#End Region
#Region "common"
#Region "report"


    ''' <summary>
    ''' Lists every inventory ingredient, sorted by name1, together with any sale quantity staged in
    ''' tempIngredientReport. The store filter applies to the ingredient's own storeID. Any failure
    ''' returns an empty list without showing an error.
    ''' </summary>
    Public Function getIngredientExpectInventorNeedReport(Optional ByVal initStoreID As String = "", Optional ByVal initConString As String = "") As List(Of invIngredient)
        Dim vConString As String
        vConString = invConString
        If initConString <> "" Then vConString = initConString

        Dim connection As Common.DbConnection = DBfactory.CreateConnection
        connection.ConnectionString = vConString
        Dim command As Common.DbCommand = connection.CreateCommand

        Dim myReader As Common.DbDataReader
        Dim sqlStr As StringBuilder = New StringBuilder
        Dim ItemList As List(Of invIngredient) = New List(Of invIngredient)
        Dim itemData1 As returnData = New returnData
        Dim itemDataX As invIngredient = New invIngredient

        '*3 set up for empty
        command.Connection = connection
        command.CommandType = CommandType.Text
        command.CommandTimeout = 60

        sqlStr.AppendLine(" SELECT tempIngred.ID, invIngredient.name1, invIngredient.name2,tempIngred.[saleQt],markUpPercentageInStock,inStock,minQty,quantityPerBox")
        sqlStr.AppendLine(" ,boxUnitName,unitName,invIngredient.ID as invID,invIngredient.roundToCaseInt as roundToCaseInt,tempIngred.storeID ,[parentIngredientItemID],[predictedSalesQty],[isUsePredicted]")
        sqlStr.AppendLine("   FROM [inventoryPos].[dbo].[invIngredient]")
        ' The LEFT JOIN keeps ingredients that have no staged row. An ingredient with several
        ' staged rows appears once per row.
        sqlStr.AppendLine("   left join [inventoryPos].[dbo].[tempIngredientReport] as tempIngred on tempIngred.ingredientItemID = invIngredient.ID")
        If initStoreID <> "" Then
            sqlStr.AppendLine(" where invIngredient.storeID = ?")
            Call cmdParameterAdd("@ID", DbType.String, initStoreID, command)
        End If

        sqlStr.AppendLine(" order by invIngredient.name1 ASC")
        command.CommandText = sqlStr.ToString

        Dim previousConnectionState = connection.State
        Try
            If connection.State = ConnectionState.Closed Then connection.Open()
            Call qualifyParameterDBCommand(command)
            myReader = command.ExecuteReader(CommandBehavior.Default)

            While myReader.Read
                itemDataX = New invIngredient
                With itemDataX
                    ' vID comes from the staged row and vIngredientItemID from the ingredient
                    ' itself. For an ingredient without a staged row, vID and vStoreID read DBNull
                    ' and so become empty strings through ToString.
                    .vID = myReader.Item("ID").ToString
                    .vName(0) = myReader.Item("name1").ToString
                    .vName(1) = myReader.Item("name2").ToString
                    ' A missing staged row gives a NULL saleQt, which is treated as a quantity of
                    ' 0.
                    If IsDBNull(myReader.Item("saleQt")) Then
                        .vQuantity = 0
                    Else
                        .vQuantity = myReader.Item("saleQt")
                    End If


                    .vMinQty = valDB(myReader.Item("minQty"), 0)

                    ' The stock value passes through valDB with 0 and then myMathRound with 2
                    ' before the clamp below.
                    .vInStock = myMathRound(valDB(myReader.Item("inStock"), 0), 2)
                    .vMarkUpPercentageInStock = valDB(myReader.Item("markUpPercentageInStock"), 0)
                    .vQuantityPerBox = valDB(myReader.Item("quantityPerBox"), 0)
                    .vBoxUnitName = myReader.Item("boxUnitName").ToString
                    .vUnitName = myReader.Item("unitName").ToString
                    .vIngredientItemID = myReader.Item("invID").ToString
                    .vRoundToCaseInt = valDB(myReader.Item("roundToCaseInt"), 0)
                    .vStoreID = myReader.Item("storeID").ToString
                    ' When restaurant.vIsAutoRefillStockIn is set, negative stock is reported as
                    ' 0. For example, -3.5 becomes 0, while 4.2 is left unchanged.
                    If restaurant.vIsAutoRefillStockIn = True Then
                        If .vInStock < 0 Then
                            .vInStock = 0
                        End If
                    End If

                    .vParentIngredientItemID = myReader.Item("parentIngredientItemID").ToString
                    .vPredictedSalesQty = CDbl(valDB(myReader.Item("predictedSalesQty"), 0))
                    ' Any non-zero isUsePredicted value counts as True, and 0 counts as False.
                    .vIsUsePredicted = If((valDB(myReader.Item("isUsePredicted"), 0)) = 0, False, True)
                End With

                ItemList.Add(itemDataX)
            End While

            myReader.Close()

        Catch ex As Exception
            ItemList = New List(Of invIngredient)
        Finally
            If previousConnectionState = ConnectionState.Closed Then connection.Close()
        End Try

        Return ItemList

    End Function


    ''' <summary>
    ''' Returns at most five autoGenerateIngredientReport rows whose status is 0. With no ORDER BY,
    ''' the database decides which five are returned. Failures return an empty list silently.
    ''' </summary>
    Public Function getListUnSendAutoGenerateReport() As List(Of autoGeneratorReport)
        Dim connection As Common.DbConnection = DBfactory.CreateConnection
        connection.ConnectionString = invConString
        Dim command As Common.DbCommand = connection.CreateCommand
        Dim myReader As Common.DbDataReader
        Dim sqlStr As StringBuilder = New StringBuilder
        Dim ItemList As List(Of autoGeneratorReport) = New List(Of autoGeneratorReport)
        Dim itemData1 As autoGeneratorReport = New autoGeneratorReport

        command.Connection = connection
        command.CommandType = CommandType.Text
        command.CommandTimeout = 60

        sqlStr.AppendLine("SELECT Top 5 *  FROM [inventoryPos].[dbo].[autoGenerateIngredientReport] where status = ?")
        ' The status value 0 is bound as a parameter rather than written into the SQL text.
        Call cmdParameterAdd("@status", DbType.Int32, 0, command)

        command.CommandText = sqlStr.ToString

        Dim previousConnectionState = connection.State
        Try
            If connection.State = ConnectionState.Closed Then connection.Open()
            Call qualifyParameterDBCommand(command)
            myReader = command.ExecuteReader(CommandBehavior.Default)

            While myReader.Read
                itemData1 = New autoGeneratorReport
                itemData1.vID = myReader.Item("ID").ToString
                itemData1.vHtmlReport = myReader.Item("htmlReport").ToString
                ' createdTime, lastUpdateTime and sychroTime are assigned without conversion. A
                ' NULL in any of them fails the assignment, which the Catch turns into an empty
                ' list.
                itemData1.vCreatedTime = myReader.Item("createdTime")
                itemData1.vStoreID = myReader.Item("storeID").ToString
                itemData1.vLastUpdateTime = myReader.Item("lastUpdateTime")
                itemData1.vSychroTime = myReader.Item("sychroTime")
                itemData1.vType = valDB(myReader.Item("type"), 0)
                itemData1.vStatus = valDB(myReader.Item("status"), 0)
                itemData1.vSendEmailAddress = myReader.Item("sendEmailAddress").ToString
                itemData1.vEmailSubject = myReader.Item("emailSubject").ToString
                ItemList.Add(itemData1)
            End While

            myReader.Close()

        Catch ex As Exception
            ItemList = New List(Of autoGeneratorReport)
        Finally
            If previousConnectionState = ConnectionState.Closed Then connection.Close()
        End Try

        Return ItemList

    End Function
    ''' <summary>
    ''' Returns autoGenerateIngredientReport rows whose createdTime lies within both bounds, limited
    ''' to initNTop rows unless it is -1. Unlike the unsent query, errors here are shown before the
    ''' empty list is returned.
    ''' </summary>
    Public Function getListSendAutoGenerateReport(ByVal initStartTime As Date, ByVal initStopTime As Date, Optional ByVal initNTop As Integer = -1) As List(Of autoGeneratorReport)
        Dim connection As Common.DbConnection = DBfactory.CreateConnection
        connection.ConnectionString = invConString
        Dim command As Common.DbCommand = connection.CreateCommand
        Dim myReader As Common.DbDataReader
        Dim sqlStr As StringBuilder = New StringBuilder
        Dim ItemList As List(Of autoGeneratorReport) = New List(Of autoGeneratorReport)
        Dim itemData1 As autoGeneratorReport = New autoGeneratorReport
        Dim vTopX As String = ""

        command.Connection = connection
        command.CommandType = CommandType.Text
        command.CommandTimeout = 60

        ' Only -1 means no limit. Any other value is written into the SQL text, so 10 produces
        ' "SELECT Top 10 *" and 0 returns no rows.
        If initNTop = -1 Then
            vTopX = ""
        Else
            vTopX = "Top " & initNTop
        End If

        sqlStr.AppendLine("SELECT " & vTopX & " *  FROM [inventoryPos].[dbo].[autoGenerateIngredientReport] where createdTime between ? and ?")
        Call cmdParameterAdd("@createdTime", DbType.DateTime, initStartTime, command)
        Call cmdParameterAdd("@createdTime1", DbType.DateTime, initStopTime, command)

        command.CommandText = sqlStr.ToString

        Dim previousConnectionState = connection.State
        Try
            If connection.State = ConnectionState.Closed Then connection.Open()
            Call qualifyParameterDBCommand(command)
            myReader = command.ExecuteReader(CommandBehavior.Default)

            While myReader.Read
                itemData1 = New autoGeneratorReport
                itemData1.vID = myReader.Item("ID").ToString
                itemData1.vHtmlReport = myReader.Item("htmlReport").ToString
                itemData1.vCreatedTime = myReader.Item("createdTime")
                itemData1.vStoreID = myReader.Item("storeID").ToString
                itemData1.vLastUpdateTime = myReader.Item("lastUpdateTime")
                itemData1.vSychroTime = myReader.Item("sychroTime")
                itemData1.vType = valDB(myReader.Item("type"), 0)
                itemData1.vStatus = valDB(myReader.Item("status"), 0)
                itemData1.vSendEmailAddress = myReader.Item("sendEmailAddress").ToString
                itemData1.vEmailSubject = myReader.Item("emailSubject").ToString
                ItemList.Add(itemData1)
            End While

            myReader.Close()

        Catch ex As Exception
            ItemList = New List(Of autoGeneratorReport)
            displayError(ex, defineVariable.errorType.sql, True, "", True)
        Finally
            If previousConnectionState = ConnectionState.Closed Then connection.Close()
        End Try

        Return ItemList

    End Function
    ''' <summary>
    ''' Inserts an autoGenerateIngredientReport row exactly as given. The caller supplies the ID and
    ''' every time value. Returns False without any message when nothing is inserted or an error
    ''' occurs.
    ''' </summary>
    Public Function addAutoGeneratorReport(ByVal initAutoGeneratorReport As autoGeneratorReport) As Boolean
        Dim sqlStr As StringBuilder = New StringBuilder


        Dim connection As Common.DbConnection = DBfactory.CreateConnection
        connection.ConnectionString = invConString
        Dim command As Common.DbCommand = connection.CreateCommand
        '*3 set up for empty

        command.CommandType = CommandType.Text
        command.Connection = connection

        sqlStr.AppendLine(" INSERT INTO [inventoryPos].[dbo].[autoGenerateIngredientReport]")
        sqlStr.AppendLine(" ([ID]")
        sqlStr.AppendLine(" ,[htmlReport]")
        sqlStr.AppendLine(" ,[createdTime]")
        sqlStr.AppendLine(" ,[storeID]")
        sqlStr.AppendLine(" ,[lastUpdateTime]")
        sqlStr.AppendLine(" ,[sychroTime]")
        sqlStr.AppendLine(" ,[type],[status],[sendEmailAddress],[emailSubject])")
        ' Ten placeholders match the ten columns above, and the parameters below follow the same
        ' order.
        sqlStr.AppendLine(" VALUES (?,?,?,?,?,?,?,?,?,?)")

        With initAutoGeneratorReport
            Call cmdParameterAdd("@ID", DbType.String, .vID, command)
            Call cmdParameterAdd("@htmlReport", DbType.String, .vHtmlReport, command)
            Call cmdParameterAdd("@createdTime", DbType.DateTime, .vCreatedTime, command)
            Call cmdParameterAdd("@storeID", DbType.String, .vStoreID, command)
            Call cmdParameterAdd("@lastUpdateTime", DbType.DateTime, .vLastUpdateTime, command)
            Call cmdParameterAdd("@sychroTime", DbType.DateTime, .vSychroTime, command)
            Call cmdParameterAdd("@type", DbType.Int32, .vType, command)
            Call cmdParameterAdd("@status", DbType.Int32, .vStatus, command)
            Call cmdParameterAdd("@sendEmailAddress", DbType.String, .vSendEmailAddress, command)
            Call cmdParameterAdd("@emailSubject", DbType.String, .vEmailSubject, command)
        End With

        command.CommandText = sqlStr.ToString
        Dim previousConnectionState = connection.State
        Try
            If connection.State = ConnectionState.Closed Then connection.Open()
            Call qualifyParameterDBCommand(command)
            If command.ExecuteNonQuery = 0 Then
                Return False
            End If
            Return True
        Catch ex As Exception
            Return False
        Finally
            If previousConnectionState = ConnectionState.Closed Then connection.Close()
        End Try

    End Function

#End Region
#End Region


End Class

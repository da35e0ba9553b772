' Reads and writes rows in two SQL Server databases: inventory items and their stock history
' through invConString, and dish combos, table groups, the stored version and menu dish deletion
' through rstConString. Every method builds its own connection and command, binds its values to
' positional ? markers with cmdParameterAdd, and passes the command through
' qualifyParameterDBCommand before running it. Errors are caught and reported through
' displayError, and a neutral value is returned: an empty object or list, False, or an empty
' string. Only addInventoryTran and deleteSingleMenuDish group several statements in one
' transaction. Each method closes its connection only if that connection was closed before the
' method opened it.
Imports System.Data.Common
Imports System.Text
Imports velmeTia.defineVariable
Imports velmeTia.posCommonApi

Partial Public Class dbService

    ''' <summary>
    ''' Returns the item whose itemID matches initItemID. If no row matches, or the query fails, the
    ''' caller gets a freshly constructed inventoryItem, so the return value alone does not tell
    ''' "not found" apart from "error".
    ''' </summary>
    Public Function getInventoryItem(initItemID As String) As inventoryItem
        Dim itemItem As inventoryItem = New inventoryItem
        Dim DBConn As DbConnection = DBfactory.CreateConnection
        DBConn.ConnectionString = invConString
        Dim DBCmd As DbCommand = DBConn.CreateCommand
        DBCmd.CommandType = CommandType.Text
        DBCmd.Connection = DBConn

        Dim sql As String
        sql = "SELECT [itemID],[barCode],[description],[inStock],[reCall],[cost]" _
      & " FROM [inventoryPos].[dbo].[inventoryItem]" _
      & " where [itemID] = ?"
        DBCmd.CommandText = sql
        ' The SQL uses positional ? markers, so values bind in the order they are added, not by
        ' the "@" name. Every method in this class depends on that order.
        cmdParameterAdd("@itemID", DbType.String, initItemID, DBCmd)

        Dim DBReader As DbDataReader
        ' The state is read before anything opens the connection. The Finally block closes the
        ' connection only when this value was Closed (0), so a connection the method opened itself
        ' is always closed again.
        Dim DBReaderState As ConnectionState = DBConn.State
        Try
            If DBConn.State = 0 Then DBConn.Open()
            qualifyParameterDBCommand(DBCmd)
            DBReader = DBCmd.ExecuteReader(CommandBehavior.Default)
            ' A new item is built for each row and replaces the previous one, so if several rows
            ' share the itemID, the last row read is returned.
            While DBReader.Read
                itemItem = New inventoryItem
                itemItem.vItemID = DBReader("itemID").ToString
                itemItem.vBarCode = DBReader("barCode").ToString
                itemItem.vDescription = DBReader("description").ToString
                itemItem.vInStock = valDB(DBReader("inStock"), 0)
                itemItem.vRecall = valDB(DBReader("reCall"), 0)
                itemItem.vCost = valDB(DBReader("cost"), 0)
            End While
            DBReader.Close()
        Catch ex As Exception
            ' Any values set before the failure are dropped, so the caller never receives a partly
            ' filled item.
            itemItem = New inventoryItem
            displayError(ex, errorType.sql, True, "", True)
        Finally
            If DBReaderState = 0 Then
                DBConn.Close()
            End If
        End Try
        Return itemItem
    End Function
    ''' <summary>
    ''' Returns True when at least one inventoryItem row has the given itemID. It stays False when
    ''' there is no match, and when the query fails before a row is read.
    ''' </summary>
    Public Function isInventoryItemExist(initItemID As String) As Boolean
        Dim result As Boolean
        Dim inventoryItemValue As inventoryItem = New inventoryItem
        Dim DBConn As DbConnection = DBfactory.CreateConnection
        DBConn.ConnectionString = invConString
        Dim DBCmd As DbCommand = DBConn.CreateCommand
        DBCmd.CommandType = CommandType.Text
        DBCmd.Connection = DBConn

        Dim sql As String
        sql = "SELECT * FROM [inventoryPos].[dbo].[inventoryItem]" _
      & " where [itemID] = ?"
        DBCmd.CommandText = sql
        cmdParameterAdd("@itemID", DbType.String, initItemID, DBCmd)

        Dim DBReader As DbDataReader
        Dim DBReaderState As ConnectionState = DBConn.State
        Try
            If DBConn.State = 0 Then DBConn.Open()
            qualifyParameterDBCommand(DBCmd)
            DBReader = DBCmd.ExecuteReader(CommandBehavior.Default)
            ' The loop only sets the flag, so two matching rows give the same answer as one.
            While DBReader.Read
                result = True
            End While
            DBReader.Close()
        Catch ex As Exception
            inventoryItemValue = New inventoryItem
            displayError(ex, errorType.sql, True, "", True)
        Finally
            If DBReaderState = 0 Then
                DBConn.Close()
            End If
        End Try
        Return result
    End Function
    ''' <summary>
    ''' Records one stock movement in inventoryTran and adjusts inventoryItem.inStock in the same
    ''' step. Returns True only when both statements succeed and each affects at least one row.
    ''' </summary>
    Public Function addInventoryTran(initInventoryTran As inventoryTran) As Boolean
        Dim result As Boolean
        Dim isAddFail As Boolean
        Dim DBConn As DbConnection = DBfactory.CreateConnection
        DBConn.ConnectionString = invConString
        Dim DBCmd As DbCommand = DBConn.CreateCommand
        DBCmd.CommandType = CommandType.Text
        DBCmd.Connection = DBConn

        Dim sb As StringBuilder = New StringBuilder
        Dim DBReaderState As ConnectionState = DBConn.State

        Try
            ' If the connection cannot be opened, the method exits before any transaction starts
            ' and returns the default False. No error is shown in that case.
            If DBConn.State = 0 Then DBConn.Open()
        Catch ex As Exception
            isAddFail = True
            Exit Function
        End Try

        ' Both the history insert and the stock change run in this transaction. An exception, or a
        ' step that affects no row, rolls back both.
        Dim dbTran As DbTransaction = DBConn.BeginTransaction
        Try
            DBCmd.Transaction = dbTran
            'add inventoryTran for the item
            'step 1
            sb.Append("INSERT INTO [inventoryPos].[dbo].[inventoryTran]")
            sb.Append(" ([itemID],[transactionTime],[quantity]")
            sb.Append(",[transactionType],[byEmpID],[orderID])")
            sb.Append(" VALUES (?,?,?,?,?,?)")
            ' The six parameters are added in the same order as the six columns in the INSERT,
            ' because the ? markers are matched by position.
            With initInventoryTran
                cmdParameterAdd("@itemID", DbType.String, .vItemID, DBCmd)
                cmdParameterAdd("@transactionTime", DbType.DateTime, .vTransactionTime, DBCmd)
                cmdParameterAdd("@quantity", DbType.Double, .vQuantity, DBCmd)
                cmdParameterAdd("@transactionType", DbType.String, .vTransactionType, DBCmd)
                cmdParameterAdd("@byEmpID", DbType.String, .vByEmpID, DBCmd)
                cmdParameterAdd("@orderID", DbType.String, .vOrderID, DBCmd)
            End With
            DBCmd.CommandText = sb.ToString
            qualifyParameterDBCommand(DBCmd)
            ' The flag is only set here, not acted on. Step 2 still runs, and the rollback
            ' decision is made once both steps have run.
            If DBCmd.ExecuteNonQuery = 0 Then
                isAddFail = True
            End If
            'end
            'step 2
            sb = New StringBuilder
            ' The step 1 parameters are cleared so that the ? markers in the UPDATE bind only the
            ' values added below.
            DBCmd.Parameters.Clear()
            With initInventoryTran
                ' Add and Return raise stock by the quantity without condition. For example,
                ' inStock 2 with an Add of 5 becomes 7.
                If .vTransactionType = "Add" Or .vTransactionType = "Return" Then
                    sb.Append("UPDATE [inventoryPos].[dbo].[inventoryItem]")
                    sb.Append("  SET [inStock] = [inStock] + ? WHERE [itemID] = ?")
                    cmdParameterAdd("@inStock", DbType.Double, .vQuantity, DBCmd)
                    cmdParameterAdd("@itemID1", DbType.String, .vItemID, DBCmd)
                ' Sale and Voided lower stock only when enough is on hand. With inStock 2, a Sale
                ' of 3 fails the inStock >= ? test and updates 0 rows, so the whole transaction is
                ' rolled back. With inStock 5, the same Sale leaves 2. The quantity is bound
                ' twice, once for the subtraction and once for the test.
                ElseIf .vTransactionType = "Sale" Or .vTransactionType = "Voided" Then
                    sb.Append("UPDATE [inventoryPos].[dbo].[inventoryItem]")
                    sb.Append("  SET [inStock] = [inStock] - ? WHERE [itemID] = ? and [inStock] >= ?")
                    cmdParameterAdd("@inStock2", DbType.Double, .vQuantity, DBCmd)
                    cmdParameterAdd("@itemID3", DbType.String, .vItemID, DBCmd)
                    cmdParameterAdd("@inStock4", DbType.Double, .vQuantity, DBCmd)
                End If
            End With

            DBCmd.CommandText = sb.ToString
            qualifyParameterDBCommand(DBCmd)
            ' Zero rows here means either the itemID does not exist or stock was too low. Either
            ' way, the inventoryTran row inserted in step 1 is undone with it.
            If DBCmd.ExecuteNonQuery = 0 Then
                isAddFail = True
            End If
            'end
            If isAddFail = True Then
                dbTran.Rollback()
            Else
                dbTran.Commit()
            End If
        Catch ex As Exception
            isAddFail = True
            dbTran.Rollback()
            displayError(ex, errorType.sql, True, "", True)
        Finally
            If DBReaderState = 0 Then
                DBConn.Close()
            End If
        End Try

        ' isAddFail is set on an open failure, on a zero-row step or on an exception, so the
        ' result is True only on a committed transaction.
        If isAddFail = True Then
            result = False
        Else
            result = True
        End If

        Return result
    End Function


    ''' <summary>
    ''' Returns True when menuDishCombo already holds this exact dishID and subDishID pair. It
    ''' returns False when there is no match or when the query fails.
    ''' </summary>
    Public Function isDishComboExist(initDishID As String, initSubDishID As String) As Boolean
        Dim result As Boolean

        Dim sb As StringBuilder = New StringBuilder
        Dim store As storeInfo = New storeInfo

        Dim DBConn As DbConnection = DBfactory.CreateConnection
        DBConn.ConnectionString = rstConString
        Dim DBCmd As DbCommand = DBConn.CreateCommand
        DBCmd.CommandType = CommandType.Text
        DBCmd.Connection = DBConn


        sb.Append("SELECT [dishID],[subDishID]")
        sb.Append(" FROM [restaurantPos].[dbo].[menuDishCombo]")
        sb.Append(" where dishID = ? and subDishID = ?")
        cmdParameterAdd("@dishID", DbType.String, initDishID, DBCmd)
        cmdParameterAdd("@subDishID", DbType.String, initSubDishID, DBCmd)

        DBCmd.CommandText = sb.ToString
        Dim DBReader As DbDataReader
        Dim DBReaderState As ConnectionState = DBConn.State
        Try
            If DBConn.State = 0 Then DBConn.Open()
            qualifyParameterDBCommand(DBCmd)
            DBReader = DBCmd.ExecuteReader(CommandBehavior.Default)
            While DBReader.Read

                result = True
            End While
            DBReader.Close()
        Catch ex As Exception
            result = False
            displayError(ex, errorType.sql, True, "", True)
        Finally
            If DBReaderState = 0 Then
                DBConn.Close()
            End If
        End Try
        Return result
    End Function

    ''' <summary>
    ''' Inserts one combo pair. Returns True only when exactly one row is inserted. Failures such as
    ''' a constraint violation are reported and return False.
    ''' </summary>
    Public Function addDishCombo(initDishID As String, initSubDishID As String) As Boolean
        Dim DBConn As DbConnection = DBfactory.CreateConnection
        DBConn.ConnectionString = rstConString
        Dim DBCmd As DbCommand = DBConn.CreateCommand
        DBCmd.CommandType = CommandType.Text
        DBCmd.Connection = DBConn

        Dim sb As StringBuilder = New StringBuilder
        sb.Append("INSERT INTO [restaurantPos].[dbo].[menuDishCombo]")
        sb.Append("  ([dishID],[subDishID]) VALUES (?,?)")
        cmdParameterAdd("@dishID", DbType.String, initDishID, DBCmd)
        cmdParameterAdd("@subDishID", DbType.String, initSubDishID, DBCmd)

        DBCmd.CommandText = sb.ToString
        Dim result As Boolean
        Dim DBReaderState As ConnectionState = DBConn.State
        Try
            If DBConn.State = 0 Then DBConn.Open()
            qualifyParameterDBCommand(DBCmd)
            If DBCmd.ExecuteNonQuery = 1 Then
                result = True
            Else
                result = False
            End If
        Catch ex As Exception
            result = False
            displayError(ex, errorType.sql, True, "", True)
        Finally
            If DBReaderState = 0 Then
                DBConn.Close()
            End If
        End Try

        Return result
    End Function

    ''' <summary>
    ''' Deletes every row matching the pair but returns True only when exactly one row was removed.
    ''' If the pair were stored twice, both rows would be deleted and the result would still be
    ''' False.
    ''' </summary>
    Public Function deleteDishCombo(initDishID As String, initSubDishID As String) As Boolean
        Dim DBConn As DbConnection = DBfactory.CreateConnection
        DBConn.ConnectionString = rstConString
        Dim DBCmd As DbCommand = DBConn.CreateCommand
        DBCmd.CommandType = CommandType.Text
        DBCmd.Connection = DBConn

        Dim sb As StringBuilder = New StringBuilder
        sb.Append("DELETE FROM [restaurantPos].[dbo].[menuDishCombo]")
        sb.Append(" where dishID = ? and subDishID = ?")
        cmdParameterAdd("@dishID", DbType.String, initDishID, DBCmd)
        cmdParameterAdd("@subDishID", DbType.String, initSubDishID, DBCmd)

        DBCmd.CommandText = sb.ToString
        Dim result As Boolean
        Dim DBReaderState As ConnectionState = DBConn.State
        Try
            If DBConn.State = 0 Then DBConn.Open()
            qualifyParameterDBCommand(DBCmd)
            If DBCmd.ExecuteNonQuery = 1 Then
                result = True
            Else
                result = False
            End If
        Catch ex As Exception
            result = False
            displayError(ex, errorType.sql, True, "", True)
        Finally
            If DBReaderState = 0 Then
                DBConn.Close()
            End If
        End Try

        Return result
    End Function

    ''' <summary>
    ''' Lists the sub-dishes combined with a dish. The inner join on menuSubDish leaves out any
    ''' combo row whose subDishID has no menuSubDish row.
    ''' </summary>
    Public Function getMenuDishCombo(initDishID As String) As List(Of dishRelate)
        Dim result As List(Of dishRelate) = New List(Of dishRelate)

        Dim DBConn As DbConnection = DBfactory.CreateConnection
        DBConn.ConnectionString = rstConString
        Dim DBCmd As DbCommand = DBConn.CreateCommand
        DBCmd.CommandType = CommandType.Text
        DBCmd.Connection = DBConn

        Dim sb As StringBuilder = New StringBuilder
        sb.Append("SELECT name1,name2,combo.[dishID],combo.[subDishID]")
        sb.Append(" FROM [restaurantPos].[dbo].[menuDishCombo] as combo ")
        sb.Append(" inner join [restaurantPos].[dbo].[menuSubDish] as menuSubDish ")
        sb.Append(" on  menuSubDish.subDishID = combo.subDishID")
        sb.Append(" where combo.dishID = ?")
        cmdParameterAdd("@dishID", DbType.String, initDishID, DBCmd)

        DBCmd.CommandText = sb.ToString
        Dim DBReader As DbDataReader
        Dim DBReaderState As ConnectionState = DBConn.State
        Try
            If DBConn.State = 0 Then DBConn.Open()
            qualifyParameterDBCommand(DBCmd)
            DBReader = DBCmd.ExecuteReader(CommandBehavior.Default)
            While DBReader.Read
                Dim dishRelate As dishRelate = New dishRelate
                dishRelate.vDishID = DBReader("dishID").ToString
                dishRelate.vSubDishID = DBReader("subDishID").ToString
                With dishRelate
                    ' name1 is added before name2, so callers can read them at index 0 and index 1
                    ' of vSubDishName. The values are added as read from the reader, without
                    ' ToString.
                    .vSubDishName.Add(DBReader("name1"))
                    .vSubDishName.Add(DBReader("name2"))
                End With

                result.Add(dishRelate)
            End While
            DBReader.Close()
        Catch ex As Exception
            ' Rows collected before the failure are dropped, so an error always returns an empty
            ' list.
            result = New List(Of dishRelate)
            displayError(ex, errorType.sql, True, "", True)
        Finally
            If DBReaderState = 0 Then
                DBConn.Close()
            End If
        End Try
        Return result
    End Function

    ''' <summary>
    ''' Returns True when any tableGroup row has the given ID. It returns False on no match or on
    ''' error.
    ''' </summary>
    Public Function isTableGroupExistID(initID As String) As Boolean
        Dim result As Boolean
        Dim DBConn As DbConnection = DBfactory.CreateConnection
        DBConn.ConnectionString = rstConString
        Dim DBCmd As DbCommand = DBConn.CreateCommand
        DBCmd.CommandType = CommandType.Text
        DBCmd.Connection = DBConn

        Dim sb As StringBuilder = New StringBuilder

        sb.Append("SELECT * FROM [restaurantPos].[dbo].[tableGroup] where ID = ?")
        DBCmd.CommandText = sb.ToString
        cmdParameterAdd("@ID", DbType.String, initID, DBCmd)
        Dim DBReader As DbDataReader
        Dim DBReaderState As ConnectionState = DBConn.State
        Try
            If DBConn.State = 0 Then DBConn.Open()
            qualifyParameterDBCommand(DBCmd)
            DBReader = DBCmd.ExecuteReader(CommandBehavior.Default)
            While DBReader.Read
                result = True
            End While
            DBReader.Close()
        Catch ex As Exception
            result = False
            displayError(ex, errorType.sql, True, "", True)
        Finally
            If DBReaderState = 0 Then
                DBConn.Close()
            End If
        End Try
        Return result
    End Function
    ''' <summary>
    ''' Fills one tableGroup from the row with the given ID. If no row matches, the object keeps its
    ''' defaults; if a read fails, a new default object is returned. ID goes through valDB here,
    ''' while getAllTableGroup stores ID with ToString.
    ''' </summary>
    Public Function getSingleTableGroup(initID As String) As tableGroup
        Dim DBConn As DbConnection = DBfactory.CreateConnection
        DBConn.ConnectionString = rstConString
        Dim DBCmd As DbCommand = DBConn.CreateCommand
        DBCmd.CommandType = CommandType.Text
        DBCmd.Connection = DBConn

        Dim sb As StringBuilder = New StringBuilder
        Dim obj As tableGroup = New tableGroup

        sb.Append("SELECT * FROM [restaurantPos].[dbo].[tableGroup] where ID = ?")
        DBCmd.CommandText = sb.ToString
        cmdParameterAdd("@ID", DbType.String, initID, DBCmd)
        Dim DBReader As DbDataReader
        Dim DBReaderState As ConnectionState = DBConn.State
        Try
            If DBConn.State = 0 Then DBConn.Open()
            qualifyParameterDBCommand(DBCmd)
            DBReader = DBCmd.ExecuteReader(CommandBehavior.Default)
            While DBReader.Read
                obj.vID = valDB(DBReader("ID"), 0)
                obj.vName1 = DBReader("name1").ToString
                obj.vName2 = DBReader("name2").ToString
                obj.vKitchenSetting = valDB(DBReader("kitchenSetting"), 0)
                obj.vRunnerSetting = valDB(DBReader("runnerSetting"), 0)
                obj.vKitchenPrinterExName = DBReader("kitchenPrinterExName").ToString
                obj.vRunnerPrinterExName = DBReader("runnerPrinterExName").ToString
                obj.vXmlPrinterSetting = DBReader("xmlPrinterSetting").ToString
            End While
            DBReader.Close()
        Catch ex As Exception
            obj = New tableGroup
            displayError(ex, errorType.sql, True, "", True)
        Finally
            If DBReaderState = 0 Then
                DBConn.Close()
            End If
        End Try
        Return obj
    End Function
    ''' <summary>
    ''' Returns every table group, in the order the database yields them. The result is an empty
    ''' list when the table is empty or when the query fails.
    ''' </summary>
    Public Function getAllTableGroup() As List(Of tableGroup)
        Dim DBConn As DbConnection = DBfactory.CreateConnection
        DBConn.ConnectionString = rstConString
        Dim DBCmd As DbCommand = DBConn.CreateCommand
        DBCmd.CommandType = CommandType.Text
        DBCmd.Connection = DBConn

        Dim sb As StringBuilder = New StringBuilder
        Dim obj As tableGroup = New tableGroup
        Dim objs As List(Of tableGroup) = New List(Of tableGroup)

        sb.Append("SELECT * FROM [restaurantPos].[dbo].[tableGroup]")
        DBCmd.CommandText = sb.ToString
        Dim DBReader As DbDataReader
        Dim DBReaderState As ConnectionState = DBConn.State
        Try
            If DBConn.State = 0 Then DBConn.Open()
            qualifyParameterDBCommand(DBCmd)
            DBReader = DBCmd.ExecuteReader(CommandBehavior.Default)
            While DBReader.Read
                ' A new object is created for each row. Reusing one instance would leave every
                ' list entry pointing at the same object, all showing the last row's values.
                obj = New tableGroup
                obj.vID = DBReader("ID").ToString
                obj.vName1 = DBReader("name1").ToString
                obj.vName2 = DBReader("name2").ToString
                obj.vKitchenSetting = valDB(DBReader("kitchenSetting"), 0)
                obj.vRunnerSetting = valDB(DBReader("runnerSetting"), 0)
                obj.vKitchenPrinterExName = DBReader("kitchenPrinterExName").ToString
                obj.vRunnerPrinterExName = DBReader("runnerPrinterExName").ToString
                obj.vXmlPrinterSetting = DBReader("xmlPrinterSetting").ToString

                objs.Add(obj)
            End While
            DBReader.Close()
        Catch ex As Exception
            objs = New List(Of tableGroup)
            displayError(ex, errorType.sql, True, "", True)
        Finally
            If DBReaderState = 0 Then
                DBConn.Close()
            End If
        End Try
        Return objs
    End Function

    ''' <summary>
    ''' Overwrites all seven columns of the table group whose ID matches. Returns True only when
    ''' exactly one row changed, so an unknown ID returns False.
    ''' </summary>
    Public Function updateTableGroup(initTableGroup As tableGroup) As Boolean
        Dim result As Boolean
        Dim DBConn As DbConnection = DBfactory.CreateConnection
        DBConn.ConnectionString = rstConString
        Dim DBCmd As DbCommand = DBConn.CreateCommand
        DBCmd.CommandType = CommandType.Text
        DBCmd.Connection = DBConn

        Dim sb As StringBuilder = New StringBuilder

        sb.Append("UPDATE [restaurantPos].[dbo].[tableGroup]")
        sb.Append(" SET [name1] = ?,[name2] =? ,[kitchenSetting] = ?,[runnerSetting] = ?,[kitchenPrinterExName] = ?,[runnerPrinterExName] = ?,[xmlPrinterSetting] = ? WHERE  [ID] = ?")

        With initTableGroup
            cmdParameterAdd("@name1", DbType.String, .vName1, DBCmd)
            cmdParameterAdd("@name2", DbType.String, .vName2, DBCmd)
            cmdParameterAdd("@kitchenSetting", DbType.Int32, .vKitchenSetting, DBCmd)
            cmdParameterAdd("@runnerSetting", DbType.Int32, .vRunnerSetting, DBCmd)
            cmdParameterAdd("@kitchenPrinterExName", DbType.String, .vKitchenPrinterExName, DBCmd)
            cmdParameterAdd("@runnerPrinterExName", DbType.String, .vRunnerPrinterExName, DBCmd)
            cmdParameterAdd("@xmlPrinterSetting", DbType.String, .vXmlPrinterSetting, DBCmd)

            ' ID is added last because its ? is in the WHERE clause, after the seven SET markers.
            ' Moving it would shift every value into the wrong column.
            cmdParameterAdd("@ID", DbType.String, .vID, DBCmd)

        End With

        DBCmd.CommandText = sb.ToString
        Dim DBReaderState As ConnectionState = DBConn.State
        Try
            If DBConn.State = 0 Then DBConn.Open()
            qualifyParameterDBCommand(DBCmd)
            If DBCmd.ExecuteNonQuery = 1 Then
                result = True
            Else
                result = False
            End If
        Catch ex As Exception
            result = False
            displayError(ex, errorType.sql, True, "", True)
        Finally
            If DBReaderState = 0 Then
                DBConn.Close()
            End If
        End Try
        Return result
    End Function
    ''' <summary>
    ''' Inserts a table group under the caller's own ID. The eight parameters follow the column
    ''' list, and the result is True only when one row is inserted.
    ''' </summary>
    Public Function addNewTableGroup(initTableGroup As tableGroup) As Boolean
        Dim result As Boolean
        Dim DBConn As DbConnection = DBfactory.CreateConnection
        DBConn.ConnectionString = rstConString
        Dim DBCmd As DbCommand = DBConn.CreateCommand
        DBCmd.CommandType = CommandType.Text
        DBCmd.Connection = DBConn

        Dim sb As StringBuilder = New StringBuilder

        sb.Append("INSERT INTO [restaurantPos].[dbo].[tableGroup]")
        sb.Append(" ([ID],[name1],[name2],[kitchenSetting],[runnerSetting],[kitchenPrinterExName],[runnerPrinterExName],[xmlPrinterSetting]) VALUES (?,?,?,?,?,?,?,?)")
        With initTableGroup
            cmdParameterAdd("@ID", DbType.String, .vID, DBCmd)
            cmdParameterAdd("@name1", DbType.String, .vName1, DBCmd)
            cmdParameterAdd("@name2", DbType.String, .vName2, DBCmd)
            cmdParameterAdd("@kitchenSetting", DbType.Int32, .vKitchenSetting, DBCmd)
            cmdParameterAdd("@runnerSetting", DbType.Int32, .vRunnerSetting, DBCmd)
            cmdParameterAdd("@kitchenPrinterExName", DbType.String, .vKitchenPrinterExName, DBCmd)
            cmdParameterAdd("@runnerPrinterExName", DbType.String, .vRunnerPrinterExName, DBCmd)
            cmdParameterAdd("@xmlPrinterSetting", DbType.String, .vXmlPrinterSetting, DBCmd)
        End With

        DBCmd.CommandText = sb.ToString
        Dim DBReaderState As ConnectionState = DBConn.State
        Try
            If DBConn.State = 0 Then DBConn.Open()
            qualifyParameterDBCommand(DBCmd)
            If DBCmd.ExecuteNonQuery = 1 Then
                result = True
            Else
                result = False
            End If
        Catch ex As Exception
            result = False
            displayError(ex, errorType.sql, True, "", True)
        Finally
            If DBReaderState = 0 Then
                DBConn.Close()
            End If
        End Try
        Return result
    End Function
    ''' <summary>
    ''' Unlike the combo and update methods, this one treats any non-zero row count as success, so
    ''' deleting several rows with the same ID still returns True.
    ''' </summary>
    Public Function deleteTableGroup(initID As String) As Boolean
        Dim result As Boolean
        Dim DBConn As DbConnection = DBfactory.CreateConnection
        DBConn.ConnectionString = rstConString
        Dim DBCmd As DbCommand = DBConn.CreateCommand
        DBCmd.CommandType = CommandType.Text
        DBCmd.Connection = DBConn

        Dim sb As StringBuilder = New StringBuilder

        sb.Append("DELETE FROM [restaurantPos].[dbo].[tableGroup] WHERE ID = ?")
        cmdParameterAdd("@ID", DbType.String, initID, DBCmd)


        DBCmd.CommandText = sb.ToString
        Dim DBReaderState As ConnectionState = DBConn.State
        Try
            If DBConn.State = 0 Then DBConn.Open()
            qualifyParameterDBCommand(DBCmd)

            If DBCmd.ExecuteNonQuery = 0 Then
                result = False
            Else
                result = True
            End If
        Catch ex As Exception
            result = False
            displayError(ex, errorType.sql, True, "", True)
        Finally
            If DBReaderState = 0 Then
                DBConn.Close()
            End If
        End Try
        Return result
    End Function
    ''' <summary>
    ''' Returns the DBVersion column of the storeInfo row whose ID is '1'. It returns an empty
    ''' string when that row is missing or the query fails. The filter is a literal, so no
    ''' parameters are bound.
    ''' </summary>
    Public Function getDBVersion() As String
        Dim DBConn As DbConnection = DBfactory.CreateConnection
        DBConn.ConnectionString = rstConString
        Dim DBCmd As DbCommand = DBConn.CreateCommand
        DBCmd.CommandType = CommandType.Text
        DBCmd.Connection = DBConn

        Dim sb As StringBuilder = New StringBuilder
        Dim result As String = ""
        Dim store As storeInfo = New storeInfo

        sb.Append(" SELECT * FROM [restaurantPos].[dbo].[storeInfo] Where ID = '1'")
        DBCmd.CommandText = sb.ToString
        Dim DBReader As DbDataReader
        Dim DBReaderState As ConnectionState = DBConn.State
        Try
            If DBConn.State = 0 Then DBConn.Open()
            qualifyParameterDBCommand(DBCmd)
            DBReader = DBCmd.ExecuteReader(CommandBehavior.Default)
            While DBReader.Read
                result = DBReader("DBVersion").ToString
            End While
            DBReader.Close()
        Catch ex As Exception
            displayError(ex, errorType.sql, True, "", True)
        Finally
            If DBReaderState = 0 Then
                DBConn.Close()
            End If
        End Try
        Return result
    End Function

    ''' <summary>
    ''' Removes a dish together with its rows in menuDishRelate and menuDishCombo, inside one
    ''' transaction. The result is a boxed Boolean: True only when the commit happens.
    ''' </summary>
    Public Function deleteSingleMenuDish(initDishID As String, Optional initIsShowWindowsMsg As Boolean = True) As Object
        Dim isFailAtAnyPoint As Boolean
        Dim DBConn As DbConnection = DBfactory.CreateConnection
        DBConn.ConnectionString = rstConString
        Dim DBCmd As DbCommand = DBConn.CreateCommand
        Dim dbTran As DbTransaction
        Dim sb As StringBuilder = New StringBuilder
        DBCmd.Connection = DBConn
        DBCmd.CommandType = CommandType.Text
        Dim DBReaderState As ConnectionState = DBConn.State
        ' The connection is opened and the transaction begun outside the Try, so a failure here is
        ' not caught by this method and goes to the caller.
        If DBConn.State = 0 Then DBConn.Open()
        dbTran = DBConn.BeginTransaction
        DBCmd.Transaction = dbTran
        Try

            ' Dependent rows are deleted first, before the menuDish row they refer to. Their row
            ' counts are ignored, because a dish may have no relations or combos.
            sb.Append("DELETE FROM [restaurantPos].[dbo].[menuDishRelate]  WHERE dishID = ?")
            cmdParameterAdd("@dishID", DbType.String, initDishID, DBCmd)
            DBCmd.CommandText = sb.ToString
            qualifyParameterDBCommand(DBCmd)
            DBCmd.ExecuteNonQuery()
            sb = New StringBuilder
            DBCmd.Parameters.Clear()

            sb.Append("DELETE FROM [restaurantPos].[dbo].[menuDishCombo] WHERE dishID = ?")
            cmdParameterAdd("@dishID1", DbType.String, initDishID, DBCmd)
            DBCmd.CommandText = sb.ToString
            qualifyParameterDBCommand(DBCmd)
            DBCmd.ExecuteNonQuery()

            sb = New StringBuilder
            DBCmd.Parameters.Clear()

            sb.Append("DELETE FROM [restaurantPos].[dbo].[menuDish] WHERE [dishID] = ? ")
            cmdParameterAdd("@dishID2", DbType.String, initDishID, DBCmd)
            DBCmd.CommandText = sb.ToString
            qualifyParameterDBCommand(DBCmd)
            ' Only the menuDish delete must hit a row. For example, an unknown dishID deletes 0
            ' relations, 0 combos and 0 dishes; this check fails and the rollback undoes
            ' everything.
            If DBCmd.ExecuteNonQuery = 0 Then
                isFailAtAnyPoint = True
            End If

            If isFailAtAnyPoint = True Then
                dbTran.Rollback()
            Else
                dbTran.Commit()
            End If
        Catch ex As Exception
            isFailAtAnyPoint = True
            dbTran.Rollback()
            ' The caller's initIsShowWindowsMsg is passed to displayError here, where the other
            ' methods always pass True.
            displayError(ex, errorType.sql, initIsShowWindowsMsg, "", True)
        Finally
            If DBReaderState = 0 Then
                DBConn.Close()
            End If
        End Try

        If isFailAtAnyPoint = True Then
            Return False
        Else
            Return True
        End If
    End Function
End Class

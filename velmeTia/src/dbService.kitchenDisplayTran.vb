' Stores and queries kitchen display transaction rows through the log connection string, and reads
' and maintains ingredient categories through the inventory connection string. Each method creates
' its own connection and command from DBfactory and builds SQL text with ? placeholders. It adds
' the values through cmdParameterAdd in placeholder order, opens the connection if it is closed,
' and calls qualifyParameterDBCommand just before executing. It closes the connection in Finally
' only when it was closed beforehand. Caught errors go to displayError, and the method then
' returns a fallback such as False, an empty list or a blank category. No connection or command is
' kept between calls, so the methods can be called in any order.
Imports System.ComponentModel
Imports System.Data
Imports System.Data.Common
Imports System.Runtime.InteropServices.ComTypes
Imports System.Text

Partial Public Class dbService

    ' service fields

#Region "Kitchen Display Tran "

    ''' <summary>
    ''' Inserts one kitchen display transaction and returns True only when the database reports
    ''' exactly one affected row. A failed insert, such as a duplicate key, ends in the Catch and
    ''' returns False after displayError.
    ''' </summary>
    Public Function addNewKitchenDisplayTran(ByVal initKitchenDisplayTran As kitchenDisplayTran) As Boolean

        Dim mainDB As DbConnection
        mainDB = DBfactory.CreateConnection()
        mainDB.ConnectionString = logConString

        Dim commander As DbCommand
        commander = mainDB.CreateCommand()

        Dim sql As New StringBuilder
        Dim ret As Boolean = False

        commander.Connection = mainDB
        commander.CommandType = CommandType.Text
        sql.AppendLine(" INSERT INTO [kitchenDisplayTran]")
        sql.AppendLine(" ([ID]")
        sql.AppendLine(" ,[orderID]")
        sql.AppendLine(" ,[orderInvoiceNo]")
        sql.AppendLine(" ,[checkInTime]")
        sql.AppendLine(" ,[printerName]")
        sql.AppendLine(" ,[bumpTime]")
        sql.AppendLine(" ,[nMinutes]")
        sql.AppendLine(" ,[storeID]")
        sql.AppendLine(" ,[lastUpdateTime]")
        sql.AppendLine(" ,[sychroTime]")
        sql.AppendLine(" ,[terminalNo]")
        sql.AppendLine(" ,[employeeID],[orderType])")
        ' Thirteen placeholders match the thirteen columns listed above. The placeholders are
        ' plain ? marks, so each value is bound by the order it is added, not by its name; the
        ' cmdParameterAdd calls below must keep the column order.
        sql.AppendLine(" VALUES (?,?,?,?,?,?,?,?,?,?,?,?,?)")

        With initKitchenDisplayTran
            cmdParameterAdd("@ID", DbType.String, .vID, commander)
            cmdParameterAdd("@orderID", DbType.String, .vOrderID, commander)
            ' The invoice number and minutes are bound as Double, and the terminal number as
            ' Int32. When reading rows back, getListKitchenDisplayTran passes the same columns
            ' through valDB.
            cmdParameterAdd("@orderInvoiceNo", DbType.Double, .vOrderInvoiceNo, commander)
            cmdParameterAdd("@checkInTime", DbType.DateTime, .vCheckInTime, commander)
            cmdParameterAdd("@printerName", DbType.String, .vPrinterName, commander)
            cmdParameterAdd("@bumpTime", DbType.DateTime, .vBumpTime, commander)
            cmdParameterAdd("@nMinutes", DbType.Double, .vNMinutes, commander)
            cmdParameterAdd("@storeID", DbType.String, .vStoreID, commander)
            cmdParameterAdd("@lastUpdateTime", DbType.DateTime, .vLastUpdateTime, commander)
            cmdParameterAdd("@sychroTime", DbType.DateTime, .vSychroTime, commander)
            cmdParameterAdd("@terminalNo", DbType.Int32, .vTerminalNo, commander)
            cmdParameterAdd("@employeeID", DbType.String, .vEmployeeID, commander)
            cmdParameterAdd("@orderType", DbType.String, .vOrderType, commander)
        End With

        commander.CommandText = sql.ToString
        ' The state is recorded before opening, so Finally closes only a connection this method
        ' opened itself. A connection that was already open is left open.
        Dim oldState As ConnectionState = mainDB.State
        Try
            If mainDB.State = ConnectionState.Closed Then
                mainDB.Open()
            End If
            ' This runs after the connection is open and immediately before execution; every
            ' method in this class keeps that order.
            qualifyParameterDBCommand(commander)
            ' Any count other than 1, including 0, is reported as failure.
            If commander.ExecuteNonQuery = 1 Then
                ret = True
            Else
                ret = False
            End If
        Catch ex As Exception
            ret = False
            ' After the error is shown, ret stays False and Finally still closes the connection.
            displayError(ex, errorType.sql, True, "", True)
        Finally
            If oldState = ConnectionState.Closed Then
                mainDB.Close()
            End If
        End Try
        Return ret
    End Function
    ''' <summary>
    ''' Returns full transaction rows checked in within the given time range, optionally narrowed by
    ''' printer, terminal, employee and order type. The results are ordered by invoice number and
    ''' then by check-in time. On any error it returns an empty list rather than the rows read so
    ''' far.
    ''' </summary>
    Public Function getListKitchenDisplayTran(ByVal initStartTime As Date, ByVal initStopTime As Date,
                                              Optional initPrinterName As String = "",
                                              Optional initTerminalNo As Integer = -1,
                                              Optional initEmployeeID As String = "",
                                              Optional initOrderType As String = ""
                                              ) As List(Of kitchenDisplayTran)

        Dim mainDB As DbConnection = DBfactory.CreateConnection
        mainDB.ConnectionString = logConString
        Dim commander As DbCommand = mainDB.CreateCommand
        Dim dataReader As DbDataReader
        Dim oneKitchenDisplayTran As New kitchenDisplayTran
        Dim ret As New List(Of kitchenDisplayTran)

        commander.Connection = mainDB
        commander.CommandType = CommandType.Text
        Dim sql As New StringBuilder
        ' BETWEEN includes both ends, so rows checked in exactly at the start or stop time are
        ' returned. Each appended fragment starts and ends with a space so the joined SQL keeps
        ' its words apart.
        sql.Append("SELECT  * FROM [kitchenDisplayTran] where checkInTime between ? and ? ")
        cmdParameterAdd("@checkInTime", DbType.DateTime, initStartTime, commander)
        cmdParameterAdd("@checkInTime1", DbType.DateTime, initStopTime, commander)
        ' An empty string means "no filter". A filter's clause and its parameter are added
        ' together, so the placeholder order stays matched to the parameter order.
        If initPrinterName <> "" Then
            sql.Append(" and printerName = ? ")
            cmdParameterAdd("@printerName", DbType.String, initPrinterName, commander)
        End If
        ' -1 is the "no filter" marker, so a terminal actually numbered -1 cannot be selected
        ' through this argument.
        If initTerminalNo <> -1 Then
            sql.Append(" and terminalNo = ? ")
            cmdParameterAdd("@terminalNo", DbType.Int32, initTerminalNo, commander)
        End If
        If initEmployeeID <> "" Then
            sql.Append(" and employeeID = ? ")
            cmdParameterAdd("@employeeID", DbType.String, initEmployeeID, commander)
        End If
        If initOrderType <> "" Then
            sql.Append(" and orderType = ? ")
            cmdParameterAdd("@orderType", DbType.String, initOrderType, commander)
        End If
        ' Sorting by invoice number first keeps all lines of one invoice together, in check-in
        ' order.
        sql.Append(" order by orderInvoiceNo,checkInTime ASC")
        commander.CommandText = sql.ToString
        Dim oldState As ConnectionState = mainDB.State
        Try
            If mainDB.State = ConnectionState.Closed Then
                mainDB.Open()
            End If
            qualifyParameterDBCommand(commander)
            dataReader = commander.ExecuteReader(CommandBehavior.Default)
            While dataReader.Read
                ' A new object is created for each row. Reusing the one made before the loop would
                ' add the same reference many times, and every entry would end up holding the last
                ' row's values.
                oneKitchenDisplayTran = New kitchenDisplayTran
                With oneKitchenDisplayTran
                    .vID = dataReader("ID").ToString()
                    .vOrderID = dataReader("orderID").ToString()
                    .vOrderInvoiceNo = valDB(dataReader("orderInvoiceNo"), 0)
                    ' The check-in and bump times are assigned directly. If either cannot be
                    ' converted to Date, the exception reaches the outer Catch and the whole list
                    ' is discarded.
                    .vCheckInTime = (dataReader("checkInTime"))
                    .vPrinterName = dataReader("printerName").ToString()
                    .vBumpTime = (dataReader("bumpTime"))
                    .vNMinutes = valDB(dataReader("nMinutes"), 0)
                    .vTerminalNo = (valDB(dataReader("terminalNo"), 0))
                    .vEmployeeID = dataReader("employeeID").ToString()
                    .vStoreID = dataReader("storeID").ToString()
                    ' The two update and sync times are wrapped in empty Try blocks. If either
                    ' cannot be assigned, it keeps its default and the row is still added.
                    Try
                        .vLastUpdateTime = (dataReader("lastUpdateTime"))
                    Catch ex As Exception

                    End Try
                    Try
                        .vSychroTime = (dataReader("sychroTime"))
                    Catch ex As Exception

                    End Try
                    .vOrderType = dataReader("orderType").ToString()
                End With
                ret.Add(oneKitchenDisplayTran)
            End While
            dataReader.Close()
        Catch ex As Exception
            ' A fresh empty list replaces any rows read before the failure, so callers never
            ' receive a partial result.
            ret = New List(Of kitchenDisplayTran)
            displayError(ex, errorType.sql, True, "", True)
        Finally
            If oldState = ConnectionState.Closed Then
                mainDB.Close()
            End If
        End Try
        Return ret
    End Function
    ''' <summary>
    ''' Returns one entry per printer holding the average minutes over the matching rows. It uses
    ''' the same time range and optional filters as getListKitchenDisplayTran.
    ''' </summary>
    Public Function getListAverageKitchenDisplayTran(ByVal initStartTime As Date, ByVal initStopTime As Date,
                                              Optional initPrinterName As String = "",
                                              Optional initTerminalNo As Integer = -1,
                                              Optional initEmployeeID As String = "",
                                              Optional initOrderType As String = ""
                                              ) As List(Of kitchenDisplayTran)

        Dim mainDB As DbConnection = DBfactory.CreateConnection
        mainDB.ConnectionString = logConString
        Dim commander As DbCommand = mainDB.CreateCommand
        Dim dataReader As DbDataReader
        Dim oneKitchenDisplayTran As New kitchenDisplayTran
        Dim ret As New List(Of kitchenDisplayTran)

        commander.Connection = mainDB
        commander.CommandType = CommandType.Text
        Dim sql As New StringBuilder
        ' Sum divided by count gives the mean per printer. For example, rows with 4, 6 and 11
        ' minutes for one printer give 21 / 3 = 7.
        sql.Append("SELECT  printerName, (sum (nMinutes) / count (*)) as nMinutes FROM [kitchenDisplayTran] where checkInTime between ? and ? ")
        cmdParameterAdd("@checkInTime", DbType.DateTime, initStartTime, commander)
        cmdParameterAdd("@checkInTime1", DbType.DateTime, initStopTime, commander)
        If initPrinterName <> "" Then
            sql.Append(" and printerName = ? ")
            cmdParameterAdd("@printerName", DbType.String, initPrinterName, commander)
        End If
        If initTerminalNo <> -1 Then
            sql.Append(" and terminalNo = ? ")
            cmdParameterAdd("@terminalNo", DbType.Int32, initTerminalNo, commander)
        End If
        If initEmployeeID <> "" Then
            sql.Append(" and employeeID = ? ")
            cmdParameterAdd("@employeeID", DbType.String, initEmployeeID, commander)
        End If
        If initOrderType <> "" Then
            sql.Append(" and orderType = ? ")
            cmdParameterAdd("@orderType", DbType.String, initOrderType, commander)
        End If
        ' Grouping by printer name produces one output row per printer, sorted alphabetically.
        sql.Append(" group by printerName order by printerName ASC")
        commander.CommandText = sql.ToString
        Dim oldState As ConnectionState = mainDB.State
        Try
            If mainDB.State = ConnectionState.Closed Then
                mainDB.Open()
            End If
            qualifyParameterDBCommand(commander)
            dataReader = commander.ExecuteReader(CommandBehavior.Default)
            While dataReader.Read
                oneKitchenDisplayTran = New kitchenDisplayTran
                ' Only the printer name and the averaged minutes are filled in; every other field
                ' of the returned object keeps its default value.
                oneKitchenDisplayTran.vPrinterName = dataReader("printerName").ToString()
                oneKitchenDisplayTran.vNMinutes = valDB(dataReader("nMinutes"), 0)
                ret.Add(oneKitchenDisplayTran)
            End While
            dataReader.Close()
        Catch ex As Exception
            ret = New List(Of kitchenDisplayTran)
            displayError(ex, errorType.sql, True, "", True)
        Finally
            If oldState = ConnectionState.Closed Then
                mainDB.Close()
            End If
        End Try
        Return ret
    End Function
    ''' <summary>
    ''' Lists the printer names that have transactions in the time range, sorted by name. It can
    ''' narrow the list by printer, terminal and employee, but not by order type.
    ''' </summary>
    Public Function getListKitchenDisplayPrinterName(ByVal initStartTime As Date, ByVal initStopTime As Date,
                                              Optional initPrinterName As String = "",
                                              Optional initTerminalNo As Integer = -1,
                                              Optional initEmployeeID As String = ""
                                              ) As List(Of String)

        Dim mainDB As DbConnection = DBfactory.CreateConnection
        mainDB.ConnectionString = logConString
        Dim commander As DbCommand = mainDB.CreateCommand
        Dim dataReader As DbDataReader
        Dim ret As New List(Of String)

        commander.Connection = mainDB
        commander.CommandType = CommandType.Text
        Dim sql As New StringBuilder
        ' DISTINCT and the GROUP BY added below both reduce the result to one row per printer
        ' name.
        sql.Append("SELECT distinct [printerName] FROM [kitchenDisplayTran] where checkInTime between ? and ? ")
        cmdParameterAdd("@checkInTime", DbType.DateTime, initStartTime, commander)
        cmdParameterAdd("@checkInTime1", DbType.DateTime, initStopTime, commander)
        If initPrinterName <> "" Then
            sql.Append(" and printerName = ? ")
            cmdParameterAdd("@printerName", DbType.String, initPrinterName, commander)
        End If
        If initTerminalNo <> -1 Then
            sql.Append(" and terminalNo = ? ")
            cmdParameterAdd("@terminalNo", DbType.Int32, initTerminalNo, commander)
        End If
        If initEmployeeID <> "" Then
            sql.Append(" and employeeID = ? ")
            cmdParameterAdd("@employeeID", DbType.String, initEmployeeID, commander)
        End If
        sql.Append(" group by printerName order by printerName ASC")
        commander.CommandText = sql.ToString
        Dim oldState As ConnectionState = mainDB.State
        Try
            If mainDB.State = ConnectionState.Closed Then
                mainDB.Open()
            End If
            qualifyParameterDBCommand(commander)
            dataReader = commander.ExecuteReader(CommandBehavior.Default)
            While dataReader.Read
                ret.Add(dataReader("printerName").ToString())
            End While
            dataReader.Close()
        Catch ex As Exception
            ' The list is replaced rather than returned partly filled when reading fails.
            ret = New List(Of String)
            displayError(ex, errorType.sql, True, "", True)
        Finally
            If oldState = ConnectionState.Closed Then
                mainDB.Close()
            End If
        End Try
        Return ret
    End Function
    ''' <summary>
    ''' Deletes every transaction checked in before the cutoff time. It returns True whenever the
    ''' statement runs, even if no rows were removed.
    ''' </summary>
    Public Function clearKitchenDisplayTran(initBeforeTime As Date) As Boolean

        Dim mainDB As DbConnection = DBfactory.CreateConnection
        mainDB.ConnectionString = logConString
        Dim commander As DbCommand = mainDB.CreateCommand

        commander.Connection = mainDB
        commander.CommandType = CommandType.Text
        ' A timeout of 0 makes the command wait without limit, so a large delete is not cut off
        ' part way.
        commander.CommandTimeout = 0

        ' The comparison is strict, so a row checked in exactly at the cutoff is kept.
        commander.CommandText = "DELETE FROM [kitchenDisplayTran] WHERE [checkInTime] < ? "
        cmdParameterAdd("@checkInTime", DbType.DateTime, initBeforeTime, commander)

        Dim oldState As ConnectionState = mainDB.State
        Try
            If mainDB.State = ConnectionState.Closed Then
                mainDB.Open()
            End If
            qualifyParameterDBCommand(commander)
            commander.ExecuteNonQuery()
            ' Returning from inside Try still runs Finally first, so the connection is closed
            ' before the caller gets True.
            Return True
        Catch ex As Exception
            displayError(ex, errorType.sql, False, "", True)
        Finally
            If oldState = ConnectionState.Closed Then
                mainDB.Close()
            End If
        End Try
        ' This is reached only after an exception has been caught and shown.
        Return False
    End Function
    ''' <summary>
    ''' Mirrors clearKitchenDisplayTran for the other end of the range: it removes rows checked in
    ''' after the given time.
    ''' </summary>
    Public Function clearKitchenDisplayTranAfterStopTime(ByVal initAfterStopTime As Date) As Boolean

        Dim mainDB As DbConnection = DBfactory.CreateConnection
        mainDB.ConnectionString = logConString
        Dim commander As DbCommand = mainDB.CreateCommand

        commander.Connection = mainDB
        commander.CommandType = CommandType.Text
        commander.CommandTimeout = 0

        ' The comparison is strict, so a row checked in exactly at the given time survives.
        commander.CommandText = "DELETE FROM [kitchenDisplayTran] WHERE [checkInTime] > ? "
        cmdParameterAdd("@checkInTime", DbType.DateTime, initAfterStopTime, commander)

        Dim oldState As ConnectionState = mainDB.State
        Try
            If mainDB.State = ConnectionState.Closed Then
                mainDB.Open()
            End If
            qualifyParameterDBCommand(commander)
            commander.ExecuteNonQuery()
            Return True
        Catch ex As Exception
            displayError(ex, errorType.sql, False, "", True)
        Finally
            If oldState = ConnectionState.Closed Then
                mainDB.Close()
            End If
        End Try
        Return False
    End Function
#End Region

#Region "2.0 ingredcategory"

    ''' <summary>
    ''' Reads every ingredient category from the inventory database, sorted by the first name
    ''' column. Only the ID, both names and the parent are filled in.
    ''' </summary>
    Public Function getAllIngredCategory() As List(Of category)
        Dim sql As New StringBuilder
        Dim oneResult As New category
        Dim ret As New List(Of category)
        Dim mainDB As DbConnection = DBfactory.CreateConnection
        mainDB.ConnectionString = invConString
        Dim mainCommand As DbCommand = mainDB.CreateCommand
        mainCommand.CommandType = Data.CommandType.Text
        mainCommand.Connection = mainDB
        ' Sorting is by Name1, the column loaded into vName(0), so the list follows the first
        ' name.
        sql.Append("SELECT * FROM [ingredCategory] order by Name1 ASC")
        mainCommand.CommandText = sql.ToString
        Dim oldState As ConnectionState = mainDB.State
        Try
            If mainDB.State = ConnectionState.Closed Then
                mainDB.Open()
            End If
            qualifyParameterDBCommand(mainCommand)
            Dim dataReader As DbDataReader = mainCommand.ExecuteReader(CommandBehavior.Default)
            While dataReader.Read
                oneResult = New category
                ' name1 and name2 are read into slots 0 and 1 of vName; addNewIngredCategory and
                ' updateIngredCategory write them back from the same slots.
                oneResult.vCategoryID = dataReader("categoryID").ToString
                With oneResult
                    .vName(0) = dataReader("name1").ToString
                    .vName(1) = dataReader("name2").ToString
                    .vParentID = dataReader("parentID").ToString
                End With
                ret.Add(oneResult)
            End While
            dataReader.Close()
        Catch ex As Exception
            ret = New List(Of category)
            displayError(ex, errorType.sql, False, "", True)
        Finally
            If oldState = ConnectionState.Closed Then
                mainDB.Close()
            End If
        End Try
        Return ret
    End Function
    ''' <summary>
    ''' Loads one category by ID, including its XML setting.
    ''' </summary>
    Public Function getIngredCategory(initID As String) As category
        Dim sql As New StringBuilder
        Dim oneResult As New category
        Dim mainDB As DbConnection = DBfactory.CreateConnection
        mainDB.ConnectionString = invConString
        Dim mainCommand As DbCommand = mainDB.CreateCommand
        mainCommand.CommandType = Data.CommandType.Text
        mainCommand.Connection = mainDB
        sql.Append("SELECT * FROM ingredCategory where categoryID = ?")
        mainCommand.CommandText = sql.ToString
        cmdParameterAdd("@categoryID", DbType.String, initID, mainCommand)
        Dim oldState As ConnectionState = mainDB.State
        Try
            If mainDB.State = ConnectionState.Closed Then
                mainDB.Open()
            End If
            qualifyParameterDBCommand(mainCommand)
            Dim dataReader As DbDataReader = mainCommand.ExecuteReader(CommandBehavior.Default)
            ' If no row matches, the blank category created above is returned. If several rows
            ' match, each one replaces the last, so the final row wins.
            While dataReader.Read
                oneResult = New category
                oneResult.vCategoryID = dataReader("categoryID").ToString
                With oneResult
                    .vName(0) = dataReader("name1").ToString
                    .vName(1) = dataReader("name2").ToString
                    .vParentID = dataReader("parentID").ToString
                    ' Only this single-category read loads xmlSetting; categories from
                    ' getAllIngredCategory leave it unset.
                    .vXmlCategory = dataReader("xmlSetting").ToString


                End With
            End While
            dataReader.Close()
        Catch ex As Exception
            ' On error the caller gets a blank category, which looks the same as the not-found
            ' result.
            oneResult = New category
            displayError(ex, errorType.sql, False, "", True)
        Finally
            If oldState = ConnectionState.Closed Then
                mainDB.Close()
            End If
        End Try
        Return oneResult
    End Function
    ''' <summary>
    ''' Reports whether a category with the given ID exists by selecting only its ID column.
    ''' </summary>
    Public Function isExistIngredCategory(initID As String) As Boolean
        Dim ret As Boolean
        Dim sql As New StringBuilder
        Dim oneResult As New category
        Dim mainDB As DbConnection = DBfactory.CreateConnection
        mainDB.ConnectionString = invConString
        Dim mainCommand As DbCommand = mainDB.CreateCommand
        mainCommand.CommandType = Data.CommandType.Text
        mainCommand.Connection = mainDB
        sql.Append("SELECT categoryID FROM ingredCategory where categoryID = ?")
        mainCommand.CommandText = sql.ToString
        cmdParameterAdd("@categoryID", DbType.String, initID, mainCommand)
        Dim oldState As ConnectionState = mainDB.State
        Try
            If mainDB.State = ConnectionState.Closed Then
                mainDB.Open()
            End If
            qualifyParameterDBCommand(mainCommand)
            Dim dataReader As DbDataReader = mainCommand.ExecuteReader(CommandBehavior.Default)
            ' Any returned row sets the flag; the loop still reads to the end before the reader is
            ' closed.
            While dataReader.Read

                ret = True
            End While
            dataReader.Close()
        Catch ex As Exception
            oneResult = New category
            displayError(ex, errorType.sql, False, "", True)
        Finally
            If oldState = ConnectionState.Closed Then
                mainDB.Close()
            End If
        End Try
        ' ret starts as False, so both "no row" and an error before any row was read report False.
        Return ret
    End Function
    ''' <summary>
    ''' Deletes the category with the given ID. It returns True when at least one row was removed,
    ''' and False when none matched or the statement failed.
    ''' </summary>
    Public Function deleteIngredCategory(initCategoryID As String) As Boolean
        Dim sql As New StringBuilder
        Dim ret As Boolean = False
        Dim mainDB As DbConnection = DBfactory.CreateConnection
        mainDB.ConnectionString = invConString
        Dim commander As DbCommand = mainDB.CreateCommand
        commander.CommandType = Data.CommandType.Text
        commander.Connection = mainDB
        sql.AppendLine("DELETE FROM ingredCategory WHERE [categoryID] = ?")
        cmdParameterAdd("@categoryID", DbType.String, initCategoryID, commander)
        commander.CommandText = sql.ToString
        Dim oldState As ConnectionState = mainDB.State
        Try
            If mainDB.State = ConnectionState.Closed Then
                mainDB.Open()
            End If
            qualifyParameterDBCommand(commander)
            ' Unlike the inserts, any nonzero count counts as success here.
            If commander.ExecuteNonQuery = 0 Then
                ret = False
            Else
                ret = True
            End If
        Catch ex As Exception
            ret = False
            displayError(ex, errorType.sql, False, "", True)
        Finally
            If oldState = ConnectionState.Closed Then
                mainDB.Close()
            End If
        End Try
        Return ret
    End Function
    ''' <summary>
    ''' Inserts a new ingredient category and returns True only when exactly one row was added.
    ''' </summary>
    Public Function addNewIngredCategory(initCategory As category) As Boolean

        Dim mainDB As DbConnection = DBfactory.CreateConnection()
        mainDB.ConnectionString = invConString

        Dim commander As DbCommand = mainDB.CreateCommand()

        Dim sql As New StringBuilder
        Dim ret As Boolean = False

        commander.Connection = mainDB
        commander.CommandType = CommandType.Text
        sql.AppendLine(" INSERT INTO [ingredCategory]")
        sql.AppendLine(" ([categoryID]")
        sql.AppendLine(" ,[name1]")
        sql.AppendLine(" ,[name2]")
        sql.AppendLine(" ,[parentID]")
        sql.AppendLine(" ,[xmlSetting])")
        ' Five placeholders match the five columns; the parameters below follow the same order,
        ' starting with categoryID.
        sql.AppendLine(" VALUES (?,?,?,?,?)")

        With initCategory
            cmdParameterAdd("@categoryID", DbType.String, .vCategoryID, commander)
            cmdParameterAdd("@name1", DbType.String, .vName(0), commander)
            cmdParameterAdd("@name2", DbType.String, .vName(1), commander)
            cmdParameterAdd("@parentID", DbType.String, .vParentID, commander)
            cmdParameterAdd("@xmlSetting", DbType.String, .vXmlCategory, commander)
        End With

        commander.CommandText = sql.ToString
        Dim oldState As ConnectionState = mainDB.State
        Try
            If mainDB.State = ConnectionState.Closed Then
                mainDB.Open()
            End If
            qualifyParameterDBCommand(commander)
            ' A failed insert, for example a duplicate categoryID, goes to the Catch and returns
            ' False.
            If commander.ExecuteNonQuery = 1 Then
                ret = True
            Else
                ret = False
            End If
        Catch ex As Exception
            ret = False
            displayError(ex, errorType.sql, False, "", True)
        Finally
            If oldState = ConnectionState.Closed Then
                mainDB.Close()
            End If
        End Try
        Return ret
    End Function
    ''' <summary>
    ''' Overwrites both names, the parent and the XML setting of the category whose ID matches. It
    ''' returns True if at least one row changed.
    ''' </summary>
    Public Function updateIngredCategory(initCategory As category) As Boolean

        Dim mainDB As DbConnection = DBfactory.CreateConnection()
        mainDB.ConnectionString = invConString

        Dim commander As DbCommand = mainDB.CreateCommand()

        Dim sql As New StringBuilder
        Dim ret As Boolean = False

        commander.Connection = mainDB
        commander.CommandType = CommandType.Text
        sql.AppendLine(" UPDATE [ingredCategory]")
        sql.AppendLine(" SET [name1] = ?")
        sql.AppendLine(" ,[name2] = ?")
        sql.AppendLine(" ,[parentID] = ?")
        sql.AppendLine(" ,[xmlSetting] = ?")
        ' The key comes last in the statement, after the four SET values.
        sql.AppendLine(" WHERE [categoryID] = ? ")

        With initCategory
            cmdParameterAdd("@name1", DbType.String, .vName(0), commander)
            cmdParameterAdd("@name2", DbType.String, .vName(1), commander)
            cmdParameterAdd("@parentID", DbType.String, .vParentID, commander)
            cmdParameterAdd("@xmlSetting", DbType.String, .vXmlCategory, commander)
            ' categoryID is added last to match the WHERE placeholder. Moving it earlier would
            ' bind the values to the wrong columns.
            cmdParameterAdd("@categoryID", DbType.String, .vCategoryID, commander)
        End With

        commander.CommandText = sql.ToString
        Dim oldState As ConnectionState = mainDB.State
        Try
            If mainDB.State = ConnectionState.Closed Then
                mainDB.Open()
            End If
            qualifyParameterDBCommand(commander)
            ' A zero count means no category had that ID, and it is reported as False the same way
            ' as an error.
            If commander.ExecuteNonQuery = 0 Then
                ret = False
            Else
                ret = True
            End If
        Catch ex As Exception
            ret = False
            displayError(ex, errorType.sql, False, "", True)
        Finally
            If oldState = ConnectionState.Closed Then
                mainDB.Close()
            End If
        End Try
        Return ret
    End Function


#End Region

End Class

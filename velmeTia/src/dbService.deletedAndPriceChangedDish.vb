' Builds and runs read-only reports over the transactionPos order tables for dishes and sub-dishes
' that were deleted or had their price changed within a time window. Every function follows the
' same path: build SQL with positional ? placeholders, append a clause for each optional filter,
' add a matching parameter for each clause in the same order, open a new connection, and read the
' rows into returnData records or a single count. The terminal filter is switched off by the
' sentinel -1, and the employee and store filters by empty strings. On failure the exception goes
' to displayError, after which the list functions return an empty list and the count functions
' return -1 unless a count was already read.
Imports System.Data.Common
Imports System.Text

Partial Public Class dbService

    ''' <summary>
    ''' Returns one record for each orderDish row whose deletedStatus is above zero and whose order
    ''' falls between initStartTime and initStopTime inclusive. The window is measured on
    ''' invoiceOrderTime when isInvoiceTime is True and on checkInTime otherwise. Example:
    ''' isInvoiceTime False, initTerminalNo 3, initStoreID "A" and no employee give the filter
    ''' checkInTime BETWEEN ? AND ? and deletedStatus &gt; 0 and terminalNo = ? and storeID = ?,
    ''' with four parameters bound in order: start, stop, 3, "A".
    ''' </summary>
    Public Function getDeletedDishSummary(ByVal initStartTime As Date, ByVal initStopTime As Date,
                                          Optional ByVal initTerminalNo As Integer = -1,
                                          Optional ByVal initEmployeeID As String = "",
                                          Optional isInvoiceTime As Boolean = False,
                                          Optional ByVal initStoreID As String = "") As List(Of returnData)
        ' Each call builds its own connection from DBfactory and trnConString, and no connection
        ' is kept between calls.
        Dim trnConn As DbConnection = DBfactory.CreateConnection()
        trnConn.ConnectionString = trnConString

        Dim trnCmd As DbCommand = trnConn.CreateCommand()
        Dim trnDbDataReader As DbDataReader
        Dim strSQL As New StringBuilder
        Dim jsonList As New List(Of returnData)

        trnCmd.Connection = trnConn
        trnCmd.CommandType = CommandType.Text

        ' Values are marked with positional ? placeholders. The order in which parameters are
        ' added further down must therefore match the order in which their placeholders appear in
        ' this text.
        strSQL.Append("SELECT [invoiceNo],[orderStatus],[orderDishID],orderTable.[orderID] ,dishTable.[quantity],[itemID],dishTable.[tables],[size],[status],[initialOrderBy]")
        strSQL.Append(" ,[price],[printTime],[deletedBy],[comment],checkInTime")
        strSQL.Append(" FROM [transactionPos].[dbo].[orderDish] as dishTable inner join [transactionPos].[dbo].[order] as orderTable")
        strSQL.Append(" on dishTable.orderID = orderTable.orderID ")
        ' Only one of the two time columns is filtered, and the other is ignored. BETWEEN includes
        ' both endpoints, so a row stamped exactly at initStopTime is returned.
        If isInvoiceTime Then
            strSQL.Append(" where [invoiceOrderTime] BETWEEN ? AND ? and dishTable.deletedStatus > 0 ")
        Else
            strSQL.Append(" where [checkInTime] BETWEEN ? AND ? and dishTable.deletedStatus > 0 ")
        End If
        ' -1 is the sentinel for any terminal, so a terminal actually numbered -1 cannot be
        ' filtered on.
        If initTerminalNo <> -1 Then
            strSQL.Append(" and [terminalNo] = ?")
        End If
        ' An empty string means no filter. The same test guards the matching parameter below, and
        ' the two must stay paired or every later value binds to the wrong placeholder.
        If initEmployeeID <> "" Then strSQL.Append(" and [initialOrderBy] = ?")
        If initStoreID <> "" Then strSQL.Append(" and [storeID] = ?")
        ' Both sort keys are ascending, so rows come back by check-in time, with ties broken by
        ' invoice number.
        strSQL.Append(" order by checkInTime, invoiceNo asc")
        trnCmd.CommandText = strSQL.ToString

        ' Parameters are added in the same order as the placeholders above: start, stop, then
        ' terminal, employee and store, each only when its clause was appended.
        If isInvoiceTime Then
            cmdParameterAdd("@invoiceOrderTime", DbType.DateTime, initStartTime, trnCmd)
            cmdParameterAdd("@invoiceOrderTime1", DbType.DateTime, initStopTime, trnCmd)
        Else
            cmdParameterAdd("@checkInTime", DbType.DateTime, initStartTime, trnCmd)
            cmdParameterAdd("@checkInTime2", DbType.DateTime, initStopTime, trnCmd)
        End If

        If initTerminalNo <> -1 Then
            cmdParameterAdd("@terminalNo", DbType.Int32, initTerminalNo, trnCmd)
        End If
        If initEmployeeID <> "" Then cmdParameterAdd("@initialOrderBy", DbType.String, initEmployeeID, trnCmd)
        If initStoreID <> "" Then cmdParameterAdd("@storeID", DbType.String, initStoreID, trnCmd)

        ' The state is captured before opening. Because the connection was just created it is
        ' Closed, so the Finally block closes it whether the read succeeds or fails.
        Dim prevconnstate As ConnectionState = trnConn.State
        Try
            If trnConn.State = ConnectionState.Closed Then
                trnConn.Open()
            End If
            ' qualifyParameterDBCommand is called on the open connection after every parameter has
            ' been added and before execution. A parameter added after this call would not pass
            ' through it.
            qualifyParameterDBCommand(trnCmd)

            trnDbDataReader = trnCmd.ExecuteReader(CommandBehavior.Default)
            Do While trnDbDataReader.Read
                Dim rec As New returnData
                ' ToString turns a DBNull into an empty string, but CStr, CDbl, CInt and CDate
                ' throw on DBNull. A NULL in orderStatus, quantity, size, invoiceNo, price,
                ' printTime or checkInTime therefore aborts the whole read.
                rec.vOrderID = trnDbDataReader("orderID").ToString
                rec.vOrderDishID = trnDbDataReader("orderDishID").ToString
                rec.vOrderstatus = CStr(trnDbDataReader("orderStatus"))
                rec.vTable = trnDbDataReader("tables").ToString
                rec.vQuantity = CDbl(trnDbDataReader("quantity"))
                rec.vItemID = trnDbDataReader("itemID").ToString
                rec.vSize = CInt(trnDbDataReader("size"))
                rec.vStatus = trnDbDataReader("status").ToString
                rec.vInvoiceNo = CDbl(trnDbDataReader("invoiceNo"))
                rec.vPrice = CDbl(trnDbDataReader("price"))
                rec.vPrintTime = CDate(trnDbDataReader("printTime"))
                ' The deletedBy column goes into vNameByID, the same field the deleted sub-dish
                ' report fills from the comment text instead.
                rec.vNameByID = trnDbDataReader("deletedBy").ToString
                rec.vComment = trnDbDataReader("comment").ToString
                rec.vInitialOrderBy = trnDbDataReader("initialOrderBy").ToString
                rec.vCheckInTime = CDate(trnDbDataReader("checkInTime"))
                jsonList.Add(rec)
            Loop
            trnDbDataReader.Close()

        Catch ex As Exception
            ' A failure discards any rows already read, so the caller gets either every matching
            ' row or an empty list. An empty list also results when nothing matched, so the two
            ' cases look the same to the caller.
            jsonList = New List(Of returnData)
            displayError(ex, defineVariable.errorType.sql, True, "", True)
        Finally
            If prevconnstate = ConnectionState.Closed Then trnConn.Close()
        End Try

        Return jsonList
    End Function

    ''' <summary>
    ''' Counts orderDish rows with priceChange above zero under the same time window and filters as
    ''' getDishPriceChangedSummary, plus an optional raw condition. On failure the Catch sets the
    ''' result back to -1, which lets a caller tell an error from a real count of 0.
    ''' </summary>
    Public Function getDishPriceChangedSummaryCount(ByVal initStartTime As Date, ByVal initStopTime As Date,
                                       Optional ByVal initTerminalNo As Integer = -1,
                                       Optional ByVal initEmployeeID As String = "",
                                       Optional isInvoiceTime As Boolean = False,
                                       Optional ByVal initStoreID As String = "",
                                       Optional ByVal initSqlClause As String = "") As Double
        Dim trnConn As DbConnection = DBfactory.CreateConnection()
        trnConn.ConnectionString = trnConString

        Dim trnCmd As DbCommand = trnConn.CreateCommand()
        Dim trnDbDataReader As DbDataReader
        Dim strSQL As New StringBuilder
        Dim sqlparams As New ArrayList

        trnCmd.Connection = trnConn
        trnCmd.CommandType = CommandType.Text
        ' Gives the count query 90 seconds before the provider aborts it, while the list functions
        ' keep the provider default.
        trnCmd.CommandTimeout = 90
        ' -1 remains the result if no row is read.
        Dim val As Double = -1

        strSQL.Append("SELECT count(*) as countA ")
        strSQL.Append(" FROM [transactionPos].[dbo].[orderDish] as dishTable inner join [transactionPos].[dbo].[order] as orderTable")
        strSQL.Append(" on dishTable.orderID = orderTable.orderID ")
        If isInvoiceTime Then
            strSQL.Append(" where [invoiceOrderTime] BETWEEN ? AND ? and  priceChange > 0 ")
        Else
            strSQL.Append(" where [checkInTime] BETWEEN ? AND ? and  priceChange > 0 ")
        End If
        If initTerminalNo <> -1 Then
            strSQL.Append(" and [terminalNo] = ?")
        End If
        If initEmployeeID <> "" Then strSQL.Append(" and [initialOrderBy] = ?")
        If initStoreID <> "" Then strSQL.Append(" and [storeID] = ?")
        ' initSqlClause is appended verbatim after the bound filters, with its own " and " prefix,
        ' and no parameter is added for it. It must therefore be a complete condition with no ?
        ' placeholder, or the placeholder count stops matching the parameters. Example: "itemID =
        ' 5" ends the WHERE with and itemID = 5, and an empty string leaves the WHERE unchanged.
        If initSqlClause <> "" Then
            strSQL.Append(" and " & initSqlClause)
        End If
        trnCmd.CommandText = strSQL.ToString

        If isInvoiceTime Then
            cmdParameterAdd("@invoiceOrderTime", DbType.DateTime, initStartTime, trnCmd)
            cmdParameterAdd("@invoiceOrderTime1", DbType.DateTime, initStopTime, trnCmd)
        Else
            cmdParameterAdd("@checkInTime", DbType.DateTime, initStartTime, trnCmd)
            cmdParameterAdd("@checkInTime2", DbType.DateTime, initStopTime, trnCmd)
        End If
        If initTerminalNo <> -1 Then
            cmdParameterAdd("@terminalNo", DbType.Int32, initTerminalNo, trnCmd)
        End If
        If initEmployeeID <> "" Then
            cmdParameterAdd("@initialOrderBy", DbType.String, initEmployeeID, trnCmd)
        End If
        If initStoreID <> "" Then
            cmdParameterAdd("@storeID", DbType.String, initStoreID, trnCmd)
        End If

        Dim prevconnstate As ConnectionState = trnConn.State
        Try
            If trnConn.State = ConnectionState.Closed Then
                trnConn.Open()
            End If
            qualifyParameterDBCommand(trnCmd)

            trnDbDataReader = trnCmd.ExecuteReader(CommandBehavior.Default)

            ' count(*) without GROUP BY returns exactly one row, so the loop assigns once. The
            ' countA value goes through posCommonApi.valDB with 0 as its second argument.
            Do While trnDbDataReader.Read
                val = posCommonApi.valDB(trnDbDataReader("countA"), 0)
            Loop
            trnDbDataReader.Close()

        Catch ex As Exception
            val = -1
            displayError(ex, defineVariable.errorType.sql, True, "", True)
        Finally
            If prevconnstate = ConnectionState.Closed Then trnConn.Close()
        End Try

        Return val
    End Function

    ''' <summary>
    ''' Lists orderDish rows with priceChange above zero, using the same filters and parameter order
    ''' as getDeletedDishSummary. There is no ORDER BY, so row order is left to the database.
    ''' initialOrderBy is neither selected nor read, so vInitialOrderBy is not filled here.
    ''' </summary>
    Public Function getDishPriceChangedSummary(ByVal initStartTime As Date, ByVal initStopTime As Date,
                                          Optional ByVal initTerminalNo As Integer = -1,
                                          Optional ByVal initEmployeeID As String = "",
                                          Optional isInvoiceTime As Boolean = False,
                                          Optional ByVal initStoreID As String = "") As List(Of returnData)
        Dim trnConn As DbConnection = DBfactory.CreateConnection()
        trnConn.ConnectionString = trnConString

        Dim trnCmd As DbCommand = trnConn.CreateCommand()
        Dim trnDbDataReader As DbDataReader
        Dim strSQL As New StringBuilder
        Dim jsonList As New List(Of returnData)

        trnCmd.Connection = trnConn
        trnCmd.CommandType = CommandType.Text

        ' checkInTime moves into the main column list here, and initialOrderBy is left out.
        strSQL.Append("SELECT [invoiceNo],[orderStatus],[orderDishID],orderTable.[orderID] ,dishTable.[quantity],[itemID],dishTable.[tables],[size],[status],[checkInTime]")
        strSQL.Append(" ,[price],[printTime],[deletedBy],[comment] ")
        strSQL.Append(" FROM [transactionPos].[dbo].[orderDish] as dishTable inner join [transactionPos].[dbo].[order] as orderTable")
        strSQL.Append(" on dishTable.orderID = orderTable.orderID ")
        If isInvoiceTime Then
            strSQL.Append(" where [invoiceOrderTime] BETWEEN ? AND ? and  priceChange > 0 ")
        Else
            strSQL.Append(" where [checkInTime] BETWEEN ? AND ? and  priceChange > 0 ")
        End If
        If initTerminalNo <> -1 Then
            strSQL.Append(" and [terminalNo] = ?")
        End If
        If initEmployeeID <> "" Then strSQL.Append(" and [initialOrderBy] = ?")
        If initStoreID <> "" Then strSQL.Append(" and [storeID] = ?")
        ' No sort clause is appended, unlike in the deleted-dish list.
        trnCmd.CommandText = strSQL.ToString

        If isInvoiceTime Then
            cmdParameterAdd("@invoiceOrderTime", DbType.DateTime, initStartTime, trnCmd)
            cmdParameterAdd("@invoiceOrderTime1", DbType.DateTime, initStopTime, trnCmd)
        Else
            cmdParameterAdd("@checkInTime", DbType.DateTime, initStartTime, trnCmd)
            cmdParameterAdd("@checkInTime2", DbType.DateTime, initStopTime, trnCmd)
        End If

        If initTerminalNo <> -1 Then
            cmdParameterAdd("@terminalNo", DbType.Int32, initTerminalNo, trnCmd)
        End If
        If initEmployeeID <> "" Then cmdParameterAdd("@initialOrderBy", DbType.String, initEmployeeID, trnCmd)
        If initStoreID <> "" Then cmdParameterAdd("@storeID", DbType.String, initStoreID, trnCmd)

        Dim prevconnstate As ConnectionState = trnConn.State
        Try
            If trnConn.State = ConnectionState.Closed Then
                trnConn.Open()
            End If
            qualifyParameterDBCommand(trnCmd)

            trnDbDataReader = trnCmd.ExecuteReader(CommandBehavior.Default)

            Do While trnDbDataReader.Read
                Dim rec As New returnData
                rec.vOrderID = trnDbDataReader("orderID").ToString
                ' orderStatus goes through CStr, so a NULL there aborts the read, as do the CDbl,
                ' CInt and CDate columns below.
                rec.vOrderstatus = CStr(trnDbDataReader("orderStatus"))
                rec.vOrderDishID = trnDbDataReader("orderDishID").ToString
                rec.vTable = trnDbDataReader("tables").ToString
                rec.vQuantity = CDbl(trnDbDataReader("quantity"))
                rec.vItemID = trnDbDataReader("itemID").ToString
                rec.vSize = CInt(trnDbDataReader("size"))
                rec.vStatus = trnDbDataReader("status").ToString
                rec.vInvoiceNo = CDbl(trnDbDataReader("invoiceNo"))
                rec.vPrice = CDbl(trnDbDataReader("price"))
                rec.vPrintTime = CDate(trnDbDataReader("printTime"))
                rec.vNameByID = trnDbDataReader("deletedBy").ToString
                rec.vComment = trnDbDataReader("comment").ToString
                rec.vCheckInTime = CDate(trnDbDataReader("checkInTime"))
                jsonList.Add(rec)
            Loop
            trnDbDataReader.Close()

        Catch ex As Exception
            ' The same all-or-nothing rule as the deleted-dish list: on failure the caller gets an
            ' empty list, never a partial one.
            jsonList = New List(Of returnData)
            displayError(ex, defineVariable.errorType.sql, True, "", True)
        Finally
            If prevconnstate = ConnectionState.Closed Then trnConn.Close()
        End Try

        Return jsonList
    End Function

    ''' <summary>
    ''' Lists orderSubDish rows with deletedStatus above zero. They are joined through orderDish to
    ''' order so that each sub-dish row carries its order's orderID, orderStatus and invoiceNo. Rows
    ''' are sorted by checkInTime, then invoiceNo.
    ''' </summary>
    Public Function getDeletedSubDishSummary(ByVal initStartTime As Date, ByVal initStopTime As Date,
                                             Optional ByVal initTerminalNo As Integer = -1,
                                             Optional ByVal initEmployeeID As String = "",
                                             Optional isInvoiceTime As Boolean = False,
                                             Optional ByVal initStoreID As String = "") As List(Of returnData)
        Dim trnConn As DbConnection = DBfactory.CreateConnection()
        trnConn.ConnectionString = trnConString

        Dim trnCmd As DbCommand = trnConn.CreateCommand()
        Dim trnDbDataReader As DbDataReader
        Dim strSQL As New StringBuilder
        Dim jsonList As New List(Of returnData)

        trnCmd.Connection = trnConn
        trnCmd.CommandType = CommandType.Text
        strSQL.Append("SELECT orderTable.[orderID],orderTable.[orderStatus],orderTable.[invoiceNo], dishSubTable.[status],dishSubTable.[quantity],dishSubTable.[type],[initialOrderBy],")
        strSQL.Append(" dishSubTable.[itemID],dishSubTable.[size],dishSubTable.[status],dishSubTable.[price],dishSubTable.[comment],checkInTime")
        ' Inner joins drop any sub-dish whose orderDish or order row is missing, so such rows
        ' never appear in the report.
        strSQL.Append(" FROM [transactionPos].[dbo].[orderSubDish] as dishSubTable inner join [transactionPos].[dbo].[orderDish] as dishTable")
        strSQL.Append(" on dishSubTable.orderDishID = dishTable.orderDishID inner join [transactionPos].[dbo].[order] as orderTable")
        strSQL.Append(" on dishTable.orderID = orderTable.orderID")
        If isInvoiceTime Then
            strSQL.Append(" where [invoiceOrderTime] BETWEEN ? AND ? and dishSubTable.deletedStatus > 0 ")
        Else
            strSQL.Append(" where [checkInTime] BETWEEN ? AND ? and dishSubTable.deletedStatus > 0 ")
        End If
        If initTerminalNo <> -1 Then
            strSQL.Append(" and [terminalNo] = ?")
        End If
        If initEmployeeID <> "" Then strSQL.Append(" and [initialOrderBy] = ?")
        If initStoreID <> "" Then strSQL.Append(" and [storeID] = ?")
        ' Same ordering as the deleted-dish list, so the two deleted reports can be read side by
        ' side.
        strSQL.Append(" order by checkInTime, invoiceNo asc")

        trnCmd.CommandText = strSQL.ToString

        If isInvoiceTime Then
            cmdParameterAdd("@invoiceOrderTime", DbType.DateTime, initStartTime, trnCmd)
            cmdParameterAdd("@invoiceOrderTime1", DbType.DateTime, initStopTime, trnCmd)
        Else
            cmdParameterAdd("@checkInTime", DbType.DateTime, initStartTime, trnCmd)
            cmdParameterAdd("@checkInTime2", DbType.DateTime, initStopTime, trnCmd)
        End If

        If initTerminalNo <> -1 Then
            cmdParameterAdd("@terminalNo", DbType.Int32, initTerminalNo, trnCmd)
        End If
        If initEmployeeID <> "" Then cmdParameterAdd("@initialOrderBy", DbType.String, initEmployeeID, trnCmd)
        If initStoreID <> "" Then cmdParameterAdd("@storeID", DbType.String, initStoreID, trnCmd)

        Dim prevconnstate As ConnectionState = trnConn.State
        Try
            If trnConn.State = ConnectionState.Closed Then
                trnConn.Open()
            End If

            qualifyParameterDBCommand(trnCmd)

            trnDbDataReader = trnCmd.ExecuteReader(CommandBehavior.Default)

            Do While trnDbDataReader.Read
                Dim rec As New returnData
                ' Sub-dish records leave vTable, vOrderDishID and vPrintTime unset because those
                ' columns are not selected, and vType is filled only by the sub-dish functions.
                With rec
                    .vOrderID = trnDbDataReader("orderID").ToString
                    .vOrderstatus = CStr(trnDbDataReader("orderStatus"))
                    .vQuantity = CDbl(trnDbDataReader("quantity"))
                    .vItemID = trnDbDataReader("itemID").ToString
                    .vSize = CInt(trnDbDataReader("size"))
                    .vStatus = trnDbDataReader("status").ToString
                    .vInvoiceNo = CDbl(trnDbDataReader("invoiceNo"))
                    .vPrice = CDbl(trnDbDataReader("price"))
                    .vComment = trnDbDataReader("comment").ToString
                    .vType = CInt(trnDbDataReader("type"))
                    .vInitialOrderBy = trnDbDataReader("initialOrderBy").ToString
                    ' The name of whoever deleted the row comes from a deletedByID tag inside the
                    ' comment text, read through posCommonApi.getSingleTagXml, not from a column.
                    ' The inner Try swallows any exception from that lookup, including one from
                    ' calling ToString on a Nothing result. A bad comment then leaves vNameByID
                    ' unset instead of emptying the whole list.
                    Try
                        .vNameByID = posCommonApi.getSingleTagXml(.vComment, "deletedByID").ToString
                    Catch ex As Exception
                    End Try
                    ' checkInTime is still converted with CDate outside the inner Try, so a NULL
                    ' here aborts the whole read.
                    .vCheckInTime = CDate(trnDbDataReader("checkInTime"))
                End With
                jsonList.Add(rec)
            Loop
            trnDbDataReader.Close()

        Catch ex As Exception
            ' An outer failure discards every sub-dish already read and returns an empty list.
            jsonList = New List(Of returnData)
            displayError(ex, defineVariable.errorType.sql, True, "", True)
        Finally
            If prevconnstate = ConnectionState.Closed Then trnConn.Close()
        End Try

        Return jsonList
    End Function

    ''' <summary>
    ''' Counts orderSubDish rows with priceChange above zero, using the same joins as the sub-dish
    ''' lists. The optional initSqlClause follows the same rule as in
    ''' getDishPriceChangedSummaryCount. The Catch here does not assign val, so the result after a
    ''' failure is whatever was last assigned, -1 unless the count had already been read.
    ''' </summary>
    Public Function getSubDishPriceChangedSummaryCount(ByVal initStartTime As Date, ByVal initStopTime As Date,
                                             Optional ByVal initTerminalNo As Integer = -1,
                                             Optional ByVal initEmployeeID As String = "",
                                             Optional isInvoiceTime As Boolean = False,
                                             Optional ByVal initStoreID As String = "",
                                             Optional ByVal initSqlClause As String = "") As Double
        Dim trnConn As DbConnection = DBfactory.CreateConnection()
        trnConn.ConnectionString = trnConString

        Dim trnCmd As DbCommand = trnConn.CreateCommand()
        Dim trnDbDataReader As DbDataReader
        Dim strSQL As New StringBuilder
        Dim sqlparams As New List(Of String)
        Dim val As Double = -1

        trnCmd.Connection = trnConn
        trnCmd.CommandType = CommandType.Text
        ' The same 90-second limit as the other count function.
        trnCmd.CommandTimeout = 90

        strSQL.Append("SELECT  count(*) as countA")
        strSQL.Append(" FROM [transactionPos].[dbo].[orderSubDish] as dishSubTable inner join [transactionPos].[dbo].[orderDish] as dishTable")
        strSQL.Append(" on dishSubTable.orderDishID = dishTable.orderDishID inner join [transactionPos].[dbo].[order] as orderTable")
        strSQL.Append(" on dishTable.orderID = orderTable.orderID")
        If isInvoiceTime Then
            strSQL.Append(" where [invoiceOrderTime] BETWEEN ? AND ? and dishSubTable.priceChange > 0 ")
        Else
            strSQL.Append(" where [checkInTime] BETWEEN ? AND ? and dishSubTable.priceChange > 0 ")
        End If
        If initTerminalNo <> -1 Then
            strSQL.Append(" and [terminalNo] = ?")
        End If
        If initEmployeeID <> "" Then strSQL.Append(" and [initialOrderBy] = ?")
        If initStoreID <> "" Then strSQL.Append(" and [storeID] = ?")
        ' Appended verbatim with no parameter, so the clause must contain no ? placeholder.
        If initSqlClause <> "" Then
            strSQL.Append(" and " & initSqlClause)
        End If
        trnCmd.CommandText = strSQL.ToString
        ' Parameters follow placeholder order: start, stop, then terminal, employee and store when
        ' present.
        If isInvoiceTime Then
            cmdParameterAdd("@invoiceOrderTime", DbType.DateTime, initStartTime, trnCmd)
            cmdParameterAdd("@invoiceOrderTime1", DbType.DateTime, initStopTime, trnCmd)
        Else
            cmdParameterAdd("@checkInTime", DbType.DateTime, initStartTime, trnCmd)
            cmdParameterAdd("@checkInTime2", DbType.DateTime, initStopTime, trnCmd)
        End If
        If initTerminalNo <> -1 Then
            cmdParameterAdd("@terminalNo", DbType.Int32, initTerminalNo, trnCmd)
        End If
        If initEmployeeID <> "" Then cmdParameterAdd("@initialOrderBy", DbType.String, initEmployeeID, trnCmd)
        If initStoreID <> "" Then cmdParameterAdd("@storeID", DbType.String, initStoreID, trnCmd)

        Dim prevconnstate As ConnectionState = trnConn.State
        Try
            If trnConn.State = ConnectionState.Closed Then
                trnConn.Open()
            End If

            qualifyParameterDBCommand(trnCmd)

            trnDbDataReader = trnCmd.ExecuteReader(CommandBehavior.Default)

            ' The count query yields one row, so val is set once from countA.
            Do While trnDbDataReader.Read
                val = posCommonApi.valDB(trnDbDataReader("countA"), 0)
            Loop
            trnDbDataReader.Close()

        Catch ex As Exception
            Dim sqlList As New List(Of String)
            displayError(ex, defineVariable.errorType.sql, True, "", True)
        Finally
            If prevconnstate = ConnectionState.Closed Then trnConn.Close()
        End Try

        Return val
    End Function

    ''' <summary>
    ''' Lists orderSubDish rows with priceChange above zero, with the same joins and filters as
    ''' getDeletedSubDishSummary but no ORDER BY. It neither selects initialOrderBy nor parses the
    ''' comment, so vInitialOrderBy and vNameByID are left unfilled.
    ''' </summary>
    Public Function getSubDishPriceChangedSummary(ByVal initStartTime As Date, ByVal initStopTime As Date,
                                             Optional ByVal initTerminalNo As Integer = -1,
                                             Optional ByVal initEmployeeID As String = "",
                                             Optional isInvoiceTime As Boolean = False,
                                             Optional ByVal initStoreID As String = "") As List(Of returnData)
        Dim trnConn As DbConnection = DBfactory.CreateConnection()
        trnConn.ConnectionString = trnConString

        Dim trnCmd As DbCommand = trnConn.CreateCommand()
        Dim trnDbDataReader As DbDataReader
        Dim strSQL As New StringBuilder
        Dim jsonList As New List(Of returnData)

        trnCmd.Connection = trnConn
        trnCmd.CommandType = CommandType.Text
        strSQL.Append("SELECT orderTable.[orderID],orderTable.[orderStatus],orderTable.[invoiceNo], dishSubTable.[status],dishSubTable.[quantity],dishSubTable.[type],")
        strSQL.Append(" dishSubTable.[itemID],dishSubTable.[size],dishSubTable.[status],dishSubTable.[price],dishSubTable.[comment],checkInTime ")
        strSQL.Append(" FROM [transactionPos].[dbo].[orderSubDish] as dishSubTable inner join [transactionPos].[dbo].[orderDish] as dishTable")
        strSQL.Append(" on dishSubTable.orderDishID = dishTable.orderDishID inner join [transactionPos].[dbo].[order] as orderTable")
        strSQL.Append(" on dishTable.orderID = orderTable.orderID")
        If isInvoiceTime Then
            ' The window applies to the order's time column, so a sub-dish is included by when its
            ' order was checked in or invoiced, not by any time of its own.
            strSQL.Append(" where [invoiceOrderTime] BETWEEN ? AND ? and dishSubTable.priceChange > 0 ")
        Else
            strSQL.Append(" where [checkInTime] BETWEEN ? AND ? and dishSubTable.priceChange > 0 ")
        End If
        If initTerminalNo <> -1 Then
            strSQL.Append(" and [terminalNo] = ?")
        End If
        If initEmployeeID <> "" Then strSQL.Append(" and [initialOrderBy] = ?")
        If initStoreID <> "" Then strSQL.Append(" and [storeID] = ?")

        trnCmd.CommandText = strSQL.ToString

        If isInvoiceTime Then
            cmdParameterAdd("@invoiceOrderTime", DbType.DateTime, initStartTime, trnCmd)
            cmdParameterAdd("@invoiceOrderTime1", DbType.DateTime, initStopTime, trnCmd)
        Else
            cmdParameterAdd("@checkInTime", DbType.DateTime, initStartTime, trnCmd)
            cmdParameterAdd("@checkInTime2", DbType.DateTime, initStopTime, trnCmd)
        End If

        If initTerminalNo <> -1 Then
            cmdParameterAdd("@terminalNo", DbType.Int32, initTerminalNo, trnCmd)
        End If
        If initEmployeeID <> "" Then cmdParameterAdd("@initialOrderBy", DbType.String, initEmployeeID, trnCmd)
        If initStoreID <> "" Then cmdParameterAdd("@storeID", DbType.String, initStoreID, trnCmd)

        Dim prevconnstate As ConnectionState = trnConn.State
        Try
            If trnConn.State = ConnectionState.Closed Then
                trnConn.Open()
            End If

            qualifyParameterDBCommand(trnCmd)

            trnDbDataReader = trnCmd.ExecuteReader(CommandBehavior.Default)

            Do While trnDbDataReader.Read
                Dim rec As New returnData
                rec.vOrderID = trnDbDataReader("orderID").ToString
                rec.vOrderstatus = CStr(trnDbDataReader("orderStatus"))
                rec.vQuantity = CDbl(trnDbDataReader("quantity"))
                rec.vItemID = trnDbDataReader("itemID").ToString
                rec.vSize = CInt(trnDbDataReader("size"))
                rec.vStatus = trnDbDataReader("status").ToString
                rec.vInvoiceNo = CDbl(trnDbDataReader("invoiceNo"))
                rec.vPrice = CDbl(trnDbDataReader("price"))
                rec.vComment = trnDbDataReader("comment").ToString
                ' type is converted with CInt, so a NULL type aborts the read like the other
                ' converted columns.
                rec.vType = CInt(trnDbDataReader("type"))
                rec.vCheckInTime = CDate(trnDbDataReader("checkInTime"))
                jsonList.Add(rec)
            Loop
            trnDbDataReader.Close()

        Catch ex As Exception
            ' On failure every record already read is discarded, and an empty list is returned
            ' after displayError.
            jsonList = New List(Of returnData)
            displayError(ex, defineVariable.errorType.sql, True, "", True)
        Finally
            If prevconnstate = ConnectionState.Closed Then trnConn.Close()
        End Try

        Return jsonList
    End Function

End Class

' Reads and writes point-of-sale transaction tables: open table assignments joined to their
' orders, pay-out records, and single reservations. Each method creates a new connection from
' DBfactory using trnConString, which getAllPayout can override. It builds SQL text with
' positional ? placeholders and binds values through cmdParameterAdd in the same order the
' placeholders appear. It then opens the connection, calls qualifyParameterDBCommand and executes
' the command. Errors raised during execution go to displayError and become False, an empty list
' or a default object. Finally closes the connection only if it was closed at the start, which is
' always true for a newly created connection.
Imports System.Data.Common
Imports Newtonsoft.Json

Partial Public Class dbService

    ''' <summary>
    ''' Removes every tableStatus row linked to the given order, which frees the table from that
    ''' order. Returns True whenever the statement runs without an exception, even if no row
    ''' matched. The pay-out methods below instead require exactly one affected row.
    ''' </summary>
    Public Function deleteTableStatus(ByVal initOrderID As String) As Boolean
        Dim m_ComText As New System.Text.StringBuilder
        Dim DBcon As DbConnection = DBfactory.CreateConnection
        DBcon.ConnectionString = trnConString
        Dim DBcmd As DbCommand = DBcon.CreateCommand
        DBcmd.CommandType = CommandType.Text
        DBcmd.Connection = DBcon

        m_ComText.Append("DELETE FROM [transactionPos].[dbo].[tableStatus] WHERE [orderID] = ?")

        ' The placeholder is positional, so the parameter name is not matched against the SQL;
        ' only its position counts.
        cmdParameterAdd("@orderID", DbType.String, initOrderID, DBcmd)

        DBcmd.CommandText = m_ComText.ToString

        ' Records the state before opening so Finally closes only a connection this method opened
        ' itself.
        Dim connState As ConnectionState = DBcon.State
        Try
            If DBcon.State = ConnectionState.Closed Then DBcon.Open()
            ' Called after Open and after all parameters are added, so it sees the final parameter
            ' list on a live connection.
            qualifyParameterDBCommand(DBcmd)
            DBcmd.ExecuteNonQuery()
            deleteTableStatus = True
        Catch ex As Exception
            deleteTableStatus = False
            Call displayError(ex, errorType.sql, True, "", True)
        Finally
            If connState = ConnectionState.Closed Then
                DBcon.Close()
            End If
        End Try
    End Function

    ''' <summary>
    ''' Lists open orders in a section whose tables are not in the layout table, called float tables
    ''' here. tableStatus joins to order only, and the section is matched on tableStatus.sectionID
    ''' instead of the layout's section. Unlike getTableStatus, there is no order-type filter and no
    ''' host or children columns.
    ''' </summary>
    Public Function getFloatTableStatus(ByVal initStartTime As Date, ByVal initStopTime As Date _
                                        , ByVal initTableSectionID As String _
                                        , Optional ByVal initTableID As String = "" _
                                       , Optional ByVal initIsShowPaidOrderUntilClearTable As Boolean = False) As List(Of tableStatus)

        Dim DBcon As DbConnection = DBfactory.CreateConnection
        DBcon.ConnectionString = trnConString
        Dim DBcmd As DbCommand = DBcon.CreateCommand
        Dim DBread As DbDataReader
        Dim m_ComText As New System.Text.StringBuilder
        Dim orderData As New List(Of tableStatus)
        Dim initOrderData As New tableStatus
        DBcmd.Connection = DBcon
        DBcmd.CommandType = CommandType.Text


        ' Only these columns are read back; adding a field to the result needs both a column here
        ' and an assignment in the read loop.
        m_ComText.Append("SELECT x.[tableID],y.orderID,y.invoiceNo,y.guestNo,y.initialOrderBy,y.orderStatus,y.checkInTime,y.customerFName,y.customerLName, y.total")
        m_ComText.Append(" FROM [transactionPos].[dbo].[tableStatus] x ")
        m_ComText.Append(" inner join [transactionPos].[dbo].[order] y on x.orderID = y.orderID")
        ' BETWEEN includes both ends, so an order checked in exactly at initStopTime is still
        ' listed.
        m_ComText.Append(" WHERE y.checkInTime BETWEEN ? AND ? AND x.sectionID = ? ")

        ' With the flag on, Paid orders stay visible until the table is cleared. For example,
        ' status Paid with isclearForTable False fails the first branch but passes the second, so
        ' the row is kept. Void fails both branches and is never shown.
        If initIsShowPaidOrderUntilClearTable = True Then
            m_ComText.Append(" and ( (y.orderStatus <> ? and y.orderStatus  <> ?) or ( y.[isclearForTable] = ? and y.orderStatus  <> ? ) ) ")
        Else
            m_ComText.Append(" and (y.orderStatus <> ? and y.orderStatus  <> ?) ")
        End If

        ' An empty table ID means no table filter; any other value limits the result to that
        ' table.
        If initTableID <> "" Then
            m_ComText.Append(" AND x.tableID =  ?")
        End If

        ' These calls must follow the placeholder order in the text: start, stop, section, Void,
        ' Paid, then the two optional pairs. Reordering them would silently bind values to the
        ' wrong columns.
        cmdParameterAdd("@checkInTime", DbType.DateTime, initStartTime, DBcmd)
        cmdParameterAdd("@checkInTime1", DbType.DateTime, initStopTime, DBcmd)
        cmdParameterAdd("@x.sectionID", DbType.String, initTableSectionID, DBcmd)
        cmdParameterAdd("@y.orderStatus", DbType.String, "Void", DBcmd)
        cmdParameterAdd("@y.orderStatus2", DbType.String, "Paid", DBcmd)

        ' Adds values for the extra placeholders only when the clause that contains them was
        ' appended, so both conditions must stay the same.
        If initIsShowPaidOrderUntilClearTable = True Then
            cmdParameterAdd("@y.isclearForTable", DbType.Boolean, False, DBcmd)
            cmdParameterAdd("@y.orderStatus3", DbType.String, "Void", DBcmd)
        End If

        If initTableID <> "" Then
            cmdParameterAdd("@x.tableID", DbType.String, initTableID, DBcmd)
        End If
        DBcmd.CommandText = m_ComText.ToString

        Dim connState As ConnectionState = DBcon.State
        Try
            If DBcon.State = ConnectionState.Closed Then DBcon.Open()
            qualifyParameterDBCommand(DBcmd)
            DBread = DBcmd.ExecuteReader(CommandBehavior.Default)

            While DBread.Read

                ' A fresh object for each row keeps each list entry holding its own row's values.
                initOrderData = New tableStatus
                initOrderData.vTableID = DBread("tableID")
                ' Float tables have no layout row to supply a name, so every entry gets the same
                ' floatTableBarID value.
                initOrderData.vName = floatTableBarID
                initOrderData.vOrderID = DBread("orderID")
                initOrderData.vInvoiceNo = DBread("invoiceNo")
                initOrderData.vGuest = DBread("guestNo")
                initOrderData.vInitByWho = DBread("initialOrderBy")
                initOrderData.vOrderStatus = DBread("orderStatus")
                initOrderData.vOrderCheckInTime = DBread("checkInTime")
                ' These columns are assigned without a null check, so a database null here throws.
                ' The Catch then returns an empty list, discarding the rows already read.
                initOrderData.vTotalAmount = DBread("total")
                ' ToString turns a database null into an empty string, so missing customer names
                ' never throw.
                initOrderData.vCustomerFName = DBread("customerFName").ToString
                initOrderData.vCustomerLName = DBread("customerLName").ToString

                orderData.Add(initOrderData)
            End While
            DBread.Close()
        Catch ex As Exception
            ' On any failure the caller gets an empty list rather than a partial one, which makes
            ' an error look like no open orders.
            orderData = New List(Of tableStatus)
            Call displayError(ex, errorType.sql, False, "", False)
        Finally
            If connState = ConnectionState.Closed Then
                DBcon.Close()
            End If
        End Try
        Return orderData
    End Function

    ''' <summary>
    ''' Lists open Bar and DineIn orders that have a table in the layout for the given section. It
    ''' joins tableStatus to the order in transactionPos and to tableLayout in restaurantPos. It can
    ''' also keep paid orders until their table is cleared and can narrow the result to one table.
    ''' </summary>
    Public Function getTableStatus(ByVal initStartTime As Date, ByVal initStopTime As Date _
                                  , ByVal initTableSectionID As String _
                                  , Optional ByVal initTableID As String = "" _
                                  , Optional ByVal initIsShowPaidOrderUntilClearTable As Boolean = False) As List(Of tableStatus)

        Dim DBcon As DbConnection = DBfactory.CreateConnection
        DBcon.ConnectionString = trnConString
        Dim DBcmd As DbCommand = DBcon.CreateCommand
        Dim DBread As DbDataReader
        Dim m_ComText As New System.Text.StringBuilder
        Dim orderData As New List(Of tableStatus)
        Dim initOrderData As New tableStatus
        DBcmd.Connection = DBcon
        DBcmd.CommandType = CommandType.Text


        m_ComText.Append("SELECT z.type, x.[tableID], z.name,y.orderID,y.invoiceNo,y.guestNo,y.initialOrderBy,y.orderStatus,y.checkInTime,y.customerFName,y.customerLName, y.total,y.secondInitialOrderBy,y.hostStatus,y.childrenGuestNo")
        m_ComText.Append(" FROM [transactionPos].[dbo].[tableStatus] x ")
        m_ComText.Append(" inner join [transactionPos].[dbo].[order] y on x.orderID = y.orderID")
        ' The inner join drops any table assignment whose tableID has no layout row; those are
        ' handled by getFloatTableStatus.
        m_ComText.Append(" inner join [restaurantPos].[dbo].[tableLayout] z on x.tableID = z.ID")
        m_ComText.Append(" WHERE y.checkInTime BETWEEN ? AND ? AND z.section = ?  ")

        If initIsShowPaidOrderUntilClearTable = True Then
            ' Same visibility rule as in getFloatTableStatus: Void is always hidden, and Paid is
            ' hidden unless the flag is set and isclearForTable is False.
            m_ComText.Append(" and ( (y.orderStatus <> ? and y.orderStatus  <> ?) or ( y.[isclearForTable] = ? and y.orderStatus  <> ? ) ) ")
        Else
            m_ComText.Append(" and (y.orderStatus <> ? and y.orderStatus  <> ?) ")
        End If


        ' Restricts the list to the two order types bound below; other types are left out even
        ' when they hold a table.
        m_ComText.Append(" and ( y.orderType = ? or y.orderType = ? )  ")


        If initTableID <> "" Then
            m_ComText.Append(" AND x.tableID =  ?")
        End If


        ' Bind order: start, stop, section, Void, Paid, the optional False and Void pair, Bar,
        ' DineIn, then the optional table ID. This matches the order in which the clauses were
        ' appended.
        cmdParameterAdd("@checkInTime", DbType.DateTime, initStartTime, DBcmd)
        cmdParameterAdd("@checkInTime1", DbType.DateTime, initStopTime, DBcmd)
        cmdParameterAdd("@z.section", DbType.String, initTableSectionID, DBcmd)
        cmdParameterAdd("@y.orderStatus", DbType.String, "Void", DBcmd)
        cmdParameterAdd("@y.orderStatus2", DbType.String, "Paid", DBcmd)

        If initIsShowPaidOrderUntilClearTable = True Then
            cmdParameterAdd("@y.isclearForTable", DbType.Boolean, False, DBcmd)
            cmdParameterAdd("@y.orderStatus3", DbType.String, "Void", DBcmd)
        End If

        cmdParameterAdd("@y.orderType", DbType.String, "Bar", DBcmd)
        cmdParameterAdd("@y.orderType4", DbType.String, "DineIn", DBcmd)

        If initTableID <> "" Then
            cmdParameterAdd("@x.tableID", DbType.String, initTableID, DBcmd)
        End If
        DBcmd.CommandText = m_ComText.ToString

        Dim connState As ConnectionState = DBcon.State
        Try
            If DBcon.State = ConnectionState.Closed Then DBcon.Open()
            qualifyParameterDBCommand(DBcmd)
            DBread = DBcmd.ExecuteReader(CommandBehavior.Default)

            While DBread.Read

                initOrderData = New tableStatus
                initOrderData.vTableID = DBread("tableID")
                ' Here the display name comes from the layout row, unlike the fixed name used for
                ' float tables.
                initOrderData.vName = DBread("name")
                initOrderData.vOrderID = DBread("orderID")
                initOrderData.vInvoiceNo = DBread("invoiceNo")
                initOrderData.vGuest = DBread("guestNo")
                initOrderData.vInitByWho = DBread("initialOrderBy")
                initOrderData.vOrderStatus = DBread("orderStatus")
                initOrderData.vOrderCheckInTime = DBread("checkInTime")
                initOrderData.vTotalAmount = DBread("total")
                initOrderData.vCustomerFName = DBread("customerFName").ToString
                initOrderData.vCustomerLName = DBread("customerLName").ToString
                ' Second server, host status, type and children count are read tolerant of nulls.
                ' Host status, type and children count go through valDB with 0 as the second
                ' argument.
                initOrderData.vSecondServer = DBread("secondInitialOrderBy").ToString
                initOrderData.vHostStatus = valDB(DBread("HostStatus"), 0)
                initOrderData.vType = valDB(DBread("type"), 0)
                initOrderData.vChildrenGuestNo = valDB(DBread("childrenGuestNo"), 0)

                orderData.Add(initOrderData)
            End While
            DBread.Close()
        Catch ex As Exception
            orderData = New List(Of tableStatus)
            Call displayError(ex, errorType.sql, False, "", False)
        Finally
            If connState = ConnectionState.Closed Then
                DBcon.Close()
            End If
        End Try
        Return orderData
    End Function
    ''' <summary>
    ''' Inserts one pay-out row from the given object. Returns True only when exactly one row was
    ''' written, and False on any other count or an exception.
    ''' </summary>
    Public Function addNewPayOut(ByVal initPayOut As payOut) As Boolean

        Dim m_ComText As New System.Text.StringBuilder
        Dim DBcon As DbConnection = DBfactory.CreateConnection
        DBcon.ConnectionString = trnConString
        Dim DBcmd As DbCommand = DBcon.CreateCommand
        DBcmd.CommandType = CommandType.Text
        DBcmd.Connection = DBcon

        m_ComText.Append("INSERT INTO [transactionPos].[dbo].[payOut]")
        m_ComText.Append(" ([ID],[category],[ItemDescription],[payTo]")
        m_ComText.Append(" ,[payAmount],[payOutTime],[payBy],[terminal],[paymentType],[storeID],[lastUpdateTime])")
        ' Eleven placeholders, one for each column in the list, bound by position in the same
        ' column order below.
        m_ComText.Append(" VALUES(?,?,?,?,?,?,?,?,?,?,?)")
        With initPayOut

            cmdParameterAdd("@ID", DbType.String, .vID, DBcmd)
            cmdParameterAdd("@category", DbType.String, .vCategory, DBcmd)
            cmdParameterAdd("@ItemDescription", DbType.String, .vItemDescription, DBcmd)
            cmdParameterAdd("@payTo", DbType.String, .vPayTo, DBcmd)
            cmdParameterAdd("@payAmount", DbType.Double, .vPayAmount, DBcmd)
            cmdParameterAdd("@payOutTime", DbType.DateTime, .vPayOutTime, DBcmd)
            cmdParameterAdd("@payBy", DbType.String, .vPayBy, DBcmd)
            cmdParameterAdd("@terminal", DbType.Int32, .vTerminal, DBcmd)
            cmdParameterAdd("@paymentType", DbType.String, .vPaymentType, DBcmd)
            cmdParameterAdd("@storeID", DbType.String, .vStoreID, DBcmd)
            ' lastUpdateTime is stamped with the local clock of the machine running this code, not
            ' taken from the object.
            cmdParameterAdd("@lastUpdateTime", DbType.DateTime, Date.Now, DBcmd)

        End With

        DBcmd.CommandText = m_ComText.ToString

        Dim connState As ConnectionState = DBcon.State
        Try
            If DBcon.State = ConnectionState.Closed Then DBcon.Open()
            qualifyParameterDBCommand(DBcmd)

            If DBcmd.ExecuteNonQuery = 1 Then
                addNewPayOut = True
            Else
                addNewPayOut = False
            End If
        Catch ex As Exception
            addNewPayOut = False
            Call displayError(ex, errorType.sql, True, "", True)
        Finally
            If connState = ConnectionState.Closed Then
                DBcon.Close()
            End If
        End Try
    End Function

    ''' <summary>
    ''' Overwrites every column of the pay-out whose ID matches and restamps lastUpdateTime. A
    ''' missing ID affects zero rows, so the method returns False without raising an error.
    ''' </summary>
    Public Function updatePayOut(ByVal initPayOut As payOut) As Boolean

        Dim m_ComText As New System.Text.StringBuilder
        Dim DBcon As DbConnection = DBfactory.CreateConnection
        DBcon.ConnectionString = trnConString
        Dim DBcmd As DbCommand = DBcon.CreateCommand
        DBcmd.CommandType = CommandType.Text
        DBcmd.Connection = DBcon

        m_ComText.Append("UPDATE [transactionPos].[dbo].[payOut]")
        m_ComText.Append(" SET [category] = ?,[ItemDescription] =?")
        m_ComText.Append(" ,[payTo] = ?,[payAmount] =?,[payOutTime] = ?")
        m_ComText.Append(" ,[payBy] = ?,[terminal] = ? ,[paymentType] = ?,[storeID] = ?,[lastUpdateTime] = ? WHERE [ID] = ?")
        With initPayOut

            cmdParameterAdd("@category", DbType.String, .vCategory, DBcmd)
            cmdParameterAdd("@ItemDescription", DbType.String, .vItemDescription, DBcmd)
            cmdParameterAdd("@payTo", DbType.String, .vPayTo, DBcmd)
            cmdParameterAdd("@payAmount", DbType.Double, .vPayAmount, DBcmd)
            cmdParameterAdd("@payOutTime", DbType.DateTime, .vPayOutTime, DBcmd)
            cmdParameterAdd("@payBy", DbType.String, .vPayBy, DBcmd)
            cmdParameterAdd("@terminal", DbType.Int32, .vTerminal, DBcmd)
            cmdParameterAdd("@paymentType", DbType.String, .vPaymentType, DBcmd)
            cmdParameterAdd("@storeID", DbType.String, .vStoreID, DBcmd)
            cmdParameterAdd("@lastUpdateTime", DbType.DateTime, Date.Now, DBcmd)

            ' ID is bound last because its placeholder is in the WHERE clause, after all SET
            ' placeholders.
            cmdParameterAdd("@ID", DbType.String, .vID, DBcmd)
        End With

        DBcmd.CommandText = m_ComText.ToString

        Dim connState As ConnectionState = DBcon.State
        Try
            If DBcon.State = ConnectionState.Closed Then DBcon.Open()
            qualifyParameterDBCommand(DBcmd)

            If DBcmd.ExecuteNonQuery = 1 Then
                updatePayOut = True
            Else
                updatePayOut = False
            End If
        Catch ex As Exception
            updatePayOut = False
            Call displayError(ex, errorType.sql, True, "", True)
        Finally
            If connState = ConnectionState.Closed Then
                DBcon.Close()
            End If
        End Try
    End Function


    ''' <summary>
    ''' Deletes one pay-out by ID and reports True only when exactly one row was removed. An unknown
    ''' ID returns False.
    ''' </summary>
    Public Function deletePayOut(ByVal initID As String) As Boolean

        Dim m_ComText As New System.Text.StringBuilder
        Dim DBcon As DbConnection = DBfactory.CreateConnection
        DBcon.ConnectionString = trnConString
        Dim DBcmd As DbCommand = DBcon.CreateCommand
        DBcmd.CommandType = CommandType.Text
        DBcmd.Connection = DBcon

        m_ComText.Append("DELETE FROM [transactionPos].[dbo].[payOut] WHERE ID = ?")

        cmdParameterAdd("@ID", DbType.String, initID, DBcmd)

        DBcmd.CommandText = m_ComText.ToString

        Dim connState As ConnectionState = DBcon.State
        Try
            If DBcon.State = ConnectionState.Closed Then DBcon.Open()
            qualifyParameterDBCommand(DBcmd)

            If DBcmd.ExecuteNonQuery = 1 Then
                deletePayOut = True
            Else
                deletePayOut = False
            End If
        Catch ex As Exception
            deletePayOut = False
            Call displayError(ex, errorType.sql, True, "", True)
        Finally
            If connState = ConnectionState.Closed Then
                DBcon.Close()
            End If
        End Try
    End Function
    ''' <summary>
    ''' Loads one pay-out by ID. If no row matches, a default payOut is returned. If several rows
    ''' match, the last one read wins because each row overwrites the same object. initShowMsg is
    ''' passed through to displayError so callers can silence the error display.
    ''' </summary>
    Public Function getPayout(ByVal initID As String, Optional ByVal initShowMsg As Boolean = True) As payOut

        Dim DBcon As DbConnection = DBfactory.CreateConnection
        DBcon.ConnectionString = trnConString
        Dim DBcmd As DbCommand = DBcon.CreateCommand
        Dim DBread As DbDataReader

        Dim m_ComText As New System.Text.StringBuilder
        Dim temp As New payOut
        DBcmd.Connection = DBcon
        DBcmd.CommandType = CommandType.Text

        m_ComText.Append("SELECT * FROM [transactionPos].[dbo].[payOut] WHERE ID = ?")

        ' The command text is set before the parameter is added; this order is fine because
        ' binding is positional and happens at execution.
        DBcmd.CommandText = m_ComText.ToString

        cmdParameterAdd("@ID", DbType.String, initID, DBcmd)

        Dim connState As ConnectionState = DBcon.State
        Try
            If DBcon.State = ConnectionState.Closed Then DBcon.Open()
            qualifyParameterDBCommand(DBcmd)
            DBread = DBcmd.ExecuteReader(CommandBehavior.Default)
            While DBread.Read
                With temp
                    .vCategory = DBread("category").ToString
                    .vID = DBread("ID").ToString
                    .vItemDescription = DBread("itemDescription").ToString
                    ' payAmount, payOutTime and terminal are assigned without conversion, so a
                    ' null in any of them throws and the whole result resets to a default payOut.
                    .vPayAmount = DBread("payAmount")
                    .vPayBy = DBread("payBy").ToString
                    .vPayOutTime = DBread("payOutTime")
                    .vPayTo = DBread("payTo").ToString
                    .vTerminal = DBread("terminal")
                    .vPaymentType = DBread("paymentType").ToString
                    .vStoreID = DBread("storeID").ToString
                    ' Any failure reading lastUpdateTime, such as assigning a database null to a
                    ' Date, is swallowed, and the field keeps its default value.
                    Try
                        .vLastUpdateTime = DBread("lastUpdateTime")
                    Catch ex As Exception

                    End Try

                End With
            End While
            DBread.Close()
        Catch ex As Exception
            ' On failure the partly filled object is replaced with a fresh one, so callers never
            ' get a mix of old and new fields.
            temp = New payOut
            Call displayError(ex, errorType.sql, initShowMsg, "", initShowMsg)
        Finally
            If connState = ConnectionState.Closed Then
                DBcon.Close()
            End If
        End Try
        Return temp

    End Function

    ''' <summary>
    ''' Lists pay-outs between two times, oldest first. A terminal number of -1 and an empty
    ''' employee ID mean no filter on that column. A non-empty connection string replaces
    ''' trnConString, so the same query can run against another store's database.
    ''' </summary>
    Public Function getAllPayout(ByVal initStartTime As Date, ByVal initStopTime As Date, Optional ByVal initTerminalNo As Integer = -1, Optional ByVal initEmployeeID As String = "", Optional ByVal initConString As String = "") As List(Of payOut)

        Dim tmpConstring As String = trnConString
        If initConString <> "" Then
            tmpConstring = initConString
        End If

        Dim DBcon As DbConnection = DBfactory.CreateConnection
        DBcon.ConnectionString = tmpConstring
        Dim DBcmd As DbCommand = DBcon.CreateCommand
        Dim DBread As DbDataReader

        Dim m_ComText As New System.Text.StringBuilder
        Dim temp As New payOut
        Dim tempS As New List(Of payOut)
        DBcmd.Connection = DBcon
        DBcmd.CommandType = CommandType.Text

        m_ComText.Append("SELECT * FROM [transactionPos].[dbo].[payOut] WHERE payOutTime between ? and ? ")

        cmdParameterAdd("@payOutTime", DbType.DateTime, initStartTime, DBcmd)
        cmdParameterAdd("@payOutTime1", DbType.DateTime, initStopTime, DBcmd)

        ' Each optional clause is appended together with its parameter, which keeps placeholder
        ' and binding order in step whichever filters are used. For example, terminal 3 with no
        ' employee gives start, stop, 3.
        If initTerminalNo <> -1 Then
            m_ComText.Append(" and terminal = ?")
            cmdParameterAdd("@terminal", DbType.Int32, initTerminalNo, DBcmd)
        End If

        If initEmployeeID <> "" Then
            m_ComText.Append(" and payBy = ?")
            cmdParameterAdd("@pay", DbType.String, initEmployeeID, DBcmd)
        End If

        ' The ORDER BY must come after every WHERE condition, so it is appended last.
        m_ComText.Append(" order by payOutTime ASC")
        DBcmd.CommandText = m_ComText.ToString

        Dim connState As ConnectionState = DBcon.State
        Try
            If DBcon.State = ConnectionState.Closed Then DBcon.Open()
            qualifyParameterDBCommand(DBcmd)
            DBread = DBcmd.ExecuteReader(CommandBehavior.Default)
            While DBread.Read
                ' A new payOut for each row, so each list entry keeps its own values instead of
                ' all pointing at the last row read.
                temp = New payOut
                With temp
                    .vCategory = DBread("category").ToString
                    .vID = DBread("ID").ToString
                    .vItemDescription = DBread("itemDescription").ToString
                    .vPayAmount = DBread("payAmount")
                    .vPayBy = DBread("payBy").ToString
                    .vPayOutTime = DBread("payOutTime")
                    .vPayTo = DBread("payTo").ToString
                    .vTerminal = DBread("terminal")
                    .vPaymentType = DBread("paymentType").ToString
                    .vStoreID = DBread("storeID").ToString
                    Try
                        .vLastUpdateTime = DBread("lastUpdateTime")
                    Catch ex As Exception

                    End Try

                End With
                tempS.Add(temp)
            End While
            DBread.Close()
        Catch ex As Exception
            ' A failure partway through returns an empty list, not the rows read so far.
            tempS = New List(Of payOut)
            Call displayError(ex, errorType.sql, True, "", True)
        Finally
            If connState = ConnectionState.Closed Then
                DBcon.Close()
            End If
        End Try
        Return tempS
    End Function

    ''' <summary>
    ''' Reports whether any pay-out row has this ID. The Boolean result starts as False, so it stays
    ''' False when no row comes back. It becomes True as soon as one row is read, and goes back to
    ''' False on an exception.
    ''' </summary>
    Public Function isPayoutExist(ByVal initID As String) As Boolean

        Dim DBcon As DbConnection = DBfactory.CreateConnection
        DBcon.ConnectionString = trnConString
        Dim DBcmd As DbCommand = DBcon.CreateCommand
        Dim DBread As DbDataReader

        Dim m_ComText As New System.Text.StringBuilder
        Dim temp As New payOut
        DBcmd.Connection = DBcon
        DBcmd.CommandType = CommandType.Text

        m_ComText.Append("SELECT * FROM [transactionPos].[dbo].[payOut] WHERE ID = ?")

        DBcmd.CommandText = m_ComText.ToString

        cmdParameterAdd("@ID", DbType.String, initID, DBcmd)

        Dim connState As ConnectionState = DBcon.State
        Try
            If DBcon.State = ConnectionState.Closed Then DBcon.Open()
            qualifyParameterDBCommand(DBcmd)
            DBread = DBcmd.ExecuteReader(CommandBehavior.Default)
            ' Every extra row sets True again; the loop only drains the reader, and the count of
            ' rows does not matter.
            While DBread.Read
                isPayoutExist = True
            End While
            DBread.Close()
        Catch ex As Exception
            isPayoutExist = False
            Call displayError(ex, errorType.sql, True, "", True)
        Finally
            If connState = ConnectionState.Closed Then
                DBcon.Close()
            End If
        End Try
    End Function
    ''' <summary>
    ''' Loads one reservation by ID and returns a default reservation when none matches or reading
    ''' fails. If several rows match, the last one read fills the object.
    ''' </summary>
    Public Function getSingleReservation(ByVal initID As String) As reservation
        Dim DBcon As DbConnection = DBfactory.CreateConnection
        DBcon.ConnectionString = trnConString
        Dim DBcmd As DbCommand = DBcon.CreateCommand
        Dim DBread As DbDataReader

        Dim m_ComText As New System.Text.StringBuilder
        Dim temp As New reservation
        DBcmd.Connection = DBcon
        DBcmd.CommandType = CommandType.Text

        ' The table name has no database prefix, so it resolves in the default database of the
        ' trnConString connection, not necessarily transactionPos.
        m_ComText.Append("SELECT *  FROM [reservation] where [ID] = ?")

        DBcmd.CommandText = m_ComText.ToString
        cmdParameterAdd("@ID", DbType.String, initID, DBcmd)

        Dim connState As ConnectionState = DBcon.State
        Try
            If DBcon.State = ConnectionState.Closed Then DBcon.Open()
            qualifyParameterDBCommand(DBcmd)
            DBread = DBcmd.ExecuteReader(CommandBehavior.Default)
            While DBread.Read
                With temp
                    .vID = DBread("ID").ToString
                    ' assignTime, checkInTime, guestNo, seq and arriveTime are assigned directly
                    ' and throw on a database null. That failure resets the result to a default
                    ' reservation.
                    .vAssignTime = DBread("assignTime")
                    .vCheckInTime = DBread("checkInTime")
                    .vCreatedBy = DBread("createdBy").ToString
                    .vFirstName = DBread("firstName").ToString
                    .vLastName = DBread("lastName").ToString
                    .vGuestNo = DBread("guestNo")
                    .vPhoneNo = DBread("phoneNo").ToString
                    .vRemark = DBread("remark").ToString
                    .vSeq = DBread("seq")
                    .vStatus = DBread("status").ToString
                    .vTableID = DBread("tableID").ToString
                    .vType = DBread("type").ToString
                    .vArriveTime = DBread("arriveTime")
                    ' webOrderStatus and reservationFee go through valDB with 0 as the second
                    ' argument, instead of the direct assignment used above.
                    .vWebOrderStatus = valDB(DBread("webOrderStatus"), 0)

                    .vReservationFee = valDB(DBread("reservationFee"), 0)

                    .vPaymentType = DBread("paymentType").ToString
                    .vXmlSetting = DBread("xmlSetting").ToString
                    .vTranID = DBread("tranID").ToString
                    ' transactionTime is read inside its own Try, so a failure there, such as a
                    ' null, only leaves that field at its default without discarding the rest of
                    ' the row.
                    Try
                        .vTransactionTime = DBread("transactionTime")
                    Catch ex As Exception

                    End Try
                End With
            End While
            DBread.Close()
        Catch ex As Exception
            temp = New reservation
            Call displayError(ex, errorType.sql, True, "", True)
        Finally
            If connState = ConnectionState.Closed Then
                DBcon.Close()
            End If
        End Try
        Return temp
    End Function

End Class

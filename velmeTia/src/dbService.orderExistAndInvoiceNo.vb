' Reads order data from the transaction database and answers lookups about it: loading one
' serialized order with deleted dishes filtered out, checking whether an order, dish or sub-dish
' ID exists, working out the next invoice number, testing an invoice number for duplicates, and
' listing caller-ID log entries with matched customer addresses. Every method creates its own
' connection from DBfactory, binds values to positional "?" placeholders through cmdParameterAdd
' in placeholder order, and passes the command to qualifyParameterDBCommand before executing it.
' SQL failures go to displayError, and the method returns a fallback value instead of throwing.
' getInvoiceNo and isDuplicateInvoiceNo count orders in the same time window: either the
' restaurant day around Date.Now, or everything after getLastRestInvoiceTime.
Imports System.Data.Common
Imports System.Text
Imports Newtonsoft.Json

Partial Public Class dbService

    ''' <summary>
    ''' Loads one order by ID and returns the deserialized object, stamped with the row's
    ''' lastUpdateTime and kitchenDisplayStatus. If no row exists or deserialization fails, a new
    ''' empty order is returned and those two fields stay unset.
    ''' </summary>
    Public Function getOrderDBSerializeObject(ByVal initOrderID As String,
                                          Optional ByVal initIsIncludeDeleteDish As Boolean = False,
                                          Optional ByVal initIsIncludeDeleteSubDish As Boolean = False,
                                          Optional ByVal initIsIncludeAllDeleteDishAndSubDish As Boolean = False,
                                          Optional ByVal initShowMsg As Boolean = True,
                                          Optional ByVal initConString As String = "") As order


        ' An empty connection string falls back to trnConString, so callers only pass one to read
        ' a different database.
        If initConString = "" Then
            initConString = trnConString
        End If


        Dim aOrder As New order
        Dim aSessionOrderDish As New List(Of orderDish)
        Dim aSessionOrderSubDish As New List(Of orderSubDish)

        Dim cn As DbConnection
        cn = DBfactory.CreateConnection
        cn.ConnectionString = initConString
        Dim cmd As DbCommand = cn.CreateCommand()

        Dim dr As DbDataReader
        Dim strOrder As String = ""
        ' Stays Nothing (Date.MinValue) when the row is missing or lastUpdateTime cannot be
        ' converted.
        Dim updateTime As Date = Nothing
        Dim intKitchenDisplayStatus As Integer = 0

        cmd.Connection = cn
        cmd.CommandType = CommandType.Text
        cmd.CommandText = "SELECT serializeOrder,lastUpdateTime,kitchenDisplayStatus FROM [order] WHERE [orderID] =  ? "
        ' Binding is by position, so the order of cmdParameterAdd calls must match the "?" order
        ' in the SQL text.
        cmdParameterAdd("@orderID", DbType.String, initOrderID, cmd)

        ' The state is captured before opening, and the connection is new here, so the Finally
        ' block closes it.
        Dim sqlStatus As ConnectionState = cn.State
        Try
            If cn.State = ConnectionState.Closed Then
                cn.Open()
            End If
            Call qualifyParameterDBCommand(cmd)
            dr = cmd.ExecuteReader(CommandBehavior.Default)
            ' If several rows matched, the last one read wins; if none match, strOrder stays ""
            ' and the deserialization below gets an empty string.
            While dr.Read()
                strOrder = dr("serializeOrder").ToString()

                Try
                    ' A failed conversion (for example a DBNull value) is swallowed so the
                    ' serialized order is still used.
                    updateTime = dr("lastUpdateTime")
                Catch ex As Exception

                End Try
                intKitchenDisplayStatus = valDB(dr("kitchenDisplayStatus"), 0)

            End While
        Catch ex As Exception
            ' initShowMsg decides whether the SQL error is shown; processing continues with
            ' whatever was read before the failure.
            Call displayError(ex, defineVariable.errorType.sql, initShowMsg, "", initShowMsg)
        Finally
            If sqlStatus = ConnectionState.Closed Then cn.Close()
        End Try

        Try
            ' Any deserialization exception is turned into Nothing so the check below substitutes
            ' an empty order.
            aOrder = deSerializeAnObject(strOrder, New order)
        Catch ex As Exception
            aOrder = Nothing
        End Try

        If aOrder Is Nothing Then
            aOrder = New order()
        Else
            aOrder.vLastUpdateTime = updateTime
            aOrder.vKitchenDisplayStatus = intKitchenDisplayStatus

            '指排除刪掉了的菜
            If 1 = 1 Then
                ' Rebuilds the dish list. Dishes whose vStatus is "Deleted" are always dropped.
                ' Deleted sub-dishes of kept dishes are dropped unless initIsIncludeDeleteSubDish
                ' is True. Example: dish A (sub-dishes x active, y Deleted) and dish B Deleted
                ' give [A with x] by default, and [A with x, y] when the flag is True.
                For i As Integer = 0 To aOrder.vDish.Count - 1

                    ' A fresh list for each dish keeps one dish's sub-dishes from being shared
                    ' with the next.
                    aSessionOrderSubDish = New List(Of orderSubDish)

                    If aOrder.vDish(i).vStatus <> "Deleted" Then

                        For j As Integer = 0 To aOrder.vDish(i).vSubDish.Count - 1

                            If initIsIncludeDeleteSubDish = False Then

                                If aOrder.vDish(i).vSubDish(j).vStatus <> "Deleted" Then
                                    aSessionOrderSubDish.Add(aOrder.vDish(i).vSubDish(j))
                                End If
                            Else
                                aSessionOrderSubDish.Add(aOrder.vDish(i).vSubDish(j))

                            End If
                        Next

                        ' The filtered sub-dish list replaces the dish's own list on the
                        ' deserialized object before the dish is kept.
                        aOrder.vDish(i).vSubDish = aSessionOrderSubDish
                        aSessionOrderDish.Add(aOrder.vDish(i))

                    End If
                Next
                ' Deleted dishes disappear here because only kept dishes were added to
                ' aSessionOrderDish.
                aOrder.vDish = aSessionOrderDish


            End If


        End If

        Return aOrder


    End Function

    ''' <summary>
    ''' Returns True when any row has this orderID. On an SQL failure it returns False and sets
    ''' intError to errorType.sql; on success intError keeps whatever value the caller passed in.
    ''' </summary>
    Public Function isExistInOrder(ByVal initOrderID As String, Optional ByVal initConString As String = "", Optional ByRef intError As Integer = -1) As Boolean

        If initConString = "" Then
            initConString = trnConString
        End If

        Dim cn As DbConnection
        cn = DBfactory.CreateConnection
        cn.ConnectionString = initConString
        Dim cmd As DbCommand = cn.CreateCommand()

        Dim dr As DbDataReader
        Dim found As Boolean
        Dim olist As New order

        cmd.Connection = cn
        cmd.CommandType = CommandType.Text
        ' WITH (NOLOCK) reads without taking shared locks, so rows from uncommitted transactions
        ' can count as existing.
        cmd.CommandText = "SELECT orderID FROM [order] WITH (NOLOCK) WHERE [orderID] =  ? "
        cmdParameterAdd("@orderID", DbType.String, initOrderID, cmd)

        Dim sqlStatus As ConnectionState = cn.State
        Try
            If cn.State = ConnectionState.Closed Then
                cn.Open()
            End If
            Call qualifyParameterDBCommand(cmd)
            dr = cmd.ExecuteReader(CommandBehavior.Default)

            ' found starts False and becomes True on the first row read; the remaining rows change
            ' nothing.
            While dr.Read()
                found = True
            End While
            dr.Close()

        Catch ex As Exception
            intError = errorType.sql
            ' The error is always shown here, unlike getOrderDBSerializeObject, which lets the
            ' caller decide.
            Call displayError(ex, errorType.sql, True, "", True)
        Finally
            If sqlStatus = ConnectionState.Closed Then cn.Close()
        End Try

        Return found


    End Function

    ''' <summary>
    ''' Same existence test as isExistInOrder, but against orderDish. A failure returns False with
    ''' no error code for the caller.
    ''' </summary>
    Public Function isExistInOrderDish(ByVal initOrderDishID As String, Optional ByVal initConString As String = "") As Boolean
        If initConString = "" Then
            initConString = trnConString
        End If


        Dim cn As DbConnection
        cn = DBfactory.CreateConnection
        cn.ConnectionString = initConString
        Dim cmd As DbCommand = cn.CreateCommand()

        Dim dr As DbDataReader
        Dim found As Boolean
        Dim olist As New order

        cmd.Connection = cn
        cmd.CommandType = CommandType.Text
        ' A positive terminal timeout overrides the command timeout; zero or a negative value
        ' keeps the provider default.
        If rstTerminalInfo.vSqlCommandTimeOut > 0 Then cmd.CommandTimeout = rstTerminalInfo.vSqlCommandTimeOut

        cmd.CommandText = "SELECT [orderDishID] FROM [orderDish] WITH (NOLOCK) WHERE [orderDishID] =  ? "
        cmdParameterAdd("@orderDishID", DbType.String, initOrderDishID, cmd)

        Dim sqlStatus As ConnectionState = cn.State
        Try
            If cn.State = ConnectionState.Closed Then
                cn.Open()
            End If

            Call qualifyParameterDBCommand(cmd)
            dr = cmd.ExecuteReader(CommandBehavior.Default)

            While dr.Read()
                found = True
            End While
            dr.Close()

        Catch ex As Exception

            Call displayError(ex, errorType.sql, True, "", True)

        Finally
            If sqlStatus = ConnectionState.Closed Then cn.Close()
        End Try

        Return found

    End Function

    ''' <summary>
    ''' Existence test against orderSubDish, with the same timeout rule as isExistInOrderDish.
    ''' </summary>
    Public Function isExistInOrderSubDish(ByVal initOrderSubDishID As String, Optional ByVal initConString As String = "") As Boolean
        If initConString = "" Then
            initConString = trnConString
        End If


        Dim cn As DbConnection
        cn = DBfactory.CreateConnection
        cn.ConnectionString = initConString
        Dim cmd As DbCommand = cn.CreateCommand()

        Dim dr As DbDataReader
        Dim found As Boolean
        Dim olist As New order

        cmd.Connection = cn
        cmd.CommandType = CommandType.Text
        If rstTerminalInfo.vSqlCommandTimeOut > 0 Then cmd.CommandTimeout = rstTerminalInfo.vSqlCommandTimeOut

        cmd.CommandText = "SELECT [orderSubDishID] FROM [orderSubDish] WITH (NOLOCK) WHERE  [orderSubDishID] = ? "
        cmdParameterAdd("@orderSubDishID", DbType.String, initOrderSubDishID, cmd)

        Dim sqlStatus As ConnectionState = cn.State
        Try
            If cn.State = ConnectionState.Closed Then
                cn.Open()
            End If

            Call qualifyParameterDBCommand(cmd)
            dr = cmd.ExecuteReader(CommandBehavior.Default)
            While dr.Read()
                found = True
            End While
            dr.Close()

        Catch ex As Exception
            ' Resets found, so a failure after a row was already read still returns False.
            found = False
            Call displayError(ex, errorType.sql, True, "", True)

        Finally
            If sqlStatus = ConnectionState.Closed Then cn.Close()
        End Try

        Return found

    End Function


    ''' <summary>
    ''' Returns the highest invoiceNo in the chosen window plus one, optionally limited to one
    ''' orderType. Returns 0 when the query fails, so callers can tell a failure from a real number,
    ''' which is at least 1.
    ''' </summary>
    Public Function getInvoiceNo(Optional ByVal initIsUseRestInvoiceNo As Boolean = False,
                                 Optional ByVal initIsUseOrderTypeSeq As Boolean = False,
                                 Optional ByVal initOrderType As String = "") As Double

        Dim tmpInvoiceNo As Double

        Dim cn As DbConnection
        cn = DBfactory.CreateConnection
        cn.ConnectionString = trnConString
        Dim cmd As DbCommand = cn.CreateCommand()
        Dim dr As DbDataReader

        cmd.Connection = cn
        cmd.CommandType = CommandType.Text
        ' A fixed 60-second timeout, independent of the terminal setting used by the existence
        ' checks.
        cmd.CommandTimeout = 60


        If initIsUseOrderTypeSeq Then
            If initIsUseRestInvoiceNo = False Then
                ' Per-type sequence within the current restaurant day, bounded by getRstStartTime
                ' and getRstEndTime for Date.Now.
                cmd.CommandText = "SELECT max([invoiceNo]) as invoiceNo FROM [transactionPos].[dbo].[order] where checkInTime between ? and ?  and orderType = ? "

                cmdParameterAdd("@checkInTime", DbType.DateTime, takeOrderFunction.getRstStartTime(Date.Now), cmd)
                cmdParameterAdd("@checkInTime1", DbType.DateTime, takeOrderFunction.getRstEndTime(Date.Now), cmd)
                cmdParameterAdd("@orderType", DbType.String, initOrderType, cmd)
            Else
                ' Per-type sequence counting only orders checked in after getLastRestInvoiceTime.
                cmd.CommandText = "SELECT max([invoiceNo]) as invoiceNo FROM [transactionPos].[dbo].[order] where checkInTime > ? and orderType = ? "
                cmdParameterAdd("@checkInTime2", DbType.DateTime, getLastRestInvoiceTime(), cmd)
                cmdParameterAdd("@orderType3", DbType.String, initOrderType, cmd)

            End If
        Else
            If initIsUseRestInvoiceNo = False Then
                ' A single sequence for all order types within the current restaurant day.
                cmd.CommandText = "SELECT max([invoiceNo]) as invoiceNo FROM [transactionPos].[dbo].[order] where checkInTime between ? and ? "

                cmdParameterAdd("@checkInTime4", DbType.DateTime, takeOrderFunction.getRstStartTime(Date.Now), cmd)
                cmdParameterAdd("@checkInTime5", DbType.DateTime, takeOrderFunction.getRstEndTime(Date.Now), cmd)
            Else
                cmd.CommandText = "SELECT max([invoiceNo]) as invoiceNo FROM [transactionPos].[dbo].[order] where checkInTime > ?"
                cmdParameterAdd("@checkInTime6", DbType.DateTime, getLastRestInvoiceTime(), cmd)

            End If
        End If

        Dim sqlStatus As ConnectionState = cn.State
        Try
            If cn.State = ConnectionState.Closed Then
                cn.Open()
            End If
            Call qualifyParameterDBCommand(cmd)
            dr = cmd.ExecuteReader(CommandBehavior.Default)
            While dr.Read()
                ' MAX over no matching rows yields NULL, which is mapped to 0, meaning no invoice
                ' yet.
                If Convert.IsDBNull(dr("invoiceNo")) Then
                    tmpInvoiceNo = 0
                Else
                    tmpInvoiceNo = dr("invoiceNo")
                End If

            End While
            dr.Close()
        Catch ex As Exception
            ' -1 marks a failed query for the mapping below.
            tmpInvoiceNo = -1
            Call displayError(ex, errorType.sql, False, "", True)
        Finally
            If sqlStatus = ConnectionState.Closed Then cn.Close()
        End Try

        ' Converts the raw maximum into the next number. CInt rounds the Double to an Integer and
        ' throws OverflowException outside the Integer range.
        If initIsUseOrderTypeSeq Then

            If tmpInvoiceNo = -1 Then
                getInvoiceNo = 0
            ElseIf tmpInvoiceNo = 0 Then
                ' The first invoice of a type starts from that type's base. For example, the first
                ' DineIn invoice is 2001. An order type not listed keeps 0 and starts at 1.
                Select Case initOrderType
                    Case "Bar"
                        tmpInvoiceNo = 1000
                    Case "DineIn"
                        tmpInvoiceNo = 2000
                    Case "Delivery"
                        tmpInvoiceNo = 3000
                    Case "PickUp"
                        tmpInvoiceNo = 4000
                    Case "Stay"
                        tmpInvoiceNo = 5000
                    Case "ToGo"
                        tmpInvoiceNo = 6000
                End Select
                getInvoiceNo = CInt(tmpInvoiceNo) + 1
            Else
                ' Example: the highest Delivery invoice is 3007, so the result is 3008.
                getInvoiceNo = CInt(tmpInvoiceNo) + 1
            End If
        Else
            ' With no invoice yet and a positive configured start, numbering continues from it. A
            ' start of 500 gives 501; otherwise the first invoice is 1.
            If defineVariable.restaurant.vInvoiceNoStartWithNNumber > 0 And tmpInvoiceNo = 0 Then
                tmpInvoiceNo = defineVariable.restaurant.vInvoiceNoStartWithNNumber
            End If

            ' Any value that is not -1 is at least 0 here, so the result is at least 1; -1 maps to
            ' 0.
            If tmpInvoiceNo >= 0 Then
                getInvoiceNo = CInt(tmpInvoiceNo) + 1
            ElseIf tmpInvoiceNo = -1 Then
                getInvoiceNo = 0
            End If
        End If

    End Function

    ''' <summary>
    ''' Counts orders in the same window as getInvoiceNo that carry the given invoice number.
    ''' Returns True when more than one order has it, or when the count fails. A count of 0 or
    ''' exactly 1 returns the default False.
    ''' </summary>
    Public Function isDuplicateInvoiceNo(ByVal initInvoice As Double, Optional ByVal initIsUseRestInvoiceNo As Boolean = False) As Boolean
        Dim aTotal As Integer

        Dim cn As DbConnection
        cn = DBfactory.CreateConnection
        cn.ConnectionString = trnConString
        Dim cmd As DbCommand = cn.CreateCommand()
        Dim dr As DbDataReader

        cmd.Connection = cn
        cmd.CommandType = CommandType.Text

        If initIsUseRestInvoiceNo = False Then
            ' The window is the current restaurant day, matching getInvoiceNo when
            ' initIsUseRestInvoiceNo is False.
            cmd.CommandText = "SELECT count(*) as totalInvoiceNo FROM [transactionPos].[dbo].[order] where [checkInTime] between ? and ?  and [invoiceNo] = ? "

            cmdParameterAdd("@checkInTime", DbType.DateTime, takeOrderFunction.getRstStartTime(Date.Now), cmd)
            cmdParameterAdd("@checkInTime1", DbType.DateTime, takeOrderFunction.getRstEndTime(Date.Now), cmd)
            cmdParameterAdd("@invoiceNo", DbType.Double, initInvoice, cmd)
        Else
            cmd.CommandText = "SELECT count(*) as totalInvoiceNo FROM [transactionPos].[dbo].[order] where [checkInTime] > ?  and [invoiceNo] = ? "
            cmdParameterAdd("@checkInTime2", DbType.DateTime, getLastRestInvoiceTime(), cmd)
            cmdParameterAdd("@invoiceNo3", DbType.Double, initInvoice, cmd)
        End If

        Dim sqlStatus As ConnectionState = cn.State
        Try
            If cn.State = ConnectionState.Closed Then
                cn.Open()
            End If
            Call qualifyParameterDBCommand(cmd)
            dr = cmd.ExecuteReader(CommandBehavior.Default)
            While dr.Read()
                ' count(*) always returns exactly one row, so aTotal ends up holding the count.
                aTotal = dr("totalInvoiceNo")

            End While
            dr.Close()
        Catch ex As Exception
            ' -1 forces a True result, so a failed check reports the number as a duplicate.
            aTotal = -1
            Call displayError(ex, errorType.sql, True, "", True)
        Finally
            If sqlStatus = ConnectionState.Closed Then cn.Close()
        End Try

        ' Example: two orders share invoice 42, so the count is 2 and the result is True; if only
        ' one order has 42, the result is False.
        If aTotal > 1 Or aTotal = -1 Then
            Return True
        End If

    End Function

    ''' <summary>
    ''' Lists caller-ID log entries between the two times, newest first, each joined to the customer
    ''' whose customerID equals the calling phone number. When both paging arguments are -1 it
    ''' returns every entry; otherwise it returns one zero-based page.
    ''' </summary>
    Public Function getTodayCallerIDList(ByVal initStartTime As Date, ByVal initStoptime As Date, Optional ByVal initCurrentPage As Integer = -1, Optional ByVal initPageSize As Integer = -1) As List(Of callerIDLog)
        Dim aCallerIDList As New List(Of callerIDLog)
        Dim aCallerIDLog As callerIDLog

        Dim cn As DbConnection
        cn = DBfactory.CreateConnection
        cn.ConnectionString = trnConString
        Dim cmd As DbCommand = cn.CreateCommand()
        Dim dr As DbDataReader
        Dim selectSql As New StringBuilder

        cmd.Connection = cn
        cmd.CommandType = CommandType.Text

        If initCurrentPage = -1 And initPageSize = -1 Then

            ' The LEFT JOIN keeps calls with no matching customer; their customer columns come
            ' back as DBNull.
            cmd.CommandText = "SELECT  [phoneName],[phonelineNo] ,[callerID].[phoneNo] as callerIDPhoneNo ,[PhoneTime] ,[customerID],[streetNumber],[streetName],[apartmentNo]" &
                "FROM [transactionPos].[dbo].[callerIDLog] as callerID LEFT JOIN  [customerPos].[dbo].[customerInfo]  as customerInfo" &
                " ON  [callerID].[phoneNo] =customerID" &
                " WHERE [PhoneTime] BETWEEN ? AND ? order by PhoneTime DESC"

            cmdParameterAdd("@PhoneTime", DbType.DateTime, initStartTime, cmd)
            cmdParameterAdd("@PhoneTime1", DbType.DateTime, initStoptime, cmd)

        Else

            ' ROW_NUMBER numbers the filtered rows newest first, and the outer query keeps one
            ' page of them.
            selectSql.Append("SELECT [phoneName],[phonelineNo] ,callerIDPhoneNo ,[PhoneTime] ,[customerID],[streetNumber],[streetName],[apartmentNo] FROM (SELECT ROW_NUMBER() OVER")
            selectSql.Append(" (ORDER BY PhoneTime DESC) AS rownum, ")
            selectSql.Append(" [callerID].[phoneName],[callerID].[phonelineNo] ,[callerID].[phoneNo] as callerIDPhoneNo ,[callerID].[PhoneTime] ,[customerID],[streetNumber],[streetName],[apartmentNo]")
            selectSql.Append(" FROM [transactionPos].[dbo].[callerIDLog] as callerID ")
            selectSql.Append(" LEFT JOIN  [customerPos].[dbo].[customerInfo]  as customerInfo")
            selectSql.Append(" ON [callerID].[phoneNo] =customerID ")
            selectSql.Append(" WHERE [PhoneTime] BETWEEN ? AND ?) AS tmpCallerID ")
            selectSql.Append(" WHERE (rownum >= ? And rownum <= ?)")

            cmdParameterAdd("@PhoneTime2", DbType.DateTime, initStartTime, cmd)
            cmdParameterAdd("@PhoneTime3", DbType.DateTime, initStoptime, cmd)
            ' Rows are 1-based, so page 2 with size 20 returns rows 41 to 60. If only one argument
            ' is -1, this branch still runs; for example, page 0 with size -1 asks for rows 1 to
            ' -1 and returns nothing.
            cmdParameterAdd("@rowNum", DbType.Int32, (initCurrentPage * initPageSize) + 1, cmd)
            cmdParameterAdd("@rowNum4", DbType.Int32, (initCurrentPage * initPageSize) + initPageSize, cmd)

            cmd.CommandText = selectSql.ToString()
        End If


        Dim sqlStatus As ConnectionState = cn.State
        Try
            If cn.State = ConnectionState.Closed Then
                cn.Open()
            End If
            Call qualifyParameterDBCommand(cmd)
            dr = cmd.ExecuteReader(CommandBehavior.Default)
            While dr.Read()
                aCallerIDLog = New callerIDLog
                aCallerIDLog.vPhoneLineNo = dr("phonelineNo").ToString()
                aCallerIDLog.vPhoneNo = dr("callerIDPhoneNo").ToString()
                aCallerIDLog.vPhoneName = dr("phoneName").ToString()
                aCallerIDLog.vPhoneTime = dr("PhoneTime")
                aCallerIDLog.vCustomerID = dr("customerID").ToString()

                ' DBNull.ToString gives "", so a call without a matched customer gets an address
                ' of just two spaces.
                aCallerIDLog.vAddress = dr("streetNumber").ToString() & " " & dr("streetName").ToString() & " " & dr("apartmentNo").ToString()
                aCallerIDList.Add(aCallerIDLog)

            End While

            dr.Close()
        Catch ex As Exception
            ' On failure, any rows already read are discarded and an empty list is returned.
            aCallerIDList = New List(Of callerIDLog)
            Call displayError(ex, errorType.sql, False, "", True)
        Finally
            If sqlStatus = ConnectionState.Closed Then cn.Close()
        End Try
        getTodayCallerIDList = aCallerIDList
    End Function

End Class

Imports System.Text
Imports Newtonsoft.Json
Imports System.Data.SqlClient

Imports System.Data.Common

Partial Public Class dbService
    'Add 2018-02-23

    '================================================================================
    ' Transaction Function
    '================================================================================
    Public Function receviedPayementType(initStartTime As DateTime, initStopTime As DateTime, Optional initTerminalNo As Integer = -1, Optional initEmployeeID As String = "", Optional isInvoiceTime As Boolean = False, Optional initStoreID As String = "", Optional initOrderType As String = "", Optional initSqlClause As String = "", Optional initIsUseCustomizeTime As Boolean = False, Optional initCustomizeStartTime As DateTime = Nothing, Optional initCustomizeStopTime As DateTime = Nothing) As List(Of returnData)
        'Open Database
        'Add 2018-02-23
        Dim rpsDBcn As Common.DbConnection = Me.DBfactory.CreateConnection
        rpsDBcn.ConnectionString = Me.trnConString
        Dim rpsDBCommand As Common.DbCommand = rpsDBcn.CreateCommand
        Dim rtnReader As Common.DbDataReader
        Dim sqlStr As New StringBuilder
        Dim rtnObjs As New List(Of returnData)
        rpsDBCommand.Connection = rpsDBcn
        rpsDBCommand.CommandType = CommandType.Text
        ' Aggregates the matching orders into one row per distinct payment type: the order count,
        ' plus sums of total, tip, misc charge, tax, delivery fee and surcharge.
        sqlStr.Append("SELECT count(*) as numOfOrder,sum([total]) as totalAmount ,sum([tip]) as tip ,[paymentType],sum(miscCharge) as miscCharge,sum(tax) as tax,sum(deliveryFee) as deliveryFee,sum(surcharge) as surcharge")
        sqlStr.Append(" FROM [transactionPos].[dbo].[order]")
        ' isInvoiceTime chooses whether the date range applies to the invoice time or the check-in
        ' time; the same flag picks the parameter pair below and the column used by the
        ' custom-time window.
        If isInvoiceTime = True Then
            sqlStr.Append(" where [invoiceOrderTime] BETWEEN ? AND ?")
        Else
            sqlStr.Append(" where [checkInTime] BETWEEN ? AND ?")
        End If
        ' Void orders and the Unpaid payment type are always excluded, whatever optional filters
        ' are set.
        sqlStr.Append(" and [orderStatus] <> ? ")
        sqlStr.Append(" and [paymentType] <> ? ")
        ' Each optional filter is added only when its argument differs from its default (-1 or
        ' empty string), and the matching parameter below uses the same test, so every marker gets
        ' exactly one value.
        If initTerminalNo <> -1 Then sqlStr.Append(" and [terminalNo] = ?")
        If initEmployeeID <> "" Then sqlStr.Append(" and [initialOrderBy] = ?")
        If initStoreID <> "" Then sqlStr.Append(" and [storeID] = ?")
        If initOrderType <> "" Then sqlStr.Append(" and [orderType] = ?")
        ' initSqlClause is appended verbatim after the other filters and gets no parameter of its
        ' own.
        If initSqlClause <> "" Then sqlStr.Append(" and " & initSqlClause)

        ' The ? markers bind by position, so these calls must follow the order in which the
        ' markers were appended: range start, range end, status, payment type, then the optional
        ' filters, then the custom times.
        If isInvoiceTime = True Then
            Me.cmdParameterAdd("@invoiceOrderTime", DbType.DateTime, initStartTime, rpsDBCommand)
            Me.cmdParameterAdd("@invoiceOrderTime1", DbType.DateTime, initStopTime, rpsDBCommand)
        Else
            Me.cmdParameterAdd("@checkInTime", DbType.DateTime, initStartTime, rpsDBCommand)
            Me.cmdParameterAdd("@checkInTime2", DbType.DateTime, initStopTime, rpsDBCommand)
        End If
        Me.cmdParameterAdd("@orderStatus", DbType.String, "Void", rpsDBCommand)
        Me.cmdParameterAdd("@paymentType", DbType.String, "Unpaid", rpsDBCommand)
        If initTerminalNo <> -1 Then Me.cmdParameterAdd("@terminalNo", DbType.Int32, initTerminalNo, rpsDBCommand)
        If initEmployeeID <> "" Then Me.cmdParameterAdd("@initialOrderBy", DbType.String, initEmployeeID, rpsDBCommand)
        If initStoreID <> "" Then Me.cmdParameterAdd("@storeID", DbType.String, initStoreID, rpsDBCommand)
        If initOrderType <> "" Then Me.cmdParameterAdd("orderType", DbType.String, initOrderType, rpsDBCommand)

        ' Narrows each day to a time-of-day window: the row's own date is cast to text and joined
        ' with a formatted time. If the start is 10:00 and the stop is 22:00, a row at 2021-04-13
        ' 14:30 is compared against 2021-04-13 10:00 and 2021-04-13 22:00 and is kept, but a row
        ' at 23:15 is dropped. A start later than the stop keeps no rows.
        If initIsUseCustomizeTime = True Then
            If isInvoiceTime = True Then 'added group time when using due date @4-13-2021 
                sqlStr.AppendLine("  and invoiceOrderTime between  CAST (CAST( CAST(invoiceOrderTime AS DATE) as nvarchar ) +  ? as datetime) ")
                sqlStr.AppendLine("         and  CAST (CAST( CAST(invoiceOrderTime AS DATE) as nvarchar ) +  ? as datetime)  ")
                ' The leading space separates the date text from the time string when SQL
                ' concatenates them, so the result parses as one datetime.
                Me.cmdParameterAdd("@checkInTime3", DbType.String, " " & posCommonApi.FormatDateTime(initCustomizeStartTime, posCommonApi.DateFormat.ShortTime), rpsDBCommand)     '2017-06-04 custom work time
                Me.cmdParameterAdd("@checkInTime4", DbType.String, " " & posCommonApi.FormatDateTime(initCustomizeStopTime, posCommonApi.DateFormat.ShortTime), rpsDBCommand)     '2017-06-04 custom work time
            Else
                sqlStr.AppendLine("  and checkInTime between  CAST (CAST( CAST(checkInTime AS DATE) as nvarchar ) +  ?  as datetime) ")
                sqlStr.AppendLine("         and  CAST (CAST( CAST(checkInTime AS DATE) as nvarchar ) +  ? as datetime)  ")
                Me.cmdParameterAdd("@checkInTime5", DbType.String, " " & posCommonApi.FormatDateTime(initCustomizeStartTime, posCommonApi.DateFormat.ShortTime), rpsDBCommand)     '2017-06-04 custom work time
                Me.cmdParameterAdd("@checkInTime6", DbType.String, " " & posCommonApi.FormatDateTime(initCustomizeStopTime, posCommonApi.DateFormat.ShortTime), rpsDBCommand)     '2017-06-04 custom work time
            End If
        End If

        ' The grouping is appended last so that it follows every WHERE condition, including the
        ' custom-time ones.
        sqlStr.Append(" group by [paymentType]")

        rpsDBCommand.CommandText = sqlStr.ToString
        ' The state is recorded before opening so that Finally closes only a connection this
        ' method opened; a newly created connection starts out Closed.
        Dim reDbcnStat As ConnectionState = rpsDBcn.State
        Try
            If rpsDBcn.State = ConnectionState.Closed Then
                rpsDBcn.Open()
            End If
            ' Runs on the finished command after every parameter is added and before it executes.
            Me.qualifyParameterDBCommand(rpsDBCommand)
            rtnReader = rpsDBCommand.ExecuteReader(CommandBehavior.Default)
            Dim tmpObj As returnData
            While rtnReader.Read
                tmpObj = New returnData
                ' Count, total, tip and payment type are read straight from the row, while the
                ' next four sums pass through valDB with 0 as the fallback argument.
                tmpObj.vCount = rtnReader("numOfOrder")
                tmpObj.vTotal = rtnReader("totalAmount")
                tmpObj.vTip = rtnReader("tip")
                tmpObj.vNameID = rtnReader("paymentType")
                tmpObj.vMiscCharge = valDB(rtnReader("miscCharge"), 0)
                tmpObj.vTax = valDB(rtnReader("tax"), 0)
                tmpObj.vDeliveryFee = valDB(rtnReader("deliveryFee"), 0)
                tmpObj.vSurcharge = valDB(rtnReader("surcharge"), 0)

                rtnObjs.Add(tmpObj)
            End While
            rtnReader.Close()
        Catch ex As Exception
            ' Any failure discards the rows read so far and returns an empty list, the same result
            ' as a period with no orders; the error itself goes to displayError.
            rtnObjs = New List(Of returnData)
            Call displayError(ex, defineVariable.errorType.sql, True, "", True)
        Finally
            If reDbcnStat = ConnectionState.Closed Then
                rpsDBcn.Close()
            End If
        End Try
        Return rtnObjs
    End Function
    Public Function deliverySummary(initStartTime As DateTime, initStopTime As DateTime, Optional initTerminalNo As Integer = -1, Optional initEmployeeID As String = "", Optional isInvoiceTime As Boolean = False, Optional initStoreID As String = "") As List(Of returnData)
        'Open Database
        'Add 2018-02-23
        Dim rpsDBcn As Common.DbConnection = Me.DBfactory.CreateConnection
        rpsDBcn.ConnectionString = Me.trnConString
        Dim rpsDBCommand As Common.DbCommand = rpsDBcn.CreateCommand
        Dim rtnReader As Common.DbDataReader
        Dim sqlStr As New StringBuilder
        Dim rtnObjs As New List(Of returnData)
        rpsDBCommand.Connection = rpsDBcn
        rpsDBCommand.CommandType = CommandType.Text
        ' Lists individual delivery orders, one row per order, with address parts taken from the
        ' customer table.
        sqlStr.Append("SELECT [invoiceNo],[tip],[total],[deliveryFee] ,[paymentType],[streetNumber],[streetName], [apartmentNo],[assignDeliveryEmpID],[checkInTime]")
        sqlStr.Append(" FROM [transactionPos].[dbo].[order] as orderInfo")
        ' The left join keeps orders that have no customer info row; their address columns then
        ' read as DBNull.
        sqlStr.Append(" left join [transactionPos].[dbo].[orderCustomerInfo] as custInfo")
        sqlStr.Append(" on orderInfo.orderID= custInfo.orderID")
        If isInvoiceTime = True Then
            sqlStr.Append(" where [invoiceOrderTime] BETWEEN ? AND ?")
        Else
            sqlStr.Append(" where [checkInTime] BETWEEN ? AND ?")
        End If
        sqlStr.Append(" and [orderStatus] <> ? ")
        ' Only non-void orders of type Delivery are returned; both values are bound below as fixed
        ' strings.
        sqlStr.Append(" and [orderType] = ? ")
        If initTerminalNo <> -1 Then sqlStr.Append(" and [terminalNo] = ?")
        ' Here the employee filter matches the assigned delivery driver rather than the
        ' initialOrderBy column used in receviedPayementType.
        If initEmployeeID <> "" Then sqlStr.Append(" and [assignDeliveryEmpID] = ?")
        If initStoreID <> "" Then sqlStr.Append(" and [storeID] = ?")
        ' Rows come back ordered by check-in time, with ties broken by invoice number.
        sqlStr.Append(" order by [checkinTime],[invoiceNo] ASC ")


        ' Setting CommandText before the parameters are added is harmless, because binding follows
        ' the order of the calls, which matches the marker order above.
        rpsDBCommand.CommandText = sqlStr.ToString
        If isInvoiceTime = True Then
            Me.cmdParameterAdd("@invoiceOrderTime", DbType.DateTime, initStartTime, rpsDBCommand)
            Me.cmdParameterAdd("@invoiceOrderTime1", DbType.DateTime, initStopTime, rpsDBCommand)
        Else
            Me.cmdParameterAdd("@checkInTime", DbType.DateTime, initStartTime, rpsDBCommand)
            Me.cmdParameterAdd("@checkInTime2", DbType.DateTime, initStopTime, rpsDBCommand)
        End If
        Me.cmdParameterAdd("@orderStatus", DbType.String, "Void", rpsDBCommand)
        Me.cmdParameterAdd("@orderType", DbType.String, "Delivery", rpsDBCommand)
        If initTerminalNo <> -1 Then Me.cmdParameterAdd("@terminalNo", DbType.Int32, initTerminalNo, rpsDBCommand)
        If initEmployeeID <> "" Then Me.cmdParameterAdd("@assignDeliveryEmpID", DbType.String, initEmployeeID, rpsDBCommand)
        If initStoreID <> "" Then Me.cmdParameterAdd("@storeID", DbType.String, initStoreID, rpsDBCommand)
        Dim reDbcnStat As ConnectionState = rpsDBcn.State
        Try
            If rpsDBcn.State = ConnectionState.Closed Then
                rpsDBcn.Open()
            End If
            Me.qualifyParameterDBCommand(rpsDBCommand)
            rtnReader = rpsDBCommand.ExecuteReader(CommandBehavior.Default)
            Dim tmpObj As returnData
            While rtnReader.Read
                tmpObj = New returnData
                With tmpObj
                    .vInvoiceNo = rtnReader("invoiceNo")
                    .vTotal = rtnReader("total")
                    .vTip = rtnReader("tip")
                    .vPaymentType = rtnReader("paymentType").ToString
                    ' ToString on a DBNull gives an empty string, so missing address parts leave
                    ' extra spaces instead of failing; for example, number 12, street Main and no
                    ' apartment give "12 Main ".
                    .vDescription = rtnReader("streetNumber").ToString & " " & rtnReader("streetName").ToString & " " & rtnReader("apartmentNo").ToString
                    .vAssignDeliveryEmpID = rtnReader("assignDeliveryEmpID").ToString
                    ' Orders with no assigned driver are labelled Unknown, so callers always see a
                    ' non-empty driver ID.
                    If .vAssignDeliveryEmpID = "" Then .vAssignDeliveryEmpID = "Unknown"
                    .vCheckInTime = rtnReader("checkInTime")
                    .vDeliveryFee = valDB(rtnReader("deliveryFee"), 0)
                End With
                rtnObjs.Add(tmpObj)
            End While
            rtnReader.Close()
        Catch ex As Exception
            ' As in receviedPayementType, an error yields an empty list rather than partial
            ' results.
            rtnObjs = New List(Of returnData)
            Call displayError(ex, defineVariable.errorType.sql, True, "", True)
        Finally
            If reDbcnStat = ConnectionState.Closed Then
                rpsDBcn.Close()
            End If
        End Try
        Return rtnObjs
    End Function
End Class

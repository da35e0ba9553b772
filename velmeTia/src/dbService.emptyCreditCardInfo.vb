' Clears card numbers and expiry dates out of the comment column, purges old web orders, and reads
' or deletes queued print jobs, across the transaction, web order and customer databases. Every
' method builds its own connection from DBfactory and one of the connection string fields, opens
' it only if it is closed, and in Finally closes it only when it started closed. The five cleanup
' methods run all their statements in one transaction: they commit and return True, or roll back,
' pass the exception to displayError and return False. Card scrubbing empties the text between the
' <cc></cc> and <ccExpDate></ccExpDate> markers but keeps the markers. None of the methods needs
' another to be called first.
Imports System.Data.Common
Imports System.Text

Partial Public Class dbService


    ''' <summary>
    ''' Deletes every web order whose checkInTime is strictly earlier than initBeforeStopTime,
    ''' together with its dish, sub-dish and customer info rows, as one unit of work.
    ''' </summary>
    Public Function clearWebOrderTransactionDB(ByVal initBeforeStopTime As Date) As Boolean
        Dim sqlConStr As String = webOrderConString
        Dim sqlConn As DbConnection = DBfactory.CreateConnection
        sqlConn.ConnectionString = sqlConStr
        Dim sqlCmd As DbCommand = sqlConn.CreateCommand
        Dim sqlTrans As DbTransaction
        Dim sqlStr As New StringBuilder


        sqlCmd.Connection = sqlConn
        sqlCmd.CommandType = CommandType.Text
        ' A timeout of 0 lets the command run with no time limit, so a large purge is not cut off
        ' part way.
        sqlCmd.CommandTimeout = 0

        Dim initStage As ConnectionState = sqlConn.State
        If sqlConn.State = ConnectionState.Closed Then sqlConn.Open()
        sqlTrans = sqlConn.BeginTransaction()
        sqlCmd.Transaction = sqlTrans

        Try
            sqlCmd.Parameters.Clear()
            sqlStr = New StringBuilder
            ' The statements run from the leaves up to [order] because each one finds its rows
            ' through the [order] subquery. If [order] were emptied first, the later subqueries
            ' would match nothing and the child rows would stay. orderSubDish must also go before
            ' orderDish, since it reaches orders only through orderDish.
            sqlStr.Append("DELETE FROM [webOrderPos].[dbo].[orderSubDish] WHERE orderDishID in ( ")
            sqlStr.Append(" SELECT [orderDishID] FROM [webOrderPos].[dbo].[orderDish]")
            sqlStr.Append(" where orderID in (SELECT [orderID] FROM [webOrderPos].[dbo].[order] Where [checkInTime]  < ? )")
            sqlStr.Append(" )")
            ' The SQL uses a positional ? mark, so only the order in which parameters are added
            ' matters here, not the name. Each statement adds exactly one parameter after
            ' Parameters.Clear.
            cmdParameterAdd("@checkInTime", DbType.DateTime, initBeforeStopTime, sqlCmd)
            sqlCmd.CommandText = sqlStr.ToString
            qualifyParameterDBCommand(sqlCmd)
            sqlCmd.ExecuteNonQuery()

            sqlCmd.Parameters.Clear()
            sqlStr = New StringBuilder
            sqlStr.Append("DELETE FROM [webOrderPos].[dbo].[orderDish] where orderID in ")
            sqlStr.Append(" (SELECT [orderID] FROM [webOrderPos].[dbo].[order] Where [checkInTime] < ? )")
            cmdParameterAdd("@checkInTime1", DbType.DateTime, initBeforeStopTime, sqlCmd)
            sqlCmd.CommandText = sqlStr.ToString
            qualifyParameterDBCommand(sqlCmd)
            sqlCmd.ExecuteNonQuery()


            sqlCmd.Parameters.Clear()
            sqlStr = New StringBuilder
            sqlStr.Append("DELETE FROM [webOrderPos].[dbo].[orderCustomerInfo]")
            sqlStr.Append(" where orderID in (SELECT [orderID] FROM [webOrderPos].[dbo].[order] Where [checkInTime] < ? )")
            cmdParameterAdd("@checkInTime2", DbType.DateTime, initBeforeStopTime, sqlCmd)
            sqlCmd.CommandText = sqlStr.ToString
            qualifyParameterDBCommand(sqlCmd)
            sqlCmd.ExecuteNonQuery()

            sqlCmd.Parameters.Clear()
            sqlStr = New StringBuilder
            sqlStr.Append("DELETE FROM [webOrderPos].[dbo].[order] Where [checkInTime] < ?")
            cmdParameterAdd("@checkInTime3", DbType.DateTime, initBeforeStopTime, sqlCmd)
            sqlCmd.CommandText = sqlStr.ToString
            qualifyParameterDBCommand(sqlCmd)
            sqlCmd.ExecuteNonQuery()


            ' Commit happens only after all four deletes succeed. A failure in any of them rolls
            ' back the earlier ones too, so a half-purged order can never be left behind.
            sqlTrans.Commit()
            Return True
        Catch ex As Exception
            sqlTrans.Rollback()
            ' Assigning to the function name sets the return value without leaving the method.
            ' Finally still runs, and the caller then gets False.
            clearWebOrderTransactionDB = False
            Call displayError(ex, defineVariable.errorType.sql, True, "", True)
        Finally
            If initStage = ConnectionState.Closed Then
                sqlConn.Close()
            End If
        End Try


    End Function


    ''' <summary>
    ''' Scrubs card data from transaction database customer info for orders checked in before
    ''' initBeforeStopTime. If initTypeOfOrder is left at -1, orders of every type are included; any
    ''' other value restricts the rows to that typeOrder.
    ''' </summary>
    Public Function emptyOrderTranCreditCardInfoDB(ByVal initBeforeStopTime As Date, Optional initTypeOfOrder As Integer = -1) As Boolean
        Dim sqlConStr As String = trnConString
        Dim sqlConn As DbConnection = DBfactory.CreateConnection
        sqlConn.ConnectionString = sqlConStr
        Dim sqlCmd As DbCommand = sqlConn.CreateCommand
        Dim sqlTrans As DbTransaction
        Dim sqlStr As New StringBuilder


        sqlCmd.Connection = sqlConn
        sqlCmd.CommandType = CommandType.Text
        sqlCmd.CommandTimeout = 0

        Dim initStage As ConnectionState = sqlConn.State
        If sqlConn.State = ConnectionState.Closed Then sqlConn.Open()
        sqlTrans = sqlConn.BeginTransaction()
        sqlCmd.Transaction = sqlTrans
        Try
            sqlCmd.Parameters.Clear()

            sqlStr = New StringBuilder
            sqlStr.Append("UPDATE [transactionPos].[dbo].[orderCustomerInfo]")
            ' Example: for comment 'ab<cc>1234</cc>', CHARINDEX('<cc>') is 3, so the number starts
            ' at 3+4=7. '</cc>' is at 11, so the length is 11-3-4=4, and substring yields '1234'.
            ' Replace then swaps that text for an empty string, leaving 'ab<cc></cc>'.
            sqlStr.Append(" SET [comment] = replace([comment], substring(comment,CHARINDEX('<cc>', comment)+4, CHARINDEX('</cc>', comment) -CHARINDEX('<cc>', comment)-4),'')")
            ' This guard keeps rows where '</cc>' lies more than four characters past the '<cc>'
            ' position. An already empty '<cc></cc>' gives 0 and is skipped, so running the method
            ' twice changes nothing more. A missing closing tag gives a negative value, which is
            ' also skipped. A NULL comment makes the comparison unknown, so that row is not
            ' updated.
            sqlStr.Append(" where CHARINDEX('</cc>', comment) -CHARINDEX('<cc>', comment)-4> 0")
            ' The subquery parenthesis stays open here so the optional typeOrder filter can go
            ' inside it. It is closed after the If block.
            sqlStr.Append(" and orderID in (SELECT [orderID] FROM [transactionPos].[dbo].[order] where [checkInTime]  < ? ")
            cmdParameterAdd("@checkInTime", DbType.DateTime, initBeforeStopTime, sqlCmd)
            ' Example: with initTypeOfOrder = 2, the text ends '... [checkInTime] < ? and
            ' typeOrder = ?)'. The date parameter is added before the type parameter, in the same
            ' order as the two ? marks.
            If initTypeOfOrder <> -1 Then
                sqlStr.Append(" and typeOrder = ?")
                cmdParameterAdd("@initTypeOrder", DbType.Int32, initTypeOfOrder, sqlCmd)
            End If
            sqlStr.Append(")")

            sqlCmd.CommandText = sqlStr.ToString
            qualifyParameterDBCommand(sqlCmd)
            sqlCmd.ExecuteNonQuery()

            sqlCmd.Parameters.Clear()
            sqlStr = New StringBuilder
            sqlStr.Append("UPDATE [transactionPos].[dbo].[orderCustomerInfo] ")
            ' Stuff deletes by position rather than by matching text. Example: for
            ' '<ccExpDate>1234</ccExpDate>', the opening tag is at 1, the contents start at
            ' 1+11=12, the closing tag is at 16, and the length is 16-1-11=4. That leaves
            ' '<ccExpDate></ccExpDate>'.
            sqlStr.Append("  SET [comment] = stuff([comment], CHARINDEX('<ccExpDate>', comment)+11, CHARINDEX('</ccExpDate>', comment) -CHARINDEX('<ccExpDate>', comment)-11,'')")
            sqlStr.Append(" where  CHARINDEX('</ccExpDate>', comment) -CHARINDEX('<ccExpDate>', comment)-11> 0")
            sqlStr.Append(" and orderID in (SELECT [orderID] FROM [transactionPos].[dbo].[order] where [checkInTime]  < ? ")
            cmdParameterAdd("@checkInTime1", DbType.DateTime, initBeforeStopTime, sqlCmd)
            If initTypeOfOrder <> -1 Then
                sqlStr.Append(" and typeOrder = ?")
                cmdParameterAdd("@initTypeOrder2", DbType.Int32, initTypeOfOrder, sqlCmd)

            End If
            sqlStr.Append(")")

            sqlCmd.CommandText = sqlStr.ToString
            qualifyParameterDBCommand(sqlCmd)
            sqlCmd.ExecuteNonQuery()

            ' Both updates commit together. If the expiry update fails, the card number update is
            ' rolled back as well.
            sqlTrans.Commit()
            Return True
        Catch ex As Exception
            sqlTrans.Rollback()
            emptyOrderTranCreditCardInfoDB = False
            Call displayError(ex, defineVariable.errorType.sql, False, "", True)
        Finally
            If initStage = ConnectionState.Closed Then
                sqlConn.Close()
            End If
        End Try



    End Function

    ''' <summary>
    ''' Scrubs the same two markers in the web order database for orders whose checkInTime is before
    ''' initBeforeStopTime. This version has no order type filter.
    ''' </summary>
    Public Function emptyWebOrderTranCreditCardInfoDB(ByVal initBeforeStopTime As Date) As Boolean
        Dim sqlConStr As String = webOrderConString
        Dim sqlConn As DbConnection = DBfactory.CreateConnection
        sqlConn.ConnectionString = sqlConStr
        Dim sqlCmd As DbCommand = sqlConn.CreateCommand
        Dim sqlTrans As DbTransaction
        Dim sqlStr As New StringBuilder


        sqlCmd.Connection = sqlConn
        sqlCmd.CommandType = CommandType.Text
        sqlCmd.CommandTimeout = 0

        Dim initStage As ConnectionState = sqlConn.State
        If sqlConn.State = ConnectionState.Closed Then sqlConn.Open()
        sqlTrans = sqlConn.BeginTransaction()
        sqlCmd.Transaction = sqlTrans
        Try
            sqlCmd.Parameters.Clear()

            sqlStr = New StringBuilder
            sqlStr.Append("UPDATE [webOrderPos].[dbo].[orderCustomerInfo]")
            sqlStr.Append(" SET [comment] = replace([comment], substring(comment,CHARINDEX('<cc>', comment)+4, CHARINDEX('</cc>', comment) -CHARINDEX('<cc>', comment)-4),'')")
            sqlStr.Append(" where CHARINDEX('</cc>', comment) -CHARINDEX('<cc>', comment)-4> 0")
            ' With no optional clause, the subquery parenthesis closes in the same string.
            sqlStr.Append(" and orderID in (SELECT [orderID] FROM [webOrderPos].[dbo].[order]  where [checkInTime]  < ?)")
            cmdParameterAdd("@checkInTime", DbType.DateTime, initBeforeStopTime, sqlCmd)
            sqlCmd.CommandText = sqlStr.ToString
            qualifyParameterDBCommand(sqlCmd)
            sqlCmd.ExecuteNonQuery()

            sqlCmd.Parameters.Clear()
            sqlStr = New StringBuilder
            sqlStr.Append("UPDATE [webOrderPos].[dbo].[orderCustomerInfo] ")
            sqlStr.Append("  SET [comment] = stuff([comment], CHARINDEX('<ccExpDate>', comment)+11, CHARINDEX('</ccExpDate>', comment) -CHARINDEX('<ccExpDate>', comment)-11,'')")
            sqlStr.Append(" where  CHARINDEX('</ccExpDate>', comment) -CHARINDEX('<ccExpDate>', comment)-11> 0")
            sqlStr.Append(" and orderID in (SELECT [orderID] FROM [webOrderPos].[dbo].[order] where [checkInTime]  < ?)")
            cmdParameterAdd("@checkInTime1", DbType.DateTime, initBeforeStopTime, sqlCmd)
            sqlCmd.CommandText = sqlStr.ToString
            qualifyParameterDBCommand(sqlCmd)
            sqlCmd.ExecuteNonQuery()

            sqlTrans.Commit()
            Return True
        Catch ex As Exception
            sqlTrans.Rollback()
            emptyWebOrderTranCreditCardInfoDB = False
            Call displayError(ex, defineVariable.errorType.sql, False, "", True)
        Finally
            If initStage = ConnectionState.Closed Then
                sqlConn.Close()
            End If
        End Try

    End Function

    ''' <summary>
    ''' Scrubs card markers from customer records selected by firstComingDate rather than by an
    ''' order check-in time.
    ''' </summary>
    Public Function emptyCustomerInfoCreditCard(ByVal initBeforeStopTime As Date) As Boolean
        Dim sqlConStr As String = cusConString
        Dim sqlConn As DbConnection = DBfactory.CreateConnection
        sqlConn.ConnectionString = sqlConStr
        Dim sqlCmd As DbCommand = sqlConn.CreateCommand
        Dim sqlTrans As DbTransaction
        Dim sqlStr As New StringBuilder


        sqlCmd.Connection = sqlConn
        sqlCmd.CommandType = CommandType.Text
        sqlCmd.CommandTimeout = 0

        Dim initStage As ConnectionState = sqlConn.State
        If sqlConn.State = ConnectionState.Closed Then sqlConn.Open()
        sqlTrans = sqlConn.BeginTransaction()
        sqlCmd.Transaction = sqlTrans
        Try
            sqlCmd.Parameters.Clear()

            sqlStr = New StringBuilder
            sqlStr.Append("UPDATE [customerPos].[dbo].[customerInfo]")
            sqlStr.Append(" SET [comment] = replace([comment], substring(comment,CHARINDEX('<cc>', comment)+4, CHARINDEX('</cc>', comment) -CHARINDEX('<cc>', comment)-4),'')")
            sqlStr.Append(" where CHARINDEX('</cc>', comment) -CHARINDEX('<cc>', comment)-4> 0")
            ' Unlike the order tables, this matches firstComingDate with '<=' against the
            ' given date, so a date equal to it is included.
            sqlStr.Append(" and firstComingDate <= ? ")
            cmdParameterAdd("@firstComingDate", DbType.DateTime, initBeforeStopTime, sqlCmd)
            sqlCmd.CommandText = sqlStr.ToString
            qualifyParameterDBCommand(sqlCmd)
            sqlCmd.ExecuteNonQuery()

            sqlCmd.Parameters.Clear()
            sqlStr = New StringBuilder
            sqlStr.Append("UPDATE [customerPos].[dbo].[customerInfo]")
            sqlStr.Append("  SET [comment] = stuff([comment], CHARINDEX('<ccExpDate>', comment)+11, CHARINDEX('</ccExpDate>', comment) -CHARINDEX('<ccExpDate>', comment)-11,'')")
            sqlStr.Append(" where  CHARINDEX('</ccExpDate>', comment) -CHARINDEX('<ccExpDate>', comment)-11> 0")
            sqlStr.Append(" and firstComingDate <= ? ")
            cmdParameterAdd("@firstComingDate1", DbType.DateTime, initBeforeStopTime, sqlCmd)
            sqlCmd.CommandText = sqlStr.ToString
            qualifyParameterDBCommand(sqlCmd)
            sqlCmd.ExecuteNonQuery()


            sqlTrans.Commit()
            Return True
        Catch ex As Exception
            sqlTrans.Rollback()
            emptyCustomerInfoCreditCard = False
            Call displayError(ex, defineVariable.errorType.sql, False, "", True)
        Finally
            If initStage = ConnectionState.Closed Then
                sqlConn.Close()
            End If
        End Try
    End Function


    ''' <summary>
    ''' Takes no date, so it scrubs every customer row in the web order database that has a
    ''' non-empty marker pair. Neither statement has a ? mark, so no parameters are added.
    ''' </summary>
    Public Function emptyWebCustomerInfoCreditCard() As Boolean

        Dim sqlConStr As String = webOrderConString
        Dim sqlConn As DbConnection = DBfactory.CreateConnection
        sqlConn.ConnectionString = sqlConStr
        Dim sqlCmd As DbCommand = sqlConn.CreateCommand
        Dim sqlTrans As DbTransaction
        Dim sqlStr As New StringBuilder


        sqlCmd.Connection = sqlConn
        sqlCmd.CommandType = CommandType.Text
        sqlCmd.CommandTimeout = 0

        Dim initStage As ConnectionState = sqlConn.State
        If sqlConn.State = ConnectionState.Closed Then sqlConn.Open()
        sqlTrans = sqlConn.BeginTransaction()
        sqlCmd.Transaction = sqlTrans
        Try
            sqlCmd.Parameters.Clear()

            sqlStr = New StringBuilder
            sqlStr.Append("UPDATE [webOrderPos].[dbo].[customerInfo]")
            sqlStr.Append(" SET [comment] = replace([comment], substring(comment,CHARINDEX('<cc>', comment)+4, CHARINDEX('</cc>', comment) -CHARINDEX('<cc>', comment)-4),'')")
            sqlStr.Append(" where CHARINDEX('</cc>', comment) -CHARINDEX('<cc>', comment)-4> 0")

            sqlCmd.CommandText = sqlStr.ToString
            qualifyParameterDBCommand(sqlCmd)
            sqlCmd.ExecuteNonQuery()

            sqlCmd.Parameters.Clear()
            sqlStr = New StringBuilder
            sqlStr.Append("UPDATE [webOrderPos].[dbo].[customerInfo]")
            sqlStr.Append("  SET [comment] = stuff([comment], CHARINDEX('<ccExpDate>', comment)+11, CHARINDEX('</ccExpDate>', comment) -CHARINDEX('<ccExpDate>', comment)-11,'')")
            sqlStr.Append(" where  CHARINDEX('</ccExpDate>', comment) -CHARINDEX('<ccExpDate>', comment)-11> 0")

            sqlCmd.CommandText = sqlStr.ToString
            qualifyParameterDBCommand(sqlCmd)
            sqlCmd.ExecuteNonQuery()


            sqlTrans.Commit()
            Return True
        Catch ex As Exception
            sqlTrans.Rollback()
            emptyWebCustomerInfoCreditCard = False
            Call displayError(ex, defineVariable.errorType.sql, False, "", True)
        Finally
            If initStage = ConnectionState.Closed Then
                sqlConn.Close()
            End If
        End Try

    End Function
    ''' <summary>
    ''' Loads every row of the printOrder table into printOrderDB objects, in the order the reader
    ''' returns them.
    ''' </summary>
    Public Function getAllPrintToOrderDB() As List(Of printOrderDB)
        Dim sqlConnect As String = trnConString
        Dim sqlconn As DbConnection = DBfactory.CreateConnection
        sqlconn.ConnectionString = sqlConnect
        Dim sqlcmd As DbCommand = sqlconn.CreateCommand
        Dim sqlRdr As DbDataReader
        Dim initPrintOrderDB As printOrderDB
        Dim initWebOrderInfoDB As New List(Of printOrderDB)

        sqlcmd.Connection = sqlconn
        sqlcmd.CommandType = CommandType.Text
        sqlcmd.CommandText = "SELECT * FROM [transactionPos].[dbo].[printOrder]"

        Dim initStage As ConnectionState = sqlconn.State
        Try
            If sqlconn.State = ConnectionState.Closed Then sqlconn.Open()
            qualifyParameterDBCommand(sqlcmd)
            sqlRdr = sqlcmd.ExecuteReader(CommandBehavior.Default)
            While sqlRdr.Read
                initPrintOrderDB = New printOrderDB
                ' ToString on a DBNull column value gives an empty string, so a NULL ID, orderID,
                ' orderXml or printerName arrives as "" rather than Nothing.
                initPrintOrderDB.vID = sqlRdr("ID").ToString
                initPrintOrderDB.vIsPrinted = CBool(valDB(sqlRdr("isPrinted"), 0))
                initPrintOrderDB.vOrderID = sqlRdr("orderID").ToString
                initPrintOrderDB.vOrderXml = sqlRdr("orderXml").ToString
                initPrintOrderDB.vOrderID = sqlRdr("orderID").ToString
                initPrintOrderDB.vPrinterName = sqlRdr("printerName").ToString
                initPrintOrderDB.vShrinkX = valDB(sqlRdr("shrinkX"), 0)
                initPrintOrderDB.vIsColorReceipt = CBool(valDB(sqlRdr("isColorReceipt"), 0))
                initWebOrderInfoDB.Add(initPrintOrderDB)
            End While
            sqlRdr.Close()

        Catch ex As Exception
            ' Any error discards rows already read and returns an empty list, so the caller sees
            ' the same result for a failed read and an empty print queue.
            initWebOrderInfoDB = New List(Of printOrderDB)
        Finally
            If initStage = ConnectionState.Closed Then
                sqlconn.Close()
            End If
        End Try
        Return initWebOrderInfoDB
    End Function
    ''' <summary>
    ''' Removes one queued print job by its ID and reports whether exactly that one row was deleted.
    ''' </summary>
    Public Function deletePrintToOrderDB(ByVal initID As String) As Boolean
        Dim sqlConnect As String = trnConString
        Dim sqlconn As DbConnection = DBfactory.CreateConnection
        sqlconn.ConnectionString = sqlConnect
        Dim sqlcmd As DbCommand = sqlconn.CreateCommand

        Dim isDeleted As Boolean = False


        sqlcmd.Connection = sqlconn
        sqlcmd.CommandType = CommandType.Text
        sqlcmd.CommandText = "DELETE FROM [transactionPos].[dbo].[printOrder] where ID = ?"
        cmdParameterAdd("@ID", DbType.String, initID, sqlcmd)


        Dim initStage As ConnectionState = sqlconn.State
        Try
            If sqlconn.State = ConnectionState.Closed Then sqlconn.Open()
            qualifyParameterDBCommand(sqlcmd)
            ' ExecuteNonQuery returns the affected row count. Example: an ID that no longer exists
            ' gives 0, so the method returns False.
            If sqlcmd.ExecuteNonQuery = 1 Then
                isDeleted = True
            Else
                isDeleted = False
            End If


        Catch ex As Exception

        Finally
            If initStage = ConnectionState.Closed Then
                sqlconn.Close()
            End If
        End Try
        ' An exception skips the assignment in Try, so isDeleted keeps its initial False and the
        ' error is not reported.
        Return isDeleted
    End Function

End Class

' Looks up the order IDs of one customer, matched on phone number and extension, by joining the
' customer-info table to the order table. One method returns every match whose check-in time falls
' in a range, oldest first; the other returns at most ten matches checked in before a given time,
' newest first. Both bind values to positional "?" placeholders, open the connection only if it
' was closed, and close it again only in that case. On any error they report it and return an
' empty list.
Imports System.Data.Common
Partial Public Class dbService

  Public Function getOrderHistoryListOfOrderIDBySelectDay(ByVal initStartTime As Date, ByVal initStopTime As Date, ByVal initCustomerID As customerInfo) As List(Of String)
    Dim pdbConnection As DbConnection = DBfactory.CreateConnection()
    pdbConnection.ConnectionString = trnConString
    Dim commandPool As DbCommand = pdbConnection.CreateCommand
    Dim readerPool As DbDataReader
    Dim sqlPool As New System.Text.StringBuilder
    Dim getOIDList As New List(Of String)
    commandPool.Connection = pdbConnection
    commandPool.CommandType = CommandType.Text

    sqlPool.Append("SELECT orderInfo.[orderID] FROM [transactionPos].[dbo].[orderCustomerInfo] as cusInfo")
    sqlPool.Append(" inner join [transactionPos].[dbo].[order] as orderInfo on cusInfo.orderID = orderInfo.orderID")
    ' BETWEEN includes both ends, so an order checked in exactly at initStartTime or initStopTime
    ' is returned.
    sqlPool.Append(" where [checkInTime]  between ? and ? and cusInfo.[phoneNo] = ? and cusInfo.[phoneNoExtension] = ? order by [checkinTime] ASC")
    commandPool.CommandText = sqlPool.ToString

    ' The "?" placeholders are bound by position, not by name, so these calls must stay in the
    ' same order as the placeholders: start, stop, phone, extension.
    cmdParameterAdd("@checkInTime", DbType.DateTime, initStartTime, commandPool)
    cmdParameterAdd("@checkInTime1", DbType.DateTime, initStopTime, commandPool)
    cmdParameterAdd("@phoneNo", DbType.String, initCustomerID.vPhoneNo, commandPool)
    cmdParameterAdd("@phoneNoExtension", DbType.String, initCustomerID.vPhoneNoExtension, commandPool)

    ' The state is recorded before opening so the Finally block closes the connection only if this
    ' method was the one that opened it.
    Dim poolState As ConnectionState = pdbConnection.State
    Try
      If pdbConnection.State = ConnectionState.Closed Then
        pdbConnection.Open()
      End If
      qualifyParameterDBCommand(commandPool)
      readerPool = commandPool.ExecuteReader(CommandBehavior.Default)

      Do While readerPool.Read()
        getOIDList.Add(CStr(readerPool("orderID")))
      Loop
      readerPool.Close()
    Catch ex As Exception
      ' A fresh list is used so IDs read before the failure are not returned, which means callers
      ' get the same empty result for an error as for no orders.
      getOIDList = New List(Of String)
      displayError(ex, defineVariable.errorType.sql, True, "", True)
    Finally
      If poolState = ConnectionState.Closed Then pdbConnection.Close()
    End Try
    Return getOIDList
  End Function

  Public Function getOrderHistoryListOfOrderID(ByVal initStopTime As Date, ByVal initCustomerID As customerInfo) As List(Of String)
    Dim pdbConnection As DbConnection = DBfactory.CreateConnection()
    pdbConnection.ConnectionString = trnConString
    Dim commandPool As DbCommand = pdbConnection.CreateCommand
    Dim readerPool As DbDataReader
    Dim sqlPool As New System.Text.StringBuilder
    Dim getOIDList As New List(Of String)
    commandPool.Connection = pdbConnection
    commandPool.CommandType = CommandType.Text

    sqlPool.Append("SELECT Top 10 orderInfo.[orderID] FROM [transactionPos].[dbo].[orderCustomerInfo] as cusInfo")
    sqlPool.Append(" inner join [transactionPos].[dbo].[order] as orderInfo on cusInfo.orderID = orderInfo.orderID")
    ' The strict "<" leaves out an order checked in exactly at initStopTime. With TOP 10 and DESC,
    ' the result is the ten most recent earlier orders, newest first.
    sqlPool.Append(" where [checkInTime] < ? and cusInfo.[phoneNo] = ? and cusInfo.[phoneNoExtension] = ? order by [checkinTime] DESC")
    commandPool.CommandText = sqlPool.ToString

    ' This method has three placeholders, so it takes three parameters, added in placeholder
    ' order.
    cmdParameterAdd("@checkInTime", DbType.DateTime, initStopTime, commandPool)
    cmdParameterAdd("@phoneNo", DbType.String, initCustomerID.vPhoneNo, commandPool)
    cmdParameterAdd("@phoneNoExtension", DbType.String, initCustomerID.vPhoneNoExtension, commandPool)

    Dim poolState As ConnectionState = pdbConnection.State
    Try
      If pdbConnection.State = ConnectionState.Closed Then
        pdbConnection.Open()
      End If
      qualifyParameterDBCommand(commandPool)
      readerPool = commandPool.ExecuteReader(CommandBehavior.Default)

      Do While readerPool.Read()
        getOIDList.Add(CStr(readerPool("orderID")))
      Loop
      readerPool.Close()
    Catch ex As Exception
      ' Partial results are discarded here as well, so an empty list can mean either an error or
      ' no history.
      getOIDList = New List(Of String)
      displayError(ex, defineVariable.errorType.sql, True, "", True)
    Finally
      If poolState = ConnectionState.Closed Then pdbConnection.Close()
    End Try
    Return getOIDList
  End Function
End Class

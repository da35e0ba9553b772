' Adds City table data access to the dbService partial class: an update by ID, an existence check,
' a delete, a single-row fetch, a full listing and a name-prefix search, plus a transactional
' purge of log rows older than a cutoff. Each method builds its own connection from DBfactory,
' adds values for the unnamed ? markers through cmdParameterAdd in the order the markers appear,
' runs qualifyParameterDBCommand just before executing, and closes the connection in Finally.
' Exceptions from the city methods go to displayError and are not rethrown, so callers get False,
' a blank city or an empty list instead.
Imports System.Data.Common
Imports System.Text

Partial Public Class dbService

#Region "city"

    ''' <summary>
    ''' Writes every editable column of the row whose ID equals initCity.vID and returns True only
    ''' when exactly one row was affected. An unknown ID (0 rows) returns False, and so does a
    ''' failure, because the Boolean result is never set after the exception.
    ''' </summary>
    Public Function updateCityDb(initCity As city) As Boolean
        ' Nothing converts to False for a Boolean, so this is the result on every path that does
        ' not reach the row-count check.
        updateCityDb = Nothing
        Dim newConn As DbConnection = DBfactory.CreateConnection
        newConn.ConnectionString = cusConString
        Dim setCommand As DbCommand = newConn.CreateCommand
        setCommand.Connection = newConn
        setCommand.CommandType = CommandType.Text
        Dim sb As New System.Text.StringBuilder
        ' Twelve ? markers in total: eleven in the SET list followed by one for the WHERE clause.
        sb.AppendLine(" UPDATE [City]")
        sb.AppendLine(" Set [city] = ?")
        sb.AppendLine(" ,[state] = ?")
        sb.AppendLine(" ,[zip] = ?")
        sb.AppendLine(" ,[strMisCharge] = ?")
        sb.AppendLine(" ,[strTip] = ?")
        sb.AppendLine(" ,[strSurCharge] = ?")
        sb.AppendLine(" ,[strDeliveryFee] = ?")
        sb.AppendLine(" ,[message] = ?")
        sb.AppendLine(" ,[xmlSetting] = ?")
        sb.AppendLine(" ,[storeID] = ?")
        sb.AppendLine(" ,[miniOrder] = ?")
        sb.AppendLine(" WHERE ID = ?")
        setCommand.CommandText = sb.ToString
        ' The markers carry no names, so values bind in the order they are added. This order must
        ' mirror the SQL, with ID last. Swapping two lines would silently write one field's value
        ' into another column.
        With initCity
            cmdParameterAdd("@city", DbType.String, .vCity, setCommand)
            cmdParameterAdd("@state", DbType.String, .vState, setCommand)
            cmdParameterAdd("@zip", DbType.String, .vZip, setCommand)
            cmdParameterAdd("@strMisCharge", DbType.String, .vStrMisCharge, setCommand)
            cmdParameterAdd("@strTip", DbType.String, .vStrTip, setCommand)
            cmdParameterAdd("@strSurCharge", DbType.String, .vStrSurCharge, setCommand)
            cmdParameterAdd("@strDeliveryFee", DbType.String, .vStrDeliveryFee, setCommand)
            cmdParameterAdd("@message", DbType.String, .vMessage, setCommand)
            cmdParameterAdd("@xmlSetting", DbType.String, .vXmlSetting, setCommand)
            cmdParameterAdd("@storeID", DbType.String, .vStoreID, setCommand)
            ' miniOrder is the only value sent as Double. ID and storeID go as strings like the
            ' rest.
            cmdParameterAdd("@miniOrder", DbType.Double, .vMiniOrder, setCommand)
            cmdParameterAdd("@ID", DbType.String, .vID, setCommand)

        End With
        ' A freshly created connection is Closed, so this capture makes the Finally block close it
        ' on every path, success or failure.
        Dim holdConState = newConn.State
        Try
            If newConn.State = ConnectionState.Closed Then newConn.Open()
            qualifyParameterDBCommand(setCommand)
            ' ExecuteNonQuery returns the affected row count. A duplicate ID matching two rows
            ' would update both and still return False.
            Dim intRes As Integer = setCommand.ExecuteNonQuery 'To execute query
            If intRes = 1 Then
                updateCityDb = True
            Else
                updateCityDb = False
            End If
        Catch ex As Exception
            ' The final True argument here is a fixed value, whereas clearAllLogDB passes its
            ' caller's flag in the same position.
            displayError(ex, defineVariable.errorType.sql, True, "", True)
        Finally
            If holdConState = ConnectionState.Closed Then newConn.Close()
        End Try
    End Function
    ''' <summary>
    ''' Returns True when at least one city row has the given ID. No match or any error leaves the
    ''' False default.
    ''' </summary>
    Public Function isExistInCitydb(initID As String) As Boolean
        isExistInCitydb = Nothing
        Dim newConn As DbConnection = DBfactory.CreateConnection
        newConn.ConnectionString = cusConString
        Dim readcommand As DbCommand = newConn.CreateCommand
        readcommand.Connection = newConn
        readcommand.CommandType = CommandType.Text
        ' Only the ID column is selected because the row's presence is all that is checked.
        readcommand.CommandText = "SELECT ID FROM city where ID = ?"
        cmdParameterAdd("@ID", DbType.String, initID, readcommand)
        Dim reader As DbDataReader
        Dim holdConState = newConn.State
        Try
            If newConn.State = ConnectionState.Closed Then newConn.Open()
            qualifyParameterDBCommand(readcommand)
            reader = readcommand.ExecuteReader(CommandBehavior.Default)
            ' The loop body just sets True. One row or several rows give the same answer.
            While reader.Read
                isExistInCitydb = True
            End While
            reader.Close()
        Catch ex As Exception
            displayError(ex, defineVariable.errorType.sql, True, "", True)
        Finally
            If holdConState = ConnectionState.Closed Then newConn.Close()
        End Try
    End Function
    ''' <summary>
    ''' Deletes by ID and reports True only when exactly one row was removed. Zero rows, several
    ''' rows or an error all give False.
    ''' </summary>
    Public Function deleteCityDb(initID As String) As Boolean
        deleteCityDb = Nothing
        Dim newConn As DbConnection = DBfactory.CreateConnection
        newConn.ConnectionString = cusConString
        Dim deleteCommand As DbCommand = newConn.CreateCommand
        deleteCommand.Connection = newConn
        deleteCommand.CommandType = CommandType.Text
        ' The FROM keyword is optional in SQL Server's DELETE syntax, so this form deletes from
        ' [city].
        deleteCommand.CommandText = "Delete [city] WHERE [ID] = ?"
        cmdParameterAdd("@ID", DbType.String, initID, deleteCommand)
        Dim holdConState = newConn.State
        Try
            If newConn.State = ConnectionState.Closed Then newConn.Open()
            qualifyParameterDBCommand(deleteCommand)
            Dim intRes As Integer = deleteCommand.ExecuteNonQuery 'To execute query
            If intRes = 1 Then
                deleteCityDb = True
            Else
                deleteCityDb = False
            End If
        Catch ex As Exception
            displayError(ex, defineVariable.errorType.sql, True, "", True)
        Finally
            If holdConState = ConnectionState.Closed Then newConn.Close()
        End Try
    End Function
    ''' <summary>
    ''' Fetches one city by ID and always returns a city object, never Nothing. The initial Nothing
    ''' is replaced by the Return at the end.
    ''' </summary>
    Public Function getCityDB(initCityID As String) As city
        getCityDB = Nothing
        Dim newConn As DbConnection = DBfactory.CreateConnection
        newConn.ConnectionString = cusConString
        Dim readCommand As DbCommand = newConn.CreateCommand
        readCommand.Connection = newConn
        readCommand.CommandType = CommandType.Text
        ' SELECT * is read by column name below, so the order of the table's columns does not
        ' matter.
        readCommand.CommandText = "SELECT * FROM city where ID = ?"
        cmdParameterAdd("@ID", DbType.String, initCityID, readCommand)
        Dim reader As DbDataReader
        Dim newCity As New city
        Dim holdConState = newConn.State
        Try
            If newConn.State = ConnectionState.Closed Then newConn.Open()
            qualifyParameterDBCommand(readCommand)
            reader = readCommand.ExecuteReader(CommandBehavior.Default)
            ' With no matching row the loop never runs and the caller receives a blank city. With
            ' duplicate IDs each row overwrites the same object, so the last row read wins.
            While reader.Read
                newCity.vID = reader("ID").ToString
                newCity.vCity = reader("city").ToString
                newCity.vState = reader("state").ToString
                newCity.vZip = reader("zip").ToString
                newCity.vStrMisCharge = reader("strMisCharge").ToString
                newCity.vStrTip = reader("strTip").ToString
                newCity.vStrSurCharge = reader("strSurCharge").ToString
                newCity.vStrDeliveryFee = reader("strDeliveryFee").ToString
                newCity.vMessage = reader("message").ToString
                newCity.vXmlSetting = reader("xmlSetting").ToString
                newCity.vStoreID = reader("storeID").ToString
                ' miniOrder is the only column passed through posCommonApi.valDB, with 0 as its
                ' second argument, rather than converted with ToString.
                newCity.vMiniOrder = posCommonApi.valDB(reader("miniOrder"), 0)
            End While
            reader.Close()
        Catch ex As Exception
            ' Replaces any half-filled object, so a failure mid-read returns a blank city instead
            ' of a mix of fields.
            newCity = New city
            displayError(ex, defineVariable.errorType.sql, True, "", True)
        Finally
            If holdConState = ConnectionState.Closed Then newConn.Close()
        End Try
        Return newCity
    End Function
    ''' <summary>
    ''' Loads every city row into a list. An error discards rows already read and returns an empty
    ''' list.
    ''' </summary>
    Public Function getAllCityDB() As List(Of city)
        getAllCityDB = Nothing
        Dim newConn As DbConnection = DBfactory.CreateConnection
        newConn.ConnectionString = cusConString
        Dim readCommand As DbCommand = newConn.CreateCommand
        readCommand.Connection = newConn
        readCommand.CommandType = CommandType.Text
        readCommand.CommandText = "SELECT * FROM [city]"
        Dim reader As DbDataReader
        Dim newCity As New city
        Dim newList As New List(Of city)
        Dim holdConState = newConn.State
        Try
            If newConn.State = ConnectionState.Closed Then newConn.Open()
            qualifyParameterDBCommand(readCommand)
            reader = readCommand.ExecuteReader(CommandBehavior.Default)
            While reader.Read
                newCity = New city
                newCity.vID = reader("ID").ToString
                newCity.vCity = reader("city").ToString
                newCity.vState = reader("state").ToString
                newCity.vZip = reader("zip").ToString
                newCity.vStrMisCharge = reader("strMisCharge").ToString
                newCity.vStrTip = reader("strTip").ToString
                newCity.vStrSurCharge = reader("strSurCharge").ToString
                newCity.vStrDeliveryFee = reader("strDeliveryFee").ToString
                newCity.vMessage = reader("message").ToString
                newCity.vXmlSetting = reader("xmlSetting").ToString
                newCity.vStoreID = reader("storeID").ToString
                newCity.vMiniOrder = posCommonApi.valDB(reader("miniOrder"), 0)
                newList.Add(newCity)
            End While
            reader.Close()
        Catch ex As Exception
            newList = New List(Of city)
            displayError(ex, defineVariable.errorType.sql, True, "", True)
        Finally
            If holdConState = ConnectionState.Closed Then newConn.Close()
        End Try
        Return newList
    End Function
    ''' <summary>
    ''' Prefix search on the city name, capped at 30 rows. For example, "Bos" becomes the pattern
    ''' "Bos%" and matches names starting with Bos. An empty string becomes "%" and matches any row
    ''' up to the cap. There is no ORDER BY, so the query does not fix which 30 rows come back.
    ''' </summary>
    Public Function getSearchCityDB(initCity As String) As List(Of city)
        getSearchCityDB = Nothing
        Dim newConn As DbConnection = DBfactory.CreateConnection
        newConn.ConnectionString = cusConString
        Dim readCommand As DbCommand = newConn.CreateCommand
        readCommand.Connection = newConn
        readCommand.CommandType = CommandType.Text
        readCommand.CommandText = "SELECT Top 30 * FROM [city] where [city] like ?"
        ' The text is not escaped, so % or _ typed by the user act as LIKE wildcards.
        cmdParameterAdd("@city", DbType.String, initCity & "%", readCommand)
        Dim reader As DbDataReader
        Dim newCity As New city
        Dim newList As New List(Of city)
        Dim holdConState = newConn.State
        Try
            If newConn.State = ConnectionState.Closed Then newConn.Open()
            qualifyParameterDBCommand(readCommand)
            reader = readCommand.ExecuteReader(CommandBehavior.Default)
            While reader.Read
                newCity = New city
                newCity.vID = reader("ID").ToString
                newCity.vCity = reader("city").ToString
                newCity.vState = reader("state").ToString
                newCity.vZip = reader("zip").ToString
                newCity.vStrMisCharge = reader("strMisCharge").ToString
                newCity.vStrTip = reader("strTip").ToString
                newCity.vStrSurCharge = reader("strSurCharge").ToString
                newCity.vStrDeliveryFee = reader("strDeliveryFee").ToString
                newCity.vMessage = reader("message").ToString
                newCity.vXmlSetting = reader("xmlSetting").ToString
                newCity.vStoreID = reader("storeID").ToString
                newCity.vMiniOrder = posCommonApi.valDB(reader("miniOrder"), 0)
                newList.Add(newCity)
            End While
            reader.Close()
        Catch ex As Exception
            newList = New List(Of city)
            displayError(ex, defineVariable.errorType.sql, True, "", True)
        Finally
            If holdConState = ConnectionState.Closed Then newConn.Close()
        End Try
        Return newList
    End Function

#End Region

    ''' <summary>
    ''' Deletes caller-ID and log rows older than initBeforeStopTime across the transactionPos and
    ''' logPos databases, inside one transaction on the trnConString connection. The comparisons are
    ''' strict, so a row stamped exactly at the cutoff is kept. Opening the connection and starting
    ''' the transaction happen before Try, so failures there reach the caller as exceptions instead
    ''' of a False result.
    ''' </summary>
    Public Function clearAllLogDB(initBeforeStopTime As Date, Optional initErrorLog As Boolean = True, Optional initShowErrorMsg As Boolean = True) As Boolean
        Dim newConn As DbConnection = DBfactory.CreateConnection
        newConn.ConnectionString = trnConString
        Dim setCommand As DbCommand = newConn.CreateCommand
        Dim pTran As DbTransaction
        Dim sb As New System.Text.StringBuilder
        setCommand.Connection = newConn
        setCommand.CommandType = CommandType.Text
        ' A timeout of 0 lets each DELETE run with no time limit, which matters for large log
        ' tables.
        setCommand.CommandTimeout = 0
        Dim holdConState = newConn.State
        If newConn.State = ConnectionState.Closed Then newConn.Open()
        pTran = newConn.BeginTransaction
        ' Every statement below reuses this command and therefore this transaction, so all the
        ' deletes commit or roll back together.
        setCommand.Transaction = pTran
        Try
            'transactionPos
            setCommand.Parameters.Clear()
            ' The three-part names let one connection reach both databases without changing its
            ' default database.
            sb = New StringBuilder
            sb.Append("DELETE FROM [transactionPos].[dbo].[callerIDLog] WHERE PhoneTime < ?")
            cmdParameterAdd("@PhoneTime", DbType.DateTime, initBeforeStopTime, setCommand)
            setCommand.CommandText = sb.ToString
            qualifyParameterDBCommand(setCommand)
            setCommand.ExecuteNonQuery()

            'delete old log 
            If initErrorLog Then
                ' Parameters are cleared before each statement so the command holds only the
                ' single value for its one ? marker.
                setCommand.Parameters.Clear()
                sb = New StringBuilder
                sb.Append("DELETE FROM [logPos].[dbo].[errorLog] WHERE actionTime < ?")
                cmdParameterAdd("@actionTime", DbType.DateTime, initBeforeStopTime, setCommand)
                setCommand.CommandText = sb.ToString
                qualifyParameterDBCommand(setCommand)
                setCommand.ExecuteNonQuery()
            End If
            setCommand.Parameters.Clear()
            sb = New StringBuilder
            sb.Append("DELETE FROM [logPos].[dbo].[employeeLog] WHERE actionTime < ?")
            cmdParameterAdd("@actionTime1", DbType.DateTime, initBeforeStopTime, setCommand)
            setCommand.CommandText = sb.ToString
            qualifyParameterDBCommand(setCommand)
            setCommand.ExecuteNonQuery()

            setCommand.Parameters.Clear()
            sb = New StringBuilder
            sb.Append("DELETE FROM [logPos].[dbo].[orderLog] WHERE actionTime < ?")
            cmdParameterAdd("@actionTime2", DbType.DateTime, initBeforeStopTime, setCommand)
            setCommand.CommandText = sb.ToString
            qualifyParameterDBCommand(setCommand)
            setCommand.ExecuteNonQuery()

            setCommand.Parameters.Clear()
            sb = New StringBuilder
            sb.Append("DELETE FROM [logPos].[dbo].[cashierLog] WHERE actionTime < ?")
            cmdParameterAdd("@actionTime3", DbType.DateTime, initBeforeStopTime, setCommand)
            setCommand.CommandText = sb.ToString
            qualifyParameterDBCommand(setCommand)
            setCommand.ExecuteNonQuery()

            setCommand.Parameters.Clear()
            sb = New StringBuilder
            sb.Append("DELETE FROM [logPos].[dbo].[systemLog] WHERE actionTime < ?")
            cmdParameterAdd("@actionTime4", DbType.DateTime, initBeforeStopTime, setCommand)
            setCommand.CommandText = sb.ToString
            qualifyParameterDBCommand(setCommand)
            setCommand.ExecuteNonQuery()

            ' Commit is reached only after all statements succeed. Returning here skips the False
            ' assignment in the Catch block.
            pTran.Commit()
            Return True
        Catch ex As Exception
            ' Rollback undoes every delete already run in this call, including the callerIDLog
            ' one, so no table is left partly purged.
            pTran.Rollback()
            clearAllLogDB = False
            ' initShowErrorMsg is passed as the third argument of displayError, where the city
            ' methods always pass True.
            displayError(ex, defineVariable.errorType.sql, initShowErrorMsg, "", True)
        Finally
            ' This closes the connection on every path, after either Commit or Rollback.
            If holdConState = ConnectionState.Closed Then newConn.Close()
        End Try
    End Function

End Class

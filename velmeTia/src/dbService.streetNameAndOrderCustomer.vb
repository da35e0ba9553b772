' Provides data access on the partial dbService class for three things: street-name lookup lists,
' an order-lock check, and the customer details attached to an order. Each method follows one
' pattern. It creates a connection from DBfactory with one of the class's connection strings and
' attaches a text command whose "?" placeholders cmdParameterAdd fills by position. It opens the
' connection only if it is closed, passes the command through qualifyParameterDBCommand, executes
' it, and closes the connection in Finally only when the method opened it. Street names use
' cusConString, the order lock uses trnConString, and the kitchen-display customer copies use
' logConString; the plain order-customer methods take their connection string from the caller. The
' Boolean methods return False unless their success path sets True.
Imports System.Text

Partial Public Class dbService

    ''' <summary>
    ''' Reports whether the orderLock table holds a row for this order, this open time and the
    ''' current terminal. All three must match, so the same order with a different open time, or
    ''' locked by another terminal, gives False.
    ''' </summary>
    Function isOpenOrderExistInLock(ByVal initOrderID As String, ByVal initTime As Date) As Boolean
        Dim DBcon As Common.DbConnection = DBfactory.CreateConnection()
        DBcon.ConnectionString = trnConString

        Dim DBCmd As Common.DbCommand = DBcon.CreateCommand
        DBCmd.Connection = DBcon
        DBCmd.CommandType = CommandType.Text
        ' The "?" markers bind by position, so the three parameters below must be added in the
        ' order orderID, openTime, terminalNo, whatever names they carry.
        DBCmd.CommandText = "SELECT [orderID] FROM [transactionPos].[dbo].[orderLock] where orderID = ? and openTime = ? and terminalNo = ?"

        cmdParameterAdd("@orderID", DbType.String, initOrderID, DBCmd)
        cmdParameterAdd("@openTime", DbType.DateTime, initTime, DBCmd)
        ' The terminal number comes from the global defineVariable.rstTerminalInfo, so that record
        ' must be loaded before this is called; it is bound as Int32.
        cmdParameterAdd("@terminalNo", DbType.Int32, defineVariable.rstTerminalInfo.vTerminalNo, DBCmd)

        Dim DBreader As Common.DbDataReader
        ' Records the state before opening so Finally closes the connection only if this method
        ' opened it.
        Dim restate As ConnectionState = DBcon.State
        Try
            If DBcon.State = ConnectionState.Closed Then DBcon.Open()
            Call qualifyParameterDBCommand(DBCmd)
            DBreader = DBCmd.ExecuteReader(CommandBehavior.Default)
            ' Any returned row sets the result True; with no rows the function's default value
            ' False is returned.
            While DBreader.Read
                isOpenOrderExistInLock = True
            End While
            DBreader.Close()
        Catch ex As Exception
            ' On an exception the error is shown through displayError and the answer is False, the
            ' same as when no lock is found.
            isOpenOrderExistInLock = False
            Call displayError(ex, defineVariable.errorType.sql, True, "", True)
        Finally
            If restate = ConnectionState.Closed Then DBcon.Close()
        End Try
    End Function

    ''' <summary>
    ''' Prefix search for up to ten distinct street names, read straight from the customer records
    ''' in customerInfo rather than from the separate streetName list that getStreetNamefromDB
    ''' reads.
    ''' </summary>
    Function getStreetNamefromDBOld(ByVal initStreetName As String) As ArrayList
        Dim DBcon As Common.DbConnection = DBfactory.CreateConnection()
        DBcon.ConnectionString = cusConString

        Dim DBCmd As Common.DbCommand = DBcon.CreateCommand

        Dim streetName As New ArrayList
        Dim DBreader As Common.DbDataReader
        DBCmd.Connection = DBcon
        DBCmd.CommandType = CommandType.Text

        DBCmd.CommandText = "SELECT  distinct Top 10 [streetName] FROM [customerPos].[dbo].[customerInfo] where streetName like ?"
        ' The "%" suffix makes this a starts-with match. Input "Main" becomes "Main%", which
        ' matches "Main St" and "Maine Ave" but not "E Main St". An empty input becomes "%" and
        ' matches any name. Wildcard characters in the input, such as "_" or "%", pass through
        ' into the pattern.
        cmdParameterAdd("@streetName", DbType.String, initStreetName + "%", DBCmd)

        Dim restate As ConnectionState = DBcon.State
        Try
            If DBcon.State = ConnectionState.Closed Then DBcon.Open()
            Call qualifyParameterDBCommand(DBCmd)
            DBreader = DBCmd.ExecuteReader(CommandBehavior.Default)
            While DBreader.Read
                ' A NULL street name arrives as DBNull, whose ToString gives an empty string, so
                ' it appears in the list as an empty entry.
                streetName.Add(DBreader.Item("streetName").ToString)
            End While
            DBreader.Close()
        Catch ex As Exception
        Finally
            If restate = ConnectionState.Closed Then DBcon.Close()
        End Try
        ' The empty Catch swallows any exception, so the caller gets whatever names were read
        ' before the failure, possibly an empty list, and no error is shown.
        Return streetName
    End Function

    ''' <summary>
    ''' Same prefix search as getStreetNamefromDBOld, but against the dedicated streetName table
    ''' that addStreetName, deleteStreetName and addAllCustomerStreetName maintain. It returns at
    ''' most ten names, and on an exception it returns the list as far as it was filled.
    ''' </summary>
    Function getStreetNamefromDB(ByVal initStreetName As String) As ArrayList
        Dim DBcon As Common.DbConnection = DBfactory.CreateConnection()
        DBcon.ConnectionString = cusConString

        Dim DBCmd As Common.DbCommand = DBcon.CreateCommand

        Dim streetName As New ArrayList
        Dim DBreader As Common.DbDataReader
        DBCmd.Connection = DBcon
        DBCmd.CommandType = CommandType.Text

        ' DISTINCT collapses duplicate entries in the streetName table and Top 10 caps the list;
        ' with no ORDER BY, the database decides which ten rows come back.
        DBCmd.CommandText = "SELECT  distinct Top 10 [streetName] FROM [streetName] where streetName like ?"
        cmdParameterAdd("@streetName", DbType.String, initStreetName + "%", DBCmd)

        Dim restate As ConnectionState = DBcon.State
        Try
            If DBcon.State = ConnectionState.Closed Then DBcon.Open()
            Call qualifyParameterDBCommand(DBCmd)
            DBreader = DBCmd.ExecuteReader(CommandBehavior.Default)
            While DBreader.Read
                streetName.Add(DBreader.Item("streetName").ToString)
            End While
            DBreader.Close()
        Catch ex As Exception
        Finally
            If restate = ConnectionState.Closed Then DBcon.Close()
        End Try
        Return streetName
    End Function

    ''' <summary>
    ''' Lists street names for browsing. With no search text it returns every row of streetName;
    ''' otherwise it returns only names starting with the text, and both branches sort ascending.
    ''' There is no Top limit and no DISTINCT, so duplicate rows in the table appear as separate
    ''' entries.
    ''' </summary>
    Function getSearchStreetNamefromDB(Optional ByVal initSearchText As String = "") As ArrayList
        Dim DBcon As Common.DbConnection = DBfactory.CreateConnection()
        DBcon.ConnectionString = cusConString

        Dim DBCmd As Common.DbCommand = DBcon.CreateCommand

        Dim streetName As New ArrayList
        Dim DBreader As Common.DbDataReader
        DBCmd.Connection = DBcon
        DBCmd.CommandType = CommandType.Text

        ' The parameter is added only in the filtered branch, because the unfiltered query has no
        ' placeholder to bind it to.
        If initSearchText = "" Then
            DBCmd.CommandText = "SELECT [streetName] FROM [streetName]   order by StreetName ASC"
        Else
            DBCmd.CommandText = "SELECT [streetName] FROM [streetName] where streetName like ? order by StreetName ASC"
            ' Example: "Oak" becomes "Oak%", returning entries such as "Oak Ln" and "Oakwood Dr"
            ' in alphabetical order.
            cmdParameterAdd("@streetName", DbType.String, initSearchText + "%", DBCmd)
        End If

        Dim restate As ConnectionState = DBcon.State
        Try
            If DBcon.State = ConnectionState.Closed Then DBcon.Open()
            Call qualifyParameterDBCommand(DBCmd)
            DBreader = DBCmd.ExecuteReader(CommandBehavior.Default)
            While DBreader.Read
                streetName.Add(DBreader.Item("streetName").ToString)
            End While
            DBreader.Close()
        Catch ex As Exception
        Finally
            If restate = ConnectionState.Closed Then DBcon.Close()
        End Try
        Return streetName
    End Function

    ''' <summary>
    ''' Counts every row of the streetName table, duplicates included. The result stays 0 when the
    ''' query fails, since the empty Catch swallows the exception.
    ''' </summary>
    Function getTotalCountStreetNamefromDB() As Double
        Dim DBcon As Common.DbConnection = DBfactory.CreateConnection()
        DBcon.ConnectionString = cusConString

        Dim DBCmd As Common.DbCommand = DBcon.CreateCommand

        Dim streetName As New ArrayList
        Dim DBreader As Common.DbDataReader

        Dim intCount As Double = 0

        DBCmd.Connection = DBcon
        DBCmd.CommandType = CommandType.Text

        DBCmd.CommandText = "SELECT  count(*) as countA FROM [streetName]"

        Dim restate As ConnectionState = DBcon.State
        Try
            If DBcon.State = ConnectionState.Closed Then DBcon.Open()
            Call qualifyParameterDBCommand(DBCmd)
            DBreader = DBCmd.ExecuteReader(CommandBehavior.Default)
            While DBreader.Read
                ' COUNT(*) yields one row, so the loop runs once; the value is passed through
                ' posCommonApi.valDB with 0 as its second argument before it is stored.
                intCount = posCommonApi.valDB(DBreader.Item("countA"), 0)
            End While
            DBreader.Close()
        Catch ex As Exception
        Finally
            If restate = ConnectionState.Closed Then DBcon.Close()
        End Try
        Return intCount
    End Function

    ''' <summary>
    ''' Copies street names from customerInfo into streetName with one INSERT ... SELECT DISTINCT,
    ''' so each name is inserted once per run. True means at least one row was inserted. False
    ''' covers both an empty result and any exception, which is swallowed without calling
    ''' displayError.
    ''' </summary>
    Function addAllCustomerStreetName() As Boolean
        Dim strQuery As New StringBuilder
        Dim DBcon As Common.DbConnection = DBfactory.CreateConnection()
        DBcon.ConnectionString = cusConString

        Dim DBCmd As Common.DbCommand = DBcon.CreateCommand
        DBCmd.CommandType = CommandType.Text
        DBCmd.Connection = DBcon

        strQuery.AppendLine(" insert into streetName (streetName) select distinct streetName from customerInfo")

        DBCmd.CommandText = strQuery.ToString
        Dim restate As ConnectionState = DBcon.State
        Try
            If DBcon.State = ConnectionState.Closed Then DBcon.Open()
            Call qualifyParameterDBCommand(DBCmd)

            ' ExecuteNonQuery returns the number of rows inserted, so 0 means the SELECT produced
            ' no names to copy.
            If DBCmd.ExecuteNonQuery = 0 Then
                addAllCustomerStreetName = False
            Else
                addAllCustomerStreetName = True
            End If
        Catch ex As Exception
            addAllCustomerStreetName = False
        Finally
            If restate = ConnectionState.Closed Then DBcon.Close()
        End Try

    End Function
    ''' <summary>
    ''' Inserts one street name into the streetName list and returns True when a row was written;
    ''' isExistStreetName answers separately whether the name is already present.
    ''' </summary>
    Function addStreetName(ByVal initStreetName As String) As Boolean
        Dim DBcon As Common.DbConnection = DBfactory.CreateConnection()
        DBcon.ConnectionString = cusConString

        Dim DBCmd As Common.DbCommand = DBcon.CreateCommand
        DBCmd.Connection = DBcon
        DBCmd.CommandType = CommandType.Text

        DBCmd.CommandText = "INSERT INTO [streetName] ([streetName]) VALUES (?)"
        ' This parameter has no "@" prefix, but binding is by position, so the name does not
        ' affect which placeholder gets the value.
        cmdParameterAdd("streetName", DbType.String, initStreetName, DBCmd)

        Dim restate As ConnectionState = DBcon.State
        Try
            If DBcon.State = ConnectionState.Closed Then DBcon.Open()
            Call qualifyParameterDBCommand(DBCmd)

            If DBCmd.ExecuteNonQuery = 0 Then
                addStreetName = False
            Else
                addStreetName = True
            End If
        Catch ex As Exception
            ' On an exception the error is shown through displayError, and the result stays at the
            ' default False because neither branch above assigned it.
            Call displayError(ex, defineVariable.errorType.sql, False, "", False)
        Finally
            If restate = ConnectionState.Closed Then DBcon.Close()
        End Try
    End Function


    ''' <summary>
    ''' Deletes every streetName row equal to the argument, so duplicated entries all go in one
    ''' call, while "Main St" does not remove "Main Street". Returns True when at least one row was
    ''' deleted and False when none matched or an error was shown.
    ''' </summary>
    Function deleteStreetName(ByVal initStreetName As String) As Boolean
        Dim DBcon As Common.DbConnection = DBfactory.CreateConnection()
        DBcon.ConnectionString = cusConString

        Dim DBCmd As Common.DbCommand = DBcon.CreateCommand
        DBCmd.Connection = DBcon
        DBCmd.CommandType = CommandType.Text

        DBCmd.CommandText = "DELETE FROM streetName where streetName = ?"
        cmdParameterAdd("streetName", DbType.String, initStreetName, DBCmd)

        Dim restate As ConnectionState = DBcon.State
        Try
            If DBcon.State = ConnectionState.Closed Then DBcon.Open()
            Call qualifyParameterDBCommand(DBCmd)

            If DBCmd.ExecuteNonQuery = 0 Then
                deleteStreetName = False
            Else
                deleteStreetName = True
            End If
        Catch ex As Exception
            Call displayError(ex, defineVariable.errorType.sql, False, "", False)
        Finally
            If restate = ConnectionState.Closed Then DBcon.Close()
        End Try
    End Function

    ''' <summary>
    ''' Returns True when at least one streetName row equals the argument exactly; Top 1 limits the
    ''' result to a single row, since only existence matters.
    ''' </summary>
    Function isExistStreetName(ByVal initStreetName As String) As Boolean
        Dim DBcon As Common.DbConnection = DBfactory.CreateConnection()
        DBcon.ConnectionString = cusConString

        Dim DBCmd As Common.DbCommand = DBcon.CreateCommand
        DBCmd.Connection = DBcon
        DBCmd.CommandType = CommandType.Text
        DBCmd.CommandText = "SELECT Top 1 streetName from streetName where streetName = ?"
        cmdParameterAdd("@streetName", DbType.String, initStreetName, DBCmd)

        Dim DBreader As Common.DbDataReader
        Dim restate As ConnectionState = DBcon.State
        Try
            If DBcon.State = ConnectionState.Closed Then DBcon.Open()
            Call qualifyParameterDBCommand(DBCmd)
            DBreader = DBCmd.ExecuteReader(CommandBehavior.Default)
            While DBreader.Read
                isExistStreetName = True
            End While
            DBreader.Close()
        Catch ex As Exception
            ' On an exception the error is shown and the default False is returned, the same
            ' answer as "not found".
            Call displayError(ex, defineVariable.errorType.sql, False, "", False)
        Finally
            If restate = ConnectionState.Closed Then DBcon.Close()
        End Try
    End Function

    Function getStreetNameforDataset(ByVal initStreetName As String) As ArrayList
        Dim DBcon As Common.DbConnection = DBfactory.CreateConnection()
        DBcon.ConnectionString = cusConString

        Dim DBCmd As Common.DbCommand = DBcon.CreateCommand
    End Function

    ''' <summary>
    ''' Inserts the customer details for one order into orderCustomerInfo in whichever database
    ''' initConString points to. vCustomerID is written into the orderID column, and
    ''' isExistInOrderCustomerdb and updateOrderCustomerDb later search by that value.
    ''' </summary>
    Function addOrderCustomerDb(ByVal initCustomerInfo As customerInfo, ByVal initConString As String) As Boolean
        Dim DBcon As Common.DbConnection = DBfactory.CreateConnection()
        DBcon.ConnectionString = initConString

        Dim DBCmd As Common.DbCommand = DBcon.CreateCommand
        DBCmd.Connection = DBcon
        DBCmd.CommandType = CommandType.Text

        DBCmd.CommandText = "INSERT INTO [orderCustomerInfo]([orderID],[firstName],[lastName],[businessName],[streetNumber],[streetName],[apartmentNo],[address],[city],[state],[zip],[phoneNo],[phoneNoExtension],[amountYTD],[firstComingDate],[lastShowingUpDate],[comment],[points],[discountRate],[email],[vipID],[companyName],[rewardID]) VALUES (?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?)"
        ' The 23 parameters must stay in the same order as the 23 columns in the INSERT list
        ' because the "?" markers bind by position; a new column has to be added at the matching
        ' place in both lists.
        With initCustomerInfo
            cmdParameterAdd("@orderID", DbType.String, .vCustomerID, DBCmd)
            cmdParameterAdd("@firstName", DbType.String, .vFirstName, DBCmd)
            cmdParameterAdd("@lastName", DbType.String, .vLastName, DBCmd)
            cmdParameterAdd("@businessName", DbType.String, .vBussinessName, DBCmd)
            cmdParameterAdd("@streetNumber", DbType.String, .vStreetNumber, DBCmd)
            cmdParameterAdd("@streetName", DbType.String, .vStreetName, DBCmd)
            cmdParameterAdd("@apartmentNo", DbType.String, .vAptNo, DBCmd)
            cmdParameterAdd("@address", DbType.String, .vAddress, DBCmd)
            cmdParameterAdd("@city", DbType.String, .vCity, DBCmd)
            cmdParameterAdd("@state", DbType.String, .vState, DBCmd)
            cmdParameterAdd("@zip", DbType.String, .vZip, DBCmd)
            cmdParameterAdd("@phoneNo", DbType.String, .vPhoneNo, DBCmd)
            cmdParameterAdd("@phoneNoExtension", DbType.String, .vPhoneNoExtension, DBCmd)
            cmdParameterAdd("@amountYTD", DbType.Double, .vAmountYTD, DBCmd)
            cmdParameterAdd("@firstComingDate", DbType.DateTime, .vFirstComingDate, DBCmd)
            cmdParameterAdd("@lastShowingUpDate", DbType.DateTime, .vLastShowingUpDate, DBCmd)
            cmdParameterAdd("@comment", DbType.String, .vComment, DBCmd)
            cmdParameterAdd("@points", DbType.Double, .vPoints, DBCmd)
            cmdParameterAdd("@discountRate", DbType.Double, .vDiscountRate, DBCmd)
            cmdParameterAdd("@email", DbType.String, .vEmail, DBCmd)
            cmdParameterAdd("@vipID", DbType.String, .vVipID, DBCmd)
            cmdParameterAdd("@companyName", DbType.String, .vCompanyName, DBCmd)
            cmdParameterAdd("@rewardID", DbType.String, .vRewardID, DBCmd)
        End With

        Dim restate As ConnectionState = DBcon.State
        Try
            If DBcon.State = ConnectionState.Closed Then DBcon.Open()
            Call qualifyParameterDBCommand(DBCmd)
            ' Returns True only when exactly one row was inserted; on an exception displayError is
            ' called and the default False is returned.
            If DBCmd.ExecuteNonQuery() = 1 Then
                addOrderCustomerDb = True
            Else
                addOrderCustomerDb = False
            End If
        Catch ex As Exception
            Call displayError(ex, defineVariable.errorType.sql, True, "", True)
        Finally
            If restate = ConnectionState.Closed Then DBcon.Close()
        End Try
    End Function

    ''' <summary>
    ''' Rewrites every column of the order's customer row, found by orderID = vCustomerID. The SET
    ''' writes that same value back to orderID, so the key itself does not change. Returns True only
    ''' when exactly one row changed, so an order with no row yet gives False without an error;
    ''' isExistInOrderCustomerdb can tell these cases apart beforehand.
    ''' </summary>
    Function updateOrderCustomerDb(ByVal initCustomerInfo As customerInfo, ByVal initConString As String) As Boolean
        Dim DBcon As Common.DbConnection = DBfactory.CreateConnection()
        DBcon.ConnectionString = initConString

        Dim DBCmd As Common.DbCommand = DBcon.CreateCommand
        DBCmd.Connection = DBcon
        DBCmd.CommandType = CommandType.Text
        DBCmd.CommandText = "UPDATE [orderCustomerInfo] SET [orderID] = ? ,[firstName] = ? ,[lastName] =  ? ,[businessName] =  ? ,[streetNumber] =  ? ,[streetName] =  ? ,[apartmentNo] = ? ,[address] =  ? ,[city] =  ? ,[state] =  ? ,[zip] = ? ,[phoneNo] =  ? ,[phoneNoExtension] = ? ,[amountYTD] = ? ,[firstComingDate] =  ? ,[lastShowingUpDate] = ? ,[comment] =  ? ,[points] = ? ,[discountRate] =  ? ,[email] = ? ,[vipID] = ? ,[companyName] = ? ,[rewardID] = ?  WHERE [orderID] = ? "
        With initCustomerInfo
            cmdParameterAdd("@orderID", DbType.String, .vCustomerID, DBCmd)
            cmdParameterAdd("@firstName", DbType.String, .vFirstName, DBCmd)
            cmdParameterAdd("@lastName", DbType.String, .vLastName, DBCmd)
            cmdParameterAdd("@businessName", DbType.String, .vBussinessName, DBCmd)
            cmdParameterAdd("@streetNumber", DbType.String, .vStreetNumber, DBCmd)
            cmdParameterAdd("@streetName", DbType.String, .vStreetName, DBCmd)
            cmdParameterAdd("@apartmentNo", DbType.String, .vAptNo, DBCmd)
            cmdParameterAdd("@address", DbType.String, .vAddress, DBCmd)
            cmdParameterAdd("@city", DbType.String, .vCity, DBCmd)
            cmdParameterAdd("@state", DbType.String, .vState, DBCmd)
            cmdParameterAdd("@zip", DbType.String, .vZip, DBCmd)
            cmdParameterAdd("@phoneNo", DbType.String, .vPhoneNo, DBCmd)
            cmdParameterAdd("@phoneNoExtension", DbType.String, .vPhoneNoExtension, DBCmd)
            cmdParameterAdd("@amountYTD", DbType.Double, .vAmountYTD, DBCmd)
            cmdParameterAdd("@firstComingDate", DbType.DateTime, .vFirstComingDate, DBCmd)
            cmdParameterAdd("@lastShowingUpDate", DbType.DateTime, .vLastShowingUpDate, DBCmd)
            cmdParameterAdd("@comment", DbType.String, .vComment, DBCmd)
            cmdParameterAdd("@points", DbType.Double, .vPoints, DBCmd)
            cmdParameterAdd("@discountRate", DbType.Double, .vDiscountRate, DBCmd)
            cmdParameterAdd("@email", DbType.String, .vEmail, DBCmd)
            cmdParameterAdd("@vipID", DbType.String, .vVipID, DBCmd)
            cmdParameterAdd("@companyName", DbType.String, .vCompanyName, DBCmd)
            cmdParameterAdd("@rewardID", DbType.String, .vRewardID, DBCmd)
            ' The 24th parameter feeds the WHERE placeholder, which comes after all 23 SET
            ' placeholders; it repeats vCustomerID under the name @orderID1.
            cmdParameterAdd("@orderID1", DbType.String, .vCustomerID, DBCmd)
        End With

        Dim restate As ConnectionState = DBcon.State
        Try
            If DBcon.State = ConnectionState.Closed Then DBcon.Open()
            Call qualifyParameterDBCommand(DBCmd)
            If DBCmd.ExecuteNonQuery() = 1 Then
                updateOrderCustomerDb = True
            Else
                updateOrderCustomerDb = False
            End If
        Catch ex As Exception
            Call displayError(ex, defineVariable.errorType.sql, True, "", True)
        Finally
            If restate = ConnectionState.Closed Then DBcon.Close()
        End Try
    End Function

    ''' <summary>
    ''' Performs the same full-row update as updateOrderCustomerDb, but on the logConString
    ''' database, where rows are matched by both orderID and printerName, so only the copy for
    ''' initPrinterName changes. Each call also writes a new value from posCommonApi.buildNewID into
    ''' the row's ID column.
    ''' </summary>
    Function updateOrderCustomerKitchenDisplayDb(ByVal initCustomerInfo As customerInfo, ByVal initPrinterName As String) As Boolean
        Dim DBcon As Common.DbConnection = DBfactory.CreateConnection()
        DBcon.ConnectionString = logConString

        Dim DBCmd As Common.DbCommand = DBcon.CreateCommand
        DBCmd.Connection = DBcon
        DBCmd.CommandType = CommandType.Text
        DBCmd.CommandText = "UPDATE [orderCustomerInfo] SET [orderID] = ? ,[firstName] = ? ,[lastName] =  ? ,[businessName] =  ? ,[streetNumber] =  ? ,[streetName] =  ? ,[apartmentNo] = ? ,[address] =  ? ,[city] =  ? ,[state] =  ? ,[zip] = ? ,[phoneNo] =  ? ,[phoneNoExtension] = ? ,[amountYTD] = ? ,[firstComingDate] =  ? ,[lastShowingUpDate] = ? ,[comment] =  ? ,[points] = ? ,[discountRate] =  ? ,[email] = ? ,[vipID] = ? ,[companyName] = ? ,[rewardID] = ?,[ID] = ?  WHERE [orderID] = ? and printerName = ? "
        With initCustomerInfo
            cmdParameterAdd("@orderID", DbType.String, .vCustomerID, DBCmd)
            cmdParameterAdd("@firstName", DbType.String, .vFirstName, DBCmd)
            cmdParameterAdd("@lastName", DbType.String, .vLastName, DBCmd)
            cmdParameterAdd("@businessName", DbType.String, .vBussinessName, DBCmd)
            cmdParameterAdd("@streetNumber", DbType.String, .vStreetNumber, DBCmd)
            cmdParameterAdd("@streetName", DbType.String, .vStreetName, DBCmd)
            cmdParameterAdd("@apartmentNo", DbType.String, .vAptNo, DBCmd)
            cmdParameterAdd("@address", DbType.String, .vAddress, DBCmd)
            cmdParameterAdd("@city", DbType.String, .vCity, DBCmd)
            cmdParameterAdd("@state", DbType.String, .vState, DBCmd)
            cmdParameterAdd("@zip", DbType.String, .vZip, DBCmd)
            cmdParameterAdd("@phoneNo", DbType.String, .vPhoneNo, DBCmd)
            cmdParameterAdd("@phoneNoExtension", DbType.String, .vPhoneNoExtension, DBCmd)
            cmdParameterAdd("@amountYTD", DbType.Double, .vAmountYTD, DBCmd)
            cmdParameterAdd("@firstComingDate", DbType.DateTime, .vFirstComingDate, DBCmd)
            cmdParameterAdd("@lastShowingUpDate", DbType.DateTime, .vLastShowingUpDate, DBCmd)
            cmdParameterAdd("@comment", DbType.String, .vComment, DBCmd)
            cmdParameterAdd("@points", DbType.Double, .vPoints, DBCmd)
            cmdParameterAdd("@discountRate", DbType.Double, .vDiscountRate, DBCmd)
            cmdParameterAdd("@email", DbType.String, .vEmail, DBCmd)
            cmdParameterAdd("@vipID", DbType.String, .vVipID, DBCmd)
            cmdParameterAdd("@companyName", DbType.String, .vCompanyName, DBCmd)
            cmdParameterAdd("@rewardID", DbType.String, .vRewardID, DBCmd)
            ' The ID is generated on every call, so the row's ID changes each time it is
            ' rewritten, not only when it is first inserted.
            cmdParameterAdd("@ID", DbType.String, posCommonApi.buildNewID("c", ""), DBCmd)
            cmdParameterAdd("@orderID1", DbType.String, .vCustomerID, DBCmd)
            ' Parameters 24 to 26 map in order to [ID] in the SET list, then to orderID and
            ' printerName in the WHERE clause.
            cmdParameterAdd("@printerName", DbType.String, initPrinterName, DBCmd)
        End With

        Dim restate As ConnectionState = DBcon.State
        Try
            If DBcon.State = ConnectionState.Closed Then DBcon.Open()
            Call qualifyParameterDBCommand(DBCmd)
            If DBCmd.ExecuteNonQuery() = 1 Then
                updateOrderCustomerKitchenDisplayDb = True
            Else
                updateOrderCustomerKitchenDisplayDb = False
            End If
        Catch ex As Exception
            Call displayError(ex, defineVariable.errorType.sql, True, "", True)
        Finally
            If restate = ConnectionState.Closed Then DBcon.Close()
        End Try
    End Function

    ''' <summary>
    ''' Inserts the kitchen-display copy of an order's customer for one printer into
    ''' orderCustomerInfo on the logConString database. It adds a newly built ID and the printer
    ''' name to the same 23 columns that addOrderCustomerDb writes;
    ''' updateOrderCustomerKitchenDisplayDb changes the copy afterwards.
    ''' </summary>
    Function addOrderCustomerKitchenDisplayDb(ByVal initCustomerInfo As customerInfo, ByVal initPrinterName As String) As Boolean
        Dim DBcon As Common.DbConnection = DBfactory.CreateConnection()
        DBcon.ConnectionString = logConString

        Dim DBCmd As Common.DbCommand = DBcon.CreateCommand
        DBCmd.Connection = DBcon
        DBCmd.CommandType = CommandType.Text

        DBCmd.CommandText = "INSERT INTO [orderCustomerInfo]([orderID],[firstName],[lastName],[businessName],[streetNumber],[streetName],[apartmentNo],[address],[city],[state],[zip],[phoneNo],[phoneNoExtension],[amountYTD],[firstComingDate],[lastShowingUpDate],[comment],[points],[discountRate],[email],[vipID],[companyName],[rewardID],[ID],[printerName]) VALUES (?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?)"
        With initCustomerInfo
            cmdParameterAdd("@orderID", DbType.String, .vCustomerID, DBCmd)
            cmdParameterAdd("@firstName", DbType.String, .vFirstName, DBCmd)
            cmdParameterAdd("@lastName", DbType.String, .vLastName, DBCmd)
            cmdParameterAdd("@businessName", DbType.String, .vBussinessName, DBCmd)
            cmdParameterAdd("@streetNumber", DbType.String, .vStreetNumber, DBCmd)
            cmdParameterAdd("@streetName", DbType.String, .vStreetName, DBCmd)
            cmdParameterAdd("@apartmentNo", DbType.String, .vAptNo, DBCmd)
            cmdParameterAdd("@address", DbType.String, .vAddress, DBCmd)
            cmdParameterAdd("@city", DbType.String, .vCity, DBCmd)
            cmdParameterAdd("@state", DbType.String, .vState, DBCmd)
            cmdParameterAdd("@zip", DbType.String, .vZip, DBCmd)
            cmdParameterAdd("@phoneNo", DbType.String, .vPhoneNo, DBCmd)
            cmdParameterAdd("@phoneNoExtension", DbType.String, .vPhoneNoExtension, DBCmd)
            cmdParameterAdd("@amountYTD", DbType.Double, .vAmountYTD, DBCmd)
            cmdParameterAdd("@firstComingDate", DbType.DateTime, .vFirstComingDate, DBCmd)
            cmdParameterAdd("@lastShowingUpDate", DbType.DateTime, .vLastShowingUpDate, DBCmd)
            cmdParameterAdd("@comment", DbType.String, .vComment, DBCmd)
            cmdParameterAdd("@points", DbType.Double, .vPoints, DBCmd)
            cmdParameterAdd("@discountRate", DbType.Double, .vDiscountRate, DBCmd)
            cmdParameterAdd("@email", DbType.String, .vEmail, DBCmd)
            cmdParameterAdd("@vipID", DbType.String, .vVipID, DBCmd)
            cmdParameterAdd("@companyName", DbType.String, .vCompanyName, DBCmd)
            cmdParameterAdd("@rewardID", DbType.String, .vRewardID, DBCmd)
            ' ID and printerName fill the 24th and 25th placeholders, matching the last two
            ' columns of the INSERT list.
            cmdParameterAdd("@ID", DbType.String, posCommonApi.buildNewID("c", ""), DBCmd)
            cmdParameterAdd("@printerName", DbType.String, initPrinterName, DBCmd)
        End With

        Dim restate As ConnectionState = DBcon.State
        Try
            If DBcon.State = ConnectionState.Closed Then DBcon.Open()
            Call qualifyParameterDBCommand(DBCmd)
            ' Returns True only when exactly one row was inserted; an exception is shown through
            ' displayError and leaves the default False.
            If DBCmd.ExecuteNonQuery() = 1 Then
                addOrderCustomerKitchenDisplayDb = True
            Else
                addOrderCustomerKitchenDisplayDb = False
            End If
        Catch ex As Exception
            Call displayError(ex, defineVariable.errorType.sql, True, "", True)
        Finally
            If restate = ConnectionState.Closed Then DBcon.Close()
        End Try
    End Function

    ''' <summary>
    ''' Checks whether orderCustomerInfo in the initConString database holds a row for the order.
    ''' There is no Catch, so a query failure reaches the caller as an exception after Finally
    ''' closes the connection, instead of becoming False.
    ''' </summary>
    Function isExistInOrderCustomerdb(ByVal initOrderID As String, ByVal initConString As String) As Boolean
        Dim DBcon As Common.DbConnection = DBfactory.CreateConnection()
        DBcon.ConnectionString = initConString

        Dim DBCmd As Common.DbCommand = DBcon.CreateCommand
        DBCmd.Connection = DBcon
        DBCmd.CommandType = CommandType.Text
        DBCmd.CommandText = "SELECT [orderID] FROM [orderCustomerInfo] where [orderID] = ?"
        cmdParameterAdd("@orderID", DbType.String, initOrderID, DBCmd)

        Dim DBreader As Common.DbDataReader
        Dim restate As ConnectionState = DBcon.State
        Try
            If DBcon.State = ConnectionState.Closed Then DBcon.Open()
            Call qualifyParameterDBCommand(DBCmd)
            DBreader = DBCmd.ExecuteReader(CommandBehavior.Default)
            ' Any matching row sets True; with none, the default False is returned.
            While DBreader.Read
                isExistInOrderCustomerdb = True
            End While
            DBreader.Close()
        Finally
            If restate = ConnectionState.Closed Then DBcon.Close()
        End Try
    End Function

End Class

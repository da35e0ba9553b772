' Provides the customer-table operations of dbService: update, insert, delete and fetch of a
' customerInfo row by customer ID. Each method follows the same pattern. It creates its own
' connection from DBfactory with cusConString, builds a text command with positional ? markers,
' and binds values through cmdParameterAdd. It then passes the command to
' qualifyParameterDBCommand before executing it. Errors are reported through displayError rather
' than thrown, so callers learn of failure only from the return value.
Imports System.Data.Common

Partial Public Class dbService

    ''' <summary>
    ''' Rewrites every editable column of the row whose customerID matches. It returns True only
    ''' when exactly one row changed, so an unknown ID (0 rows) gives False. amountYTD,
    ''' firstComingDate, lastShowingUpDate, points and numOfComing are absent from the SET list and
    ''' keep their stored values.
    ''' </summary>
    Public Function updateCustomerDb(initCustomerInfo As customerInfo) As Boolean
		Dim DBCon As DbConnection = DBfactory.CreateConnection
		DBCon.ConnectionString = cusConString
		Dim DBCmd As DbCommand = DBCon.CreateCommand
		DBCmd.Connection = DBCon
		DBCmd.CommandType = CommandType.Text
		' The ? markers carry no names, so values bind in the order cmdParameterAdd is called. The
		' 24 SET columns plus the WHERE key need 25 parameters in exactly this sequence.
		DBCmd.CommandText = "UPDATE [customerPos].[dbo].[customerInfo] SET [customerID] = ? ,[firstName] = ? ,[lastName] =  ? ,[businessName] =  ? ,[streetNumber] =  ? ,[streetName] =  ? ,[apartmentNo] = ? ,[address] =  ? ,[city] =  ? ,[state] =  ? ,[zip] = ? ,[phoneNo] =  ? ,[phoneNoExtension] = ? ,[comment] =  ? ,[discountRate] =  ? ,[email] = ? ,[vipID] = ? ,[companyName] = ? ,[rewardID] = ?,[strDiscount] = ?,[deliveryRemark] = ?  ,[secondPhoneNo] = ?  ,[type] = ? ,[birthday] = ? WHERE [customerID] = ? "

		With initCustomerInfo
			' customerID is both set and matched on vCustomerID, so this update cannot rename a
			' customer's key; it always writes back the same ID it searched for.
			cmdParameterAdd("@customerID", DbType.String, .vCustomerID, DBCmd)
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
            cmdParameterAdd("@comment", DbType.String, .vComment, DBCmd)
            cmdParameterAdd("@discountRate", DbType.Double, .vDiscountRate, DBCmd)
			cmdParameterAdd("@email", DbType.String, .vEmail, DBCmd)
			cmdParameterAdd("@vipID", DbType.String, .vVipID, DBCmd)
			cmdParameterAdd("@companyName", DbType.String, .vCompanyName, DBCmd)
			cmdParameterAdd("@rewardID", DbType.String, .vRewardID, DBCmd)
			cmdParameterAdd("@strDiscount", DbType.String, .vStrDiscount, DBCmd)
			cmdParameterAdd("@deliveryRemark", DbType.String, .vDeliveryRemark, DBCmd)
			cmdParameterAdd("@secondPhoneNo", DbType.String, .vSecondPhoneNo, DBCmd)
			cmdParameterAdd("@type", DbType.Int32, .vType, DBCmd)
			cmdParameterAdd("@birthday", DbType.DateTime, .vBirthday, DBCmd)
			' The trailing copy of vCustomerID fills the WHERE marker. Its distinct name keeps it
			' apart from the first @customerID, and it must stay the last parameter added.
			cmdParameterAdd("@customerID1", DbType.String, .vCustomerID, DBCmd)

		End With

		' A connection fresh from CreateConnection starts Closed, so the Finally block closes it.
		' Capturing the state first means a connection that was already open would be left as it
		' was.
		Dim CntnStats As ConnectionState = DBCon.State
        Try
            If DBCon.State = ConnectionState.Closed Then

                DBCon.Open()

            End If

            qualifyParameterDBCommand(DBCmd)

            ' Anything other than one affected row, including zero, counts as failure.
            If DBCmd.ExecuteNonQuery = 1 Then
                Return True
            Else
                Return False
            End If

        Catch ex As Exception
            ' After the error is shown, control falls through to End Function. The method then
            ' returns False, the Boolean default.
            displayError(ex, defineVariable.errorType.sql, True, "", True)
        Finally
            If CntnStats = ConnectionState.Closed Then
                DBCon.Close()
            End If
        End Try

    End Function
    ''' <summary>
    ''' Inserts a full customerInfo row, including the running totals and visit dates that
    ''' updateCustomerDb never touches. isShowWindowsMsg is handed to displayError so batch callers
    ''' can suppress the message on failure.
    ''' </summary>
    Public Function addCustomerDb(initCustomerInfo As customerInfo, Optional isShowWindowsMsg As Boolean = True) As Boolean
		Dim DBCon As DbConnection = DBfactory.CreateConnection
		DBCon.ConnectionString = cusConString
		Dim DBCmd As DbCommand = DBCon.CreateCommand
		DBCmd.Connection = DBCon
		DBCmd.CommandType = CommandType.Text
		' This statement has 28 columns and 28 markers. The cmdParameterAdd calls below must match
		' this column list one for one and in the same order.
		DBCmd.CommandText = "INSERT INTO [customerPos].[dbo].[customerInfo]([customerID],[firstName],[lastName],[businessName],[streetNumber],[streetName],[apartmentNo],[address],[city],[state],[zip],[phoneNo],[phoneNoExtension],[amountYTD],[firstComingDate],[lastShowingUpDate],[comment],[points],[discountRate],[email],[vipID],[companyName],[rewardID] ,[strDiscount],[deliveryRemark],[secondPhoneNo],[type],[birthday]) VALUES (?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?)"

		With initCustomerInfo
			cmdParameterAdd("@customerID", DbType.String, .vCustomerID, DBCmd)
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
			' amountYTD, the two visit dates and points are only set here at insert time; later
			' edits through updateCustomerDb leave them alone.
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
			cmdParameterAdd("@strDiscount", DbType.String, .vStrDiscount, DBCmd)
			cmdParameterAdd("@deliveryRemark", DbType.String, .vDeliveryRemark, DBCmd)
			cmdParameterAdd("@secondPhoneNo", DbType.String, .vSecondPhoneNo, DBCmd)
			cmdParameterAdd("@type", DbType.Int32, .vType, DBCmd)
			cmdParameterAdd("@birthday", DbType.DateTime, .vBirthday, DBCmd)
		End With

        Dim CntnStats As ConnectionState = DBCon.State

        Try
            If DBCon.State = ConnectionState.Closed Then

                DBCon.Open()

            End If

            qualifyParameterDBCommand(DBCmd)

            ' True only when the insert reports one row. A duplicate key or any other database
            ' error lands in the Catch instead, and the method returns False.
            If DBCmd.ExecuteNonQuery = 1 Then
                Return True
            Else
                Return False
            End If

        Catch ex As Exception
            displayError(ex, defineVariable.errorType.sql, isShowWindowsMsg, "", True)
        Finally
            If CntnStats = ConnectionState.Closed Then
                DBCon.Close()
            End If
        End Try
    End Function

    ''' <summary>
    ''' Removes the row for one customer ID and returns True only when exactly one row was deleted.
    ''' A missing ID returns False without showing any message.
    ''' </summary>
    Public Function deleteCustomerDb(initCustomerID As String, Optional isShowWindowsMsg As Boolean = True) As Boolean
		Dim DBCon As DbConnection = DBfactory.CreateConnection
		DBCon.ConnectionString = cusConString
		Dim DBCmd As DbCommand = DBCon.CreateCommand
		DBCmd.Connection = DBCon
		DBCmd.CommandType = CommandType.Text
		DBCmd.CommandText = "DELETE FROM [customerPos].[dbo].[customerInfo] WHERE CustomerID = ?"

		' The single ? in the WHERE clause is bound to this one parameter.
		cmdParameterAdd("@customerID", DbType.String, initCustomerID, DBCmd)

		Dim CntnStats As ConnectionState = DBCon.State

        Try
			If DBCon.State = ConnectionState.Closed Then
				DBCon.Open()
			End If

            qualifyParameterDBCommand(DBCmd)
            If DBCmd.ExecuteNonQuery = 1 Then
                Return True
            Else
                Return False
            End If

        Catch ex As Exception
            displayError(ex, defineVariable.errorType.sql, isShowWindowsMsg, "", True)
        Finally
            If CntnStats = ConnectionState.Closed Then
                DBCon.Close()
            End If
        End Try
    End Function
    ''' <summary>
    ''' Loads one customer by ID into a new customerInfo. If no row matches, the object comes back
    ''' with its default field values. If several rows matched, the loop would overwrite the fields
    ''' each time, leaving the last row's values.
    ''' </summary>
    Public Function getCustomerInfofromDB(initPhoneAndExtsion As String) As customerInfo
		Dim DBCon As DbConnection = DBfactory.CreateConnection
		DBCon.ConnectionString = cusConString
		Dim DBCmd As DbCommand = DBCon.CreateCommand
		Dim reader As DbDataReader
		Dim result As New customerInfo
		DBCmd.Connection = DBCon
		DBCmd.CommandType = CommandType.Text
		' SELECT * is read back by column name below, so a column order change in the table does
		' not affect the mapping.
		DBCmd.CommandText = "SELECT * FROM [customerPos].[dbo].[customerInfo] where [customerID] = ?"

		cmdParameterAdd("@customerID", DbType.String, initPhoneAndExtsion, DBCmd)

		Dim CntnStats As ConnectionState = DBCon.State

        Try
			If DBCon.State = ConnectionState.Closed Then
				DBCon.Open()
			End If

            qualifyParameterDBCommand(DBCmd)
            reader = DBCmd.ExecuteReader(CommandBehavior.Default)

            While reader.Read

                With result
                    ' String columns use ToString, so a database NULL becomes an empty string
                    ' instead of raising an error.
                    .vCustomerID = reader("customerID").ToString
                    .vFirstName = reader("firstName").ToString
                    .vLastName = reader("lastName").ToString
                    .vBussinessName = reader("businessName").ToString
                    .vStreetNumber = reader("streetNumber").ToString
                    .vStreetName = reader("streetName").ToString
                    .vAptNo = reader("apartmentNo").ToString
                    .vAddress = reader("address").ToString
                    .vCity = reader("city").ToString
                    .vState = reader("state").ToString
                    .vZip = reader("zip").ToString
                    .vPhoneNo = reader("phoneNo").ToString
                    .vPhoneNoExtension = reader("phoneNoExtension").ToString
                    ' The numeric and date columns are cast directly. A NULL in amountYTD,
                    ' firstComingDate, lastShowingUpDate, points or discountRate makes CType
                    ' throw, and the outer Catch then handles it.
                    .vAmountYTD = CType(reader("amountYTD"), Double)
                    .vFirstComingDate = CType(reader("firstComingDate"), Date)
                    .vLastShowingUpDate = CType(reader("lastShowingUpDate"), Date)
                    .vComment = reader("comment").ToString
                    .vPoints = CType(reader("points"), Double)
                    .vDiscountRate = CType(reader("discountRate"), Double)
                    .vEmail = reader("email").ToString
                    .vCompanyName = reader("companyName").ToString
                    .vVipID = reader("vipID").ToString
                    .vRewardID = reader("rewardID").ToString
                    ' numOfComing and type go through valDB with 0 as the second argument rather
                    ' than a direct cast.
                    .vNumOfComing = valDB(reader("numOfComing"), 0)
                    .vStrDiscount = reader("strDiscount").ToString
                    .vDeliveryRemark = reader("deliveryRemark").ToString
                    .vSecondPhoneNo = reader("secondPhoneNo").ToString
                    .vType = CInt(valDB(reader("type"), 0))
                    ' The birthday conversion has its own empty Catch. A NULL or unconvertible
                    ' birthday leaves vBirthday at its prior value, and the rest of the row still
                    ' loads.
                    Try
                        .vBirthday = CType(reader("birthday"), Date)
                    Catch ex As Exception

                    End Try

                End With
            End While

            ' On the success path the reader is closed before returning. The Finally block then
            ' closes the connection.
            reader.Close()

            Return result

        Catch ex As Exception

            ' On failure the customer ID in the returned object is replaced with the trimmed
            ' result of posCommonApi.Str(-1). This marks the result as a failed load, since the
            ' method still returns an object rather than Nothing.
            result.vCustomerID = posCommonApi.Str(-1).Trim
            ' False here keeps the error from being shown as a message to the user, unlike the
            ' update path, which passes True.
            displayError(ex, defineVariable.errorType.sql, False, "", True)
        Finally
            If CntnStats = ConnectionState.Closed Then
                DBCon.Close()
            End If
        End Try

        ' This line is reached only after the Catch. It returns the partially filled object
        ' carrying the failure marker set above.
        Return result
    End Function
End Class

' Reads and writes rows of the clientMessage table through webOrderConString. It also offers save
' helpers that check whether a record exists and then update it or insert it, for many record
' types, and it reads timeCard rows through the employee connection string. Each query method
' builds SQL text with unnamed ? markers and adds parameters through cmdParameterAdd in the same
' order as the markers. It then opens the connection, passes the command to
' qualifyParameterDBCommand and executes it. The connection state is captured before opening, and
' Finally closes the connection only if it was closed at that point. Failures become False, an
' empty object or an empty list; some are reported through displayError and others are returned
' silently.
Imports System.Text
Imports System.Data.Common
Partial Public Class dbService
#Region "Maunal"
#Region "Service Function"
#End Region

#Region "webOrder.clientMessage"
    ''' <summary>
    ''' Overwrites every column of the clientMessage row whose ID equals initClientMessage.vID. It
    ''' returns True only when at least one row was changed. A missing ID changes zero rows and
    ''' returns False without any error display, while an exception is shown through displayError
    ''' (when initIsShowErroMsg is True) and also returns False.
    ''' </summary>
    Public Function updateClientMessage(initClientMessage As clientMessage,
                                     Optional initIsShowErroMsg As Boolean = True) As Boolean
        Dim tmpSqlStatement As New StringBuilder

        Dim tmpConnection As DbConnection = DBfactory.CreateConnection
        tmpConnection.ConnectionString = webOrderConString
        Dim tmpCommand = tmpConnection.CreateCommand
        tmpCommand.CommandType = CommandType.Text
        tmpCommand.Connection = tmpConnection
        ' All twenty data columns are set, createdTime included, so the caller must pass a fully
        ' populated object: any field left at its default is written over the stored value.
        tmpSqlStatement.AppendLine(" UPDATE [clientMessage]")
        tmpSqlStatement.AppendLine(" SET [orderID] = ?")
        tmpSqlStatement.AppendLine(" ,[customerID] = ?")
        tmpSqlStatement.AppendLine(" ,[loginID] = ?")
        tmpSqlStatement.AppendLine(" ,[clientIp] = ?")
        tmpSqlStatement.AppendLine(" ,[requestNTime] = ?")
        tmpSqlStatement.AppendLine(" ,[requestMessage] = ?")
        tmpSqlStatement.AppendLine(" ,[responseMessage] = ?")
        tmpSqlStatement.AppendLine(" ,[phoneNo] = ?")
        tmpSqlStatement.AppendLine(" ,[firstName] = ?")
        tmpSqlStatement.AppendLine(" ,[lastName] = ?")
        tmpSqlStatement.AppendLine(" ,[title] = ?")
        tmpSqlStatement.AppendLine(" ,[orderInvoiceNo] = ?")
        tmpSqlStatement.AppendLine(" ,[webOrderInvoiceNo] = ?")
        tmpSqlStatement.AppendLine(" ,[webOrderStatus] = ?")
        tmpSqlStatement.AppendLine(" ,[clientStatus] = ?")
        tmpSqlStatement.AppendLine(" ,[reviewRate] = ?")
        tmpSqlStatement.AppendLine(" ,[xmlSetting] = ?")
        tmpSqlStatement.AppendLine(" ,[createdTime] = ?")
        tmpSqlStatement.AppendLine(" ,[lastUpdateTime] = ?")
        tmpSqlStatement.AppendLine(" ,[storeID] = ?")
        tmpSqlStatement.AppendLine(" WHERE ID = ?")

        ' The ? markers are unnamed, so the parameters bind by position. The order of these calls
        ' must match the SET list exactly, with ID added last because WHERE comes after SET.
        ' Inserting a column in the SQL without inserting its parameter at the same place shifts
        ' every later value into the wrong column.
        With initClientMessage
            cmdParameterAdd("@orderID", DbType.String, .vOrderID, tmpCommand)
            cmdParameterAdd("@customerID", DbType.String, .vCustomerID, tmpCommand)
            cmdParameterAdd("@loginID", DbType.String, .vLoginID, tmpCommand)
            cmdParameterAdd("@clientIp", DbType.String, .vClientIp, tmpCommand)
            cmdParameterAdd("@requestNTime", DbType.Int32, .vRequestNTime, tmpCommand)
            cmdParameterAdd("@requestMessage", DbType.String, .vRequestMessage, tmpCommand)
            cmdParameterAdd("@responseMessage", DbType.String, .vResponseMessage, tmpCommand)
            cmdParameterAdd("@phoneNo", DbType.String, .vPhoneNo, tmpCommand)
            cmdParameterAdd("@firstName", DbType.String, .vFirstName, tmpCommand)
            cmdParameterAdd("@lastName", DbType.String, .vLastName, tmpCommand)
            cmdParameterAdd("@title", DbType.String, .vTitle, tmpCommand)
            ' The two invoice numbers go in as Double while the status, rate and request counters
            ' go in as Int32; the reading methods below read these same columns through
            ' posCommonApi.valDB.
            cmdParameterAdd("@orderInvoiceNo", DbType.Double, .vOrderInvoiceNo, tmpCommand)
            cmdParameterAdd("@webOrderInvoiceNo", DbType.Double, .vWebOrderInvoiceNo, tmpCommand)
            cmdParameterAdd("@webOrderStatus", DbType.Int32, .vWebOrderStatus, tmpCommand)
            cmdParameterAdd("@clientStatus", DbType.Int32, .vClientStatus, tmpCommand)
            cmdParameterAdd("@reviewRate", DbType.Int32, .vReviewRate, tmpCommand)
            cmdParameterAdd("@xmlSetting", DbType.String, .vXmlSetting, tmpCommand)
            cmdParameterAdd("@createdTime", DbType.DateTime, .vCreatedTime, tmpCommand)
            cmdParameterAdd("@lastUpdateTime", DbType.DateTime, .vLastUpdateTime, tmpCommand)
            cmdParameterAdd("@storeID", DbType.String, .vStoreID, tmpCommand)
            cmdParameterAdd("@ID", DbType.String, .vID, tmpCommand)
        End With
        tmpCommand.CommandText = tmpSqlStatement.ToString
        ' The state is read before Open so that Finally closes the connection only when this
        ' method was the one that opened it.
        Dim tmpState As ConnectionState = tmpConnection.State
        Try
            If tmpConnection.State = ConnectionState.Closed Then tmpConnection.Open()
            ' Called after the connection is open and after all parameters are attached, so it
            ' sees the final parameter list.
            qualifyParameterDBCommand(tmpCommand)
            ' ExecuteNonQuery returns the number of affected rows; 0 means no row carried that ID.
            If tmpCommand.ExecuteNonQuery = 0 Then
                Return False
            Else
                Return True
            End If
        Catch ex As Exception
            ' The same flag is passed in both display positions, so one caller switch controls
            ' both.
            Call displayError(ex, defineVariable.errorType.sql, initIsShowErroMsg, "", initIsShowErroMsg)
            Return False
        Finally
            If tmpState = ConnectionState.Closed Then tmpConnection.Close()
        End Try
    End Function
    ''' <summary>
    ''' Loads the clientMessage row whose ID equals initID. If no row matches, the result is a new
    ''' clientMessage with default values, the same as after an error, so callers cannot tell the
    ''' two cases apart by the return value alone.
    ''' </summary>
    Public Function getClientMessage(initID As String) As clientMessage
        Dim tmpReturnObject As New clientMessage
        Dim tmpSqlStatement As New StringBuilder
        Dim tmpConnection As DbConnection = DBfactory.CreateConnection
        tmpConnection.ConnectionString = webOrderConString
        Dim tmpCommand = tmpConnection.CreateCommand
        tmpCommand.Connection = tmpConnection
        tmpCommand.CommandType = CommandType.Text
        tmpSqlStatement.Append("SELECT *  FROM [clientMessage] where ID = ?")
        Call cmdParameterAdd("@ID", DbType.String, initID, tmpCommand)
        tmpCommand.CommandText = tmpSqlStatement.ToString
        Dim tmpState As ConnectionState = tmpConnection.State
        Try
            If tmpConnection.State = ConnectionState.Closed Then tmpConnection.Open()
            qualifyParameterDBCommand(tmpCommand)
            Dim tmpReader As DbDataReader = tmpCommand.ExecuteReader(CommandBehavior.Default)
            ' Each row read overwrites the same object, so if several rows matched, the values of
            ' the last row read would remain.
            While tmpReader.Read
                With tmpReturnObject
                    ' Text columns go through ToString, which turns a DBNull into an empty string
                    ' instead of throwing.
                    .vID = tmpReader("ID").ToString
                    .vOrderID = tmpReader("orderID").ToString
                    .vCustomerID = tmpReader("customerID").ToString
                    .vLoginID = tmpReader("loginID").ToString
                    .vClientIp = tmpReader("clientIp").ToString
                    ' Numeric columns are read through posCommonApi.valDB with 0 as the second
                    ' argument rather than by a direct cast.
                    .vRequestNTime = posCommonApi.valDB(tmpReader("requestNTime"), 0)
                    .vRequestMessage = tmpReader("requestMessage").ToString
                    .vResponseMessage = tmpReader("responseMessage").ToString
                    .vPhoneNo = tmpReader("phoneNo").ToString
                    .vFirstName = tmpReader("firstName").ToString
                    .vLastName = tmpReader("lastName").ToString
                    .vTitle = tmpReader("title").ToString
                    .vOrderInvoiceNo = posCommonApi.valDB(tmpReader("orderInvoiceNo"), 0)
                    .vWebOrderInvoiceNo = posCommonApi.valDB(tmpReader("webOrderInvoiceNo"), 0)
                    .vWebOrderStatus = posCommonApi.valDB(tmpReader("webOrderStatus"), 0)
                    .vClientStatus = posCommonApi.valDB(tmpReader("clientStatus"), 0)
                    .vReviewRate = posCommonApi.valDB(tmpReader("reviewRate"), 0)
                    .vXmlSetting = tmpReader("xmlSetting").ToString
                    ' The two time columns are assigned inside their own empty Try blocks. A value
                    ' that cannot be assigned leaves that property at its default, and the rest of
                    ' the row still loads.
                    Try : .vCreatedTime = tmpReader("createdTime") : Catch ex As Exception : End Try
                    Try : .vLastUpdateTime = tmpReader("lastUpdateTime") : Catch ex As Exception : End Try
                    .vStoreID = tmpReader("storeID").ToString
                End With
            End While
            tmpReader.Close()
        Catch ex As Exception
            ' On any failure the partly filled object is thrown away and an empty one is returned,
            ' so a caller never gets a mix of new and default fields.
            tmpReturnObject = New clientMessage
            Call displayError(ex, defineVariable.errorType.sql, True, "", True)
        Finally
            If tmpState = ConnectionState.Closed Then tmpConnection.Close()
        End Try
        Return tmpReturnObject
    End Function
    ''' <summary>
    ''' Returns clientMessage rows whose createdTime lies between initStartTime and initStopTime.
    ''' The optional filters default to "off": -1 for status and top count, and an empty string for
    ''' store. Errors give an empty list without a message box. Example: top 5, status 2 and store
    ''' "S1" build "Select Top 5 * FROM [clientMessage] where createdTime between ? and ? and
    ''' webOrderStatus = ? and storeID = ?", with four parameters added in that order.
    ''' </summary>
    Public Function getListClientMessage(initStartTime As Date,
                                     initStopTime As Date,
                                     Optional ByVal initStatus As Integer = -1,
                                     Optional ByVal initNNumOfTop As Integer = -1,
                                     Optional initStoreID As String = "",
                                          Optional ByVal initIsSortByTransactionDESC As Boolean = False) As List(Of clientMessage)
        Dim tmpSqlStatement As New StringBuilder
        Dim tmpConnection As DbConnection = DBfactory.CreateConnection
        tmpConnection.ConnectionString = webOrderConString
        Dim tmpCommand = tmpConnection.CreateCommand
        Dim tmpReader As DbDataReader
        Dim tmpLst As New List(Of clientMessage)
        Dim tmpObj As New clientMessage
        tmpCommand.Connection = tmpConnection
        tmpCommand.CommandType = CommandType.Text
        ' The row limit is joined into the SQL text instead of passed as a parameter; because it
        ' is an Integer, only digits and a sign can appear there.
        If initNNumOfTop <> -1 Then
            tmpSqlStatement.Append("Select Top " & initNNumOfTop & " * ")
        Else
            tmpSqlStatement.Append("SELECT * ")
        End If
        ' BETWEEN includes both ends, so rows stamped exactly at the start or stop time are
        ' returned.
        tmpSqlStatement.Append("  FROM [clientMessage] where createdTime between ? and ? ")
        ' These two parameters must be added before the optional ones below, because their markers
        ' come first in the text.
        Call cmdParameterAdd("@createdTime", DbType.DateTime, initStartTime, tmpCommand)
        Call cmdParameterAdd("@createdTime1", DbType.DateTime, initStopTime, tmpCommand)
        ' Each optional filter appends its clause and its parameter together, which keeps the
        ' marker order and the parameter order aligned whichever filters are on.
        If initStatus <> -1 Then
            tmpSqlStatement.Append(" and webOrderStatus = ? ")
            Call cmdParameterAdd("@webOrderStatus", DbType.Int32, initStatus, tmpCommand)
        End If
        If initStoreID <> "" Then
            tmpSqlStatement.Append(" and storeID = ? ")
            Call cmdParameterAdd("@storeID", DbType.String, initStoreID, tmpCommand)
        End If

        ' Without this flag no ORDER BY is added, so the row order is whatever the database
        ' returns; combined with Top, the rows chosen are then not defined by time.
        If initIsSortByTransactionDESC = True Then
            tmpSqlStatement.Append(" order by createdTime DESC ")
        End If
        tmpCommand.CommandText = tmpSqlStatement.ToString
        Dim tmpState As ConnectionState = tmpConnection.State
        Try
            If tmpConnection.State = ConnectionState.Closed Then tmpConnection.Open()
            qualifyParameterDBCommand(tmpCommand)
            tmpReader = tmpCommand.ExecuteReader(CommandBehavior.Default)
            While tmpReader.Read
                ' A new object for each row is needed because the list stores references; reusing
                ' one object would leave every entry showing the last row.
                tmpObj = New clientMessage
                With tmpObj
                    .vID = tmpReader("ID").ToString
                    .vOrderID = tmpReader("orderID").ToString
                    .vCustomerID = tmpReader("customerID").ToString
                    .vLoginID = tmpReader("loginID").ToString
                    .vClientIp = tmpReader("clientIp").ToString
                    .vRequestNTime = posCommonApi.valDB(tmpReader("requestNTime"), 0)
                    .vRequestMessage = tmpReader("requestMessage").ToString
                    .vResponseMessage = tmpReader("responseMessage").ToString
                    .vPhoneNo = tmpReader("phoneNo").ToString
                    .vFirstName = tmpReader("firstName").ToString
                    .vLastName = tmpReader("lastName").ToString
                    .vTitle = tmpReader("title").ToString
                    .vOrderInvoiceNo = posCommonApi.valDB(tmpReader("orderInvoiceNo"), 0)
                    .vWebOrderInvoiceNo = posCommonApi.valDB(tmpReader("webOrderInvoiceNo"), 0)
                    .vWebOrderStatus = posCommonApi.valDB(tmpReader("webOrderStatus"), 0)
                    .vClientStatus = posCommonApi.valDB(tmpReader("clientStatus"), 0)
                    .vReviewRate = posCommonApi.valDB(tmpReader("reviewRate"), 0)
                    .vXmlSetting = tmpReader("xmlSetting").ToString
                    Try : .vCreatedTime = tmpReader("createdTime") : Catch ex As Exception : End Try
                    Try : .vLastUpdateTime = tmpReader("lastUpdateTime") : Catch ex As Exception : End Try
                    .vStoreID = tmpReader("storeID").ToString
                End With
                tmpLst.Add(tmpObj)
            End While
            tmpReader.Close()
        Catch ex As Exception
            ' On failure any rows already read are dropped, and the error goes to displayError
            ' with both display flags False.
            tmpLst = New List(Of clientMessage)
            Call displayError(ex, defineVariable.errorType.sql, False, "", False)
        Finally
            If tmpState = ConnectionState.Closed Then tmpConnection.Close()
        End Try
        Return tmpLst
    End Function
    ''' <summary>
    ''' Returns True when at least one clientMessage row has the given ID. Only the ID column is
    ''' selected, since the content is not needed. With no match or after an error the function
    ''' result is never assigned and keeps the Boolean default False.
    ''' </summary>
    Public Function isExistClientMessage(initID As String, Optional initIsShowErroMsg As Boolean = True) As Boolean
        Dim tmpSqlStatement As New StringBuilder
        Dim tmpConnection As DbConnection = DBfactory.CreateConnection
        tmpConnection.ConnectionString = webOrderConString
        Dim tmpCommand = tmpConnection.CreateCommand
        tmpCommand.Connection = tmpConnection
        tmpCommand.CommandType = CommandType.Text
        tmpSqlStatement.Append("SELECT ID  FROM [clientMessage] where ID = ? ")
        Call cmdParameterAdd("@ID", DbType.String, initID, tmpCommand)
        tmpCommand.CommandText = tmpSqlStatement.ToString
        Dim tmpState As ConnectionState = tmpConnection.State
        Try
            If tmpConnection.State = ConnectionState.Closed Then tmpConnection.Open()
            qualifyParameterDBCommand(tmpCommand)
            Dim tmpReader As DbDataReader = tmpCommand.ExecuteReader(CommandBehavior.Default)
            While tmpReader.Read
                ' Assigning to the function name sets the value that is returned when the method
                ' ends, without leaving the loop.
                isExistClientMessage = True
            End While
            tmpReader.Close()
        Catch ex As Exception
            Call displayError(ex, defineVariable.errorType.sql, initIsShowErroMsg, "", initIsShowErroMsg)
        Finally
            If tmpState = ConnectionState.Closed Then tmpConnection.Close()
        End Try
    End Function
    ''' <summary>
    ''' Deletes clientMessage rows created more than seven days before the time returned by
    ''' getSqlDateAndTime. If that string is not a date, it returns False before any connection is
    ''' opened.
    ''' </summary>
    Public Function deleteClientMessageForStartUp() As Boolean
        Dim tmpConnection As DbConnection = DBfactory.CreateConnection
        tmpConnection.ConnectionString = webOrderConString
        Dim tmpCommand = tmpConnection.CreateCommand
        tmpCommand.Connection = tmpConnection
        tmpCommand.CommandType = CommandType.Text
        tmpCommand.CommandText = "DELETE FROM [dbo].[clientMessage] WHERE [createdTime] < ?"
        Dim tmpDate As String = getSqlDateAndTime()
        If posCommonApi.isDate(tmpDate) Then
            ' Seven days are subtracted with the time of day kept. For example, a current time at
            ' 14:00 on the 10th gives a cutoff of 14:00 on the 3rd, and rows stamped strictly
            ' before that are deleted.
            Dim tmp As DateTime = posCommonApi.DateAdd(posCommonApi.DateInterval.Day, -7, CDate(tmpDate))
            Call cmdParameterAdd("@createdTime", DbType.DateTime, tmp, tmpCommand)
        Else
            Return False
        End If
        Dim tmpState As ConnectionState = tmpConnection.State
        Try
            If tmpConnection.State = ConnectionState.Closed Then tmpConnection.Open()
            qualifyParameterDBCommand(tmpCommand)
            ' Returns True when the delete runs, whatever the number of rows removed. An error is
            ' swallowed and returns False.
            tmpCommand.ExecuteNonQuery()
            Return True
        Catch ex As Exception
            Return False
        Finally
            If tmpState = ConnectionState.Closed Then tmpConnection.Close()
        End Try
    End Function
#End Region


#Region "Save"
    ''' <summary>
    ''' Updates the customer if its ID already exists, otherwise inserts it. It returns True only
    ''' when the chosen call succeeds. A failed call falls through to End Function, which returns
    ''' the Boolean default False; all the save methods in this region share this pattern.
    ''' </summary>
    Public Function saveCustomer(initCustomerInfo As customerInfo) As Boolean
        If isExistInCustomerdb(initCustomerInfo.vCustomerID) Then
            If updateCustomerDb(initCustomerInfo) Then Return True
        Else
            ' The first-visit date is stamped only on insert, so updates keep the stored value.
            initCustomerInfo.vFirstComingDate = Date.Now
            If addCustomerDb(initCustomerInfo, True) Then Return True
        End If
    End Function
    ''' <summary>
    ''' Same exists, then update or add flow, run against the connection string the caller supplies
    ''' instead of a fixed one.
    ''' </summary>
    Public Function saveOrderCustomer(initCustomerInfo As customerInfo, initConString As String) As Boolean

        If isExistInOrderCustomerdb(initCustomerInfo.vCustomerID, initConString) Then
            If updateOrderCustomerDb(initCustomerInfo, initConString) Then Return True
        Else
            If addOrderCustomerDb(initCustomerInfo, initConString) Then Return True
        End If
    End Function
    ''' <summary>
    ''' The customer record is looked up per printer name, so the same customer ID can have a
    ''' separate row for each kitchen display printer.
    ''' </summary>
    Public Function saveOrderCustomerKitchenDisplay(initCustomerInfo As customerInfo, initPrinterName As String) As Boolean

        If isExistInOrderCustomerKitchenDisplayDB(initCustomerInfo.vCustomerID, initPrinterName) Then
            If updateOrderCustomerKitchenDisplayDb(initCustomerInfo, initPrinterName) Then Return True
        Else
            If addOrderCustomerKitchenDisplayDb(initCustomerInfo, initPrinterName) Then Return True
        End If
    End Function
    ''' <summary>
    ''' The show-error flag is passed to the existence check and to whichever write runs, so one
    ''' switch silences all three.
    ''' </summary>
    Public Function saveReservation(initReservation As reservation,
                                    Optional initIsShowErroMsg As Boolean = True) As Boolean
        If isReservationExist(initReservation.vID, initIsShowErroMsg) Then
            If updateReservation(initReservation, initIsShowErroMsg) Then Return True
        Else
            If addNewReservation(initReservation, initIsShowErroMsg) Then Return True
        End If
    End Function
    Public Function saveClosedOut(initClosedOut As closedOut) As Boolean
        If isExistClosedOut(initClosedOut.vID) Then
            If updateClosedOut(initClosedOut) Then Return True
        Else
            If addNewClosedOut(initClosedOut) Then Return True
        End If
    End Function
    Public Function saveTableGroup(initTableGroup As tableGroup) As Boolean
        If isTableGroupExistID(initTableGroup.vID) Then
            If updateTableGroup(initTableGroup) Then Return True
        Else
            If addNewTableGroup(initTableGroup) Then Return True
        End If
    End Function
    ''' <summary>
    ''' The test is negated and the branches are swapped compared with the methods above, which
    ''' gives the same insert-or-update result.
    ''' </summary>
    Public Function savePayOut(initPayout As payOut) As Boolean
        If Not isPayoutExist(initPayout.vID) Then
            If addNewPayOut(initPayout) Then Return True
        Else
            If updatePayOut(initPayout) Then Return True
        End If
    End Function
    Public Function saveRefund(initRefund As refund) As Boolean
        If Not isRefundExist(initRefund.vID) Then
            If addNewRefund(initRefund) Then Return True
        Else
            If updateRefund(initRefund) Then Return True
        End If
    End Function
    Public Function saveAccountReceived(initAccountReceived As accountReceived) As Boolean
        If Not isExistAccountReceived(initAccountReceived.vID, True) Then
            If addNewAccountReceived(initAccountReceived) Then Return True
        Else
            If updateAccountReceived(initAccountReceived) Then Return True
        End If
    End Function
    Public Function savePO(initPO As PO) As Boolean
        If Not isPOExist(initPO.vID) Then
            If addNewPO(initPO) Then Return True
        Else
            If updatePO(initPO) Then Return True
        End If
    End Function
    Public Function savePOItem(initPOItem As poItem) As Boolean
        If Not isPOItemExist(initPOItem.vID) Then
            If addNewPOItem(initPOItem) Then Return True
        Else
            If updatePOItem(initPOItem) Then Return True
        End If
    End Function
    Public Function saveTimeCard(initTimeCard As timeCard) As Boolean
        If isTimeSessionExist(initTimeCard.vID) Then
            If updateSingleTimeSession(initTimeCard) Then Return True
        Else
            If addNewTimeSession(initTimeCard) Then Return True
        End If
    End Function
    Public Function saveCreditCardTran(initCreditCardTran As creditCardTran, Optional ByVal initIsShowMsg As Boolean = True) As Boolean
        ' The show-message flag is passed as its string form ("True" or "False") in the second
        ' position, next to a literal True.
        If isExsitCreditCardTran(initCreditCardTran.vID, CStr(initIsShowMsg), True) Then
            If updateCreditCardTran(initCreditCardTran, initIsShowMsg) Then Return True
        Else
            If addNewCreditCardTran(initCreditCardTran, initIsShowMsg) Then Return True
        End If
    End Function
    Public Function saveUserInfo(initEmployee As userInfo) As Boolean
        If isUserExist(initEmployee.vID) Then
            If UpdateUserInfo(initEmployee) Then Return True
        Else
            If addNewUserInfo(initEmployee) Then Return True
        End If
    End Function
    Public Function saveItemImage(initItemImage As itemImage) As Boolean
        ' Existence is decided by the pair of item ID and image type, so one item can hold one
        ' image for each type.
        If isItemImageExist(initItemImage.vItemID, initItemImage.vType) Then
            If updateItemImage(initItemImage) Then Return True
        Else
            If addItemImage(initItemImage) Then Return True
        End If
    End Function
    Public Function saveDeviceLicense(initDeviceLicense As deviceLicense) As Boolean
        If isExistDeviceLicense(initDeviceLicense.vID) Then
            If updateDeviceLicense(initDeviceLicense) Then Return True
        Else
            If addNewDeviceLicense(initDeviceLicense) Then Return True
        End If
    End Function
    Public Function saveIngredCategory(initCategory As category) As Boolean
        If Not isExistIngredCategory(initCategory.vCategoryID) Then
            If addNewIngredCategory(initCategory) Then Return True
        Else
            If updateIngredCategory(initCategory) Then Return True
        End If
    End Function
    ''' <summary>
    ''' Prepares each dish for a kitchen display printer and then saves the order and the dishes
    ''' through saveOrderForKitchenDB. The dish objects in the caller's list are changed in place,
    ''' so the caller sees the new status and last-quantity values afterwards.
    ''' </summary>
    Public Function saveOrderForKitchenDisplay(initOrder As order,
                                               initListOrderDish As List(Of orderDish),
                                               initPrinterName As String) As Boolean
        For Each tmp In initListOrderDish
            ' This runs for every dish before its status is checked, marking the dish "Deleted"
            ' for this printer with a zero quantity; the save that follows then stores the current
            ' state.
            Call updateOrderDishStatusBackKitchen(tmp.vOrderDishID, initPrinterName, "Deleted", "Deleted", 0)
            ' A quantity change is recorded as "Modify", and the current quantity is kept as the
            ' last quantity. For example, a "ChangeQt" dish of quantity 3 leaves with status
            ' "Modify" and vLastQuantity 3. Any other status resets vLastQuantity to 0.
            If tmp.vStatus = "ChangeQt" Or tmp.vStatus = "Modify" Then
                tmp.vStatus = "Modify"
                tmp.vLastQuantity = tmp.vQuantity
            Else
                tmp.vLastQuantity = 0
            End If
        Next
        ' The result of the kitchen save is returned directly; the status calls above do not
        ' affect the return value.
        Return saveOrderForKitchenDB(initOrder, initListOrderDish, initPrinterName)
    End Function
    Public Function saveCity(iniCity As city) As Boolean
        If isExistInCitydb(iniCity.vID) Then
            If updateCityDb(iniCity) Then Return True
        Else
            If addCityDb(iniCity) Then Return True
        End If
    End Function
#End Region

#Region "timeCard"
    ''' <summary>
    ''' Checks the timeCard table in the employeePos database through empConString for the given ID.
    ''' Any exception returns False without being shown, so a database failure looks the same as a
    ''' missing record to saveTimeCard, which then tries an insert.
    ''' </summary>
    Public Function isTimeSessionExist(ByVal initID As String) As Boolean
        Dim tmpReturnObj As New timeCard
        Dim tmpSqlStatement As New StringBuilder
        Dim tmpConnection As DbConnection = DBfactory.CreateConnection
        tmpConnection.ConnectionString = empConString
        Dim tmpCommand = tmpConnection.CreateCommand
        tmpCommand.CommandType = CommandType.Text
        tmpCommand.Connection = tmpConnection
        ' The table is named with database and schema, so the lookup reaches
        ' employeePos.dbo.timeCard whatever default database the connection string selects.
        tmpSqlStatement.Append("SELECT ID FROM [employeePos].[dbo].[timeCard] where ID = ? ")
        Call cmdParameterAdd("@ID", DbType.String, initID, tmpCommand)
        tmpCommand.CommandText = tmpSqlStatement.ToString
        Dim tmpState As ConnectionState = tmpConnection.State
        Try
            If tmpConnection.State = ConnectionState.Closed Then tmpConnection.Open()
            qualifyParameterDBCommand(tmpCommand)
            Dim tmpReader As DbDataReader = tmpCommand.ExecuteReader(CommandBehavior.Default)
            While tmpReader.Read
                isTimeSessionExist = True
            End While
            tmpReader.Close()
        Catch ex As Exception
            Return False
        Finally
            If tmpState = ConnectionState.Closed Then tmpConnection.Close()
        End Try
    End Function
    ''' <summary>
    ''' Loads one timeCard row by ID. An empty initConString falls back to empConString, and
    ''' initShowMsg controls the error display. No match, or any read failure, returns a new
    ''' timeCard with default values.
    ''' </summary>
    Public Function getSingleTimeSession(initID As String,
                                         Optional ByVal initShowMsg As Boolean = True,
                                         Optional initConString As String = "") As timeCard
        Dim tmpReturnObj As New timeCard
        Dim tmpSqlStatement As New StringBuilder
        If initConString = "" Then
            initConString = empConString
        End If
        Dim tmpConnection As DbConnection = DBfactory.CreateConnection
        tmpConnection.ConnectionString = initConString
        Dim tmpCommand = tmpConnection.CreateCommand
        tmpCommand.CommandType = CommandType.Text
        tmpCommand.Connection = tmpConnection
        tmpSqlStatement.Append("SELECT * FROM [timeCard] where ID = ? ")
        Call cmdParameterAdd("@ID", DbType.String, initID, tmpCommand)

        tmpCommand.CommandText = tmpSqlStatement.ToString
        Dim tmpState As ConnectionState = tmpConnection.State

        Try
            If tmpConnection.State = ConnectionState.Closed Then tmpConnection.Open()
            qualifyParameterDBCommand(tmpCommand)
            Dim tmpReader As DbDataReader = tmpCommand.ExecuteReader(CommandBehavior.Default)
            While tmpReader.Read
                With tmpReturnObj
                    .vID = tmpReader("ID").ToString
                    .vEmployeeID = tmpReader("employeeID").ToString
                    ' Unlike the text fields, these columns are assigned straight from the reader
                    ' without ToString or valDB, so their values go through the property types'
                    ' conversion directly.
                    .vSignInTime = tmpReader("signInTime")
                    .vSignOutTime = tmpReader("signOutTime")
                    .vHourRate = tmpReader("hourRate")
                    .vOverTimeHourRate = tmpReader("overTimeHourRate")
                    .vShiftID = tmpReader("shiftID")
                    .vComment = tmpReader("comment")
                    .vLastActionStatus = tmpReader("lastActionStatus")
                    .vReportTip = tmpReader("reportTip")
                    .vCreditCardTip = tmpReader("creditCardTip")
                    ' Only these three time columns are guarded one by one. A failure reading any
                    ' other column lands in the outer Catch, which discards the whole partly
                    ' filled object.
                    Try : .vLastUpdateTime = tmpReader("lastUpdateTime") : Catch ex As Exception : End Try
                    Try : .vStartBreakTime = tmpReader("startBreakTime") : Catch ex As Exception : End Try
                    Try : .vStopBreakTime = tmpReader("stopBreakTime") : Catch ex As Exception : End Try
                    ' The flag column is read through valDB with 0 as the second argument, and the
                    ' XML note through ToString, so a null note becomes an empty string.
                    .vIsContainBreakHour = posCommonApi.valDB(tmpReader("isContainBreakHour"), 0)
                    .vXmlNote = tmpReader("xmlNote").ToString
                End With
            End While
            tmpReader.Close()
        Catch ex As Exception
            ' Replaces the partly loaded object so callers never see a mix of row values and
            ' defaults.
            tmpReturnObj = New timeCard
            Call displayError(ex, defineVariable.errorType.sql, initShowMsg, "", initShowMsg)
        Finally
            If tmpState = ConnectionState.Closed Then tmpConnection.Close()
        End Try
        Return tmpReturnObj
    End Function
#End Region

#End Region
End Class

' Reads and writes records for the point-of-sale program's customer, transaction and log databases
' through a provider-neutral DbConnection made by DBfactory. Each method builds its own connection
' from cusConString, trnConString, logConString or a caller-supplied string. Every method follows
' the same path: build SQL text with ? markers, add parameters through cmdParameterAdd in the
' order the markers appear, open the connection only if it is closed, pass the command to
' qualifyParameterDBCommand, execute, and in Finally close the connection only when it was closed
' beforehand. The customer export turns rows into quoted comma-separated text, the sales query
' sums orders in a time window, and the cashier and system log methods insert, update, test for
' and list rows of two tables with identical columns. Exceptions are caught inside each method,
' and all but runAccessScript pass them to displayError, so callers get a default result instead
' of an exception.
Imports System.Text
Imports System.Data.Common
Partial Public Class dbService

    ''' <summary>
    ''' Builds CSV text of customers: one header line of 17 column names, then one line per row
    ''' read. Each row's fields are passed through posCommonApi.getQuotation and joined by commas in
    ''' the same order as the header. The three flags control filtering and value substitution. The
    ''' return value is whatever text was built, so after a database error it holds the header plus
    ''' the rows read before the failure.
    ''' </summary>
    Public Function exportCustomerInfofromDBToCVS(ByVal initIsCustOrderBefore As Boolean,
                                       ByVal initIsIncludeImportCus As Boolean, ByVal initIsReplaceEmptyInfo As Boolean, ByVal initIsReplaceName As Boolean) As String
        Dim DBConnection As DbConnection = DBfactory.CreateConnection
        DBConnection.ConnectionString = cusConString
        Dim DBCommand As DbCommand = DBConnection.CreateCommand
        Dim DBReader As DbDataReader
        ' One customerInfo instance is reused for every row; every exported field is assigned
        ' again on each pass, so no row's text depends on the row before it.
        Dim vCustomer As New customerInfo
        Dim SqlBui As New StringBuilder
        ' Counts exported rows for the closing message; a Single counts exactly up to 16,777,216
        ' rows.
        Dim vCtr As Single

        DBCommand.Connection = DBConnection
        DBCommand.CommandType = CommandType.Text

        SqlBui.Append("SELECT * FROM [customerPos].[dbo].[customerInfo]")
        ' The date filter is added only when imported customers are excluded and
        ' initIsCustOrderBefore is set. The cutoff is 100 years before Date.Now, so a row passes
        ' if either its firstComingDate or its lastShowingUpDate is later than that moment.
        If initIsIncludeImportCus = False And initIsCustOrderBefore Then
            SqlBui.Append(" where firstComingDate > ? or lastShowingUpDate > ?")
            ' Both markers get the same cutoff, and the two parameters are added in the order of
            ' the two ? markers in the text.
            cmdParameterAdd("@firstComingDate", DbType.DateTime, posCommonApi.DateAdd(posCommonApi.DateInterval.Year, -100, Date.Now), DBCommand)
            cmdParameterAdd("@firstComingDate1", DbType.DateTime, posCommonApi.DateAdd(posCommonApi.DateInterval.Year, -100, Date.Now), DBCommand)
        End If
        DBCommand.CommandText = SqlBui.ToString

        ' The builder is reused for the output text once the query text has been copied into
        ' CommandText.
        SqlBui = New StringBuilder

        ' Header line, whose column order must match the order in which each row's fields are
        ' appended below; it ends with a line break like every data line.
        SqlBui.Append("FirstName")
        SqlBui.Append(",")
        SqlBui.Append("LastName")
        SqlBui.Append(",")
        SqlBui.Append("BusinessName")
        SqlBui.Append(",")
        SqlBui.Append("StreetNumber")
        SqlBui.Append(",")
        SqlBui.Append("StreetName")
        SqlBui.Append(",")
        SqlBui.Append("AptNo")
        SqlBui.Append(",")
        SqlBui.Append("City")
        SqlBui.Append(",")
        SqlBui.Append("State")
        SqlBui.Append(",")
        SqlBui.Append("Zip")
        SqlBui.Append(",")
        SqlBui.Append("PhoneNo")
        SqlBui.Append(",")
        SqlBui.Append("PhoneNoExtension")
        SqlBui.Append(",")
        SqlBui.Append("Email")
        SqlBui.Append(",")
        SqlBui.Append("numOfComing")
        SqlBui.Append(",")
        SqlBui.Append("amountYTD")
        SqlBui.Append(",")
        SqlBui.Append("Birthday")
        SqlBui.Append(",")
        SqlBui.Append("FirstComingDate")
        SqlBui.Append(",")
        SqlBui.AppendLine("LastShowingUpDate")

        ' The original state is remembered so that Finally closes the connection only if this
        ' method found it closed.
        Dim ConState As System.Data.ConnectionState = DBConnection.State
        Try
            If DBConnection.State = ConnectionState.Closed Then
                DBConnection.Open()
            End If
            Call qualifyParameterDBCommand(DBCommand)
            DBReader = DBCommand.ExecuteReader(CommandBehavior.Default)
            While DBReader.Read
                With vCustomer
                    .vCustomerID = DBReader("customerID").ToString
                    .vFirstName = DBReader("firstName").ToString
                    .vLastName = DBReader("lastName").ToString
                    .vBussinessName = DBReader("businessName").ToString
                    .vStreetNumber = DBReader("streetNumber").ToString
                    .vStreetName = DBReader("streetName").ToString
                    .vAptNo = DBReader("apartmentNo").ToString
                    .vAddress = DBReader("address").ToString
                    .vCity = DBReader("city").ToString
                    .vState = DBReader("state").ToString
                    .vZip = DBReader("zip").ToString
                    .vPhoneNo = DBReader("phoneNo").ToString
                    .vPhoneNoExtension = DBReader("phoneNoExtension").ToString
                    ' amountYTD, the two visit dates, points and discountRate are assigned as raw
                    ' objects without ToString, so they depend on implicit conversion to the
                    ' customerInfo field types.
                    .vAmountYTD = DBReader("amountYTD")
                    .vFirstComingDate = DBReader("firstComingDate")
                    .vLastShowingUpDate = DBReader("lastShowingUpDate")
                    .vComment = DBReader("comment").ToString
                    .vPoints = DBReader("points")
                    .vDiscountRate = DBReader("discountRate")
                    .vEmail = DBReader("email").ToString
                    .vCompanyName = DBReader("companyName").ToString
                    .vVipID = DBReader("vipID").ToString
                    .vRewardID = DBReader("rewardID").ToString
                    ' If this assignment throws, vBirthday is reset to its type's default value, as
                    ' on a new object. The export still continues.
                    Try
                        .vBirthday = DBReader("birthday")
                    Catch ex As Exception
                        .vBirthday = Nothing
                    End Try

                    ' Fills a blank city, state or zip with the restaurant's own value from
                    ' defineVariable.restaurant; a value made only of spaces does not equal "" and
                    ' is kept.
                    If initIsReplaceEmptyInfo Then
                        If vCustomer.vCity = "" Then
                            vCustomer.vCity = defineVariable.restaurant.vCity
                        End If

                        If vCustomer.vState = "" Then
                            vCustomer.vState = defineVariable.restaurant.vState
                        End If

                        If vCustomer.vZip = "" Then
                            vCustomer.vZip = defineVariable.restaurant.vZipCode
                        End If

                    End If
                    ' Overwrites both names with the fixed words Current and Resident on every
                    ' row, while business name and address are exported as read.
                    If initIsReplaceName Then
                        vCustomer.vFirstName = "Current"
                        vCustomer.vLastName = "Resident"
                    End If

                    ' numOfComing is read through posCommonApi.valDB with 0 as its fallback
                    ' argument, unlike the direct reads above, and the substitutions before it
                    ' leave it untouched.
                    .vNumOfComing = posCommonApi.valDB(DBReader("numOfComing"), 0)
                    SqlBui.Append(posCommonApi.getQuotation(vCustomer.vFirstName))
                    SqlBui.Append(",")
                    SqlBui.Append(posCommonApi.getQuotation(vCustomer.vLastName))
                    SqlBui.Append(",")
                    SqlBui.Append(posCommonApi.getQuotation(vCustomer.vBussinessName))
                    SqlBui.Append(",")
                    SqlBui.Append(posCommonApi.getQuotation(vCustomer.vStreetNumber))
                    SqlBui.Append(",")
                    SqlBui.Append(posCommonApi.getQuotation(vCustomer.vStreetName))
                    SqlBui.Append(",")
                    SqlBui.Append(posCommonApi.getQuotation(vCustomer.vAptNo))
                    SqlBui.Append(",")
                    SqlBui.Append(posCommonApi.getQuotation(vCustomer.vCity))
                    SqlBui.Append(",")
                    SqlBui.Append(posCommonApi.getQuotation(vCustomer.vState))
                    SqlBui.Append(",")
                    SqlBui.Append(posCommonApi.getQuotation(vCustomer.vZip))
                    SqlBui.Append(",")
                    SqlBui.Append(posCommonApi.getQuotation(vCustomer.vPhoneNo))
                    SqlBui.Append(",")
                    SqlBui.Append(posCommonApi.getQuotation(vCustomer.vPhoneNoExtension))
                    SqlBui.Append(",")
                    SqlBui.Append(posCommonApi.getQuotation(vCustomer.vEmail))
                    SqlBui.Append(",")
                    ' CStr formats with the current culture, so the exported number and date text
                    ' follows the machine's regional settings.
                    SqlBui.Append(posCommonApi.getQuotation(CStr(vCustomer.vNumOfComing)))
                    SqlBui.Append(",")
                    SqlBui.Append(posCommonApi.getQuotation(posCommonApi.FormatCurrency(vCustomer.vAmountYTD)))
                    SqlBui.Append(",")
                    SqlBui.Append(posCommonApi.getQuotation(CStr(vCustomer.vBirthday)))
                    SqlBui.Append(",")
                    SqlBui.Append(posCommonApi.getQuotation(CStr(vCustomer.vFirstComingDate)))
                    SqlBui.Append(",")
                    SqlBui.AppendLine(posCommonApi.getQuotation(CStr(vCustomer.vLastShowingUpDate)))
                End With
                vCtr = vCtr + 1
            End While
            DBReader.Close()
        Catch ex As Exception
            ' A failure ends the loop at once; rows already appended stay in the output, and the
            ' message is titled Export Customer Info.
            Call displayError(ex, defineVariable.errorType.sql, True, "Export Customer Info", False)
        Finally
            If ConState = ConnectionState.Closed Then
                DBConnection.Close()
            End If
        End Try
        ' Runs after the Try block whether or not the read failed, so the count of rows actually
        ' exported is reported in every case.
        displayError(New Exception, defineVariable.errorType.application, True, "Export: " & CStr(vCtr), True)
        Return SqlBui.ToString
    End Function
    ''' <summary>
    ''' Returns the order count and the sums of total, tip and delivery fee for orders whose
    ''' checkInTime lies in the inclusive range from initStartTime to initStopTime, leaving out
    ''' orders whose status is Void. The optional filters treat -1 and an empty string as not given,
    ''' and each given filter adds both a clause and a parameter.
    ''' </summary>
    Public Function getSaleByTimePeriod(ByVal initStartTime As Date, ByVal initStopTime As Date, Optional ByVal initTerminalNo As Integer = -1, Optional ByVal initEmployeeID As String = "", Optional ByVal initStoreID As String = "") As returnData

        Dim DBConnection As DbConnection = DBfactory.CreateConnection
        DBConnection.ConnectionString = trnConString
        Dim DBCommand As DbCommand = DBConnection.CreateCommand
        Dim DBReader As DbDataReader
        Dim sqlBui As New StringBuilder
        Dim retData As New List(Of returnData)
        Dim vCalculation As New returnData
        DBCommand.Connection = DBConnection
        DBCommand.CommandType = CommandType.Text

        ' An aggregate without GROUP BY returns exactly one row even when no order matches. In
        ' that case the count is 0 and the SUMs are NULL, and each value is read through valDB
        ' with 0 as the fallback argument.
        sqlBui.Append("SELECT count(*) as numOfOrder,sum([total]) as totalAmount,sum(tip) as totalTip,sum(deliveryFee) as deliveryFee ")
        sqlBui.Append(" FROM [transactionPos].[dbo].[order]")
        sqlBui.Append(" where [checkInTime] BETWEEN ? AND ?")
        sqlBui.Append(" and [orderStatus] <> ? ")
        If initTerminalNo <> -1 Then sqlBui.Append(" and [terminalNo] = ?")
        If initEmployeeID <> "" Then sqlBui.Append(" and [initialOrderBy] = ?")
        If initStoreID <> "" Then sqlBui.Append(" and [storeID] = ?")
        DBCommand.CommandText = sqlBui.ToString

        ' Parameters are added after the text is complete, but in the same order as the markers:
        ' the two times, the excluded status, then terminal, employee and store when present. For
        ' terminal 3 and store S1 with no employee, the text ends with terminalNo = ? and storeID
        ' = ?, and the parameters are start, stop, Void, 3 and S1.
        cmdParameterAdd("@checkInTime", DbType.DateTime, initStartTime, DBCommand)
        cmdParameterAdd("@checkInTime1", DbType.DateTime, initStopTime, DBCommand)
        cmdParameterAdd("@orderStatus", DbType.String, "Void", DBCommand)
        If initTerminalNo <> -1 Then cmdParameterAdd("@terminalNo", DbType.Int32, initTerminalNo, DBCommand)
        If initEmployeeID <> "" Then cmdParameterAdd("@initialOrderBy", DbType.String, initEmployeeID, DBCommand)
        If initStoreID <> "" Then cmdParameterAdd("@storeID", DbType.String, initStoreID, DBCommand)

        Dim ConState As System.Data.ConnectionState = DBConnection.State
        Try
            If DBConnection.State = ConnectionState.Closed Then
                DBConnection.Open()
            End If
            Call qualifyParameterDBCommand(DBCommand)
            DBReader = DBCommand.ExecuteReader(CommandBehavior.Default)
            ' For two matching orders with totals 10 and 15 and tips 2 and 0, this single row
            ' gives vCount 2, vTotal 25 and vTip 2.
            While DBReader.Read
                vCalculation = New returnData
                vCalculation.vCount = CInt(posCommonApi.valDB(DBReader("numOfOrder"), 0))
                vCalculation.vTotal = posCommonApi.valDB(DBReader("totalAmount"), 0)
                vCalculation.vTip = posCommonApi.valDB(DBReader("totalTip"), 0)
                vCalculation.vDeliveryFee = posCommonApi.valDB(DBReader("deliveryFee"), 0)
            End While
            DBReader.Close()
        Catch ex As Exception
            ' On any failure the caller gets a fresh returnData, and values read before the error
            ' are discarded.
            vCalculation = New returnData
            Call displayError(ex, defineVariable.errorType.sql, True, "", True)
        Finally
            If ConState = ConnectionState.Closed Then
                DBConnection.Close()
            End If
        End Try
        Return vCalculation
    End Function
    ''' <summary>
    ''' Executes caller-supplied SQL text against a caller-supplied connection string and returns
    ''' ExecuteNonQuery's count of affected rows. Any exception is swallowed without displayError
    ''' and becomes -1. ADO.NET providers also return -1 for statements that are not inserts,
    ''' updates or deletes, so -1 alone does not tell a failure apart from such a statement.
    ''' </summary>
    Public Function runAccessScript(initConnectionString As String, initSqlScript As String) As Integer
        Dim DBConnection As DbConnection = DBfactory.CreateConnection
        DBConnection.ConnectionString = initConnectionString
        Dim DBCommand As DbCommand = DBConnection.CreateCommand
        Dim sqlBui As New StringBuilder
        Dim vCount As Integer

        DBCommand.Connection = DBConnection
        DBCommand.CommandType = CommandType.Text
        DBCommand.CommandText = initSqlScript

        Dim ConState As System.Data.ConnectionState = DBConnection.State
        Try
            If DBConnection.State = ConnectionState.Closed Then
                DBConnection.Open()
            End If
            Call qualifyParameterDBCommand(DBCommand)
            vCount = DBCommand.ExecuteNonQuery()
        Catch ex As Exception
            vCount = -1
        Finally
            If ConState = ConnectionState.Closed Then
                DBConnection.Close()
            End If
        End Try
        Return vCount
    End Function
    ''' <summary>
    ''' Inserts one cashierLog row from a posLog and returns True when the insert reports at least
    ''' one affected row. lastUpdateTime is stamped with Date.Now rather than taken from the posLog.
    ''' Errors go to displayError with False as its third argument and make the method return False.
    ''' </summary>
    Public Function addCashierLogDB(ByVal initCashier As posLog) As Boolean
        Dim DBConnection As DbConnection = DBfactory.CreateConnection
        DBConnection.ConnectionString = logConString
        Dim DBCommand As DbCommand = DBConnection.CreateCommand
        Dim SqlBui As New StringBuilder
        Dim vRet As Boolean = False

        DBCommand.Connection = DBConnection
        DBCommand.CommandType = CommandType.Text

        SqlBui.AppendLine(" INSERT INTO [logPos].[dbo].[cashierLog]")
        SqlBui.AppendLine(" ([ID]")
        SqlBui.AppendLine(" ,[orderID]")
        SqlBui.AppendLine(" ,[employeeID]")
        SqlBui.AppendLine(" ,[type]")
        SqlBui.AppendLine(" ,[action]")
        SqlBui.AppendLine(" ,[remark]")
        SqlBui.AppendLine(" ,[actionTime]")
        SqlBui.AppendLine(" ,[storeID]")
        SqlBui.AppendLine(" ,[terminalNo],[lastUpdateTime])")
        SqlBui.AppendLine(" VALUES (?,?,?,?,?,?,?,?,?,?)")

        With initCashier
            ' Ten parameters, added in the same order as the ten columns and ? markers.
            cmdParameterAdd("@ID", DbType.String, .vID, DBCommand)
            cmdParameterAdd("@orderID", DbType.String, .vOrderID, DBCommand)
            cmdParameterAdd("@employeeID", DbType.String, .vEmployeeID, DBCommand)
            cmdParameterAdd("@type", DbType.String, .vType, DBCommand)
            cmdParameterAdd("@action", DbType.String, .vAction, DBCommand)
            cmdParameterAdd("@remark", DbType.String, .vRemark, DBCommand)
            cmdParameterAdd("@actionTime", DbType.DateTime, .vActionTime, DBCommand)
            cmdParameterAdd("@storeID", DbType.String, .vStoreID, DBCommand)
            cmdParameterAdd("@terminalNo", DbType.Int32, .vTerminalNo, DBCommand)
            cmdParameterAdd("@lastUpdateTime", DbType.DateTime, Date.Now, DBCommand)
        End With

        DBCommand.CommandText = SqlBui.ToString

        Dim ConState As System.Data.ConnectionState = DBConnection.State
        Try
            If DBConnection.State = ConnectionState.Closed Then
                DBConnection.Open()
            End If
            Call qualifyParameterDBCommand(DBCommand)
            If DBCommand.ExecuteNonQuery = 0 Then
                vRet = False
            Else
                vRet = True
            End If
        Catch ex As Exception
            Call displayError(ex, defineVariable.errorType.sql, False, "", True)
            vRet = False
        Finally
            If ConState = ConnectionState.Closed Then
                DBConnection.Close()
            End If
        End Try
        Return vRet
    End Function
    ''' <summary>
    ''' Rewrites every column of the cashierLog row whose ID matches initCashier.vID. It returns
    ''' False when no row has that ID, so zero affected rows and a database error both give False.
    ''' </summary>
    Public Function updateCashierLogDB(ByVal initCashier As posLog) As Boolean
        Dim DBConnection As DbConnection = DBfactory.CreateConnection
        DBConnection.ConnectionString = logConString
        Dim DBCommand As DbCommand = DBConnection.CreateCommand
        Dim SqlBui As New StringBuilder
        Dim vRet As Boolean = False

        DBCommand.Connection = DBConnection
        DBCommand.CommandType = CommandType.Text

        SqlBui.AppendLine(" UPDATE [logPos].[dbo].[cashierLog]")
        SqlBui.AppendLine(" SET [orderID] = ?")
        SqlBui.AppendLine(" ,[employeeID] = ?")
        SqlBui.AppendLine(" ,[type] = ?")
        SqlBui.AppendLine(" ,[action] = ?")
        SqlBui.AppendLine(" ,[remark] = ?")
        SqlBui.AppendLine(" ,[actionTime] = ?")
        SqlBui.AppendLine(" ,[storeID] = ?")
        SqlBui.AppendLine(" ,[terminalNo] = ?")
        SqlBui.AppendLine(" ,[lastUpdateTime] = ?")
        SqlBui.AppendLine(" WHERE [ID] = ?")

        DBCommand.CommandText = SqlBui.ToString

        With initCashier
            cmdParameterAdd("@orderID", DbType.String, .vOrderID, DBCommand)
            cmdParameterAdd("@employeeID", DbType.String, .vEmployeeID, DBCommand)
            cmdParameterAdd("@type", DbType.String, .vType, DBCommand)
            cmdParameterAdd("@action", DbType.String, .vAction, DBCommand)
            cmdParameterAdd("@remark", DbType.String, .vRemark, DBCommand)
            cmdParameterAdd("@actionTime", DbType.DateTime, .vActionTime, DBCommand)
            cmdParameterAdd("@storeID", DbType.String, .vStoreID, DBCommand)
            cmdParameterAdd("@terminalNo", DbType.Int32, .vTerminalNo, DBCommand)
            cmdParameterAdd("@lastUpdateTime", DbType.DateTime, Date.Now, DBCommand)
            ' ID is added last because its ? is the last marker, in the WHERE clause. The markers
            ' are bound by position, so moving this line would shift every value onto the wrong
            ' column.
            cmdParameterAdd("@ID", DbType.String, .vID, DBCommand)
        End With

        Dim ConState As System.Data.ConnectionState = DBConnection.State
        Try
            If DBConnection.State = ConnectionState.Closed Then
                DBConnection.Open()
            End If
            Call qualifyParameterDBCommand(DBCommand)
            If DBCommand.ExecuteNonQuery = 0 Then
                vRet = False
            Else
                vRet = True
            End If
        Catch ex As Exception
            Call displayError(ex, defineVariable.errorType.sql, False, "", True)
            vRet = False
        Finally
            If ConState = ConnectionState.Closed Then
                DBConnection.Close()
            End If
        End Try
        Return vRet
    End Function
    ''' <summary>
    ''' Tests for a cashierLog row with the given ID by reading all matching rows, and any row makes
    ''' the result True. A database error is shown and also returns False, the same answer as no
    ''' match.
    ''' </summary>
    Public Function isExistCashierLogDB(ByVal initID As String) As Boolean
        Dim DBConnection As DbConnection = DBfactory.CreateConnection
        DBConnection.ConnectionString = logConString
        Dim DBCommand As DbCommand = DBConnection.CreateCommand
        Dim DBReader As DbDataReader
        Dim Sql As String
        Dim vRet As Boolean = False

        DBCommand.Connection = DBConnection
        DBCommand.CommandType = CommandType.Text

        Sql = "SELECT * FROM [logPos].[dbo].[cashierLog] where ID = ?"

        DBCommand.CommandText = Sql
        cmdParameterAdd("@ID", DbType.String, initID, DBCommand)

        Dim ConState As System.Data.ConnectionState = DBConnection.State
        Try
            If DBConnection.State = ConnectionState.Closed Then
                DBConnection.Open()
            End If
            Call qualifyParameterDBCommand(DBCommand)
            DBReader = DBCommand.ExecuteReader(CommandBehavior.Default)
            While DBReader.Read
                vRet = True
            End While
            DBReader.Close()
        Catch ex As Exception
            Call displayError(ex, defineVariable.errorType.sql, False, "", True)
        Finally
            If ConState = ConnectionState.Closed Then
                DBConnection.Close()
            End If
        End Try
        Return vRet
    End Function


    ''' <summary>
    ''' Performs the same insert as addCashierLogDB but into systemLog, with two message switches.
    ''' initIsNoMsgAtAll suppresses displayError entirely; otherwise initIsShowMsg is passed as
    ''' displayError's third argument.
    ''' </summary>
    Public Function addSystemLogDB(ByVal initSystemLog As posLog, Optional ByVal initIsShowMsg As Boolean = False, Optional ByVal initIsNoMsgAtAll As Boolean = False) As Boolean
        Dim DBConnection As DbConnection = DBfactory.CreateConnection
        DBConnection.ConnectionString = logConString
        Dim DBCommand As DbCommand = DBConnection.CreateCommand
        Dim SqlBui As New StringBuilder
        Dim vRet As Boolean = False

        DBCommand.Connection = DBConnection
        DBCommand.CommandType = CommandType.Text

        SqlBui.AppendLine(" INSERT INTO [logPos].[dbo].[systemLog]")
        SqlBui.AppendLine(" ([ID]")
        SqlBui.AppendLine(" ,[orderID]")
        SqlBui.AppendLine(" ,[employeeID]")
        SqlBui.AppendLine(" ,[type]")
        SqlBui.AppendLine(" ,[action]")
        SqlBui.AppendLine(" ,[remark]")
        SqlBui.AppendLine(" ,[actionTime]")
        SqlBui.AppendLine(" ,[storeID]")
        SqlBui.AppendLine(" ,[terminalNo],[lastUpdateTime])")
        SqlBui.AppendLine(" VALUES (?,?,?,?,?,?,?,?,?,?)")

        ' Here the text is set before the parameters are added; only the parameter order must
        ' match the markers, not the order of these two steps.
        DBCommand.CommandText = SqlBui.ToString

        With initSystemLog
            cmdParameterAdd("@ID", DbType.String, .vID, DBCommand)
            cmdParameterAdd("@orderID", DbType.String, .vOrderID, DBCommand)
            cmdParameterAdd("@employeeID", DbType.String, .vEmployeeID, DBCommand)
            cmdParameterAdd("@type", DbType.String, .vType, DBCommand)
            cmdParameterAdd("@action", DbType.String, .vAction, DBCommand)
            cmdParameterAdd("@remark", DbType.String, .vRemark, DBCommand)
            cmdParameterAdd("@actionTime", DbType.DateTime, .vActionTime, DBCommand)
            cmdParameterAdd("@storeID", DbType.String, .vStoreID, DBCommand)
            cmdParameterAdd("@terminalNo", DbType.Int32, .vTerminalNo, DBCommand)
            cmdParameterAdd("@lastUpdateTime", DbType.DateTime, Date.Now, DBCommand)
        End With

        Dim ConState As System.Data.ConnectionState = DBConnection.State
        Try
            If DBConnection.State = ConnectionState.Closed Then
                DBConnection.Open()
            End If
            Call qualifyParameterDBCommand(DBCommand)
            If DBCommand.ExecuteNonQuery = 0 Then
                vRet = False
            Else
                vRet = True
            End If
        Catch ex As Exception
            If Not initIsNoMsgAtAll Then Call displayError(ex, defineVariable.errorType.sql, initIsShowMsg, "", True)
            vRet = False
        Finally
            If ConState = ConnectionState.Closed Then
                DBConnection.Close()
            End If
        End Try
        Return vRet
    End Function
    ''' <summary>
    ''' Mirrors updateCashierLogDB for systemLog: ID is bound last to match the WHERE marker,
    ''' lastUpdateTime is stamped with Date.Now, and a missing row or an error returns False.
    ''' </summary>
    Public Function updateSystemLogDB(ByVal initSystemLog As posLog) As Boolean
        Dim DBConnection As DbConnection = DBfactory.CreateConnection
        DBConnection.ConnectionString = logConString
        Dim DBCommand As DbCommand = DBConnection.CreateCommand
        Dim SqlBui As New StringBuilder
        Dim vRet As Boolean = False

        DBCommand.Connection = DBConnection
        DBCommand.CommandType = CommandType.Text

        SqlBui.AppendLine(" UPDATE [logPos].[dbo].[systemLog]")
        SqlBui.AppendLine(" SET [orderID] = ?")
        SqlBui.AppendLine(" ,[employeeID] = ?")
        SqlBui.AppendLine(" ,[type] = ?")
        SqlBui.AppendLine(" ,[action] = ?")
        SqlBui.AppendLine(" ,[remark] = ?")
        SqlBui.AppendLine(" ,[actionTime] = ?")
        SqlBui.AppendLine(" ,[storeID] = ?")
        SqlBui.AppendLine(" ,[terminalNo] = ?")
        SqlBui.AppendLine(" ,[lastUpdateTime] = ?")
        SqlBui.AppendLine(" WHERE [ID] = ?")

        DBCommand.CommandText = SqlBui.ToString
        With initSystemLog
            cmdParameterAdd("@orderID", DbType.String, .vOrderID, DBCommand)
            cmdParameterAdd("@employeeID", DbType.String, .vEmployeeID, DBCommand)
            cmdParameterAdd("@type", DbType.String, .vType, DBCommand)
            cmdParameterAdd("@action", DbType.String, .vAction, DBCommand)
            cmdParameterAdd("@remark", DbType.String, .vRemark, DBCommand)
            cmdParameterAdd("@actionTime", DbType.DateTime, .vActionTime, DBCommand)
            cmdParameterAdd("@storeID", DbType.String, .vStoreID, DBCommand)
            cmdParameterAdd("@terminalNo", DbType.Int32, .vTerminalNo, DBCommand)
            cmdParameterAdd("@lastUpdateTime", DbType.DateTime, Date.Now, DBCommand)
            cmdParameterAdd("@ID", DbType.String, .vID, DBCommand)
        End With

        Dim ConState As System.Data.ConnectionState = DBConnection.State
        Try
            If DBConnection.State = ConnectionState.Closed Then
                DBConnection.Open()
            End If
            Call qualifyParameterDBCommand(DBCommand)
            If DBCommand.ExecuteNonQuery = 0 Then
                vRet = False
            Else
                vRet = True
            End If
        Catch ex As Exception
            Call displayError(ex, defineVariable.errorType.sql, False, "", True)
            vRet = False
        Finally
            If ConState = ConnectionState.Closed Then
                DBConnection.Close()
            End If
        End Try
        Return vRet
    End Function
    ''' <summary>
    ''' Mirrors isExistCashierLogDB for systemLog, so an error and a missing ID both return False.
    ''' </summary>
    Public Function isExistSystemLogDB(ByVal initID As String) As Boolean
        Dim DBConnection As DbConnection = DBfactory.CreateConnection
        DBConnection.ConnectionString = logConString
        Dim DBCommand As DbCommand = DBConnection.CreateCommand
        Dim DBReader As DbDataReader

        Dim vRet As Boolean = False

        DBCommand.Connection = DBConnection
        DBCommand.CommandType = CommandType.Text

        DBCommand.CommandText = "SELECT * FROM [logPos].[dbo].[systemLog] where ID = ?"
        cmdParameterAdd("@ID", DbType.String, initID, DBCommand)

        Dim ConState As System.Data.ConnectionState = DBConnection.State
        Try
            If DBConnection.State = ConnectionState.Closed Then
                DBConnection.Open()
            End If
            Call qualifyParameterDBCommand(DBCommand)
            DBReader = DBCommand.ExecuteReader(CommandBehavior.Default)
            While DBReader.Read
                vRet = True
            End While
            DBReader.Close()
        Catch ex As Exception
            Call displayError(ex, defineVariable.errorType.sql, False, "", True)
        Finally
            If ConState = ConnectionState.Closed Then
                DBConnection.Close()
            End If
        End Try
        Return vRet
    End Function

    ''' <summary>
    ''' Lists every cashierLog row whose actionTime falls inside the inclusive range, whatever its
    ''' type or action, narrowed by the optional terminal, employee and store filters. Each filter's
    ''' clause and parameter are added together, so marker order and parameter order always agree.
    ''' </summary>
    Public Function getAllCashierLogForNoSaleSummary(ByVal initStartTime As DateTime, ByVal initStopTime As Date, Optional initTerminalNo As Integer = -1,
                                            Optional initEmployeeID As String = "", Optional ByVal initStoreID As String = "") As List(Of posLog)
        Dim DBConnection As DbConnection = DBfactory.CreateConnection
        DBConnection.ConnectionString = logConString
        Dim DBCommand As DbCommand = DBConnection.CreateCommand
        Dim DBReader As DbDataReader
        Dim vCashierLog As New posLog
        Dim retData As New List(Of posLog)
        Dim sqlBui As New StringBuilder

        DBCommand.Connection = DBConnection
        DBCommand.CommandType = CommandType.Text

        sqlBui.Append("SELECT * FROM [logPos].[dbo].[cashierLog] where actionTime between ? and ?")
        cmdParameterAdd("@actionTime", DbType.DateTime, initStartTime, DBCommand)
        cmdParameterAdd("@actionTime1", DbType.DateTime, initStopTime, DBCommand)

        If initTerminalNo <> -1 Then
            sqlBui.Append(" and [terminalNo] = ?")
            cmdParameterAdd("@terminalNo", DbType.Int32, initTerminalNo, DBCommand)
        End If
        If initEmployeeID <> "" Then
            sqlBui.Append(" and [employeeID] = ?")
            cmdParameterAdd("@employeeID", DbType.String, initEmployeeID, DBCommand)
        End If
        If initStoreID <> "" Then
            sqlBui.Append(" and [storeID] = ?")
            cmdParameterAdd("@storeID", DbType.String, initStoreID, DBCommand)
        End If

        ' Rows for a lower terminal number come first, and within each terminal the oldest action
        ' comes first.
        sqlBui.Append(" order by terminalNo,actionTime ASC")
        DBCommand.CommandText = sqlBui.ToString

        Dim ConState As System.Data.ConnectionState = DBConnection.State
        Try
            If DBConnection.State = ConnectionState.Closed Then
                DBConnection.Open()
            End If
            Call qualifyParameterDBCommand(DBCommand)
            DBReader = DBCommand.ExecuteReader(CommandBehavior.Default)
            While DBReader.Read
                ' A new posLog is created for each row because the list holds references; reusing
                ' one object would make every element the same record.
                vCashierLog = New posLog
                vCashierLog.vID = DBReader("ID").ToString
                vCashierLog.vOrderID = DBReader("orderID").ToString
                vCashierLog.vEmployeeID = DBReader("employeeID").ToString
                vCashierLog.vType = DBReader("type").ToString
                vCashierLog.vAction = DBReader("action").ToString
                vCashierLog.vRemark = DBReader("remark").ToString
                ' actionTime and terminalNo are converted through their string form with CDate and
                ' CInt. A NULL in either column gives an empty string that cannot convert, and the
                ' resulting exception empties the whole result.
                vCashierLog.vActionTime = CDate(DBReader("actionTime").ToString)
                vCashierLog.vStoreID = DBReader("storeID").ToString
                vCashierLog.vTerminalNo = CInt(DBReader("terminalNo").ToString)
                vCashierLog.vLastUpdateTime = DBReader("lastUpdateTime")
                retData.Add(vCashierLog)
            End While
            DBReader.Close()
        Catch ex As Exception
            ' On failure the partial list is replaced, so callers get either all matching rows or
            ' none.
            retData = New List(Of posLog)
            Call displayError(ex, defineVariable.errorType.sql, True, "", True)
        Finally
            If ConState = ConnectionState.Closed Then
                DBConnection.Close()
            End If
        End Try
        Return retData
    End Function

End Class

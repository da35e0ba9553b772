' Reads, checks and deletes vendor rows in the inventory database and appointment rows in the
' transaction database, and checks an order's status and total against a card transaction. Each
' query method follows one pattern: build a connection from DBfactory and a text command with
' positional ? placeholders, bind values with cmdParameterAdd in placeholder order, open the
' connection if it is closed, call qualifyParameterDBCommand just before executing, and in Finally
' close the connection only if it was closed beforehand. Errors are passed to displayError, and
' the method returns a blank object, an empty list or a default result instead of throwing. The
' one exception is the transactional delete, which lets a failure to open its connection reach the
' caller. Appointments form groups through mainGroupID and indexA, and the get and delete methods
' for main and sub appointments rely on that link.
Imports System.Runtime.InteropServices
Imports System.Text
Imports System.Data.Common
Imports Newtonsoft.Json
Imports POSLink2

Partial Public Class dbService
#Region "Vendor"
    ''' <summary>
    ''' Looks up one vendor by ID or, when initID is empty, by account number; ID wins if both are
    ''' given. With both empty no WHERE clause is added and every vendor is read, and because each
    ''' row overwrites the same object, the last row returned is what comes back. No match gives a
    ''' new, unfilled vendor, and so does any error, so callers cannot tell the two apart from the
    ''' result.
    ''' </summary>
    Public Function getVendor(initID As String, Optional initAccountNo As String = "") As vendor
        Dim vDBconn = DBfactory.CreateConnection
        vDBconn.ConnectionString = invConString
        Dim vDBcmd As DbCommand = vDBconn.CreateCommand
        Dim vReader As DbDataReader
        Dim vSQLStr As New StringBuilder
        Dim vReturnValue As New vendor
        vDBcmd.Connection = vDBconn
        vDBcmd.CommandType = CommandType.Text
        vSQLStr.Append("SELECT * FROM [inventoryPos].[dbo].[vendor] ")
        If initID <> "" Then
            vSQLStr.Append(" where ID = ?")
            ' Exactly one parameter is added whichever branch runs, matching the single ?
            ' placeholder; none is added when no filter is used.
            cmdParameterAdd("@ID", DbType.String, initID, vDBcmd)
        ElseIf initAccountNo <> "" Then
            vSQLStr.Append(" where accountNo = ?")
            cmdParameterAdd("@account", DbType.String, initAccountNo, vDBcmd)
        End If
        vDBcmd.CommandText = vSQLStr.ToString
        ' The state is captured before Open so the Finally block closes only a connection this
        ' method opened; a connection from CreateConnection starts Closed, so here it is always
        ' closed again.
        Dim vCurrState As ConnectionState = vDBconn.State
        Try
            If vDBconn.State = ConnectionState.Closed Then
                vDBconn.Open()
            End If

            ' Called after the parameters are bound and the connection is open, right before
            ' execution, the same order used by every query in this file.
            qualifyParameterDBCommand(vDBcmd)

            vReader = vDBcmd.ExecuteReader(CommandBehavior.Default)
            While vReader.Read
                vReturnValue.vID = vReader("ID").ToString
                vReturnValue.vAccountNo = vReader("accountNo").ToString
                vReturnValue.vCompanyName = vReader("companyName").ToString
                vReturnValue.vFirstName = vReader("firstName").ToString
                vReturnValue.vLastName = vReader("lastName").ToString
                vReturnValue.vAddress1 = vReader("address1").ToString
                vReturnValue.vAddress2 = vReader("address2").ToString
                vReturnValue.vCity = vReader("city").ToString
                vReturnValue.vState = vReader("state").ToString
                vReturnValue.vZipCode = vReader("zipCode").ToString
                vReturnValue.vWorkPhone = vReader("workPhone").ToString
                vReturnValue.vMobilePhone = vReader("mobilePhone").ToString
                vReturnValue.vFaxPhone = vReader("faxPhone").ToString
                vReturnValue.vEmail = vReader("email").ToString
                vReturnValue.vNote = vReader("note").ToString
                vReturnValue.vTerms = vReader("Terms").ToString
                vReturnValue.vDefShipVia = vReader("defShipVia").ToString
                vReturnValue.vSaleContact = vReader("saleContact").ToString
                vReturnValue.vCreditContact = vReader("creditContact").ToString

                vReturnValue.vCreditPhone = vReader("creditPhone").ToString
                vReturnValue.vWebSite = vReader("webSite").ToString
                vReturnValue.vBktPo = vReader("BktPo").ToString
                ' Flag columns go through valDB with 0 as its second argument, and any result
                ' other than 0 counts as True; the day flags below use the same test.
                vReturnValue.vActive = (valDB(vReader("active"), 0) <> 0)
                vReturnValue.vTimeCreated = vReader("timeCreated")
                vReturnValue.vCreditLimit = valDB(vReader("creditLimit"), 0)
                vReturnValue.vOnOrder = valDB(vReader("onOrder"), 0)
                vReturnValue.vMiniOrder = valDB(vReader("miniOrder"), 0)
                vReturnValue.vFreeFreight = valDB(vReader("freeFreight"), 0)
                vReturnValue.vFob = valDB(vReader("fob"), 0)
                vReturnValue.vLeafTime = valDB(vReader("leafTime"), 0)
                vReturnValue.vReviewPer = valDB(vReader("reviewPer"), 0)
                ' The day columns are numbered like the DayOfWeek enumeration, where Sunday is 0
                ' and Monday is 1, so autoPrintReoderbyDay0 fills the Sunday slot and
                ' autoPrintReoderbyDay1 to 6 fill Monday through Saturday.
                With vReturnValue
                    .vAutoPrintReOrderByDay(DayOfWeek.Monday) = (valDB(vReader("autoPrintReoderbyDay1"), 0) <> 0)
                    .vAutoPrintReOrderByDay(DayOfWeek.Tuesday) = (valDB(vReader("autoPrintReoderbyDay2"), 0) <> 0)
                    .vAutoPrintReOrderByDay(DayOfWeek.Wednesday) = (valDB(vReader("autoPrintReoderbyDay3"), 0) <> 0)
                    .vAutoPrintReOrderByDay(DayOfWeek.Thursday) = (valDB(vReader("autoPrintReoderbyDay4"), 0) <> 0)
                    .vAutoPrintReOrderByDay(DayOfWeek.Friday) = (valDB(vReader("autoPrintReoderbyDay5"), 0) <> 0)
                    .vAutoPrintReOrderByDay(DayOfWeek.Saturday) = (valDB(vReader("autoPrintReoderbyDay6"), 0) <> 0)
                    .vAutoPrintReOrderByDay(DayOfWeek.Sunday) = (valDB(vReader("autoPrintReoderbyDay0"), 0) <> 0)
                End With
            End While
            vReader.Close()
        Catch ex As Exception
            ' Discards any half-filled vendor so a failure returns the same blank object as a
            ' missing row.
            vReturnValue = New vendor
            displayError(ex, errorType.sql, True, "", True)
        Finally
            If vCurrState = ConnectionState.Closed Then
                vDBconn.Close()
            End If
        End Try

        Return vReturnValue
    End Function
    ''' <summary>
    ''' Returns True when at least one vendor row has exactly this ID; duplicates still give True.
    ''' No match, and any database error after it is reported, give False, because retValue starts
    ''' as False.
    ''' </summary>
    Public Function isExistVendor(initID As String) As Boolean
        Dim retValue As Boolean
        Dim vDBconn = DBfactory.CreateConnection
        vDBconn.ConnectionString = invConString
        Dim vDBcmd As DbCommand = vDBconn.CreateCommand
        Dim vReader As DbDataReader
        Dim vSQLStr As New StringBuilder
        Dim vReturnValue As New vendor
        vDBcmd.Connection = vDBconn
        vDBcmd.CommandType = CommandType.Text
        vSQLStr.Append("SELECT * FROM [inventoryPos].[dbo].[vendor] where ID = ?")

        vDBcmd.CommandText = vSQLStr.ToString
        cmdParameterAdd("@ID", DbType.String, initID, vDBcmd)
        Dim vCurrState As ConnectionState = vDBconn.State
        Try
            If vDBconn.State = ConnectionState.Closed Then
                vDBconn.Open()
            End If
            qualifyParameterDBCommand(vDBcmd)
            vReader = vDBcmd.ExecuteReader(CommandBehavior.Default)
            While vReader.Read
                retValue = True
            End While
            vReader.Close()
        Catch ex As Exception
            vReturnValue = New vendor
            displayError(ex, errorType.sql, True, "", True)
        Finally
            If vCurrState = ConnectionState.Closed Then
                vDBconn.Close()
            End If
        End Try

        Return retValue
    End Function
    ''' <summary>
    ''' Loads every vendor, optionally narrowed by initSqlClause, sorted by company name. The clause
    ''' text is placed verbatim between the table name and ORDER BY, so it must carry its own
    ''' keyword: " where active = 1" produces "SELECT * FROM ... [vendor]  where active = 1 order by
    ''' companyName ASC", and no parameters are bound for it. Unlike getVendor, this method does not
    ''' read the seven auto-print day columns, so those stay at whatever a new vendor holds.
    ''' </summary>
    Public Function getAllVendor(Optional initSqlClause As String = "") As List(Of vendor)
        Dim vDBconn = DBfactory.CreateConnection
        vDBconn.ConnectionString = invConString
        Dim vDBcmd As DbCommand = vDBconn.CreateCommand
        Dim vReader As DbDataReader
        Dim vSQLStr As New StringBuilder
        Dim vReturnValue As New vendor
        Dim retListValue As New List(Of vendor)
        vDBcmd.Connection = vDBconn
        vDBcmd.CommandType = CommandType.Text
        vSQLStr.Append("SELECT * FROM [inventoryPos].[dbo].[vendor] ")
        If initSqlClause <> "" Then
            vSQLStr.Append(initSqlClause)
        End If
        vSQLStr.Append(" order by companyName ASC")
        vDBcmd.CommandText = vSQLStr.ToString
        Dim vCurrState As ConnectionState = vDBconn.State
        Try
            If vDBconn.State = ConnectionState.Closed Then
                vDBconn.Open()
            End If

            qualifyParameterDBCommand(vDBcmd)

            vReader = vDBcmd.ExecuteReader(CommandBehavior.Default)
            While vReader.Read
                ' A new object per row is required; reusing one instance would make every list
                ' entry point to the last row.
                vReturnValue = New vendor
                vReturnValue.vID = vReader("ID").ToString
                vReturnValue.vAccountNo = vReader("accountNo").ToString
                vReturnValue.vCompanyName = vReader("companyName").ToString
                vReturnValue.vFirstName = vReader("firstName").ToString
                vReturnValue.vLastName = vReader("lastName").ToString
                vReturnValue.vAddress1 = vReader("address1").ToString
                vReturnValue.vAddress2 = vReader("address2").ToString
                vReturnValue.vCity = vReader("city").ToString
                vReturnValue.vState = vReader("state").ToString
                vReturnValue.vZipCode = vReader("zipCode").ToString
                vReturnValue.vWorkPhone = vReader("workPhone").ToString
                vReturnValue.vMobilePhone = vReader("mobilePhone").ToString
                vReturnValue.vFaxPhone = vReader("faxPhone").ToString
                vReturnValue.vEmail = vReader("email").ToString
                vReturnValue.vNote = vReader("note").ToString
                vReturnValue.vTerms = vReader("Terms").ToString
                vReturnValue.vDefShipVia = vReader("defShipVia").ToString
                vReturnValue.vSaleContact = vReader("saleContact").ToString
                vReturnValue.vCreditContact = vReader("creditContact").ToString
                vReturnValue.vCreditPhone = vReader("creditPhone").ToString
                vReturnValue.vWebSite = vReader("webSite").ToString
                vReturnValue.vBktPo = vReader("BktPo").ToString
                vReturnValue.vActive = (valDB(vReader("active"), 0) <> 0)
                vReturnValue.vTimeCreated = vReader("timeCreated")
                vReturnValue.vCreditLimit = valDB(vReader("creditLimit"), 0)
                vReturnValue.vOnOrder = valDB(vReader("onOrder"), 0)
                vReturnValue.vMiniOrder = valDB(vReader("miniOrder"), 0)
                vReturnValue.vFreeFreight = valDB(vReader("freeFreight"), 0)
                vReturnValue.vFob = valDB(vReader("fob"), 0)
                vReturnValue.vLeafTime = valDB(vReader("leafTime"), 0)
                vReturnValue.vReviewPer = valDB(vReader("reviewPer"), 0)
                retListValue.Add(vReturnValue)
            End While
            vReader.Close()
        Catch ex As Exception
            ' On error the partial list is replaced by an empty one, which a caller cannot tell
            ' from a table with no matching vendors.
            retListValue = New List(Of vendor)
            displayError(ex, errorType.sql, True, "", True)
        Finally
            If vCurrState = ConnectionState.Closed Then
                vDBconn.Close()
            End If
        End Try

        Return retListValue
    End Function
    ''' <summary>
    ''' Deletes the vendor with this ID and reports whether any row was removed. Zero affected rows
    ''' and any error both give False, and one or more rows give True.
    ''' </summary>
    Public Function deleteVendor(initID As String) As Boolean
        Dim retValue As Boolean
        Dim vSQLStr As New StringBuilder
        Dim vDBconn As DbConnection
        Dim vDBcmd As DbCommand
        Dim vResult As Integer
        retValue = False

        vDBconn = DBfactory.CreateConnection
        vDBconn.ConnectionString = invConString
        vDBcmd = vDBconn.CreateCommand
        vDBcmd.CommandType = CommandType.Text
        vDBcmd.Connection = vDBconn
        vSQLStr.AppendLine(" DELETE FROM [inventoryPos].[dbo].[vendor]")
        vSQLStr.AppendLine(" WHERE  [ID] = ?")
        cmdParameterAdd("@ID", DbType.String, initID, vDBcmd)

        vDBcmd.CommandText = vSQLStr.ToString
        Dim vCurrState As ConnectionState = vDBconn.State
        Try
            If vDBconn.State = ConnectionState.Closed Then
                vDBconn.Open()
            End If

            qualifyParameterDBCommand(vDBcmd)
            vResult = vDBcmd.ExecuteNonQuery

            If vResult = 0 Then
                retValue = False
            Else
                retValue = True
            End If
        Catch ex As Exception
            retValue = False
            displayError(ex, errorType.sql, True, "", True)
        Finally
            If vCurrState = ConnectionState.Closed Then
                vDBconn.Close()
            End If
        End Try
        Return retValue
    End Function
#End Region
#Region "VoidTransaction"
    ''' <summary>
    ''' Checks that a card transaction agrees with the stored order it belongs to. It clears
    ''' initCreditCardTran.vErrorMessage and then appends the reasons for any mismatch. vUpdated is
    ''' set True by a row that passes all checks and set False again by a later row that fails a
    ''' total check. An unknown orderID reads no rows and returns False with an empty message.
    ''' </summary>
    Public Function isMatchOrder(initOrderID As String, ByRef initCreditCardTran As creditCardTran) As Boolean

        Dim vDBconn = DBfactory.CreateConnection
        vDBconn.ConnectionString = trnConString
        Dim vDBcmd As DbCommand = vDBconn.CreateCommand
        Dim vReader As DbDataReader
        Dim vReturnValue As New order
        Dim vUpdated As Boolean = False

        vDBcmd.Connection = vDBconn
        vDBcmd.CommandType = CommandType.Text
        vDBcmd.CommandText = "SELECT orderID,[orderStatus],[total] FROM [transactionPos].[dbo].[order] WHERE [orderID] =  ? "
        cmdParameterAdd("@orderID", DbType.String, initOrderID, vDBcmd)
        ' The message is reset first so text from an earlier check on the same object does not
        ' carry over; the checks below only append to it.
        initCreditCardTran.vErrorMessage = ""
        Dim vCurrState As ConnectionState = vDBconn.State
        Try
            If vDBconn.State = ConnectionState.Closed Then
                vDBconn.Open()
            End If

            qualifyParameterDBCommand(vDBcmd)

            vReader = vDBcmd.ExecuteReader(CommandBehavior.Default)
            While vReader.Read
                ' A voided order is accepted only for a credit-void transaction. For any other
                ' type a message is added and the row is skipped without touching vUpdated. A
                ' credit void on a voided order still has to pass the total checks below.
                If vReader("orderStatus").ToString = "Void" Then
                    If initCreditCardTran.vTransactionType <> tranTypeCreditVoid Then
                        initCreditCardTran.vErrorMessage = initCreditCardTran.vErrorMessage & "The check is not match Order Status" _
                        & vbCrLf & "Please Check the Order." & vbCrLf & "Solution:Void Credit Card Transaction " & vbCrLf &
                      "if the check was void."
                        Continue While
                    End If
                End If
                ' Both sides are compared after myMathRound to 2 places. A negative order total
                ' allows only a credit return, and it matches when the card amount equals the
                ' absolute total; for example, a card amount of 25.00 against an order total of
                ' -25.00 passes. Any other transaction type on a negative total fails silently,
                ' with no message.
                If myMathRound(valDB(vReader("total"), 0), 2) < 0 Then
                    If initCreditCardTran.vTransactionType = tranTypeCreditReturn Then
                        If myMathRound(initCreditCardTran.vAmountTotal, 2) <> Math.Abs(myMathRound(valDB(vReader("total"), 0), 2)) Then
                            initCreditCardTran.vErrorMessage = initCreditCardTran.vErrorMessage & "Total was not Match" & vbCrLf
                            vUpdated = False
                            Continue While
                        End If
                    Else
                        vUpdated = False
                        Continue While
                    End If
                Else
                    ' A zero or positive total must equal the card amount exactly after rounding;
                    ' a card amount of 25.00 against an order total of 24.99 fails and appends
                    ' "Total was not Match". This branch applies to every transaction type,
                    ' returns included.
                    If myMathRound(initCreditCardTran.vAmountTotal, 2) <> myMathRound(valDB(vReader("total"), 0), 2) Then
                        initCreditCardTran.vErrorMessage = initCreditCardTran.vErrorMessage & "Total was not Match" & vbCrLf
                        vUpdated = False
                        Continue While
                    End If
                End If

                ' Reached only when no check above skipped the row.
                vUpdated = True

            End While
            vReader.Close()
        Catch ex As Exception
            ' Errors are reported but not rethrown, and vUpdated keeps whatever value it had when
            ' the failure happened.
            displayError(ex, errorType.sql, True, "", True)
        Finally
            If vCurrState = ConnectionState.Closed Then
                vDBconn.Close()
            End If
        End Try
        Return vUpdated
    End Function
#End Region
#Region "Appointment"
    ''' <summary>
    ''' Returns the appointments whose startTime falls in the range, earliest first. SQL BETWEEN
    ''' includes both ends, and only startTime is tested, so an appointment that starts before
    ''' initStarTime but runs into the range is left out. This method does not read mainGroupID,
    ''' indexA, storeID, lastUpdateTime or sychroTime, so those stay at their defaults on each item;
    ''' getAppointment reads them.
    ''' </summary>
    Public Function getListAppointment(initStarTime As Date, initStopTime As Date) As List(Of appointment)
        Dim vDBconn = DBfactory.CreateConnection
        vDBconn.ConnectionString = trnConString
        Dim vDBcmd As DbCommand = vDBconn.CreateCommand
        Dim vReader As DbDataReader
        Dim vSQLStr As New StringBuilder
        Dim vReturnValue As New appointment
        Dim retListValue As New List(Of appointment)
        vDBcmd.Connection = vDBconn
        vDBcmd.CommandType = CommandType.Text
        vSQLStr.Append("SELECT  *  FROM [transactionPos].[dbo].[appointment] where startTime between ? and ? order by startTime ASC")
        vDBcmd.CommandText = vSQLStr.ToString
        ' The two ? placeholders appear start first and stop second, and the parameters are added
        ' in that same order.
        cmdParameterAdd("@startTime", DbType.DateTime, initStarTime, vDBcmd)
        cmdParameterAdd("@endTime", DbType.DateTime, initStopTime, vDBcmd)
        Dim vCurrState As ConnectionState = vDBconn.State
        Try
            If vDBconn.State = ConnectionState.Closed Then
                vDBconn.Open()
            End If

            qualifyParameterDBCommand(vDBcmd)

            vReader = vDBcmd.ExecuteReader(CommandBehavior.Default)
            While vReader.Read
                vReturnValue = New appointment

                vReturnValue.vID = vReader("ID").ToString
                vReturnValue.vStartTime = vReader("startTime")
                vReturnValue.vEndTime = vReader("endTime")
                vReturnValue.vEmployeeID = vReader("employeeID").ToString
                vReturnValue.vNotes = vReader("notes").ToString
                vReturnValue.vSubject = vReader("subject").ToString
                vReturnValue.vType = vReader("type").ToString
                vReturnValue.vStatus = vReader("status").ToString
                vReturnValue.vCustomerID = vReader("customerID").ToString
                vReturnValue.vXmlNote = vReader("xmlNote").ToString
                vReturnValue.vPhoneNo = vReader("phoneNo").ToString
                vReturnValue.vFirstName = vReader("firstName").ToString
                vReturnValue.vLastName = vReader("lastName").ToString
                vReturnValue.vEmail = vReader("email").ToString
                vReturnValue.vNotificationStatus = CInt(valDB(vReader("notificationStatus"), 0))
                vReturnValue.vAutoNote = vReader("autoNote").ToString
                vReturnValue.vNumOfEmployee = CInt(valDB(vReader("numOfEmployee"), 0))
                vReturnValue.vIsManuallySetTime = (valDB(vReader("isManuallySetTime"), 0) <> 0)
                retListValue.Add(vReturnValue)
            End While
            vReader.Close()
        Catch ex As Exception
            ' Any failure returns an empty list, not a partial one.
            retListValue = New List(Of appointment)
            displayError(ex, errorType.sql, True, "", True)
        Finally
            If vCurrState = ConnectionState.Closed Then
                vDBconn.Close()
            End If
        End Try

        Return retListValue
    End Function
    ''' <summary>
    ''' Resolves an appointment ID to its whole group: the main appointment, with its sub
    ''' appointments of index 2 and 3 placed in vListAppointment slots 0 and 1. An appointment whose
    ''' mainGroupID is empty is returned as read, without the sub appointment lookups.
    ''' </summary>
    Public Function getMainAndSubAppointmet(initID As String, Optional initShowMsg As Boolean = True) As appointment
        Dim returnValue As appointment
        returnValue = getAppointment(initID, initShowMsg)
        If returnValue.vMainGroupID = "" Then
            Return returnValue
        End If
        ' A main appointment is the one whose mainGroupID equals its own ID. When initID names a
        ' sub appointment, the main one is fetched instead, and both its ID and its mainGroupID
        ' must equal the group ID, so passing either a main or a sub ID yields the same group.
        If returnValue.vMainGroupID <> returnValue.vID Then
            returnValue = getAppointment(returnValue.vMainGroupID, initShowMsg, returnValue.vMainGroupID)
        End If
        ' If the main row is missing or does not match, getAppointment returns a blank appointment
        ' and the sub lookups are skipped.
        If returnValue.vID = "" Then Return returnValue
        ' Writes slots 0 and 1 directly, so vListAppointment must already have at least two slots.
        ' A missing sub appointment fills its slot with a blank subAppointment rather than leaving
        ' it empty.
        returnValue.vListAppointment(0) = getSubAppointment(initShowMsg, returnValue.vMainGroupID, 2)
        returnValue.vListAppointment(1) = getSubAppointment(initShowMsg, returnValue.vMainGroupID, 3)
        Return returnValue
    End Function
    ''' <summary>
    ''' Reads the appointment rows of one group, optionally narrowed to one indexA. With the default
    ''' empty initMainGroupID it matches rows whose mainGroupID is an empty string, and with the
    ''' default index of -1 no index filter is added. Each row replaces the previous result, so when
    ''' several rows match only the last one read is returned; no match or an error gives a blank
    ''' subAppointment.
    ''' </summary>
    Public Function getSubAppointment(Optional initShowMsg As Boolean = True, Optional initMainGroupID As String = "", Optional initIndex As Integer = -1) As subAppointment
        Dim vDBconn = DBfactory.CreateConnection
        vDBconn.ConnectionString = trnConString
        Dim vDBcmd As DbCommand = vDBconn.CreateCommand
        Dim vReader As DbDataReader
        Dim vSQLStr As New StringBuilder
        Dim vReturnValue As New subAppointment
        vDBcmd.Connection = vDBconn
        vDBcmd.CommandType = CommandType.Text
        vSQLStr.Append("SELECT  *  FROM [transactionPos].[dbo].[appointment] where mainGroupID = ?")
        ' The group parameter is added before the optional index so the parameters follow the
        ' order of the ? placeholders in the text.
        cmdParameterAdd("@ID", DbType.String, initMainGroupID, vDBcmd)
        If initIndex <> -1 Then
            vSQLStr.Append(" and indexA = ?")
            cmdParameterAdd("@indexA", DbType.Int32, initIndex, vDBcmd)
        End If
        vDBcmd.CommandText = vSQLStr.ToString
        Dim vCurrState As ConnectionState = vDBconn.State
        Try
            If vDBconn.State = ConnectionState.Closed Then
                vDBconn.Open()
            End If

            qualifyParameterDBCommand(vDBcmd)

            vReader = vDBcmd.ExecuteReader(CommandBehavior.Default)
            While vReader.Read
                vReturnValue = New subAppointment
                With vReturnValue
                    .vID = vReader("ID").ToString
                    .vStartTime = vReader("startTime")
                    .vEndTime = vReader("endTime")
                    .vEmployeeID = vReader("employeeID").ToString
                    .vNotes = vReader("notes").ToString
                    .vSubject = vReader("subject").ToString
                    .vType = vReader("type").ToString
                    .vStatus = vReader("status").ToString
                    .vCustomerID = vReader("customerID").ToString
                    .vXmlNote = vReader("xmlNote").ToString
                    .vPhoneNo = vReader("phoneNo").ToString
                    .vFirstName = vReader("firstName").ToString
                    .vLastName = vReader("lastName").ToString
                    .vEmail = vReader("email").ToString
                    .vNotificationStatus = CInt(valDB(vReader("notificationStatus"), 0))
                    .vMainGroupID = vReader("mainGroupID").ToString
                    .vIndex = CInt(valDB(vReader("indexA"), 0))
                    .vAutoNote = vReader("autoNote").ToString
                    .vNumOfEmployee = CInt(valDB(vReader("numOfEmployee"), 0))
                    .vIsManuallySetTime = (valDB(vReader("isManuallySetTime"), 0) <> 0)
                    .vStoreID = vReader("storeID").ToString
                    ' Each of these two columns is read in its own Try, so a failure on either one
                    ' leaves only that field at its default. It does not discard the row or
                    ' trigger the outer error handler.
                    Try
                        .vLastUpdateTime = vReader("lastUpdateTime")
                    Catch ex As Exception

                    End Try
                    Try
                        .vSychroTime = vReader("sychroTime")
                    Catch ex As Exception

                    End Try
                End With

            End While
            vReader.Close()
        Catch ex As Exception
            vReturnValue = New subAppointment
            ' Unlike the vendor methods, which pass True, this passes the caller's initShowMsg to
            ' displayError.
            displayError(ex, errorType.sql, initShowMsg, "", True)
        Finally
            If vCurrState = ConnectionState.Closed Then
                vDBconn.Close()
            End If
        End Try

        Return vReturnValue
    End Function
    ''' <summary>
    ''' Reads one appointment by ID. Optional conditions require the row's mainGroupID to equal
    ''' initMainGroupID and its indexA to equal initIndex; an empty string or -1 leaves that
    ''' condition out. No match or an error gives a blank appointment, and with several matches the
    ''' last one read wins.
    ''' </summary>
    Public Function getAppointment(initID As String, Optional initShowMsg As Boolean = True, Optional initMainGroupID As String = "", Optional initIndex As Integer = -1) As appointment
        Dim vDBconn = DBfactory.CreateConnection
        vDBconn.ConnectionString = trnConString
        Dim vDBcmd As DbCommand = vDBconn.CreateCommand
        Dim vReader As DbDataReader
        Dim vSQLStr As New StringBuilder
        Dim vReturnValue As New appointment
        vDBcmd.Connection = vDBconn
        vDBcmd.CommandType = CommandType.Text
        vSQLStr.Append("SELECT  *  FROM [transactionPos].[dbo].[appointment] where ID = ?")
        cmdParameterAdd("@ID", DbType.String, initID, vDBcmd)
        ' Placeholders are appended in the order ID, group, index. Each parameter is added right
        ' after its placeholder, so the two stay in step for any combination of the optional
        ' filters.
        If initMainGroupID <> "" Then
            vSQLStr.Append(" and mainGroupID = ?")
            cmdParameterAdd("@ID1", DbType.String, initMainGroupID, vDBcmd)
        End If
        If initIndex <> -1 Then
            vSQLStr.Append(" and indexA = ?")
            cmdParameterAdd("@index", DbType.Int32, initIndex, vDBcmd)
        End If
        vDBcmd.CommandText = vSQLStr.ToString
        Dim vCurrState As ConnectionState = vDBconn.State
        Try
            If vDBconn.State = ConnectionState.Closed Then
                vDBconn.Open()
            End If

            qualifyParameterDBCommand(vDBcmd)

            vReader = vDBcmd.ExecuteReader(CommandBehavior.Default)
            While vReader.Read
                vReturnValue = New appointment
                With vReturnValue
                    .vID = vReader("ID").ToString
                    .vStartTime = vReader("startTime")
                    .vEndTime = vReader("endTime")
                    .vEmployeeID = vReader("employeeID").ToString
                    .vNotes = vReader("notes").ToString
                    .vSubject = vReader("subject").ToString
                    .vType = vReader("type").ToString
                    .vStatus = vReader("status").ToString
                    .vCustomerID = vReader("customerID").ToString
                    .vXmlNote = vReader("xmlNote").ToString
                    .vPhoneNo = vReader("phoneNo").ToString
                    .vFirstName = vReader("firstName").ToString
                    .vLastName = vReader("lastName").ToString
                    .vEmail = vReader("email").ToString
                    .vNotificationStatus = CInt(valDB(vReader("notificationStatus"), 0))
                    .vMainGroupID = vReader("mainGroupID").ToString
                    .vIndex = CInt(valDB(vReader("indexA"), 0))
                    .vAutoNote = vReader("autoNote").ToString
                    .vNumOfEmployee = CInt(valDB(vReader("numOfEmployee"), 0))
                    .vIsManuallySetTime = (valDB(vReader("isManuallySetTime"), 0) <> 0)
                    .vStoreID = vReader("storeID").ToString
                    Try
                        .vLastUpdateTime = vReader("lastUpdateTime")
                    Catch ex As Exception

                    End Try
                    Try
                        .vSychroTime = vReader("sychroTime")
                    Catch ex As Exception

                    End Try
                End With

            End While
            vReader.Close()
        Catch ex As Exception
            vReturnValue = New appointment
            displayError(ex, errorType.sql, initShowMsg, "", True)
        Finally
            If vCurrState = ConnectionState.Closed Then
                vDBconn.Close()
            End If
        End Try

        Return vReturnValue
    End Function
    ''' <summary>
    ''' Deletes an appointment and every row grouped under it in one transaction: first the row
    ''' whose ID is initID, then all rows whose mainGroupID is initID. Either both deletes commit or
    ''' both are rolled back. It returns True after a commit even when no rows matched, and False
    ''' after a rollback. Passing a sub appointment's ID removes only that row plus any rows that
    ''' name it as their group.
    ''' </summary>
    Public Function deleteMainAndSubAppointment(initID As String) As Boolean
        Dim vDBconn = DBfactory.CreateConnection
        vDBconn.ConnectionString = trnConString
        Dim vDBcmd As DbCommand = vDBconn.CreateCommand
        Dim retValue As Boolean
        Dim vtrn As DbTransaction
        Dim vSQLStr As New StringBuilder
        vDBcmd.Connection = vDBconn
        vDBcmd.CommandType = CommandType.Text
        ' A CommandTimeout of 0 means the deletes wait without a time limit.
        vDBcmd.CommandTimeout = 0
        Dim vCurrState As ConnectionState = vDBconn.State
        ' The connection is opened and the transaction begun outside the Try, so a failure here is
        ' not caught or reported by this method and reaches the caller as an exception.
        If vDBconn.State = ConnectionState.Closed Then
            vDBconn.Open()
        End If
        vtrn = vDBconn.BeginTransaction
        vDBcmd.Transaction = vtrn
        Try
            ' Parameters are cleared before each statement so the one bound value lines up with
            ' the single ? in the statement that follows. The same command object and transaction
            ' are reused for both deletes.
            vDBcmd.Parameters.Clear()
            vSQLStr = New StringBuilder
            vSQLStr.AppendLine("DELETE FROM [transactionPos].[dbo].[appointment]  WHERE ID = ?")
            cmdParameterAdd("@ID", DbType.String, initID, vDBcmd)
            vDBcmd.CommandText = vSQLStr.ToString
            qualifyParameterDBCommand(vDBcmd)
            vDBcmd.ExecuteNonQuery()


            vDBcmd.Parameters.Clear()
            vSQLStr = New StringBuilder
            ' This removes the remaining group members; the main row, whose mainGroupID is its own
            ' ID, was already removed by the first delete.
            vSQLStr.AppendLine("DELETE FROM [transactionPos].[dbo].[appointment]  WHERE mainGroupID = ?")
            cmdParameterAdd("@mainGroupID", DbType.String, initID, vDBcmd)
            vDBcmd.CommandText = vSQLStr.ToString
            qualifyParameterDBCommand(vDBcmd)
            vDBcmd.ExecuteNonQuery()

            vtrn.Commit()
            retValue = True
        Catch ex As Exception
            ' Rollback undoes the first delete if the second one fails, so this method never
            ' leaves a group with its main row removed but its members kept.
            vtrn.Rollback()
            retValue = False
            displayError(ex, errorType.sql, True, "", True)
        Finally
            If vCurrState = ConnectionState.Closed Then
                vDBconn.Close()
            End If
        End Try

        Return retValue
    End Function
#End Region
End Class

' Reads and writes records for the dbService partial class: ingredient links from the inventory
' connection, restaurant table layout rows from the restaurant connection, and language rows from
' the language connection. It also bulk-imports tables, employees and gift cards from an Excel
' workbook, or for gift cards a dBASE file, through a Jet connection string. Each method creates
' its own connection from DBfactory, sets the command text and any positional "?" parameters,
' opens the connection only if it was closed, calls qualifyParameterDBCommand, then reads or
' executes. Finally closes the connection only when it was closed at the start. Errors go to
' displayError; readers then return an empty list or a new default object, and imports return a
' text summary of counts plus the rows that failed.
Imports System.Data
Imports System.Data.Common
Imports System.Text

Partial Public Class dbService

    ''' <summary>
    ''' Returns every allIngredientForInv row whose storeID equals initStoreID, one itemIngredient
    ''' per row. On any error it returns an empty list instead of the rows read so far.
    ''' </summary>
    Public Function getAllItemRelateIngredientByStoreID(initStoreID As String) As List(Of itemIngredient)
        Dim _con As DbConnection
        Dim _cmd As DbCommand
        Dim _datareader As DbDataReader

        _con = DBfactory.CreateConnection()
        _con.ConnectionString = invConString

        _cmd = _con.CreateCommand
        _cmd.CommandType = CommandType.Text
        _cmd.Connection = _con
        ' Only this method raises the timeout, to 360 seconds; the other commands in this class
        ' keep the provider default.
        _cmd.CommandTimeout = 360
        Dim vTmp As New itemIngredient
        Dim myList As New List(Of itemIngredient)
        Dim sb As New StringBuilder

        sb.Append("SELECT * FROM [allIngredientForInv]")
        ' The "?" placeholder is filled by position, so parameters must be added in the same order
        ' as the placeholders; the "@storeID" name does not do the binding.
        sb.Append("  where storeID = ? ")
        cmdParameterAdd("@storeID", DbType.String, initStoreID, _cmd)

        _cmd.CommandText = sb.ToString

        ' The state is captured before opening so that Finally closes only a connection this
        ' method opened. A freshly created connection starts closed, so in practice it is always
        ' closed again.
        Dim _olddbcnstate As ConnectionState = _con.State
        Try
            If _con.State = ConnectionState.Closed Then
                _con.Open()
            End If

            ' Runs only after the text and parameters are final and the connection is open, the
            ' same order every method here uses.
            qualifyParameterDBCommand(_cmd)

            _datareader = _cmd.ExecuteReader(CommandBehavior.Default)
            Do While _datareader.Read
                vTmp = New itemIngredient
                With vTmp
                    .vID = _datareader("ID").ToString
                    .vItemID = _datareader("itemID").ToString
                    .vIngredientItemID = _datareader("ingredientItemID").ToString
                    .vType = valDB(_datareader("type"), 0)
                    .vSize = valDB(_datareader("size"), 0)
                    .vQuantity = valDB(_datareader("quantity"), 0)
                    .vStoreID = _datareader("storeID").ToString
                    ' Read in its own Try so a null or non-date lastUpdateTime leaves the field at
                    ' its default without dropping the rest of the row.
                    Try
                        .vLastUpdateTime = _datareader("lastUpdateTime")
                    Catch ex As Exception

                    End Try
                End With
                myList.Add(vTmp)
            Loop
            _datareader.Close()
        Catch ex As Exception
            ' Throws away any partly filled list, so callers get either every row or none.
            myList = New List(Of itemIngredient)
            displayError(ex, errorType.sql, True)
        Finally
            If _olddbcnstate = ConnectionState.Closed Then
                _con.Close()
            End If
        End Try

        Return myList
    End Function
    ''' <summary>
    ''' Looks up one tableLayout row by ID. Each row read overwrites vTmp, so if several rows
    ''' matched the last one wins, and if none match a new default table is returned.
    ''' </summary>
    Public Function getSingleTable(ByVal initID As String) As table
        Dim _con As DbConnection
        Dim _cmd As DbCommand
        Dim _datareader As DbDataReader
        Dim sb As New StringBuilder

        Dim vTmp As New table

        _con = DBfactory.CreateConnection()
        _con.ConnectionString = rstConString

        _cmd = _con.CreateCommand
        _cmd.CommandType = CommandType.Text
        _cmd.Connection = _con
        Dim myList As New List(Of table)

        ' Named with database and schema, unlike the unqualified view in the first method, so it
        ' reaches the right table whatever the connection's default database is.
        sb.Append("SELECT * FROM [restaurantPos].[dbo].[tableLayout] where ID = ? ")
        cmdParameterAdd("@ID", DbType.String, initID, _cmd)

        _cmd.CommandText = sb.ToString

        Dim _olddbcnstate As ConnectionState = _con.State
        Try
            If _con.State = ConnectionState.Closed Then
                _con.Open()
            End If

            qualifyParameterDBCommand(_cmd)

            _datareader = _cmd.ExecuteReader(CommandBehavior.Default)

            Do While _datareader.Read
                vTmp = New table
                vTmp.vID = _datareader("ID").ToString
                vTmp.vName = _datareader("name").ToString
                vTmp.vSection = _datareader("section").ToString
                vTmp.vRoom = _datareader("room").ToString
                vTmp.vNumSeats = valDB(_datareader("numSeat"), 0)
                vTmp.vFloor = _datareader("floor").ToString
                vTmp.vPositionTop = valDB(_datareader("positionTop"), 0)
                vTmp.vPositionLeft = valDB(_datareader("positionLeft"), 0)
                vTmp.vWidth = valDB(_datareader("width"), 0)
                vTmp.vHeight = valDB(_datareader("height"), 0)
                vTmp.vImagePath = _datareader("imagePath").ToString
                vTmp.vFontSize = valDB(_datareader("fontSize"), 0)
                vTmp.vType = valDB(_datareader("type"), 0)
                vTmp.vTableGroup = _datareader("tableGroup").ToString
                ' The hide column is compared as a number: 0, or the valDB fallback of 0, gives
                ' False; any other value, for example 1 or 2, gives True.
                vTmp.vHide = IIf(valDB(_datareader("hide"), 0) = 0, False, True)
                vTmp.vSubSection = _datareader("subSection").ToString
                vTmp.vOrderType = _datareader("orderType").ToString
                vTmp.vShape = valDB(_datareader("shape"), 0)
            Loop
            _datareader.Close()
        Catch ex As Exception
            ' A failure part way through a row returns a fresh table rather than a half-filled
            ' one.
            vTmp = New table
            displayError(ex, errorType.sql, True)
        Finally
            If _olddbcnstate = ConnectionState.Closed Then
                _con.Close()
            End If
        End Try

        Return vTmp
    End Function
    ''' <summary>
    ''' Writes every editable column of the tableLayout row whose ID is initTable.vID. Returns True
    ''' only when exactly one row changed; a missing ID (0 rows) or a duplicate ID (2 or more) gives
    ''' False.
    ''' </summary>
    Public Function updateSingleTable(initTable As table) As Boolean

        Dim _con As DbConnection
        Dim _cmd As DbCommand
        Dim sb As New StringBuilder

        _con = DBfactory.CreateConnection()
        _con.ConnectionString = rstConString

        _cmd = _con.CreateCommand
        _cmd.CommandType = CommandType.Text
        _cmd.Connection = _con

        ' The SET list and the WHERE below must stay in the same order as the cmdParameterAdd
        ' calls, with ID added last; to add a column, insert both the SET line and its parameter
        ' at the same position.
        sb.AppendLine(" UPDATE [restaurantPos].[dbo].[tableLayout]")
        sb.AppendLine(" SET [name] = ?")
        sb.AppendLine(" ,[section] = ?")
        sb.AppendLine(" ,[room] = ?")
        sb.AppendLine(" ,[numSeat] = ?")
        sb.AppendLine(" ,[floor] = ?")
        sb.AppendLine(" ,[positionTop] = ?")
        sb.AppendLine(" ,[positionLeft] = ?")
        sb.AppendLine(" ,[width] = ?")
        sb.AppendLine(" ,[height] = ?")
        sb.AppendLine(" ,[imagePath] = ?")
        sb.AppendLine(" ,[fontSize] = ?")
        sb.AppendLine(" ,[type] = ?")
        sb.AppendLine(" ,[tableGroup] = ?")
        sb.AppendLine(" ,[hide] = ?")
        sb.AppendLine(" ,[subSection] = ?")
        sb.AppendLine(" ,[orderType] = ?")
        sb.AppendLine(" ,[shape] = ?")

        sb.Append(" WHERE [ID] = ?")
        With initTable
            cmdParameterAdd("@name", DbType.String, .vName, _cmd)
            cmdParameterAdd("@section", DbType.String, .vSection, _cmd)
            cmdParameterAdd("@room", DbType.String, .vRoom, _cmd)
            cmdParameterAdd("@numSeat", DbType.Int32, .vNumSeats, _cmd)
            cmdParameterAdd("@floor", DbType.String, .vFloor, _cmd)
            cmdParameterAdd("@positionTop", DbType.Double, .vPositionTop, _cmd)
            cmdParameterAdd("@positionLeft", DbType.Double, .vPositionLeft, _cmd)
            cmdParameterAdd("@width", DbType.Double, .vWidth, _cmd)
            cmdParameterAdd("@height", DbType.Double, .vHeight, _cmd)
            cmdParameterAdd("@imagePath", DbType.String, .vImagePath, _cmd)
            cmdParameterAdd("@fontSize", DbType.Int32, .vFontSize, _cmd)
            cmdParameterAdd("@type", DbType.Int32, .vType, _cmd)
            cmdParameterAdd("@tableGroup", DbType.String, .vTableGroup, _cmd)
            ' hide is written as a Boolean but read back by numeric comparison in getSingleTable,
            ' so the stored value must compare as nonzero for True.
            cmdParameterAdd("@hide", DbType.Boolean, .vHide, _cmd)
            cmdParameterAdd("@subSection", DbType.String, .vSubSection, _cmd)
            cmdParameterAdd("@orderType", DbType.String, .vOrderType, _cmd)
            cmdParameterAdd("@shape", DbType.Int32, .vShape, _cmd)

            cmdParameterAdd("@ID", DbType.String, .vID, _cmd)


        End With

        _cmd.CommandText = sb.ToString

        Dim _olddbcnstate As ConnectionState = _con.State
        Try
            If _con.State = ConnectionState.Closed Then
                _con.Open()
            End If

            qualifyParameterDBCommand(_cmd)


            Dim iReturn As Integer = _cmd.ExecuteNonQuery
            If iReturn <> 1 Then
                Return False
            Else
                Return True
            End If
        Catch ex As Exception
            ' The Catch has no Return, so after displayError the function reaches End Function and
            ' yields the Boolean default, False.
            displayError(ex, errorType.sql, True)
        Finally
            If _olddbcnstate = ConnectionState.Closed Then
                _con.Close()
            End If
        End Try
    End Function
    ''' <summary>
    ''' Runs importTableSectionFromTableTemplate on the same file first, then reads the "table"
    ''' worksheet and inserts one table per row with a nonblank ID through addNewTableDB. The
    ''' summary string returned reports tried, successful and failed counts plus one
    ''' "ID|name|section" line per failed insert.
    ''' </summary>
    Public Function importTableFromTemplate(initfileName As String) As String
        Dim _con As DbConnection
        Dim _cmd As DbCommand
        Dim _datareader As DbDataReader
        Dim sErr As String = "Error List:" & vbCrLf
        ' Excel 8.0 in Extended Properties opens the workbook as a database, so each worksheet is
        ' queried as a table named [sheetname$].
        Dim sconString As String = "Provider=Microsoft.Jet.Db.4.0;data source=" & initfileName _
                                            & ";Extended Properties=Excel 8.0;"
        Call importTableSectionFromTableTemplate(initfileName)
        _con = DBfactory.CreateConnection()
        _con.ConnectionString = sconString

        _cmd = _con.CreateCommand
        _cmd.CommandType = CommandType.Text
        _cmd.Connection = _con
        Dim iTotalLine As Integer = 0
        Dim iErrLine As Integer = 0
        Dim iSuccessLine As Integer = 0
        ' Selects the whole worksheet named "table"; its header row supplies the column names read
        ' below.
        _cmd.CommandText = "SELECT * FROM [table$]"
        Dim _olddbcnstate As ConnectionState = _con.State
        Try
            If _con.State = ConnectionState.Closed Then
                _con.Open()
            End If

            qualifyParameterDBCommand(_cmd)

            _datareader = _cmd.ExecuteReader(CommandBehavior.Default)
            Do While _datareader.Read
                Dim vTmp As New table
                vTmp.vID = _datareader("ID").ToString
                vTmp.vName = _datareader("name").ToString
                vTmp.vSection = _datareader("section").ToString

                vTmp.vPositionTop = valDB(_datareader("positionTop"), 0)
                vTmp.vPositionLeft = valDB(_datareader("positionLeft"), 0)
                vTmp.vNumSeats = valDB(_datareader("numSeat"), 0)
                vTmp.vOrderType = _datareader("orderType").ToString
                ' Size, font size, shape and type are not read from the sheet; every imported
                ' table gets 100 by 100, font 12, shape 1 and type 0.
                vTmp.vWidth = 100
                vTmp.vHeight = 100
                vTmp.vFontSize = 12
                vTmp.vTableGroup = valDB(_datareader("tableGroup"), 0)
                vTmp.vShape = 1
                vTmp.vType = 0
                ' Rows with a blank ID, such as empty rows at the end of the sheet, are skipped
                ' and not counted in any total.
                If vTmp.vID <> "" Then
                    iTotalLine += 1
                    If addNewTableDB(vTmp) = False Then
                        iErrLine += 1
                        sErr &= vTmp.vID & "|" & vTmp.vName & "|" & vTmp.vSection & vbCrLf
                    Else
                        iSuccessLine += 1
                    End If
                End If
            Loop
            _datareader.Close()

        Catch ex As Exception
            ' An error opening or reading the workbook ends the loop, but the counts reached so
            ' far are still reported because the summary is built after the Try.
            displayError(ex, errorType.sql, True)
        Finally
            If _olddbcnstate = ConnectionState.Closed Then
                _con.Close()
            End If
        End Try

        ' For example, 5 rows with IDs and 1 failed insert give "Total Try Import: 5", "Succes
        ' Import:4", "Error Import: 1", then "Error List:" and the failed row's line.
        sErr = "Total Try Import: " & iTotalLine & vbCrLf & _
            "Succes Import:" & iSuccessLine & vbCrLf & _
            "Error Import: " & iErrLine & vbCrLf & sErr
        Return sErr
    End Function
    ''' <summary>
    ''' Reads the "employee" worksheet into userInfo records and inserts each through
    ''' addNewUserInfo, returning the same style of count summary as the table import.
    ''' </summary>
    Public Function importEmployeeFromTemplate(initfileName As String) As String
        Dim _con As DbConnection
        Dim _cmd As DbCommand
        Dim _datareader As DbDataReader
        Dim sErr As String = "Error List:" & vbCrLf
        Dim sconString As String = "Provider=Microsoft.Jet.Db.4.0;data source=" & initfileName _
                                            & ";Extended Properties=Excel 8.0;"
        Call importTableSectionFromTableTemplate(initfileName)
        _con = DBfactory.CreateConnection()
        _con.ConnectionString = sconString

        _cmd = _con.CreateCommand
        _cmd.CommandType = CommandType.Text
        _cmd.Connection = _con
        Dim iTotalLine As Integer = 0
        Dim iErrLine As Integer = 0
        Dim iSuccessLine As Integer = 0
        _cmd.CommandText = "SELECT * FROM [employee$]"
        Dim _olddbcnstate As ConnectionState = _con.State
        Try
            If _con.State = ConnectionState.Closed Then
                _con.Open()
            End If

            qualifyParameterDBCommand(_cmd)

            _datareader = _cmd.ExecuteReader(CommandBehavior.Default)
            Do While _datareader.Read
                Dim vTmp As New userInfo
                With vTmp
                    ' The ID is not taken from the sheet; each row gets a new value from
                    ' buildNewID.
                    .vID = buildNewID("e")
                    ' The login ID is stored only in its encrypted form from mySecurity.Encrypt;
                    ' the sheet holds it in plain text.
                    .vLoginID = mySecurity.Encrypt(_datareader("loginID").ToString)
                    .vFirstName = _datareader("firstName").ToString
                    .vLastName = _datareader("lastName").ToString
                    .vPhoneNo = _datareader("phoneNo").ToString
                    .vHourRate = valDB(_datareader("hourRate"), 0)
                    .vOverTimeHourRate = valDB(_datareader("OT"), 0)
                    .vJobTitle = _datareader("jobTitle").ToString
                    ' Case-insensitive substring match, checked in order: "Assistant Manager" gets
                    ' manager privileges, "Manager/Cashier" also gets manager because that test
                    ' comes first, and any other title, including blank, gets waiter privileges.
                    If vTmp.vJobTitle.ToLower.Contains("Manager".ToLower) Then
                        takeOrderFunction.setManagerPrivilege(vTmp)
                    ElseIf vTmp.vJobTitle.ToLower.Contains("Cashier".ToLower) Then
                        takeOrderFunction.setCashierPrivilege(vTmp)
                    Else
                        takeOrderFunction.setWaiterPrivilege(vTmp)
                    End If
                End With

                If vTmp.vID <> "" Then
                    iTotalLine += 1
                    If addNewUserInfo(vTmp) = False Then
                        iErrLine += 1
                        sErr &= vTmp.vID & "|" & vTmp.vFirstName & "|" & vTmp.vLastName & vbCrLf
                    Else
                        iSuccessLine += 1
                    End If
                End If
            Loop
            _datareader.Close()

        Catch ex As Exception
            displayError(ex, errorType.sql, True)
        Finally
            If _olddbcnstate = ConnectionState.Closed Then
                _con.Close()
            End If
        End Try

        sErr = "Total Try Import: " & iTotalLine & vbCrLf & _
            "Succes Import:" & iSuccessLine & vbCrLf & _
            "Error Import: " & iErrLine & vbCrLf & sErr
        Return sErr
    End Function

    ''' <summary>
    ''' Imports gift cards from the "giftCard" worksheet or, when the path contains ".dbf", from
    ''' that dBASE file. Each card gets a matching giftCardTran, and cards whose ID already exists
    ''' are reported and skipped rather than overwritten. The per-row Try means one bad row is
    ''' counted as an error without stopping the import.
    ''' </summary>
    Public Function importGiftCardTemplateToCustomerDB(initfileName As String) As String
        Dim _con As DbConnection
        Dim _cmd As DbCommand
        Dim _datareader As DbDataReader
        Dim sErr As String = "Error List:" & vbCrLf
        Dim sconString As String = "Provider=Microsoft.Jet.Db.4.0;data source=" & initfileName _
                                            & ";Extended Properties=Excel 8.0;"
        Dim sPath As String = ""
        Dim sTableName As String = ""
        Dim isdBaseDB As Boolean = False
        ' The test is case-sensitive and matches ".dbf" anywhere in the path.
        If initfileName.Contains(".dbf") = True Then
            ' Jet's dBASE driver treats the folder as the database and the file name as the table.
            ' For "C:\data\cards.dbf" (17 characters) the path is "C:\data" (7), and the table
            ' name starts at index 8 with length 17 - 7 - 5 = 5, "cards"; the 5 covers the
            ' backslash and ".dbf". This needs at least one backslash in the path.
            sPath = initfileName.Substring(0, initfileName.LastIndexOf("\"))
            sTableName = initfileName.Substring(initfileName.LastIndexOf("\") + 1, initfileName.Length - sPath.Length - 5)
            sconString = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & sPath & _
                                 ";Extended Properties=dBASE IV;"
            isdBaseDB = True
        End If
        _con = DBfactory.CreateConnection()
        _con.ConnectionString = sconString

        _cmd = _con.CreateCommand
        _cmd.CommandType = CommandType.Text
        _cmd.Connection = _con
        Dim iTotalLine As Long = 0
        Dim iErrLine As Long = 0
        Dim iSuccessLine As Long = 0
        Dim vGiftCard As New giftCard
        Dim vGiftCardTran As New giftCardTran
        If isdBaseDB = True Then
            ' Any "]" in the file name is doubled so the name stays a single bracketed identifier.
            _cmd.CommandText = "SELECT * FROM [" & sTableName.Replace("]", "]]") & "]"
        Else
            _cmd.CommandText = "SELECT * FROM [giftCard$]"
        End If

        Dim _olddbcnstate As ConnectionState = _con.State
        Try
            If _con.State = ConnectionState.Closed Then
                _con.Open()
            End If

            qualifyParameterDBCommand(_cmd)

            _datareader = _cmd.ExecuteReader(CommandBehavior.Default)
            Do While _datareader.Read
                Try
                    vGiftCard = New giftCard
                    With vGiftCard
                        ' "#" characters are removed before getCardIDFormat normalises the card
                        ' number.
                        .vID = getCardIDFormat(_datareader("ID").ToString.Replace("#", ""))
                        .vIssueByID = _datareader("issueByID").ToString
                        .vPurchaseAmount = valDB(_datareader("purchaseAmount"), 0)
                        .vBalance = valDB(_datareader("balance"), 0)
                        .vLastBalance = valDB(_datareader("lastBalance"), 0)
                        .vTerminal = rstTerminalInfo.vTerminalNo
                        .vStoreID = restaurant.vStoreID
                        .vIssueByName = _datareader("issueByName").ToString
                        .vIssueByID = _datareader("issueByID").ToString
                        ' This overwrites the store ID set above, so the card keeps the sheet's
                        ' storeID while its transaction gets the current restaurant.vStoreID.
                        .vStoreID = _datareader("storeID").ToString
                        .vRemark = _datareader("remark").ToString
                        Try
                            .vIssueTime = _datareader("issueTime")
                        Catch ex As Exception

                        End Try
                        Try
                            .vExpireTime = _datareader("expireTime")
                        Catch ex As Exception

                        End Try
                        ' A year below 2000 is shifted by 2000 years, for example 25 becomes 2025;
                        ' a field left at a year-1 date because the cell could not be read becomes
                        ' 2001.
                        If .vExpireTime.Year < 2000 Then .vExpireTime = .vExpireTime.AddYears(2000)

                    End With
                    ' Each card gets one transaction holding the card's purchase amount, issuer
                    ' and issue time, saved together with the card by
                    ' addNewGiftCardAndTransaction.
                    vGiftCardTran = New giftCardTran
                    With vGiftCardTran
                        .vID = buildNewID("g")
                        .vGiftCardID = vGiftCard.vID
                        Try
                            .vInvoiceTime = vGiftCard.vIssueTime
                        Catch ex As Exception

                        End Try
                        .vOperatorById = vGiftCard.vIssueByID
                        .vPurchaseAmount = vGiftCard.vPurchaseAmount
                        .vPaymentType = "Misc"
                        .vTranAction = "Redim"
                        .vRemark = "Manually Import"
                        .vStoreID = restaurant.vStoreID
                        .vTerminal = rstTerminalInfo.vTerminalNo
                    End With
                    If vGiftCard.vID <> "" Then
                        iTotalLine += 1
                        ' An existing card ID counts as tried and failed, and Continue Do moves on
                        ' without calling the add method.
                        If isGiftCardExist(vGiftCard.vID) = True Then
                            iErrLine += 1
                            sErr &= "Gift Card ID:" & vGiftCard.vID & " was Existed" & vbCrLf
                            Continue Do
                        End If
                        If addNewGiftCardAndTransaction(vGiftCard, vGiftCardTran) = False Then
                            sErr &= "Gift Card ID:" & vGiftCard.vID & " was add Error" & vbCrLf
                            iErrLine += 1
                        Else
                            iSuccessLine += 1
                        End If
                    End If
                Catch ex As Exception
                    ' Any exception in this row, even before the ID is known, is counted as tried
                    ' and failed; the message shows whatever vID the card held when it failed.
                    iTotalLine += 1
                    iErrLine += 1
                    sErr &= "Gift Card ID:" & vGiftCard.vID & " " & ex.Message & vbCrLf
                End Try
            Loop
            _datareader.Close()

        Catch ex As Exception
            displayError(ex, errorType.sql, True)
        Finally
            If _olddbcnstate = ConnectionState.Closed Then
                _con.Close()
            End If
        End Try

        sErr = "Total Try Import: " & iTotalLine & vbCrLf & _
            "Succes Import:" & iSuccessLine & vbCrLf & _
            "Error Import: " & iErrLine & vbCrLf & sErr
        Return sErr
    End Function
    ''' <summary>
    ''' Returns every allIngredientForInv row for all stores as invItemIngredient objects. On error
    ''' the list is emptied, the same as the by-store query.
    ''' </summary>
    Public Function getAllItemRelateIngredient() As List(Of invItemIngredient)
        Dim _con As DbConnection = DBfactory.CreateConnection()
        _con.ConnectionString = invConString

        Dim _cmd As DbCommand = _con.CreateCommand
        _cmd.CommandType = CommandType.Text
        _cmd.Connection = _con
        Dim _datareader As DbDataReader

        Dim vTmp As New invItemIngredient
        Dim myList As New List(Of invItemIngredient)
        Dim sb As New StringBuilder

        sb.Append("SELECT * FROM [inventoryPos].[dbo].[allIngredientForInv]")

        _cmd.CommandText = sb.ToString

        Dim _olddbcnstate As ConnectionState = _con.State
        Try
            If _con.State = ConnectionState.Closed Then
                _con.Open()
            End If

            qualifyParameterDBCommand(_cmd)

            _datareader = _cmd.ExecuteReader(CommandBehavior.Default)
            Do While _datareader.Read
                vTmp = New invItemIngredient
                With vTmp
                    .vID = _datareader("ID").ToString
                    .vItemID = _datareader("itemID").ToString
                    .vIngredientItemID = _datareader("ingredientItemID").ToString
                    .vType = valDB(_datareader("type"), 0)
                    .vSize = valDB(_datareader("size"), 0)
                    .vQuantity = valDB(_datareader("quantity"), 0)
                    .vStoreID = _datareader("storeID").ToString
                    Try
                        .vLastUpdateTime = _datareader("lastUpdateTime")
                    Catch ex As Exception

                    End Try
                End With
                myList.Add(vTmp)
            Loop
            _datareader.Close()
        Catch ex As Exception
            myList = New List(Of invItemIngredient)
            displayError(ex, errorType.sql, True)
        Finally
            If _olddbcnstate = ConnectionState.Closed Then
                _con.Close()
            End If
        End Try

        Return myList
    End Function
    ''' <summary>
    ''' Looks up one ingredient link by ID. When more than one row matches, the last row read wins;
    ''' when none match, or on error, a new default invItemIngredient is returned.
    ''' </summary>
    Public Function getSingleItemRelateIngredient(initID As String, Optional initIsShowMsg As Boolean = True) As invItemIngredient
        Dim _con As DbConnection = DBfactory.CreateConnection()
        _con.ConnectionString = invConString

        Dim _cmd As DbCommand = _con.CreateCommand
        _cmd.CommandType = CommandType.Text
        _cmd.Connection = _con
        Dim _datareader As DbDataReader

        Dim vTmp As New invItemIngredient
        Dim sb As New StringBuilder

        sb.Append("SELECT * FROM [inventoryPos].[dbo].[allIngredientForInv] where ID = ?")

        cmdParameterAdd("@ID", DbType.String, initID, _cmd)

        _cmd.CommandText = sb.ToString

        Dim _olddbcnstate As ConnectionState = _con.State
        Try
            If _con.State = ConnectionState.Closed Then
                _con.Open()
            End If

            qualifyParameterDBCommand(_cmd)

            _datareader = _cmd.ExecuteReader(CommandBehavior.Default)
            Do While _datareader.Read
                vTmp = New invItemIngredient
                With vTmp
                    .vID = _datareader("ID").ToString
                    .vItemID = _datareader("itemID").ToString
                    .vIngredientItemID = _datareader("ingredientItemID").ToString
                    .vType = valDB(_datareader("type"), 0)
                    .vSize = valDB(_datareader("size"), 0)
                    .vQuantity = valDB(_datareader("quantity"), 0)
                    .vStoreID = _datareader("storeID").ToString
                    Try
                        .vLastUpdateTime = _datareader("lastUpdateTime")
                    Catch ex As Exception

                    End Try
                End With
            Loop
            _datareader.Close()
        Catch ex As Exception
            vTmp = New invItemIngredient
            ' initIsShowMsg is passed in two argument positions, so a caller that sets it to False
            ' affects both of those displayError options.
            displayError(ex, errorType.sql, initIsShowMsg, , initIsShowMsg)
        Finally
            If _olddbcnstate = ConnectionState.Closed Then
                _con.Close()
            End If
        End Try

        Return vTmp
    End Function

    ''' <summary>
    ''' Inserts one language row under a new buildNewID("l") key, putting initNameValue in name2
    ''' when initlanguage is 1 and in name1 for any other value, for example 0 or 2.
    ''' </summary>
    Public Function addMultiLanguageNameToFile(initFormName As String, initNameKey As String, initNameValue As String, initlanguage As Integer) As Boolean
        Dim _con As DbConnection
        Dim _cmd As DbCommand
        Dim sb As New StringBuilder

        _con = DBfactory.CreateConnection()
        _con.ConnectionString = languageConString

        _cmd = _con.CreateCommand
        _cmd.CommandType = CommandType.Text
        _cmd.Connection = _con

        If initlanguage = 1 Then
            ' Both INSERT variants keep the same column order, so the single "@name" parameter,
            ' fourth in line, fills whichever name column is chosen.
            sb.Append("INSERT INTO [language] (ID,formName,nameKey,name2,createdDate,lastUpdateTime) values (?,?,?,?,?,?)")
        Else
            sb.Append("INSERT INTO [language] (ID,formName,nameKey,name1,createdDate,lastUpdateTime) values (?,?,?,?,?,?)")
        End If

        cmdParameterAdd("@ID", DbType.String, buildNewID("l"), _cmd)
        cmdParameterAdd("@formName", DbType.String, initFormName, _cmd)
        cmdParameterAdd("@namekey", DbType.String, initNameKey, _cmd)
        cmdParameterAdd("@name", DbType.String, initNameValue, _cmd)
        ' Date.Now is evaluated separately for each parameter, so createdDate and lastUpdateTime
        ' can differ slightly.
        cmdParameterAdd("@createdDate", DbType.DateTime, Date.Now, _cmd)
        cmdParameterAdd("@lastUpdateTime", DbType.DateTime, Date.Now, _cmd)

        _cmd.CommandText = sb.ToString

        Dim _olddbcnstate As ConnectionState = _con.State
        Try
            If _con.State = ConnectionState.Closed Then
                _con.Open()
            End If

            qualifyParameterDBCommand(_cmd)

            ' Zero affected rows returns False; an exception also returns False after
            ' displayError; only an insert that affects at least one row returns True.
            If _cmd.ExecuteNonQuery = 0 Then
                Return False
            End If
            Return True
        Catch ex As Exception
            displayError(ex, errorType.sql, True)
            Return False
        Finally
            If _olddbcnstate = ConnectionState.Closed Then
                _con.Close()
            End If
        End Try
    End Function

End Class
